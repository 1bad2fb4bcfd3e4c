' Stand-in for the vendor's pRoMiSeUtil assembly: date, text, rounding and image-size helpers.
' It holds only the members that POSPrintJobOrder calls.
Imports POSTypeClass

Namespace pRoMiSeUtil

    Public Class pRoMiSeUtil
        Private Const MILLIMETER_PER_INCH As Single = 25.4!

        Public Shared Function FormatDateTimeForMySQL(ByVal dateTimeValue As Date) As String
            Return dateTimeValue.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Shared Function FormatDateForMySQL(ByVal dateValue As Date) As String
            Return dateValue.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Shared Function FormatDateTimeForDisplay(ByVal dateTimeValue As Date, ByVal formatString As String, ByVal cultureName As String) As String
            Return dateTimeValue.ToString(formatString, Globalization.CultureInfo.GetCultureInfo(cultureName))
        End Function

        ''' <summary>
        ''' Puts each row's prefix (for example the sale mode's "TA ") before its name.
        ''' </summary>
        Public Shared Sub SetProductNameBySaleMode(ByVal dtData As DataTable, ByVal nameColumn As String, ByVal prefixColumn As String)
            For Each dataRow As DataRow In dtData.Rows
                If dataRow.RowState = DataRowState.Deleted OrElse IsDBNull(dataRow(prefixColumn)) Then Continue For
                If CStr(dataRow(prefixColumn)) = "" Then Continue For
                dataRow(nameColumn) = CStr(dataRow(prefixColumn)) & CStr(If(IsDBNull(dataRow(nameColumn)), "", dataRow(nameColumn)))
            Next
        End Sub

        Public Shared Function ConvertImageWidthFromPixelToMillimeter(ByVal image As Image) As Single
            Return image.Width / image.HorizontalResolution * MILLIMETER_PER_INCH
        End Function

        Public Shared Function ConvertWidthMilimeterToPixelForNewImage(ByVal image As Image, ByVal widthInMillimeter As Single) As Integer
            Return CInt(Math.Floor(widthInMillimeter / MILLIMETER_PER_INCH * image.HorizontalResolution))
        End Function

        ''' <summary>
        ''' Doubles quotes so the text can stand inside '...' in a DataTable filter, where a
        ''' backslash is a plain character.
        ''' </summary>
        Public Shared Function ReplaceSuitableStringForSQL(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Return text.Replace("'", "''")
        End Function

        Public Shared Sub CalculateAgeFromBirthDay(ByVal atDate As Date, ByVal birthDay As Date, ByRef years As Integer, ByRef months As Integer, ByRef days As Integer)
            Dim totalMonths As Integer = (atDate.Year - birthDay.Year) * 12 + atDate.Month - birthDay.Month
            If atDate.Day < birthDay.Day Then totalMonths -= 1
            If totalMonths < 0 Then totalMonths = 0
            years = totalMonths \ 12
            months = totalMonths Mod 12
            days = (atDate.Date - birthDay.Date.AddMonths(totalMonths)).Days
        End Sub

        ''' <summary>
        ''' Rounds a price to noDigit decimals: roundType 1 rounds up, 2 rounds down, any other
        ''' value rounds half away from zero. roundTo names the smallest coin (TW_0_01: 0.01).
        ''' </summary>
        Public Shared Function RoundingPrice(ByVal price As Decimal, ByVal roundType As Integer, ByVal roundTo As RoundTo, ByVal noDigit As Integer) As Decimal
            Dim factor As Decimal = CDec(Math.Pow(10, noDigit))
            Select Case roundType
                Case 1
                    Return Math.Ceiling(price * factor) / factor
                Case 2
                    Return Math.Floor(price * factor) / factor
                Case Else
                    Return Math.Round(price, noDigit, MidpointRounding.AwayFromZero)
            End Select
        End Function
    End Class

End Namespace
