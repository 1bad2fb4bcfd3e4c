' Stand-in for the vendor's FrontCenterObjectLib assembly: messages to the print manager and queue screens.
' It holds only the members that POSPrintJobOrder calls.

Namespace FrontCenterObjectLib

    Public Class FrontObjLib
        Public Shared Sub SendMessageKdsToFrontPrintManager(sendFromComputerID As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub SendMessageRefreshToQueue(conn As MySqlConnection, dbUtil As CDBUtil, sendFromComputerID As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub SendMessageRefreshToQueueTELROMEX(conn As MySqlConnection, dbUtil As CDBUtil, sendFromComputerID As Integer, saleDate As String, shopID As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub
    End Class

End Namespace
