Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The SQL of print jobs kept in the database for the print manager and the web service.
''' </summary>
Partial Public Module JobOrderSQL
    Public Function IsComputerMobileOriOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As Boolean
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetPrintJobOrderPrintNo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal saleDate As Date, ByVal isForKDS As Boolean) As Integer
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GenerateStringForAddPrintJobOrderLineDetail(ByVal transID As Integer, ByVal computerID As Integer, ByVal printNo As Integer, ByVal lineNo As Integer, ByVal printAtLeft As String, ByVal printAtCenter As String, ByVal printAtRight As String, ByVal extraText As String, ByVal lineType As Integer, ByVal useFontType As Integer, ByVal isPrintRedColor As Integer, ByVal isPrintSummary As Integer, ByVal printerID As Integer, ByVal printerName As String, ByVal printerProperty As String, ByVal saleDate As String) As String
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GenerateStringForAddPrintJobOrder(ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal printNo As Integer, ByVal isPrintSummary As Integer, ByVal insertDateTime As String, ByVal saleDate As String, ByVal orderFromComID As Integer, ByVal printStatus As Integer) As String
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Sub AddDataIntoPrintJobLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal valuesSQL As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub AddDataIntoPrintJobDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal valuesSQL As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Function GetAllTransactionPrintNoInJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerIDList As String, ByVal saleDate As Date) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetAllTransactionPrintJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerIDList As String, ByVal saleDate As Date) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetPrintJobOrderLineDetailForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal printerID As Integer, ByVal printDateTime As Date, ByVal flag As Boolean, ByVal groupOfPrintNo As String) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Sub UpdatePrinterNameInPrintJobOrderLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal groupOfPrintNo As String, ByVal printerName As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub MovePrintJobOrderDetailToRealTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal dtPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal serverDateTime As String, ByVal printComputerID As Integer, ByVal printStatus As Integer)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub UpdatePrintJobOrderStatus(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printStatus As Integer, ByVal isFrontTable As Boolean, ByVal isForKDS As Boolean)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub InsertPrintJobOrderRecordLog(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal printComputerID As Integer, ByVal isForKDS As Boolean)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Function ListTransactionInPrintJobOrderLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As Date, ByVal isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Sub SendMessageToPrintManager(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal fromComputerID As Integer, ByVal fromStaffID As Integer, ByVal tableID As Integer, ByVal noteForPrint As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

End Module
