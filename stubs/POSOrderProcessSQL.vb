' Stand-in for the vendor's POSOrderProcessSQL assembly: checker and KDS order processes.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSOrderProcessSQL

    Public Class JobOrderSQL
        Public Shared Function GetTransactionNameForPrintKDS(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As String
            Throw New NotImplementedException("P-KDS")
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

        Public Shared Sub KDS_InsertPrintOrderIntoOrderKDSProcessDetailFront(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal assignSeatWhenOrder As Boolean, ByVal orderStaffID As Integer, ByVal orderDateTime As Date, ByVal tableID As Integer, ByVal saleDate As Date, ByVal shopID As Integer, ByVal orderFromComID As Integer, ByVal startGroupNoOrCommandType As Integer, ByVal isAutoSend As Boolean, ByRef kdsHeaderIDs As Integer(), ByRef refreshKDSIDList As String, orderIDListOrKDSProcessID As String, ByRef kdsHeaderSaleMode As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub KDS_SetAllCanAddDetailInKDSHeaderToCanNotAdd(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub KDS_SetCanAddDetailInKDSHeader(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String, ByVal canAddDetail As Integer, ByVal isFromTempTable As Boolean)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Function KDS_GetHeaderThatNotPrintFromCanStillAddDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
            Throw New NotImplementedException("P-KDS")
        End Function

        Public Shared Sub KDS_PreapreDataForDisplaySummaryProcessDetail(ByVal dtKDSOrder As DataTable)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub KDS_FinishProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderProcessDetailID As Integer, ByVal kdsProcessID As Integer, ByVal kdsID As Integer, ByVal kdsStep As Integer, ByVal nextStep As Integer, ByVal staffID As Integer, ByVal finishDateTime As Date, ByVal keepItemOnKDSLine As Integer, ByVal statusKDSItemIDs As Integer())
            Throw New NotImplementedException("P-KDS")
        End Sub
    End Class

End Namespace
