Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The SQL of reprints, move-table slips and the reprint history.
''' </summary>
Partial Public Module JobOrderSQL
    Public Function GetComputerName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetTransactionQueueNo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetMoveTableFromTransactionDetailFromMoveToTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal moveToTransID As Integer, ByVal moveToComputerID As Integer, ByVal moveOrderIDList As String, ByVal isFromTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetListOfOrderDetailID(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal statusList As String) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetOrderDetailIDFromOrderLink(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isFromFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetReprintHeaderText(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal frontFunctionID As Integer, ByVal shopID As Integer) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Sub UpdateNoReprintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal noReprint As Integer, ByVal isFromTempTable As Boolean, ByVal isEditWithPromotionCard As Boolean)
        Throw New NotImplementedException("P-REPRINT")
    End Sub

    Public Sub InsertReprintOrderHistory(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal tableID As Integer, ByVal productID As Integer, ByVal productName As String, ByVal amount As Decimal, ByVal reprintComputerID As Integer, ByVal staffID As Integer, ByVal reprintDateTime As String, ByVal frontFunctionID As Integer)
        Throw New NotImplementedException("P-REPRINT")
    End Sub

    Public Function GetPrintNoRecordForPrintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

End Module
