Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The SQL of the kitchen display (KDS): its processes, refresh rows, print jobs and the redirect to a printer.
''' </summary>
Partial Public Module JobOrderSQL
    ' The columns of KDS_PrintJobOrderDetailFront a front fills when it keeps a KDS ticket in the
    ' database; the others keep their defaults.
    Private ReadOnly KDSPrintJobColumnNames As String() = {"TransactionID", "ComputerID", "OrderDetailID", "ProcessID", "KDSStep", "KDSID", "PrintNo", "PrintKDSType",
        "SaleMode", "SaleModeName", "ProductHeader", "ProductName", "ProductComment", "ProductSetType", "OrderLinkID", "Amount", "KDSDate", "KDSStartTime",
        "KDSFinishTime", "ProcessStartTime", "ProcessFinishTime", "ProcessMinute", "DisplayTableName", "SeatNo", "KDSOrderNo", "KDSStatus", "PrintStaffName",
        "InsertDateTime", "PrinterID", "PrinterName", "PrinterProperty", "OrderFromComputerID", "PrintStatus"}

    ''' <summary>
    ''' Returns the shop's redirects, newest UpdateDate first, with an empty ToPrinterName when
    ''' Printers has no such row. withStaffDetail only swaps real staff values for NULLs, so the
    ''' result has the same columns either way.
    ''' </summary>
    Public Function GetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal withStaffDetail As Boolean) As DataTable
        Dim staffColumns As String = " NULL AS StaffCode, NULL AS StaffFirstName, NULL AS StaffLastName"
        If withStaffDetail Then staffColumns = " s.StaffCode, s.StaffFirstName, s.StaffLastName"
        Return dbUtil.List("SELECT r.ProductLevelID, r.IsForKDS, r.FromPrinterID, r.ToPrinterID, IFNULL(p.PrinterName, '') AS ToPrinterName, r.UpdateDate, r.StaffID," & staffColumns &
                           " FROM PrinterTemperaryReDirectTo r LEFT JOIN Printers p ON p.PrinterID = r.ToPrinterID LEFT JOIN Staffs s ON s.StaffID = r.StaffID" &
                           " WHERE r.ShopID = @p0 AND r.IsForKDS = @p1 ORDER BY r.UpdateDate DESC", conn, shopID, isForKDS)
    End Function

    ''' <summary>
    ''' The printer the last redirect that was set went to, cleared since or not; 0 when none was set.
    ''' </summary>
    Public Function GetLastTemperaryReDirectToPrinterID(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer) As Integer
        ' The highest HistoryID among rows with IsSetRedirect 1 counts as the last set. Rows
        ' written with any other IsSetRedirect value are passed over.
        Dim dtHistory As DataTable = dbUtil.List("SELECT ToPrinterID FROM PrinterTemperaryReDirectToHistory WHERE ShopID = @p0 AND IsForKDS = @p1 AND IsSetRedirect = 1" &
                                                 " ORDER BY HistoryID DESC LIMIT 1", conn, shopID, isForKDS)
        ' An empty history gives 0 instead of failing on Rows(0).
        If dtHistory.Rows.Count = 0 Then Return 0
        Return CInt(dtHistory.Rows(0)("ToPrinterID"))
    End Function

    ''' <summary>
    ''' Deletes every redirect of the shop, KDS flag and product level, whatever its from and to
    ''' printers are.
    ''' </summary>
    Public Sub ResetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer)
        dbUtil.Execute("DELETE FROM PrinterTemperaryReDirectTo WHERE ShopID = @p0 AND IsForKDS = @p1 AND ProductLevelID = @p2", conn, shopID, isForKDS, productLevelID)
    End Sub

    ''' <summary>
    ''' This only inserts. Replacing a level's redirect therefore takes
    ''' ResetPrinterTemperaryReDirectTo first. updateDateTime is stored as given in UpdateDate, the
    ''' column GetPrinterTemperaryReDirectTo sorts by, so its text format decides that order.
    ''' </summary>
    Public Sub SetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer, ByVal toPrinterID As Integer, ByVal staffID As Integer, ByVal updateDateTime As String)
        ' From every printer (FromPrinterID 0).
        dbUtil.Execute("INSERT INTO PrinterTemperaryReDirectTo (ShopID, IsForKDS, ProductLevelID, FromPrinterID, ToPrinterID, StaffID, UpdateDate) VALUES (@p0, @p1, @p2, 0, @p3, @p4, @p5)",
                       conn, shopID, isForKDS, productLevelID, toPrinterID, staffID, updateDateTime)
    End Sub

    ''' <summary>
    ''' GetLastTemperaryReDirectToPrinterID reads these rows back and counts only those written with
    ''' isSetRedirect 1.
    ''' </summary>
    Public Sub InsertPrinterTemperaryReDirectToHistory(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer, ByVal toPrinterID As Integer, ByVal isSetRedirect As Integer, ByVal staffID As Integer, ByVal historyDateTime As String)
        dbUtil.Execute("INSERT INTO PrinterTemperaryReDirectToHistory (ShopID, IsForKDS, ProductLevelID, ToPrinterID, IsSetRedirect, StaffID, HistoryDateTime) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                       conn, shopID, isForKDS, productLevelID, toPrinterID, isSetRedirect, staffID, historyDateTime)
    End Sub

    ''' <summary>
    ''' The KDS processes of the shop's sale day not finished yet, those of one sale next to each other.
    ''' </summary>
    Public Function GetAllKDSOrderProcessForRedirectToPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As DataTable
        ' A null ProcessFinishTime is what marks a process as unfinished. saleDate is compared as
        ' given, so it has to match the stored SaleDate format.
        Return dbUtil.List("SELECT TransactionID, ComputerID, ProcessID FROM KDS_OrderProcessFront WHERE ShopID = @p0 AND SaleDate = @p1 AND ProcessFinishTime IS NULL" &
                           " ORDER BY TransactionID, ComputerID, ProcessID", conn, shopID, saleDate)
    End Function

    ''' <summary>
    ''' The seat, or every seat for 0.
    ''' </summary>
    Public Function GetSeatName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal seatID As Integer) As DataTable
        ' 0 means no filter here, and the whole TableSeat table comes back. Any other ID gives the
        ' rows with that SeatID, possibly none.
        If seatID = 0 Then Return dbUtil.List("SELECT SeatID, SeatName, SeatPrintName FROM TableSeat", conn)
        Return dbUtil.List("SELECT SeatID, SeatName, SeatPrintName FROM TableSeat WHERE SeatID = @p0", conn, seatID)
    End Function

    ''' <summary>
    ''' The given orders (every order of the sale for "") that are not on the KDS yet, as a comma
    ''' list ("" for none); comments go with their orders. kdsProcessIDs gets the processes that
    ''' already hold some of the given orders.
    ''' </summary>
    Public Function GetOrderIDNotAlreadyInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByRef kdsProcessIDs As Integer()) As String
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        Dim orderFilter As String = ""
        ' The sale takes @p0 and @p1, so the order IDs InList adds come after them.
        If orderDetailIDList <> "" Then orderFilter = " AND od.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        ' The correlated MIN gives one process per order even when the order sits in several, and
        ' DBNull means no KDS row holds the order yet. Products of set type 14 or 15 are left out
        ' of both the new-order list and the process list.
        Dim dtOrder As DataTable = dbUtil.List("SELECT od.OrderDetailID, (SELECT MIN(kd.ProcessID) FROM KDS_OrderProcessDetailFront kd WHERE kd.TransactionID = od.TransactionID" &
                                               " AND kd.ComputerID = od.ComputerID AND kd.OrderDetailID = od.OrderDetailID) AS ProcessID" &
                                               " FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                                               " WHERE od.TransactionID = @p0 AND od.ComputerID = @p1 AND p.ProductSetType NOT IN (14, 15)" & orderFilter &
                                               " ORDER BY od.OrderDetailID", conn, parameterValues.ToArray())
        Dim newOrderIDs As New List(Of String)
        Dim processIDs As New List(Of Integer)
        ' Example: order 5 with no KDS row, orders 6 and 7 in process 2, and order 8 in process 4.
        ' This gives "5" and kdsProcessIDs {2, 4}. Contains keeps each process once, in the order
        ' first met by OrderDetailID.
        For Each orderRow As DataRow In dtOrder.Rows
            If IsDBNull(orderRow("ProcessID")) Then
                newOrderIDs.Add(CStr(orderRow("OrderDetailID")))
            ElseIf Not processIDs.Contains(CInt(orderRow("ProcessID"))) Then
                processIDs.Add(CInt(orderRow("ProcessID")))
            End If
        Next
        ' kdsProcessIDs is always assigned, and it is empty when none of the orders is on the KDS
        ' yet.
        kdsProcessIDs = processIDs.ToArray()
        ' With no new orders the result is "". Passed back as orderDetailIDList, that same value
        ' means every order of the sale, so a caller tests it before reuse.
        Return String.Join(", ", newOrderIDs)
    End Function

    Public Function GetAllOrderIDInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As String
        ' DISTINCT gives each order once, even when it has rows at several steps or processes.
        Dim dtOrder As DataTable = dbUtil.List("SELECT DISTINCT OrderDetailID FROM KDS_OrderProcessDetailFront WHERE TransactionID = @p0 AND ComputerID = @p1 ORDER BY OrderDetailID",
                                               conn, transID, computerID)
        Return JoinOrderDetailIDs(dtOrder)
    End Function

    ''' <summary>
    ''' Adds a refresh request and gives its KDSRefreshID.
    ''' </summary>
    Public Function InsertKDSRefreshData(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal fromComputerID As String, ByVal refreshKDSIDList As String, ByVal refreshType As Integer, ByVal submitDateTime As String) As Integer
        ' fromComputerID arrives as text and CInt converts it, so non-numeric text throws before
        ' the insert.
        dbUtil.Execute("INSERT INTO KDSRefreshData (FromComputerID, RefreshKDSIDList, RefreshType, RefreshDateTime) VALUES (@p0, @p1, @p2, @p3)",
                       conn, CInt(fromComputerID), refreshKDSIDList, refreshType, submitDateTime)
        ' MySQL keeps LAST_INSERT_ID per connection. It must run on the same conn right after the
        ' insert, because another insert on that connection in between changes the ID returned.
        Return CInt(dbUtil.List("SELECT LAST_INSERT_ID() AS KDSRefreshID", conn).Rows(0)("KDSRefreshID"))
    End Function

    ''' <summary>
    ''' The orders of the processes still open on the KDS screens (the checker step left out), each
    ''' order's rows next to each other.
    ''' </summary>
    Public Function GetKDSOrderProcessForAutoPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String) As DataTable
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' Rows with KDSStep 99 or above, or a KDSStatus other than 0 or 1, are not returned.
        ' Within an order, rows come lowest step first.
        Return dbUtil.List("SELECT TransactionID, ComputerID, OrderDetailID, ProcessID, KDSID, KDSStep FROM KDS_OrderProcessDetailFront" &
                           " WHERE TransactionID = @p0 AND ComputerID = @p1 AND ProcessID IN (" & InList(processIDList, parameterValues) & ")" &
                           " AND KDSStep < 99 AND KDSStatus IN (0, 1) ORDER BY OrderDetailID, KDSStep", conn, parameterValues.ToArray())
    End Function

    Public Sub UpdatePrinterIDInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderProcessDetailIDList As String, ByVal kdsStep As Integer, ByVal toPrinterID As Integer)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        parameterValues.Add(kdsStep)
        parameterValues.Add(toPrinterID)
        dbUtil.Execute("UPDATE KDS_OrderProcessDetailFront SET PrinterID = @p3 WHERE TransactionID = @p0 AND ComputerID = @p1 AND KDSStep = @p2" &
                       " AND OrderDetailID IN (" & InList(orderProcessDetailIDList, parameterValues) & ")", conn, parameterValues.ToArray())
    End Sub

    Public Function GetKDSProcessHeader(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String, ByVal isFromTempTable As Boolean) As DataTable
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' One row per listed process of the sale, ProcessID ascending, each with its sale mode.
        Return dbUtil.List("SELECT ProcessID, SaleModeID FROM KDS_OrderProcessFront WHERE TransactionID = @p0 AND ComputerID = @p1" &
                           " AND ProcessID IN (" & InList(processIDList, parameterValues) & ") ORDER BY ProcessID", conn, parameterValues.ToArray())
    End Function

    ''' <summary>
    ''' The KDS rows of the processes and steps (of one KDS screen unless kdsID is 0; of the given
    ''' orders unless the list is empty), one for each printer PrinterDetailTemp gives them, those of
    ''' a printer next to each other. An order's comments come in ProductComment, split by "|".
    ''' </summary>
    Public Function GetKDSOrderForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String, ByVal kdsStepList As String, ByVal kdsID As Integer, ByVal orderDetailIDList As String, ByVal isFromTempTable As Boolean, ByVal printFromComputerID As Integer) As DataTable
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' @p2 is the running computer's ID from clsUtilData. Only PrinterDetailTemp rows written
        ' with that same value are joined, which is the value InsertKDSOrderIntoPrinterDetailTemp
        ' stores in PrintFromComputerID.
        parameterValues.Add(clsUtilData.POSComputerID)
        ' The inner join to PrinterDetailTemp gives one row per target printer and drops KDS rows
        ' with none. CONCAT_WS skips NULLs, so the comment "no ice" with linked items A and B
        ' gives "no ice|A|B", while an empty comment and no linked items gives "". The header is
        ' the linked order's product name, or "" when there is no linked order.
        Return dbUtil.List("SELECT kd.TransactionID, kd.ComputerID, kd.OrderDetailID, kd.ProcessID, h.SaleModeID, IFNULL(sm.SaleModeName, '') AS SaleModeName," &
                " IFNULL(lp.ProductName, '') AS ProductHeaderName, p.ProductName, CONCAT_WS('|', NULLIF(od.Comment, ''), (SELECT GROUP_CONCAT(cp.ProductName ORDER BY c.OrderDetailID SEPARATOR '|')" &
                " FROM OrderDetailFront c INNER JOIN Products cp ON cp.ProductID = c.ProductID WHERE c.TransactionID = od.TransactionID AND c.ComputerID = od.ComputerID" &
                " AND c.OrderLinkID = od.OrderDetailID AND cp.ProductSetType IN (14, 15))) AS ProductComment, p.ProductSetType, od.OrderLinkID, od.Amount AS ProductAmount," &
                " kd.OrderDateTime AS OrderDate, kd.KDSStatus, t.PrinterID AS OrderPrinterID, t.PrinterID, IFNULL(pr.PrinterDeviceName, '') AS PrinterName," &
                " IFNULL(pr.PrinterProperty, '') AS PrinterProperty, IFNULL(pr.PrinterStatus, 0) AS PrinterStatus, h.ProcessStartTime, h.ProcessFinishTime, kd.KDSStartTime," &
                " kd.KDSFinishTime, IFNULL(tn.TableName, '') AS DisplayTableName, kd.SeatID, od.SeatNo, h.KDSOrderNo, kd.FinishStaffID, h.ProcessFinishStaffID, kd.SubmitOrderStaffID" &
                " FROM KDS_OrderProcessDetailFront kd" &
                " INNER JOIN KDS_OrderProcessFront h ON h.TransactionID = kd.TransactionID AND h.ComputerID = kd.ComputerID AND h.ProcessID = kd.ProcessID" &
                " INNER JOIN OrderDetailFront od ON od.TransactionID = kd.TransactionID AND od.ComputerID = kd.ComputerID AND od.OrderDetailID = kd.OrderDetailID" &
                " INNER JOIN Products p ON p.ProductID = od.ProductID" &
                " INNER JOIN PrinterDetailTemp t ON t.TransactionID = kd.TransactionID AND t.ComputerID = kd.ComputerID AND t.OrderDetailID = kd.OrderDetailID AND t.PrintFromComputerID = @p2" &
                " LEFT JOIN Printers pr ON pr.PrinterID = t.PrinterID" &
                " LEFT JOIN SaleMode sm ON sm.SaleModeID = h.SaleModeID" &
                " LEFT JOIN TableNo tn ON tn.TableID = h.TableID" &
                " LEFT JOIN OrderDetailFront lo ON lo.TransactionID = od.TransactionID AND lo.ComputerID = od.ComputerID AND lo.OrderDetailID = od.OrderLinkID" &
                " LEFT JOIN Products lp ON lp.ProductID = lo.ProductID" &
                " WHERE" & KDSOrderFilter(processIDList, kdsStepList, kdsID, orderDetailIDList, parameterValues) &
                " ORDER BY t.PrinterID, kd.ProcessID, kd.OrderDetailID", conn, parameterValues.ToArray())
    End Function

    ''' <summary>
    ''' The KDS tickets kept for the print manager that wait to be printed and were kept by
    ''' printDateTime, those of a print number and printer next to each other.
    ''' </summary>
    Public Function GetKDSPrintJobOrderDetailForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printDateTime As Date, ByVal isFrontTable As Boolean) As DataTable
        ' IsPrintSummary is PrintKDSType under another name. InsertDateTime <= printDateTime
        ' leaves out jobs kept after printDateTime, so they wait for a later run.
        Return dbUtil.List("SELECT PrintNo, PrinterID, PrinterName, PrinterProperty, TransactionID, ComputerID, OrderDetailID, ProcessID, SaleMode, SaleModeName, ProductHeader," &
                           " ProductName, ProductComment, ProductSetType, OrderLinkID, Amount, KDSDate, KDSStartTime, KDSFinishTime, ProcessStartTime, ProcessFinishTime, ProcessMinute," &
                           " DisplayTableName, SeatNo, KDSOrderNo, KDSStatus, PrintStaffName, PrintKDSType AS IsPrintSummary FROM KDS_PrintJobOrderDetailFront" &
                           " WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintStatus = 1 AND InsertDateTime <= @p2 ORDER BY PrintNo, PrinterID, ProcessID, OrderDetailID",
                           conn, transID, computerID, printDateTime)
    End Function

    ''' <summary>
    ''' Moves the print jobs into KDS_PrintJobOrderDetail with printStatus, when printing began and
    ''' ended and the printing computer.
    ''' </summary>
    Public Sub MovePrintKDSJobOrderDetailToRealTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal dtKDSPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal serverDateTime As String, ByVal printComputerID As Integer, ByVal printStatus As Integer)
        ' The sale takes @p0 and @p1. printStatus, printDateTime, serverDateTime and
        ' printComputerID then fill @p2 to @p5 in the order of "PrintStatus, PrintDateTime,
        ' FinishPrintDateTime, PrintComputerID". Reordering the Adds or either list breaks that
        ' pairing. The caller's MySqlTransaction is passed on with the connection.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        parameterValues.Add(printStatus)
        parameterValues.Add(printDateTime)
        parameterValues.Add(serverDateTime)
        parameterValues.Add(printComputerID)
        MovePrintJobsToRealTable(dbUtil, conn, transaction, dtKDSPrintJobOrderField, "KDS_PrintJobOrderDetailFront", "KDS_PrintJobOrderDetail",
                                 "PrintStatus, PrintDateTime, FinishPrintDateTime, PrintComputerID", "@p2, @p3, @p4, @p5", printNoList, parameterValues)
    End Sub

    Public Sub DeleteFinishPrintKDSJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        dbUtil.Execute("DELETE FROM KDS_PrintJobOrderDetailFront WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintNo IN (" & InList(printNoList, parameterValues) & ")",
                       conn, parameterValues.ToArray())
    End Sub

    ''' <summary>
    ''' One row of values for AddDataIntoKDSPrintJobDetail: a value for each column of the table
    ''' (KDSPrintJobColumnNames) in the table's order, the times given as "NULL" left empty.
    ''' </summary>
    Public Function GenerateStringForAddKDSPrintJobOrder(ByVal dtKDSPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal kdsProcessID As Integer, ByVal kdsStep As Integer, ByVal kdsID As Integer, ByVal printNo As Integer, ByVal printKDSType As Integer, ByVal saleMode As Integer, ByVal saleModeName As String, ByVal productHeader As String, ByVal productName As String, ByVal productComment As String, ByVal productSetType As Integer, ByVal orderLinkID As Integer, ByVal amount As Decimal, ByVal kdsDate As String, ByVal kdsStartTime As String, ByVal kdsFinishTime As String, ByVal processStartTime As String, ByVal processFinishTime As String, ByVal processMinute As Integer, ByVal displayTableName As String, ByVal seatNo As String, ByVal kdsOrderNo As Integer, ByVal kdsStatus As Integer, ByVal printStaffName As String, ByVal insertDateTime As String, ByVal printerID As Integer, ByVal printerName As String, ByVal printerProperty As String, ByVal orderFromComID As Integer, ByVal printStatus As Integer) As String
        ' values holds the arguments in exactly the order of KDSPrintJobColumnNames, and
        ' Array.IndexOf maps each table column back to its value. A new column therefore goes into
        ' both lists at the same position.
        Dim values As Object() = {transID, computerID, orderDetailID, kdsProcessID, kdsStep, kdsID, printNo, printKDSType, saleMode, saleModeName, productHeader, productName,
            productComment, productSetType, orderLinkID, amount, kdsDate, kdsStartTime, kdsFinishTime, processStartTime, processFinishTime, processMinute, displayTableName,
            seatNo, kdsOrderNo, kdsStatus, printStaffName, insertDateTime, printerID, printerName, printerProperty, orderFromComID, printStatus}
        Dim rowValues As New List(Of Object)
        ' A column the table has but KDSPrintJobColumnNames lacks is already dropped by
        ' KDSPrintJobColumns, so IndexOf never gives -1 here.
        For Each column As String In KDSPrintJobColumns(dtKDSPrintJobOrderField)
            Dim value As Object = values(Array.IndexOf(KDSPrintJobColumnNames, column))
            ' Only the five columns ending in "Time" turn the text "NULL" into Nothing:
            ' KDSStartTime, KDSFinishTime, ProcessStartTime, ProcessFinishTime and InsertDateTime.
            ' Any other column passes "NULL" on unchanged. For numeric values, CStr serves only
            ' this test.
            If column.EndsWith("Time") AndAlso CStr(value) = "NULL" Then
                rowValues.Add(Nothing)
            Else
                rowValues.Add(value)
            End If
        Next
        Return ValuesFragment(rowValues.ToArray())
    End Function

    ''' <summary>
    ''' Adds the rows of GenerateStringForAddKDSPrintJobOrder, joined with ", ".
    ''' </summary>
    Public Sub AddDataIntoKDSPrintJobDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal dtKDSPrintJobOrderField As DataTable, ByVal valuesSQL As String)
        ' valuesSQL is built from GenerateStringForAddKDSPrintJobOrder rows, whose value order
        ' comes from KDSPrintJobColumns. Both calls must get the same dtKDSPrintJobOrderField so
        ' that values and column names line up.
        InsertValuesFragments(dbUtil, conn, "INSERT INTO KDS_PrintJobOrderDetailFront (" & String.Join(", ", KDSPrintJobColumns(dtKDSPrintJobOrderField)) & ") VALUES ", valuesSQL)
    End Sub

    ' The columns of KDSPrintJobColumnNames the table has, in the table's order.
    Private Function KDSPrintJobColumns(ByVal dtKDSPrintJobOrderField As DataTable) As List(Of String)
        Dim columns As New List(Of String)
        ' The rows of dtKDSPrintJobOrderField are read through their Field column, in row order.
        ' Array.IndexOf matches names exactly, case included, and a field listed twice gives its
        ' column twice.
        For Each fieldRow As DataRow In dtKDSPrintJobOrderField.Rows
            If Array.IndexOf(KDSPrintJobColumnNames, CStr(fieldRow("Field"))) >= 0 Then columns.Add(CStr(fieldRow("Field")))
        Next
        Return columns
    End Function

    ''' <summary>
    ''' KDS prints (InsertAllTransactionDataIntoPrinterDetailTemp for KDS): the orders of the KDS
    ''' rows of the processes and steps (of one KDS screen unless kdsID is 0; of the given orders
    ''' unless the list is empty) go to the printers of printerIDList, or without it to the
    ''' printer of their KDS row.
    ''' </summary>
    Private Sub InsertKDSOrderIntoPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printerIDList As String(), ByVal processID As String, ByVal kdsStepList As String, ByVal kdsID As Integer)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' @p2 is the running computer's ID, stored in PrintFromComputerID so that
        ' GetKDSOrderForPrint finds these rows.
        parameterValues.Add(clsUtilData.POSComputerID)
        ' The KDS filter is built before the printer IDs are added, so the printer placeholders
        ' come after the KDS ones.
        Dim kdsFilter As String = KDSOrderFilter(processID, kdsStepList, kdsID, orderDetailIDList, parameterValues)
        ' INSERT IGNORE skips rows that would break a key of PrinterDetailTemp instead of failing
        ' the statement. Every row gets ForPrintKDSType 0.
        Dim insertInto As String = "INSERT IGNORE INTO PrinterDetailTemp (TransactionID, ComputerID, OrderDetailID, PrinterID, ForPrintKDSType, PrintFromComputerID) "
        If printerIDList.Length > 0 Then
            ' The comma join with Printers sends every matching KDS row to every listed printer.
            ' Three orders and printers {2, 5} give six rows, and a listed ID with no Printers row
            ' adds none.
            dbUtil.Execute(insertInto & "SELECT kd.TransactionID, kd.ComputerID, kd.OrderDetailID, pr.PrinterID, 0, @p2 FROM KDS_OrderProcessDetailFront kd, Printers pr" &
                           " WHERE" & kdsFilter & " AND pr.PrinterID IN (" & InList(String.Join(",", printerIDList), parameterValues) & ")", conn, parameterValues.ToArray())
        Else
            ' Without a printer list, each row goes to kd.PrinterID, the value
            ' UpdatePrinterIDInKDSOrderProcessDetail sets.
            dbUtil.Execute(insertInto & "SELECT kd.TransactionID, kd.ComputerID, kd.OrderDetailID, kd.PrinterID, 0, @p2 FROM KDS_OrderProcessDetailFront kd WHERE" & kdsFilter,
                           conn, parameterValues.ToArray())
        End If
    End Sub

    ' The KDS rows (kd) of the sale (@p0, @p1) in the processes and steps, of one KDS screen unless
    ' kdsID is 0 and of the given orders unless the list is empty.
    Private Function KDSOrderFilter(ByVal processIDList As String, ByVal kdsStepList As String, ByVal kdsID As Integer, ByVal orderDetailIDList As String, ByVal parameterValues As List(Of Object)) As String
        ' The caller has already put the sale at @p0 and @p1, plus any values after them. The
        ' process and step lists always apply, while kdsID and the order list are added only when
        ' given.
        Dim filter As String = " kd.TransactionID = @p0 AND kd.ComputerID = @p1 AND kd.ProcessID IN (" & InList(processIDList, parameterValues) & ")" &
                               " AND kd.KDSStep IN (" & InList(kdsStepList, parameterValues) & ")"
        If kdsID <> 0 Then
            ' The placeholder number is taken from Count before the Add, so it names the slot
            ' kdsID is about to fill. With five values already present, kdsID becomes @p5.
            filter &= " AND kd.KDSID = @p" & parameterValues.Count
            parameterValues.Add(kdsID)
        End If
        If orderDetailIDList <> "" Then filter &= " AND kd.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        Return filter
    End Function

End Module
