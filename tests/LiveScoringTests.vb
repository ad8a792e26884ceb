''' <summary>
''' Match actions and results posted by a scoring system, carried on by the program's worker
''' threads to the tournament file, the receivers' listeners and the scoreboard window. Each test
''' uses its own match of day 1, category group 1.
''' </summary>
<Collection("Program")>
Public Class LiveScoringTests
    ''' <summary>
    ''' The one fixture shared by the "Program" collection; each test uses its own match so their
    ''' effects do not overlap.
    ''' </summary>
    Private ReadOnly F As ProgramFixture

    Public Sub New(fixture As ProgramFixture)
        F = fixture
    End Sub

    ''' <summary>A match-actions body as a scoring system posts it; status adds a round result.</summary>
    Private Shared Function Action(match As String, name As String, round As Integer, home As Integer, away As Integer,
                                   Optional status As String = "", Optional penaltiesAway As Integer = 0, Optional description As String = "") As String
        ' A non-empty status adds the status and a fixed round result (PTF, home WIN, away LOSS).
        ' With an empty status the body is a plain action.
        Dim result = If(status = "", "", """status"":""" & status & """,""result"":{""decision"":""PTF"",""homeType"":""WIN"",""awayType"":""LOSS""},")
        ' The round time is always "1:10", which is why a round-3 match end later reads "R3 1:10".
        Return "{""data"":{""type"":""match-actions"",""id"":""1"",""attributes"":{""action"":""" & name & """," & result &
            """position"":1,""round"":" & round & ",""roundTime"":""1:10"",""score"":{""home"":" & home & ",""away"":" & away & "}," &
            """penalties"":{""home"":0,""away"":" & penaltiesAway & "},""hitlevel"":20,""description"":""" & description & """}," &
            """relationships"":{""match"":{""data"":{""type"":""matches"",""id"":""" & match & """}}}}}"
    End Function

    Private Sub Post(match As String, body As String)
        ' Every post is acknowledged with this line, broken bodies included; the effects come
        ' later from worker threads, so the tests poll for them.
        Assert.Equal("HTTP/1.1 200 OK", F.HttpPost("/matches/" & match, body))
    End Sub

    <Fact>
    Public Sub MatchLoadedSetsTheCourtsMatchAndSendsItsNextMatches()
        ' Loading 102 on court 1 sends court 1's next matches to the displays and sets the court's
        ' current match.
        Post("102", Action("102", "MATCH_LOADED", 1, 0, 0))
        ' Display 1 gets match 104 as the second line, and display 2 gets 103 as the first line.
        Dim nextMatch = F.Rtds1.WaitForBody("""MatchID"":""104"",""Courtno"":1,""Matchline"":2")
        Assert.Contains("""homeCompetitor1"":""Smit Milan""", nextMatch)
        Assert.NotNull(F.Rtds2.WaitForBody("""MatchID"":""103"",""Courtno"":1,""Matchline"":1"))
        ' The current match is stored as court, colon, match, so court 1 with match 2 is "01:02".
        Assert.Equal("01:02", F.Scalar("select currentmatch from banen where baan=1"))

        ' A round start also sets the court's current match, as loading does; for court 2 the
        ' displays get a NEXTMATCH_CLEAR with an empty MatchID.
        Post("203", Action("203", "ROUND_START", 1, 0, 0))
        Assert.NotNull(F.Rtds1.WaitForBody("""MessageID"":""NEXTMATCH_CLEAR"",""MatchID"":"""",""Courtno"":2"))
        Assert.Equal("02:03", F.Scalar("select currentmatch from banen where baan=2"))
    End Sub

    <Fact>
    Public Sub ScoringActionsAreRegisteredAndABrokenBodyIsDropped()
        Post("103", Action("103", "MATCH_LOADED", 1, 0, 0))
        Post("103", Action("103", "SCORE_HOME_HEAD", 1, 3, 0))
        ' A cut-off body that is no valid JSON.
        Post("103", "{""data"":{""type"":""match-actions"",""attributes"":{""action"":")
        ' Valid JSON without attributes. Both this body and the one above are dropped, as the
        ' count of three actions below shows.
        Post("103", "{""data"":{""type"":""match-actions"",""id"":""1"",""status"":""INTERMEDIATE"",""relationships"":{""match"":{""data"":{""type"":""matches"",""id"":""103""}}}}}")
        ' Without relationships the match is the one of the path.
        Post("103", Action("103", "PENALTY_AWAY", 1, 4, 0, penaltiesAway:=1).Replace(",""relationships"":{""match"":{""data"":{""type"":""matches"",""id"":""103""}}}", ""))
        ' A 3000-character description is stored whole, as the length check below confirms.
        Post("103", Action("103", "SCORE_AWAY_PUNCH", 2, 4, 1, penaltiesAway:=1, description:=New String("x"c, 3000)))
        ' The round result of round 1: intermediate score 4-0, one away warning, a home win by
        ' PTF.
        Post("103", Action("103", "ROUND_END", 1, 4, 0, "INTERMEDIATE", 1))
        Post("103", Action("103", "MATCH_END", 3, 12, 5, "UNCONFIRMED", 2))
        ' Only the final MATCH_END status gives FinalResultAt its value; the UNCONFIRMED one just
        ' before carries the same scores.
        Post("103", Action("103", "MATCH_END", 3, 12, 5, "MATCH_END", 2))

        ' TryCast yields Nothing while the column is still DBNull, so WaitFor keeps polling until
        ' a worker thread writes the text.
        Assert.Equal("R3 1:10", ProgramFixture.WaitFor(Function() TryCast(F.Scalar("select FinalResultAt from toernooiindex where volgnummer=3"), String)))
        ' Only the three scoring actions land in PSS_Acties. Loading, round end, match end and the
        ' dropped bodies do not.
        Assert.Equal(3L, F.Scalar("select count(*) from PSS_Acties where volgnummer=3"))
        Assert.Equal("SCORE_HOME_HEAD,PENALTY_AWAY,SCORE_AWAY_PUNCH", F.Scalar("select group_concat(actie) from PSS_Acties where volgnummer=3"))
        Assert.Equal(3000L, F.Scalar("select length(description) from PSS_Acties where volgnummer=3 and actie='SCORE_AWAY_PUNCH'"))
        ' head1Blue 1 comes from the round-1 head score, warnings1Red 1 from the round-1 away
        ' penalty, and punch2Red 1 from the round-2 away punch. 4,0,1,WIN,R-PTF come from the
        ' round end, and PTF,12,5,2 and R3 1:10 from the final match end.
        Assert.Equal("1,1,1,4,0,1,WIN,R-PTF,PTF,12,5,2,R3 1:10",
                     F.Scalar("select head1Blue||','||warnings1Red||','||punch2Red||','||intermediate1Blue||','||intermediate1Red||','||Warnings1Red||','||Wintype1Blue||','||wintyperound1||','||" &
                              "Wintype||','||PointsBlue||','||PointsRed||','||WarningsRed||','||FinalResultAt from toernooiindexPSS where volgnummer=3"))
    End Sub

    <Fact>
    Public Sub AnAdjustedKickIsRegisteredAsATurningKick()
        Post("102", Action("102", "SCORE_HOME_KICK", 1, 2, 0))
        ' An adjustment from 2 to 4 after a home kick turns that kick into a turning kick.
        Post("102", Action("102", "ADJUST_SCORE", 1, 4, 0))
        ' Filtering on PointsBlue=4 makes WaitFor wait for the adjustment, not just the first
        ' kick. The result is tbody 1, body 0 and 4 points.
        Assert.Equal("1,0,4", ProgramFixture.WaitFor(Function() TryCast(F.Scalar("select tbody1Blue||','||body1Blue||','||PointsBlue from toernooiindexPSS where volgnummer=2 and PointsBlue=4"), String)))
    End Sub

    <Fact>
    Public Sub EachActionGoesOnToTheDisplaysAndUnchangedToTheExternalDevice()
        Post("104", Action("104", "MATCH_LOADED", 1, 0, 0))
        Dim punch = Action("104", "SCORE_HOME_PUNCH", 2, 1, 0, description:="to the displays")
        Post("104", punch)
        ' Each display gets its own body built from the action, with competitor names, countries,
        ' the round name, the match and the court as strings.
        For Each display In {F.Rtds1, F.Rtds2}
            Dim sent = display.WaitForBody("to the displays")
            Assert.Contains("""competitorBlue"":""Smit Milan"",""competitorRed"":""Lopez Pablo"",""countryBlue"":""NED"",""countryRed"":""ESP""", sent)
            Assert.Contains("""roundName"":""Semifinals""", sent)
            Assert.Contains("""matchId"":""104"",""courtNo"":""1"",""action"":""SCORE_HOME_PUNCH""", sent)
        Next
        ' The external device gets the posted body exactly as it was posted.
        Assert.Equal(punch, F.External.WaitForBody("to the displays"))
    End Sub

    <Fact>
    Public Sub ResultsAndUnconfirmedActionsReachTheResultsReceiver()
        Dim result = "{""data"":{""type"":""match-results"",""id"":""203"",""attributes"":{""winner"":""away""}}}"
        Post("203", result)
        Dim unconfirmed = Action("203", "MATCH_END", 3, 9, 11, "UNCONFIRMED", description:="for the results receiver")
        Post("203", unconfirmed)
        ' Waits for the later of the two posts, so the results receiver has had both by the time
        ' the two Contains checks run.
        Assert.NotNull(ProgramFixture.WaitFor(Function() F.Results.All().FirstOrDefault(Function(r) r.Value = unconfirmed).Key))
        ' Both the match result and the UNCONFIRMED action go to the same results path of match
        ' 203.
        Assert.Contains(New KeyValuePair(Of String, String)("/matches/203/results/", result), F.Results.All())
        Assert.Contains(New KeyValuePair(Of String, String)("/matches/203/results/", unconfirmed), F.Results.All())
    End Sub

    <Fact>
    Public Sub AResultTheReceiverMissesIsSentAgainAndAnEmptyEntryIsPassedBy()
        F.Ui(Sub()
                 F.Main.cmdClear.PerformClick()
                 ' A Nothing entry in the result queue, which the sender has to pass by.
                 webserverdataresult.Add(Nothing)
                 ' A free port has no listener, so sending the next result fails and the error
                 ' shows in the log.
                 F.Main.txtTaekoPlanPort.Text = ProgramFixture.FreePort().ToString
             End Sub)
        Try
            Post("104", "{""data"":{""type"":""match-results"",""id"":""104"",""attributes"":{""winner"":""home""}}}")
            Assert.True(ProgramFixture.WaitFor(Function() F.Ui(Function() F.Main.txtCommunication.Text.Contains("TaekoPlan Error"))))
        Finally
            ' Restoring the real port lets the queued result go out on a later attempt.
            F.Ui(Sub() F.Main.txtTaekoPlanPort.Text = F.Results.Port.ToString)
        End Try
        ' The result arrives after the earlier send failed and the Nothing entry ahead of it was
        ' passed by.
        Assert.NotNull(F.Results.WaitForBody("""id"":""104"""))
    End Sub

    <Fact>
    Public Sub TheScoreboardShowsTheCourtsAndEachAction()
        F.Ui(Sub() F.Main.RadPageView1.SelectedPage = F.Main.pageTournament)
        ProgramFixture.WaitFor(Function() F.Ui(Function() F.Main.cmdScoreboard.Visible))
        F.Ui(Sub() F.Main.cmdScoreboard.PerformClick())
        ' One visible scoreboard panel for each court, so the sample's two courts give two panels.
        Dim panels = ProgramFixture.WaitFor(Function() F.Ui(Function() ws_daedoscreens_public.DaedoScreen.Where(Function(p) p.Visible).ToList()))
        Assert.Equal(2, panels.Count)

        Post("203", Action("203", "MATCH_LOADED", 1, 0, 0))
        Post("203", Action("203", "SCORE_HOME_KICK", 1, 2, 0))
        Post("203", Action("203", "ROUND_END", 1, 5, 3, "INTERMEDIATE", 1))
        Dim court2 = panels(1)
        ' The round-1 result text is built from the scores 5 and 3 and the PTF decision of the
        ' round end.
        Assert.True(ProgramFixture.WaitFor(Function() F.Ui(Function() court2.ResultRound1 = "5-3 (PTF)")))
        ' The warning count of 1 comes from penaltiesAway in the round-end action.
        Assert.Equal({"Court 2", "Weber Felix", "Dubois Louis", "Junior Male -55kg", "Semifinals", "203", "1", "5", "3", "1"},
                     F.Ui(Function() {court2.CourtNo, court2.NameBlue, court2.NameRed, court2.Category, court2.Rondenaam, court2.Match, court2.Round, court2.ScoreBlue, court2.ScoreRed, court2.WarningRed}))
        ' Round 1 was won by the home side, so its result cell is blue.
        Assert.Equal(Color.Blue, F.Ui(Function() court2.ResultRound1BackColor))
    End Sub

    <Fact>
    Public Sub TheSetupPageTellsWhichReceiversAnswer()
        ' The connection test updates the label on its own, so WaitFor polls until display 1's
        ' port reads OK in green.
        Assert.True(ProgramFixture.WaitFor(Function() F.Ui(Function() F.Main.lblRTDS1.Text.EndsWith("with port " & F.Rtds1.Port & " is OK") AndAlso F.Main.lblRTDS1.ForeColor = Color.Green)))
        ' A port with no listener turns the external label to "NOT" in red; the next line restores
        ' the real port.
        F.Ui(Sub() F.Main.txtExternalPort.Text = ProgramFixture.FreePort().ToString)
        Assert.True(ProgramFixture.WaitFor(Function() F.Ui(Function() F.Main.lblExternal.Text.EndsWith(" is NOT") AndAlso F.Main.lblExternal.ForeColor = Color.Red)))
        F.Ui(Sub() F.Main.txtExternalPort.Text = F.External.Port.ToString)

        F.Ui(Sub()
                 F.Main.RadPageView1.SelectedPage = F.Main.pageSetup
                 F.Main.txtPSS.Text = "127.0.0.1"
             End Sub)
        ' Enabled is polled because the button can be busy with an earlier test run.
        ProgramFixture.WaitFor(Function() F.Ui(Function() F.Main.cmdTestPSS.Enabled))
        F.Ui(Sub() F.Main.cmdTestPSS.PerformClick())
        Assert.True(ProgramFixture.WaitFor(Function() F.Ui(Function() F.Main.lblPSS.Text = "Host 127.0.0.1 with port " & F.WtPort & " is OK")))

        ' A port that is no number: the press still ends within two cycles of the connection tests.
        F.Ui(Sub()
                 F.Main.txtPort.Text = "x"
                 F.Main.cmdTestPSS.PerformClick()
             End Sub)
        Try
            ' The button text is read only after the wait, when the press should have ended
            ' despite the bad port.
            Threading.Thread.Sleep(4500)
            Assert.Equal("Test connection", F.Ui(Function() F.Main.cmdTestPSS.Text))
        Finally
            F.Ui(Sub() F.Main.txtPort.Text = F.WtPort.ToString)
        End Try
    End Sub

    <Fact>
    Public Sub TheLogShowsBodiesOnlyWithTheDataToggleOnAndClearsEmptyLogAndQueues()
        Assert.Equal("", F.Ui(Function()
                                  F.Main.RadPageView1.SelectedPage = F.Main.pageCommunication
                                  ' With the data toggle off only request lines are logged, and
                                  ' Clear empties the log first.
                                  F.Main.ToggleData.Value = False
                                  F.Main.cmdClear.PerformClick()
                                  Return F.Main.txtCommunication.Text
                              End Function))
        F.HttpGet("/eventname")
        Assert.Contains("/eventname", F.Ui(Function() F.Main.txtCommunication.Text))
        ' The event name is the body of the answer, so it must not show while the toggle is off.
        Assert.DoesNotContain("Amsterdam", F.Ui(Function() F.Main.txtCommunication.Text))

        F.Ui(Sub() F.Main.ToggleData.Value = True)
        F.HttpGet("/eventname")
        Assert.Contains("Amsterdam Taekwondo Open 2026", F.Ui(Function() F.Main.txtCommunication.Text))

        Dim left = F.Ui(Function()
                            ' A thousand Nothing entries in each of the three queues show that
                            ' btnClear empties them all, however full they are.
                            For i = 1 To 1000
                                rtds1data.Add(Nothing)
                                rtds2data.Add(Nothing)
                                originalmatchdata.Add(Nothing)
                            Next
                            F.Main.btnClear.PerformClick()
                            Return rtds1data.Count + rtds2data.Count + originalmatchdata.Count
                        End Function)
        Assert.Equal(0, left)
    End Sub
End Class
