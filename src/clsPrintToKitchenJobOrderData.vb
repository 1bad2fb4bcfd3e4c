''' <summary>
''' Reads hospital job-order print settings from one string, which is split on "|" if it contains
''' one and on "," otherwise. Element 0 gives the copy count and element 1 the paper alignment, read
''' through GetPropertyValueFromArray with 1 and 0 as its third argument; only an alignment value of
''' 1 selects vertical. An empty string returns the field defaults of one copy and horizontal
''' alignment. The other classes hold the order itself: a patient order with zone, room and member
''' details holds a list of meals, each tied to a printer, and each meal holds a list of orders made
''' of product name and amount. Both lists start empty, so callers can add items to them directly.
''' </summary>
Class JobOrderHospitalPrintProperty_Data
    Public NoCopy As Integer = 1
    Public PaperAlignment As PaperAlignmentForm = PaperAlignmentForm.Normal_HorizontalAlign
    Public Const PROPERTY_NOCOPY As Integer = 0
    Public Const PROPERTY_PAPERALIGNMENT As Integer = 1

    Friend Enum PaperAlignmentForm
        Normal_HorizontalAlign = 0
        VerticalAlign = 1
    End Enum

    Public Shared Function SetJobOrderHospitalFormProperty(ByVal hospitalProperty As String) As JobOrderHospitalPrintProperty_Data
        Dim printData As New JobOrderHospitalPrintProperty_Data
        Dim propertyValueArray() As String
        Dim paperAlignmentStatus As Integer

        If hospitalProperty = "" Then
            Return printData
        End If

        If InStr(hospitalProperty, "|") > 0 Then
            propertyValueArray = Split(hospitalProperty, "|")
        Else
            propertyValueArray = Split(hospitalProperty, ",")
        End If

        printData.NoCopy = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertyValueArray, PROPERTY_NOCOPY, 1)

        paperAlignmentStatus = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertyValueArray, PROPERTY_PAPERALIGNMENT, 0)
        If paperAlignmentStatus = 1 Then
            printData.PaperAlignment = PaperAlignmentForm.VerticalAlign
        Else
            printData.PaperAlignment = PaperAlignmentForm.Normal_HorizontalAlign
        End If

        Return printData
    End Function
End Class

Class JobOrderHospital_Data
    Public ReprintHeader As String
    Public ZoneName As String
    Public RoomName As String
    Public MemberCode As String
    Public MemberFirstName As String
    Public MemberLastName As String
    Public MemberBirthDay As Date
    Public MemberAge As String
    Public MemberReligion As String
    Public SaleDate As Date
    Public MealList As List(Of JobOrderHospitalMeal_Data) = New List(Of JobOrderHospitalMeal_Data)
    Public Remark As String
    Public PrintDateTime As Date
End Class

Class JobOrderHospitalMeal_Data
    Public PrinterID As Integer
    Public PrinterName As String
    Public Meal As String
    Public MealType As String
    Public MenuGroup As String
    Public OrderList As List(Of JobOrderHospitalOrder_Data) = New List(Of JobOrderHospitalOrder_Data)
    Public Remark As String
    Public TotalCalorie As Decimal = 0

    Public Shared Function NewHospitalMealDetail(ByVal printerID As Integer, ByVal printerName As String, ByVal meal As String, ByVal mealType As String, ByVal menuGroup As String, ByVal remark As String) As JobOrderHospitalMeal_Data
        Dim returnData As New JobOrderHospitalMeal_Data
        returnData.PrinterID = printerID
        returnData.PrinterName = printerName
        returnData.Meal = meal
        returnData.MealType = mealType
        returnData.MenuGroup = menuGroup
        returnData.Remark = remark
        Return returnData
    End Function
End Class

Class JobOrderHospitalOrder_Data
    Public ProductName As String
    Public Amount As Decimal

    Public Shared Function NewHospitalOrder(ByVal productName As String, ByVal amount As Decimal) As JobOrderHospitalOrder_Data
        Dim returnData As New JobOrderHospitalOrder_Data
        returnData.ProductName = productName
        returnData.Amount = amount
        Return returnData
    End Function
End Class
