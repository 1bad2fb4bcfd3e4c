Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The SQL of the kitchen display (KDS): its processes, refresh rows, print jobs and the redirect to a printer.
''' </summary>
Partial Public Module JobOrderSQL
    Public Function GetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal withStaffDetail As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetLastTemperaryReDirectToPrinterID(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer) As Integer
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub ResetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub SetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer, ByVal toPrinterID As Integer, ByVal staffID As Integer, ByVal updateDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub InsertPrinterTemperaryReDirectToHistory(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer, ByVal toPrinterID As Integer, ByVal isSetRedirect As Integer, ByVal staffID As Integer, ByVal historyDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetAllKDSOrderProcessForRedirectToPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetSeatName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal seatID As Integer) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetOrderIDNotAlreadyInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByRef newOrderDetailIDs As Integer()) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetAllOrderIDInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub InsertKDSRefreshData(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal fromComputerID As String, ByVal refreshKDSIDList As String, ByVal refreshType As Integer, ByVal submitDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetKDSOrderProcessForAutoPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderProcessDetailIDList As String) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub UpdatePrinterIDInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderProcessDetailIDList As String, ByVal kdsStep As Integer, ByVal toPrinterID As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetKDSProcessHeader(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String, ByVal isFromTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetKDSOrderForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String, ByVal kdsStepList As String, ByVal kdsID As Integer, ByVal orderDetailIDList As String, ByVal isFromTempTable As Boolean, ByVal printFromComputerID As Integer) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetKDSPrintJobOrderDetailForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printDateTime As Date, ByVal isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub MovePrintKDSJobOrderDetailToRealTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal dtKDSPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal serverDateTime As String, ByVal printComputerID As Integer, ByVal printStatus As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub DeleteFinishPrintKDSJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GenerateStringForAddKDSPrintJobOrder(ByVal dtKDSPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal kdsProcessID As Integer, ByVal kdsStep As Integer, ByVal kdsID As Integer, ByVal printNo As Integer, ByVal printKDSType As Integer, ByVal saleMode As Integer, ByVal saleModeName As String, ByVal productHeader As String, ByVal productName As String, ByVal productComment As String, ByVal productSetType As Integer, ByVal orderLinkID As Integer, ByVal amount As Decimal, ByVal kdsDate As String, ByVal kdsStartTime As String, ByVal kdsFinishTime As String, ByVal processStartTime As String, ByVal processFinishTime As String, ByVal processMinute As Integer, ByVal displayTableName As String, ByVal seatNo As String, ByVal kdsOrderNo As Integer, ByVal kdsStatus As Integer, ByVal printStaffName As String, ByVal insertDateTime As String, ByVal printerID As Integer, ByVal printerName As String, ByVal printerProperty As String, ByVal orderFromComID As Integer, ByVal printStatus As Integer) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub AddDataIntoKDSPrintJobDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal dtKDSPrintJobOrderField As DataTable, ByVal valuesSQL As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

End Module
