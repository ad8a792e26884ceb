''' <summary>The caller app's port, as Start sets it up beside the scoring-system server.</summary>
<Collection("Program")>
Public Class CallerAppTests
    ''' <summary>
    ''' The one fixture shared by the "Program" collection, so every test here talks to the same
    ''' running program, settings and data folder.
    ''' </summary>
    Private ReadOnly F As ProgramFixture

    Public Sub New(fixture As ProgramFixture)
        F = fixture
    End Sub

    ''' <summary>The matches of a court; the court number and the type are the third and fourth words.</summary>
    Private Function CourtLines(court As Integer) As String()
        ' The body names the court as its third word; the fourth word, "a", fills the type slot.
        ' The post goes to the caller port, not to the scoring-system port.
        Dim answer = F.HttpPost("/caller/callerdata", "{callerdata court " & court & " a}", F.CallerPort)
        ' Splitting on both CR and LF with RemoveEmptyEntries gives one entry per match whatever
        ' the line ending, and an empty array for an empty answer.
        Return answer.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub StatusAnswersOnTheCallerPort()
        Assert.Equal("200 OK", F.HttpGet("/status", F.CallerPort))
        ' The two servers answer "/status" with different casing, so these two asserts tell which
        ' server sits on which port.
        Assert.Equal("200 Ok", F.HttpGet("/status"))
    End Sub

    <Fact>
    Public Sub CallerDataListsTheMatchesOfACourt()
        Dim lines = CourtLines(2)
        Assert.Equal({"5", "6", "9"}, lines.Select(Function(l) l.Split(";"c)(0)))
        Dim fields = lines(0).Split(";"c)
        Assert.Equal({"5", "201", "Emma Visser", "Olivia Taylor", "Taekwondo Centrum Amsterdam", "Leeds Taekwondo Academy", "NED", "GBR"}, fields.Take(8))
        Assert.Equal({"17-05", "09:00", "Semi Final", "B", "PTG", "2", "0", "False", "False"}, fields.Skip(9).Take(9))
        Assert.Equal("2", fields(20))

        ' Choosing the second day and category group leaves court 2 without matches.
        F.Ui(Sub()
                 F.Main.cmbDatum.SelectedIndex = 1
                 F.Main.cmbCategorie.SelectedIndex = 1
             End Sub)
        Try
            Assert.Empty(CourtLines(2))
            ' No day chosen: the query fails, and the answer is empty.
            F.Ui(Sub() F.Main.cmbDatum.SelectedIndex = -1)
            Assert.Empty(CourtLines(2))
        Finally
            ' Put back day 1 and group 1, which the other tests of the collection expect.
            F.OpenSample()
        End Try
    End Sub

    <Fact>
    Public Sub APortInUseIsLogged()
        Dim log = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logging", "WebserverLoggingError-" & Format(Now, "yyyyMMdd") & ".txt")
        ' Only text written after this length is checked, so an error logged earlier in the same
        ' day's file cannot satisfy the assert.
        Dim logged = If(IO.File.Exists(log), IO.File.ReadAllText(log).Length, 0)
        ' Holding the port open makes the caller server's start fail, which is what should be
        ' logged.
        Dim busy As New Net.Sockets.TcpListener(Net.IPAddress.Any, ProgramFixture.FreePort())
        busy.Start()
        Try
            SaveSetting(ProgramFixture.App, "Algemeen", "Callerdata_PORT", CType(busy.LocalEndpoint, Net.IPEndPoint).Port)
            WebserverCallerdata.CallerDataDetail()
        Finally
            ' Restored before the listener stops, so later starts use the port the fixture listens
            ' on.
            SaveSetting(ProgramFixture.App, "Algemeen", "Callerdata_PORT", F.CallerPort)
            busy.Stop()
        End Try
        Assert.Contains("Callerdata webserver did not start", IO.File.ReadAllText(log).Substring(logged))
    End Sub

    <Fact>
    Public Sub CheckInSetsTheCallOfTheMatch()
        ' Check-in of match 3 on court 1: the answer is empty, call2 is set and call1 is cleared.
        Assert.Equal("", F.HttpPost("/caller/checkin", "{red 1 3 1}", F.CallerPort))
        Assert.Equal(1L, F.Scalar("select call2 = 1 and call1 = 0 from toernooiindex where volgnummer=3"))
        Dim match = CourtLines(1).Single(Function(l) l.StartsWith("3;"))
        ' Fields 16 and 17 of a court line carry the two call flags, here call1 False and call2
        ' True.
        Assert.Equal({"False", "True"}, match.Split(";"c).Skip(16).Take(2))
    End Sub
End Class
