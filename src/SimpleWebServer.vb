Imports System.Net
Imports System.Threading

Namespace Global.Webserver

    ''' <summary>
    ''' An HttpListener on one prefix (for example "http://+:8085/"). Requests are handed to the
    ''' RequestReceived handlers one at a time, on a background thread, and each response is closed
    ''' after the handlers return, because some paths write nothing.
    ''' </summary>
    Public Class SimpleWebServer
        Private ReadOnly listener As New HttpListener

        Public Event RequestReceived(sender As Object, context As HttpListenerContext)

        Public Sub New(prefix As String)
            listener.Prefixes.Add(prefix)
        End Sub

        Public Sub ServerStart()
            listener.Start()
            Dim listenThread As New Thread(AddressOf Listen) With {.IsBackground = True, .Name = "Listener " & listener.Prefixes.First}
            listenThread.Start()
        End Sub

        Private Sub Listen()
            Do While listener.IsListening
                Dim context As HttpListenerContext
                Try
                    context = listener.GetContext()
                Catch ex As Exception
                    Exit Do
                End Try
                Try
                    RaiseEvent RequestReceived(Me, context)
                Catch ex As Exception
                End Try
                Try
                    context.Response.Close()
                Catch ex As Exception
                End Try
            Loop
        End Sub
    End Class

End Namespace

Namespace Global.Webserver2

    ''' <summary>
    ''' The caller-app server: the same server on its own port.
    ''' </summary>
    Public Class SimpleWebServer2
        Inherits Webserver.SimpleWebServer

        Public Sub New(prefix As String)
            MyBase.New(prefix)
        End Sub
    End Class

End Namespace
