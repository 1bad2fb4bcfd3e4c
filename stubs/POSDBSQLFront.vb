' Stand-in for the vendor's POSDBSQLFront assembly: the front's SQL on transactions, staff, products and utilities.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSDBSQLFront

    Public Class POSManageTransaction
        Public Shared Function GetTransactionDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean) As DataTable
            ' isFrontTable False reads a paid sale's table.
            Dim transactionTable As String = "OrderTransaction"
            If isFrontTable Then transactionTable = "OrderTransactionFront"
            Return dbUtil.List("SELECT ShopID, SaleDate, SaleMode, TableID, IsSplitTransaction, ServiceCharge, ServiceChargeVAT, TransactionExcludeVAT," &
                               " NoCustomer, TransactionName, NoPrintBillDetail, MemberDiscountID" &
                               " FROM " & transactionTable & " WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
        End Function

        Public Shared Function GetTransactionSaleMode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean) As Integer
            Dim dtTransaction As DataTable = GetTransactionDetail(dbUtil, conn, transID, computerID, isFrontTable)
            If dtTransaction.Rows.Count = 0 Then Return 0
            Return CInt(dtTransaction.Rows(0)("SaleMode"))
        End Function

        Public Shared Function GetTransactionSaleDate(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As Date
            Return CDate(GetTransactionDetail(dbUtil, conn, transID, computerID, True).Rows(0)("SaleDate"))
        End Function

        Public Shared Function GetTableName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableID As Integer) As String
            Dim dtTable As DataTable = dbUtil.List("SELECT TableName FROM TableNo WHERE TableID = @p0", conn, tableID)
            If dtTable.Rows.Count = 0 Then Return ""
            Return CStr(dtTable.Rows(0)("TableName"))
        End Function

        Public Shared Function GetDepositTransactionDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
            Return dbUtil.List("SELECT d.PickupDate, d.PickupTime, t.TransactionName FROM DepositTransaction d INNER JOIN OrderTransactionFront t" &
                               " ON t.TransactionID = d.TransactionID AND t.ComputerID = d.ComputerID WHERE d.TransactionID = @p0 AND d.ComputerID = @p1", conn, transID, computerID)
        End Function

        Public Shared Function GetBillDetailReferenceNo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean) As Integer
            Dim dtTransaction As DataTable = dbUtil.List("SELECT BillReferenceNo FROM OrderTransactionFront WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
            If dtTransaction.Rows.Count = 0 Then Return 0
            Return CInt(dtTransaction.Rows(0)("BillReferenceNo"))
        End Function

        Public Shared Function CreateAndUpdateBillDetailReferenceNo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal shopID As Integer, ByVal saleDate As String) As Integer
            ' The next reference number of the shop's sale day goes to the transaction.
            dbUtil.Execute("UPDATE OrderTransactionFront t, (SELECT IFNULL(MAX(BillReferenceNo), 0) + 1 AS NextNo FROM OrderTransactionFront WHERE ShopID = @p2 AND SaleDate = @p3) n" &
                           " SET t.BillReferenceNo = n.NextNo WHERE t.TransactionID = @p0 AND t.ComputerID = @p1", conn, transID, computerID, shopID, saleDate)
            Return GetBillDetailReferenceNo(dbUtil, conn, transID, computerID, True)
        End Function
    End Class

    Public Class POSMemberStaff
        Public Shared Function GetStaffDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffID As Integer) As DataTable
            Return dbUtil.List("SELECT StaffID, StaffCode, StaffFirstName, StaffLastName, Activated FROM Staffs WHERE StaffID = @p0", conn, staffID)
        End Function

        Public Shared Function GetStaffDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffCode As String) As DataTable
            Return dbUtil.List("SELECT StaffID, StaffCode, StaffFirstName, StaffLastName, Activated FROM Staffs WHERE StaffCode = @p0", conn, staffCode)
        End Function

        Public Shared Function GetMemberDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal memberID As Integer) As DataTable
            Return dbUtil.List("SELECT MemberID, MemberCode, MemberFirstName, MemberLastName, MemberBirthDay FROM Members WHERE MemberID = @p0", conn, memberID)
        End Function
    End Class

    Public Class POSProductSQL
        Public Shared Function GetProductInProductSet(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal productID As Integer, ByVal saleDate As Date, ByVal saleMode As Integer) As DataTable
            Return dbUtil.List("SELECT ProductID, ProductAmount FROM ProductSetItem WHERE SetProductID = @p0", conn, productID)
        End Function

        Public Shared Function GetCurrentOutOfStockProduct(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal whereProductID As String, ByVal shopID As Integer) As DataTable
            ' whereProductID is a comma list of product IDs.
            Dim parameterValues As New List(Of Object) From {shopID}
            Dim parameterNames As New List(Of String)
            For Each productID As String In whereProductID.Split(","c)
                parameterNames.Add("@p" & parameterValues.Count)
                parameterValues.Add(CInt(productID.Trim()))
            Next
            Return dbUtil.List("SELECT ProductID, CurrentStock FROM ProductStock WHERE ShopID = @p0 AND ProductID IN (" & String.Join(", ", parameterNames) & ")", conn, parameterValues.ToArray())
        End Function

        Public Shared Sub UpdateOutOfStockProduct(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal productID As Integer, ByVal shopID As Integer, ByVal currentStock As Decimal, ByVal updateDateTime As String, ByVal staffID As Integer)
            dbUtil.ExecuteInTransaction("UPDATE ProductStock SET CurrentStock = @p2, UpdateDateTime = @p3, UpdateStaffID = @p4 WHERE ProductID = @p0 AND ShopID = @p1",
                                        conn, transaction, productID, shopID, currentStock, updateDateTime, staffID)
        End Sub
    End Class

    Public Class POSUtilSQL
        Public Shared Function GetServerCurrentDateTime(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As Date
            Return CDate(dbUtil.List("SELECT NOW() AS ServerDateTime", conn).Rows(0)("ServerDateTime"))
        End Function

        Public Shared Function GetCurrentSaleDate(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer) As Date
            Dim dtSaleDate As DataTable = dbUtil.List("SELECT MAX(SaleDate) AS SaleDate FROM SaleDateOfShop WHERE ShopID = @p0 AND IsEndDay = 0", conn, shopID)
            If IsDBNull(dtSaleDate.Rows(0)("SaleDate")) Then Return GetServerCurrentDateTime(dbUtil, conn).Date
            Return CDate(dtSaleDate.Rows(0)("SaleDate"))
        End Function

        Public Shared Sub InsertErrorDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal errorText As String)
            dbUtil.Execute("INSERT INTO ErrorDetail (ErrorText, ErrorDateTime) VALUES (@p0, NOW())", conn, errorText)
        End Sub

        Public Shared Function IsTableExist(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableName As String) As Boolean
            Return dbUtil.List("SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @p0", conn, tableName).Rows.Count > 0
        End Function

        Public Shared Function GetTableInfo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableName As String) As DataTable
            ' The columns of the table, one row each, as SHOW COLUMNS gives them.
            Return dbUtil.List("SELECT COLUMN_NAME AS Field, COLUMN_TYPE AS Type, IS_NULLABLE AS `Null`, COLUMN_KEY AS `Key`, COLUMN_DEFAULT AS `Default`, EXTRA AS Extra" &
                               " FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @p0 ORDER BY ORDINAL_POSITION", conn, tableName)
        End Function

        Public Shared Function GetReceiptHeaderOrFooter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal headerFooterType As Integer) As DataTable
            Return dbUtil.List("SELECT TextInLine FROM ReceiptHeaderFooter WHERE ShopID = @p0 AND HeaderFooterType = @p1 ORDER BY LineNo", conn, shopID, headerFooterType)
        End Function

        Public Shared Sub UnLockAllTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
            dbUtil.Execute("UNLOCK TABLES", conn)
        End Sub
    End Class

End Namespace
