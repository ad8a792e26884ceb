' Answers a match request by building one Access query over toernooiindex, joined to
' toernooideelnemers twice, poule_indeling, speelklasse, lftcatklasserondes and toernooiindexpss,
' and turning each returned row into a match object plus its related records. Addinfo picks an
' optional day number and match code. Filters add parameterised WHERE conditions, and sorting
' builds the ORDER BY. All of these must be settled before the command is created, because OleDb
' binds the ? markers by position. The day number is resolved against the dagen table, which is
' read first. The result goes through CleanUpJSON; no rows gives the string "204 No Content", and
' any failure is logged and gives Nothing.
Imports System.Data.OleDb
Imports Newtonsoft.Json

Module modGetMatchresult
    ''' <summary>
    ''' Addinfo is either a bare number, or "day" followed by one digit, one separator character and
    ''' the number. In both forms the number is passed through maak_partijcode to become partijcode.
    ''' </summary>
    Public Function GetMatchResult(Addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing, Optional sorting As List(Of String) = Nothing)

        'Volgnummer, Mat, Nummer, Phase, Round, RoundTime, Schedule Enum values, Competitor 1, Comeptitor2, Referee&assistant
        'English call: http://localhost:8020/api/{Eventname}/matchresult/3535

        Dim sql As String = ""
        ' DAG holds the one-character day number taken from Addinfo. When it is empty, the query
        ' date comes from cmbDatum instead of the dagen table.
        Dim DAG As String = ""

        Dim partijcode As String = ""
        ' datum keeps SpeelDatum unless a day number replaces it below. It is the date used for
        ' every start time written into the output, even when the query date comes from cmbDatum.
        Dim datum As Date = SpeelDatum
        Dim DataReader As OleDbDataReader
        Dim DayIndex As New List(Of Date)
        Dim stm As String = ""
        Dim sqlwhere As String = ""
        ' whereparams collects filter values in the same order their ? markers are appended to
        ' sqlwhere, because that is the order in which they are bound later.
        Dim whereparams As New List(Of Object)
        Dim sqlsort As String = ""
        Dim datareader2 As OleDbDataReader

        Try
            ' Any exception thrown by maak_partijcode here is swallowed, and the call continues
            ' with whatever stm and partijcode hold at that point.
            If IsNumeric(Addinfo) Then
                stm = Addinfo
                DAG = ""
                partijcode = maak_partijcode(stm)
            End If
        Catch ex As Exception

        End Try
        ' Example: "day2-3535" gives DAG "2" from the fourth character and stm "3535" from the
        ' sixth character on. The fifth character is skipped as a separator, so only days 1 to 9
        ' can be addressed.
        If InStr(Addinfo, "day") <> 0 Then
            DAG = Mid(Addinfo, 4, 1)
            stm = Mid(Addinfo, 6)
            partijcode = maak_partijcode(stm)
        End If

        sql = "Select * from dagen order by datum asc"

        ' Reads every dagen date into DayIndex, oldest first, so that a list position maps to a
        ' day number. The shared connection cn is used.
        datareader2 = New OleDbCommand(sql, cn).ExecuteReader

        If datareader2.HasRows = True Then

            With datareader2
                While .Read
                    DayIndex.Add(datareader2("datum"))
                End While
            End With

        End If
        datareader2.Close()
        If DAG <> "" Then
            ' DAG is a 1-based position in the dates of dagen sorted ascending, so day 1 is the
            ' earliest date. A number that is not one of those days returns Nothing.
            Try
                datum = DayIndex(CInt(DAG) - 1)
            Catch ex As Exception
                Return Nothing
            End Try
        End If

        Try

            'get filters
            If filters IsNot Nothing AndAlso filters.Count <> 0 Then

                For Each filter As String In filters
                    ' maat, event, phase
                    Dim words As String() = Split(Replace(Replace(Replace(Replace(Replace(LCase(filter), "]", ""), "[", ""), "%5d", ""), "%5b", ""), "filter", ""), "=")
                    ' A non-numeric mat value makes CInt throw. That lands in the outer catch,
                    ' which logs the error and returns Nothing.
                    If words(0) = "mat" Then
                        sqlwhere &= " and speelveld =?"
                        whereparams.Add(CInt(words(1)))
                    End If

                    ' A status value not listed here adds no condition at all. Every listed value
                    ' also requires both speler1 and speler2 to be above zero.
                    If words(0) = "status" Then
                        If words(1) = "available" Then
                            sqlwhere &= " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
                        End If
                        If words(1) = "scheduled" Then
                            sqlwhere &= " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "

                        End If
                        If words(1) = "delayed" Or words(1) = "rescheduled" Then
                            ' delayed and rescheduled both select matches that carry a non-empty
                            ' origfightno.
                            sqlwhere &= " and origfightno <>'' and origfightno is not null and speler1>0 and speler2>0 "
                        End If

                        If words(1) = "finished" Then
                            sqlwhere &= " and (winnaar='1' or winnaar='2') and speler1>0 and speler2>0 "
                        End If
                    End If
                    If words(0) = "competitor" Then
                        ' OleDb needs one parameter for each ? marker, so the same competitor
                        ' value is added twice, once for GAL1 and once for GAL2.
                        sqlwhere &= " and (GAL1=? or GAL2=?)"
                        whereparams.Add(words(1))
                        whereparams.Add(words(1))
                    End If

                    If words(0) = "event" Then
                        ' Takes the text after the first "-" (or the whole value if there is
                        ' none), appends "Kg" and turns every "u" into "-". For example, "m-u58"
                        ' becomes "u58Kg" and then "-58Kg". That text is then searched for inside
                        ' poule_indeling.fullname.
                        Dim evt = Mid(words(1), InStr(words(1), "-") + 1) & "Kg"
                        evt = Replace(evt, "u", "-")
                        sql = "select * from poule_indeling where instr(fullname,?) >0 "
                        Dim cmdEvent As New OleDbCommand(sql, cn)
                        cmdEvent.Parameters.AddWithValue("@fullname", evt)
                        ' datareader2 is reused for this lookup and closed again before the next
                        ' filter is handled.
                        datareader2 = cmdEvent.ExecuteReader
                        ' Only the first poule whose fullname contains that text is used. With no
                        ' match, dln stays empty and no match qualifies.
                        Dim dln As String = ""
                        If datareader2.Read() Then dln = datareader2("pouledln")
                        datareader2.Close()
                        ' Matches are limited to the pouledln of the poule found above.
                        sqlwhere &= " And dln=?"
                        whereparams.Add(dln)
                    End If

                    If words(0) = "phase" Then
                        ' qf and sf are mapped to KF and HF. Any other phase value is compared as
                        ' the lowercased text given.
                        If words(1) = "qf" Then
                            words(1) = "KF"
                        ElseIf words(1) = "sf" Then
                            words(1) = "HF"
                        End If
                        sqlwhere &= " And rondenaam=?"
                        whereparams.Add(words(1))
                    End If

                Next
            End If

            ' Sorting keys are compared exactly as given, without lowercasing. Unknown keys are
            ' ignored, and if no key is known no ORDER BY is added at all. Each known key is
            ' appended after a comma, so several keys combine in list order.
            If sorting IsNot Nothing AndAlso sorting.Count <> 0 Then
                For Each sort In sorting
                    If sort = "mat" Then
                        If sqlsort = "" Then
                            sqlsort = " order by "
                        Else
                            sqlsort &= ","
                        End If
                        ' The time key is characters 1-2 and 4-5 of speeltijd, followed by the
                        ' third character with ":" read as "0". So "12:34" gives "12340" and
                        ' "12A34" gives "1234A". The key is compared as text.
                        sqlsort &= " speelveld asc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
                    End If
                    If sort = "-mat" Then
                        If sqlsort = "" Then
                            sqlsort = " order by "
                        Else
                            sqlsort &= ","
                        End If
                        ' -mat reverses only the speelveld order; times within each speelveld
                        ' still run ascending.
                        sqlsort &= " speelveld desc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"

                    End If
                    If sort = "estimated" Then
                        If sqlsort = "" Then
                            sqlsort = " order by "
                        Else
                            sqlsort &= ","
                        End If
                        ' estimated puts the latest speeltijd first.
                        sqlsort &= " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) desc"
                    End If
                    If sort = "scheduled" Then
                        If sqlsort = "" Then
                            sqlsort = " order by "
                        Else
                            sqlsort &= ","
                        End If
                        ' partijstart breaks ties between matches that share the same time key.
                        sqlsort &= " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
                    End If

                Next
            Else
                ' Without a sorting list, the order is the same as for the scheduled key.
                sqlsort &= " order by (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
            End If

            ' Read the number of fights for the webserver from the settings.
            DaedoFightLimit = CInt(GetSetting("TP4_webserver", "Algemeen", "NoOfFights", "5"))
            ' TOP caps the row count at the NoOfFights setting, read through GetSetting with a
            ' default of 5. A non-numeric stored value makes CInt throw into the outer catch.
            sql = "Select top " & DaedoFightLimit & " tx.volgnummer,speelveld,dln,speeltijd,winnaar,origfightno,partijstart,itemdata,pi.fullname,pi.geslacht,tn1.startnummer As startnummer1, tn2.startnummer As startnummer2,tn1.naam_in_toernooi As naam_in_toernooi1,tn1.gal As GAL1,tn2.gal As GAL2,tn2.naam_in_toernooi As naam_in_toernooi2,tn1.nationaliteit As nationaliteit1,tn2.nationaliteit As nationaliteit2,"
            sql &= "uitslag,tx.wintype,warningsblue,warningsred,"
            sql &= "speler1, speler2, rondenaam, daedobody, daedohead, daedobody2, daedohead2, rondes, rondesfinale, tijd, tijdfinale, rondeshalvefinale, tijdhalvefinale, tijdGDP, GDPEnabled, PTG, pauze, blessure, GUID_poule,GUID_lftklasserondes,GUID_lftklasserondesHF,GUID_lftklasserondesF,pouletype "
            ' Access requires each further join to be wrapped in its own parentheses, hence the
            ' nesting. The lftcatklasserondes join matches the poule's klasse and
            ' leeftijdcategorie each plus one.
            sql &= "from ((((((toernooiindex tx left join toernooideelnemers tn1 On tn1.startnummer=tx.speler1) "
            sql &= "left join toernooideelnemers tn2 On tn2.startnummer=tx.speler2) "
            sql &= "left join poule_indeling pi On pi.pouledln=tx.dln) "
            sql &= "left join speelklasse sp On sp.speelklasseid=pi.gewichtsklasse ) "
            sql &= "left join lftcatklasserondes lft On (lft.klasse=pi.klasse+1 And lft.lftcat=pi.leeftijdcategorie+1))) "
            sql &= "left join toernooiindexpss TP on TP.volgnummer=tx.volgnummer "


            ' The date goes into the SQL as an Access #MM/dd/yyyy# literal. With a day number it
            ' is the dagen date; otherwise it is the cmbDatum text converted by ConvertDate.
            If DAG <> "" Then
                sql = sql & "where categorie='" & categoriegroep & "' and SpeelDatum =#" & Format(datum, "MM/dd/yyyy") & "#"
            Else
                sql = sql & "where categorie='" & categoriegroep & "' and speeldatum=#" & ConvertDate(WS_Main_public.cmbDatum.Text) & "#"

            End If
            ' With a match code, only the row with exactly that speeltijd is kept. Its marker
            ' comes before any filter marker, so its parameter has to be bound first.
            If partijcode <> "" Then
                sql = sql & " And tx.speeltijd=?"
            End If
            sql &= sqlwhere
            If sqlsort <> "" Then
                sql &= sqlsort
            End If

            Dim cmdMatches As New OleDbCommand(sql, cn)
            If partijcode <> "" Then
                cmdMatches.Parameters.AddWithValue("@speeltijd", partijcode)
            End If
            For Each whereparam In whereparams
                ' OleDb ignores parameter names and binds by position. The "@p" plus count names
                ' only keep the names distinct.
                cmdMatches.Parameters.AddWithValue("@p" & cmdMatches.Parameters.Count, whereparam)
            Next
            DataReader = cmdMatches.ExecuteReader
            ' When no rows match, the string "204 No Content" is returned instead of JSON.
            If Not DataReader.HasRows Then
                DataReader.Close()
                Return "204 No Content"
            End If

            Dim Json_Matches = New All_JSON_Classes.JSON_Container
            Dim JSON_data As New List(Of Object)
            Dim JSON_included As New List(Of Object)
            Dim matches As New List(Of cls_JSON_Match.JSON_Match)
            Dim partcursor = 0
            If DataReader.HasRows = True Then
                With DataReader
                    While .Read
                        ' A GAL of at least four characters is used as the competitor id.
                        ' Otherwise the id is "TPL-" followed by the start number, for example
                        ' "TPL-17".
                        Dim competitor1 As String = IIf(DataReader("gal1").ToString.Length >= 4, DataReader("GAL1").ToString, "TPL-" & DataReader("startnummer1"))
                        Dim competitor2 As String = IIf(DataReader("gal2").ToString.Length >= 4, DataReader("GAL2").ToString, "TPL-" & DataReader("startnummer2"))

                        Dim rondenaam As String
                        ' pouletype 0 passes the row's rondenaam to Maak_RondenaamWT. Any other
                        ' pouletype passes "R1" with a last argument of 1.
                        If DataReader("pouletype") = 0 Then
                            rondenaam = modRondenaam.Maak_RondenaamWT(DataReader("rondenaam").ToString, DataReader("dln").ToString, 1, 0)
                        Else
                            rondenaam = modRondenaam.Maak_RondenaamWT("R1", DataReader("dln").ToString, 1, 1)
                        End If

                        Dim partijstart As String = DataReader("partijstart") & ""
                        ' A null or empty partijstart falls back to "09:00", which then feeds all
                        ' three start times.
                        If partijstart = "" Then partijstart = "09:00"
                        Dim phase = DataReader("rondenaam").ToString
                        Dim Matchconfiguration_id As String = ""
                        ' The configuration id joins Partijcode(speeltijd), "_" and a GUID column
                        ' chosen by phase. F uses GUID_lftklasserondesF, HF uses
                        ' GUID_lftklasserondesHF, and every other phase uses GUID_lftklasserondes.
                        If phase = "F" Then
                            Matchconfiguration_id = modFuncties.Partijcode(DataReader("speeltijd").ToString) & "_" & DataReader("GUID_lftklasserondesF")
                        ElseIf phase = "HF" Then
                            Matchconfiguration_id = modFuncties.Partijcode(DataReader("speeltijd").ToString) & "_" & DataReader("GUID_lftklasserondesHF")
                        Else
                            Matchconfiguration_id = modFuncties.Partijcode(DataReader("speeltijd").ToString) & "_" & DataReader("GUID_lftklasserondes")
                        End If
                        Dim matchreferee_id As String = modFuncties.Partijcode(DataReader("speeltijd").ToString)
                        ' Uitslag is read as two two-digit numbers at positions 0-1 and 3-4, so
                        ' "07-05" gives home 7 and away 5. A shorter or non-numeric Uitslag throws
                        ' and ends the whole call in the outer catch.
                        Dim scorehead As Integer = Convert.ToInt16(DataReader("Uitslag").substring(0, 2))
                        Dim scoretail As Integer = Convert.ToInt16(DataReader("Uitslag").substring(3, 2))
                        Dim penhead As Integer
                        Dim pentail As Integer
                        ' Null warning counts become zero penalties.
                        If Not IsDBNull(DataReader("WarningsBlue")) Then penhead = DataReader("WarningsBlue") Else penhead = 0
                        If Not IsDBNull(DataReader("WarningsRed")) Then pentail = DataReader("WarningsRed") Else pentail = 0
                        ' winnaar "1" gives home WIN and away LOSS, and "2" gives the reverse. Any
                        ' other value leaves both sides at LOSS and marks the status SCHEDULED in
                        ' both schedule and result.
                        Dim wintype1 As String = IIf(DataReader("winnaar") = "1", "WIN", "LOSS")
                        Dim wintype2 As String = IIf(DataReader("winnaar") = "2", "WIN", "LOSS")
                        Dim status As String = IIf(DataReader("winnaar") <> "1" And DataReader("winnaar") <> "2", "SCHEDULED", "FINISHED")

                        ' The match id is volgnummer and its number is the match code. Scheduled,
                        ' estimated and actual start are all built from the same datum and
                        ' partijstart.
                        Dim match = New cls_JSON_Match.JSON_Match With {
                            .type = "matches",
                            .id = DataReader("volgnummer").ToString,
                            .attributes = New cls_JSON_Match.JSON_MatchAttributes With {
                                        .mat = Integer.Parse(DataReader("speelveld").ToString),
                                        .number = matchreferee_id,
                                        .phase = rondenaam,
                                        .schedule = New cls_JSON_Lookup.JSON_Schedule With {
                                            .status = status,
                                            .scheduledStart = modFuncties.maakProtocoldatumtijd(datum, partijstart),
                                            .estimatedStart = modFuncties.maakProtocoldatumtijd(datum, partijstart),
                                            .actualStart = modFuncties.maakProtocoldatumtijd(datum, partijstart)
                                        },
                                        .result = New cls_JSON_Lookup.JSON_Result With {
                                            .status = status,
                                            .decision = DataReader("wintype"),
                                            .homeType = wintype1,
                                            .awayType = wintype2
                                            },
                                        .score = New cls_JSON_Lookup.JSON_Score With {
                                            .home = scorehead,
                                            .away = scoretail
                                            },
                                        .penalties = New cls_JSON_Lookup.JSON_Penalties With {
                                           .home = penhead,
                                           .away = pentail
                                        },
                                        .round = 0,
                                        .roundTime = Nothing
                                   },
                                   .relationships = New cls_JSON_Relationships.JSON_Match_Relationships With {
                                        .homeCompetitor = New cls_JSON_Relationship.JSON_Match_HomeCompetitor_Relationship With {.data = New cls_JSON_Competitor.JSON_CompetitorData With {.type = "competitors", .id = competitor1}},
                                        .awayCompetitor = New cls_JSON_Relationship.JSON_Match_AwayCompetitor_Relationship With {.data = New cls_JSON_Competitor.JSON_CompetitorData With {.type = "competitors", .id = competitor2}},
                                        .event = New cls_JSON_Relationship.JSON_Match_Event_Relationship With {.data = New cls_JSON_Event.JSON_EventData With {.type = "events", .id = DataReader("GUID_poule").ToString}},
                                        .matchConfiguration = New cls_JSON_Relationship.JSON_Match_MatchConfiguration_Relationship With {.data = New cls_JSON_Matchconfiguration.JSON_MatchConfigurationData With {.type = "match-configurations", .id = Matchconfiguration_id}},
                                        .refereeAssignment = New cls_JSON_Relationship.JSON_Match_RefereeAssignment_Relationship With {.data = New cls_JSON_RefereeAssignment.JSON_RefereeAssignmentData With {.type = "match-referee-assignments", .id = matchreferee_id}}
                                   }
                            }

                        ' Each match carries its own related records: both competitors, its match
                        ' configuration, its event, both participants and, added just below, its
                        ' referee assignment. Each record is filled by the matching module's
                        ' attributes function. The event id is GUID_poule, while its attributes
                        ' are looked up by dln.
                        Dim Included As New List(Of Object) From {
                           New cls_JSON_Competitor.JSON_Competitor With {.type = "competitors", .id = competitor1, .attributes = modGetCompetitor.GetCompetitorAttributes(competitor1, Nothing, Nothing)},
                           New cls_JSON_Competitor.JSON_Competitor With {.type = "competitors", .id = competitor2, .attributes = modGetCompetitor.GetCompetitorAttributes(competitor2, Nothing, Nothing)},
                           New cls_JSON_Matchconfiguration.JSON_MatchConfiguration With {.type = "match-configurations", .id = Matchconfiguration_id, .attributes = modGetMatchConfiguration.GetMatchconfigurationAttributes(Matchconfiguration_id, Nothing, Nothing)},
                           New cls_JSON_Event.JSON_Event With {.type = "events", .id = DataReader("GUID_poule").ToString, .attributes = modGetEvent.GetEventAttributes(DataReader("dln").ToString, Nothing, Nothing)},
                           New cls_JSON_Participant.JSON_Participant With {.type = "participants", .id = competitor1, .attributes = modGetParticipant.GetParticipantAttributes(competitor1, Nothing, Nothing)},
                           New cls_JSON_Participant.JSON_Participant With {.type = "participants", .id = competitor2, .attributes = modGetParticipant.GetParticipantAttributes(competitor2, Nothing, Nothing)}
                        }
                        Included.Add(New cls_JSON_RefereeAssignment.JSON_RefereeAssignment With {.type = "match-referee-assignments", .id = modFuncties.Partijcode(DataReader("speeltijd").ToString), .attributes = modGetRefereeAssignment.GetRefereeAssignmentAttributes(matchreferee_id, Nothing, Nothing, False, True)})
                        JSON_data.Add(match)
                        ' The list is added as a single element, so included holds one list per
                        ' match, in the same order as data.
                        JSON_included.Add(Included)
                        partcursor += 1
                    End While
                End With
                Json_Matches.data = JSON_data
                Json_Matches.included = JSON_included
                datareader2.Close()
                Try
                    DataReader.Close()
                Catch ex As Exception
                End Try
            End If

            ' The container is passed through CleanUpJSON, and that result is what the caller
            ' receives.
            Return CleanUpJSON(Json_Matches)
        Catch ex As Exception
            ' The error is logged and Nothing is returned.
            If DataReader IsNot Nothing Then DataReader.Close()
            ' Only the base exception is written to the log, under the heading "WT protocol
            ' Matches".
            LogError("WT protocol Matches" & vbCrLf & vbCrLf & ex.GetBaseException.ToString)
            Return Nothing
        End Try


    End Function

End Module
