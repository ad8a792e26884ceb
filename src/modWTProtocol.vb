' Turns rows of the tournament database, read through OleDb on the shared connection cn, into JSON
' text for matches, competitors, participants, events, match configurations and medal winners.
' Each function builds SQL from Addinfo and from optional filter, include and sort lists. It
' serializes one attribute object per row with Newtonsoft.Json and fills placeholders such as
' |ID|, |JSONDATA| and |REL1| in hand-built templates. WTProtocol_Matches drives the others: for
' its included array it calls the Competitors, MatchConfiguration and Events functions with
' nodataheader True so they return bare resources, and Events calls MedalWinners the same way. Ids
' written by one function are parsed back by another, so their formats must stay in step.
Imports Newtonsoft.Json

Module modWTProtocol
    ''' <summary>
    ''' Returns a JSON document of matches: a data array of match resources and, when includes is
    ''' not empty, an included array. Addinfo may be empty, a numeric match number, or a "day" form
    ''' that also picks the play date. Filters and sorting add WHERE and ORDER BY text. Filters,
    ''' sorting and includes are read through Count inside the Try, so a Nothing list ends in the
    ''' catch, which shows a message and returns an empty string. When the query finds no match, the
    ''' result is the text "204 No Content".
    ''' </summary>
    Public Function WTProtocol_Matches(Addinfo As String,
                                       Optional Filters As List(Of String) = Nothing,
                                       Optional includes As List(Of String) = Nothing,
                                       Optional sorting As List(Of String) = Nothing)
        Dim sql As String = ""
        Dim dagnummer As String = ""
        Dim rs As OleDb.OleDbDataReader
        ' Play dates in ascending order, so index n-1 holds the date of day n.
        Dim speeldatumlijst As New List(Of DateTime)
        Dim results As OleDb.OleDbDataReader
        Dim partijinfo As String = ""
        Dim partijcodestring As String = ""
        Dim competitor1 As String = ""
        Dim competitor2 As String = ""
        Dim matchconfigrel As String = ""
        Dim relations As String = ""
        Dim addrelationseparator As String = ","
        Dim eventguid As String = ""
        Dim filtersql As String = ""
        Dim sortersql As String = ""
        ' datahold accumulates the whole output document. It starts as dataheader, and every row's
        ' resource text is appended to it.
        Dim datahold As String = ""
        ' quote is a single double-quote character. Every JSON quote in the hand-built
        ' templates comes from it.
        Dim quote = """"
        'header van alle JSON-files
        Dim dataheader As String = "{" & quote & "data" & quote & ":["
        ' dataheaderend closes only the data array. The outer object is closed by a separate "}"
        ' at the very end, after the optional included array.
        Dim dataheaderend As String = "]"

        WTProtocol_Matches = ""

        Try
            ' A purely numeric Addinfo is taken as a match number. Any error here is swallowed and
            ' leaves partijcodestring empty.
            If IsNumeric(Addinfo) Then
                partijinfo = Addinfo
                dagnummer = ""
                partijcodestring = maak_partijcode(partijinfo)
            End If
        Catch ex As Exception
        End Try

        '===================================================================================================================================================================================
        If InStr(Addinfo, "day", CompareMethod.Binary) <> 0 Then 'als niet getalisch, dus speelronde
            ' With "day" in Addinfo, only the single character at position 4 is read as the day
            ' number, and the text from position 6 on is read as the match. "day3-B07" gives
            ' dagnummer "3" and partijinfo "B07". Days of 10 and up do not fit this layout.
            dagnummer = Mid(Addinfo, 4, 1)
            partijinfo = Mid(Addinfo, 6)
            partijcodestring = maak_partijcode(partijinfo)
        End If

        'begindatumspeelronde bepalen
        Dim begindatum As Date

        ' All play dates are loaded whatever Addinfo holds, so that a day number can be mapped to
        ' its date by position.
        sql = "Select * from dagen order by datum asc"
        rs = New OleDb.OleDbCommand(sql, cn).ExecuteReader
        ' This part runs before the Try. A failure of this query, or of the day lookup below,
        ' leaves the function as an exception instead of an empty string.
        If rs.HasRows Then
            Do Until rs.Read = False
                speeldatumlijst.Add(rs("datum"))
            Loop
        End If
        rs.Close()
        ' Day 1 maps to the earliest date in dagen, day 2 to the next, so "day2-..." takes
        ' speeldatumlijst(1). A day number larger than the row count makes the list index throw.
        ' Without a day number, begindatum is SpeelDatum.
        If dagnummer <> "" Then
            begindatum = speeldatumlijst(CInt(dagnummer) - 1)
        Else
            begindatum = SpeelDatum
        End If
        'einde begindatum speelronde bepalen

        '===================================================================================================================================================================================

        Try
            'Filters verwerking nader bepalen
            'eventid bestaat niet. Kan verrijk worden met eventid uit poule_indeling
            If Not Filters.Count = 0 Then

                ' Each filter adds one AND clause, and clauses from several filters combine. Keys
                ' and values not tested here add nothing.
                For Each afilter In Filters
                    Dim filterparams() As String

                    ' Lowercases, then removes brackets, the encoded forms %5b and %5d, and the word
                    ' "filter", then splits on "=". So "filter[mat]=3" becomes {"mat", "3"}. An
                    ' entry without "=" makes filterparams(1) throw.
                    filterparams = Split(Replace(Replace(Replace(Replace(Replace(LCase(afilter), "]", ""), "[", ""), "%5d", ""), "%5b", ""), "filter", ""), "=")
                    ' The mat value goes through CLng, so "filter[mat]=3" adds " and speelveld
                    ' =3". A non-numeric value throws into the outer catch, and the caller gets an
                    ' empty string.
                    If filterparams(0) = "mat" Then filtersql = filtersql & " and speelveld =" & CLng(filterparams(1))
                    ' available and scheduled add the same clause: no winner "1" or "2" yet and
                    ' both player numbers above zero. delayed and rescheduled require a non-empty
                    ' origfightno. finished requires winner "1" or "2". Any other status value
                    ' adds nothing.
                    If filterparams(0) = "status" Then
                        If filterparams(1) = "available" Then filtersql = filtersql & " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
                        If filterparams(1) = "scheduled" Then filtersql = filtersql & " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
                        If filterparams(1) = "delayed" Or filterparams(1) = "rescheduled" Then filtersql = filtersql & " and origfightno <>'' and origfightno is not null and speler1>0 and speler2>0 "
                        If filterparams(1) = "finished" Then filtersql = filtersql & " and (winnaar='1' or winnaar='2') and speler1>0 and speler2>0 "
                    End If
                    ' competitor matches the GAL of either player through the tn1 and tn2 join
                    ' aliases. Single quotes are doubled so the value stays inside the SQL
                    ' literal.
                    If filterparams(0) = "competitor" Then filtersql = filtersql & " and (GAL1='" & Replace(filterparams(1), "'", "''") & "' or GAL2='" & Replace(filterparams(1), "'", "''") & "')"
                    If filterparams(0) = "event" Then
                        ' The text after the first "-" of the event id becomes a class name.
                        ' "x-u54" gives "u54Kg", and the next Replace turns it into "-54Kg".
                        ' Without a "-", InStr returns 0 and the whole value is used.
                        Dim fullkg As String = Mid(filterparams(1), InStr(filterparams(1), "-") + 1) & "Kg"
                        fullkg = Replace(fullkg, "u", "-")
                        sql = "select * from poule_indeling where instr(fullname,'" & Replace(fullkg, "'", "''") & "') >0 "
                        ' The first poule whose fullname contains that text supplies pouledln as a
                        ' dln filter. If no poule matches, Read returns False and reading pouledln
                        ' throws into the outer catch.
                        rs = New OleDb.OleDbCommand(sql, cn).ExecuteReader
                        rs.Read()
                        Dim pouleln As String = rs.Item("pouledln")
                        rs.Close()
                        filtersql = filtersql & " And dln='" & pouleln & "'"
                    End If

                    If filterparams(0) = "phase" Then
                        ' The phase codes QF and SF are mapped to the stored round names KF and
                        ' HF. Any other phase is compared with rondenaam as the filter parsing
                        ' left it, in lowercase.
                        If UCase(filterparams(1)) = "QF" Then
                            filterparams(1) = "KF"
                        ElseIf UCase(filterparams(1)) = "SF" Then
                            filterparams(1) = "HF"
                        End If
                        filtersql = filtersql & " And rondenaam='" & Replace(filterparams(1), "'", "''") & "'"
                    End If
                Next

            End If
            'einde filter verwerking

            '===================================================================================================================================================================================

            If sorting.Count = 0 Then
                ' Default order is the speeltijd key, then partijstart. The key joins the first
                ' two characters, characters four and five, and the third character, with a colon
                ' turned into "0": "AB:CD" gives "ABCD0" and "ABxCD" gives "ABCDx".
                sortersql = sortersql & " order by (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
            Else
                ' Each recognized key appends one ORDER BY part. The first opens " order by " and
                ' later ones add a comma. So ["-mat","scheduled"] orders by speelveld descending,
                ' the time key, then the time key again with partijstart. Unrecognized keys add
                ' nothing, and if none is recognized the query has no ORDER BY.
                For Each asort In sorting
                    If asort = "mat" Then
                        If sortersql = "" Then
                            sortersql = " order by "
                        Else
                            sortersql = sortersql & ","
                        End If
                        sortersql = sortersql & " speelveld asc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
                    End If
                    If asort = "-mat" Then
                        If sortersql = "" Then
                            sortersql = " order by "
                        Else
                            sortersql = sortersql & ","
                        End If
                        sortersql = sortersql & " speelveld desc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
                    End If
                    ' estimated sorts by the same time key, but descending, and does not use
                    ' partijstart.
                    If asort = "estimated" Then
                        If sortersql = "" Then
                            sortersql = " order by "
                        Else
                            sortersql = sortersql & ","
                        End If
                        sortersql = sortersql & " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) desc"
                    End If
                    If asort = "scheduled" Then
                        If sortersql = "" Then
                            sortersql = " order by "
                        Else
                            sortersql = sortersql & ","
                        End If
                        sortersql = sortersql & " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
                    End If
                Next
            End If

            'standaard gedrag onder JSON-W-T als ze het mis hebben

            '===================================================================================================================================================================================

            If includes.Count = 0 Then
                ' When no includes were asked for, these four names are added to the caller's own
                ' list object. The included section is then written for every result that has
                ' rows.
                includes.Add("homeCompetitor")
                includes.Add("awayCompetitor")
                includes.Add("matchConfiguration")
                includes.Add("Event")

            End If

            '===================================================================================================================================================================================


            datahold = dataheader


            ' The TOP limit comes from the application setting NoOfFights under
            ' TP4_webserver/Algemeen, read through GetSetting with "5" as default. It is
            ' concatenated into the SQL, so the setting must hold a whole number.
            DaedoFightLimit = GetSetting("TP4_webserver", "Algemeen", "NoOfFights", "5")
            '5.5.0.7  sql string moest aangepast worden i.v.m. te traag altijd alle fights ophalen en dan pas limiteren
            sql = "Select top " & DaedoFightLimit & " volgnummer,speelveld,dln,speeltijd,winnaar,origfightno,partijstart,itemdata,pi.fullname,pi.geslacht,tn1.startnummer As startnummer1, tn2.startnummer As startnummer2,tn1.naam_in_toernooi As naam_in_toernooi1,tn1.gal As GAL1,tn2.gal As GAL2,tn2.naam_in_toernooi As naam_in_toernooi2,tn1.nationaliteit As nationaliteit1,tn2.nationaliteit As nationaliteit2,"
            sql = sql & "speler1, speler2, rondenaam, daedobody, daedohead, daedobody2, daedohead2, rondes, rondesfinale, tijd, tijdfinale, rondeshalvefinale, tijdhalvefinale, tijdGDP, GDPEnabled, PTG, pauze, blessure, GUID_poule,GUID_lftklasserondes,GUID_lftklasserondesHF,GUID_lftklasserondesF,pouletype "

            ' Left joins keep a match row even when a player, poule, weight class or round
            ' configuration is missing. Such columns then read as DBNull.
            sql = sql & "from (((((toernooiindex tx left join toernooideelnemers tn1 On tn1.startnummer=tx.speler1) "
            sql = sql & "left join toernooideelnemers tn2 On tn2.startnummer=tx.speler2) "
            sql = sql & "left join poule_indeling pi On pi.pouledln=tx.dln) "
            sql = sql & "left join speelklasse sp On sp.speelklasseid=pi.gewichtsklasse ) "
            ' lftcatklasserondes is linked on klasse+1 and leeftijdcategorie+1, adding one to the
            ' poule's values before comparing.
            sql = sql & "left join lftcatklasserondes lft On (lft.klasse=pi.klasse+1 And lft.lftcat=pi.leeftijdcategorie+1)) "

            ' With a day number, the date is begindatum formatted MM/dd/yyyy inside # delimiters
            ' as a date literal. Otherwise it is the date chosen in WS_Main_public.cmbDatum,
            ' passed through ConvertDate. categoriegroep restricts the rows in both cases.
            If dagnummer <> "" Then
                sql = sql & "where categorie='" & categoriegroep & "' and SpeelDatum =#" & Format(begindatum, "MM/dd/yyyy") & "#"
            Else
                sql = sql & "where categorie='" & categoriegroep & "' and speeldatum=#" & ConvertDate(WS_Main_public.cmbDatum.Text) & "#"
            End If

            ' partijcodestring holds the maak_partijcode result and is compared with speeltijd,
            ' so it selects matches by speeltijd.
            If Not partijcodestring = "" Then sql = sql & " And tx.speeltijd='" & Replace(partijcodestring, "'", "''") & "'"
            'begin variatie op realtime informatie
            '2024/07/21 - Filtersql toegevoegd

            sql = sql & filtersql
            ' Every filter clause starts with " and " or " And ", so it can follow the WHERE
            ' clause directly. The ORDER BY text has to come last.
            If sortersql <> "" Then sql = sql & sortersql

            ' This reader serves the data pass. It is closed afterwards, and the same sql runs
            ' again for the included pass, so both passes see the same rows in the same order.
            results = New OleDb.OleDbCommand(sql, cn).ExecuteReader


            'einde variatie op realtime informatie 


            If Not results.HasRows() Then
                ' No rows returns the literal text "204 No Content" instead of JSON, so callers
                ' must test for it before using the result as JSON.
                WTProtocol_Matches = "204 No Content"
                results.Close()
                Exit Function
            Else

                If results.HasRows Then
                    ' cnt counts rows already written, so every match resource after the first is
                    ' prefixed with a comma inside relations.
                    Dim cnt As Integer = 0
                    Do Until results.Read = False

                        ' The match id is Partijcode of speeltijd, and the same value starts the
                        ' round GUID and the referee assignment id below. "attributes":{ is opened
                        ' here and closed by the serialized match text. The template's last "}"
                        ' closes the resource after the relationships.
                        Dim jsoncodedata As String = "{" & quote & "type" & quote & ":" & quote & "matches" & quote & "," & quote &
                            "id" & quote & ":" & quote & Partijcode(results.Item("speeltijd").ToString) & quote & "," & quote & "attributes" & quote & ":{|JSONDATA||RELATIONSHIPS||REL1||REL2||REL3||REL4||REL5||RELCLOSE|}"
                        Dim cmppl1 As String = quote & "homeCompetitor" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "competitors" & quote & "," & quote & "id" & quote & ":" & quote & "|COMP1|" & quote & "}}"
                        Dim cmppl2 As String = quote & "awayCompetitor" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "competitors" & quote & "," & quote & "id" & quote & ":" & quote & "|COMP2|" & quote & "}}"
                        Dim eventtemplate As String = quote & "event" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "events" & quote & "," & quote & "id" & quote & ":" & quote & "|EVENTID|" & quote & "}}"
                        Dim ssnguid As String = quote & "session" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "sessions" & quote & "," & quote & "id" & quote & ":" & quote & GUID_sessions & quote & "}}"
                        Dim matchconfigurationID As String = quote & "matchConfiguration" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "match-configurations" & quote & "," & quote & "id" & quote & ":" & quote & "|MATCHCONFIGID|" & quote & "}}"
                        ' refereeassignmentID is overwritten by its own Replace further down, so
                        ' this template has to be rebuilt on every row.
                        Dim refereeassignmentID As String = quote & "refereeAssignment" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "match-referee-assignments" & quote & "," & quote & "id" & quote & ":" & quote & "|ASSIGNMENTID|" & quote & "}}"

                        If cnt = 0 Then
                            relations = ""
                        Else
                            relations = ","
                        End If

                        Dim partij As New JSON_Match


                        'verplichte attributes
                        partij.mat = results.Item("speelveld")
                        partij.number = Partijcode(results.Item("speeltijd").ToString)


                        'match score, status zit hierin
                        partij.score.home = 0
                        partij.score.away = 0
                        partij.penalties.home = 0
                        partij.penalties.away = 0
                        ' winnaar is compared as the text "1" or "2". Either value gives FINISHED,
                        ' and anything else gives SCHEDULED. Scores and penalties are sent as zero
                        ' for every match.
                        If results.Item("winnaar") = "1" Or results.Item("winnaar") = "2" Then
                            partij.schedule.status = "FINISHED"
                        Else
                            partij.schedule.status = "SCHEDULED"
                        End If


                        ' refereetimes moeten wel verplicht meegegeven worden
                        Dim starttime As String = results.Item("partijstart") & ""
                        ' A null partijstart becomes an empty string through & "" and then falls
                        ' back to "09:00". That one time is used for the scheduled, estimated and
                        ' actual start, each combined with begindatum by maakProtocoldatumtijd.
                        If starttime = "" Then starttime = "09:00" 'as a fallback
                        partij.schedule.scheduledStart = maakProtocoldatumtijd(begindatum, starttime)
                        partij.schedule.estimatedStart = maakProtocoldatumtijd(begindatum, starttime)
                        partij.schedule.actualStart = maakProtocoldatumtijd(begindatum, starttime)

                        partij.result.status = Nothing
                        partij.result.decision = Nothing
                        partij.result.homeType = Nothing
                        partij.result.awayType = Nothing
                        partij.round = 0
                        partij.roundTime = Nothing

                        '20240802 toegevoegd if pouletype=0 Then rondenaam.  Else indien poule Then R1.
                        If results.Item("pouletype") = 0 Then
                            ' pouletype 0 reports the stored round name. Any other pouletype
                            ' reports round "R1", with different last arguments to
                            ' Maak_RondenaamWT.
                            partij.phase = Maak_RondenaamWT(results.Item("rondenaam").ToString, results.Item("dln").ToString, 1, 0)
                        Else
                            partij.phase = Maak_RondenaamWT("R1", results.Item("dln").ToString, 1, 1)
                        End If


                        ' Serializes the match wrapped as {"match": {...}} in indented form and
                        ' then cuts the wrapper off. The Replace removes the text up to the inner
                        ' object's first property, and Left drops the final "}". What remains is
                        ' the inner properties plus the inner "}", which closes "attributes". The
                        ' Replace only works when the indented output has exactly this line break
                        ' and indentation.
                        Dim attributesjson As String = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.match = partij}, Formatting.Indented)
                        attributesjson = Replace(attributesjson, "{" & vbNewLine & "  ""match"": {" & vbNewLine & "    ", "")
                        attributesjson = Left(attributesjson, attributesjson.Length - 1)


                        relations = relations & Replace(jsoncodedata, "|JSONDATA|", attributesjson)


                        'relationships samenstellen, eerste event of poule_nr ?
                        'voorlopig competitor, event, session, matchconfiguration
                        'references aan de hand van lijst ophalen en samenstellen
                        competitor1 = ""
                        competitor2 = ""
                        eventguid = ""
                        matchconfigrel = ""
                        ' A GAL of four or more characters is the competitor id. A shorter or
                        ' empty GAL falls back to "TP_" plus the start number, which
                        ' WTProtocol_Competitors turns back into a start number by dropping the
                        ' first three characters.
                        If results.Item("gal1").ToString.Length >= 4 Then
                            competitor1 = Replace(cmppl1, "|COMP1|", results.Item("gal1").ToString) 'strip player_start_nummer
                        Else
                            competitor1 = Replace(cmppl1, "|COMP1|", "TP_" & results.Item("startnummer1").ToString) 'strip player_start_nummer
                        End If
                        If results.Item("gal2").ToString.Length >= 4 Then
                            competitor2 = Replace(cmppl2, "|COMP2|", results.Item("gal2").ToString) 'strip player_start_nummer
                        Else
                            competitor2 = Replace(cmppl2, "|COMP2|", "TP_" & results.Item("startnummer2").ToString) 'strip player_start_nummer
                        End If

                        ' GUID_poule is the event id, the same value WTProtocol_Events writes as
                        ' the id of its resources.
                        eventguid = Replace(eventtemplate, "|EVENTID|", results.Item("GUID_poule"))


                        matchconfigrel = matchconfigurationID
                        ' The round GUID column follows rondenaam: F uses the final column, HF the
                        ' semifinal column, and anything else the general column.
                        ' WTProtocol_MatchConfiguration splits the id at its first "_" and looks
                        ' the GUID up in all three columns. The match code must therefore contain
                        ' no underscore.
                        Dim poulestr As String = results.Item("rondenaam").ToString
                        Dim roundguid As String = ""
                        If poulestr = "F" Then
                            roundguid = Partijcode(results.Item("speeltijd").ToString) & "_" & results.Item("GUID_lftklasserondesF")
                        ElseIf poulestr = "HF" Then
                            roundguid = Partijcode(results.Item("speeltijd").ToString) & "_" & results.Item("GUID_lftklasserondesHF")
                        Else
                            roundguid = Partijcode(results.Item("speeltijd").ToString) & "_" & results.Item("GUID_lftklasserondes")
                        End If


                        matchconfigrel = Replace(matchconfigrel, "|MATCHCONFIGID|", roundguid) 'strip matchconfigid
                        ' The referee assignment id is just the match code.
                        refereeassignmentID = Replace(refereeassignmentID, "|ASSIGNMENTID|", Partijcode(results.Item("speeltijd").ToString))

                        ' None of these strings can be empty after their Replace calls, so every
                        ' match gets a relationships object. It holds the two competitors, the
                        ' event, the match configuration and the referee assignment,
                        ' comma-separated.
                        If Not competitor1 = "" Or Not competitor2 = "" Or Not eventguid = "" Or Not matchconfigrel = "" Or Not refereeassignmentID = "" Then
                            relations = Replace(relations, "|RELATIONSHIPS|", "," & quote & "relationships" & quote & ":{")
                        Else
                            relations = datahold 'zet default terug indien relations vervolled moeten worden
                        End If


                        If Not competitor1 = "" Then
                            relations = Replace(relations, "|REL1|", competitor1)
                        Else
                            relations = Replace(relations, "|REL1|", "")
                        End If

                        If Not competitor2 = "" Then
                            ' Each slot gets a leading comma only when an earlier slot is filled,
                            ' so the members stay comma-separated whichever ones are present.
                            addrelationseparator = IIf(Not competitor1 = "", ",", "")
                            relations = Replace(relations, "|REL2|", addrelationseparator & competitor2)
                        Else
                            relations = Replace(relations, "|REL2|", "")
                        End If


                        If Not eventguid = "" Then
                            'add event
                            addrelationseparator = IIf(Not competitor1 = "" Or Not competitor2 = "", ",", "")
                            relations = Replace(relations, "|REL3|", addrelationseparator & eventguid)
                        Else
                            relations = Replace(relations, "|REL3|", "")
                        End If

                        If Not matchconfigrel = "" Then
                            'add matchconfigurationID
                            addrelationseparator = IIf(Not competitor1 = "" Or Not competitor2 = "" Or Not eventguid = "", ",", "")
                            relations = Replace(relations, "|REL4|", addrelationseparator & matchconfigrel)
                        Else
                            relations = Replace(relations, "|REL4|", "")
                        End If
                        If Not refereeassignmentID = "" Then
                            'add refereeassignmentID
                            addrelationseparator = IIf(Not competitor1 = "" Or Not competitor2 = "" Or Not eventguid = "" Or Not matchconfigrel = "", ",", "")
                            relations = Replace(relations, "|REL5|", addrelationseparator & refereeassignmentID)
                        Else
                            relations = Replace(relations, "|REL5|", "")
                        End If

                        If Not competitor1 = "" Or Not competitor2 = "" Or Not eventguid = "" Or Not matchconfigrel = "" Or Not refereeassignmentID = "" Then
                            ' |RELCLOSE| closes the relationships object, and the template's own
                            ' last "}" then closes the match resource.
                            relations = Replace(relations, "|RELCLOSE|", "}")
                            datahold = datahold & relations
                        Else
                            relations = Replace(relations, "|RELCLOSE|", "")
                            datahold = datahold & relations
                        End If


                        cnt = cnt + 1
                    Loop
                    results.Close()
                    ' dataheaderend closes the data array, and "included" follows as a sibling key
                    ' in the same outer object.
                    datahold = datahold & dataheaderend
                    rs.Close()
                    If Not includes.Count = 0 Then

                        datahold = datahold & "," & quote & "included" & quote & ":["
                        ' The comma before an include item depends on retrieved, the number of
                        ' items already written for the row, whichever includes are asked for.

                        Dim fllcnt As Integer = 0

                        ' Second pass over the same query. For each match, the requested includes
                        ' are written in their order in includes, each one a full resource
                        ' produced by its own function.
                        results = New OleDb.OleDbCommand(sql, cn).ExecuteReader
                        Do Until results.Read = False
                            Dim retrieved As Integer = 0
                            ' fllcnt puts a comma between the include groups of consecutive
                            ' matches. Included resources are not de-duplicated, so a competitor
                            ' or event shared by several matches appears once per match.
                            If fllcnt > 0 Then
                                datahold = datahold & ","
                            End If
                            For Each include In includes
                                Dim jsonstr As String
                                ' Includes are matched by substring on the lowercased name, so
                                ' "homeCompetitor" and "homecompetitors" both match. The id is
                                ' chosen by the same GAL-or-TP_ rule used in the relationships.
                                If (InStr(LCase(include), "homecompetitor")) Then
                                    If retrieved > 0 Then datahold = datahold & ","
                                    jsonstr = IIf(results.Item("gal1").ToString.Length >= 4, results.Item("gal1").ToString, "TP_" & results.Item("startnummer1").ToString)
                                    ' nodataheader True makes WTProtocol_Competitors return bare
                                    ' resources without the data wrapper, and noRelations True
                                    ' leaves out their relationships. If the competitor has no
                                    ' row, the text "204 No Content" is inserted as returned.
                                    datahold = datahold & WTProtocol_Competitors(jsonstr, Nothing, Nothing, True, True)
                                    retrieved = retrieved + 1
                                End If
                                If ((InStr(LCase(include), "awaycompetitor"))) Then
                                    If retrieved > 0 Then datahold = datahold & ","
                                    jsonstr = IIf(results.Item("gal2").ToString.Length >= 4, results.Item("gal2").ToString, "TP_" & results.Item("startnummer2").ToString)
                                    datahold = datahold & WTProtocol_Competitors(jsonstr, Nothing, Nothing, True, False)
                                    retrieved = retrieved + 1
                                End If

                                ' The match configuration id is rebuilt exactly as in the data
                                ' pass, so the included resource carries the same id as the
                                ' relationship that points to it.
                                If (InStr(LCase(include), "matchconfiguration")) <> 0 Then
                                    If retrieved > 0 Then datahold = datahold & ","
                                    'als ronde QF/SF >> F/HF
                                    Dim poulestr As String = results.Item("rondenaam").ToString
                                    Dim roundguid As String = ""
                                    If poulestr = "F" Then
                                        roundguid = Partijcode(results.Item("speeltijd").ToString) & "_" & results.Item("GUID_lftklasserondesF")
                                    ElseIf poulestr = "HF" Then
                                        roundguid = Partijcode(results.Item("speeltijd").ToString) & "_" & results.Item("GUID_lftklasserondesHF")
                                    Else
                                        roundguid = Partijcode(results.Item("speeltijd").ToString) & "_" & results.Item("GUID_lftklasserondes")
                                    End If


                                    datahold = datahold & WTProtocol_MatchConfiguration(roundguid, Nothing, Nothing, True, False)

                                    retrieved = retrieved + 1
                                End If

                                ' Any include whose name contains "event" matches, and the poule
                                ' GUID is passed as the event id. UseAsInclude True makes
                                ' WTProtocol_Events close each resource itself, because
                                ' noRelations True leaves no relationships text to close it.
                                If ((InStr(LCase(include), "event"))) Then
                                    If retrieved > 0 Then datahold = datahold & ","

                                    datahold = datahold & WTProtocol_Events(results.Item("GUID_Poule"), Nothing, Nothing, True, True, True)
                                    retrieved = retrieved + 1
                                End If
                            Next

                            fllcnt = fllcnt + 1
                        Loop

                        ' Removes a trailing comma, for example when the last match produced
                        ' nothing after its separating comma.
                        If Right(datahold, 1) = "," Then datahold = datahold.Substring(0, datahold.Length() - 1)

                        Try
                            results.Close()
                        Catch ex As Exception

                        End Try
                        ' Closes the included array. The "}" below closes the document object.
                        datahold = datahold & "]"
                    End If

                    Try
                        results.Close()
                    Catch ex As Exception

                    End Try
                    datahold = datahold & "}"
                    WTProtocol_Matches = datahold
                Else
                    WTProtocol_Matches = dataheader & dataheaderend
                End If
            End If
        Catch ex As Exception
            ' Errors are shown in a message box and logged with the base exception text, and the
            ' caller gets an empty string.
            MsgBox(ex.GetBaseException())
            LogError("WT protocol Matches" & vbCrLf & vbCrLf & ex.GetBaseException().ToString)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns competitor resources. Addinfo containing "-" selects one by GAL, a "TP_" start
    ''' number selects one by startnummer, and an empty Addinfo returns all. nodataheader True
    ''' returns the resources comma-separated without the {"data":[...]} wrapper, for inserting into
    ''' another document. noRelations True leaves out the relationships object. No rows gives "204
    ''' No Content", and any exception gives an empty string.
    ''' </summary>
    Public Function WTProtocol_Competitors(Addinfo As String,
                                   Optional Filters As List(Of String) = Nothing,
                                   Optional includes As List(Of String) = Nothing,
                                       Optional nodataheader As Boolean = False,
                                       Optional noRelations As Boolean = False) As String

        Dim sql As String = ""
        Dim results As OleDb.OleDbDataReader = Nothing
        Dim resultsteam As OleDb.OleDbDataReader = Nothing
        Dim orgrel As String = ""
        Dim event1 As String = ""
        Dim participant As String = ""

        Dim addrelationseparator As String = ","
        Dim dataheadernoresult As String = ""
        Dim dataheaderend As String = ""
        Dim quote = """"

        Dim datahold As String = ""
        Dim firstrecord As Boolean = True

        WTProtocol_Competitors = ""

        dataheadernoresult = "{" & quote & "data" & quote & ":["
        dataheaderend = "]}"

        If nodataheader = False Then datahold = dataheadernoresult
        Try


            ' poule_indeling is joined through onderdeel_1, so GUID_poule is the poule of the
            ' competitor's first event. The country comes through the club's country code.
            sql = "select startnummer,naam_in_Toernooi,toernooideelnemers.naam as lastname,roepnaam,landnaam,landen.afkorting as afk,wtfrankingorder,onderdeel_1,GAL,GUID_poule from (((toernooideelnemers left join verenigingen on verenigingen.verenigingsnummer=toernooideelnemers.verenigingsnummer) left join landen on landen.landcode=verenigingen.landcode) left join poule_indeling on poule_indeling.pouledln=toernooideelnemers.onderdeel_1) "
            ' Without a "-", the first three characters are dropped and the rest is parsed as a
            ' number, so "TP_12" selects startnummer 12. An Addinfo of three characters or fewer,
            ' or a non-numeric rest, throws into the catch.
            If Not Addinfo = "" And InStr(Addinfo, "-") = 0 Then
                sql = sql & "where startnummer=" & CLng(Addinfo.Substring(3))
            ElseIf Not Addinfo = "" And InStr(Addinfo, "-") Then
                sql = sql & "where gal='" & Replace(Addinfo, "'", "''") & "'"
            End If

            results = New OleDb.OleDbCommand(sql, cn).ExecuteReader

            If Not results.HasRows() Then
                WTProtocol_Competitors = "204 No Content"
                results.Close()
                Exit Function
            End If
            Do Until results.Read = False
                ' firstrecord keeps the comma off the first resource, so resources are separated
                ' only between rows.
                If firstrecord = False Then datahold = datahold & ","
                Dim cmppl As String = ""

                Dim jsoncodedata As String = "{" & quote & "type" & quote & ":" & quote & "competitors" & quote & "," & quote &
                    "id" & quote & ":" & quote & "|ID|" & quote & "," & quote & "attributes" & quote & ":|JSONDATA||RELATIONSHIPS||REL1||REL2||REL3||RELCLOSE|}"
                Dim eventtemplate As String = quote & "event" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "events" & quote & "," & quote & "id" & quote & ":" & quote & "|EVENTID|" & quote & "}}"
                Dim participantguid As String = quote & "participant" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "participants" & quote & "," & quote & "id" & quote & ":" & quote & "|ID|" & quote & "}}"
                Dim orgguid As String = quote & "organization" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "organizations" & quote & "," & quote & "id" & quote & ":" & quote & "|ID|" & quote & "}}"

                Dim competitor As New JSON_Competitor
                'verplicht

                If Not IsDBNull(results.Item("onderdeel_1")) Then
                    ' Seeding is stored in a per-event table named deelnemers-<onderdeel_1>, so
                    ' the name needs brackets. The reader stays open until the end of this row's
                    ' pass and is read as a single row.
                    sql = "Select plaatsing from [deelnemers-" & results.Item("onderdeel_1") & "] where startnummer=" & results.Item("startnummer")

                    resultsteam = New OleDb.OleDbCommand(sql, cn).ExecuteReader
                    resultsteam.Read()
                End If


                competitor.competitorType = "A"
                competitor.printName = results.Item("Naam_in_toernooi")
                competitor.printInitialName = results.Item("Naam_in_toernooi")
                competitor.tvName = results.Item("Naam_in_toernooi")
                ' One initial, a dot and a space, then the last name, cut to 12 characters.
                ' roepnaam "ann" with lastname "Oosterhuizen" gives "A. Oosterhui". The scoreboard
                ' name below reverses the order: "Oosterhuizen A.".
                competitor.tvInitialName = Left(UCase(Left(results.Item("roepnaam"), 1)) & "." & Space(1) & results.Item("Lastname"), 12)

                'achternaam + voorletter punt
                competitor.scoreboardName = results.Item("lastname") & Space(1) & UCase(Left(results.Item("roepnaam"), 1)) & "."
                competitor.rank = IIf(IsDBNull(results.Item("WTFRankingOrder")), Nothing, results.Item("WTFRankingOrder"))

                'wtf ranking order?
                If Not IsDBNull(results.Item("onderdeel_1")) Then
                    ' Plaatsing "99" is sent as no seed (Nothing). A competitor without
                    ' onderdeel_1 gets seed 0 and never touches the seeding table.
                    competitor.seed = IIf(resultsteam.Item("Plaatsing") <> "99", resultsteam.Item("Plaatsing"), Nothing)  'referentie plaatsing coach op juiste extension?
                Else
                    competitor.seed = 0
                End If

                competitor.country = results.Item("afk")

                'Einde JSON code

                Dim datasetstr As String = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.competitor = competitor}, Formatting.None)
                ' Strips the wrapper object. The lazy part skips to the first colon, and the
                ' greedy group runs to the "}" before the final one. So {"competitor":{"a":1}}
                ' yields {"a":1}, which becomes the attributes value.
                datasetstr = Text.RegularExpressions.Regex.Match(datasetstr, "\{.*?\:(.*})\}").Groups(1).Value

                cmppl = Replace(jsoncodedata, "|JSONDATA|", datasetstr)
                ' Same id rule as the match relationships, so a competitor included for a match
                ' carries the id the match points to.
                cmppl = Replace(cmppl, "|ID|", IIf(results.Item("GAL").ToString.Length >= 4, results.Item("GAL").ToString, "TP_" & results.Item("startnummer").ToString)) 'strip player_start_nummer



                orgrel = ""
                event1 = ""
                participant = ""


                ' orgguid contains only the |ID| placeholder, so only the third Replace changes
                ' it, putting GUID_Toernooi in as the organization id.
                orgrel = Replace(orgguid, "|ORGNAME|", Organisator)
                orgrel = Replace(orgrel, "|ORGCOUNTRY|", results.Item("afk").ToString)
                orgrel = Replace(orgrel, "|ID|", GUID_Toernooi)
                event1 = Replace(eventtemplate, "|EVENTID|", results.Item("GUID_poule")) 'strip player_start_nummer
                participant = Replace(participantguid, "|ID|", IIf(results.Item("GAL").ToString.Length >= 4, results.Item("GAL").ToString, "TP_" & results.Item("startnummer").ToString)) 'strip player_start_nummer

                ' The three relation strings are never empty after their Replace calls. With
                ' noRelations False, every competitor therefore gets organization, event and
                ' participant links.
                If noRelations = False Then
                    If Not orgrel = "" Or Not event1 = "" Or Not participant = "" Then
                        cmppl = Replace(cmppl, "|RELATIONSHIPS|", "," & quote & "relationships" & quote & ":{")
                    Else
                        cmppl = Replace(cmppl, "|RELATIONSHIPS|", "")
                    End If

                    If Not orgrel = "" Then
                        cmppl = Replace(cmppl, "|REL1|", orgrel)
                    Else
                        cmppl = Replace(cmppl, "|REL1|", "")
                    End If

                    If Not event1 = "" Then
                        addrelationseparator = IIf(Not orgrel = "", ",", "")
                        cmppl = Replace(cmppl, "|REL2|", addrelationseparator & event1)
                    Else
                        cmppl = Replace(cmppl, "|REL2|", "")
                    End If

                    If Not participant = "" Then
                        addrelationseparator = IIf(Not orgrel = "" Or Not event1 = "", ",", "")
                        cmppl = Replace(cmppl, "|REL3|", addrelationseparator & participant)
                    Else
                        cmppl = Replace(cmppl, "|REL3|", "")
                    End If
                Else
                    orgrel = ""
                    event1 = ""
                    participant = ""

                    cmppl = Replace(cmppl, "|RELATIONSHIPS|", "")
                    cmppl = Replace(cmppl, "|REL1|", "")
                    cmppl = Replace(cmppl, "|REL2|", "")
                    cmppl = Replace(cmppl, "|REL3|", "")
                End If

                ' With relations, |RELCLOSE| closes the relationships object and the template's
                ' last "}" closes the resource. Without them, only that last "}" follows the
                ' attributes.
                If Not orgrel = "" Or Not event1 = "" Or Not participant = "" Then
                    cmppl = Replace(cmppl, "|RELCLOSE|", "}")
                    datahold = datahold & cmppl
                Else
                    cmppl = Replace(cmppl, "|RELCLOSE|", "")
                    datahold = datahold & cmppl
                End If
                firstrecord = False
                ' Closes this row's seeding reader before the next row can open a new one.
                If resultsteam IsNot Nothing Then resultsteam.Close()
            Loop
            results.Close()
            ' With nodataheader True the caller supplies the surrounding array, so nothing is
            ' closed here.
            If nodataheader = False Then datahold = datahold & dataheaderend

            ' Replaces every doubled comma in the whole text, including any inside attribute
            ' values, not only between resources.
            WTProtocol_Competitors = Replace(datahold, ",,", ",")
        Catch EX As Exception
            datahold = datahold & "ERROR in Competitor: " & EX.Message
            WTProtocol_Competitors = ""
            Exit Function
        End Try
    End Function

    'Participant data obsolete as of 2023-12-15, top 1 added
    Public Function WTProtocol_Participants(Addinfo As String,
                                   Optional Filters As List(Of String) = Nothing,
                                   Optional includes As List(Of String) = Nothing,
                                   Optional nodataheader As Boolean = False)

        ' Returns participant resources, either athletes from toernooideelnemers or coaches from
        ' foto_officials. Addinfo is a GAL, a "TP_" start number or, for coaches, a GOL. The role
        ' is inferred from which table holds Addinfo, and a role filter overrides it. The role
        ' detection and Filters.Count run before the Try, so exceptions there reach the caller.
        Dim sql As String = ""
        Dim results As OleDb.OleDbDataReader
        Dim resultsorg As OleDb.OleDbDataReader
        Dim orgrel As String = ""
        Dim participant As String = ""
        Dim storedtype As String = ""

        Dim quote = """"
        Dim dataheaderend As String = "]}"
        Dim dataheadernoresult As String = "{" & quote & "data" & quote & ":["
        Dim datahold As String = ""
        Dim firstrecord As Boolean = True


        If nodataheader = False Then datahold = dataheadernoresult

        WTProtocol_Participants = ""
        ' Both lookups run, and a match in foto_officials overrides an athlete match. Addinfo
        ' without "-" is parsed as a start number in the first lookup, so that part must be
        ' numeric after its first three characters.
        If Not Addinfo = "" Then
            If InStr(Addinfo, "-") > 0 Then
                sql = "select * from toernooideelnemers where GAL='" & Replace(Addinfo, "'", "''") & "'"  'ofwel gal ofwel startnummer
            Else
                sql = "select * from toernooideelnemers where startnummer=" & CLng(Addinfo.Substring(3))  'ofwel gal ofwel startnummer
            End If
            results = New OleDb.OleDbCommand(sql, cn).ExecuteReader()
            If results.HasRows Then
                storedtype = "ATHLETE"
            End If
            results.Close()

            sql = "select * from foto_officials where GOL='" & Replace(Addinfo, "'", "''") & "'"  'ofwel gal ofwel startnummer
            results = New OleDb.OleDbCommand(sql, cn).ExecuteReader()
            If results.HasRows Then
                storedtype = "COACH"
            End If
            results.Close()
        Else
            storedtype = ""
        End If


        If Not Filters.Count = 0 Then
            For Each afilter In Filters
                Dim filterparams() As String
                ' This parsing neither lowercases nor strips %5b and %5d. The key must be exactly
                ' "role", and only the values "ATHLETE" and "COACH" select a branch. Any other
                ' value selects neither branch and yields an empty data array.
                filterparams = Split(Replace(Replace(Replace(afilter, "]", ""), "[", ""), "filter", ""), "=")
                If filterparams(0) = "role" Then
                    storedtype = filterparams(1)
                End If
            Next
        End If

        Try
            ' An empty storedtype, as with an empty Addinfo, takes this athlete branch.
            If storedtype = "ATHLETE" Or storedtype = "" Then
                ' TOP 1 returns at most one athlete, even when Addinfo is empty.
                sql = "select top 1 startnummer,naam_in_Toernooi,toernooideelnemers.naam as lastname,roepnaam,geboortedatum,geslacht,GAL,landnaam,afkorting from ((toernooideelnemers left join verenigingen on verenigingen.verenigingsnummer=toernooideelnemers.verenigingsnummer) left join landen on landen.landcode=verenigingen.landcode) "
                If InStr(Addinfo, "-") > 0 Then
                    sql = sql & "where GAL='" & Replace(Addinfo, "'", "''") & "'"  'ofwel gal ofwel startnummer
                ElseIf Not Addinfo = "" Then
                    sql = sql & "where startnummer=" & CLng(Addinfo.Substring(3))
                End If
                results = New OleDb.OleDbCommand(sql, cn).ExecuteReader()
                Dim participantjson As New JSON_Participant
                Do Until results.Read = False
                    If Not firstrecord Then datahold = datahold & ","

                    Dim jsoncodedata As String = "{" & quote & "type" & quote & ":" & quote & "participants" & quote & "," & quote &
                            "id" & quote & ":" & quote & "|ID|" & quote & "," & quote & "attributes" & quote & ":|JSONDATA||RELATIONSHIPS||REL1||RELCLOSE|}"
                    Dim orgguid As String = quote & "organization" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "organizations" & quote & "," & quote & "id" & quote & ":" & quote & "|ID|" & quote & "}}"

                    participant = ""

                    participantjson.licenseNumber = results.Item("GAL")
                    participantjson.givenName = results.Item("roepnaam")
                    participantjson.familyName = results.Item("lastname")
                    participantjson.passportGivenName = results.Item("roepnaam")
                    participantjson.passportFamilyName = results.Item("lastname")
                    participantjson.preferredGivenName = results.Item("roepnaam")
                    participantjson.preferredFamilyName = results.Item("lastname")
                    participantjson.printName = results.Item("lastname")
                    participantjson.printInitialName = results.Item("roepnaam")
                    participantjson.tvName = results.Item("naam_in_toernooi")
                    ' Same initial-name and scoreboard-name rules as WTProtocol_Competitors:
                    ' initial, dot, space and last name, cut to 12 characters.
                    participantjson.tvInitialName = Left(UCase(Left(results.Item("roepnaam"), 1)) & "." & Space(1) & results.Item("Lastname"), 12)
                    participantjson.scoreboardName = results.Item("lastname") & Space(1) & UCase(Left(results.Item("roepnaam"), 1)) & "."

                    ' geslacht 0 is MALE and any other value is FEMALE. A missing birth date is
                    ' sent as "1900-01-01".
                    participantjson.gender = IIf(results.Item("geslacht") = 0, "MALE", "FEMALE")
                    If Not IsDBNull(results.Item("geboortedatum")) Then
                        participantjson.birthDate = Format(results.Item("geboortedatum"), "yyyy-MM-dd")
                    Else
                        participantjson.birthDate = "1900-01-01"
                    End If
                    participantjson.mainRole = "ATHLETE"
                    participantjson.country = results.Item("afkorting")

                    ' Here the whole {"participant": {...}} wrapper, in indented form, becomes the
                    ' attributes value, without the regex stripping used for competitors and
                    ' events.
                    participant = Replace(jsoncodedata, "|JSONDATA|", Newtonsoft.Json.JsonConvert.SerializeObject(New With {.participant = participantjson}, Formatting.Indented))

                    participant = Replace(participant, "|ID|", IIf(results.Item("GAL").ToString.Length >= 4, results.Item("GAL").ToString, "TP_" & results.Item("startnummer").ToString)) 'strip player_start_nummer

                    ' The organization reader is opened per row on the first toernooitkw row.
                    ' Because orgguid contains only |ID|, the relation carries GUID_Toernooi and
                    ' not the country read here.
                    sql = "Select afkorting from toernooitkw left join landen on landen.landcode=toernooitkw.land"

                    resultsorg = New OleDb.OleDbCommand(sql, cn).ExecuteReader
                    resultsorg.Read()

                    orgrel = Replace(orgguid, "|ORGNAME|", Organisator)
                    orgrel = Replace(orgrel, "|ORGCOUNTRY|", resultsorg.Item("afkorting").ToString)
                    orgrel = Replace(orgrel, "|ID|", GUID_Toernooi)


                    ' orgrel cannot be empty after its Replace calls, so each participant carries
                    ' a relationships object holding the organization link.
                    If Not orgrel = "" Then
                        participant = Replace(participant, "|RELATIONSHIPS|", "," & quote & "relationships" & quote & ":{")
                    Else
                        participant = Replace(participant, "|RELATIONSHIPS|", "")
                    End If

                    If Not orgrel = "" Then
                        participant = Replace(participant, "|REL1|", orgrel)
                    Else
                        participant = Replace(participant, "|REL1|", "")
                    End If

                    If Not orgrel = "" Then
                        participant = Replace(participant, "|RELCLOSE|", "}")
                        datahold = datahold & participant
                    Else
                        participant = Replace(participant, "|RELCLOSE|", "")
                        datahold = datahold & participant
                    End If

                    resultsorg.Close()
                    firstrecord = False
                Loop
                results.Close()


            ElseIf storedtype = "COACH" Or storedtype = "" Then
                'coaches:
                sql = "select id, officialnaam, GOL,landnaam,afkorting from ((foto_officials left join verenigingen on verenigingen.verenigingsnummer=foto_officials.verenigingsnummer) left join landen on landen.landcode=verenigingen.landcode) where functie=14 "
                ' With Addinfo, a single official is selected by GOL. Without it, all officials
                ' with this functie are returned.
                If Not Addinfo = "" Then
                    sql = sql & "and GOL='" & Replace(Addinfo, "'", "''") & "'"  'ofwel gal ofwel startnummer
                End If

                results = New OleDb.OleDbCommand(sql, cn).ExecuteReader()

                Dim jsoncodedata As String = "{" & quote & "type" & quote & ":" & quote & "participants" & quote & "," & quote &
                        "id" & quote & ":" & quote & "|ID|" & quote & "," & quote & "attributes" & quote & ":|JSONDATA||RELATIONSHIPS||REL1||RELCLOSE|}"
                Dim orgguid As String = quote & "organization" & quote & ":{" & quote & "data" & quote & ":{" & quote & "type" & quote & ":" & quote & "organizations" & quote & "," & quote & "id" & quote & ":" & quote & "|ID|" & quote & "}}"
                Dim officialjson As New JSON_Participant
                Do Until results.Read = False
                    participant = ""
                    If Not firstrecord Then datahold = datahold & ","

                    officialjson.licenseNumber = results.Item("GOL")
                    officialjson.givenName = results.Item("officialnaam")
                    officialjson.familyName = results.Item("officialnaam")
                    officialjson.passportGivenName = results.Item("officialnaam")
                    officialjson.passportFamilyName = results.Item("officialnaam")
                    officialjson.preferredGivenName = results.Item("officialnaam")
                    officialjson.preferredFamilyName = results.Item("officialnaam")
                    officialjson.tvName = results.Item("officialnaam")
                    officialjson.tvInitialName = results.Item("officialnaam")
                    officialjson.scoreboardName = results.Item("officialnaam")

                    ' Coaches get gender "M", birth date "1900-01-01" and role COACH, and every
                    ' name field is the single officialnaam.
                    officialjson.gender = "M"
                    officialjson.birthDate = "1900-01-01"
                    officialjson.mainRole = "COACH"
                    officialjson.country = results.Item("afkorting")

                    participant = Replace(jsoncodedata, "|JSONDATA|", Newtonsoft.Json.JsonConvert.SerializeObject(New With {.participant = officialjson}, Formatting.Indented))

                    ' Coach ids are the GOL as stored, with no TP_ fallback.
                    participant = Replace(participant, "|ID|", results.Item("GOL")) 'strip player_start_nummer

                    sql = "Select afkorting from toernooitkw left join landen on landen.landcode=toernooitkw.land"

                    resultsorg = New OleDb.OleDbCommand(sql, cn).ExecuteReader
                    resultsorg.Read()

                    orgrel = Replace(orgguid, "|ORGNAME|", Organisator)
                    orgrel = Replace(orgrel, "|ORGCOUNTRY|", resultsorg.Item("afkorting").ToString)
                    orgrel = Replace(orgrel, "|ID|", GUID_Toernooi)


                    If Not orgrel = "" Then
                        participant = Replace(participant, "|RELATIONSHIPS|", "," & quote & "relationships" & quote & ":{")
                    Else
                        participant = Replace(participant, "|RELATIONSHIPS|", "")
                    End If

                    If Not orgrel = "" Then
                        participant = Replace(participant, "|REL1|", orgrel)
                    Else
                        participant = Replace(participant, "|REL1|", "")
                    End If

                    If Not orgrel = "" Then
                        participant = Replace(participant, "|RELCLOSE|", "}")
                        datahold = datahold & participant
                    Else
                        participant = Replace(participant, "|RELCLOSE|", "")
                        datahold = datahold & participant
                    End If
                    resultsorg.Close()
                    firstrecord = False
                Loop

                results.Close()

            End If

            If nodataheader = False Then datahold = datahold & dataheaderend
            ' Both branches append rows to the same datahold, and with nodataheader False it is
            ' wrapped as {"data":[...]}.
            WTProtocol_Participants = datahold 'hier moeten de participants geretourneerd worden voor opgegeven competitor
            'deelnemers dat moeten zijn de teamleden = coaches met leeftijdcategorie en verder de referees enzo, geen deelnemers met gal=addinfo
            '==============================================================
        Catch
            ' Any exception inside the Try returns an empty string with no message or log entry.
            WTProtocol_Participants = ""
            Exit Function
        End Try
    End Function

    'wtEvents
    'Events are now classified according to gender and age category --> poule_indeling in Taekwondo
    '
    Public Function WTProtocol_Events(Addinfo As String,
                                   Optional Filters As List(Of String) = Nothing,
                                   Optional includes As List(Of String) = Nothing,
                                    Optional nodataheader As Boolean = False,
                                      Optional noRelations As Boolean = False,
                                      Optional UseAsInclude As Boolean = False) As String

        ' Returns event resources, one per poule of an active age category, or only the poule
        ' whose GUID_poule equals Addinfo. Each event's id is GUID_poule. Its name is built from
        ' gender, age category and the last word of the poule name, and it links to medal winners
        ' by that name. Includes naming medalwinners add an included array filled by
        ' WTProtocol_MedalWinners. No rows gives "204 No Content", and an exception gives an empty
        ' string.
        Dim sql As String = ""
        Dim results As OleDb.OleDbDataReader
        Dim resource As String = ""
        Dim participant As String = ""
        Dim medalrel As String = ""

        Dim event1 As String = ""
        Dim event1rel As String = ""
        Dim addrelationseparator As String = ","

        Dim quote = """"

        Dim firstrecord As Boolean = True

        WTProtocol_Events = ""
        Try

            ' wt_toernooitype from the first toernooitkw row sets the discipline of every event.
            sql = "Select wt_toernooitype from toernooitkw"
            results = New OleDb.OleDbCommand(sql, cn).ExecuteReader()
            results.Read()
            Dim tktyp As Integer = results.Item("wt_toernooitype")
            results.Close()

            'Events are now classified according to gender and age category --> poule_indeling
            sql = "Select lc.omschrijving,pi.geslacht,pi.naam,GUID_poule,measurement from leeftijdcategorien lc left join poule_indeling pi on pi.leeftijdcategorie+1=lc.id where actief=true "
            ' Without Addinfo, every poule of every active age category is listed. An age category
            ' without poules still yields one row, with null poule columns.
            If Not Addinfo = "" Then
                sql = sql & " and GUID_poule='" & Replace(Addinfo, "'", "''") & "' "
            End If

            sql = sql & "order by lc.id,pi.pouledln asc"

            results = New OleDb.OleDbCommand(sql, cn).ExecuteReader

            Dim dataheadernoresult As String = "{" & quote & "data" & quote & ":["
            Dim dataheaderend As String = "]}"
            ' event1 is the output buffer. With nodataheader True it starts empty so the caller
            ' can insert the resources into its own array.
            If nodataheader = False Then event1 = dataheadernoresult

            If Not results.HasRows() Then
                WTProtocol_Events = "204 No Content"
                results.Close()
                Exit Function
            End If


            Do Until results.Read = False

                ' A row without a poule has no geslacht and is skipped, so it gets no comma.
                If firstrecord = False And Not IsDBNull(results.Item("geslacht")) Then event1 = event1 & ","
                resource = ""
                event1rel = ""
                'videoref naar wijst naar de medailles - medalWinners

                'A - Event Level (Individual competition)

                If Not IsDBNull(results.Item("geslacht")) Then

                    '============================================================================================================
                    'Begin Event
                    '============================================================================================================
                    Dim eventdata As String = "{" & quote & "type" & quote & ":" & quote & "events" & quote & "," & quote &
                        "id" & quote & ":" & quote & "|ID|" & quote & "," &
                        quote & "attributes" & quote & ":|JSONDATA|"

                    ' As an include, the resource is closed here, because noRelations True adds no
                    ' text that would close it. Otherwise the closing "}" comes from
                    ' eventrelations.
                    If UseAsInclude = True Then
                        eventdata = eventdata & "}"
                    End If

                    ' eventrelations has no |RELATIONSHIPS| placeholder. It carries its own
                    ' ,"Relationships": prefix, its |RELCLOSE| closes that object, and its last
                    ' "}" closes the event resource.
                    Dim eventrelations As String = "," & quote & "Relationships" & quote & ":{|REL1||REL2||RELCLOSE|}"

                    ' The medalWinners relation holds a data array with one medalwinners
                    ' reference, whose id is the event name, such as "Boys -45kg".
                    Dim MedalGuid As String = quote & "medalWinners" & quote & ":" & dataheadernoresult & "|DATA|" & dataheaderend
                    Dim MedalData As String = "{" & quote & "type" & quote & ":" & quote & "medalwinners" & quote & "," & quote & "id" & quote & ":" & quote & "|ID|" & quote & "}"

                    Dim event2 As New JSON_Event

                    ' -1 shows a warning for every event row and assumes Kyorugi, 0 gives Kyorugi
                    ' and 4 gives Para Kyorugi. Any other value leaves discipline unset.
                    If tktyp = -1 Then
                        MsgBox("Please enter tournament type in de the basic tournament settings. For now 'Taekwondo Kyorugi' is assumed to be correct.", MsgBoxStyle.Critical, "Match-configuration")
                        event2.discipline = "Taekwondo Kyorugi"
                    ElseIf tktyp = 0 Then
                        event2.discipline = "Taekwondo Kyorugi"
                    ElseIf tktyp = 4 Then
                        event2.discipline = "Para Taekwondo Kyorugi"
                    End If

                    event2.division = results.Item("omschrijving")
                    event2.gender = IIf(results.Item("geslacht") = 0, "MALE", "FEMALE")

                    Dim unitofmeas As String = ""
                    ' Measurement 0 appends "kg" and 1 appends "cm". Any other value adds no unit.
                    If results.Item("Measurement") = 0 Then
                        unitofmeas = "kg"
                    ElseIf results.Item("Measurement") = 1 Then
                        unitofmeas = "cm"
                    End If


                    ' Takes the text after the last space of the poule name and adds the unit.
                    ' "Cadets M -45" gives "-45kg", and a name without a space is used whole.
                    Dim stripweight As String = Mid(results.Item("Naam").ToString, InStrRev(results.Item("Naam").ToString, " ") + 1) & unitofmeas 'haalt gewicht klasse uit volledige klassenaam
                    ' Children, Kids and Cadets use Boys or Girls, Juniors and Seniors use Men or
                    ' Women, and geslacht 0 picks the first word. Other age category descriptions
                    ' set no name.
                    If results.Item("omschrijving") = "Children" Then
                        event2.name = IIf(results.Item("geslacht") = 0, "Boys ", "Girls ") & stripweight
                    ElseIf results.Item("omschrijving").contains("Kids") Then
                        event2.name = IIf(results.Item("geslacht") = 0, "Boys ", "Girls ") & stripweight
                    ElseIf results.Item("omschrijving") = "Cadets" Then
                        event2.name = IIf(results.Item("geslacht") = 0, "Boys ", "Girls ") & stripweight  'Verwarrend: boys, girls is gender, niet the positions
                    ElseIf results.Item("omschrijving") = "Juniors" Then
                        event2.name = IIf(results.Item("geslacht") = 0, "Men ", "Women ") & stripweight 'Verwarrend: men, women is geslacht, niet the positions
                    ElseIf results.Item("omschrijving") = "Seniors" Then
                        event2.name = IIf(results.Item("geslacht") = 0, "Men ", "Women ") & stripweight     'Verwarrend: men, women is geslacht, niet the positions
                    End If

                    ' The weight category is the name's first letter, a space and the weight, so
                    ' "Girls -49kg" gives "G -49kg".
                    event2.weightCategory = Left(event2.name, 1) & Space(1) & stripweight
                    event2.sportClass = Nothing '= power, deviser, pattern 
                    event2.category = Nothing

                    event2.role = "ATHLETE"
                    '============================================================================================================

                    Dim tmpstr As String = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.[event] = event2}, Formatting.None)
                    ' Same wrapper stripping as for competitors: {"event":{...}} becomes the inner
                    ' object used as the attributes value.
                    tmpstr = Text.RegularExpressions.Regex.Match(tmpstr, "\{.*?\:(.*})\}").Groups(1).Value

                    resource = Replace(eventdata, "|JSONDATA|", tmpstr)
                    resource = Replace(resource, "|ID|", results.Item("GUID_Poule")) 'strip player_start_nummer

                    If noRelations = False Then


                        medalrel = MedalGuid
                        medalrel = Replace(medalrel, "|DATA|", MedalData) 'strip player_start_nummer
                        ' The medal winners id is the event name, the prefix of the ids
                        ' WTProtocol_MedalWinners builds from its Addinfo.
                        medalrel = Replace(medalrel, "|ID|", event2.name) 'strip player_start_nummer


                        'verwijzingen
                        participant = "" ' nog in te vullen, voorlopig niet van belang
                        ' medalrel is never empty here, so this branch runs for every event, and
                        ' the relationships object holds only the medal winners link.
                        If Not medalrel = "" Or Not participant = "" Then
                            event1rel = Replace(eventrelations, "|RELATIONSHIPS|", "," & quote & "relationships" & quote & ":{")
                            If Not medalrel = "" Then
                                event1rel = Replace(event1rel, "|REL1|", medalrel)
                            Else
                                event1rel = Replace(event1rel, "|REL1|", "")
                            End If
                            If Not participant = "" Then
                                addrelationseparator = IIf(Not medalrel = "", ",", "")
                                event1rel = Replace(event1rel, "|REL2|", addrelationseparator & participant)
                            Else
                                event1rel = Replace(event1rel, "|REL2|", "")
                            End If
                            If Not medalrel = "" Or Not participant = "" Then
                                event1rel = Replace(event1rel, "|RELCLOSE|", "}")
                            End If
                        Else
                            event1rel = Replace(event1rel, "|REL1|", "")
                            event1rel = Replace(event1rel, "|REL2|", "")
                            event1rel = Replace(event1rel, "|RELATIONSHIPS|", "")
                            event1rel = Replace(event1rel, "|RELCLOSE|", "")
                        End If

                        event1 = event1 & resource
                        event1 = event1 & event1rel

                    Else
                        event1rel = Replace(event1rel, "|REL1|", "")
                        event1rel = Replace(event1rel, "|REL2|", "")
                        event1rel = Replace(event1rel, "|RELATIONSHIPS|", "")
                        event1rel = Replace(event1rel, "|RELCLOSE|", "")
                        event1 = event1 & resource
                        event1 = event1 & event1rel
                    End If

                End If

                ' firstrecord is cleared only by rows that produced a resource, matching the comma
                ' rule at the top of the loop.
                If Not IsDBNull(results.Item("geslacht")) Then firstrecord = False
            Loop
            results.Close()
            '============================================================================================================
            '============================================================================================================

            '============================================================================================================
            'Begin Medalwinners
            '============================================================================================================

            If Not IsNothing(includes) Then
                If Not includes.Count = 0 Then

                    ' The data array is closed before "included". dataheaderend at the end closes
                    ' "included" and the document.
                    event1 = event1 & "]," & quote & "included" & quote & ":["
                    Dim fllcnt As Integer = 0

                    ' The included pass reruns the same events query, so its rows line up with the
                    ' data array.
                    results = New OleDb.OleDbCommand(sql, cn).ExecuteReader
                    Do Until results.Read = False
                        Dim retrieved As Integer = 0
                        ' fllcnt counts medal winner groups written so far, so a comma separates
                        ' groups and rows that produced nothing add no comma.
                        If fllcnt > 0 And Not IsDBNull(results.Item("geslacht")) Then
                            event1 = event1 & ","
                        End If
                        For Each include In includes
                            If InStr(LCase(include), "medalwinners") > 0 And Not IsDBNull(results.Item("geslacht")) Then
                                Dim eventid As String = ""
                                ' eventid follows the Children, Cadets, Juniors and Seniors naming
                                ' of the data pass, always with the "kg" suffix. Other age
                                ' category descriptions leave it empty.
                                Dim tmpstr As String = Mid(results.Item("Naam").ToString, InStrRev(results.Item("Naam").ToString, " ") + 1) & "kg" 'haalt gewicht klasse uit volledige klassenaam
                                If results.Item("omschrijving") = "Children" Then
                                    eventid = IIf(results.Item("geslacht") = 0, "Boys ", "Girls ") & tmpstr
                                ElseIf results.Item("omschrijving") = "Cadets" Then
                                    eventid = IIf(results.Item("geslacht") = 0, "Boys ", "Girls ") & tmpstr  'Verwarrend: boys, girls is gender, niet the positions
                                ElseIf results.Item("omschrijving") = "Juniors" Then
                                    eventid = IIf(results.Item("geslacht") = 0, "Men ", "Women ") & tmpstr  'Verwarrend: men, women is geslacht, niet the positions
                                ElseIf results.Item("omschrijving") = "Seniors" Then
                                    eventid = IIf(results.Item("geslacht") = 0, "Men ", "Women ") & tmpstr 'Verwarrend: men, women is geslacht, niet the positions
                                End If
                                ' Each event contributes four medal winner resources, written
                                ' without the data wrapper and without relationships.
                                event1 = event1 & WTProtocol_MedalWinners(eventid, Nothing, Nothing, True, True)

                                retrieved = retrieved + 1
                            End If
                            '============================================================================================================
                            '============================================================================================================
                        Next
                        fllcnt = fllcnt + retrieved
                    Loop
                    results.Close()

                End If

            End If
            ' With nodataheader False, this "]}" closes the included array and the document when
            ' includes ran, and the data array and the document otherwise.
            If nodataheader = False Then event1 = event1 & dataheaderend
            WTProtocol_Events = event1

        Catch
            ' Any exception returns an empty string with no message or log entry.
            WTProtocol_Events = ""
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Returns match configuration resources for the round configuration whose general, semifinal
    ''' or final GUID appears in Addinfo, given as "&lt;match code&gt;_&lt;guid&gt;". Rounds and
    ''' round time follow the stage of the matched GUID. Score thresholds come from the match's
    ''' weight class and the scoring system set for its court. Missing configuration values show a
    ''' message box and return an empty string, and exceptions are shown, logged and also return an
    ''' empty string.
    ''' </summary>
    Public Function WTProtocol_MatchConfiguration(Addinfo As String,
                               Optional Filters As List(Of String) = Nothing,
                               Optional includes As List(Of String) = Nothing,
                               Optional nodataheader As Boolean = False,
                               Optional norelations As Boolean = False) As String

        Dim sql As String = ""
        Dim results As OleDb.OleDbDataReader
        Dim resource As String = ""
        Dim participant As String = ""
        Dim reference As String = ""

        Dim event1 As String = ""
        Dim event1rel As String = ""
        Dim addrelationseparator As String = ","
        Dim filtersql As String = ""

        Dim quote = """"

        Dim firstrecord As Boolean = True

        Dim partijinfo As String = ""

        Dim stage As Integer = 0


        WTProtocol_MatchConfiguration = ""
        Try
            ' Only round configurations of active age categories are listed, in lft.id order.
            sql = "Select lft.lftcat,lft.rondes,lft.tijd,lft.pauze,lft.blessure,lft.GDPenabled,lft.tijdGDP,lft.PTG,UsePTG_SFF,lft.rondesfinale,lft.tijdfinale,lft.rondeshalvefinale,lft.tijdhalvefinale,lft.rules,GUID_lftklasserondes,GUID_lftklasserondesHF,GUID_lftklasserondesF  from lftcatklasserondes lft left join leeftijdcategorien lc on lft.lftcat=lc.id where actief=true "
            If Not Addinfo = "" Then
                ' Addinfo arrives as "<match code>_<guid>", e.g. "B07_G" gives partijinfo "B07"
                ' and Addinfo "G". Without an underscore loc is 0, Substring(0, -1) throws, and
                ' the catch below handles it.
                Dim loc As Integer = InStr(Addinfo, "_")
                partijinfo = Addinfo.Substring(0, loc - 1)
                Addinfo = Addinfo.Substring(loc)
                sql = sql & " and (GUID_lftklasserondes='" & Replace(Addinfo, "'", "''") & "' or GUID_lftklasserondesHF='" & Replace(Addinfo, "'", "''") & "' or GUID_lftklasserondesF='" & Replace(Addinfo, "'", "''") & "')"
            End If

            sql = sql & " order by lft.id asc"
            results = New OleDb.OleDbCommand(sql, cn).ExecuteReader

            Dim dataheadernoresult As String = "{" & quote & "data" & quote & ":["
            Dim dataheaderend As String = "]}"
            If nodataheader = False Then event1 = dataheadernoresult
            ' filtersql ties the weight-class lookup to the date chosen in
            ' WS_Main_public.cmbDatum, not to a day number from the match request.
            filtersql = " and speeldatum=#" & ConvertDate(WS_Main_public.cmbDatum.Text) & "#"
            Do Until results.Read = False
                If firstrecord = False Then event1 = event1 & ","
                ' The GUID column that matched decides the stage: 1 general, 2 semifinal, 3 final.
                ' If one GUID sits in several columns, the later check wins. stage is not reset
                ' between rows.
                If Addinfo = results.Item("GUID_lftklasserondes") Then stage = 1
                If Addinfo = results.Item("GUID_lftklasserondesHF") Then stage = 2
                If Addinfo = results.Item("GUID_lftklasserondesF") Then stage = 3
                'A - Event Level (Individual competition)
                resource = ""
                event1rel = ""

                '============================================================================================================
                'Begin Event
                '============================================================================================================
                Dim eventdata As String = "{" & quote & "type" & quote & ":" & quote & "match-configurations" & quote & "," & quote &
                    "id" & quote & ":" & quote & "|ID|" & quote & "," &
                    quote & "attributes" & quote & ":|JSONDATA|"

                Dim eventrelations As String = "," & quote & "relationships" & quote & ":{|REL1||REL2||RELCLOSE|}"

                Dim matchconfig As New JSON_MatchConfiguration
                'verplichte attributes
                If IsDBNull(results.Item("rondes")) Or IsDBNull(results.Item("tijd")) Then
                    MsgBox("Invalid match configuration. Rounds and/or times are missing or invalid. Please check!", MsgBoxStyle.Critical)
                    Return ""
                End If

                If IsDBNull(results.Item("rondeshalvefinale")) Or IsDBNull(results.Item("tijdhalvefinale")) Then
                    MsgBox("Invalid match configuration for semi finals. Rounds and/or times are missing or invalid. Please check!", MsgBoxStyle.Critical)
                    Return ""
                End If
                If IsDBNull(results.Item("rondesfinale")) Or IsDBNull(results.Item("tijdfinale")) Then
                    MsgBox("Invalid match configuration for finals. Rounds and/or times are missing or invalid. Please check!", MsgBoxStyle.Critical)
                    Return ""
                End If
                If IsDBNull(results.Item("pauze")) Or IsDBNull(results.Item("blessure")) Then
                    MsgBox("Invalid match configuration for break and/or injury times. Please check!", MsgBoxStyle.Critical)
                    Return ""
                End If

                ' A null rules value counts as 0. rules 0 gives CONVENTIONAL, and any other value
                ' gives BESTOF3.
                Dim rules As Integer = IIf(IsDBNull(results.Item("rules")), 0, results.Item("rules"))

                matchconfig.rules = IIf(rules = 0, "CONVENTIONAL", "BESTOF3")

                ' stage stays 0 when Addinfo is empty, and then rounds and round time are not set
                ' at all.
                If stage = 1 Then
                    matchconfig.rounds = results.Item("rondes")
                    matchconfig.timing.round = maakrondetijd(results.Item("tijd"))
                ElseIf stage = 2 Then
                    matchconfig.rounds = results.Item("rondeshalvefinale")
                    matchconfig.timing.round = maakrondetijd(results.Item("tijdhalvefinale"))
                ElseIf stage = 3 Then
                    matchconfig.rounds = results.Item("rondesfinale")
                    matchconfig.timing.round = maakrondetijd(results.Item("tijdfinale"))
                End If

                matchconfig.timing.rest = maakrondetijd(results.Item("pauze"))
                matchconfig.timing.injury = maakrondetijd(results.Item("blessure"))

                'opzoeken max weektDaedo per weightclass en aanpassen thresholds.
                'aanpassing zonder uitzondering Daedo gen1/2 en KP&P
                Dim partijcodestr As String = maak_partijcode(partijinfo)
                ' Finds the weight-class threshold columns for the match by the maak_partijcode
                ' form of partijinfo and the selected date. Only the first row is used.
                sql = "Select Daedovest,daedohead,daedobody,Daedovest2,daedohead2,daedobody2,KPPVest,KPPBody,KPPHead from ((toernooiindex TI left join poule_indeling PI on TI.dln=PI.pouledln) left join speelklasse SP on SP.speelklasseID=PI.gewichtsklasse) where speeltijd='" & Replace(partijcodestr, "'", "''") & "' " & filtersql
                Dim speelklassedata As OleDb.OleDbDataReader

                speelklassedata = New OleDb.OleDbCommand(sql, cn).ExecuteReader

                Dim mat As String
                mat = partijinfo
                ' A letter at the start becomes a digit by subtracting 16 from its character code,
                ' so "A" becomes "1" and "B07" becomes "207". Codes starting with a digit sort
                ' below "A" and are kept.
                If mat.Substring(0, 1) >= "A" Then mat = Chr(Asc(mat.Substring(0, 1)) - 16) & mat.Substring(1)

                ' The baan number is the code without its last two characters, or without its last
                ' four when partijinfo holds a ".". Both "207" and "207.1" give baan 2.
                If InStr(partijinfo, ".") = 0 Then
                    sql = "Select EBP,DaedoGEN from banen where baan=" & CLng(mat.Substring(0, mat.Length - 2))
                Else
                    sql = "Select EBP,DaedoGEN from banen where baan=" & CLng(mat.Substring(0, mat.Length - 4))
                End If

                Dim banendata As OleDb.OleDbDataReader
                banendata = New OleDb.OleDbCommand(sql, cn).ExecuteReader

                sql = "Select * from toernooitkw"

                Dim tkwdata As OleDb.OleDbDataReader
                tkwdata = New OleDb.OleDbCommand(sql, cn).ExecuteReader

                ' Each of the three readers is read once and used as a single row. A missing row
                ' makes the first Item access throw into the catch.
                speelklassedata.Read()
                banendata.Read()
                tkwdata.Read()

                'Daedo weight class gebaseerd op daedo.gen, KPP-weightclass gebaseerd op actuele gewichtklasse
                If banendata.Item("EBP") = 3 And (tkwdata.Item("Daedoconnection") = True And tkwdata.Item("PSSWTProtocolDaedo")) = True Then
                    'Match configuration voor Daedo-weightclasses niet altijd default waardes
                    If banendata.Item("Daedogen") = 1 Then
                        ' With EBP 3 and both Daedo flags on, DaedoGEN picks the columns: 1 uses
                        ' Daedobody and Daedohead, 2 uses the columns ending in 2. A null body
                        ' value stops with a message, and a null head value falls back to 5.
                        If IsDBNull(speelklassedata.Item("Daedobody")) Then
                            MsgBox("Invalid Daedo GEN1 configuration in weightclasses. Please check and correct!", MsgBoxStyle.Critical)
                            Return ""
                        End If
                        If Not IsDBNull(speelklassedata.Item("Daedobody")) Then
                            matchconfig.thresholds.body = speelklassedata.Item("Daedobody")
                        Else
                            matchconfig.thresholds.body = 0
                        End If
                        If Not IsDBNull(speelklassedata.Item("Daedohead")) Then
                            matchconfig.thresholds.head = speelklassedata.Item("Daedohead")
                        Else
                            matchconfig.thresholds.head = 5
                        End If
                    ElseIf banendata.Item("DaedoGEN") = 2 Then
                        If IsDBNull(speelklassedata.Item("Daedobody2")) Then
                            MsgBox("Invalid Daedo GEN2 configuration in weightclasses. Please check and correct!", MsgBoxStyle.Critical)
                            Return ""
                        End If
                        If Not IsDBNull(speelklassedata.Item("Daedobody2")) Then
                            matchconfig.thresholds.body = speelklassedata.Item("Daedobody2")
                        Else
                            matchconfig.thresholds.body = 0
                        End If
                        If Not IsDBNull(speelklassedata.Item("Daedohead2")) Then
                            matchconfig.thresholds.head = speelklassedata.Item("Daedohead2")
                        Else
                            matchconfig.thresholds.head = 5
                        End If
                    End If

                ElseIf banendata.Item("EBP") = 5 And (tkwdata.Item("KPPconnection") And tkwdata.Item("PSSWTProtocolKPP") = True) Then
                    ' With EBP 5 and both KPP flags on, the KPP columns are used, and a null
                    ' KPPHead falls back to 1. Any other EBP leaves the thresholds as
                    ' JSON_MatchConfiguration sets them.
                    If IsDBNull(speelklassedata.Item("KPPbody")) Then
                        MsgBox("Invalid KP&P configuration in weightclasses. Please check and correct!", MsgBoxStyle.Critical)
                        Return ""
                    End If
                    If Not IsDBNull(speelklassedata.Item("KPPbody")) Then
                        matchconfig.thresholds.body = speelklassedata.Item("KPPbody")
                    Else
                        matchconfig.thresholds.body = 10
                    End If
                    If Not IsDBNull(speelklassedata.Item("KPPHead")) Then
                        matchconfig.thresholds.head = speelklassedata.Item("KPPHead")
                    Else
                        matchconfig.thresholds.head = 1
                    End If
                End If

                ' The same VRQuota from the first toernooitkw row is given to both sides.
                matchconfig.videoReplayQuota.home = tkwdata.Item("VRQuota")
                matchconfig.videoReplayQuota.away = tkwdata.Item("VRQuota")
                If rules = 0 Then
                    ' Golden point settings apply only to conventional rules. BESTOF3 sends it
                    ' disabled with time "00:00".
                    matchconfig.goldenPoint.enabled = results.Item("GDPenabled")
                    matchconfig.goldenPoint.time = maakrondetijd(results.Item("tijdGDP"))
                Else
                    matchconfig.goldenPoint.enabled = False
                    matchconfig.goldenPoint.time = "00:00"
                End If

                'end variation for Pre WTY 2023 / WTY2023
                If Not matchconfig.rules = "BESTOF3" Then
                    ' Stage 1 uses PTG, with null as 0. Stages 2 and 3 use PTG when UsePTG_SFF is
                    ' 1 or null, and 99 when it holds any other value. The BESTOF3 branch applies
                    ' the same stage rule.
                    If stage = 1 Then
                        Dim ptg As Integer = IIf(IsDBNull(results.Item("PTG")), 0, results.Item("PTG"))
                        matchconfig.maxDifference = ptg
                    ElseIf stage = 2 Or stage = 3 Then
                        If Not IsDBNull(results.Item("UsePTG_SFF")) Then
                            If results.Item("UsePTG_SFF") = 1 Then
                                matchconfig.maxDifference = results.Item("PTG")
                            Else
                                matchconfig.maxDifference = 99
                            End If
                        Else
                            matchconfig.maxDifference = results.Item("PTG")
                        End If
                    End If
                Else
                    Dim ptg As Integer = IIf(IsDBNull(results.Item("PTG")), 0, results.Item("PTG"))
                    If stage = 1 Then
                        matchconfig.maxDifference = ptg
                    ElseIf stage = 2 Or stage = 3 Then
                        If Not IsDBNull(results.Item("UsePTG_SFF")) Then
                            If results.Item("UsePTG_SFF") = 1 Then
                                matchconfig.maxDifference = results.Item("PTG")
                            Else
                                matchconfig.maxDifference = 99
                            End If
                        Else
                            matchconfig.maxDifference = results.Item("PTG")
                        End If
                    End If
                End If
                Dim tmpstr As String = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.matchConfiguration = matchconfig}, Formatting.None)
                ' The extra "}" closes the resource, because the relationships text stays empty
                ' while reference and participant are empty.
                tmpstr = Text.RegularExpressions.Regex.Match(tmpstr, "\{.*?\:(.*})\}").Groups(1).Value & "}"

                resource = Replace(eventdata, "|JSONDATA|", tmpstr)
                ' The id is partijinfo, "_" and the GUID of the matched column, which is the same
                ' string WTProtocol_Matches passed in. The included resource therefore carries the
                ' id the match points to.
                If stage = 1 Then
                    resource = Replace(resource, "|ID|", partijinfo & "_" & results.Item("GUID_lftklasserondes")) 'strip player_start_nummer
                ElseIf stage = 2 Then
                    resource = Replace(resource, "|ID|", partijinfo & "_" & results.Item("GUID_lftklasserondesHF")) 'strip player_start_nummer
                ElseIf stage = 3 Then
                    resource = Replace(resource, "|ID|", partijinfo & "_" & results.Item("GUID_lftklasserondesF")) 'strip player_start_nummer
                End If
                'verwijzingen

                reference = "" 'voorlopig nog niet invullen
                participant = "" 'voorlopig nog niet invullen

                If Not reference = "" Or Not participant = "" Then

                    event1rel = Replace(eventrelations, "|RELATIONSHIPS|", "," & quote & "relationships" & quote & ":{")
                    If Not reference = "" Then
                        event1rel = Replace(event1rel, "|REL1|", reference)
                    Else
                        event1rel = Replace(event1rel, "|REL1|", "")
                    End If
                    If Not participant = "" Then
                        addrelationseparator = IIf(Not reference = "", ",", "")
                        event1rel = Replace(event1rel, "|REL2|", addrelationseparator & participant)
                    Else
                        event1rel = Replace(event1rel, "|REL2|", "")
                    End If

                    'ontbrekende verwijzingen toevoegen aan gegevens

                    If Not reference = "" Or Not participant = "" Then
                        event1rel = Replace(event1rel, "|RELCLOSE|", "}")
                    End If
                Else
                    event1rel = Replace(event1rel, "|REL1|", "")
                    event1rel = Replace(event1rel, "|REL2|", "")
                    event1rel = Replace(event1rel, "|RELATIONSHIPS|", "")
                    event1rel = Replace(event1rel, "|RELCLOSE|", "")

                End If

                event1 = event1 & resource
                event1 = event1 & event1rel

                firstrecord = False
                ' The three per-row readers are closed before the next row opens new ones.
                speelklassedata.Close()
                banendata.Close()
                tkwdata.Close()

                '============================================================================================================
            Loop
            results.Close()
            '============================================================================================================
            '============================================================================================================

            If nodataheader = False Then event1 = event1 & dataheaderend
            WTProtocol_MatchConfiguration = event1

        Catch EX As Exception
            ' GetExceptionInfo adds exception type, HRESULT and file line details to the message
            ' box, while the log gets only the message.
            MsgBox(GetExceptionInfo(EX))
            LogError("WT Protocol Match configuration" & vbCrLf & vbCrLf & EX.Message)
            WTProtocol_MatchConfiguration = ""
            Exit Function
        End Try
    End Function

    'refereeassignmentID !
    Public Function WTProtocol_refereeAssignment(Addinfo As String,
                                   Optional Filters As List(Of String) = Nothing,
                                   Optional includes As List(Of String) = Nothing,
                                   Optional nodataheader As Boolean = False,
                                   Optional noRelations As Boolean = True) As String

        ' Always returns an empty string, and no parameter is read.
        WTProtocol_refereeAssignment = ""

    End Function

    ''' <summary>
    ''' Returns four medal winner resources for the event name in Addinfo without reading the
    ''' database: gold, silver and two bronzes. The ids are "&lt;Addinfo&gt;_GOLD",
    ''' "&lt;Addinfo&gt;_SILVER" and "&lt;Addinfo&gt;_BRONZE", the last used by both bronzes. No
    ''' relationships are written, because rel1 and rel2 are always empty.
    ''' </summary>
    Public Function WTProtocol_MedalWinners(Addinfo As String,
                                   Optional Filters As List(Of String) = Nothing,
                                   Optional includes As List(Of String) = Nothing,
                                   Optional nodataheader As Boolean = False,
                                   Optional noRelations As Boolean = False) As String


        Dim rel1 As String = ""
        Dim medalw As String = ""
        Dim resource As String = ""
        Dim resourcerel As String = ""
        Dim addrelationseparator As String = ","
        Dim quote = """"

        Dim firstrecord As Boolean = True

        WTProtocol_MedalWinners = ""
        Try
            Dim dataheader As String = "{" & quote & "data" & quote & ":["
            Dim dataheaderend As String = "]}"


            If nodataheader = False Then medalw = dataheader

            For x As Integer = 1 To 4

                ' firstrecord keeps the comma off the first of the four resources.
                If firstrecord = False Then medalw = medalw & ","
                resource = ""
                resourcerel = ""

                'verplichte attributes
                Dim eventmatchdata As String = "{" & quote & "type" & quote & ":" & quote & "medalWinners" & quote & "," & quote &
                    "id" & quote & ":" & quote & "|ID|" & quote & "," & quote & "attributes" & quote & ":|JSONDATA|"

                Dim medalGUID As String = quote & "medalWinners" & quote & ":" & dataheader & "|DATA|" & dataheaderend
                Dim medalData As String = "{" & quote & "type" & quote & ":" & quote & "medalwinners" & quote & "," & quote & "id" & quote & ":" & quote & "|ID|" & quote & "}"

                Dim eventinmatchrelations As String = "," & quote & "relationships" & quote & ":{|REL1||REL2||RELCLOSE|}"

                Dim medalw1 As New JSON_Medalwinner
                If x = 1 Then
                    medalw1.position = 1
                    medalw1.medalType = "GOLD"
                ElseIf x = 2 Then
                    medalw1.position = 2
                    medalw1.medalType = "SILVER"
                ElseIf x = 3 Then
                    medalw1.position = 3
                    medalw1.medalType = "BRONZE"
                ElseIf x = 4 Then
                    ' The fourth entry repeats position 3 so that two bronze medals are listed,
                    ' and it shares the third entry's id.
                    medalw1.position = 3
                    medalw1.medalType = "BRONZE"
                End If

                Dim tmpstr As String = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.medalWinner = medalw1}, Formatting.None)
                ' The extra "}" closes the medal winner resource, as the relations string below
                ' stays empty.
                tmpstr = Text.RegularExpressions.Regex.Match(tmpstr, "\{.*?\:(.*})\}").Groups(1).Value & "}"
                resource = Replace(eventmatchdata, "|JSONDATA|", tmpstr)
                ' For Addinfo "Boys -45kg" the first id is "Boys -45kg_GOLD", matching the
                ' medalWinners link that WTProtocol_Events writes for that event name.
                resource = Replace(resource, "|ID|", Addinfo & "_" & medalw1.medalType) 'strip player_start_nummer

                If noRelations = False Then
                    rel1 = ""
                    Dim rel2 As String = ""

                    If Not rel1 = "" Or Not rel2 = "" Then
                        'need at least 1
                        resourcerel = Replace(eventinmatchrelations, "|RELATIONSHIPS|", "," & quote & "relationships" & quote & ":{")
                        If Not rel1 = "" Then
                            resourcerel = Replace(resourcerel, "|REL1|", rel1)
                        Else
                            resourcerel = Replace(resourcerel, "|REL1|", "")
                        End If

                        If Not rel2 = "" Then
                            addrelationseparator = IIf(Not rel1 = "", ",", "")
                            resourcerel = Replace(resourcerel, "|REL2|", addrelationseparator & rel2)
                        Else
                            resourcerel = Replace(resourcerel, "|REL2|", "")
                        End If
                        If Not rel1 = "" Or Not rel2 = "" Then
                            resourcerel = Replace(resourcerel, "|RELCLOSE|", "}")
                        End If
                    Else
                        resourcerel = Replace(resourcerel, "|REL1|", "")
                        resourcerel = Replace(resourcerel, "|REL2|", "")
                        resourcerel = Replace(resourcerel, "|RELATIONSHIPS|", "")
                        resourcerel = Replace(resourcerel, "|RELCLOSE|", "")

                    End If
                Else
                    resourcerel = Replace(resourcerel, "|REL1|", "")
                    resourcerel = Replace(resourcerel, "|REL2|", "")
                    resourcerel = Replace(resourcerel, "|RELATIONSHIPS|", "")
                    resourcerel = Replace(resourcerel, "|RELCLOSE|", "")

                End If
                medalw = medalw & resource
                medalw = medalw & resourcerel

                firstrecord = False
            Next
            If nodataheader = False Then medalw = medalw & dataheaderend
            WTProtocol_MedalWinners = medalw

        Catch ex As Exception
            ' Errors show a message box and are logged, and the caller gets an empty string.
            TKW_msgbox(ex.Message, MsgBoxStyle.OkOnly, "")
            LogError("WT Protocol_Medalwinners" & vbCrLf & vbCrLf & ex.Message)
            WTProtocol_MedalWinners = ""
            Exit Function
        End Try
    End Function


    ''' <summary>
    ''' Formats a play date and a "HH:MM" time as protocol text in the form
    ''' year-month-day-Thour:minute:00+02:00. The offset "+02:00" is the same for every date.
    ''' </summary>
    Public Function maakProtocoldatumtijd(datum As DateTime, tijd As String) As String
        'nieuwe aanpak, voorbeeld: 1970-01-01-T09:00:00+02:00
        maakProtocoldatumtijd = ""
        Dim dday As Integer = datum.Day
        Dim dmonth As Integer = datum.Month
        Dim dyear As Integer = datum.Year
        ' tijd needs at least five characters, with hours in the first two and minutes in
        ' characters four and five, as in "09:30". Non-numeric parts throw a cast error.
        Dim dhr As Integer = Left(tijd, 2)
        Dim dmi As Integer = tijd.Substring(3, 2)
        ' The DateTime constructor throws for an hour above 23 or a minute above 59, so such times
        ' raise an exception to the caller.
        Dim datumtijd As New DateTime(dyear, dmonth, dday, dhr, dmi, 0, DateTimeKind.Utc) 'UtcDateTime
        ' Adding 100 and dropping the first digit pads to two digits: 9 becomes "109" and then
        ' "09". Day 5 of month 3 with "09:30" gives "<year>-03-05-T09:30:00+02:00".
        maakProtocoldatumtijd = dyear.ToString & "-" & (dmonth + 100).ToString.Substring(1, 2) & "-" & (dday + 100).ToString.Substring(1, 2) & "-T" & (dhr + 100).ToString.Substring(1, 2) & ":" & (dmi + 100).ToString.Substring(1, 2) & ":00+02:00"

    End Function

    ''' <summary>
    ''' Builds a text report of an exception: its type, its HRESULT as eight hex digits, its message
    ''' and stack trace, then one "Line:" entry per stack frame that has line information.
    ''' </summary>
    Function GetExceptionInfo(ByVal ex As Exception) As String
        Dim res As String = Nothing
        ' GetHRForException gives the HRESULT that COM interop would report for this exception.
        Dim exHr As System.Int32 = System.Runtime.InteropServices.Marshal.GetHRForException(ex)
        Dim lineReturn As String = System.Environment.NewLine

        'Initial Error Info.
        res = ex.GetType().ToString() + "(0x" + exHr.ToString("X8") + "): " + ex.Message + lineReturn + ex.StackTrace + lineReturn

        Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(ex, True)
        Dim sf() As StackFrame = st.GetFrames()

        'Scan stack frames for more Info.
        For Each frame As StackFrame In sf
            If (frame.GetFileLineNumber() > 0) Then
                res = res & "Line:" & frame.GetFileLineNumber() & " Filename: " & System.IO.Path.GetFileName(frame.GetFileName()) & lineReturn
            End If
        Next

        Return res
    End Function

End Module
