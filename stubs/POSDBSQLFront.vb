' Stand-in for the vendor's POSDBSQLFront assembly: the front's SQL on transactions, staff, products and utilities.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSDBSQLFront

    Public Class POSManageTransaction
        Public Shared Function GetTransactionDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFrontTable As Boolean) As DataTable
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Function GetTransactionSaleMode(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFrontTable As Boolean) As Integer
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Function GetTransactionSaleDate(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As Date
            Throw New NotImplementedException("P-REPRINT")
        End Function

        Public Shared Function GetTableName(dbUtil As CDBUtil, conn As MySqlConnection, tableID As Integer) As String
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Function GetDepositTransactionDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As DataTable
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Function GetBillDetailReferenceNo(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFrontTable As Boolean) As Integer
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Function CreateAndUpdateBillDetailReferenceNo(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, shopID As Integer, saleDate As String) As Integer
            Throw New NotImplementedException("P-SUBMIT")
        End Function
    End Class

    Public Class POSMemberStaff
        Public Shared Function GetStaffDetail(dbUtil As CDBUtil, conn As MySqlConnection, staffID As Integer) As DataTable
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Function GetStaffDetail(dbUtil As CDBUtil, conn As MySqlConnection, staffCode As String) As DataTable
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Function GetMemberDetail(dbUtil As CDBUtil, conn As MySqlConnection, memberID As Integer) As DataTable
            Throw New NotImplementedException("P-FORMS")
        End Function
    End Class

    Public Class POSProductSQL
        Public Shared Function GetProductInProductSet(dbUtil As CDBUtil, conn As MySqlConnection, productID As Integer, saleDate As Date, saleMode As Integer) As DataTable
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Function GetCurrentOutOfStockProduct(dbUtil As CDBUtil, conn As MySqlConnection, whereProductID As String, shopID As Integer) As DataTable
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Sub UpdateOutOfStockProduct(dbUtil As CDBUtil, conn As MySqlConnection, transaction As MySqlTransaction, productID As Integer, shopID As Integer, currentStock As Decimal, updateDateTime As String, staffID As Integer)
            Throw New NotImplementedException("P-SUBMIT")
        End Sub
    End Class

    Public Class POSUtilSQL
        Public Shared Function GetServerCurrentDateTime(dbUtil As CDBUtil, conn As MySqlConnection) As Date
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function GetCurrentSaleDate(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer) As Date
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Sub InsertErrorDetail(dbUtil As CDBUtil, conn As MySqlConnection, errorText As String)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Function IsTableExist(dbUtil As CDBUtil, conn As MySqlConnection, tableName As String) As Boolean
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function GetTableInfo(dbUtil As CDBUtil, conn As MySqlConnection, tableName As String) As DataTable
            Throw New NotImplementedException("P-KDS")
        End Function

        Public Shared Function GetReceiptHeaderOrFooter(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, headerFooterType As Integer) As DataTable
            Throw New NotImplementedException("P-REPRINT")
        End Function

        Public Shared Sub UnLockAllTable(dbUtil As CDBUtil, conn As MySqlConnection)
            Throw New NotImplementedException("P-KDS")
        End Sub
    End Class

End Namespace
