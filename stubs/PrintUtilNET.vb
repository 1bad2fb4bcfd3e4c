' Stand-in for the vendor's PrintUtilNET assembly: helpers that draw receipt lines on a page's Graphics.
' It holds only the members that POSPrintJobOrder calls.

Namespace PrintUtilNET

    Public Class PritUtilNET
        Public Shared Function PrintDocumentDefaultPrinter(printerSettings As PrinterSettings) As String
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Sub PrintLeft(g As Graphics, font As Font, text As String, xPos As Single, yPos As Single)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub PrintLeft(g As Graphics, font As Font, text As String, xPos As Single, widthOrRight As Single, yPos As Single)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub PrintRight(g As Graphics, font As Font, text As String, rightXPos As Single, yPos As Single)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub PrintRight(g As Graphics, font As Font, text As String, rightXPos As Single, width As Single, yPos As Single)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub PrintInCenter(g As Graphics, font As Font, text As String, leftXPos As Single, rightXPos As Single, yPos As Single)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub PrintInCenter(g As Graphics, font As Font, text As String, leftXPos As Single, rightXPos As Single, yPos As Single, brush As Brush)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub PrintLeftRight(g As Graphics, font As Font, leftText As String, rightText As String, leftXPos As Single, rightXPos As Single, yPos As Single)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Function NextLine(g As Graphics, font As Font, yPos As Single) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function NextLine(g As Graphics, font As Font, yPos As Single, lineFactor As Single) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function PreviousLine(g As Graphics, font As Font, yPos As Single) As Single
            Throw New NotImplementedException("P-FORMS")
        End Function

        Public Shared Function PreviousLine(g As Graphics, font As Font, yPos As Single, lineFactor As Single) As Single
            Throw New NotImplementedException("P-FORMS")
        End Function

        Public Shared Function PrintAcrossPage(g As Graphics, font As Font, text As String, leftXPos As Single, rightXPos As Single, yPos As Single) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function PrintAcrossPage(g As Graphics, font As Font, text As String, leftXPos As Single, rightXPos As Single, yPos As Single, brush As Brush, spaceBetweenLine As Integer) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function PrintLeftRightAcrossPage(g As Graphics, font As Font, leftText As String, rightText As String, leftXPos As Single, rightXPos As Single, yPos As Single) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function PrintLeftRightAcrossPage(g As Graphics, font As Font, leftText As String, rightText As String, leftXPos As Single, rightXPos As Single, yPos As Single, brush As Brush, spaceBetweenLine As Integer) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function PrintIn3ColumnLeftAcrossPage(g As Graphics, font As Font, leftText As String, centerText As String, rightText As String, leftXPos As Single, rightXPos As Single, yPos As Single, brush As Brush, spaceBetweenLine As Integer) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function PrintIn3ColumnAmountFirstCenterAcrossPage(g As Graphics, font As Font, leftText As String, centerText As String, rightText As String, leftXPos As Single, rightXPos As Single, yPos As Single, brush As Brush, spaceBetweenLine As Integer) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function PrintLineAcrossPage(g As Graphics, font As Font, leftXPos As Single, rightXPos As Single, yPos As Single) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function PrintDotLineAcrossPage(g As Graphics, font As Font, leftXPos As Single, rightXPos As Single, yPos As Single) As Single
            Throw New NotImplementedException("P-KDS")
        End Function

        Public Shared Function PrintImage(g As Graphics, xPos As Single, rightXPos As Single, topYPos As Single, bottomYPos As Single, image As Image) As Single
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function TextArrayForMultilpleLine(g As Graphics, font As Font, text As String, leftXPos As Single, rightXPos As Single) As String()
            Throw New NotImplementedException("P-FORMS")
        End Function

        Public Shared Sub PrintLeftVerticalAlignment(g As Graphics, font As Font, text As String, yPos As Single, xPos As Single, width As Single, brush As Brush)
            Throw New NotImplementedException("P-FORMS")
        End Sub

        Public Shared Sub PrintRightVerticalAlign(g As Graphics, font As Font, text As String, yPos As Single, xPos As Single, width As Single, brush As Brush)
            Throw New NotImplementedException("P-FORMS")
        End Sub

        Public Shared Sub PrintInCenterVerticalAlignment(g As Graphics, font As Font, text As String, leftXPos As Single, rightXPos As Single, yPos As Single, brush As Brush)
            Throw New NotImplementedException("P-FORMS")
        End Sub

        Public Shared Function PrintAcrossPageVerticalAlignment(g As Graphics, font As Font, text As String, yPos As Single, xPos As Single, endXPos As Single, brush As Brush, spaceBetweenLine As Integer, lineFactor As Single, flag As Boolean) As Single
            Throw New NotImplementedException("P-FORMS")
        End Function
    End Class

End Namespace
