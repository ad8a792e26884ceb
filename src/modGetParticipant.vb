' Answers participant requests by finding athletes and coaches in the tournament database and
' returning them as a serialized JSON document. Each participant is linked to an organization that
' is also placed in included. GetParticipant works out a role from the form of Addinfo, lets a
' role filter override it, then runs either the athlete query (start number or GAL) or the coach
' query (GOL). For every row it calls GetOrganizationAttributes from the organization module, so
' each participant costs one extra query on the shared connection. An athlete lookup that finds
' nothing, and any failure, return Nothing.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Linq
Imports TP4_Webserver.All_JSON_Classes

Module modGetParticipant

    ''' <summary>
    ''' Same helper as in the organization module, kept private here: it binds values to the ?
    ''' placeholders in order and returns an open reader for the caller to close.
    ''' </summary>
    Private Function OpenReader(qry As String, ParamArray values() As Object) As OleDbDataReader
        Dim cmd As New OleDbCommand(qry, cn)
        For Each value In values
            cmd.Parameters.AddWithValue("?", value)
        Next
        Return cmd.ExecuteReader
    End Function

    Function GetParticipant(Addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing) As String

        Dim rd As OleDbDataReader = Nothing
        Dim qry As String = ""
        Dim Role As String = ""
        Dim requestedID As String = ""
        Dim qryParams As New List(Of Object)

        'Important note:
        'The addinfo can either be:
        '  - a galnumber
        '  - gol number
        '  - startnummer (TPL-xxx)
        'In case of starting number, the Role is also defined (TPL= athlete, GOL- is coach)

        If Not Addinfo = "" Then
            ' Role detection: TPL-12 becomes start number 12, and any other value with a hyphen is
            ' tried as a GAL. A value with no hyphen leaves qry empty and goes straight to the GOL
            ' lookup below.
            If Addinfo.Contains("TPL-") = True Then
                qry = "select * from toernooideelnemers where startnummer=?"
                qryParams.Add(CLng(Addinfo.Substring(4)))
            ElseIf Addinfo.Contains("-") = True Then
                qry = "select * from toernooideelnemers where GAL=?"
                qryParams.Add(Addinfo)
            End If

            If qry <> "" Then rd = OpenReader(qry, qryParams.ToArray)
            ' AndAlso keeps rd from being read when no athlete query ran, because rd is still
            ' Nothing then.
            If qry <> "" AndAlso rd.HasRows Then
                Role = "ATHLETE"
                rd.Close()
            Else
                If qry <> "" Then rd.Close()
                ' If neither athlete lookup matched, the same Addinfo is tried as a GOL in the
                ' officials table. When that also fails, Role stays empty.
                qry = "select * from foto_officials where GOL=?"
                rd = OpenReader(qry, Addinfo)
                If rd.HasRows Then
                    Role = "COACH"
                End If
                rd.Close()
            End If
        End If

        If filters IsNot Nothing AndAlso filters.Count <> 0 Then
            For Each item In filters
                Dim d() As String
                ' Same parsing as in GetOrganization. A role filter replaces whatever role was
                ' detected from Addinfo above.
                d = Split(Replace(Replace(Replace(item, "]", ""), "[", ""), "filter", ""), "=")

                If d(0) = "role" Then
                    Role = d(1)
                End If

            Next
        End If

        If includes Is Nothing Then includes = New List(Of String)
        ' A missing or empty includes list defaults to organizations, so the includes.Count checks
        ' further down are true on every path that reaches them.
        If includes.Count = 0 Then
            includes.Add("organizations")
        End If

        Dim JSON_Container_class As New All_JSON_Classes.JSON_Container
        Dim JSON_data As New List(Of Object)
        Dim JSON_included As New List(Of Object)

        Try

            'To get more details from participants/<licensenumber>
            If Role = "ATHLETE" Or Role = "" Then
                ' Taken for athletes and also when no role is known. Every way out of this block
                ' returns, so with an empty role the coach query below is never reached.
                qry = "select startnummer,naam_in_Toernooi,toernooideelnemers.naam as lastname,verenigingen.naam as vnaam,toernooideelnemers.verenigingsnummer as vNummer,roepnaam,geboortedatum,geslacht,GAL,landnaam,afkorting
                        from ((toernooideelnemers left join verenigingen on verenigingen.verenigingsnummer=toernooideelnemers.verenigingsnummer)
                        left join landen on landen.landcode=verenigingen.landcode) "
                'add rest of the filter
                qryParams.Clear()
                ' With an empty Addinfo, or one without a hyphen, no where clause is added and
                ' every tournament participant is read.
                If Addinfo.Contains("TPL-") Then
                    qry = qry & "where startnummer=?"
                    qryParams.Add(CLng(Addinfo.Substring(4)))
                ElseIf Addinfo.Contains("-") Then
                    qry = qry & "where GAL=?"
                    qryParams.Add(Addinfo)
                End If

                rd = OpenReader(qry, qryParams.ToArray)
                'Case where nothing available
                If rd.HasRows = False Then
                    rd.Close()
                    Return Nothing
                End If
                'case when more than 1 athletes are found for a given license number

                While rd.Read
                    'Array of data only contains 1 entry
                    Dim requestedBirthdate As String = ""
                    ' A missing birth date is sent as 1900-01-01, the same value every coach gets.
                    If Not IsDBNull(rd.Item("geboortedatum")) Then
                        requestedBirthdate = Format(rd("geboortedatum"), "yyyy-MM-dd")
                    Else
                        requestedBirthdate = "1900-01-01"
                    End If

                    ' The id keeps the form it was requested in: TPL- plus the start number, or
                    ' the GAL. A listing takes the GAL, or TPL- plus the start number when the GAL
                    ' is shorter than 4 characters, as the matches do.
                    If Addinfo.Contains("TPL-") Then
                        requestedID = "TPL-" & rd.Item("Startnummer").ToString
                    ElseIf Addinfo.Contains("-") Then
                        requestedID = rd.Item("GAL")
                    Else
                        ' For example, a row with GAL AB and start number 7 gets the id TPL-7,
                        ' while a GAL of AB-123 is used as it stands.
                        requestedID = IIf(rd.Item("GAL").ToString.Length >= 4, rd.Item("GAL").ToString, "TPL-" & rd.Item("Startnummer"))
                    End If


                    Dim req_class_participant As New cls_JSON_Participant.JSON_Participant
                    req_class_participant.type = "participants"
                    req_class_participant.id = requestedID
                    With req_class_participant
                        ' Most name fields repeat roepnaam or the last name. tvInitialName is the
                        ' upper-cased first letter of roepnaam, a dot and a space, then the last
                        ' name, cut to 12 characters: roepnaam tom with last name Abcdefghijkl
                        ' gives T. Abcdefghi. scoreboardName gives Abcdefghijkl T. for the same
                        ' row. A geslacht of 0 maps to MALE, and any other value maps to FEMALE.
                        .attributes = New cls_JSON_Participant.JSON_ParticipantAttributes With {.licenseNumber = requestedID, .givenName = rd.Item("roepnaam"), .familyName = rd.Item("lastname"), .passportGivenName = rd.Item("roepnaam"), .passportFamilyName = rd.Item("lastname"), .preferredGivenName = rd.Item("roepnaam"), .preferredFamilyName = rd.Item("lastname"), .printName = rd.Item("lastname"), .printInitialName = rd.Item("roepnaam"), .tvName = rd.Item("naam_in_toernooi"), .tvInitialName = Left((UCase(Left(rd.Item("roepnaam"), 1)) & "." & Space(1)) & rd.Item("Lastname"), 12), .scoreboardName = (rd.Item("lastname") & Space(1) & UCase(Left(rd.Item("roepnaam"), 1))) & ".", .gender = IIf(rd.Item("geslacht") = 0, "MALE", "FEMALE"), .birthDate = requestedBirthdate, .mainRole = "ATHLETE", .country = rd.Item("afkorting").ToString}
                        'link between athlete and its organization
                        .relationships = New cls_JSON_Relationships.JSON_Participant_Relationships With {.organization = New cls_JSON_Relationship.JSON_Participant_Organization_Relationship With {.data = New cls_JSON_Organization.JSON_OrganizationData With {.type = "organizations", .id = "ORG_" & requestedID}}}
                        'Add organisation object in includes, since we did the link in relationships one line first
                        Dim req_class_organization As New List(Of Object) From {
                            New cls_JSON_Organization.JSON_Organization With {.type = "organizations", .id = "ORG_" & requestedID, .attributes = GetOrganizationAttributes("ORG_" & requestedID, "ATHLETE")}}
                        ' The relationship and the included organization share the id ORG_ plus
                        ' the participant id. GetOrganizationAttributes strips that prefix again
                        ' to find the club's name and country.
                        JSON_data.Add(req_class_participant)
                        JSON_included.Add(req_class_organization)
                    End With


                End While

                JSON_Container_class.data = JSON_data

                'only add includes when requested so
                If includes.Count > 0 Then
                    JSON_Container_class.included = JSON_included
                End If

                rd.Close()
                Return CleanUpJSON(JSON_Container_class)

            End If

            ' Preparation when more information is needed for a given gol number (participants/GOL-xxxx)
            If Role = "COACH" Or Role = "" Then
                ' Only officials whose functie is 14 are read. The GOL condition is appended with
                ' and because the where clause is already open.
                qry = "select id, officialnaam, GOL,landnaam,afkorting" &
                    " from ((foto_officials left join verenigingen on verenigingen.verenigingsnummer=foto_officials.verenigingsnummer) " &
                    "left join landen on landen.landcode=verenigingen.landcode) where functie=14 "
                qryParams.Clear()
                If Not Addinfo = "" Then
                    qry = qry & "and GOL=?"
                    qryParams.Add(Addinfo)
                End If
                rd = OpenReader(qry, qryParams.ToArray)
                With rd
                    ' There is no empty check here. When no official matches, the loop never runs,
                    ' and a container without data is still serialized and returned, unlike in the
                    ' athlete branch.
                    While .Read
                        Dim req_class_participant As New cls_JSON_Participant.JSON_Participant
                        req_class_participant.type = "participants"
                        req_class_participant.id = rd.Item("GOL")
                        With req_class_participant
                            ' Officials carry a single name, so every name field gets
                            ' officialnaam, while gender and birth date are fixed values.
                            .attributes = New cls_JSON_Participant.JSON_ParticipantAttributes With {.licenseNumber = rd.Item("GOL"), .givenName = rd.Item("officialnaam"), .familyName = rd.Item("officialnaam"), .passportGivenName = rd.Item("officialnaam"), .passportFamilyName = rd.Item("officialnaam"), .preferredGivenName = rd.Item("officialnaam"), .preferredFamilyName = rd.Item("officialnaam"), .tvName = rd.Item("officialnaam"), .tvInitialName = rd.Item("officialnaam"), .scoreboardName = rd.Item("officialnaam"), .gender = "M", .birthDate = "1900-01-01", .mainRole = "COACH", .country = rd.Item("afkorting").ToString}
                            'link between coach and its organization
                            .relationships = New cls_JSON_Relationships.JSON_Participant_Relationships With {.organization = New cls_JSON_Relationship.JSON_Participant_Organization_Relationship With {.data = New cls_JSON_Organization.JSON_OrganizationData With {.type = "organizations", .id = "ORG_" & rd.Item("GOL")}}}
                            'Add organisation object in includes, since we did the link in relationships one line first
                            Dim req_class_organization As New List(Of Object) From {
                                New cls_JSON_Organization.JSON_Organization With {.type = "organizations", .id = "ORG_" & rd.Item("GOL"), .attributes = GetOrganizationAttributes("ORG_" & rd.Item("GOL").ToString, "COACH")}}
                            ' The organization for a coach is looked up by GOL under the COACH
                            ' role, so its club comes from official_data.
                            JSON_data.Add(req_class_participant)
                            JSON_Container_class.data = JSON_data
                            'only add includes when requested so
                            If includes.Count > 0 Then
                                JSON_included.Add(req_class_organization)
                                JSON_Container_class.included = JSON_included
                            End If
                        End With
                    End While
                End With
                rd.Close()
                Return CleanUpJSON(JSON_Container_class)

            End If

        Catch ex As Exception
            Return Nothing
        End Try

        ' Reached only when a role filter names a role other than ATHLETE or COACH, for which no
        ' query exists.
        Return Nothing

    End Function


    Function GetParticipantAttributes(Addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing) As cls_JSON_Participant.JSON_ParticipantAttributes

        Return Nothing

    End Function

End Module
