' Stand-in for the vendor's FrontCenterObjectLib assembly: messages to the print manager and queue screens.
' It holds only the members that POSPrintJobOrder calls.

Namespace FrontCenterObjectLib

    Public Class FrontObjLib
        ' The print manager has the KDS screens refresh.
        Public Shared Sub SendMessageKdsToFrontPrintManager(ByVal sendFromComputerID As Integer)
            SendText(FrontUtil.clsUtilData.POSPrintManagerAddress, FrontUtil.clsUtilData.POSPrintManagerPort, "RefreshKDS FromComputerID=" & sendFromComputerID)
        End Sub

        Public Shared Sub SendMessageRefreshToQueue(ByVal conn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal sendFromComputerID As Integer)
            SendText(FrontUtil.clsUtilData.POSQueueDisplayAddress, FrontUtil.clsUtilData.POSQueueDisplayPort, "RefreshQueue FromComputerID=" & sendFromComputerID)
        End Sub

        Public Shared Sub SendMessageRefreshToQueueTELROMEX(ByVal conn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal sendFromComputerID As Integer, ByVal saleDate As String, ByVal shopID As Integer)
            SendText(FrontUtil.clsUtilData.POSQueueDisplayAddress, FrontUtil.clsUtilData.POSQueueDisplayPort,
                     "RefreshQueueTELROMEX FromComputerID=" & sendFromComputerID & " SaleDate=" & saleDate & " ShopID=" & shopID)
        End Sub

        ' One line of UTF-8 text in one UDP datagram; nothing when no address is set.
        Private Shared Sub SendText(ByVal address As String, ByVal port As Integer, ByVal text As String)
            If String.IsNullOrEmpty(address) Then Exit Sub
            Dim message As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
            Using client As New Net.Sockets.UdpClient()
                client.Send(message, message.Length, address, port)
            End Using
        End Sub
    End Class

End Namespace
