''' <summary>
''' Builds a JSON:API-style list of matches for one tournament day from an OleDb database.
''' GetMatchActions first works out the day and optional match code from Addinfo and loads the day
''' list. It then turns filter and sort strings into WHERE and ORDER BY fragments with positional
''' parameters and runs one joined query over the match rows. For each row it builds a match object
''' and a group of related objects: competitors, participants, event, configuration and referee
''' assignment. The shared connection cn, SpeelDatum, categoriegroep and the main form's date box
''' supply the context, and ? parameters must be added in the same order their clauses appear in the
''' SQL text.
''' </summary>
Module modGetMatchActions
    ''' <summary>
    ''' Returns the JSON text, the string "204 No Content" when no match qualifies, or Nothing when
    ''' anything fails. filters and sorting may be Nothing or empty for none.
    ''' </summary>
    Public Function GetMatchActions(Addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing, Optional sorting As List(Of String) = Nothing)
        'https://api.wt_protocol/data/v1/calendar/tournaments/TPL-1-1102/events/TPL-1-1102-R1-P001/matches <- all matches in event TPL-1-1102-R1°-P001
        'https://api.wt_protocol/data/v1/calendar/tournaments/TPL-1-1102/events/matches/TPL-1-1102-1 
        Dim SQL As String
        ' Stays SpeelDatum unless Addinfo carries a day number; it feeds the start times in the
        ' JSON, while the query itself uses the main form's date when no day is given.
        Dim dag_datum As Date = SpeelDatum

        'in this function the argument addinfo = the partijcode (speeltijd)

        Dim speeltijd As String = ""
        ' Holds one character, the 1-based day index taken from Addinfo, or stays empty when
        ' Addinfo names no day.
        Dim der_datum As String = "" 'first day, second day, third day, and so on
        ' Filled in ascending date order, so day n is found at index n-1.
        Dim der_date As New List(Of Date) 'retrieve all dates from dagen-table
        Dim partij_code As String = ""

        Dim dr As OleDb.OleDbDataReader
        Dim drMatch As OleDb.OleDbDataReader
        Dim WHERE As String = ""
        Dim ORDERBY As String = ""
        Dim sqlParams As New List(Of Object)


        Try
            ' A purely numeric Addinfo is a match code with no day, so the date comes from the
            ' day chosen on the main form.
            If IsNumeric(Addinfo) Then
                speeltijd = Addinfo
                der_datum = ""
                partij_code = maak_partijcode(speeltijd)
            End If
        Catch ex As Exception
        End Try
        ' InStr gives a position, and any non-zero position counts as True. Character 4 is the day
        ' digit, and everything from character 6 is the match code, so "day2_0930" gives day "2"
        ' and code "0930". Character 5 is skipped whatever it is, and only days 1 to 9 can be
        ' expressed.
        If InStr(Addinfo, "day") Then
            der_datum = Mid(Addinfo, 4, 1)
            speeltijd = Mid(Addinfo, 6)
            partij_code = maak_partijcode(speeltijd)
        End If
        ' The day table is read on every call, even when no day number was given.
        SQL = "Select * from dagen order by datum asc"
        dr = New OleDb.OleDbCommand(SQL, cn).ExecuteReader
        If dr.HasRows Then
            With dr
                While .Read
                    der_date.Add(dr("datum"))
                End While
            End With
        End If
        dr.Close()
        If der_datum <> "" Then
            Try
                ' "day2" picks index 1, the second date. Day 0, a day past the last stored date or
                ' a non-digit throws, and the call returns Nothing.
                dag_datum = der_date(CInt(der_datum) - 1)
            Catch ex As Exception
                Return Nothing
            End Try
        End If

        Try
            ' Each filter is handled on its own and unknown keys add nothing. A filter with no "="
            ' has no filter(1), which throws into the outer Catch and makes the call return
            ' Nothing.
            If filters IsNot Nothing AndAlso filters.Count <> 0 Then
                For Each f As String In filters
                    ' Lowercases, strips brackets, encoded brackets and the "filter" prefix, then
                    ' splits on "=". "filter[mat]=3" becomes {"mat", "3"}. Values are lowercased
                    ' too.
                    Dim filter() As String = Split(Replace(Replace(Replace(Replace(Replace(LCase(f), "]", ""), "[", ""), "%5d", ""), "%5b", ""), "filter", ""), "=")
                    If filter(0) = "mat" Then
                        WHERE &= " And speelveld = ?"
                        ' A non-numeric mat value makes CInt throw, which also ends in Nothing.
                        sqlParams.Add(CInt(filter(1)))
                    End If
                    If filter(0) = "status" Then
                        ' "available" and "scheduled" add the same condition: both players are set
                        ' and the winner is neither '1' nor '2'.
                        If filter(1) = "available" Then WHERE &= " And winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
                        If filter(1) = "scheduled" Then WHERE &= " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
                        ' Delayed and rescheduled matches are recognised only by a non-empty
                        ' origfightno.
                        If filter(1) = "delayed" Or filter(1) = "rescheduled" Then WHERE &= " and origfightno <>'' and origfightno is not null and speler1>0 and speler2>0 "
                        If filter(1) = "finished" Then WHERE &= " and (winnaar='1' or winnaar='2') and speler1>0 and speler2>0 "
                    End If
                    ' The competitor id is added twice because each ? binds exactly one value, one
                    ' for each side.
                    If filter(0) = "competitor" Then
                        WHERE &= " and (GAL1=? or GAL2=?)"
                        sqlParams.Add(filter(1))
                        sqlParams.Add(filter(1))
                    End If

                    If filter(0) = "event" Then
                        ' Takes the text after the first hyphen, appends "Kg", then turns every
                        ' "u" into "-". "abc-mu58" becomes "mu58Kg" and then "m-58Kg". With no
                        ' hyphen, InStr gives 0 and the whole value is kept.
                        Dim eventnaam As String = Mid(filter(1), InStr(filter(1), "-") + 1) & "Kg"
                        eventnaam = Replace(eventnaam, "u", "-")
                        ' Substring match on the poule name; only the first row read is used. With
                        ' no match, dln stays empty and no match qualifies.
                        SQL = "select * from poule_indeling where instr(fullname, ?) >0 "
                        Dim cmdEvent As New OleDb.OleDbCommand(SQL, cn)
                        cmdEvent.Parameters.AddWithValue("?", eventnaam)
                        dr = cmdEvent.ExecuteReader
                        Dim dln As String = ""
                        If dr.Read() Then dln = dr("pouledln")
                        dr.Close()
                        WHERE &= " And dln=?"
                        sqlParams.Add(dln)
                    End If
                    If filter(0) = "phase" Then
                        ' Only qf and sf are renamed, to KF and HF. Any other phase is compared in
                        ' its lowercased form.
                        If filter(1) = "qf" Then
                            filter(1) = "KF"
                        ElseIf filter(1) = "sf" Then
                            filter(1) = "HF"
                        End If
                        WHERE &= " And rondenaam=?"
                        sqlParams.Add(filter(1))
                    End If
                Next
            End If
            'sorting is done directly to the database. Order by cannot be executed on obtained JSON records.
            If sorting IsNot Nothing AndAlso sorting.Count <> 0 Then
                For Each f As String In sorting
                    If f = "mat" Then
                        ' The first recognised sort key starts the clause, and later ones are
                        ' joined with a comma. Unknown keys are skipped, so a list of only unknown
                        ' keys leaves the query unordered.
                        If ORDERBY = "" Then ORDERBY = " order by " Else ORDERBY &= ","
                        ' Builds a text sort key from speeltijd: characters 1-2, then 4-5, then
                        ' character 3, or "0" when that is a colon. "09:30" becomes "09300", so
                        ' times in that form sort in time order as text.
                        ORDERBY &= " speelveld asc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
                    End If
                    If f = "-mat" Then
                        If ORDERBY = "" Then ORDERBY = " order by " Else ORDERBY &= ","
                        ORDERBY &= " speelveld desc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
                    End If
                    If f = "estimated" Then
                        If ORDERBY = "" Then ORDERBY = " order by " Else ORDERBY &= ","
                        ' Time descending with no tie-break.
                        ORDERBY &= " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) desc"
                    End If
                    If f = "scheduled" Then
                        If ORDERBY = "" Then ORDERBY = " order by " Else ORDERBY &= ","
                        ORDERBY &= " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
                    End If
                Next
            Else
                ' With no sort list, the order is the same as the "scheduled" key: time first,
                ' then planned start.
                ORDERBY &= " order by (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
            End If

            ' The row cap comes from a registry setting with a default of "5" and is pasted into
            ' TOP as text.
            DaedoFightLimit = GetSetting("TP4_webserver", "Algemeen", "NoOfFights", "5")
            SQL = "Select top " & DaedoFightLimit & " tx.volgnummer,speelveld,dln,speeltijd,winnaar,origfightno,partijstart,itemdata,pi.fullname,pi.geslacht,tn1.startnummer As startnummer1, tn2.startnummer As startnummer2,tn1.naam_in_toernooi As naam_in_toernooi1,tn1.gal As GAL1,tn2.gal As GAL2,tn2.naam_in_toernooi As naam_in_toernooi2,tn1.nationaliteit As nationaliteit1,tn2.nationaliteit As nationaliteit2,"
            SQL &= "uitslag,tx.wintype,warningsblue,warningsred,"
            SQL &= "speler1, speler2, rondenaam, daedobody, daedohead, daedobody2, daedohead2, rondes, rondesfinale, tijd, tijdfinale, rondeshalvefinale, tijdhalvefinale, tijdGDP, GDPEnabled, PTG, pauze, blessure, GUID_poule,GUID_lftklasserondes,GUID_lftklasserondesHF,GUID_lftklasserondesF,pouletype "
            ' Jet needs each added join wrapped in parentheses. Left joins keep a match row even
            ' when a player, poule or round set-up is missing.
            SQL &= "from ((((((toernooiindex tx left join toernooideelnemers tn1 On tn1.startnummer=tx.speler1) "
            SQL &= "left join toernooideelnemers tn2 On tn2.startnummer=tx.speler2) "
            SQL &= "left join poule_indeling pi On pi.pouledln=tx.dln) "
            SQL &= "left join speelklasse sp On sp.speelklasseid=pi.gewichtsklasse ) "
            ' The round set-up table is matched on klasse and leeftijdcategorie each plus one.
            SQL &= "left join lftcatklasserondes lft On (lft.klasse=pi.klasse+1 And lft.lftcat=pi.leeftijdcategorie+1))) "
            SQL &= "left join toernooiindexpss TP on TP.volgnummer=tx.volgnummer "
            If der_datum <> "" Then
                ' The date from the day table is written as an Access #MM/dd/yyyy# literal.
                SQL &= "where categorie='" & categoriegroep & "' and SpeelDatum =#" & Format(dag_datum, "MM/dd/yyyy") & "#"
            Else
                SQL &= "where categorie='" & categoriegroep & "' and speeldatum=#" & ConvertDate(WS_Main_public.cmbDatum.Text) & "#"
            End If
            If partij_code <> "" Then
                SQL &= " And tx.speeltijd=?"
                ' Inserted at the front because tx.speeltijd=? sits in the SQL text before every
                ' filter clause, and positional binding must follow that order.
                sqlParams.Insert(0, partij_code)
            End If

            SQL &= WHERE

            If ORDERBY <> "" Then SQL &= ORDERBY

            Dim cmdMatch As New OleDb.OleDbCommand(SQL, cn)
            For Each p As Object In sqlParams
                cmdMatch.Parameters.AddWithValue("?", p)
            Next
            drMatch = cmdMatch.ExecuteReader
            ' An empty result returns this status text instead of JSON.
            If drMatch.HasRows = False Then
                drMatch.Close()
                Return "204 No Content"
            Else
                '-->JSON    

                Dim JSON_DATA As New All_JSON_Classes.JSON_Container
                Dim data As New List(Of Object)
                Dim included As New List(Of Object)
                Dim lijstMatch As New List(Of JSON_Match)

                If drMatch.HasRows Then

                    Dim cntr As Integer = 0
                    With drMatch
                        While .Read

                            ' Uses the GAL code when its text has at least 4 characters; otherwise
                            ' "TPL-" plus the start number, so an empty GAL with start number 12
                            ' gives "TPL-12". IIf evaluates both branches either way.
                            Dim S1 As String = IIf(drMatch("gal1").ToString.Length >= 4, drMatch("GAL1").ToString, "TPL-" & drMatch("startnummer1"))
                            Dim S2 As String = IIf(drMatch("gal2").ToString.Length >= 4, drMatch("GAL2").ToString, "TPL-" & drMatch("startnummer2"))
                            Dim Round As String
                            ' Pools of type 0 use the stored round name; every other type is
                            ' always described as round "R1" with a last argument of 1.
                            If drMatch("pouletype") = 0 Then
                                Round = Maak_RondenaamWT(drMatch("rondenaam").ToString, drMatch("dln").ToString, 1, 0)
                            Else
                                Round = Maak_RondenaamWT("R1", drMatch("dln").ToString, 1, 1)
                            End If
                            Dim planned_start As String = drMatch("partijstart") & ""
                            ' A missing planned start falls back to "09:00".
                            If planned_start = "" Then planned_start = "09:00"
                            Dim rondecode As String = drMatch("rondenaam").ToString
                            Dim MatchConfiguration As String = ""
                            ' The configuration id is the match code, "_" and the round set-up
                            ' GUID for that stage: the final GUID for F, the semifinal GUID for HF
                            ' and the general GUID for any other round.
                            If rondecode = "F" Then
                                MatchConfiguration = Partijcode(drMatch("speeltijd").ToString()) & "_" & drMatch("GUID_lftklasserondesF")
                            Else
                                If rondecode = "HF" Then
                                    MatchConfiguration = Partijcode(drMatch("speeltijd").ToString()) & "_" & drMatch("GUID_lftklasserondesHF")
                                Else
                                    MatchConfiguration = Partijcode(drMatch("speeltijd").ToString()) & "_" & drMatch("GUID_lftklasserondes")
                                End If

                            End If
                            Dim RefereeAssignment As String = Partijcode(drMatch("speeltijd").ToString())

                            ' Expects a score text like "12-07": characters 1-2 give home 12 and
                            ' characters 4-5 give away 7. A shorter, null or non-numeric score
                            ' throws, and the whole call returns Nothing.
                            Dim ScoreHome As Integer = Convert.ToInt16(drMatch("Uitslag").substring(0, 2))
                            Dim ScoreAway As Integer = Convert.ToInt16(drMatch("Uitslag").substring(3, 2))
                            Dim WarningsHome As Integer
                            Dim WarningsAway As Integer
                            ' Blue is the home side and red the away side; null warning counts
                            ' become 0.
                            If Not IsDBNull(drMatch("WarningsBlue")) Then WarningsHome = drMatch("WarningsBlue") Else WarningsHome = 0
                            If Not IsDBNull(drMatch("WarningsRed")) Then WarningsAway = drMatch("WarningsRed") Else WarningsAway = 0
                            ' Winner "1" means home won and "2" means away won. Any other value
                            ' gives LOSS on both sides with status SCHEDULED.
                            Dim HomeResult As String = IIf(drMatch("winnaar") = "1", "WIN", "LOSS")
                            Dim AwayResult As String = IIf(drMatch("winnaar") = "2", "WIN", "LOSS")
                            Dim MatchStatus As String = IIf(drMatch("winnaar") <> "1" And drMatch("winnaar") <> "2", "SCHEDULED", "FINISHED")
                            '==== Data section: ============================== 
                            Dim jsonMatch As New JSON_Match
                            jsonMatch.type = "matches"

                            jsonMatch.id = drMatch("volgnummer").ToString
                            ' Scheduled, estimated and actual start all use the same planned time
                            ' on dag_datum, and round is fixed at 0.
                            jsonMatch.attributes = New JSON_MatchAttributes With {.mat = Integer.Parse(drMatch("speelveld").ToString), .number = RefereeAssignment, .phase = Round, .schedule = New JSON_Schedule With {.status = MatchStatus, .scheduledStart = maakProtocoldatumtijd(dag_datum, planned_start), .estimatedStart = maakProtocoldatumtijd(dag_datum, planned_start), .actualStart = maakProtocoldatumtijd(dag_datum, planned_start)}, .result = New JSON_Result With {.status = MatchStatus, .decision = drMatch("wintype"), .homeType = HomeResult, .awayType = AwayResult}, .score = New JSON_Score With {.home = ScoreHome, .away = ScoreAway}, .penalties = New JSON_Penalties With {.home = WarningsHome, .away = WarningsAway}, .round = 0, .roundTime = Nothing}
                            ' The ids used here are the same ids given to the matching objects in
                            ' the included group, so each relationship can be resolved.
                            jsonMatch.relationships = New JSON_Match_Relationships With {
                           .homeCompetitor = New JSON_Match_HomeCompetitor_Relationship With {.data = New JSON_CompetitorData With {.type = "competitors", .id = S1}},
                           .awayCompetitor = New JSON_Match_AwayCompetitor_Relationship With {.data = New JSON_CompetitorData With {.type = "competitors", .id = S2}},
                            .event = New JSON_Match_Event_Relationship With {.data = New JSON_EventData With {.type = "events", .id = drMatch("GUID_poule").ToString}},
                           .matchConfiguration = New JSON_Match_MatchConfiguration_Relationship With {.data = New JSON_MatchConfigurationData With {.type = "match-configurations", .id = MatchConfiguration}},
                            .refereeAssignment = New JSON_Match_RefereeAssignment_Relationship With {.data = New JSON_RefereeAssignmentData With {.type = "match-referee-assignments", .id = RefereeAssignment}}}

                            'then connections bewteen Match and Competitors          
                            Dim included_objects As New List(Of Object) From {
                                New JSON_Competitor With {.type = "competitors", .id = S1, .attributes = GetCompetitorAttributes(S1, Nothing, Nothing)},
                                New JSON_Competitor With {.type = "competitors", .id = S2, .attributes = GetCompetitorAttributes(S2, Nothing, Nothing)},
                                New JSON_MatchConfiguration With {.type = "match-configurations", .id = MatchConfiguration, .attributes = GetMatchconfigurationAttributes(MatchConfiguration, Nothing, Nothing)},
                                New JSON_Event With {.type = "events", .id = drMatch("GUID_poule").ToString, .attributes = GetEventAttributes(drMatch("dln").ToString, Nothing, Nothing)},
                                New JSON_Participant With {.type = "participants", .id = S1, .attributes = GetParticipantAttributes(S1, Nothing, Nothing)},
                                New JSON_Participant With {.type = "participants", .id = S2, .attributes = GetParticipantAttributes(S2, Nothing, Nothing)}}
                            ' The id is built exactly as RefereeAssignment is, so it matches the
                            ' relationship set above.
                            included_objects.Add(New JSON_RefereeAssignment With {.type = "match-referee-assignments", .id = Partijcode(drMatch("speeltijd").ToString), .attributes = GetRefereeAssignmentAttributes(RefereeAssignment, Nothing, Nothing, False, True)})
                            'included containing the related objects
                            data.Add(jsonMatch)
                            ' One list of related objects is added for each match, so included
                            ' holds a list of lists, in the same order as data.
                            included.Add(included_objects)

                            cntr += 1
                        End While
                    End With
                    JSON_DATA.data = data
                    JSON_DATA.included = included

                    dr.Close()
                    Try
                        ' A failure while closing the match reader is ignored so the built
                        ' document is still returned.
                        drMatch.Close()
                    Catch ex As Exception
                    End Try

                End If

                ' The container goes through CleanUpJSON, and its result is the text returned.
                Return CleanUpJSON(JSON_DATA)
            End If
        Catch ex As Exception
            ' Any failure logs the base exception and returns Nothing instead of a status text.
            If drMatch IsNot Nothing Then drMatch.Close()
            ' The base exception is logged under a fixed heading before returning Nothing.
            LogError("WT protocol Matches" & vbCrLf & vbCrLf & ex.GetBaseException.ToString)
            Return Nothing
        End Try
    End Function


End Module
