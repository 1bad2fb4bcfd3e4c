' Stand-in for the vendor's pRoMiSeProgramProperty assembly: program property lookups.
' It holds only the members that POSPrintJobOrder calls.

Namespace pRoMiSeProgramProperty

    Public Enum BackendProgramProperty
        IsUseTELROMEXQueueForKDSAndFront = 141
    End Enum

    Public Class ProgramPropertyFunction
        ''' <summary>
        ''' The program property list is a DataTable of rows (PropertyID, PropertyValue,
        ''' PropertyTextValue), as clsUtilData loads it from the database.
        ''' </summary>
        Private Shared Function FindProperty(ByVal propertyList As Object, ByVal propertyID As Integer) As DataRow
            Dim dtProperty As DataTable = TryCast(propertyList, DataTable)
            If dtProperty Is Nothing Then Return Nothing
            Dim foundRows() As DataRow = dtProperty.Select("PropertyID = " & propertyID)
            If foundRows.Length = 0 Then Return Nothing
            Return foundRows(0)
        End Function

        Public Shared Function GetProgramPropertyValue(ByVal propertyList As Object, ByVal propertyID As Integer, ByVal defaultValue As Integer) As Integer
            Dim propertyRow As DataRow = FindProperty(propertyList, propertyID)
            If propertyRow Is Nothing OrElse IsDBNull(propertyRow("PropertyValue")) Then Return defaultValue
            Return CInt(propertyRow("PropertyValue"))
        End Function

        Public Shared Function GetProgramPropertyValue(ByVal propertyList As Object, ByVal propertyID As Integer) As Integer
            Return GetProgramPropertyValue(propertyList, propertyID, 0)
        End Function

        Public Shared Function GetProgramPropertyTextValue(ByVal propertyList As Object, ByVal propertyID As Integer, ByVal defaultValue As String) As String
            Dim propertyRow As DataRow = FindProperty(propertyList, propertyID)
            If propertyRow Is Nothing OrElse IsDBNull(propertyRow("PropertyTextValue")) Then Return defaultValue
            Return CStr(propertyRow("PropertyTextValue"))
        End Function

        ''' <summary>
        ''' Element index of a split settings string as a number: the default when the element
        ''' is missing, empty or not a number.
        ''' </summary>
        Public Shared Function GetPropertyValueFromArray(ByVal propertyValues As String(), ByVal index As Integer, ByVal defaultValue As Integer) As Integer
            Dim value As Integer
            If Integer.TryParse(GetPropertyTextValueFromArray(propertyValues, index, ""), value) Then Return value
            Return defaultValue
        End Function

        Public Shared Function GetPropertyTextValueFromArray(ByVal propertyValues As String(), ByVal index As Integer, ByVal defaultValue As String) As String
            If propertyValues Is Nothing OrElse index < 0 OrElse index >= propertyValues.Length Then Return defaultValue
            If propertyValues(index) Is Nothing OrElse propertyValues(index).Trim() = "" Then Return defaultValue
            Return propertyValues(index).Trim()
        End Function

        Public Enum ProgramProperty
            StartGroupNoForDeliveryGroupMealWhenPrint = 26
            PrintInquiryOrder = 44
            PrintProductPriceForCustomer = 59
            SetPaperPrintNoForOrderForPrintWhenSubmitOrder = 22
            PrintBillReceiptReferenceNo = 82
        End Enum
    End Class

    Public Enum ProgramPropertyMenber
        BarCodeOrderPrinting = 31
        ShowPriceInJobOrder = 25
    End Enum

End Namespace
