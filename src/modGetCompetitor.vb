''' <summary>
''' Looks up tournament participants by a key and turns them into competitor JSON objects. Both
''' functions run the same joined select over participants, clubs, countries and pool layout on the
''' shared connection `cn`. For each participant row, a second query on a per-event table reads the
''' placing used as seed. GetCompetitor collects every row into a container with included
''' organizations and events, then hands it to CleanUpJSON for the returned string.
''' GetCompetitorAttributes fills one attributes object instead. Both return Nothing when nothing
''' matches or anything throws.
''' </summary>
Module modGetCompetitor
    Public Function GetCompetitor(addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing) As String

        Dim bronstring As String = ""
        Dim dbRead As OleDb.OleDbDataReader = Nothing
        Dim dbreadCompetitor As OleDb.OleDbDataReader = Nothing
        Dim json As New All_JSON_Classes.JSON_Container
        Dim DataList As New List(Of Object)
        Dim InclList As New List(Of Object)
        Dim compid As String = ""

        ' A missing or empty includes list becomes one holding "organizations", so the included
        ' block below is always filled.
        If includes Is Nothing Then
            includes = New List(Of String)
        End If
        If includes.Count = 0 Then
            includes.Add("organizations")
        End If

        Try

            bronstring = "select startnummer,GAL,nationaliteit,naam_in_Toernooi,toernooideelnemers.naam as lastname,roepnaam,verenigingen.naam as vNaam," &
                "landnaam,landen.afkorting as afk,wtfrankingorder,onderdeel_1,GAL,GUID_poule" &
                " from (((toernooideelnemers left join verenigingen on verenigingen.verenigingsnummer=toernooideelnemers.verenigingsnummer)" &
                " left join landen on landen.landcode=verenigingen.landcode) left join poule_indeling on poule_indeling.pouledln=toernooideelnemers.onderdeel_1) "

            Dim whereValue As Object = Nothing
            ' "TPL-17" filters on start number 17, taken from the text after the first four
            ' characters. "XY-123" filters on GAL. A key with no dash adds no WHERE, so every
            ' participant is read. A non-numeric start number makes CInt throw, which ends in
            ' Nothing.
            If addinfo.Contains("TPL-") Then
                bronstring &= "where startnummer=?"
                whereValue = CInt(addinfo.Substring(4))
            ElseIf addinfo.Contains("-") Then
                bronstring &= "where gal=?"
                whereValue = addinfo
            End If
            Dim cmdSelect As New OleDb.OleDbCommand(bronstring, cn)
            If whereValue IsNot Nothing Then
                cmdSelect.Parameters.AddWithValue("?", whereValue)
            End If
            dbRead = cmdSelect.ExecuteReader()
            ' No matching participant gives Nothing before any JSON is built.
            If Not dbRead.HasRows Then
                Return Nothing
            End If

            While dbRead.Read

                ' The id follows the form of the lookup key. A key without a dash takes the GAL, or
                ' TPL- plus the start number when the GAL is shorter than 4 characters, as the
                ' matches do.
                If addinfo.Contains("TPL-") Then
                    compid = "TPL-" & dbRead.Item("Startnummer").ToString
                ElseIf addinfo.Contains("-") Then
                    compid = CStr(dbRead.Item("GAL"))
                Else
                    ' GAL "AB" with start number 5 gives "TPL-5", while GAL "ABCD" is used as is.
                    compid = IIf(dbRead.Item("GAL").ToString.Length >= 4, dbRead.Item("GAL").ToString, "TPL-" & dbRead.Item("Startnummer"))
                End If


                If Not IsDBNull(dbRead.Item("onderdeel_1")) Then
                    ' The table name is built from the event value, so event 3 reads
                    ' [deelnemers-3]; the start number goes in as a parameter.
                    bronstring = "Select plaatsing from [deelnemers-" & dbRead.Item("onderdeel_1") & "] where startnummer=?"
                    Dim cmdSeed As New OleDb.OleDbCommand(bronstring, cn)
                    cmdSeed.Parameters.AddWithValue("?", dbRead.Item("startnummer"))
                    dbreadCompetitor = cmdSeed.ExecuteReader()

                    ' Only the first row is used. If there is none, no seed is sent.
                    dbreadCompetitor.Read()
                End If

                ' AndAlso keeps HasRows from being read when no seed query ran for this row. A
                ' placing of "4" is sent as seed "4", while "99" is sent as no seed.
                Dim rSeed As String = If(Not IsDBNull(dbRead.Item("onderdeel_1")) AndAlso dbreadCompetitor.HasRows, IIf(dbreadCompetitor.Item("Plaatsing") <> "99", dbreadCompetitor.Item("Plaatsing"), Nothing), Nothing)

                Dim jsonData As New cls_JSON_Competitor.JSON_Competitor With {.type = "competitors", .id = compid}
                jsonData.attributes = New cls_JSON_Competitor.JSON_CompetitorAttributes With {.competitorType = "A",
                    .printName = CStr(dbRead.Item("Naam_in_toernooi")),
                    .printInitialName = CStr(dbRead.Item("Naam_in_toernooi")),
                    .tvName = CStr(dbRead.Item("Naam_in_toernooi")),
                    .tvInitialName = Left(UCase(Left(CStr(dbRead("roepnaam")), 1)) & "." & Space(1) & dbRead("Lastname"), 12),
                    .scoreboardName = dbRead("lastname") & Space(1) & UCase(Left(CStr(dbRead("roepnaam")), 1)) & ".",
                    .rank = IIf(IsDBNull(dbRead.Item("WTFRankingOrder")), Nothing, dbRead.Item("WTFRankingOrder")),
                    .seed = rSeed,
                    .country = dbRead.Item("afk").ToString}

                jsonData.relationships = New cls_JSON_Relationships.JSON_Competitor_Relationships With {
                    .organization = New cls_JSON_Relationship.JSON_Competitor_Organization_Relationship With {
                    .data = New cls_JSON_Organization.JSON_OrganizationData With {.type = "organizations", .id = "ORG_" & compid}}}

                jsonData.relationships.[event] = New cls_JSON_Relationship.JSON_Competitor_Event_Relationship With {
                    .data = New cls_JSON_Event.JSON_EventData With {.type = "events", .id = CStr(dbRead.Item("onderdeel_1"))}}

                Dim InclOrg As New List(Of Object) From {
                    New cls_JSON_Organization.JSON_Organization With {.type = "organizations", .id = "ORG_" & compid, .attributes = GetOrganizationAttributes("ORG_" & compid, "ATHLETE")},
                    New cls_JSON_Event.JSON_Event With {.type = "events", .id = dbRead.Item("onderdeel_1").ToString, .attributes = GetEventAttributes(dbRead.Item("onderdeel_1").ToString, Nothing, Nothing)}}

                DataList.Add(jsonData)
                ' The same list is reassigned on every pass, so data ends up holding one
                ' competitor per row read.
                json.data = DataList

                If includes.Count > 0 Then
                    ' Each competitor adds its organization and event pair as one nested list, so
                    ' included holds a list per competitor.
                    InclList.Add(InclOrg)
                    json.included = InclList
                End If

                dbreadCompetitor.Close()
            End While

            dbRead.Close()

            Return CleanUpJSON(json)
        Catch ex As Exception
            ' Any failure, including a bad key or a failed seed query, returns the same Nothing as
            ' "not found".
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Uses the same key rules and seed lookup as GetCompetitor but returns only the attributes;
    ''' the filters and includes arguments are not read here.
    ''' </summary>
    Public Function GetCompetitorAttributes(addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing) As cls_JSON_Competitor.JSON_CompetitorAttributes

        Dim bronstring As String = ""
        Dim dbRead As OleDb.OleDbDataReader = Nothing
        Dim dbreadCompetitor As OleDb.OleDbDataReader = Nothing

        Try

            bronstring = "select startnummer,naam_in_Toernooi,toernooideelnemers.naam as lastname,roepnaam,verenigingen.naam as vNaam," &
                "landnaam,landen.afkorting as afk,wtfrankingorder,onderdeel_1,GAL,GUID_poule" &
                " from (((toernooideelnemers left join verenigingen on verenigingen.verenigingsnummer=toernooideelnemers.verenigingsnummer)" &
                " left join landen on landen.landcode=verenigingen.landcode) left join poule_indeling on poule_indeling.pouledln=toernooideelnemers.onderdeel_1) "

            Dim whereValue As Object = Nothing
            If addinfo.Contains("TPL-") Then
                bronstring &= "where startnummer=?"
                whereValue = CInt(addinfo.Substring(4))
            ElseIf addinfo.Contains("-") Then
                bronstring &= "where gal=?"
                whereValue = addinfo
            End If
            Dim cmdSelect As New OleDb.OleDbCommand(bronstring, cn)
            If whereValue IsNot Nothing Then
                cmdSelect.Parameters.AddWithValue("?", whereValue)
            End If
            dbRead = cmdSelect.ExecuteReader()
            If Not dbRead.HasRows Then
                Return Nothing
            End If

            ' One object is reused for every row, so when the key matches several participants the
            ' last row read wins.
            Dim jsonAtt As New cls_JSON_Competitor.JSON_CompetitorAttributes

            While dbRead.Read

                If Not IsDBNull(dbRead.Item("onderdeel_1")) Then
                    bronstring = "Select plaatsing from [deelnemers-" & dbRead.Item("onderdeel_1") & "] where startnummer=?"
                    Dim cmdSeed As New OleDb.OleDbCommand(bronstring, cn)
                    cmdSeed.Parameters.AddWithValue("?", dbRead.Item("startnummer"))
                    dbreadCompetitor = cmdSeed.ExecuteReader()

                    dbreadCompetitor.Read()
                End If

                jsonAtt.competitorType = "A"
                jsonAtt.printName = CStr(dbRead.Item("Naam_in_toernooi"))
                jsonAtt.printInitialName = CStr(dbRead.Item("Naam_in_toernooi"))
                jsonAtt.tvName = CStr(dbRead.Item("Naam_in_toernooi"))
                jsonAtt.tvInitialName = Left(UCase(Left(CStr(dbRead("roepnaam")), 1)) & "." & Space(1) & dbRead("Lastname"), 12)
                jsonAtt.scoreboardName = dbRead("lastname") & Space(1) & UCase(Left(CStr(dbRead("roepnaam")), 1)) & "."
                jsonAtt.rank = IIf(IsDBNull(dbRead.Item("WTFRankingOrder")), Nothing, dbRead.Item("WTFRankingOrder"))
                ' Seed follows the GetCompetitor rule: "99" or no placing row means no seed.
                If Not IsDBNull(dbRead.Item("onderdeel_1")) AndAlso dbreadCompetitor.HasRows Then
                    jsonAtt.seed = IIf(dbreadCompetitor.Item("Plaatsing") <> "99", dbreadCompetitor.Item("Plaatsing"), Nothing)
                Else
                    jsonAtt.seed = Nothing
                End If

                jsonAtt.country = dbRead.Item("afk").ToString

                ' Guarded because the seed reader exists only once a row with an event has been
                ' read.
                If dbreadCompetitor IsNot Nothing Then
                    dbreadCompetitor.Close()
                End If
            End While

            dbRead.Close()

            Return jsonAtt
        Catch ex As Exception
            Return Nothing
        End Try

    End Function


End Module
