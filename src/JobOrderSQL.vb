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
        ' GetTableInfo's rows name each column in Field, the same column MovePrintJobsToRealTable
        ' reads. Select finds UseFontType by name, and the check makes the call harmless to
        ' repeat.
        If POSUtilSQL.GetTableInfo(dbUtil, conn, "PrintJobOrderLineDetail").Select("Field = 'UseFontType'").Length > 0 Then Exit Sub
        ' Rows already in the table take the default 0 as their font type.
        dbUtil.Execute("ALTER TABLE PrintJobOrderLineDetail ADD UseFontType INT NOT NULL DEFAULT 0", conn)
    End Sub

    Public Function GetPrintJobOrderFieldData(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        ' One row per column of PrintJobOrderDetail, with its name in Field.
        ' MovePrintJobOrderDetailToRealTable takes this as dtPrintJobOrderField to build its copy
        ' column list, so a column added to the table is copied without code changes.
        Return POSUtilSQL.GetTableInfo(dbUtil, conn, "PrintJobOrderDetail")
    End Function

    Public Function GetPrinterDeviceName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerID As Integer) As String
        ' An unknown printer gives "".
        Dim dtPrinter As DataTable = dbUtil.List("SELECT PrinterDeviceName FROM Printers WHERE PrinterID = @p0", conn, printerID)
        If dtPrinter.Rows.Count = 0 Then Return ""
        Return CStr(dtPrinter.Rows(0)("PrinterDeviceName"))
    End Function

    Public Function GetComputerPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        Dim dtComputer As DataTable = dbUtil.List("SELECT PrinterName FROM ComputerName WHERE ComputerID = @p0", conn, computerID)
        ' A NULL PrinterName and an unknown computer both give "".
        If dtComputer.Rows.Count = 0 OrElse IsDBNull(dtComputer.Rows(0)("PrinterName")) Then Return ""
        Return CStr(dtComputer.Rows(0)("PrinterName"))
    End Function

    Public Function GetCheckerPrinterIDForComputer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        ' The printers whose orders this computer's checker slip lists, as "10, 20" ("" for all).
        Dim dtComputer As DataTable = dbUtil.List("SELECT CheckerPrinterID FROM ComputerName WHERE ComputerID = @p0", conn, computerID)
        ' An unknown computer also gives "", the same value a computer with no printer list has.
        If dtComputer.Rows.Count = 0 Then Return ""
        Return CStr(dtComputer.Rows(0)("CheckerPrinterID"))
    End Function

    Public Function GetPrinterList(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerID As Integer) As DataTable
        ' The printers in use that the front may choose for orders of the given printer ID (-99).
        Return dbUtil.List("SELECT PrinterID, PrinterName, PrinterDeviceName FROM Printers WHERE PrinterStatus = 1 AND PrinterID <> @p0 ORDER BY PrinterID", conn, printerID)
    End Function

    Public Function GetPrinterDetailFronPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerName As String()) As DataTable
        Dim parameterValues As New List(Of Object)
        Dim nameList As String = ""
        ' Each device name gets its own parameter and is trimmed of outer spaces. For example, {"A
        ' ", " B"} gives IN (@p0, @p1), bound to "A" and "B".
        For Each name As String In printerName
            If nameList <> "" Then nameList &= ", "
            nameList &= "@p" & parameterValues.Count
            parameterValues.Add(Trim(name))
        Next
        ' An empty array gives IN (NULL), which matches no printer, instead of IN (), which MySQL
        ' rejects as a syntax error.
        If nameList = "" Then nameList = "NULL"
        Return dbUtil.List("SELECT PrinterID, PrinterName, PrinterDeviceName, PrinterStatus FROM Printers WHERE PrinterDeviceName IN (" & nameList & ")", conn, parameterValues.ToArray())
    End Function

    Public Function GetGroupOfPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerIDList As String) As DataTable
        Dim parameterValues As New List(Of Object)
        ' InList converts each entry with CInt, so a non-numeric entry throws before the query
        ' runs. An empty list returns no rows.
        Return dbUtil.List("SELECT PrinterID, PrinterName FROM Printers WHERE PrinterID IN (" & InList(printerIDList, parameterValues) & ")", conn, parameterValues.ToArray())
    End Function

    Public Function ListGroupOfPrinterDeviceName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerIDList As String, ByVal hasPrinterFromPrintByTableZone As Boolean, ByVal tableID As Integer) As DataTable
        ' With hasPrinterFromPrintByTableZone a printer set by PrinterZone for the zone of the table
        ' gives its device name instead.
        Dim parameterValues As New List(Of Object)
        ' @p0 is the flag itself and sits in the PrinterZone join's ON clause. When it is False,
        ' no zone row joins, zp stays NULL, and IFNULL falls back to the printer's own device
        ' name.
        parameterValues.Add(hasPrinterFromPrintByTableZone)
        parameterValues.Add(tableID)
        ' tn is a join on the single given table, and its ZoneID picks the PrinterZone row for
        ' each printer. The LEFT JOINs keep every listed printer even when the table, its zone or
        ' a zone printer is missing.
        Return dbUtil.List("SELECT p.PrinterID, IFNULL(zp.PrinterDeviceName, p.PrinterDeviceName) AS PrinterDeviceName FROM Printers p" &
                           " LEFT JOIN TableNo tn ON tn.TableID = @p1 LEFT JOIN PrinterZone pz ON @p0 AND pz.PrinterID = p.PrinterID AND pz.ZoneID = tn.ZoneID" &
                           " LEFT JOIN Printers zp ON zp.PrinterID = pz.ZonePrinterID WHERE p.PrinterID IN (" & InList(printerIDList, parameterValues) & ")", conn, parameterValues.ToArray())
    End Function

    Public Function ListPrinterSummaryByComputer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer, ByVal summaryType As Integer) As DataTable
        Return dbUtil.List("SELECT PropertyPrinterDeviceName, ComputerPrinterDeviceName FROM PrinterForSummaryByComputer WHERE ComputerID = @p0 AND SummaryType = @p1", conn, computerID, summaryType)
    End Function

    Public Function ListRedictPrinterFromTablePrinter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        ' Printers that stand in for another: a slip for BackupPrinterDeviceName goes to PrinterDeviceName.
        Return dbUtil.List("SELECT PrinterDeviceName, BackupPrinterDeviceName FROM Printers WHERE BackupPrinterDeviceName <> ''", conn)
    End Function

    Public Function GetStaffDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffIDList As String) As DataTable
        Dim parameterValues As New List(Of Object)
        ' An empty staffIDList becomes IN (NULL) and returns no rows. A non-numeric ID throws in
        ' InList.
        Return dbUtil.List("SELECT StaffID, StaffCode, StaffFirstName, StaffLastName FROM Staffs WHERE StaffID IN (" & InList(staffIDList, parameterValues) & ")", conn, parameterValues.ToArray())
    End Function

    Public Function IsLoginGrant(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffCode As String, ByVal password As String) As DataTable
        ' One row a permission of the staff's role when the code and the password (SHA1 hex) match.
        Return dbUtil.List("SELECT s.StaffID, s.StaffCode, s.StaffFirstName, s.StaffRoleID, s.Activated, rp.PermissionName FROM Staffs s" &
                           " INNER JOIN StaffRolePermission rp ON rp.StaffRoleID = s.StaffRoleID WHERE s.StaffCode = @p0 AND s.StaffPassword = @p1", conn, staffCode, password)
    End Function

    Public Function IsStaffCanAccessThisShop(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffRoleID As Integer, ByVal shopID As Integer) As Boolean
        ' True only when the role has a StaffRoleShop row for that shop. Roles with no rows at all
        ' are denied every shop.
        Return dbUtil.List("SELECT ShopID FROM StaffRoleShop WHERE StaffRoleID = @p0 AND ShopID = @p1", conn, staffRoleID, shopID).Rows.Count > 0
    End Function

    Public Sub UpdateZeroSaleModeInOrderToDineInSaleMode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer)
        ' Only orders with SaleMode 0 change, to 1. Orders already in any other mode keep it, so
        ' running this twice changes nothing more.
        dbUtil.Execute("UPDATE OrderDetailFront SET SaleMode = 1 WHERE TransactionID = @p0 AND ComputerID = @p1 AND SaleMode = 0", conn, transID, computerID)
    End Sub

    Public Function GetNameAndNumberOfCustomer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Return dbUtil.List("SELECT NoCustomer, QueueName FROM OrderTransactionFront WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
    End Function

    Public Function GetTransactionNameAndMemberCode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
        Return dbUtil.List("SELECT TransactionName, MemberCode FROM OrderTransactionFront WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
    End Function

    Public Function GetTableNoForTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
        ' A transaction may have several tables, so several rows can return, sorted by table name.
        ' The inner join drops table IDs that have no TableNo row.
        Return dbUtil.List("SELECT tt.TableID, t.TableName FROM TransactionTable tt INNER JOIN TableNo t ON t.TableID = tt.TableID" &
                           " WHERE tt.TransactionID = @p0 AND tt.ComputerID = @p1 ORDER BY t.TableName", conn, transID, computerID)
    End Function

    Public Function GetTransactionTotalPriceAndDiscountDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderIDList As String, ByVal isFromTempTable As Boolean, ByVal dataFromDepositOrder As Boolean) As DataTable
        ' TotalPrice before and SalePrice after the orders' discounts, of the given orders or, with
        ' an empty list, of the whole transaction.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' Orders with OrderStatusID 3 or 4 are left out of both sums. Discount is taken off the
        ' line total. For example, Price 50, Amount 2 and Discount 10 give TotalPrice 100 and
        ' SalePrice 90.
        Dim sql As String = "SELECT SUM(Price * Amount) AS TotalPrice, SUM(Price * Amount - Discount) AS SalePrice FROM " & SaleTable("OrderDetail", isFromTempTable) &
                            " WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderStatusID NOT IN (3, 4)"
        If orderIDList <> "" Then sql &= " AND OrderDetailID IN (" & InList(orderIDList, parameterValues) & ")"
        ' SUM over no matching rows gives NULL, so the single returned row can hold DBNull in both
        ' columns when no order matches.
        Return dbUtil.List(sql, conn, parameterValues.ToArray())
    End Function

    Public Function GetNoOfSubmitOrderFromTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean) As Integer
        ' The number of the submit being printed: the submits so far are counted once it is done.
        Dim dtTransaction As DataTable = dbUtil.List("SELECT NoOfSubmitOrder + 1 AS NoOfSubmitOrder FROM OrderTransactionFront WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
        ' An unknown transaction gives 0. For example, NoOfSubmitOrder 2 gives 3 for the submit
        ' now being printed.
        If dtTransaction.Rows.Count = 0 Then Return 0
        Return CInt(dtTransaction.Rows(0)("NoOfSubmitOrder"))
    End Function

    Public Sub UpdateNoOfSubmitOrderFromTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean)
        ' The increment is done in SQL, so reading and adding happen in one statement. After it,
        ' GetNoOfSubmitOrderFromTransaction returns one more than before.
        dbUtil.Execute("UPDATE OrderTransactionFront SET NoOfSubmitOrder = NoOfSubmitOrder + 1 WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
    End Sub

    Public Function GetMaxOrderNumberInOrderBookRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As Integer
        ' The number the next submit of the transaction takes in the order book.
        Return CInt(dbUtil.List("SELECT IFNULL(MAX(OrderNumber), 0) + 1 AS NextOrderNumber FROM OrderBookRecord WHERE TransactionID = @p0 AND ComputerID = @p1",
                                conn, transID, computerID).Rows(0)("NextOrderNumber"))
    End Function

    Public Sub InsertNewBookOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal orderDetailID As Integer, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderBookNo As String, ByVal orderNumber As Integer)
        ' MySQL's REPLACE deletes any row that clashes with this one on a primary or unique key
        ' before inserting it. A repeat therefore overwrites instead of failing. It runs in the
        ' caller's transaction.
        dbUtil.ExecuteInTransaction("REPLACE INTO OrderBookRecord (TransactionID, ComputerID, OrderDetailID, OrderBookNo, OrderNumber) VALUES (@p0, @p1, @p2, @p3, @p4)",
                                    conn, transaction, transID, computerID, orderDetailID, orderBookNo, orderNumber)
    End Sub

    Public Sub DeleteExistBookOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal orderDetailID As Integer, ByVal transID As Integer, ByVal computerID As Integer)
        ' Removes the order's book row, if there is one. Unlike InsertNewBookOrder, it runs on its
        ' own, outside any transaction.
        dbUtil.Execute("DELETE FROM OrderBookRecord WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", conn, transID, computerID, orderDetailID)
    End Sub

    Public Function GetProductForUpdateOutOfStockProduct(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String) As DataTable
        ' The products of the given orders with the amount ordered of each.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' Grouping by product, set type and sale mode adds the amounts up. For example, two orders
        ' of one product in the same mode with amounts 1 and 2 give one row with TotalAmount 3.
        ' The same product in two modes stays two rows.
        Return dbUtil.List("SELECT od.ProductID, p.ProductSetType, od.SaleMode, SUM(od.Amount) AS TotalAmount FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                           " WHERE od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")" &
                           " GROUP BY od.ProductID, p.ProductSetType, od.SaleMode", conn, parameterValues.ToArray())
    End Function

    ''' <summary>
    ''' MaterialAmount is the component's amount per product scaled by the order's amount. For
    ''' example, 20 per product and an order of 3 give 60. A product with no components returns no
    ''' rows.
    ''' </summary>
    Public Function GetSelectComponentForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal productID As Integer, ByVal saleMode As Integer, ByVal saleDate As Date, ByVal flag As Boolean, ByVal isFromTempTable As Boolean) As DataTable
        ' What the ordered amount of the product takes of each of its components.
        Return dbUtil.List("SELECT pc.MaterialName, pc.MaterialAmount * od.Amount AS MaterialAmount, pc.UnitSmallName" &
                           " FROM ProductComponent pc INNER JOIN " & SaleTable("OrderDetail", isFromTempTable) & " od ON od.ProductID = pc.ProductID" &
                           " WHERE od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID = @p2 AND pc.ProductID = @p3 ORDER BY pc.MaterialName",
                           conn, transID, computerID, orderDetailID, productID)
    End Function

    ''' <summary>
    ''' Only orders with OrderPrintStatus 0 are listed. Setting another status through
    ''' UpdateOrderStaffComIDAndOrderPrintStatusAndSubmitTime takes an order off this list.
    ''' </summary>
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

    Public Sub InsertAllTransactionDataIntoPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printerIDList As String(), ByVal isFromTempTable As Boolean, ByVal processID As String, ByVal kdsStepList As String, ByVal kdsID As Integer, ByVal isForKDS As Boolean, ByVal option2 As Boolean, ByVal orderFromComID As Integer, ByVal extraPrinterIDList As String(), ByVal forPrintKDSType As Integer)
        ' Each order goes to every printer of its product; an order whose product has no printer
        ' of its own (or lets the front choose) goes to the printer saved with it. printerIDList,
        ' when given, replaces them all; extraPrinterIDList adds printers whose rows carry
        ' forPrintKDSType.
        ' KDS prints pick their orders by process and step instead (JobOrderSQL.KDS.vb).
        If isForKDS Then
            InsertKDSOrderIntoPrinterDetailTemp(dbUtil, conn, transID, computerID, orderDetailIDList, printerIDList, processID, kdsStepList, kdsID)
            Exit Sub
        End If
        ' The table name is put into the SQL as text because table names cannot be bound as
        ' parameters.
        Dim orderDetail As String = SaleTable("OrderDetail", isFromTempTable)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' @p2 is this computer's own ID, stored as PrintFromComputerID. GetOrderForPrint and
        ' DeleteDataInPrinterDetailTemp then see only the rows this computer wrote.
        parameterValues.Add(clsUtilData.POSComputerID)
        Dim orderFilter As String = " od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        ' INSERT IGNORE skips any row that would break a unique or primary key. An order and
        ' printer pair already present is not added twice, and the rest of the batch still goes
        ' in.
        Dim insertInto As String = "INSERT IGNORE INTO PrinterDetailTemp (TransactionID, ComputerID, OrderDetailID, PrinterID, ForPrintKDSType, PrintFromComputerID) "
        ' The array is joined with "," for InList to parse again, so {"3","5"} binds 3 and 5. The
        ' cross join with Printers gives one row per order for each listed printer that exists.
        If printerIDList.Length > 0 Then
            dbUtil.Execute(insertInto & "SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, pr.PrinterID, 0, @p2 FROM " & orderDetail & " od, Printers pr" &
                           " WHERE" & orderFilter & " AND pr.PrinterID IN (" & InList(String.Join(",", printerIDList), parameterValues) & ")", conn, parameterValues.ToArray())
        Else
            ' The second SELECT takes the order's saved PrinterID only when its product has no
            ' printer of 0 or above. A negative saved ID never yields a row. UNION drops exact
            ' duplicates between the two parts.
            dbUtil.Execute(insertInto & "SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, pp.PrinterID, 0, @p2 FROM " & orderDetail & " od" &
                           " INNER JOIN ProductPrinter pp ON pp.ProductID = od.ProductID AND pp.PrinterID >= 0 WHERE" & orderFilter &
                           " UNION SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, od.PrinterID, 0, @p2 FROM " & orderDetail & " od WHERE" & orderFilter &
                           " AND od.PrinterID >= 0 AND NOT EXISTS (SELECT 1 FROM ProductPrinter pp WHERE pp.ProductID = od.ProductID AND pp.PrinterID >= 0)", conn, parameterValues.ToArray())
        End If
        If extraPrinterIDList.Length > 0 Then
            ' forPrintKDSType is appended after the order and printer IDs, so its name comes from
            ' Count - 1. For example, order IDs "10, 11" take @p3 and @p4, printerIDList {"2"}
            ' takes @p5, and the KDS type becomes @p6.
            parameterValues.Add(forPrintKDSType)
            Dim kdsTypeParameter As String = "@p" & (parameterValues.Count - 1)
            ' The extra rows go through the same INSERT IGNORE. An order already sent to one of
            ' these printers keeps its earlier row, with ForPrintKDSType 0.
            dbUtil.Execute(insertInto & "SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, pr.PrinterID, " & kdsTypeParameter & ", @p2 FROM " & orderDetail & " od, Printers pr" &
                           " WHERE" & orderFilter & " AND pr.PrinterID IN (" & InList(String.Join(",", extraPrinterIDList), parameterValues) & ")", conn, parameterValues.ToArray())
        End If
    End Sub

    Public Sub DeleteDataInPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printFromComputerID As Integer)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        parameterValues.Add(printFromComputerID)
        Dim sql As String = "DELETE FROM PrinterDetailTemp WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintFromComputerID = @p2"
        ' With an empty orderDetailIDList, no order filter is added. Every row this computer put
        ' in for the transaction is then deleted, not none.
        If orderDetailIDList <> "" Then sql &= " AND OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        dbUtil.Execute(sql, conn, parameterValues.ToArray())
    End Sub

    Public Sub DropTablePrintOrderDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal orderFromComID As Integer)
        ' Drops the temporary table PrintOrderDetailTemp of this connection when there is one;
        ' nothing in this library creates it, so the call usually finds none.
        dbUtil.Execute("DROP TEMPORARY TABLE IF EXISTS PrintOrderDetailTemp", conn)
    End Sub

    Public Function GetOrderForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal recordInOrderBook As Integer, ByVal hasCheckerSystem As Integer, ByVal displayPriceAtProductSetParent As Boolean, ByVal assignSeatWhenOrder As Boolean, ByVal assignGroupNoWhenOrder As Boolean, ByVal orderFromComID As Integer, ByRef dtOrderHeader As DataTable, ByRef dtOrderCommentOrKDS As DataTable, ByVal isSplitTransaction As Boolean, ByVal hasPrinterFromPrintByTableZone As Boolean, ByVal groupNoOrPropertyValue As Integer, ByVal isFromTempTable As Boolean, ByVal includeSummary As Boolean, ByVal printToKitchen As Integer, ByVal flag As Boolean, ByVal dtOrderDetailField As DataTable) As DataTable
        ' One row for each order and printer it goes to (PrinterDetailTemp); comments come back in
        ' dtOrderCommentOrKDS, once for each kind of printer row of their order (ForPrintKDSType),
        ' and the staff of timed (spa) orders in dtOrderHeader. With hasPrinterFromPrintByTableZone
        ' an order prints on the printer PrinterZone sets for its printer and the zone of the
        ' sale's table, where one is set. isFromTempTable False reads a paid sale's tables.
        Dim orderDetail As String = SaleTable("OrderDetail", isFromTempTable)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' @p2 limits the PrinterDetailTemp join to the rows this computer wrote. @p3 is the zone
        ' flag inside the PrinterZone ON clause, and False leaves pz NULL so the order's own
        ' printer is used.
        parameterValues.Add(clsUtilData.POSComputerID)
        parameterValues.Add(hasPrinterFromPrintByTableZone)
        Dim orderFilter As String = " od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        ' The same expression gives the PrinterID column, joins Printers and sorts the rows. A
        ' zone printer's name, status and property are therefore the ones shown, and rows group by
        ' the printer actually used.
        Dim printerIDColumn As String = "IFNULL(pz.ZonePrinterID, t.PrinterID)"
        ' PrintRecordNo is the highest PrintNo recorded for the order, or -1 when there is none.
        ' TotalAmount adds the amount of every order of the same product in the transaction, not
        ' only the listed ones. Rows with ProductSetType 14 or 15 go to the second query instead.
        Dim dtOrder As DataTable = dbUtil.List("SELECT od.OrderDetailID, od.ProductID, p.ProductName, IFNULL(sm.PrefixTextPrinting, '') AS PrefixTextPrinting, p.ProductSetType," &
                " p.PrintFlexibleProductFromItsOwnPrinter, " & printerIDColumn & " AS PrinterID, IFNULL(pr.PrinterDeviceName, '') AS PrinterName, IFNULL(pr.PrinterStatus, 0) AS PrinterStatus," &
                " IFNULL(pr.PrinterProperty, '') AS PrinterProperty, IFNULL(od.PrintGroup, p.PrintGroup) AS PrintGroup, od.SplitNo, od.OrderLinkID, od.OrderGroupID," &
                " IFNULL(og.GroupNoPrintName, '') AS GroupNoPrintName, p.PrintOrdering, t.ForPrintKDSType, IFNULL(c.ComputerName, '') AS OrderComputerName," &
                " IFNULL(op.ProcessOrderNo, -1) AS ProcessOrderNo, IFNULL(ob.OrderBookNo, '') AS OrderBookNo, IFNULL(ob.OrderNumber, 0) AS OrderNumber," &
                " IFNULL((SELECT MAX(pn.PrintNo) FROM OrderPrintNoRecord pn WHERE pn.TransactionID = od.TransactionID AND pn.ComputerID = od.ComputerID AND pn.OrderDetailID = od.OrderDetailID), -1) AS PrintRecordNo," &
                " p.DurationTime, od.SaleMode, od.Amount, od.Price, od.SeatNo, IFNULL(ts.SeatPrintName, '') AS SeatPrintName, od.Comment," &
                " (SELECT SUM(a.Amount) FROM " & orderDetail & " a WHERE a.TransactionID = od.TransactionID AND a.ComputerID = od.ComputerID AND a.ProductID = od.ProductID) AS TotalAmount," &
                " IFNULL(lp.ProductName, '') AS ProductLinkName, rm.RoomName, rm.RoomCapacity, od.SubRoomNumber, od.SubmitOrderDateTime AS StartTime" &
                " FROM " & orderDetail & " od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                " INNER JOIN PrinterDetailTemp t ON t.TransactionID = od.TransactionID AND t.ComputerID = od.ComputerID AND t.OrderDetailID = od.OrderDetailID AND t.PrintFromComputerID = @p2" &
                " LEFT JOIN " & SaleTable("OrderTransaction", isFromTempTable) & " ot ON ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID" &
                " LEFT JOIN TableNo tn ON tn.TableID = ot.TableID" &
                " LEFT JOIN PrinterZone pz ON @p3 AND pz.PrinterID = t.PrinterID AND pz.ZoneID = tn.ZoneID" &
                " LEFT JOIN Printers pr ON pr.PrinterID = " & printerIDColumn &
                " LEFT JOIN SaleMode sm ON sm.SaleModeID = od.SaleMode" &
                " LEFT JOIN " & SaleTable("OrderGroup", isFromTempTable) & " og ON og.TransactionID = od.TransactionID AND og.ComputerID = od.ComputerID AND og.OrderGroupID = od.OrderGroupID" &
                " LEFT JOIN ComputerName c ON c.ComputerID = od.OrderComputerID" &
                " LEFT JOIN " & SaleTable("OrderProcessDetail", isFromTempTable) & " op ON op.TransactionID = od.TransactionID AND op.ComputerID = od.ComputerID AND op.OrderDetailID = od.OrderDetailID" &
                " LEFT JOIN OrderBookRecord ob ON ob.TransactionID = od.TransactionID AND ob.ComputerID = od.ComputerID AND ob.OrderDetailID = od.OrderDetailID" &
                " LEFT JOIN " & orderDetail & " lo ON lo.TransactionID = od.TransactionID AND lo.ComputerID = od.ComputerID AND lo.OrderDetailID = od.OrderLinkID" &
                " LEFT JOIN Products lp ON lp.ProductID = lo.ProductID" &
                " LEFT JOIN TableSeat ts ON ts.SeatName = od.SeatNo AND od.SeatNo <> ''" &
                " LEFT JOIN Room rm ON rm.RoomID = od.RoomID" &
                " WHERE" & orderFilter & " AND p.ProductSetType NOT IN (14, 15) ORDER BY " & printerIDColumn & ", od.OrderDetailID", conn, parameterValues.ToArray())
        ' Comment rows reach PrinterDetailTemp through their parent, since t.OrderDetailID is
        ' matched to od.OrderLinkID. A comment thus follows the printer rows of the order it
        ' belongs to, and DISTINCT folds parents' rows that share a ForPrintKDSType.
        dtOrderCommentOrKDS = dbUtil.List("SELECT DISTINCT od.OrderDetailID, od.OrderLinkID AS CommentForOrderID, p.ProductName AS Comment, od.Amount, od.Price, p.ProductSetType," &
                " IFNULL(sm.PrefixTextPrinting, '') AS PrefixTextPrinting, t.ForPrintKDSType" &
                " FROM " & orderDetail & " od INNER JOIN Products p ON p.ProductID = od.ProductID LEFT JOIN SaleMode sm ON sm.SaleModeID = od.SaleMode" &
                " INNER JOIN PrinterDetailTemp t ON t.TransactionID = od.TransactionID AND t.ComputerID = od.ComputerID AND t.OrderDetailID = od.OrderLinkID AND t.PrintFromComputerID = @p2" &
                " WHERE" & orderFilter & " AND p.ProductSetType IN (14, 15) ORDER BY od.OrderDetailID", conn, parameterValues.ToArray())
        ' Only orders whose product has DurationTime above 0 get a staff row. The order's
        ' OrderStaffID must exist in Staffs for the inner join to keep it.
        dtOrderHeader = dbUtil.List("SELECT od.OrderDetailID, s.StaffFirstName FROM " & orderDetail & " od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                " INNER JOIN Staffs s ON s.StaffID = od.OrderStaffID WHERE" & orderFilter & " AND p.DurationTime > 0", conn, parameterValues.ToArray())
        Return dtOrder
    End Function

    Public Function GetOrderForPrintSummaryPrice(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderIDList As String, ByVal dtCustomerPriceAndDiscount As DataTable, ByVal includeComment As Integer, ByVal isCombineProduct As Boolean, ByVal notIncludeOrderForPrinterID As String, ByVal summaryAmountForPrinterID As String, ByVal includeOrderComment As Boolean, ByVal displayPriceAtProductSetParent As Boolean, ByVal assignGroupNoWhenOrder As Boolean, ByVal isFromTempTable As Boolean, ByVal orderFromComID As Integer, ByVal dataFromDepositOrder As Boolean, ByVal dtOrderDetailField As DataTable) As DataTable
        ' The orders of the summary slip with their price. Orders printed on a printer of
        ' notIncludeOrderForPrinterID are left out; with summaryAmountForPrinterID only orders
        ' printed there count. isCombineProduct adds up the rows of one product and price;
        ' includeComment 0 leaves the comments out.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        Dim orderFilter As String = " od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID IN (" & InList(orderIDList, parameterValues) & ")"
        ' Each PrintsOnPrinterOf call binds its IDs twice, once per IN list. For example, "2"
        ' after order IDs @p2 and @p3 becomes @p4 and @p5. The filters combine, so both lists can
        ' narrow the same summary.
        If notIncludeOrderForPrinterID <> "" Then orderFilter &= " AND NOT " & PrintsOnPrinterOf(notIncludeOrderForPrinterID, parameterValues)
        If summaryAmountForPrinterID <> "" Then orderFilter &= " AND " & PrintsOnPrinterOf(summaryAmountForPrinterID, parameterValues)
        If includeComment = 0 Then orderFilter &= " AND p.ProductSetType NOT IN (14, 15)"
        Dim columns As String = "od.OrderLinkID, od.OrderGroupID, IFNULL(og.GroupNoPrintName, '') AS GroupNoPrintName, p.ProductName, p.ProductSetType, p.DurationTime," &
                                " od.Price, IFNULL(sm.PrefixTextPrinting, '') AS PrefixTextPrinting"
        Dim fromOrders As String = " FROM " & SaleTable("OrderDetail", isFromTempTable) & " od INNER JOIN Products p ON p.ProductID = od.ProductID LEFT JOIN SaleMode sm ON sm.SaleModeID = od.SaleMode" &
                                   " LEFT JOIN " & SaleTable("OrderGroup", isFromTempTable) & " og ON og.TransactionID = od.TransactionID AND og.ComputerID = od.ComputerID AND og.OrderGroupID = od.OrderGroupID WHERE" & orderFilter
        ' Combined rows are keyed on product, price, sale mode, link and group, so one product at
        ' two prices stays two rows. The smallest OrderDetailID names and orders each row. For
        ' example, orders 11 and 14 of amount 1 give OrderDetailID 11 and Amount 2.
        If isCombineProduct Then
            Return dbUtil.List("SELECT MIN(od.OrderDetailID) AS OrderDetailID, SUM(od.Amount) AS Amount, MAX(od.SubmitOrderDateTime) AS SubmitOrderDateTime, " & columns & fromOrders &
                               " GROUP BY od.ProductID, od.Price, od.SaleMode, od.OrderLinkID, od.OrderGroupID, og.GroupNoPrintName, p.ProductName, p.ProductSetType, p.DurationTime, sm.PrefixTextPrinting" &
                               " ORDER BY od.OrderGroupID, MIN(od.OrderDetailID)", conn, parameterValues.ToArray())
        End If
        ' Without combining, each order is its own row, sorted by group and then by OrderDetailID,
        ' like the combined case.
        Return dbUtil.List("SELECT od.OrderDetailID, od.Amount, od.SubmitOrderDateTime, " & columns & fromOrders & " ORDER BY od.OrderGroupID, od.OrderDetailID", conn, parameterValues.ToArray())
    End Function

    Public Function GetOrderForDisplayInSelectOwnPrinter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String) As DataTable
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' These are the rows for the front's choice of printer per order, in OrderDetailID order.
        ' An empty list returns none.
        Return dbUtil.List("SELECT od.OrderDetailID, p.ProductName, od.Amount AS ProductAmount FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                           " WHERE od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ") ORDER BY od.OrderDetailID",
                           conn, parameterValues.ToArray())
    End Function

    Public Function GetSummaryPriceHeaderFooter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal headerFooterType As Integer) As DataTable
        Return POSUtilSQL.GetReceiptHeaderOrFooter(dbUtil, conn, shopID, headerFooterType)
    End Function

    Public Sub UpdateOrderStaffComIDAndOrderPrintStatusAndSubmitTime(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal orderDetailIDs As Integer(), ByVal transID As Integer, ByVal computerID As Integer, ByVal orderStaffID As Integer, ByVal orderFromComID As Integer, ByVal orderFromTableID As Integer, ByVal orderPrintStatus As Integer, ByVal submitOrderTime As String, ByVal skipPrintOrder As Boolean, ByVal calculateAllStepProcess As Boolean, ByVal printToKitchen As Integer, ByVal updateDataInDepositOrderTable As Boolean)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        parameterValues.Add(orderStaffID)
        parameterValues.Add(orderFromComID)
        parameterValues.Add(orderFromTableID)
        parameterValues.Add(orderPrintStatus)
        parameterValues.Add(submitOrderTime)
        ' The seven fixed values take @p0 to @p6, so the order IDs start at @p7. The integer array
        ' is joined with "," for InList to parse again, and the update runs in the caller's
        ' transaction.
        dbUtil.ExecuteInTransaction("UPDATE OrderDetailFront SET OrderStaffID = @p2, OrderComputerID = @p3, OrderTableID = @p4, OrderPrintStatus = @p5, SubmitOrderDateTime = @p6" &
                                    " WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID IN (" & InList(String.Join(",", orderDetailIDs), parameterValues) & ")",
                                    conn, transaction, parameterValues.ToArray())
    End Sub

    Public Sub UpdatePrinterIDForPrintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printerID As String, ByVal printGroup As Integer, ByVal updateDataInDepositOrderTable As Boolean)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' printerID arrives as text and is converted here, so a non-numeric value throws before
        ' any SQL runs.
        parameterValues.Add(CInt(printerID))
        parameterValues.Add(printGroup)
        dbUtil.ExecuteInTransaction("UPDATE OrderDetailFront SET PrinterID = @p2, PrintGroup = @p3" &
                                    " WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")",
                                    conn, transaction, parameterValues.ToArray())
    End Sub

    Public Function GetMaxPrintNoRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As Integer
        ' IFNULL turns the NULL MAX of an empty set into 0. A transaction with no record therefore
        ' gives 0 instead of DBNull, and CInt does not fail.
        Return CInt(dbUtil.List("SELECT IFNULL(MAX(PrintNo), 0) AS MaxPrintNo FROM OrderPrintNoRecord WHERE TransactionID = @p0 AND ComputerID = @p1",
                                conn, transID, computerID).Rows(0)("MaxPrintNo"))
    End Function

    Public Sub InsertOrderPrintNoRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal printRecordNo As Integer)
        ' INSERT IGNORE skips a row that would break a unique or primary key, so recording the
        ' same order and number again does not raise an error.
        dbUtil.Execute("INSERT IGNORE INTO OrderPrintNoRecord (TransactionID, ComputerID, OrderDetailID, PrintNo) VALUES (@p0, @p1, @p2, @p3)",
                       conn, transID, computerID, orderDetailID, printRecordNo)
    End Sub

    ''' <summary>
    ''' The staff at work in the shop's sale day, for the front to pick who ordered.
    ''' </summary>
    Public Function ListStaffInWorkingSession(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As Date) As DataTable
        ' Only activated staff are listed, sorted by code. The join has no DISTINCT, so a staff
        ' member with several session rows that day appears once per row.
        Return dbUtil.List("SELECT s.StaffID, s.StaffCode, s.StaffFirstName, s.StaffLastName FROM StaffWorkingSession w INNER JOIN Staffs s ON s.StaffID = w.StaffID" &
                           " WHERE w.ShopID = @p0 AND w.SaleDate = @p1 AND s.Activated = 1 ORDER BY s.StaffCode", conn, shopID, saleDate.Date)
    End Function

    ' Whether the order od prints on one of the printers of the list: a printer of its product or
    ' the one saved with it.
    Private Function PrintsOnPrinterOf(ByVal printerIDList As String, ByVal parameterValues As List(Of Object)) As String
        ' The list is bound twice, once per IN list, so it adds two sets of parameters. IFNULL
        ' makes an order with no saved printer compare as -1. The surrounding SQL must call the
        ' order table od.
        Return "(EXISTS (SELECT 1 FROM ProductPrinter pp WHERE pp.ProductID = od.ProductID AND pp.PrinterID IN (" & InList(printerIDList, parameterValues) & "))" &
               " OR IFNULL(od.PrinterID, -1) IN (" & InList(printerIDList, parameterValues) & "))"
    End Function

    ' A sale's table by its name: the front's while the sale is open ("OrderDetailFront"), the
    ' name without "Front" once it is paid ("OrderDetail").
    Private Function SaleTable(ByVal tableName As String, ByVal isFrontTable As Boolean) As String
        ' For example, ("OrderDetail", True) gives "OrderDetailFront", and ("OrderDetail", False)
        ' gives "OrderDetail".
        If isFrontTable Then
            Return tableName & "Front"
        End If
        Return tableName
    End Function

    ' The OrderDetailID column of the rows as a comma list ("11, 12"; "" for none).
    Private Function JoinOrderDetailIDs(ByVal dtOrder As DataTable) As String
        Dim orderDetailIDs As New List(Of String)
        For Each orderRow As DataRow In dtOrder.Rows
            ' The IDs keep the row order of the query, so the text is sorted only when the query
            ' is.
            orderDetailIDs.Add(CStr(orderRow("OrderDetailID")))
        Next
        Return String.Join(", ", orderDetailIDs)
    End Function

    ' Puts the IDs of a comma list ("11, 12") in parameterValues and gives their parameters
    ' ("@p3, @p4"); an empty list gives NULL, which matches nothing.
    Private Function InList(ByVal idList As String, ByVal parameterValues As List(Of Object)) As String
        Dim parameterNames As New List(Of String)
        For Each id As String In idList.Split(","c)
            ' Blank entries are skipped, so "11,,12" and "11, " both work. Each entry is converted
            ' with CInt, so only integers are bound, and a non-numeric entry throws.
            If id.Trim() = "" Then Continue For
            ' The name is taken before Add, so it equals the value's index in the list. For
            ' example, with two values already present, "11, 12" gives "@p2, @p3".
            parameterNames.Add("@p" & parameterValues.Count)
            parameterValues.Add(CInt(id.Trim()))
        Next
        If parameterNames.Count = 0 Then Return "NULL"
        Return String.Join(", ", parameterNames)
    End Function

End Module
