' Stand-in for the vendor's POSAuthorizeAndMessageModule assembly: the front's message box.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSAuthorizeAndMessageModule

    Public Class POSFrontAuthorizeAndMessage
        Public Shared Sub MessageDialog(messageText As String, captionText As String, icon As MessageBoxIcon)
            Throw New NotImplementedException("P-CORE")
        End Sub
    End Class

End Namespace
