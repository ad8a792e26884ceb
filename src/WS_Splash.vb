''' <summary>
''' The start form: it shows the one main window, WS_Main_public, and closes.
''' </summary>
Public Class WS_Splash
    Inherits Form

    Private Sub WS_Splash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WS_Main_public.Show()
        Close()
    End Sub
End Class
