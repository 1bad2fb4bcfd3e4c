' Stand-in for the vendor's FrontCenterObjectLib assembly: messages to the print manager and queue screens.
' It holds only the members that POSPrintJobOrder calls.

Namespace FrontCenterObjectLib

    Public Class FrontObjLib
        Public Shared Sub SendMessageKdsToFrontPrintManager(ByVal sendFromComputerID As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub SendMessageRefreshToQueue(ByVal conn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal sendFromComputerID As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub SendMessageRefreshToQueueTELROMEX(ByVal conn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal sendFromComputerID As Integer, ByVal saleDate As String, ByVal shopID As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub
    End Class

End Namespace
