Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The job-order printer's SQL: printers, orders for print, the temp printer-detail tables,
''' saved print jobs, KDS processes, printer redirects, the order book and staff logins.
''' </summary>
Public Module JobOrderSQL
    Public Sub CheckAndAddUseFontTypeForPrintJobOrderLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
        ' Databases made before fonts could be chosen per line lack the UseFontType column.
        If POSUtilSQL.IsTableExist(dbUtil, conn, "PrintJobOrderLineDetail") = False Then Exit Sub
        If POSUtilSQL.GetTableInfo(dbUtil, conn, "PrintJobOrderLineDetail").Select("Field = 'UseFontType'").Length > 0 Then Exit Sub
        dbUtil.Execute("ALTER TABLE PrintJobOrderLineDetail ADD UseFontType INT NOT NULL DEFAULT 0", conn)
    End Sub

    Public Function GetPrintJobOrderFieldData(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        Return POSUtilSQL.GetTableInfo(dbUtil, conn, "PrintJobOrderDetail")
    End Function

    Public Function GetPrinterDeviceName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerID As Integer) As String
        Dim dtPrinter As DataTable = dbUtil.List("SELECT PrinterDeviceName FROM Printers WHERE PrinterID = @p0", conn, printerID)
        If dtPrinter.Rows.Count = 0 Then Return ""
        Return CStr(dtPrinter.Rows(0)("PrinterDeviceName"))
    End Function

    Public Function GetComputerPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        Dim dtComputer As DataTable = dbUtil.List("SELECT PrinterName FROM ComputerName WHERE ComputerID = @p0", conn, computerID)
        If dtComputer.Rows.Count = 0 OrElse IsDBNull(dtComputer.Rows(0)("PrinterName")) Then Return ""
        Return CStr(dtComputer.Rows(0)("PrinterName"))
    End Function

    Public Function GetCheckerPrinterIDForComputer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetPrinterList(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetPrinterDetailFronPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerName As String()) As DataTable
        Dim parameterValues As New List(Of Object)
        Dim nameList As String = ""
        For Each name As String In printerName
            nameList &= If(nameList = "", "", ", ") & "@p" & parameterValues.Count
            parameterValues.Add(Trim(name))
        Next
        If nameList = "" Then nameList = "NULL"
        Return dbUtil.List("SELECT PrinterID, PrinterName, PrinterDeviceName, PrinterStatus FROM Printers WHERE PrinterDeviceName IN (" & nameList & ")", conn, parameterValues.ToArray())
    End Function

    Public Function GetGroupOfPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerNameList As String) As DataTable
        Dim parameterValues As New List(Of Object)
        Return dbUtil.List("SELECT PrinterID, PrinterName FROM Printers WHERE PrinterID IN (" & InList(printerNameList, parameterValues) & ")", conn, parameterValues.ToArray())
    End Function

    Public Function ListGroupOfPrinterDeviceName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerIDList As String, ByVal hasPrinterFromPrintByTableZone As Boolean, ByVal tableID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function ListPrinterSummaryByComputer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer, ByVal summaryType As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function ListRedictPrinterFromTablePrinter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetStaffDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffIDList As String) As DataTable
        Dim parameterValues As New List(Of Object)
        Return dbUtil.List("SELECT StaffID, StaffCode, StaffFirstName, StaffLastName FROM Staffs WHERE StaffID IN (" & InList(staffIDList, parameterValues) & ")", conn, parameterValues.ToArray())
    End Function

    Public Function IsLoginGrant(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffCode As String, ByVal password As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function IsStaffCanAccessThisShop(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffRoleID As Integer, ByVal shopID As Integer) As Boolean
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateZeroSaleModeInOrderToDineInSaleMode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer)
        dbUtil.Execute("UPDATE OrderDetailFront SET SaleMode = 1 WHERE TransactionID = @p0 AND ComputerID = @p1 AND SaleMode = 0", conn, transID, computerID)
    End Sub

    Public Function GetNameAndNumberOfCustomer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Return dbUtil.List("SELECT NoCustomer, QueueName FROM OrderTransactionFront WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
    End Function

    Public Function GetTransactionNameAndMemberCode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
        Return dbUtil.List("SELECT TransactionName, MemberCode FROM OrderTransactionFront WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
    End Function

    Public Function GetTableNoForTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
        Return dbUtil.List("SELECT tt.TableID, t.TableName FROM TransactionTable tt INNER JOIN TableNo t ON t.TableID = tt.TableID" &
                           " WHERE tt.TransactionID = @p0 AND tt.ComputerID = @p1 ORDER BY t.TableName", conn, transID, computerID)
    End Function

    Public Function GetTransactionTotalPriceAndDiscountDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderIDList As String, ByVal isFromTempTable As Boolean, ByVal dataFromDepositOrder As Boolean) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetNoOfSubmitOrderFromTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateNoOfSubmitOrderFromTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetMaxOrderNumberInOrderBookRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub InsertNewBookOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal orderDetailID As Integer, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderBookNo As String, ByVal orderNumber As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub DeleteExistBookOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal orderDetailID As Integer, ByVal transID As Integer, ByVal computerID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetProductForUpdateOutOfStockProduct(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal whereProductID As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetSelectComponentForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal productID As Integer, ByVal saleMode As Integer, ByVal saleDate As Date, ByVal flag As Boolean, ByVal isFromTempTable As Boolean) As DataTable
        ' What the ordered amount of the product takes of each of its components.
        Return dbUtil.List("SELECT pc.MaterialName, pc.MaterialAmount * od.Amount AS MaterialAmount, pc.UnitSmallName" &
                           " FROM ProductComponent pc INNER JOIN OrderDetailFront od ON od.ProductID = pc.ProductID" &
                           " WHERE od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID = @p2 AND pc.ProductID = @p3 ORDER BY pc.MaterialName",
                           conn, transID, computerID, orderDetailID, productID)
    End Function

    Public Function ListOfOrderForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printToKitchen As Integer, ByVal kioskIsExpressKitchen As Boolean, ByVal orderFromComID As Integer) As DataTable
        ' The orders not sent yet, each with the printer of its product (the lowest ID when it has
        ' several; -99 when the front chooses; -1 when it has none), as text like the list of
        ' printer IDs the caller builds from it.
        Return dbUtil.List("SELECT od.OrderDetailID, od.OrderStatusID, od.OrderLinkID, p.ProductSetType, p.PrintFlexibleProductFromItsOwnPrinter," &
                           " CAST(IFNULL(od.PrinterID, IFNULL((SELECT MIN(pp.PrinterID) FROM ProductPrinter pp WHERE pp.ProductID = od.ProductID), -1)) AS CHAR) AS PrinterID," &
                           " IFNULL(od.PrintGroup, p.PrintGroup) AS PrintGroup, '' AS OrderBookNo, 0 AS OrderNumber" &
                           " FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                           " WHERE od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderPrintStatus = 0 ORDER BY od.OrderDetailID", conn, transID, computerID)
    End Function

    Public Sub InsertAllTransactionDataIntoPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printerIDList As String(), isFromTempTable As Boolean, processID As String, kdsStepList As String, kdsID As Integer, isForKDS As Boolean, option2 As Boolean, orderFromComID As Integer, secondIDList As String(), forPrintKDSType As Integer)
        ' Each order goes to every printer of its product; an order whose product has no printer
        ' of its own (or lets the front choose) goes to the printer saved with it. printerIDList,
        ' when given, replaces them all; secondIDList adds printers whose rows carry
        ' forPrintKDSType.
        ' KDS prints pick their orders by process and step instead (JobOrderSQL.4.vb).
        If isForKDS Then
            InsertKDSOrderIntoPrinterDetailTemp(dbUtil, conn, transID, computerID, orderDetailIDList, printerIDList, processID, kdsStepList, kdsID)
            Exit Sub
        End If
        Dim parameterValues As New List(Of Object) From {transID, computerID, clsUtilData.POSComputerID}
        Dim orderFilter As String = " od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        Dim insertInto As String = "INSERT IGNORE INTO PrinterDetailTemp (TransactionID, ComputerID, OrderDetailID, PrinterID, ForPrintKDSType, PrintFromComputerID) "
        If printerIDList.Length > 0 Then
            dbUtil.Execute(insertInto & "SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, pr.PrinterID, 0, @p2 FROM OrderDetailFront od, Printers pr" &
                           " WHERE" & orderFilter & " AND pr.PrinterID IN (" & InList(String.Join(",", printerIDList), parameterValues) & ")", conn, parameterValues.ToArray())
        Else
            dbUtil.Execute(insertInto & "SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, pp.PrinterID, 0, @p2 FROM OrderDetailFront od" &
                           " INNER JOIN ProductPrinter pp ON pp.ProductID = od.ProductID AND pp.PrinterID >= 0 WHERE" & orderFilter &
                           " UNION SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, od.PrinterID, 0, @p2 FROM OrderDetailFront od WHERE" & orderFilter &
                           " AND od.PrinterID >= 0 AND NOT EXISTS (SELECT 1 FROM ProductPrinter pp WHERE pp.ProductID = od.ProductID AND pp.PrinterID >= 0)", conn, parameterValues.ToArray())
        End If
        If secondIDList.Length > 0 Then
            parameterValues.Add(forPrintKDSType)
            Dim kdsTypeParameter As String = "@p" & (parameterValues.Count - 1)
            dbUtil.Execute(insertInto & "SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, pr.PrinterID, " & kdsTypeParameter & ", @p2 FROM OrderDetailFront od, Printers pr" &
                           " WHERE" & orderFilter & " AND pr.PrinterID IN (" & InList(String.Join(",", secondIDList), parameterValues) & ")", conn, parameterValues.ToArray())
        End If
    End Sub

    Public Sub DeleteDataInPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printFromComputerID As Integer)
        Dim parameterValues As New List(Of Object) From {transID, computerID, printFromComputerID}
        Dim sql As String = "DELETE FROM PrinterDetailTemp WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintFromComputerID = @p2"
        If orderDetailIDList <> "" Then sql &= " AND OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        dbUtil.Execute(sql, conn, parameterValues.ToArray())
    End Sub

    Public Sub DropTablePrintOrderDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal orderFromComID As Integer)
        ' The summary slips build it on this connection as a temporary table.
        dbUtil.Execute("DROP TEMPORARY TABLE IF EXISTS PrintOrderDetailTemp", conn)
    End Sub

    Public Function GetOrderForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal recordInOrderBook As Integer, ByVal hasCheckerSystem As Integer, ByVal displayPriceAtProductSetParent As Boolean, ByVal assignSeatWhenOrder As Boolean, ByVal assignGroupNoWhenOrder As Boolean, ByVal orderFromComID As Integer, ByRef dtOrderHeader As DataTable, ByRef dtOrderCommentOrKDS As DataTable, ByVal isSplitTransaction As Boolean, ByVal hasPrinterFromPrintByTableZone As Boolean, ByVal groupNoOrPropertyValue As Integer, ByVal isFromTempTable As Boolean, ByVal includeSummary As Boolean, ByVal printToKitchen As Integer, ByVal flag As Boolean, ByVal dtOrderDetailField As DataTable) As DataTable
        ' One row for each order and printer it goes to (PrinterDetailTemp); comments come back in
        ' dtOrderCommentOrKDS and the staff of timed (spa) orders in dtOrderHeader.
        Dim parameterValues As New List(Of Object) From {transID, computerID, clsUtilData.POSComputerID}
        Dim orderFilter As String = " od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        Dim dtOrder As DataTable = dbUtil.List("SELECT od.OrderDetailID, od.ProductID, p.ProductName, IFNULL(sm.PrefixTextPrinting, '') AS PrefixTextPrinting, p.ProductSetType," &
                " p.PrintFlexibleProductFromItsOwnPrinter, t.PrinterID, IFNULL(pr.PrinterDeviceName, '') AS PrinterName, IFNULL(pr.PrinterStatus, 0) AS PrinterStatus," &
                " IFNULL(pr.PrinterProperty, '') AS PrinterProperty, IFNULL(od.PrintGroup, p.PrintGroup) AS PrintGroup, od.SplitNo, od.OrderLinkID, od.OrderGroupID," &
                " IFNULL(og.GroupNoPrintName, '') AS GroupNoPrintName, p.PrintOrdering, t.ForPrintKDSType, IFNULL(c.ComputerName, '') AS OrderComputerName," &
                " IFNULL(op.ProcessOrderNo, -1) AS ProcessOrderNo, IFNULL(ob.OrderBookNo, '') AS OrderBookNo, IFNULL(ob.OrderNumber, 0) AS OrderNumber," &
                " IFNULL(pn.PrintNo, -1) AS PrintRecordNo, p.DurationTime, od.SaleMode, od.Amount, od.Price, od.SeatNo, '' AS SeatPrintName, od.Comment," &
                " (SELECT SUM(a.Amount) FROM OrderDetailFront a WHERE a.TransactionID = od.TransactionID AND a.ComputerID = od.ComputerID AND a.ProductID = od.ProductID) AS TotalAmount," &
                " IFNULL(lp.ProductName, '') AS ProductLinkName, '' AS RoomName, 0 AS RoomCapacity, 0 AS SubRoomNumber, od.SubmitOrderDateTime AS StartTime" &
                " FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                " INNER JOIN PrinterDetailTemp t ON t.TransactionID = od.TransactionID AND t.ComputerID = od.ComputerID AND t.OrderDetailID = od.OrderDetailID AND t.PrintFromComputerID = @p2" &
                " LEFT JOIN Printers pr ON pr.PrinterID = t.PrinterID" &
                " LEFT JOIN SaleMode sm ON sm.SaleModeID = od.SaleMode" &
                " LEFT JOIN OrderGroupFront og ON og.TransactionID = od.TransactionID AND og.ComputerID = od.ComputerID AND og.OrderGroupID = od.OrderGroupID" &
                " LEFT JOIN ComputerName c ON c.ComputerID = od.OrderComputerID" &
                " LEFT JOIN OrderProcessDetailFront op ON op.TransactionID = od.TransactionID AND op.ComputerID = od.ComputerID AND op.OrderDetailID = od.OrderDetailID" &
                " LEFT JOIN OrderBookRecord ob ON ob.TransactionID = od.TransactionID AND ob.ComputerID = od.ComputerID AND ob.OrderDetailID = od.OrderDetailID" &
                " LEFT JOIN OrderPrintNoRecord pn ON pn.TransactionID = od.TransactionID AND pn.ComputerID = od.ComputerID AND pn.OrderDetailID = od.OrderDetailID" &
                " LEFT JOIN OrderDetailFront lo ON lo.TransactionID = od.TransactionID AND lo.ComputerID = od.ComputerID AND lo.OrderDetailID = od.OrderLinkID" &
                " LEFT JOIN Products lp ON lp.ProductID = lo.ProductID" &
                " WHERE" & orderFilter & " AND p.ProductSetType NOT IN (14, 15) ORDER BY t.PrinterID, od.OrderDetailID", conn, parameterValues.ToArray())
        dtOrderCommentOrKDS = dbUtil.List("SELECT od.OrderDetailID, od.OrderLinkID AS CommentForOrderID, p.ProductName AS Comment, od.Amount, od.Price, p.ProductSetType," &
                " IFNULL(sm.PrefixTextPrinting, '') AS PrefixTextPrinting, 0 AS ForPrintKDSType" &
                " FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID LEFT JOIN SaleMode sm ON sm.SaleModeID = od.SaleMode" &
                " WHERE" & orderFilter & " AND p.ProductSetType IN (14, 15) ORDER BY od.OrderDetailID", conn, parameterValues.ToArray())
        dtOrderHeader = dbUtil.List("SELECT od.OrderDetailID, s.StaffFirstName FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                " INNER JOIN Staffs s ON s.StaffID = od.OrderStaffID WHERE" & orderFilter & " AND p.DurationTime > 0", conn, parameterValues.ToArray())
        Return dtOrder
    End Function

    Public Function GetOrderForPrintSummaryPrice(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderIDList As String, ByVal dtCustomerPriceAndDiscount As DataTable, ByVal includeComment As Integer, ByVal isCombineProduct As Boolean, ByVal notIncludeOrderForPrinterID As String, ByVal summaryAmountForPrinterID As String, ByVal includeOrderComment As Boolean, ByVal displayPriceAtProductSetParent As Boolean, ByVal assignGroupNoWhenOrder As Boolean, ByVal isFromTempTable As Boolean, ByVal orderFromComID As Integer, ByVal dataFromDepositOrder As Boolean, ByVal dtOrderDetailField As DataTable) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetOrderForDisplayInSelectOwnPrinter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetSummaryPriceHeaderFooter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal headerFooterType As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateOrderStaffComIDAndOrderPrintStatusAndSubmitTime(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal orderDetailIDs As Integer(), transID As Integer, computerID As Integer, orderStaffID As Integer, orderFromComID As Integer, orderFromTableID As Integer, orderPrintStatus As Integer, submitOrderTime As String, skipPrintOrder As Boolean, calculateAllStepProcess As Boolean, printToKitchen As Integer, updateDataInDepositOrderTable As Boolean)
        Dim parameterValues As New List(Of Object) From {transID, computerID, orderStaffID, orderFromComID, orderFromTableID, orderPrintStatus, submitOrderTime}
        dbUtil.ExecuteInTransaction("UPDATE OrderDetailFront SET OrderStaffID = @p2, OrderComputerID = @p3, OrderTableID = @p4, OrderPrintStatus = @p5, SubmitOrderDateTime = @p6" &
                                    " WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID IN (" & InList(String.Join(",", orderDetailIDs), parameterValues) & ")",
                                    conn, transaction, parameterValues.ToArray())
    End Sub

    Public Sub UpdatePrinterIDForPrintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printerIDList As String, ByVal printGroup As Integer, ByVal updateDataInDepositOrderTable As Boolean)
        Dim parameterValues As New List(Of Object) From {transID, computerID, CInt(printerIDList), printGroup}
        dbUtil.ExecuteInTransaction("UPDATE OrderDetailFront SET PrinterID = @p2, PrintGroup = @p3" &
                                    " WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")",
                                    conn, transaction, parameterValues.ToArray())
    End Sub

    Public Function GetMaxPrintNoRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub InsertOrderPrintNoRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal printRecordNo As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    ' Puts the IDs of a comma list ("11, 12") in parameterValues and gives their parameters
    ' ("@p3, @p4"); an empty list gives NULL, which matches nothing.
    Private Function InList(ByVal idList As String, ByVal parameterValues As List(Of Object)) As String
        Dim parameterNames As New List(Of String)
        For Each id As String In idList.Split(","c)
            If id.Trim() = "" Then Continue For
            parameterNames.Add("@p" & parameterValues.Count)
            parameterValues.Add(CInt(id.Trim()))
        Next
        If parameterNames.Count = 0 Then Return "NULL"
        Return String.Join(", ", parameterNames)
    End Function

End Module
