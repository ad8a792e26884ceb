''' <summary>
''' Shows one panel per tournament court, up to twelve, for this form. On load it restores the saved
''' position, fills DaedoScreen with the panels in order and labels them "Court 1" to "Court 12". It
''' then reads the first row of toernooiTKW and uses its banen court count to hide unused panels,
''' size the form and rebuild homecp and awaycp. The position is saved when the form closes.
''' </summary>
Public Class WS_DaedoScreens

    Private Sub help_click()
    End Sub

    Private Sub einde_click()
        ' sluit het formulier af
        Me.Close()
    End Sub

    Public DaedoScreen As New List(Of pnlDaedoScreen)
    Dim FormLoad As Boolean = True

    Private Sub WS_DaedoScreens_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' haal de laatste positie op
        lees_positie(Me)

        ' vul de Court array
        With DaedoScreen
            .Clear()
            .Add(Me.PnlDaedoScreen1)
            .Add(Me.PnlDaedoScreen2)
            .Add(Me.PnlDaedoScreen3)
            .Add(Me.PnlDaedoScreen4)
            .Add(Me.PnlDaedoScreen5)
            .Add(Me.PnlDaedoScreen6)
            .Add(Me.PnlDaedoScreen7)
            .Add(Me.PnlDaedoScreen8)
            .Add(Me.PnlDaedoScreen9)
            .Add(Me.PnlDaedoScreen10)
            .Add(Me.PnlDaedoScreen11)
            .Add(Me.PnlDaedoScreen12)
        End With

        DaedoScreen.Item(0).CourtNo = "Court 1"
        DaedoScreen.Item(1).CourtNo = "Court 2"
        DaedoScreen.Item(2).CourtNo = "Court 3"
        DaedoScreen.Item(3).CourtNo = "Court 4"
        DaedoScreen.Item(4).CourtNo = "Court 5"
        DaedoScreen.Item(5).CourtNo = "Court 6"
        DaedoScreen.Item(6).CourtNo = "Court 7"
        DaedoScreen.Item(7).CourtNo = "Court 8"
        DaedoScreen.Item(8).CourtNo = "Court 9"
        DaedoScreen.Item(9).CourtNo = "Court 10"
        DaedoScreen.Item(10).CourtNo = "Court 11"
        DaedoScreen.Item(11).CourtNo = "Court 12"

        Dim cmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        ' This runs on the shared connection cn, which must already be open; only the first row is
        ' used.
        cmd = New OleDb.OleDbCommand("Select * from toernooiTKW", cn)
        rs = cmd.ExecuteReader
        If rs.HasRows Then
            ' lees de toernooigegevens
            rs.Read()
            ' aantal banen bepaalt het aantal tonen
            For i As Integer = rs("banen") To 11
                DaedoScreen(i).Visible = False
            Next
            ' Width grows by 417 for each block of three courts, so 5 courts gives 851; above 12
            ' the width is left as designed.
            If rs("banen") <= 3 Then
                Me.Width = 434
            ElseIf rs("banen") <= 6 Then
                Me.Width = 851
            ElseIf rs("banen") <= 9 Then
                Me.Width = 1268
            ElseIf rs("banen") <= 12 Then
                Me.Width = 1685
            End If

            ' initialiseer de CompetitorList

            homecp.Clear()
            ' Each list gets one extra entry plus one per court, so banen = 4 gives five entries
            ' in each.
            homecp.Add(New HomeCompetitor)
            awaycp.Clear()
            awaycp.Add(New AwayCompetitor)
            For i As Integer = 1 To rs("banen")
                homecp.Add(New HomeCompetitor)
                awaycp.Add(New AwayCompetitor)
            Next

            ' The form is shown only when a tournament row exists.
            Me.Show()
        End If
        ' The reader is closed whether or not a row was found.
        rs.Close()

    End Sub

    Private Sub WS_DaedoScreens_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' bewaar de laatste positie
        bewaar_positie(Me)
    End Sub

    Private Sub WS_DaedoScreens_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
    End Sub

    Private Sub miExit_Click(sender As Object, e As EventArgs) Handles miExit.Click
        Me.Close()
    End Sub
End Class
