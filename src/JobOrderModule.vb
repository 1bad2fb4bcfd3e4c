''' <summary>
''' Builds the one or two text lines printed to the kitchen for a product. The left text is padded
''' with spaces to its length plus two, capped at six, so text of six or more characters is left as
''' is. The right text is split at its first ".(": the part before it joins the padded left text as
''' the first line, and the part from "(" onward becomes the second line, indented to the padded
''' width. With no ".(" the second element is an empty string. Example: "2" and "Rice.(no salt)"
''' give "2  Rice" and "   (no salt)".
''' </summary>
Module JobOrderModule
    Friend Function CreateStringForPrintProductNameToKitchen(ByVal printLeft As String, ByVal printRight As String) As String()
        Dim splitPosition As Integer
        Dim paddedWidth As Integer
        Dim returnData(1) As String

        paddedWidth = Len(printLeft) + 2
        If paddedWidth > 6 Then
            paddedWidth = 6
        End If

        Do While Len(printLeft) < paddedWidth
            printLeft += " "
        Loop

        splitPosition = InStr(printRight, ".(")

        returnData(0) = printLeft
        If splitPosition <> 0 Then
            returnData(0) += Mid(printRight, 1, splitPosition - 1)
            returnData(1) = Mid(printRight, splitPosition + 1)
        Else
            returnData(0) += printRight
            returnData(1) = ""
        End If

        If returnData(1) <> "" Then
            paddedWidth = Len(printLeft)

            printLeft = " "
            Do While Len(printLeft) < paddedWidth
                printLeft += " "
            Loop

            returnData(1) = printLeft + returnData(1)
        End If

        Return returnData
    End Function
End Module
