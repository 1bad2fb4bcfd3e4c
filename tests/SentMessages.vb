Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Stands where the print manager or the queue display listens (127.0.0.1 and the port of the
''' example's config) and keeps the UDP messages that arrive while a job runs.
''' </summary>
Friend Module SentMessages

    Friend Function MessagesWhile(ByVal port As Integer, ByVal job As Action) As List(Of String)
        Dim messages As New List(Of String)
        Using listener As New UdpClient(New IPEndPoint(IPAddress.Loopback, port))
            job()
            listener.Client.ReceiveTimeout = 500
            Try
                Do
                    Dim sender As New IPEndPoint(IPAddress.Any, 0)
                    messages.Add(Text.Encoding.UTF8.GetString(listener.Receive(sender)))
                Loop
            Catch ex As SocketException
                ' No more messages.
            End Try
        End Using
        Return messages
    End Function

End Module
