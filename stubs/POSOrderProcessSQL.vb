' Stand-in for the vendor's POSOrderProcessSQL assembly: checker and KDS order processes.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSOrderProcessSQL

    Public Class JobOrderSQL
        Public Shared Function GetTransactionNameForPrintKDS(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As String
            Dim dtTransaction As DataTable = dbUtil.List("SELECT TransactionName FROM OrderTransactionFront WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
            If dtTransaction.Rows.Count = 0 OrElse IsDBNull(dtTransaction.Rows(0)("TransactionName")) Then Return ""
            Return CStr(dtTransaction.Rows(0)("TransactionName"))
        End Function
    End Class

    Public Class POSOrderProcessSQL
        Public Shared Sub InsertPrintOrderIntoOrderProcessDetailFront(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal tableID As Integer, ByVal saleDate As Date, ByVal shopID As Integer, ByVal orderFromComID As Integer, ByVal startGroupNo As Short)
            ' Each order sent (not its comments) gets the next checker number of the shop's sale day.
            Dim dtOrder As DataTable = dbUtil.List("SELECT od.OrderDetailID FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                                                   " WHERE od.TransactionID = @p0 AND od.ComputerID = @p1 AND p.ProductSetType NOT IN (14, 15)" &
                                                   " AND NOT EXISTS (SELECT 1 FROM OrderProcessDetailFront op WHERE op.TransactionID = od.TransactionID AND op.ComputerID = od.ComputerID AND op.OrderDetailID = od.OrderDetailID)" &
                                                   " ORDER BY od.OrderDetailID", conn, transID, computerID)
            Dim orderDetailIDs As New List(Of Integer)(Array.ConvertAll(orderDetailIDList.Split(","c), Function(id) CInt(id.Trim())))
            For Each orderRow As DataRow In dtOrder.Rows
                If Not orderDetailIDs.Contains(CInt(orderRow("OrderDetailID"))) Then Continue For
                dbUtil.Execute("INSERT INTO OrderProcessDetailFront (TransactionID, ComputerID, OrderDetailID, ShopID, SaleDate, ProcessOrderNo, TableID, GroupNo, OrderFromComputerID)" &
                               " SELECT @p0, @p1, @p2, @p3, @p4, IFNULL(MAX(ProcessOrderNo), 0) + 1, @p5, @p6, @p7 FROM OrderProcessDetailFront WHERE ShopID = @p3 AND SaleDate = @p4",
                               conn, transID, computerID, orderRow("OrderDetailID"), shopID, saleDate.Date, tableID, startGroupNo, orderFromComID)
            Next
        End Sub

        Public Shared Sub KDS_InsertPrintOrderIntoOrderKDSProcessDetailFront(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal assignSeatWhenOrder As Boolean, ByVal orderStaffID As Integer, ByVal orderDateTime As Date, ByVal tableID As Integer, ByVal saleDate As Date, ByVal shopID As Integer, ByVal orderFromComID As Integer, ByVal startGroupNoOrCommandType As Integer, ByVal isAutoSend As Boolean, ByRef kdsHeaderIDs As Integer(), ByRef refreshKDSIDList As String, ByRef kdsOrderIDList As String, ByRef kdsHeaderSaleMode As Integer)
            ' Each order of the list not on the KDS yet (not its comments), when it has a kitchen
            ' printer, goes to the KDS screen of that printer (step 1) and to the checker screen
            ' (step 99, KDSID 0), in a process of its sale mode: a new one, or with isAutoSend the
            ' sale's process still open for orders. Out: the processes, the KDS screens to
            ' refresh, the orders put on the KDS less their free items ("1, 2") and the sale mode
            ' of the last process.
            Dim orderDetailIDs As New List(Of Integer)(Array.ConvertAll(orderDetailIDList.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries), Function(id) CInt(id.Trim())))
            Dim dtOrder As DataTable = dbUtil.List("SELECT od.OrderDetailID, od.SaleMode, p.ProductSetType, IFNULL(od.PrinterID, (SELECT MIN(pp.PrinterID) FROM ProductPrinter pp WHERE pp.ProductID = od.ProductID)) AS PrinterID," &
                                                   " IFNULL(s.SeatID, 0) AS SeatID FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                                                   " LEFT JOIN TableSeat s ON s.SeatName = od.SeatNo AND od.SeatNo <> ''" &
                                                   " WHERE od.TransactionID = @p0 AND od.ComputerID = @p1 AND p.ProductSetType NOT IN (14, 15)" &
                                                   " AND NOT EXISTS (SELECT 1 FROM KDS_OrderProcessDetailFront kd WHERE kd.TransactionID = od.TransactionID AND kd.ComputerID = od.ComputerID AND kd.OrderDetailID = od.OrderDetailID)" &
                                                   " ORDER BY od.SaleMode, od.OrderDetailID", conn, transID, computerID)
            Dim processIDs As New List(Of Integer)
            Dim kdsIDs As New List(Of Integer)
            Dim kdsOrderIDs As New List(Of Integer)
            Dim processID As Integer
            kdsHeaderSaleMode = 0
            For Each orderRow As DataRow In dtOrder.Rows
                If Not orderDetailIDs.Contains(CInt(orderRow("OrderDetailID"))) OrElse IsDBNull(orderRow("PrinterID")) OrElse CInt(orderRow("PrinterID")) <= 0 Then Continue For
                If processIDs.Count = 0 OrElse CInt(orderRow("SaleMode")) <> kdsHeaderSaleMode Then
                    kdsHeaderSaleMode = CInt(orderRow("SaleMode"))
                    processID = KDS_ProcessForOrders(dbUtil, conn, transID, computerID, kdsHeaderSaleMode, tableID, saleDate, shopID, orderFromComID, orderDateTime, isAutoSend)
                    If Not processIDs.Contains(processID) Then processIDs.Add(processID)
                End If
                For Each kdsID As Integer In New Integer() {CInt(orderRow("PrinterID")), 0}
                    dbUtil.Execute("INSERT INTO KDS_OrderProcessDetailFront (TransactionID, ComputerID, OrderDetailID, KDSStep, ProcessID, KDSID, PrinterID, SeatID, OrderDateTime, SubmitOrderStaffID)" &
                                   " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)", conn, transID, computerID, orderRow("OrderDetailID"), If(kdsID = 0, 99, 1),
                                   processID, kdsID, orderRow("PrinterID"), orderRow("SeatID"), orderDateTime, orderStaffID)
                    If Not kdsIDs.Contains(kdsID) Then kdsIDs.Add(kdsID)
                Next
                If CInt(orderRow("ProductSetType")) <> POSTypeClass.ProductSetType.SingleProductInSelectProductForFree Then kdsOrderIDs.Add(CInt(orderRow("OrderDetailID")))
            Next
            kdsHeaderIDs = processIDs.ToArray()
            refreshKDSIDList = String.Join(", ", kdsIDs)
            kdsOrderIDList = String.Join(", ", kdsOrderIDs)
        End Sub

        ' The process the orders of a sale mode join: with isAutoSend the sale's latest one still
        ' open for orders, else a new one numbered after the sale's and the shop's day's last.
        Private Shared Function KDS_ProcessForOrders(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal saleMode As Integer, ByVal tableID As Integer, ByVal saleDate As Date, ByVal shopID As Integer, ByVal orderFromComID As Integer, ByVal orderDateTime As Date, ByVal isAutoSend As Boolean) As Integer
            If isAutoSend Then
                Dim dtOpen As DataTable = dbUtil.List("SELECT MAX(ProcessID) AS ProcessID FROM KDS_OrderProcessFront WHERE TransactionID = @p0 AND ComputerID = @p1 AND SaleModeID = @p2" &
                                                      " AND AddDetailStatus < 2 AND ProcessFinishTime IS NULL", conn, transID, computerID, saleMode)
                If Not IsDBNull(dtOpen.Rows(0)("ProcessID")) Then Return CInt(dtOpen.Rows(0)("ProcessID"))
            End If
            Dim processID As Integer = CInt(dbUtil.List("SELECT IFNULL(MAX(ProcessID), 0) + 1 AS ProcessID FROM KDS_OrderProcessFront WHERE TransactionID = @p0 AND ComputerID = @p1",
                                                        conn, transID, computerID).Rows(0)("ProcessID"))
            dbUtil.Execute("INSERT INTO KDS_OrderProcessFront (TransactionID, ComputerID, ProcessID, ShopID, SaleDate, SaleModeID, TableID, KDSOrderNo, OrderFromComputerID, AddDetailStatus, ProcessStartTime)" &
                           " SELECT @p0, @p1, @p2, @p3, @p4, @p5, @p6, IFNULL(MAX(KDSOrderNo), 0) + 1, @p7, @p8, @p9 FROM KDS_OrderProcessFront WHERE ShopID = @p3 AND SaleDate = @p4",
                           conn, transID, computerID, processID, shopID, saleDate.Date, saleMode, tableID, orderFromComID, If(isAutoSend, 0, 2), orderDateTime)
            Return processID
        End Function

        Public Shared Sub KDS_SetAllCanAddDetailInKDSHeaderToCanNotAdd(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer)
            dbUtil.Execute("UPDATE KDS_OrderProcessFront SET AddDetailStatus = 2 WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
        End Sub

        Public Shared Sub KDS_SetCanAddDetailInKDSHeader(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String, ByVal canAddDetail As Integer, ByVal isFromTempTable As Boolean)
            ' canAddDetail is the AddDetailStatus to set (1: summary printed, still open for orders).
            For Each processID As String In processIDList.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                dbUtil.Execute("UPDATE KDS_OrderProcessFront SET AddDetailStatus = @p2 WHERE TransactionID = @p0 AND ComputerID = @p1 AND ProcessID = @p3",
                               conn, transID, computerID, canAddDetail, CInt(processID.Trim()))
            Next
        End Sub

        Public Shared Function KDS_GetHeaderThatNotPrintFromCanStillAddDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
            Return dbUtil.List("SELECT ProcessID FROM KDS_OrderProcessFront WHERE TransactionID = @p0 AND ComputerID = @p1 AND AddDetailStatus = 0 ORDER BY ProcessID",
                               conn, transID, computerID)
        End Function

        Public Shared Sub KDS_PreapreDataForDisplaySummaryProcessDetail(ByVal dtKDSOrder As DataTable)
            ' A summary lists each product of a process once a printer: the rows of the same
            ' product, comment, seat and status are added into the first of them.
            Dim firstRows As New Dictionary(Of String, DataRow)
            Dim addedRows As New List(Of DataRow)
            For Each orderRow As DataRow In dtKDSOrder.Rows
                Dim key As String = String.Join(vbTab, orderRow("OrderPrinterID"), orderRow("ProcessID"), orderRow("ProductHeaderName"), orderRow("ProductName"),
                                                orderRow("ProductComment"), orderRow("SeatNo"), orderRow("KDSStatus"))
                If firstRows.ContainsKey(key) Then
                    firstRows(key)("ProductAmount") = CDec(firstRows(key)("ProductAmount")) + CDec(orderRow("ProductAmount"))
                    addedRows.Add(orderRow)
                Else
                    firstRows.Add(key, orderRow)
                End If
            Next
            For Each orderRow As DataRow In addedRows
                dtKDSOrder.Rows.Remove(orderRow)
            Next
        End Sub

        Public Shared Sub KDS_FinishProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderProcessDetailID As Integer, ByVal kdsProcessID As Integer, ByVal kdsID As Integer, ByVal kdsStep As Integer, ByVal nextStep As Integer, ByVal staffID As Integer, ByVal finishDateTime As Date, ByVal keepItemOnKDSLine As Integer, ByVal statusKDSItemIDs As Integer())
            ' Finishes the process's open rows (a row never started starts then too), then the
            ' process. The library finishes whole processes: it passes -1, -1 and 0 for the order,
            ' KDS screen and step, and no next step or item statuses (the KDS screens' work).
            dbUtil.Execute("UPDATE KDS_OrderProcessDetailFront SET KDSStatus = 2, KDSStartTime = IFNULL(KDSStartTime, @p4), KDSFinishTime = @p4, FinishStaffID = @p3" &
                           " WHERE TransactionID = @p0 AND ComputerID = @p1 AND ProcessID = @p2 AND KDSStatus IN (0, 1)", conn, transID, computerID, kdsProcessID, staffID, finishDateTime)
            dbUtil.Execute("UPDATE KDS_OrderProcessFront SET ProcessFinishTime = @p4, ProcessFinishStaffID = @p3 WHERE TransactionID = @p0 AND ComputerID = @p1 AND ProcessID = @p2" &
                           " AND ProcessFinishTime IS NULL", conn, transID, computerID, kdsProcessID, staffID, finishDateTime)
        End Sub
    End Class

End Namespace
