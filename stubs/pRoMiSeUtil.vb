' Stand-in for the vendor's pRoMiSeUtil assembly: date, text, rounding and image-size helpers.
' It holds only the members that POSPrintJobOrder calls.
Imports POSTypeClass

Namespace pRoMiSeUtil

    Public Class pRoMiSeUtil
        Public Shared Function FormatDateTimeForMySQL(dateTimeValue As Date) As String
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function FormatDateForMySQL(dateValue As Date) As String
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function FormatDateTimeForDisplay(dateTimeValue As Date, formatString As String, cultureName As String) As String
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Sub SetProductNameBySaleMode(dtData As DataTable, nameColumn As String, prefixColumn As String)
            Throw New NotImplementedException("P-SUBMIT")
        End Sub

        Public Shared Function ConvertImageWidthFromPixelToMillimeter(image As Image) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function ConvertWidthMilimeterToPixelForNewImage(image As Image, widthInMillimeter As Single) As Integer
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function ReplaceSuitableStringForSQL(text As String) As String
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Sub CalculateAgeFromBirthDay(atDate As Date, birthDay As Date, ByRef years As Integer, ByRef months As Integer, ByRef days As Integer)
            Throw New NotImplementedException("P-FORMS")
        End Sub

        Public Shared Function RoundingPrice(price As Decimal, roundType As Integer, roundTo As RoundTo, noDigit As Integer) As Decimal
            Throw New NotImplementedException("P-SUBMIT")
        End Function
    End Class

End Namespace
