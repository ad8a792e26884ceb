''' <summary>
''' Checks the state of the main window after the shared ProgramFixture has started the program: tab
''' order, API text, connection fields, running worker threads and the saving of setup fields. Each
''' test gets the fixture through its constructor. Tests that change a field restore it, because the
''' fixture stays open for the other tests.
''' </summary>
<Collection("Program")>
Public Class StartTests
    Private ReadOnly F As ProgramFixture

    Public Sub New(fixture As ProgramFixture)
        F = fixture
    End Sub

    <Fact>
    Public Sub StartShowsTheMainWindowWithItsPagesApiTextAndSettings()
        Assert.Same(WS_Main_public, F.Main)
        Dim pages = F.Ui(Function() F.Main.RadPageView1.TabPages.Cast(Of TabPage).ToList())
        ' Assert.Equal compares the pages in order, so a reordered tab fails even if all four are
        ' present.
        Assert.Equal(New TabPage() {F.Main.pageTournament, F.Main.pageSetup, F.Main.pageCommunication, F.Main.pageAPI}, pages)
        Assert.Contains("/matches/day<x)-<fightnumber>/result", F.Ui(Function() F.Main.txtAPI.Text))
        Assert.Equal("http://127.0.0.1", F.Ui(Function() F.Main.txtRTDSURL1.Text))
        Assert.Equal(F.Rtds1.Port.ToString, F.Ui(Function() F.Main.txtRTDSPort1.Text))
        Assert.Equal(F.WtPort.ToString, F.Ui(Function() F.Main.txtPort.Text))
        Assert.Equal(F.CallerPort.ToString, F.Ui(Function() F.Main.txtCallerdataPort.Text))
    End Sub

    <Fact>
    Public Sub StartKeepsItsWorkerThreadsWhereClosingTheWindowStopsThem()
        ' All seven thread variables must be set and alive.
        For Each worker In {rtds1thread, rtds2thread, TaekoPlanThread, OriginalThread, Processdatathread, ScoreboardThread, connthread}
            Assert.True(worker IsNot Nothing AndAlso worker.IsAlive)
        Next
        Assert.False(F.Ui(Function() F.Main.cmdStartComm.Enabled))
    End Sub

    <Fact>
    Public Sub ASetupFieldTypedIsSavedForTheNextStart()
        F.Ui(Sub() F.Main.txtRTDSPort2.Text = "9123")
        ' The value reaches the "Algemeen" setting as soon as the text changes, without any save
        ' command.
        Assert.Equal("9123", GetSetting(ProgramFixture.App, "Algemeen", "RTDS_PORT2", ""))
        ' Puts the fixture's port back so later tests connect to the right RTDS port; PortRTDS2
        ' must follow the field too.
        F.Ui(Sub() F.Main.txtRTDSPort2.Text = F.Rtds2.Port.ToString)
        Assert.Equal(F.Rtds2.Port.ToString, PortRTDS2)
    End Sub
End Class
