Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The SQL of the hospital meal form and the delivery slip.
''' </summary>
Partial Public Module JobOrderSQL
    Public Function GetDeliveryConfigSettingForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetTableZoneAndName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetMemberReligionForHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal memberDiscountID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetProductSetFromFlexibleProductForHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal productID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Sub CheckAndRemoveNotPrintMelnevexDeliveryInPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean, ByVal shopID As Integer)
        Throw New NotImplementedException("P-FORMS")
    End Sub

    Public Function GetOrderForPrintToHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isFrontTable As Boolean, ByRef dtComponent As DataTable, ByRef dtUdOption As DataTable) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetPrintJobOrderDetailForPrintHospitalForm(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal printDateTime As Date, ByVal flag As Boolean, ByVal groupOfPrintNo As String) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetPrintJobOrderLineDetailForPrintHospitalForm(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNo As String, ByVal isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

End Module
