Module JobOrderModule
    Friend Function CreateStringForPrintProductNameToKitchen(ByVal printLeft As String, ByVal printRight As String) As String()
        Dim textLine As Integer
        Dim positionInString As Integer
        Dim returnData(1) As String

        ' Pads the left text to its length plus two, capped at 6. "2" becomes "2  ", and text of
        ' six or more characters gets no padding.
        positionInString = Len(printLeft) + 2
        If positionInString > 6 Then
            positionInString = 6
        End If

        Do While Len(printLeft) < positionInString
            printLeft += " "
        Loop

        ' "Rice.(no salt)" splits into "Rice" and "(no salt)", and the period is dropped.
        textLine = InStr(printRight, ".(")

        returnData(0) = printLeft
        If textLine <> 0 Then
            returnData(0) += Mid(printRight, 1, textLine - 1)
            returnData(1) = Mid(printRight, textLine + 1)
        Else
            returnData(0) += printRight
            returnData(1) = ""
        End If

        If returnData(1) <> "" Then
            ' Indents the second line to the padded left width so it aligns under the product
            ' name.
            positionInString = Len(printLeft)

            printLeft = " "
            Do While Len(printLeft) < positionInString
                printLeft += " "
            Loop

            returnData(1) = printLeft + returnData(1)
        End If

        Return returnData
    End Function
End Module
