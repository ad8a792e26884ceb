' Tests whether a TCP endpoint accepts connections by opening an IPv4 socket to it, returning True
' on a successful connect and False otherwise.
Imports System.Net.Sockets

Partial Public Class WS_Main

    ''' <summary>Check if TCP Port is open</summary>
    Public Async Function IsPortOpenAsync(ipAdd As String, port As Integer) As Task(Of Boolean)
        Dim addr As String = ipAdd
        ' The match ignores case and any substring, so an address containing "localhost" becomes
        ' loopback, which IPAddress.Parse accepts and a host name would not.
        If LCase(addr).Contains("localhost") Then
            addr = "127.0.0.1"
        End If

        Try
            Using tcpClient As New Net.Sockets.Socket(
                Net.Sockets.AddressFamily.InterNetwork,
                Net.Sockets.SocketType.Stream,
                Net.Sockets.ProtocolType.Tcp
            )
                Dim connectTask As Task = tcpClient.ConnectAsync(System.Net.IPAddress.Parse(addr), port)
                ' The continuation runs whether or not the connect failed, so this await does not
                ' throw a connect error.
                Await connectTask.ContinueWith(Sub(t)
                                                   If t.IsCompleted AndAlso Not t.IsFaulted Then
                                                       tcpClient.Close()
                                                   End If
                                               End Sub)
                Return connectTask.IsCompleted AndAlso Not connectTask.IsFaulted
            End Using
        Catch ex As Exception
        End Try

        ' Reached when parsing or connecting throws.
        Return False
    End Function
End Class
