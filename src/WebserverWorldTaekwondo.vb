Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Data.OleDb
Imports System.Threading
Imports TP4_Webserver.modGlobal
Imports System.Text.RegularExpressions

''' <summary>
''' Runs an HTTP endpoint that takes match messages posted from a scoring system and turns them into
''' database records, scoreboard updates and forwarded messages, and it also answers GET queries
''' about the event. WTConnectionDetail starts the listener. Its handler, Request_Receive_WT, logs
''' each request, queues selected POST bodies on webserverdata as "A/&lt;match id&gt;/&lt;body&gt;"
''' and sends GET paths to query functions. ProcessData is a polling loop that takes those entries
''' one at a time, oldest first, and passes each to Process_MatchResult. That function finds the
''' court from the match code, caches competitor details per court in homecp and awaycp, queues
''' scoreboard data, records results and action counts in the PSS tables, and appends outgoing
''' messages to rtds1data and rtds2data. What the scoreboard and the forwarded messages show about
''' competitors therefore comes from the last MATCH_LOADED or ROUND_START processed for that court.
''' </summary>
Module WebserverWorldTaekwondo
    Private Delegate Sub UpdateGUIDelegate(ByVal Bval As String)
    ''' <summary>
    ''' Starts the listener on the port from the application settings, defaulting to 8085. A stored
    ''' port of "0" turns the listener off and returns before anything is created. Any failure while
    ''' creating or starting it, such as a port already in use, goes to the error log and is not
    ''' raised to the caller.
    ''' </summary>
    Sub WTConnectionDetail()
        Dim listener As Webserver.SimpleWebServer
        Dim Webserverpath As String
        Dim Webserverport As String

        Dim hostname = System.Net.Dns.GetHostName()


        Webserverport = ""

        Try
            Webserverport = GetSetting("TP4_Webserver", "Algemeen", "WebserverWorldTaekwondo_Port", "8085")
            If Webserverport = "0" Then
                Return
            End If

            Webserverpath = "http://+:" & Webserverport & "/"
            listener = New Webserver.SimpleWebServer(Webserverpath)

            ' The handler is attached before ServerStart, so it is in place for the first request.
            AddHandler listener.RequestReceived, AddressOf Request_Receive_WT
            listener.ServerStart()
        Catch ex As Exception
            LogError("WT webserver on port " & Webserverport & " did not start: " & ex.GetBaseException.ToString)
        End Try



    End Sub

    ''' <summary>
    ''' Background worker loop that drains webserverdata, the queue filled by Request_Receive_WT,
    ''' handling at most one entry per pass. Only entries starting with "A" are parsed; all others
    ''' are removed without processing. The loop ends only when the shared ThreadAbort flag is set,
    ''' and it then returns False.
    ''' </summary>
    Function ProcessData() As Boolean
        Dim MatchID As String = ""
        Dim FirstSlash As Integer = 0
        Dim SecondSlash As Integer = 0
        Dim resdata As String = ""
        Dim KeepRunning As Boolean = True

        Do While KeepRunning
            ' processingrequest is a busy flag shared with other code that touches the queue;
            ' while it is set, this pass does no work and just sleeps.
            If webserverdata.Count > 0 AndAlso Not processingrequest Then
                processingrequest = True
                Try
                    If Not IsNothing(webserverdata(0)) Then
                        resdata = webserverdata(0)
                        ' Entries have the form A/<match id>/<body>, as queued for POST /matches
                        ' requests. An empty entry makes Substring throw, and the catch below then
                        ' removes it.
                        If resdata.Substring(0, 1) = "A" Then
                            ' InStr is 1-based and Substring is 0-based. For "A/1203/{...}",
                            ' FirstSlash is 2 and SecondSlash is 7, so the id is Substring(2,
                            ' 7-2-1) = "1203", and Substring(7) is the body starting at "{". An
                            ' empty id ("A//...") gives length 0 and an empty MatchID.
                            FirstSlash = InStr(resdata, "/")
                            SecondSlash = InStr(FirstSlash + 1, resdata, "/")
                            MatchID = resdata.Substring(2, SecondSlash - FirstSlash - 1)
                            resdata = resdata.Substring(SecondSlash)
                            ' The id from the URL is passed as AddInfo, the fallback used when the
                            ' body has no relationships.match reference.
                            Process_MatchResult(resdata, MatchID)
                        End If
                    End If
                    ' The entry is removed only after processing, so index 0 stays the item being
                    ' worked on for the whole pass.
                    webserverdata.RemoveAt(0)
                Catch ex As Exception
                    ' An item that fails is dropped too, so it cannot block the items behind it.
                    webserverdata.RemoveAt(0)
                End Try
                processingrequest = False
            End If
            ' Each pass handles at most one entry and then sleeps 40 ms, which limits the queue to
            ' about 25 entries per second.
            Thread.Sleep(40)
            ' ThreadAbort is checked only after the sleep, so a stop request waits for the current
            ' entry to finish plus 40 ms.
            If ThreadAbort Then
                Return False
            End If
        Loop

        Return True
    End Function

    ''' <summary>
    ''' Writes respbody as a UTF-8 JSON:API response with status 200 and an exact Content-Length,
    ''' then closes the output stream, which completes the HTTP response. An empty body writes
    ''' nothing. The result is True in every case.
    ''' </summary>
    Private Function SendAnswer(context1 As HttpListenerContext, respbody As String) As Boolean
        Dim _responseArray = Encoding.UTF8.GetBytes(respbody)

        If _responseArray.Length > 0 Then
            Dim response = context1.Response
            response.StatusCode = 200
            response.ContentType = "Application/vnd.api+json"
            response.ContentLength64 = _responseArray.Length
            response.AddHeader("x-api-key", "YOUR_API_KEY")
            response.OutputStream.Write(_responseArray, 0, _responseArray.Length)
            response.OutputStream.Flush()
            response.OutputStream.Close()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles one queued match message. It unwraps the data object, works out the court and match
    ''' code, refreshes the per-court competitor cache, feeds the scoreboard and, when PSS
    ''' registration is on, writes round results and action counters. It returns "503 Service
    ''' unavailable" when no match can be identified, an empty string when the JSON cannot be read,
    ''' "True" after an INTERMEDIATE or qualifying UNCONFIRMED PSS update, and otherwise the message
    ''' with line breaks removed. Only that last path forwards the message to the RTDS queues and
    ''' records it in originalmatchdata.
    ''' </summary>
    Private Function Process_MatchResult(Matchdata As String, Optional AddInfo As String = "") As String
        Dim SQL As String = ""
        Dim matchid As String = ""
        Dim Matchcode As String = ""
        Dim matchdate As String = ""
        Dim baan As Integer = 0

        ' msg keeps the text exactly as received, line breaks included. It is what goes into
        ' originalmatchdata and what the forwarded copy is built from.
        Dim msg As String = Matchdata
        Dim VolgNR As Integer = 0
        Dim JSON_Items As Integer = 0
        Dim OutputString As String = ""
        Dim jdata As JObject
        Dim oread As OleDbDataReader = Nothing
        Dim oreadNext As OleDbDataReader = Nothing
        Dim RTDS1_URL As String
        Dim RTDS2_URL As String

        Dim httprecord As String = ""
        Dim action As String
        Dim status As String

        Dim ResultString As String = ""
        Dim actionline As String = ""

        ' An empty URL setting means that target is off. Forwarding happens when at least one of
        ' the two is set, and messages then go to both queues.
        RTDS1_URL = GetSetting("TP4_webserver", "Algemeen", "RTDS_URL1", "")
        RTDS2_URL = GetSetting("TP4_webserver", "Algemeen", "RTDS_URL2", "")
        Process_MatchResult = ""

        ' Line breaks are removed so that the regex can span the whole message, because . does not
        ' match a newline by default.
        Matchdata = Replace(Matchdata, vbNewLine, "")
        ' The pattern skips the outer brace and the first key, then captures from the next { to
        ' the last } that is directly followed by one more }. For
        ' {"data":{"type":"match-actions","attributes":{...}}}, group 1 is
        ' {"type":"match-actions","attributes":{...}}, which is the inner object.
        Dim pattern As String = "\{.*?\:(.*})\}"

        Try
            ' Regex.Match does not throw when nothing matches; it returns a failed match whose
            ' group value is an empty string.
            actionline = Regex.Match(Matchdata, pattern).Groups(1).Value
        Catch ex As Exception
            Return "503 Service unavailable"
        End Try


        Try
            ' A value that is not a JSON object, such as an array, fails the conversion to JObject
            ' and ends processing with an empty result.
            jdata = JsonConvert.DeserializeObject(actionline)
        Catch ex As Exception
            Return ""
        End Try

        Try
            ' The match code normally comes from relationships.match.data.id in the body. Any
            ' exception in this block, such as a missing data or id node, is swallowed, and
            ' Matchcode and baan keep whatever was assigned before it.
            If Not IsNothing(jdata("relationships")) AndAlso Not IsNothing(jdata("relationships")("match")) Then
                ' The court number is the leading part of the match code. With 3 characters and no
                ' dot it takes 1 digit ("101" gives 1); with 4 and no dot, 2 ("1203" gives 12);
                ' with 5 and a dot, 1 ("101.2" gives 1); with 6 and a dot, 2 ("1203.2" gives 12).
                ' Any other length leaves baan at 0. The string converts to Integer implicitly, so
                ' a non-digit throws into the catch below.
                If jdata("relationships")("match")("data")("id").ToString.Length = 3 And Not jdata("relationships")("match")("data")("id").ToString.Contains(".") Then
                    baan = Left(jdata("relationships")("match")("data")("id").ToString, 1)
                ElseIf jdata("relationships")("match")("data")("id").ToString.Length = 4 And Not jdata("relationships")("match")("data")("id").ToString.Contains(".") Then
                    baan = Left(jdata("relationships")("match")("data")("id").ToString, 2)
                ElseIf jdata("relationships")("match")("data")("id").ToString.Length = 5 And jdata("relationships")("match")("data")("id").ToString.Contains(".") Then
                    baan = Left(jdata("relationships")("match")("data")("id").ToString, 1)
                ElseIf jdata("relationships")("match")("data")("id").ToString.Length = 6 And jdata("relationships")("match")("data")("id").ToString.Contains(".") Then
                    baan = Left(jdata("relationships")("match")("data")("id").ToString, 2)
                End If
                Matchcode = jdata("relationships")("match")("data")("id").ToString
                matchid = Matchcode
            ElseIf AddInfo <> "" Then
                Matchcode = AddInfo

                If InStr(AddInfo, ".") = 0 Then
                    If AddInfo.Length = 3 Then
                        baan = AddInfo.Substring(0, 1)
                    ElseIf AddInfo.Length = 4 Then
                        baan = AddInfo.Substring(0, 2)
                    End If
                ElseIf InStr(AddInfo, ".") <> 0 Then
                    If AddInfo.Length = 5 Then
                        baan = AddInfo.Substring(0, 1)
                    ElseIf AddInfo.Length = 6 Then
                        baan = AddInfo.Substring(0, 2)
                    End If
                End If

                matchid = Matchcode
            Else
                ' Neither source gives a match code, so nothing is processed.
                Return "503 Service unavailable"
            End If

        Catch ex As Exception

        End Try

        ' The match date comes from the date box in the main window, not from the message. Every
        ' lookup below filters on it.
        matchdate = ConvertDate(WS_Main_public.cmbDatum.Text)

        Try
            ' The cache and scoreboard work is skipped when deserialization produced no object.
            If Not IsNothing(jdata) Then
                Dim actiontitle As String = ""
                Dim RoundNumber As String

                ' A missing attributes node makes this line throw. The outer catch then logs a
                ' JSON conversion error, and both the cache and scoreboard updates are skipped.
                If Not IsNothing(jdata("attributes")("action")) Then
                    actiontitle = jdata("attributes")("action").ToString()
                Else
                    actiontitle = ""
                End If

                ' Competitor details are read again only when a match is loaded or a round starts.
                ' All other messages for the court use what was cached in homecp and awaycp at
                ' that point.
                If actiontitle = "MATCH_LOADED" Or actiontitle = "ROUND_START" Then
                    ' speler1 maps to the columns ending in 1 and to homecp; speler2 maps to those
                    ' ending in 2 and to awaycp. The round-rules row is found by klasse and
                    ' leeftijdcategorie, each plus 1.
                    SQL = "Select volgnummer,dln, TN1.naam as achternaam1,TN1.GAL as GAL1, TN2.GAL as GAL2,TN1.roepnaam as roepnaam1,TN2.naam as achternaam2,TN2.roepnaam as roepnaam2, "
                    SQL = SQL + "rondenaam,wtfname,fullname,L1.afkorting as Vlag1, L2.afkorting as Vlag2,L1.afkorting as Landcode1,L2.afkorting as landcode2,speeltijd,pouletype,rules "
                    SQL = SQL + "from ((((((toernooiindex TI "
                    SQL = SQL + "left join poule_indeling PI on PI.pouledln=TI.dln) left join toernooideelnemers TN1 on TN1.startnummer=TI.speler1) "
                    SQL = SQL + "left join toernooideelnemers TN2 on TN2.startnummer=TI.speler2) "
                    SQL = SQL + "left join lftcatklasserondes LKR on LKR.klasse=PI.klasse+1 and LKR.lftcat=PI.leeftijdcategorie+1) "
                    SQL = SQL + "left join landen L1 on L1.afkorting=TN1.nationaliteit) "
                    SQL = SQL + "left join Landen L2 on L2.afkorting=TN2.nationaliteit) "
                    ' The date is put into the SQL as a #...# literal, so its format depends
                    ' entirely on ConvertDate.
                    SQL = SQL + "where categorie=? and speeltijd=? and speeldatum=#" & matchdate & "#"

                    Dim cmdMatch As New OleDbCommand(SQL, cn)
                    ' OleDb binds ? placeholders by position, not by name, so these AddWithValue
                    ' calls must keep the same order as categorie and speeltijd in the SQL.
                    ' maak_partijcode converts the match code into the form stored in speeltijd.
                    cmdMatch.Parameters.AddWithValue("@categorie", Convert.ToString(categoriegroep))
                    cmdMatch.Parameters.AddWithValue("@speeltijd", maak_partijcode(Matchcode))
                    oread = cmdMatch.ExecuteReader
                    If oread.HasRows Then
                        oread.Read()
                        ' Storing volgnummer here lets the fallback lookup further down be
                        ' skipped.
                        VolgNR = oread("volgnummer")
                        Try
                            ' Only the first row is used. If filling fails, for example on an
                            ' index outside the homecp or awaycp arrays, the error is shown in a
                            ' message box and logged, and fields already set keep their new
                            ' values.
                            homecp(baan).WTFName = oread("WTFName").ToString
                            homecp(baan).Fullname = oread("fullname").ToString
                            homecp(baan).Round = Maak_RondenaamWT(oread("Rondenaam").ToString, oread("dln").ToString, 2, oread("pouletype"))
                            ' A NULL rules column becomes 0, so the scoreboard and the forwarded
                            ' rules field always have a value.
                            If Not IsDBNull(oread("rules")) Then
                                homecp(baan).Rules = oread("rules").ToString
                            Else
                                homecp(baan).Rules = 0
                            End If

                            homecp(baan).GAL = oread("GAL1").ToString
                            homecp(baan).country = oread("landcode1").ToString
                            homecp(baan).Lastname = oread("achternaam1").ToString
                            homecp(baan).Firstname = oread("roepnaam1").ToString
                            homecp(baan).Flag = oread("Vlag1").ToString
                            awaycp(baan).GAL = oread("GAL2").ToString
                            awaycp(baan).country = oread("landcode2").ToString
                            awaycp(baan).Lastname = oread("achternaam2").ToString
                            awaycp(baan).Firstname = oread("roepnaam2").ToString
                            awaycp(baan).Flag = oread("Vlag2").ToString
                        Catch ex As Exception
                            TKW_msgbox(ex.GetBaseException.ToString)
                            LogError("Update home/away CP" & ex.GetBaseException.ToString)
                        End Try
                    End If
                    ' The reader is closed whether or not a row was found, before the same
                    ' connection runs the next statements.
                    oread.Close()

                    ' Records which match is now on this court. Court 0 is used when the match
                    ' code gave no court.
                    SQL = "Update banen set currentmatch='" & SqlText(maak_partijcode(Matchcode)) & "',currentmatchdate=now() where baan=" & baan
                    ExecuteSQL(SQL, cn)

                    ' The next-match list is built only when an RTDS target is configured.
                    If RTDS1_URL <> "" Or RTDS2_URL <> "" Then
                        SQL = "select T1.naam as naam1, T1.roepnaam as roepnaam1, T2.naam as naam2, t2.roepnaam as roepnaam2, wtfname, speeltijd,rondenaam,dln, "
                        SQL = SQL & "L1.afkorting as Vlag1, L2.afkorting as Vlag2, T1.nationaliteit as Country1, T2.nationaliteit as Country2,pouletype "
                        SQL = SQL & "from (((((toernooiindex TI left join toernooideelnemers T1 On T1.startnummer=TI.speler1) "
                        SQL = SQL & "left join toernooideelnemers T2 On T2.startnummer=TI.speler2) left join poule_indeling PI On PI.pouledln=TI.dln) "
                        SQL = SQL & "left join landen L1 On T1.nationaliteit=L1.afkorting) left join landen L2 On T2.nationaliteit=L2.afkorting) "
                        ' Candidates are matches on the same court and date whose winner is
                        ' neither '1' nor '2'. The second parameter excludes the current match.
                        SQL = SQL & "where categorie=? and winnaar<>'1' and winnaar <>'2' and speeldatum=#" & matchdate & "# And speelveld=" & baan & " "
                        SQL = SQL & "and speeltijd<>?  "
                        ' Matches are ordered by the last two characters of speeltijd, then by its
                        ' third character.
                        SQL = SQL & " order by right(speeltijd,2) asc,mid(speeltijd,3,1) asc"

                        JSON_Items = 0
                        Dim cmdNext As New OleDbCommand(SQL, cn)
                        cmdNext.Parameters.AddWithValue("@categorie", Convert.ToString(categoriegroep))
                        cmdNext.Parameters.AddWithValue("@speeltijd", maak_partijcode(Matchcode))
                        oreadNext = cmdNext.ExecuteReader
                        With oreadNext
                            If .HasRows Then
                                ' At most three matches are sent, and Matchline carries their
                                ' position, 1 to 3, in this order.
                                Do While .Read And JSON_Items < 3
                                    JSON_Items = JSON_Items + 1
                                    Dim NW As New JSON_NextMatchesDisplay

                                    NW.EventName = eventname
                                    NW.MessageID = "NEXTMATCH"
                                    NW.MatchID = Partijcode(oreadNext("Speeltijd").ToString)
                                    NW.Courtno = baan
                                    NW.Matchline = JSON_Items
                                    NW.homeCompetitor1 = oreadNext("naam1").ToString & Space(1) & oreadNext("roepnaam1").ToString
                                    NW.AwayCompetitor1 = oreadNext("naam2").ToString & Space(1) & oreadNext("roepnaam2").ToString
                                    NW.Country1 = oreadNext("Country1").ToString
                                    NW.Country2 = oreadNext("Country2").ToString
                                    NW.Vlag1 = oreadNext("Vlag1").ToString
                                    NW.Vlag2 = oreadNext("Vlag2").ToString
                                    NW.Rondenaam = Maak_RondenaamWT(oreadNext("rondenaam").ToString, oreadNext("dln").ToString, 1, oreadNext("pouletype"))
                                    NW.Gewichtsklasse = oreadNext("wtfname").ToString

                                    OutputString = JsonConvert.SerializeObject(NW, Formatting.None)
                                    ' The same serialized text goes to both RTDS queues.
                                    rtds1data.Add(OutputString)
                                    rtds2data.Add(OutputString)
                                Loop
                            Else
                                ' With no remaining match on the court, a single NEXTMATCH_CLEAR
                                ' with Matchline 0 and empty fields is sent instead.
                                Dim NW As New JSON_NextMatchesDisplay

                                NW.EventName = eventname
                                NW.MessageID = "NEXTMATCH_CLEAR"
                                NW.MatchID = ""
                                NW.Courtno = baan
                                NW.Matchline = 0
                                NW.homeCompetitor1 = ""
                                NW.AwayCompetitor1 = ""
                                NW.Country1 = ""
                                NW.Country2 = ""
                                NW.Vlag1 = ""
                                NW.Vlag2 = ""
                                NW.Rondenaam = ""
                                NW.Gewichtsklasse = ""
                                OutputString = JsonConvert.SerializeObject(NW, Formatting.None)
                                rtds1data.Add(OutputString)
                                rtds2data.Add(OutputString)
                            End If
                        End With
                        oreadNext.Close()


                    End If

                End If

                Try
                    ' The scoreboard is fed only when its form is loaded and the court is known,
                    ' so court 0 gets no scoreboard update. Names, category, round and flags come
                    ' from the cache filled on MATCH_LOADED or ROUND_START, so they show whatever
                    ' was cached last for this court.
                    If isloaded(ws_daedoscreens_public) And baan > 0 Then
                        Dim SD = New clsScoreboardData
                        With SD
                            SD.courtno = baan
                            ' Home is shown as blue and away as red, each as last name followed by
                            ' first name.
                            SD.BlueName = homecp(baan).Lastname & Space(1) & homecp(baan).Firstname
                            SD.RedName = awaycp(baan).Lastname & Space(1) & awaycp(baan).Firstname
                            ' A CategorieNaam setting of 0 shows the short WTFName; any other
                            ' value shows the full category name.
                            If GetSetting("TP4_webserver", "Algemeen", "CategorieNaam", 0) = 0 Then
                                SD.Category = homecp(baan).WTFName
                            Else
                                SD.Category = homecp(baan).Fullname
                            End If
                            SD.Roundname = homecp(baan).Round
                            ' round, score and penalties are required. If any of them is missing,
                            ' its line throws and no scoreboard record is queued for this message.
                            SD.Round = jdata("attributes")("round").ToString
                            SD.Rules = homecp(baan).Rules
                            SD.Match = Matchcode
                            SD.Flag1picture = FlagsFromResource.Flag(homecp(baan).Flag)
                            SD.Flag2Picture = FlagsFromResource.Flag(awaycp(baan).Flag)
                            ' roundTime is optional; without it, Tijd keeps its default.
                            If Not IsNothing(jdata("attributes")("roundTime")) Then

                                SD.Tijd = jdata("attributes")("roundTime").ToString()
                            End If
                            SD.ScoreBlue = jdata("attributes")("score")("home").ToString()
                            SD.ScoreRed = jdata("attributes")("score")("away").ToString()
                            SD.PenaltyBlue = jdata("attributes")("penalties")("home").ToString()
                            SD.PenaltyRed = jdata("attributes")("penalties")("away").ToString()
                            If Not IsNothing(jdata("attributes")("action")) Then
                                actiontitle = jdata("attributes")("action").ToString()
                            Else
                                actiontitle = ""
                            End If
                            ' IntermediateResult is 0 by default, -1 for a newly loaded match, and
                            ' 1 to 3 when an INTERMEDIATE status reports that round's result.
                            SD.IntermediateResult = 0
                            ' Each recognised action sets the status text and colours on the
                            ' scoreboard; an unrecognised action leaves Status unset.
                            If actiontitle = "MATCH_TIME" Or actiontitle = "MATCH_RESUME" Then
                                actiontitle = "RUNNING"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Green
                                SD.Statusforecolor = Color.Black
                            ElseIf actiontitle = "MATCH_LOADED" Then
                                actiontitle = "MATCH LOADED"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Magenta
                                SD.Statusforecolor = Color.Black
                                SD.IntermediateResult = -1
                            ElseIf actiontitle = "ROUND_END" Then
                                actiontitle = "End ROUND"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Blue
                                SD.Statusforecolor = Color.White
                            ElseIf actiontitle = "MATCH_END" Then
                                actiontitle = "End MATCH"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Blue
                                SD.Statusforecolor = Color.White
                                ' At match end, the penalty counts are blanked on the scoreboard.
                                SD.PenaltyBlue = ""
                                SD.PenaltyRed = ""
                            ElseIf actiontitle = "ROUND_START" Then
                                actiontitle = "START ROUND"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Blue
                                SD.Statusforecolor = Color.White
                            ElseIf actiontitle = "ROUND_END" Then
                                actiontitle = "End ROUND"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Blue
                            ElseIf actiontitle = "KYESHI_CHANGE" Then
                                actiontitle = "KYESHI"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Yellow
                                SD.Statusforecolor = Color.Black
                            ElseIf actiontitle = "MATCH_TIMEOUT" Then
                                actiontitle = "TIMEOUT"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Red
                                SD.Statusforecolor = Color.White
                            ElseIf actiontitle = "VR_HOME_REQUEST" Then
                                actiontitle = "VIDEO REPLAY BLUE"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Lime
                                SD.Statusforecolor = Color.Blue
                            ElseIf actiontitle = "VR_AWAY_REQUEST" Then
                                actiontitle = "VIDEO REPLAY RED"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Lime
                                SD.Statusforecolor = Color.Red
                            ElseIf actiontitle = "VR_HOME_ACCEPTED" Then
                                actiontitle = "VR ACCEPTED"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Lime
                            ElseIf actiontitle = "VR_AWAY_ACCEPTED" Then
                                actiontitle = "VR ACCEPTED"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Lime
                                SD.Statusforecolor = Color.Black
                            ElseIf actiontitle = "VR_HOME_REJECTED" Then
                                actiontitle = "VR REJECTED"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Lime
                                SD.Statusforecolor = Color.Black
                            ElseIf actiontitle = "VR_AWAY_REJECTED" Then
                                actiontitle = "VR REJECTED"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.Lime
                                SD.Statusforecolor = Color.Black
                            ElseIf actiontitle = "ADJUST_SCORE" Then
                                actiontitle = "ADJUST SCORE"
                                SD.Status = actiontitle
                                SD.Statusbackcolor = Color.CadetBlue
                                SD.Statusforecolor = Color.Black
                            End If

                            ' From here on, actiontitle holds attributes.status rather than the
                            ' action.
                            If Not IsNothing(jdata("attributes")("status")) Then
                                actiontitle = jdata("attributes")("status").ToString()
                            Else
                                actiontitle = ""
                            End If

                            If actiontitle = "INTERMEDIATE" Then
                                'Resultaat ophalen
                                RoundNumber = jdata("attributes")("round").ToString()
                                Dim Bluename As String = jdata("attributes")("round").ToString() & "Blue"
                                Dim Redname As String = jdata("attributes")("round").ToString() & "Red"
                                Dim ScoreBlue As String = jdata("attributes")("score")("home").ToString()
                                Dim scorered = jdata("attributes")("score")("away").ToString()
                                Dim warningsblue As String = jdata("attributes")("penalties")("home").ToString()
                                Dim warningsred As String = jdata("attributes")("penalties")("away").ToString()
                                Dim wintyperound As String = jdata("attributes")("result")("decision").ToString()
                                Dim wintypeblue = jdata("attributes")("result")("homeType").ToString()
                                Dim wintypered = jdata("attributes")("result")("awayType").ToString()
                                ' An empty decision becomes R-PTF. Equal scores always become
                                ' R-SUP, whatever the decision said.
                                If wintyperound = Nothing Then wintyperound = "R-PTF"
                                If ScoreBlue = scorered Then wintyperound = "R-SUP"

                                ' RoundNumber is a string compared with a number, so VB converts
                                ' it. A non-numeric round throws and is logged below, and rounds
                                ' other than 1 to 3 leave the round results unset.
                                If RoundNumber = 1 Then
                                    SD.IntermediateResult = 1
                                    ' Home 5 and away 3 with an empty decision give "5-3 (R-PTF)";
                                    ' home 7 and away 7 give "7-7 (R-SUP)".
                                    SD.ResultRound1 = ScoreBlue & "-" & scorered & Space(1) & "(" & wintyperound & ")"
                                    ' The round cell is blue when home is marked WIN and red
                                    ' otherwise, including when neither side is marked WIN.
                                    If wintypeblue = "WIN" Then
                                        SD.resultRound1Backcolor = Color.Blue
                                    Else
                                        SD.resultRound1Backcolor = Color.Red
                                    End If
                                ElseIf RoundNumber = 2 Then
                                    SD.IntermediateResult = 2
                                    SD.ResultRound2 = ScoreBlue & "-" & scorered & Space(1) & "(" & wintyperound & ")"
                                    If wintypeblue = "WIN" Then
                                        SD.ResultRound2Backcolor = Color.Blue
                                    Else
                                        SD.ResultRound2Backcolor = Color.Red
                                    End If
                                ElseIf RoundNumber = 3 Then
                                    SD.IntermediateResult = 3
                                    SD.ResultRound3 = ScoreBlue & "-" & scorered & Space(1) & "(" & wintyperound & ")"
                                    If wintypeblue = "WIN" Then
                                        SD.ResultRound3Backcolor = Color.Blue
                                    Else
                                        SD.ResultRound3Backcolor = Color.Red
                                    End If
                                End If


                            End If

                            ' An UNCONFIRMED status also clears the penalty display.
                            If actiontitle = "UNCONFIRMED" Then
                                SD.PenaltyBlue = ""
                                SD.PenaltyRed = ""
                            End If

                            ' The record is only queued here; it is not drawn in this method.
                            scoreboarddata.Add(SD)
                        End With
                    End If
                Catch ex As Exception
                    LogError("RTDS/Scoreboard update" & ex.GetBaseException.ToString)
                End Try



            End If
        Catch ex As Exception
            LogError("Convert JSON data" & ex.GetBaseException.ToString)
        End Try


        Try
            'Wedstrijdgegevens ophalen indien niet bekend
            If VolgNR = 0 Then
                ' Fallback when the load query did not run or found nothing. Only volgnummer is
                ' read, filtered on main_categorie, the match code and the selected date.
                SQL = "Select volgnummer from toernooiindex where categorie=? and speeltijd=? and speeldatum=#" & matchdate & "#"
                Dim cmdVolgnummer As New OleDbCommand(SQL, cn)
                cmdVolgnummer.Parameters.AddWithValue("@categorie", main_categorie)
                cmdVolgnummer.Parameters.AddWithValue("@speeltijd", maak_partijcode(Matchcode))
                oread = cmdVolgnummer.ExecuteReader
                ' An unknown match leaves VolgNR 0, and the reader is closed all the same.
                If oread.Read() Then VolgNR = oread("volgnummer")
                oread.Close()
            End If

        Catch ex As Exception

        End Try

        ' PSS registration runs only when it is switched on and the match has a volgnummer. Every
        ' statement below is keyed on that number.
        If RegisterPSS = 1 And VolgNR > 0 Then
            Try
                ' A PSS row is created, with the match code, on the first message for a match, so
                ' later UPDATE statements have a row to change.
                SQL = "Select volgnummer from toernooiindexPSS where volgnummer=" & VolgNR
                oread = New OleDbCommand(SQL, cn).ExecuteReader
                If oread.HasRows = False Then
                    SQL = "Insert into ToernooiindexPSS (volgnummer, matchid) values (" & VolgNR & ",'" & SqlText(matchid) & "')"
                    ExecuteSQL(SQL, cn)
                End If
                oread.Close()
            Catch ex As Exception
                ' Only the SQL text is logged, not the exception.
                LogError("PSS Actions SQL: " & SQL)
                oread.Close()
            End Try

            ' status drives the three result blocks below; the action drives the counters further
            ' down.
            If Not IsNothing(jdata("attributes")("status")) Then
                status = jdata("attributes")("status").ToString()
            Else
                status = ""
            End If

            Try
                ' Each INTERMEDIATE status writes the round's result into columns named after the
                ' round number.
                If status = "INTERMEDIATE" Then
                    'Resultaat ophalen
                    Dim RoundNumber As String = jdata("attributes")("round").ToString()
                    ' SqlNumber turns the round into digits for the column name. Round "2" gives
                    ' 2Blue and 2Red, producing columns such as intermediate2Blue, Warnings2Red
                    ' and Wintype2Blue; a non-integer round becomes 0.
                    Dim Bluename As String = SqlNumber(jdata("attributes")("round").ToString()) & "Blue"
                    Dim Redname As String = SqlNumber(jdata("attributes")("round").ToString()) & "Red"
                    Dim ScoreBlueText As String = jdata("attributes")("score")("home").ToString()
                    Dim ScoreRedText = jdata("attributes")("score")("away").ToString()
                    Dim warningsblue As String = jdata("attributes")("penalties")("home").ToString()
                    Dim warningsred As String = jdata("attributes")("penalties")("away").ToString()
                    Dim wintyperound As String = jdata("attributes")("result")("decision").ToString()
                    Dim wintypeblue = jdata("attributes")("result")("homeType").ToString()
                    Dim wintypered = jdata("attributes")("result")("awayType").ToString()
                    ' An empty decision becomes R-PTF and a tie becomes R-SUP.
                    If wintyperound = Nothing Then wintyperound = "R-PTF"
                    If ScoreBlueText = ScoreRedText Then wintyperound = "R-SUP"

                    '6 december 2022: taken om de "penalty situatie tussen ronde 2-3 op te lossen. (Dokter langdurig bezoek)


                    If wintyperound.Length = 3 And Not wintyperound.Contains("-") Then
                        ' A three-letter code without a hyphen gets the R- prefix, so "PTF" is
                        ' stored as "R-PTF". Codes that already have it, such as "R-SUP", are
                        ' longer and are left alone.
                        wintyperound = "R-" & wintyperound
                    End If

                    Try
                        ' For round 2, this statement sets wintyperound2, intermediate2Blue and
                        ' intermediate2Red, Warnings2Blue and Warnings2Red, and Wintype2Blue and
                        ' Wintype2Red for that volgnummer.
                        SQL = "Update toernooiindexPSS set "
                        SQL = SQL + "wintyperound" & SqlNumber(RoundNumber) & "='" & SqlText(wintyperound) & "' ,"
                        SQL = SQL + "intermediate" & Bluename & "=" & SqlNumber(ScoreBlueText) & ", "
                        SQL = SQL + "intermediate" & Redname & "=" & SqlNumber(ScoreRedText) & ", "
                        SQL = SQL + "Warnings" & Bluename & "=" & SqlNumber(warningsblue) & ", "
                        SQL = SQL + "Warnings" & Redname & "=" & SqlNumber(warningsred) & ", "
                        SQL = SQL + "Wintype" & Bluename & "='" & SqlText(wintypeblue) & "', "
                        SQL = SQL + "Wintype" & Redname & "='" & SqlText(wintypered) & "' "
                        SQL = SQL + "where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                        ' A successful update returns at once with the text "True". This message
                        ' is then not checked for MATCH_END, not logged as an action, not
                        ' forwarded and not added to originalmatchdata. If the update throws,
                        ' processing falls through to those steps.
                        Return True
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            Try
                ' UNCONFIRMED writes the match-level outcome: the overall Wintype, both point
                ' totals and both warning counts.
                If status = "UNCONFIRMED" Then
                    'Resultaat ophalen
                    Dim RoundNumber As String = jdata("attributes")("round").ToString()
                    Dim Bluename As String = SqlNumber(jdata("attributes")("round").ToString()) & "Blue"
                    Dim Redname As String = SqlNumber(jdata("attributes")("round").ToString()) & "Red"
                    Dim ScoreBlueText As String = jdata("attributes")("score")("home").ToString()
                    Dim ScoreRedText = jdata("attributes")("score")("away").ToString()
                    Dim warningsblue As String = jdata("attributes")("penalties")("home").ToString()
                    Dim warningsred As String = jdata("attributes")("penalties")("away").ToString()
                    Dim wintyperound As String = jdata("attributes")("result")("decision").ToString()
                    Dim wintypeblue = jdata("attributes")("result")("homeType").ToString()
                    Dim wintypered = jdata("attributes")("result")("awayType").ToString()
                    ' Unlike the round result, these defaults have no R- prefix, and no prefix is
                    ' added later: an empty decision becomes PTF and a tie becomes SUP.
                    If wintyperound = Nothing Then wintyperound = "PTF"
                    If ScoreBlueText = ScoreRedText Then wintyperound = "SUP"


                    '6 december 2022: taken om de "penalty situatie tussen ronde 2-3 op te lossen. (Dokter langdurig bezoek)
                    SQL = "Update toernooiindexPSS set Wintype='" & SqlText(wintyperound) & "',PointsBlue=" & SqlNumber(ScoreBlueText) & ", Pointsred=" & SqlNumber(ScoreRedText) & ", warningsblue=" & SqlNumber(warningsblue) & ", warningsred=" & SqlNumber(warningsred) & " where volgnummer=" & VolgNR
                    ' The update sets the overall Wintype, PointsBlue and PointsRed, and
                    ' warningsblue and warningsred; non-integer values are stored as 0 through
                    ' SqlNumber.
                    ExecuteSQL(SQL, cn)

                    ' For tournament type 4 in round 2, the same values are also written as the
                    ' round 2 result. The function then returns "True" early, as on the
                    ' INTERMEDIATE path.
                    If WT_Toernooitype = 4 And RoundNumber = 2 Then
                        Try
                            SQL = "Update toernooiindexPSS set "
                            SQL = SQL + "wintyperound" & SqlNumber(RoundNumber) & "='" & SqlText(wintyperound) & "' ,"
                            SQL = SQL + "intermediate" & Bluename & "=" & SqlNumber(ScoreBlueText) & ", "
                            SQL = SQL + "intermediate" & Redname & "=" & SqlNumber(ScoreRedText) & ", "
                            SQL = SQL + "Warnings" & Bluename & "=" & SqlNumber(warningsblue) & ", "
                            SQL = SQL + "Warnings" & Redname & "=" & SqlNumber(warningsred) & ", "
                            SQL = SQL + "Wintype" & Bluename & "='" & SqlText(wintypeblue) & "', "
                            SQL = SQL + "Wintype" & Redname & "='" & SqlText(wintypered) & "' "
                            SQL = SQL + "where volgnummer=" & VolgNR
                            ExecuteSQL(SQL, cn)
                            Return True
                        Catch ex As Exception

                        End Try
                    End If

                End If

            Catch ex As Exception

            End Try

            Try
                ' At MATCH_END, the moment of the final result is stored in both the PSS table and
                ' the main match table. A missing roundTime throws and is swallowed, so neither is
                ' written.
                If status = "MATCH_END" Then
                    ' Round "3" and roundTime "0:45" give "R3 0:45".
                    Dim FinalOutcome = "R" & jdata("attributes")("round").ToString() & Space(1) & jdata("attributes")("roundTime").ToString()
                    SQL = "Update toernooiindexPSS set FinalResultAt='" & SqlText(FinalOutcome) & "' where volgnummer=" & VolgNR
                    ExecuteSQL(SQL, cn)
                    SQL = "Update toernooiindex set FinalResultAt='" & SqlText(FinalOutcome) & "' where volgnummer=" & VolgNR
                    ExecuteSQL(SQL, cn)
                End If

            Catch ex As Exception

            End Try

            ' These defaults are what gets stored for any field that fails to parse below.
            Dim Round As Integer = 0
            Dim ScoreBlue As Integer = 0
            Dim scorered As Integer = 0
            Dim penaltyblue As Integer = 0
            Dim penaltyred As Integer = 0
            Dim roundtimer As String = ""
            Dim hitlevel As Integer = 0
            Dim position As Integer = 0
            Dim description As String = ""


            Try
                action = jdata("attributes")("action").ToString()
                ' Only actions named in this space-separated list are logged and counted; all
                ' others go straight to the forwarding step.
                If "ADJUST_SCORE INVALIDATE_SCORE ADJUST_PENALTY PENALTY_HOME PENALTY_AWAY SCORE_HOME_PUNCH SCORE_AWAY_PUNCH SCORE_HOME_KICK SCORE_AWAY_KICK SCORE_HOME_TKICK SCORE_AWAY_TKICK SCORE_HOME_HEAD SCORE_AWAY_HEAD SCORE_HOME_THEAD SCORE_AWAY_THEAD VR_HOME_REQUEST VR_HOME_ACCEPTED VR_HOME_REJECTED VR_AWAY_REQUEST VR_AWAY_ACCEPTED VR_AWAY_REJECTED".Contains(action) Then
                    Try
                        ' Each value converts implicitly to Integer, in this order. The first one
                        ' that is missing or non-numeric stops the rest, logs the whole message
                        ' and leaves the remaining fields at their defaults. hitlevel and
                        ' description must also be present.
                        position = jdata("attributes")("position").ToString()
                        ScoreBlue = jdata("attributes")("score")("home").ToString()
                        scorered = jdata("attributes")("score")("away").ToString()
                        penaltyblue = jdata("attributes")("penalties")("home").ToString()
                        penaltyred = jdata("attributes")("penalties")("away").ToString()
                        Round = jdata("attributes")("round").ToString()
                        roundtimer = jdata("attributes")("roundTime").ToString()
                        hitlevel = jdata("attributes")("hitlevel").ToString()
                        description = jdata("attributes")("description").ToString()

                        ' A four-character time such as "1:23" is padded to "01:23"; other lengths
                        ' are kept.
                        If roundtimer.Length = 4 Then
                            roundtimer = "0" & roundtimer
                        End If
                    Catch ex As Exception
                        LogError("Invalid data sent " & jdata.ToString)
                    End Try

                    'fixed actions
                    SQL = "Insert into PSS_Acties (volgnummer,actie,positie,ronde,rondetijd,scoreblauw,scorerood,penaltiesblauw,penaltiesrood,hitlevel,description) values ( " & VolgNR & ",'" & action & "'," & position & ","
                    SQL = SQL & Round & ",'" & SqlText(roundtimer) & "'," & ScoreBlue & "," & scorered & "," & penaltyblue & "," & penaltyred & "," & hitlevel & ",'" & SqlText(description) & "')"
                    ' Every listed action is inserted as one row, whether or not its fields
                    ' parsed, and VolgNR ties it to the match.
                    ExecuteSQL(SQL, cn)

                    ' Column suffix for this round: round 2 gives 2Blue and 2Red, and a failed
                    ' parse gives 0Blue.
                    Dim Bluename As String = Round.ToString & "Blue"
                    Dim Redname As String = Round.ToString & "Red"

                    ' Pending score entries for this match are taken out of the shared LastActions
                    ' list. The loop runs backwards so RemoveAt does not shift entries still to be
                    ' visited; if more than one matches, LastAction ends with the one at the
                    ' lowest index. Every listed action clears the entry, so an ADJUST_SCORE can
                    ' only refer to a score sent directly before it for the same match.
                    For i As Integer = LastActions.Count - 1 To 0 Step -1
                        If LastActions(i).volgnummer = VolgNR Then
                            LastAction = LastActions(i).action
                            Try
                                LastActions.RemoveAt(i)
                            Catch ex As Exception

                            End Try
                        End If
                    Next


                    ' Each score, penalty and video-replay action adds 1 to its counter for this
                    ' round and side, home as Blue and away as Red, and copies the current totals.
                    ' For example, SCORE_AWAY_HEAD in round 3 raises head3Red by 1.
                    If action = "SCORE_HOME_PUNCH" Then
                        SQL = "Update toernooiindexPSS set punch" & Bluename & "=punch" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & " where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_AWAY_PUNCH" Then
                        SQL = "Update toernooiindexPSS set punch" & Redname & "=punch" & Redname & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_HOME_KICK" Then
                        SQL = "Update toernooiindexPSS set body" & Bluename & "=body" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_AWAY_KICK" Then
                        SQL = "Update toernooiindexPSS set body" & Redname & "=body" & Redname & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_HOME_TKICK" Then
                        SQL = "Update toernooiindexPSS set tbody" & Bluename & "=tbody" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_AWAY_TKICK" Then
                        SQL = "Update toernooiindexPSS set tbody" & Redname & "=tbody" & Redname & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_HOME_HEAD" Then
                        SQL = "Update toernooiindexPSS set head" & Bluename & "=head" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_AWAY_HEAD" Then
                        SQL = "Update toernooiindexPSS set head" & Redname & "=head" & Redname & "+1 ,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_HOME_THEAD" Then
                        SQL = "Update toernooiindexPSS set thead" & Bluename & "=thead" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "SCORE_AWAY_THEAD" Then
                        SQL = "Update toernooiindexPSS set thead" & Redname & "=thead" & Redname & "+1 ,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "PENALTY_HOME" Then
                        SQL = "Update toernooiindexPSS set warnings" & Bluename & "=warnings" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "PENALTY_AWAY" Then
                        SQL = "Update toernooiindexPSS set warnings" & Redname & "=warnings" & Redname & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "VR_HOME_REQUEST" Then
                        SQL = "Update toernooiindexPSS set VideoReplayRequested" & Bluename & "=VideoReplayRequested" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "VR_AWAY_REQUEST" Then
                        SQL = "Update toernooiindexPSS set VideoReplayRequested" & Redname & "=VideoReplayRequested" & Redname & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "VR_HOME_ACCEPTED" Then
                        SQL = "Update toernooiindexPSS set VideoReplayAccepted" & Bluename & "=VideoReplayAccepted" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "VR_AWAY_ACCEPTED" Then
                        SQL = "Update toernooiindexPSS set VideoReplayAccepted" & Redname & "=VideoReplayAccepted" & Redname & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "VR_HOME_REJECTED" Then
                        SQL = "Update toernooiindexPSS set VideoReplayRejected" & Bluename & "=VideoReplayRejected" & Bluename & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "VR_AWAY_REJECTED" Then
                        SQL = "Update toernooiindexPSS set VideoReplayRejected" & Redname & "=VideoReplayRejected" & Redname & "+1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "  where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "ADJUST_SCORE" And LastAction = "SCORE_HOME_HEAD" Then
                        SQL = "Update toernooiindexPSS set thead" & Bluename & "=thead" & Bluename & "+1,head" & Bluename & "=head" & Bluename & "-1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "ADJUST_SCORE" And LastAction = "SCORE_AWAY_HEAD" Then
                        SQL = "Update toernooiindexPSS set thead" & Redname & "=thead" & Redname & "+1,head" & Redname & "=head" & Redname & "-1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "ADJUST_SCORE" And LastAction = "SCORE_HOME_KICK" Then
                        SQL = "Update toernooiindexPSS set tbody" & Bluename & "=tbody" & Bluename & "+1,body" & Bluename & "=body" & Bluename & "-1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "ADJUST_SCORE" And LastAction = "SCORE_AWAY_KICK" Then
                        SQL = "Update toernooiindexPSS set tbody" & Redname & "=tbody" & Redname & "+1,body" & Redname & "=body" & Redname & "-1,pointsblue=" & ScoreBlue & ",pointsred=" & scorered & "   where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "ADJUST_SCORE" Then
                        SQL = "Update toernooiindexPSS set pointsblue=" & ScoreBlue & ",pointsred=" & scorered & " where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "INVALIDATE_SCORE" Then
                        SQL = "Update toernooiindexPSS set pointsblue=" & ScoreBlue & ",pointsred=" & scorered & " where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    ElseIf action = "ADJUST_PENALTY" Then
                        SQL = "Update toernooiindexPSS set pointsblue=" & ScoreBlue & ",pointsred=" & scorered & " where volgnummer=" & VolgNR
                        ExecuteSQL(SQL, cn)
                    End If

                    ' Only SCORE_ actions leave a pending entry for the next ADJUST_SCORE. The
                    ' length check keeps Substring from throwing on names shorter than six
                    ' characters.
                    If action.Length > 6 Then
                        If action.Substring(0, 6) = "SCORE_" Then
                            Dim NA As New ActionEvent
                            NA.volgnummer = VolgNR
                            NA.action = action
                            LastActions.Add(NA)
                        End If
                    End If

                End If
            Catch ex As Exception
                LogError("Register actions PSS: " & vbCrLf & SQL & vbCrLf & vbCrLf & ex.GetBaseException.ToString)
            End Try

        End If




        ' When an RTDS target is set, the message is forwarded with match context added. That
        ' context is built from the per-court cache, not from the message itself.
        If RTDS1_URL <> "" Or RTDS2_URL <> "" Then

            ResultString = ""
            ' Each pair is written as a quoted string followed by a comma, courtNo included, so
            ' court 12 gives "courtNo":"12",. The trailing comma relies on the attributes object
            ' already having at least one member after it.
            ResultString = Chr(34) & "eventName" & Chr(34) & ":" & Chr(34) & eventname & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "competitorBlue" & Chr(34) & ":" & Chr(34) & homecp(baan).Lastname & Space(1) & homecp(baan).Firstname & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "competitorRed" & Chr(34) & ":" & Chr(34) & awaycp(baan).Lastname & Space(1) & awaycp(baan).Firstname & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "countryBlue" & Chr(34) & ":" & Chr(34) & homecp(baan).country & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "countryRed" & Chr(34) & ":" & Chr(34) & awaycp(baan).country & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "wtfName" & Chr(34) & ":" & Chr(34) & homecp(baan).WTFName & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "roundName" & Chr(34) & ":" & Chr(34) & homecp(baan).Round & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "rules" & Chr(34) & ":" & Chr(34) & homecp(baan).Rules & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "flagBlue" & Chr(34) & ":" & Chr(34) & homecp(baan).Flag & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "flagRed" & Chr(34) & ":" & Chr(34) & awaycp(baan).Flag & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "matchId" & Chr(34) & ":" & Chr(34) & Matchcode & Chr(34) & ","
            ResultString = ResultString & Chr(34) & "courtNo" & Chr(34) & ":" & Chr(34) & baan & Chr(34) & ","

            httprecord = Replace(msg, vbNewLine, "")
            ' Collapsing " : " to ":" turns "attributes" : { into "attributes":{, the exact text
            ' the next replace searches for.
            httprecord = Replace(httprecord, " : ", ":") '28-12-2021 bugfix geen dubbelpunt meenemen
            ' The context pairs go right after the opening brace of attributes, so {"action":"X"}
            ' becomes {"eventName":"…",…,"courtNo":"1","action":"X"}. A message without that exact
            ' text is forwarded unchanged.
            httprecord = Replace(httprecord, Chr(34) & "attributes" & Chr(34) & ":{", Chr(34) & "attributes" & Chr(34) & ":{" & ResultString)

            rtds1data.Add(httprecord)
            rtds2data.Add(httprecord)

        End If


        ' On this normal path, the result is the message with line breaks removed.
        Process_MatchResult = Matchdata
        ' originalmatchdata receives the text exactly as received, line breaks included.
        originalmatchdata.Add(msg)


    End Function


    ''' <summary>
    ''' Handles every HTTP request the listener receives. It logs the request to a daily file and
    ''' the main window, then either queues POST /matches bodies for ProcessData or answers GET
    ''' queries by path. POST always gets a 200 reply, and GET gets a 200 reply unless its body is
    ''' empty; other methods get no reply here. All exceptions are swallowed, and the result is True
    ''' in every case.
    ''' </summary>
    Private Function Request_Receive_WT(ByVal sender As Object, ByVal context As System.Net.HttpListenerContext) As Boolean
        Dim command As String = ""
        Dim request As String = ""
        Dim receivedata As String = ""
        Dim respbody As String = ""
        Dim getmatchid As String = ""

        Dim fstr As FileStream = Nothing
        Try

            receivedata = ""

            ' Remote address and port, used only in the GET log line.
            Dim clientip As String = context.Request.RemoteEndPoint.ToString

            ' The whole body, however long it is and in however many parts it arrives.
            receivedata = New StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd().Replace(Chr(0), "")

            ' Encoding to ASCII turns any non-ASCII character into ?, so the log can differ from
            ' what was received. A leading / and a blank line frame each entry.
            Dim bytestring As Byte() = System.Text.Encoding.ASCII.GetBytes("/" & receivedata & vbCrLf & vbCrLf)

            Try
                ' One file per day in the Logging folder next to the executable. FileMode.Append
                ' creates the file when needed, but the folder itself must exist; otherwise the
                ' write is skipped through the catch.
                fstr = New FileStream(My.Application.Info.DirectoryPath & "\Logging\WebserverLogging" & "-" & Format(Now, "yyyyMMdd") & ".txt", FileMode.Append)
                fstr.Write(bytestring, 0, bytestring.Length)
                fstr.Close()

            Catch excaptionR As Exception
                Try
                    ' fstr is still Nothing if the stream could not be opened, and the inner catch
                    ' absorbs the resulting error.
                    fstr.Close()
                Catch ex As Exception

                End Try

            End Try
            ' RawUrl is the path plus query string as sent, still percent-encoded.
            request = context.Request.RawUrl

            ' Invoke runs the append on the UI thread and blocks this listener thread until it has
            ' run. With showdatawt set, the body is shown as well as the URL.
            If showdatawt = True Then
                WS_Main_public.txtCommunication.Invoke(New Action(Sub()
                                                                      WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & Space(2) & request & vbCrLf & receivedata & vbCrLf)
                                                                  End Sub))
            Else
                WS_Main_public.txtCommunication.Invoke(New Action(Sub()
                                                                      WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & Space(2) & request & vbCrLf)
                                                                  End Sub))
            End If

            If context.Request.HttpMethod = "POST" Then
                ' POST /ovr/matches/1203 becomes matches/1203, which splits into matches and 1203;
                ' the first segment chooses the case.
                request = Replace(request, "/ovr", "")
                request = request.Substring(1)

                vrdata = Split(request, "/")
                command = vrdata(0)
                Select Case command
                    Case "matches"
                        Try
                            If vrdata.Count > 1 Then
                                getmatchid = vrdata(1)
                            End If
                        Catch ex As Exception

                        End Try

                        ' The body is logged a second time, with the match id in front.
                        bytestring = System.Text.Encoding.ASCII.GetBytes(getmatchid & "/" & receivedata & vbCrLf & vbCrLf)
                        Try
                            fstr = New FileStream(My.Application.Info.DirectoryPath & "\Logging\WebserverLogging" & "-" & Format(Now, "yyyyMMdd") & ".txt", FileMode.Append)
                            fstr.Write(bytestring, 0, bytestring.Length)
                            fstr.Close()

                        Catch excaptionR As Exception
                            Try
                                fstr.Close()
                            Catch ex As Exception

                            End Try

                        End Try

                        ' Bodies that carry a result status are queued for ProcessData as
                        ' A/<id>/<body>, the shape it parses.
                        If receivedata.Contains("INTERMEDIATE") Or receivedata.Contains("UNCONFIRMED") Or receivedata.Contains("MATCH_END") Then
                            webserverdata.Add("A/" & getmatchid & "/" & receivedata)
                        End If


                        ' InStr gives a position, and any non-zero value counts as True.
                        ' match-actions bodies are queued too, and UNCONFIRMED ones also go to
                        ' webserverdataresult. match-results bodies go only to
                        ' webserverdataresult, not to ProcessData.
                        If InStr(receivedata, "match-actions") Then
                            webserverdata.Add("A/" & getmatchid & "/" & receivedata)
                            If InStr(receivedata, "UNCONFIRMED") > 0 Then
                                webserverdataresult.Add(getmatchid & "/" & receivedata)
                            End If
                        ElseIf InStr(receivedata, "match-results") Then
                            webserverdataresult.Add(getmatchid & "/" & receivedata)
                        End If

                    ' For participants, only the id is read and nothing is queued.
                    Case "participants"
                        Try
                            If vrdata.Count > 1 Then
                                getmatchid = vrdata(1)
                            End If
                        Catch ex As Exception

                        End Try

                End Select

                receivedata = ""
                ' Every POST, whatever its command, is answered with status 200 and this text as
                ' the body.
                respbody = "HTTP/1.1 200 OK"

                Dim responseBytes As Byte() = Encoding.UTF8.GetBytes(respbody)
                If responseBytes.Length > 0 Then
                    With context.Response
                        .StatusCode = 200
                        .ContentType = "Application/json"
                        .ContentLength64 = responseBytes.Length
                        .StatusDescription = "200 OK"
                        .AddHeader("x-api-key", "YOUR_API_KEY")
                        .OutputStream.Write(responseBytes, 0, responseBytes.Length)
                        .OutputStream.Flush()
                        .OutputStream.Close()
                    End With
                End If
                respbody = ""
                Return True


            ElseIf context.Request.HttpMethod = "GET" Then

                ' The path is flattened into |-separated fields.
                ' /ovr/matches/1203?include=a%2Cb&sort=x becomes
                ' |matches|1203|include=a%2Cb|sort=x, then |matches|1203|include=a&b|sort=x, then
                ' /matches|1203|include=a&b|sort=x. vrdata is then /matches, 1203, include=a&b and
                ' sort=x.
                request = Replace(request, "/ovr", "")
                request = Replace(request, "?", "|")
                request = Replace(request, "/", "|")

                request = Replace(request, "&", "|")
                ' Encoded commas are turned into & only after & has been replaced, so a
                ' comma-separated value stays inside its own field.
                request = Replace(request, "%2C", "&")
                ' The leading / was turned into | above and is put back, so commands keep the
                ' /name form used in the cases below.
                request = "/" & Mid(request, 2)
                vrdata = Split(request, "|")
                command = vrdata(0)

                Dim FilterList As List(Of String) = New List(Of String)
                Dim IncludeList As List(Of String) = New List(Of String)
                Dim SortingList As List(Of String) = New List(Of String)
                Dim IncludeItems() As String

                Try
                    If vrdata.Count > 1 Then
                        ' The second field is taken as the id even when it is a query parameter,
                        ' so /matches?sort=x gives sort=x.
                        getmatchid = vrdata(1)
                    End If
                Catch ex As Exception

                End Try

                'Get filter information from request to filter at writing result file.
                Try
                    ' A field counts as a filter when it contains filter anywhere, and the filter=
                    ' prefix is removed.
                    For i = 0 To vrdata.Length - 1
                        If InStr(vrdata(i), "filter") <> 0 Then
                            FilterList.Add(Replace(vrdata(i), "filter=", ""))
                        End If
                    Next
                Catch ex As Exception

                End Try

                'Get include information from request to filter at writing result file.
                Try
                    For i = 0 To vrdata.Length - 1
                        If InStr(vrdata(i), "include") <> 0 Then
                            ' Include values that were comma-separated are split on & into
                            ' separate entries, so include=a&b gives a and b.
                            IncludeItems = Split(vrdata(i), "&")
                            For j = 0 To IncludeItems.Length - 1
                                IncludeList.Add(Replace(IncludeItems(j), "include=", ""))
                            Next
                        End If
                    Next
                Catch ex As Exception

                End Try

                'Get sort information from request to sort at writing result file.
                Try
                    For i = 0 To vrdata.Length - 1
                        If InStr(vrdata(i), "sort") <> 0 Then
                            ' Sort fields follow the same rule, and a sort value keeps any & that
                            ' came from an encoded comma.
                            SortingList.Add(Replace(vrdata(i), "sort=", ""))
                        End If
                    Next
                Catch ex As Exception

                End Try


                'Check valid commands. If invalid command, then return with an invalid command response
                Select Case command
                    ' Apart from help and the empty cases, each known command answers with its
                    ' text, a line break and 200 Ok.
                    Case "/status"
                        receivedata = context.Request.RawUrl
                        respbody = "200 Ok"

                    Case "/help"
                        respbody = APIText

                    Case "/eventname"
                        receivedata = eventname
                        respbody = eventname & vbCrLf & "200 Ok"

                    Case "/events"
                        receivedata = context.Request.RawUrl
                        respbody = GetEvent(getmatchid, FilterList, IncludeList)
                        respbody = respbody & vbCrLf & "200 Ok"

                    Case "/participants"
                        receivedata = context.Request.RawUrl
                        respbody = GetParticipant(getmatchid, FilterList, IncludeList)
                        respbody = respbody & vbCrLf & "200 Ok"

                    Case "/competitors"
                        receivedata = context.Request.RawUrl
                        respbody = GetCompetitor(getmatchid, FilterList, IncludeList)
                        respbody = respbody & vbCrLf & "200 Ok"

                    Case "/organizations"
                        receivedata = context.Request.RawUrl
                        respbody = GetOrganization(getmatchid, FilterList, IncludeList)
                        respbody = respbody & vbCrLf & "200 Ok"

                    Case "/matches"
                        receivedata = context.Request.RawUrl
                        ' Sub-resources are told apart by a substring test on the raw URL.
                        ' /matches/1203/result goes to GetMatchResult, /matches/1203/actions to
                        ' GetMatchActions, and anything else to GetMatches.
                        If receivedata.Contains("/result") Then
                            respbody = GetMatchResult(getmatchid, FilterList, IncludeList, SortingList)
                            respbody = respbody & vbCrLf & "200 Ok"
                        ElseIf receivedata.Contains("/actions") Then
                            respbody = GetMatchActions(getmatchid, FilterList, IncludeList, SortingList)
                            respbody = respbody & vbCrLf & "200 Ok"
                        Else
                            respbody = GetMatches(getmatchid, FilterList, IncludeList, SortingList)
                            respbody = respbody & vbCrLf & "200 Ok"
                        End If

                    Case "/resultdetail"
                        receivedata = context.Request.RawUrl
                        respbody = GetMatchResultDetail(getmatchid, FilterList, IncludeList, SortingList)
                        respbody = respbody & vbCrLf & "200 Ok"

                    ' This command leaves respbody empty, so no body is written.
                    Case "/matchconfigurations"

                    Case "/sessions"
                        receivedata = context.Request.RawUrl
                        respbody = respbody & vbCrLf & "200 Ok"
                    Case Else
                        ' Unknown commands get a notice and the API text, still with status 200.
                        respbody = "Invalid parameter provided." & vbCrLf & vbCrLf & APIText & "200 Ok"
                End Select


                'Wegschrijven data in logging, eerst de informatie bijeen sprokkelen
                If receivedata <> "" Or respbody <> "" Then
                    ' receivedata holds the raw URL here for most commands and the event name for
                    ' /eventname.
                    If showdatawt Then
                        Try
                            WS_Main_public.txtCommunication.Invoke(New Action(Sub()
                                                                                  WS_Main_public.txtCommunication.AppendText("IP: " & clientip & vbCrLf & receivedata & vbCrLf & respbody & vbCrLf)
                                                                              End Sub))
                        Catch ex As Exception

                        End Try

                    End If

                End If

                ' A reply starting with TP4_ is dropped and not sent.
                If Left(respbody, 4) = "TP4_" Then        'Geen antwoord terug sturen
                    respbody = ""
                End If

                ' GET replies are encoded with Encoding.Default, while POST replies use UTF-8.
                Dim responseBytes As Byte() = System.Text.Encoding.Default.GetBytes(respbody)
                ' An empty body means nothing is written.
                If responseBytes.Length > 0 Then
                    With context.Response
                        .StatusCode = 200
                        .ContentType = "Application/vnd.api+json"
                        .ContentLength64 = responseBytes.Length
                        .AddHeader("x-api-key", "YOUR_API_KEY")
                        .OutputStream.Write(responseBytes, 0, responseBytes.Length)
                        .OutputStream.Flush()
                        .OutputStream.Close()
                    End With

                End If

                receivedata = ""
                respbody = ""
                Return True
            End If

        Catch ex As Exception

        End Try
        ' Other methods, and any exception, also end here with True.
        Return True
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' SQL literal: it's becomes it''s.
    ''' Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the value when it parses as an Integer and "0" otherwise: "12" gives "12", while
    ''' "1.5", "" and Nothing give "0". It is used both for SQL number values and inside column
    ''' names.
    ''' </summary>
    Private Function SqlNumber(value As String) As String
        Dim number As Integer
        If Integer.TryParse(value, number) Then Return number.ToString
        Return "0"
    End Function

End Module
