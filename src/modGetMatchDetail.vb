' Builds the JSON answer for one match, or for a filtered and sorted list of matches, on a single
' competition date. Addinfo becomes a match code and an optional day index, and the day index
' picks a date from the dagen table. Filters and sorting become extra WHERE and ORDER BY text with
' positional OleDb parameters. One joined query over toernooiindex and its lookup tables is then
' mapped row by row into a data entry plus a nested list of related objects fetched through the
' modGetCompetitor, modGetParticipant, modGetEvent, modGetMatchConfiguration and
' modGetRefereeAssignment modules. It reads the shared connection cn, categoriegroep,
' modGlobal.SpeelDatum and the date combo on WS_Main_public, and it sets DaedoFightLimit from
' stored settings.
Imports System.Data.OleDb
Imports Newtonsoft.Json

Module modGetMatchDetail
    ''' <summary>
    ''' Addinfo is either a bare match number for the date chosen in the form, or a day form such as
    ''' "day2-15": day "2", match "15". Returns JSON text, "204 No Content" when nothing matches, or
    ''' Nothing after an error. filters and sorting may be Nothing or empty lists for none.
    ''' </summary>
    Function GetMatchResultDetail(Addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing, Optional sorting As List(Of String) = Nothing)
        Dim localstr As String = ""
        Dim dagnummer As String = "", partijnummer As String = ""
        ' speeldatum starts as modGlobal.SpeelDatum and is replaced only when Addinfo carries a
        ' day number. It is also the date used for every start time in the output, even when the
        ' query filters on the form's date instead.
        Dim speeldatum As Date = modGlobal.SpeelDatum, partijcodestring As String = ""
        Dim speeldatumlijst As New List(Of Date)
        Dim rsMatches As OleDbDataReader = Nothing
        ' A bare number such as "15" becomes the match number with no day. An exception in this
        ' block is passed over, so the day-form check below still runs.
        Try
            If IsNumeric(Addinfo) = True Then
                partijnummer = Addinfo
                dagnummer = ""
                partijcodestring = maak_partijcode(partijnummer)
            End If
        Catch ex As Exception

        End Try
        ' Only the single character at position 4 is read as the day, and everything from position
        ' 6 on as the match number. Input that is neither numeric nor contains "day" leaves
        ' partijcodestring empty. In that case no speeltijd condition is added and every match of
        ' the date qualifies.
        If InStr(Addinfo, "day") <> 0 Then
            dagnummer = Mid(Addinfo, 4, 1)
            partijnummer = Mid(Addinfo, 6)
            partijcodestring = maak_partijcode(partijnummer)

        End If

        ' The dates are read in ascending order so that day n maps to the nth date: day "2" takes
        ' index 1, the second stored date. If dagen is empty, the list stays empty and any day
        ' number returns Nothing below.
        localstr = "Select * from dagen order by datum asc"
        Dim rs As OleDbDataReader = New OleDb.OleDbCommand(localstr, cn).ExecuteReader
        If rs.HasRows = True Then
            With rs
                While .Read
                    speeldatumlijst.Add(rs("datum"))
                End While
            End With

        End If
        rs.Close()
        If dagnummer <> "" Then
            ' A day number that is not one of the stored days returns Nothing.
            Try
                speeldatum = speeldatumlijst(CInt(dagnummer) - 1)
            Catch ex As Exception
                Return Nothing
            End Try
        End If

        Try
            Dim strMat As String = "", strSorting As String = ""
            ' Values are collected in the same order as their "?" placeholders are appended to
            ' strMat, because OleDb binds parameters by position, not by name.
            Dim filterparameters As New List(Of Object)
            If filters IsNot Nothing AndAlso filters.Count <> 0 Then
                For Each afilter In filters
                    ' After lowercasing, brackets, their %5b/%5d encodings and the word "filter" are
                    ' stripped: "filter[mat]=3" becomes {"mat", "3"}. All later comparisons
                    ' expect lowercase values.
                    Dim filterlijn() As String = Split(Replace(Replace(Replace(Replace(Replace(LCase(afilter), "]", ""), "[", ""), "%5d", ""), "%5b", ""), "filter", ""), "=")
                    ' Val turns non-numeric text into 0, so "mat=abc" filters on speelveld = 0
                    ' instead of failing.
                    If filterlijn(0) = "mat" Then
                        strMat = strMat & " and speelveld =?"
                        filterparameters.Add(Val(filterlijn(1)))
                    End If
                    ' "available" and "scheduled" add the same condition. A status value other
                    ' than the five checked here adds nothing.
                    If filterlijn(0) = "status" Then
                        If filterlijn(1) = "available" Then
                            strMat &= " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
                        End If
                        If filterlijn(1) = "scheduled" Then
                            strMat &= " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
                        End If

                        If filterlijn(1) = "delayed" Or filterlijn(1) = "rescheduled" Then
                            strMat &= " and origfightno <>'' and origfightno is not null and speler1>0 and speler2>0 "
                        End If
                        If filterlijn(1) = "finished" Then
                            strMat &= " and (winnaar='1' or winnaar='2') and speler1>0 and speler2>0 "
                        End If
                    End If
                    If filterlijn(0) = "competitor" Then
                        ' Each of the two placeholders needs its own parameter value, so the same
                        ' value is added twice.
                        strMat = strMat & " and (GAL1=? or GAL2=?)"
                        filterparameters.Add(filterlijn(1))
                        filterparameters.Add(filterlijn(1))
                    End If
                    If filterlijn(0) = "event" Then
                        ' The text after the first dash gets "Kg" appended, and each lowercase "u"
                        ' becomes a dash: "m-u68" gives "u68Kg", then "-68Kg". Without a dash,
                        ' InStr returns 0 and the whole value is used. The result is searched for
                        ' inside poule_indeling.fullname.
                        Dim eventnaam As String = Mid(filterlijn(1), InStr(filterlijn(1), "-") + 1) & "Kg"
                        eventnaam = Replace(eventnaam, "u", "-")
                        localstr = "select * from poule_indeling where instr(fullname,?) >0 "
                        Dim cmdEvent As New OleDb.OleDbCommand(localstr, cn)
                        cmdEvent.Parameters.AddWithValue("?", eventnaam)
                        rs = cmdEvent.ExecuteReader
                        ' Only the first pool whose fullname contains that text is used. If none
                        ' matches, Pouledln stays empty and no match qualifies.
                        Dim Pouledln As String = ""
                        If rs.Read() Then Pouledln = rs("pouledln")
                        rs.Close()
                        strMat = strMat & " And dln=?"
                        filterparameters.Add(Pouledln)
                    End If
                    ' Values arrive lowercase, so only "qf" and "sf" are mapped, to "KF" and "HF".
                    ' Any other phase, such as "f", is bound as given.
                    If filterlijn(0) = "phase" Then
                        If filterlijn(1) = "qf" Then
                            filterlijn(1) = "KF"
                        ElseIf filterlijn(1) = "sf" Then
                            filterlijn(1) = "HF"
                        End If
                        strMat = strMat & " And rondenaam=?"
                        filterparameters.Add(filterlijn(1))
                    End If
                Next
            End If
            ' Sort keys are joined by commas in the order given, and unknown keys are ignored. If
            ' no key is known, strSorting stays empty and the query gets no ORDER BY at all. This
            ' differs from the default used when sorting is Nothing or empty.
            If sorting IsNot Nothing AndAlso sorting.Count <> 0 Then
                For Each asort In sorting
                    If asort = "mat" Then
                        If strSorting = "" Then
                            strSorting = " order by "
                        Else
                            strSorting = strSorting & ","
                        End If
                        ' The key joins the first two characters of speeltijd, then characters
                        ' 4-5, then character 3 (or "0" when that character is a colon), and
                        ' compares the result as text: "12:34" gives "12340", "12a34" gives
                        ' "1234a".
                        strSorting = strSorting & " speelveld asc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
                    End If
                    If asort = "-mat" Then
                        If strSorting = "" Then
                            strSorting = " order by "
                        Else
                            strSorting = strSorting & ","
                        End If
                        ' "-mat" reverses only the speelveld order; within one speelveld the
                        ' speeltijd key still ascends.
                        strSorting = strSorting & " speelveld desc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
                    End If
                    If asort = "estimated" Then
                        If strSorting = "" Then
                            strSorting = " order by "
                        Else
                            strSorting = strSorting & ","
                        End If
                        ' "estimated" sorts by the speeltijd key alone, descending, with no
                        ' speelveld or partijstart tie-break.
                        strSorting = strSorting & " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) desc"
                    End If
                    If asort = "scheduled" Then
                        If strSorting = "" Then
                            strSorting = " order by "
                        Else
                            strSorting = strSorting & ","
                        End If
                        strSorting = strSorting & " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
                    End If

                Next
            Else
                ' The default is the same as the "scheduled" key: the speeltijd key ascending,
                ' then partijstart.
                strSorting = strSorting & " order by (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
            End If

            ' GetSetting reads the VB program settings store and falls back to "5". A stored value
            ' that CInt cannot convert throws, and the Catch returns Nothing. The value also stays
            ' in DaedoFightLimit for other code.
            DaedoFightLimit = CInt(GetSetting("TP4_webserver", "Algemeen", "NoOfFights", "5"))

            localstr = "Select top " & CStr(DaedoFightLimit) & " tx.volgnummer,speelveld,dln,speeltijd,winnaar,origfightno,partijstart,itemdata,pi.fullname,pi.geslacht,tn1.startnummer As startnummer1, tn2.startnummer As startnummer2,tn1.naam_in_toernooi As naam_in_toernooi1,tn1.gal As GAL1,tn2.gal As GAL2,tn2.naam_in_toernooi As naam_in_toernooi2,tn1.nationaliteit As nationaliteit1,tn2.nationaliteit As nationaliteit2,"
            localstr &= "uitslag,tx.wintype,warningsblue,warningsred,"
            localstr = localstr & "speler1, speler2, rondenaam, daedobody, daedohead, daedobody2, daedohead2, rondes, rondesfinale, tijd, tijdfinale, rondeshalvefinale, tijdhalvefinale, tijdGDP, GDPEnabled, PTG, pauze, blessure, GUID_poule,GUID_lftklasserondes,GUID_lftklasserondesHF,GUID_lftklasserondesF,pouletype, "
            localstr = localstr & "Intermediate1Blue,Intermediate2Blue,Intermediate3Blue,Intermediate1Red,Intermediate2Red,Intermediate3Red,Wintype1Blue,Wintype2Blue,Wintype3Blue,Wintype1Red,Wintype2Red,Wintype3Red, "
            localstr = localstr & "Warnings1Blue,Warnings2Blue,Warnings3Blue,Warnings1Red,Warnings2Red,Warnings3Red,WinTypeRound1,WinTypeRound2,WinTypeRound3 "
            localstr = localstr & "from ((((((toernooiindex tx left join toernooideelnemers tn1 On tn1.startnummer=tx.speler1) "
            localstr = localstr & "left join toernooideelnemers tn2 On tn2.startnummer=tx.speler2) "
            localstr = localstr & "left join poule_indeling pi On pi.pouledln=tx.dln) "
            localstr = localstr & "left join speelklasse sp On sp.speelklasseid=pi.gewichtsklasse ) "
            ' The lftcatklasserondes row is joined where its klasse and lftcat are each one higher
            ' than the pool's klasse and leeftijdcategorie.
            localstr = localstr & "left join lftcatklasserondes lft On (lft.klasse=pi.klasse+1 And lft.lftcat=pi.leeftijdcategorie+1))) "
            localstr = localstr & "left join toernooiindexpss TP on TP.volgnummer=tx.volgnummer "
            ' With a day number, the chosen stored date is written as a #MM/dd/yyyy# literal.
            ' Otherwise the date comes from the form's date combo through ConvertDate.
            If dagnummer <> "" Then
                localstr = localstr & "where categorie='" & categoriegroep & "' and SpeelDatum =#" & Format(speeldatum, "MM/dd/yyyy") & "#"
            Else
                localstr = localstr & "where categorie='" & categoriegroep & "' and speeldatum=#" & ConvertDate(WS_Main_public.cmbDatum.Text) & "#"
            End If

            ' This placeholder precedes those in strMat, so its value must be bound first, as done
            ' below before the filter values.
            If partijcodestring <> "" Then
                localstr = localstr & " And tx.speeltijd=?"
            End If
            localstr = localstr & strMat
            If strSorting <> "" Then
                localstr = localstr & strSorting
            End If

            Dim cmdMatches As New OleDb.OleDbCommand(localstr, cn)
            If partijcodestring <> "" Then
                cmdMatches.Parameters.AddWithValue("?", partijcodestring)
            End If
            For Each filterparameter In filterparameters
                cmdMatches.Parameters.AddWithValue("?", filterparameter)
            Next
            rsMatches = cmdMatches.ExecuteReader
            ' An empty result returns the literal text "204 No Content" instead of JSON, after the
            ' reader is closed.
            If rsMatches.HasRows = False Then
                rsMatches.Close()
                Return "204 No Content"
            End If

            Dim JSON_Object As New All_JSON_Classes.JSON_Container
            Dim DataList As New List(Of Object)
            Dim IncludeList As New List(Of Object)
            Dim MatchDetailList As New List(Of cls_JSON_MatchDetail.JSON_MatchDetail), MatchDetailListItems As List(Of Object)

            If rsMatches.HasRows = True Then
                Dim cnt As Integer = 0
                With rsMatches
                    While .Read
                        ' A GAL of at least four characters is used as the competitor id;
                        ' otherwise the id is "TPL-" plus the start number, for example "TPL-17".
                        ' These ids are reused for the relationships and for the included
                        ' competitor and participant objects.
                        Dim home As String = IIf(.Item("gal1").ToString.Length >= 4, .Item("GAL1").ToString, "TPL-" & .Item("startnummer1"))
                        Dim away As String = IIf(.Item("gal2").ToString.Length >= 4, .Item("GAL2").ToString, "TPL-" & .Item("startnummer2"))
                        Dim RondeNaam As String
                        ' Pool type 0 passes the row's own round name; any other pool type always
                        ' passes "R1".
                        If rsMatches("pouletype") = 0 Then
                            RondeNaam = Maak_RondenaamWT(rsMatches("rondenaam").ToString, rsMatches("dln").ToString, 1, 0)
                        Else
                            RondeNaam = Maak_RondenaamWT("R1", rsMatches("dln").ToString, 1, 1)
                        End If
                        ' Appending "" turns a DBNull partijstart into an empty string, which then
                        ' defaults to "09:00". That one time is used for the scheduled, estimated
                        ' and actual start alike.
                        Dim partijstart As String = .Item("partijstart") & ""
                        If partijstart = "" Then partijstart = "09:00"

                        ' Round codes "F" and "HF" each pick their own GUID column, and any other
                        ' code picks the general one. The id is built as match code, underscore,
                        ' GUID, and the same id serves the relationship and the included match
                        ' configuration.
                        Dim strRondecode = .Item("rondenaam").ToString
                        Dim lftclassround As String = ""
                        If strRondecode = "F" Then
                            lftclassround = Partijcode(.Item("speeltijd").ToString) & "_" & .Item("GUID_lftklasserondesF")
                        ElseIf strRondecode = "HF" Then
                            lftclassround = Partijcode(.Item("speeltijd").ToString) & "_" & .Item("GUID_lftklasserondesHF")

                        Else
                            lftclassround = Partijcode(.Item("speeltijd").ToString) & "_" & .Item("GUID_lftklasserondes")

                        End If

                        Dim strPartijcode As String = Partijcode(.Item("speeltijd").ToString)

                        ' Only winnaar "1" or "2" counts as FINISHED. "1" makes home WIN and away
                        ' LOSS, "2" the reverse, and otherwise both types are empty.
                        Dim detaillijn As New cls_JSON_MatchDetail.JSON_MatchDetail
                        With detaillijn
                            .type = "matches"
                            .id = rsMatches("volgnummer").ToString
                            ' Integer.Parse throws on a null or non-numeric speelveld, which ends
                            ' the whole call in the Catch with Nothing. Uitslag is read as
                            ' two-character fields at offsets 0 and 3, so "03:01" gives home 3 and
                            ' away 1; a text shorter than five characters throws in the same way.
                            .attributes = New cls_JSON_MatchDetail.JSON_MatchDetailAttributes With {
                                .mat = Integer.Parse(rsMatches("speelveld").ToString),
                                .number = strPartijcode,
                                .phase = RondeNaam,
                                .schedule = New cls_JSON_Lookup.JSON_Schedule With {
                                    .status = IIf(rsMatches("winnaar") <> "1" And rsMatches("winnaar") <> "2", "SCHEDULED", "FINISHED"),
                                    .scheduledStart = maakProtocoldatumtijd(speeldatum, partijstart),
                                    .estimatedStart = maakProtocoldatumtijd(speeldatum, partijstart),
                                    .actualStart = maakProtocoldatumtijd(speeldatum, partijstart)
                                },
                                .result = New cls_JSON_Lookup.JSON_Result With {
                                    .status = IIf(rsMatches("winnaar") <> "1" And rsMatches("winnaar") <> "2", "SCHEDULED", "FINISHED"),
                                    .decision = TestDbNullValue(rsMatches("Wintype"), "S", "", 0),
                                    .homeType = IIf(rsMatches("winnaar") = "1" Or rsMatches("winnaar") = "2", IIf(rsMatches("winnaar") = "1", "WIN", "LOSS"), ""),
                                    .awayType = IIf(rsMatches("winnaar") = "1" Or rsMatches("winnaar") = "2", IIf(rsMatches("winnaar") = "2", "WIN", "LOSS"), "")
                                },
                                .score = New cls_JSON_Lookup.JSON_Score With {
                                    .home = Convert.ToInt16(TestDbNullValue(rsMatches("Uitslag"), "S", "00:00", 0).substring(0, 2)),
                                    .away = Convert.ToInt16(TestDbNullValue(rsMatches("Uitslag"), "S", "00:00", 0).substring(3, 2))
                                },
                                .penalties = New cls_JSON_Lookup.JSON_Penalties With {
                                    .home = TestDbNullValue(rsMatches("WarningsBlue"), "N", "", 0),
                                    .away = TestDbNullValue(rsMatches("WarningsRed"), "N", "", 0)
                                },
                                .IntermediateResult1 = New cls_JSON_Lookup.JSON_intermediate With {
                                    .scorehome = TestDbNullValue(rsMatches("Intermediate1Blue"), "N", "", 0),
                                    .scoreaway = TestDbNullValue(rsMatches("Intermediate1Red"), "N", "", 0),
                                    .Penaltieshome = TestDbNullValue(rsMatches("Warnings1blue"), "N", "", 0),
                                    .penaltiesaway = TestDbNullValue(rsMatches("Warnings1red"), "N", "", 0),
                                    .decision = TestDbNullValue(rsMatches("Wintyperound1"), "S", "", 0),
                                    .homeType = TestDbNullValue(rsMatches("Wintype1Blue"), "S", "", 0),
                                    .awayType = TestDbNullValue(rsMatches("Wintype1Red"), "S", "", 0)
                                },
                                .IntermediateResult2 = New cls_JSON_Lookup.JSON_intermediate With {
                                    .scorehome = TestDbNullValue(rsMatches("Intermediate2blue"), "N", "", 0),
                                    .scoreaway = TestDbNullValue(rsMatches("Intermediate2red"), "N", "", 0),
                                    .Penaltieshome = TestDbNullValue(rsMatches("Warnings2blue"), "N", "", 0),
                                    .penaltiesaway = TestDbNullValue(rsMatches("Warnings2red"), "N", "", 0),
                                    .decision = TestDbNullValue(rsMatches("Wintyperound2"), "S", "", 0),
                                    .homeType = TestDbNullValue(rsMatches("Wintype2Blue"), "S", "", 0),
                                    .awayType = TestDbNullValue(rsMatches("Wintype2Red"), "S", "", 0)
                                },
                                .IntermediateResult3 = New cls_JSON_Lookup.JSON_intermediate With {
                                    .scorehome = TestDbNullValue(rsMatches("Intermediate3blue"), "N", "", 0),
                                    .scoreaway = TestDbNullValue(rsMatches("Intermediate3red"), "N", "", 0),
                                    .Penaltieshome = TestDbNullValue(rsMatches("Warnings3blue"), "N", "", 0),
                                    .penaltiesaway = TestDbNullValue(rsMatches("Warnings3red"), "N", "", 0),
                                    .decision = TestDbNullValue(rsMatches("Wintyperound3"), "S", "", 0),
                                    .homeType = TestDbNullValue(rsMatches("Wintype3Blue"), "S", "", 0),
                                    .awayType = TestDbNullValue(rsMatches("Wintype3Red"), "S", "", 0)
                                }
                            }
                            ' Relationship ids repeat those of the included objects so each
                            ' reference can be paired with its entry. The event uses GUID_poule,
                            ' and the referee assignment uses the match code.
                            .relationships = New cls_JSON_Relationships.JSON_MatchDetail_Relationships With {
                                .homeCompetitor = New cls_JSON_Relationship.JSON_MatchDetail_HomeCompetitor_Relationship With {
                                    .data = New cls_JSON_Competitor.JSON_CompetitorData With {.type = "competitors", .id = home}
                                },
                                .awayCompetitor = New cls_JSON_Relationship.JSON_MatchDetail_AwayCompetitor_Relationship With {
                                    .data = New cls_JSON_Competitor.JSON_CompetitorData With {.type = "competitors", .id = away}
                                },
                                .[event] = New cls_JSON_Relationship.JSON_MatchDetail_Event_Relationship With {
                                    .data = New cls_JSON_Event.JSON_EventData With {.type = "events", .id = rsMatches("GUID_poule").ToString}
                                },
                                .matchConfiguration = New cls_JSON_Relationship.JSON_MatchDetail_MatchConfiguration_Relationship With {
                                    .data = New cls_JSON_Matchconfiguration.JSON_MatchConfigurationData With {.type = "match-configurations", .id = lftclassround}
                                },
                                .refereeAssignment = New cls_JSON_Relationship.JSON_MatchDetail_RefereeAssignment_Relationship With {
                                    .data = New cls_JSON_RefereeAssignment.JSON_RefereeAssignmentData With {.type = "match-referee-assignments", .id = strPartijcode}
                                }
                            }
                        End With
                        ' Six objects are built here and the referee assignment is added below,
                        ' giving seven per match. The event's id is GUID_poule, but its attributes
                        ' are looked up by dln.
                        MatchDetailListItems = New List(Of Object) From {
                            New cls_JSON_Competitor.JSON_Competitor With {.type = "competitors", .id = home, .attributes = modGetCompetitor.GetCompetitorAttributes(home, Nothing, Nothing)},
                            New cls_JSON_Competitor.JSON_Competitor With {.type = "competitors", .id = away, .attributes = modGetCompetitor.GetCompetitorAttributes(away, Nothing, Nothing)},
                            New cls_JSON_Matchconfiguration.JSON_MatchConfiguration With {.type = "match-configurations", .id = lftclassround, .attributes = modGetMatchConfiguration.GetMatchconfigurationAttributes(lftclassround, Nothing, Nothing)},
                            New cls_JSON_Event.JSON_Event With {.type = "events", .id = rsMatches("GUID_poule").ToString, .attributes = modGetEvent.GetEventAttributes(rsMatches("dln").ToString, Nothing, Nothing)},
                            New cls_JSON_Participant.JSON_Participant With {.type = "participants", .id = home, .attributes = modGetParticipant.GetParticipantAttributes(home, Nothing, Nothing)},
                            New cls_JSON_Participant.JSON_Participant With {.type = "participants", .id = away, .attributes = modGetParticipant.GetParticipantAttributes(away, Nothing, Nothing)}
                            }
                        ' Its id is the same match code as strPartijcode.
                        MatchDetailListItems.Add(New cls_JSON_RefereeAssignment.JSON_RefereeAssignment With {
                            .type = "match-referee-assignments",
                            .id = Partijcode(rsMatches("speeltijd").ToString),
                            .attributes = modGetRefereeAssignment.GetRefereeAssignmentAttributes(strPartijcode, Nothing, Nothing, False, True)
                        })

                        ' DataList and IncludeList grow together, so included entry i is the
                        ' nested list for data entry i rather than one flat list.
                        DataList.Add(detaillijn)
                        IncludeList.Add(MatchDetailListItems)
                        cnt = cnt + 1
                    End While

                End With
                JSON_Object.data = DataList
                JSON_Object.included = IncludeList
                rs.Close()
                Try
                    rsMatches.Close()
                Catch ex As Exception

                End Try
            End If
            ' The returned text is whatever CleanUpJSON produces for the container; Exit Function
            ' leaves before the Catch block.
            GetMatchResultDetail = CleanUpJSON(JSON_Object)
            Exit Function

        Catch ex As Exception
            ' Any failure in building the query or mapping the rows closes the match reader if it
            ' was opened, logs the base exception and returns Nothing. Callers must therefore
            ' handle Nothing as well as "204 No Content".
            If rsMatches IsNot Nothing Then rsMatches.Close()
            LogError("WT protocol Matches" & vbCrLf & vbCrLf & ex.GetBaseException.ToString)
            Return Nothing
        End Try

    End Function
End Module
