' Stand-in for the vendor's POSAuthorizeAndMessageModule assembly: the front's message box.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSAuthorizeAndMessageModule

    Public Class POSFrontAuthorizeAndMessage
        Public Shared Sub MessageDialog(ByVal messageText As String, ByVal captionText As String, ByVal icon As MessageBoxIcon)
            MessageBox.Show(messageText, captionText, MessageBoxButtons.OK, icon)
        End Sub
    End Class

End Namespace
