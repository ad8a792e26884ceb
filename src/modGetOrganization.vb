' Looks up clubs (verenigingen) and returns them either as a serialized JSON document with one
' organization entry per club, or as a single attributes object with a club's name and country
' abbreviation. Both public functions query the shared connection cn through OpenReader and turn
' any exception into Nothing. GetOrganization resolves an identifier by trying several tables in
' turn until one yields rows. GetOrganizationAttributes picks its table from the Role it is given,
' and the participant module calls it to fill included organizations.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Linq
Imports TP4_Webserver.All_JSON_Classes

Module modGetOrganization

    ''' <summary>
    ''' Runs qry on the shared connection cn and returns an open reader for the caller to close.
    ''' OleDb placeholders are positional, so values bind in the order of the question marks, and
    ''' the name ? plays no part in matching.
    ''' </summary>
    Private Function OpenReader(qry As String, ParamArray values() As Object) As OleDbDataReader
        Dim cmd As New OleDbCommand(qry, cn)
        For Each value In values
            cmd.Parameters.AddWithValue("?", value)
        Next
        Return cmd.ExecuteReader
    End Function

    Function GetOrganization(Addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing) As String
        Dim Role As String
        Dim rd As OleDbDataReader = Nothing


        Dim JSON_Container_class As New All_JSON_Classes.JSON_Container
        Dim JSON_data As New List(Of Object)

        Dim JSON_included As New List(Of Object)

        If filters IsNot Nothing AndAlso filters.Count <> 0 Then
            For Each item In filters
                Dim d() As String
                ' Turns an item such as filter[role]=COACH into role=COACH by removing the
                ' brackets and the word filter, then splits it at the equals sign into key and
                ' value.
                d = Split(Replace(Replace(Replace(item, "]", ""), "[", ""), "filter", ""), "=")

                If d(0) = "role" Then
                    Role = d(1)
                End If

            Next

        End If

        Try


            '*****Populate mother object************

            'voorbeeld van addinfo: ORG_34
            'organizations/ORG_25

            If Addinfo = "" Then
                ' With no identifier, the club of every tournament participant is listed once,
                ' sorted by club name.
                rd = OpenReader("Select distinct VE.verenigingsnummer,VE.naam as vNaam,afkorting from (toernooideelnemers TD
                    left join verenigingen VE on VE.verenigingsnummer=TD.verenigingsnummer) 
                    left join landen LA on LA.landcode=VE.landcode order by VE.naam asc")
            ElseIf Not Addinfo = "" Then
                ' Mid(Addinfo, 5) drops a four-character prefix, so "ORG_34" gives 34. A remainder
                ' that is not numeric looks up start number 0, which matches no one, so the GAL,
                ' GOL and club lookups below follow.
                rd = OpenReader("Select VE.verenigingsnummer,VE.naam as vNaam,afkorting from (toernooideelnemers TD
                    left join verenigingen VE on VE.verenigingsnummer=TD.verenigingsnummer) 
                    left join landen LA on LA.landcode=VE.landcode where startnummer=?", If(IsNumeric(Mid(Addinfo, 5)), CLng(Mid(Addinfo, 5)), 0))
                'try to retrieve event using galnummer
                If Not rd.HasRows Then
                    rd.Close()
                    ' The whole Addinfo, prefix included, is compared with the GAL column, so this
                    ' step matches only when Addinfo is the GAL itself.
                    rd = OpenReader("Select VE.verenigingsnummer,VE.naam as vNaam,afkorting from (toernooideelnemers TD
                    left join verenigingen VE on VE.verenigingsnummer=TD.verenigingsnummer) 
                    left join landen LA on LA.landcode=VE.landcode where gal=?", Addinfo)

                    'try to retrieve event using gol number
                    If Not rd.HasRows Then
                        rd.Close()
                        rd = OpenReader("Select VE.verenigingsnummer,VE.naam as vNaam,afkorting from (foto_officials OD
                                left join verenigingen VE on VE.verenigingsnummer=OD.verenigingsnummer) 
                                left join landen LA on LA.landcode=VE.landcode where GOL=?", Addinfo)
                        'Try to retrieve event looking at verenigingsnummer
                        If Not rd.HasRows Then
                            rd.Close()
                            ' The last attempt treats Addinfo as a club number. CLng throws on a
                            ' value such as ORG_34 that got this far, so that request ends in the
                            ' Catch and yields Nothing.
                            rd = OpenReader("Select VE.verenigingsnummer,VE.naam as vNaam,afkorting from (verenigingen VE
                                   left join landen LA on LA.landcode=VE.landcode) where verenigingsnummer=?", CLng(Addinfo))
                        End If
                    End If
                End If

            End If

            ' Nothing, not an empty document, signals that no step of the cascade found a row.
            If Not rd.HasRows Then
                rd.Close()
                Return Nothing
            End If

            While rd.Read
                Dim req_class_organization As New cls_JSON_Organization.JSON_Organization
                req_class_organization.type = "organization"
                req_class_organization.id = rd("verenigingsnummer").ToString
                req_class_organization.attributes = New cls_JSON_Organization.JSON_OrganizationAttributes With {.country = rd("Afkorting").ToString, .name = rd("vNaam").ToString}
                JSON_data.Add(req_class_organization)
            End While

            JSON_Container_class.data = JSON_data

            rd.Close()
            ' CleanUpJSON converts the container into the returned string, and data holds one
            ' entry for each row read.
            Return CleanUpJSON(JSON_Container_class)


        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the name and country of one club, and Role chooses the table that links the
    ''' identifier to a club: ATHLETE uses tournament participants, COACH uses official_data and an
    ''' empty Role lists all participant clubs. Any other Role leaves qry empty, so executing it
    ''' throws and the Catch returns Nothing.
    ''' </summary>
    Function GetOrganizationAttributes(Addinfo As String, Role As String) As cls_JSON_Organization.JSON_OrganizationAttributes

        Dim rd As OleDbDataReader
        Dim qry As String = ""
        'ORG_TPL-1234
        'verenigingsnummer:
        'Relatie athlete - organization: No ORG-
        'Contents of organization: [JSON_data]	
        Addinfo = Replace(Addinfo, "ORG_", "")
        'Roles to request organization from: ATHLETE, COACH
        ' can result in countries LIKE: array of JSON_data, one [JSON_data], null
        Try

            Dim Sfilter As String = ""
            Dim Sparams As New List(Of Object)
            If Role = "ATHLETE" Then

                ' The participant module passes ORG_ plus a participant id, so ORG_TPL-1234
                ' arrives here as TPL-1234 and Substring(4) gives start number 1234. An id with a
                ' hyphen but no TPL- is taken as a GAL. An id with neither leaves Sfilter empty,
                ' and the query then runs over all participants.
                If Not Addinfo = "" And Addinfo.Contains("TPL-") = True Then
                    Sfilter = " where startnummer=?"
                    Sparams.Add(CLng(Addinfo.Substring(4)))
                ElseIf Not Addinfo = "" And Addinfo.Contains("-") = True Then
                    Sfilter = " where gal=?"
                    Sparams.Add(Addinfo)
                End If

                qry = "Select verenigingen.naam as vNaam,afkorting from (toernooideelnemers
                    left join verenigingen on verenigingen.verenigingsnummer=toernooideelnemers.verenigingsnummer) 
                    left join landen on landen.landcode=verenigingen.landcode " & Sfilter

            ElseIf Role = "COACH" Then

                Sfilter = " where GOL=?"
                Sparams.Add(Addinfo)

                qry = "Select verenigingen.naam as vNaam,afkorting from (official_data
                    left join verenigingen on verenigingen.verenigingsnummer=official_data.verenigingsnummer) 
                    left join landen on landen.landcode=verenigingen.landcode " & Sfilter
            ElseIf Role = "" Then
                'return all countries

                qry = "Select distinct verenigingen.verenigingsnummer,verenigingen.naam as vNaam,afkorting from (toernooideelnemers
                    left join verenigingen on verenigingen.verenigingsnummer=toernooideelnemers.verenigingsnummer) 
                    left join landen on landen.landcode=verenigingen.landcode order by verenigingen.naam asc"

            End If

            ' Sparams holds at most one value, matching the single ? in Sfilter, and it is empty
            ' for the all-clubs query.
            rd = OpenReader(qry, Sparams.ToArray)
            If rd.HasRows = False Then
                rd.Close()
                Return Nothing
            End If

            Dim JSON_class_organizationattributes As New cls_JSON_Organization.JSON_OrganizationAttributes
            With rd
                ' Each row overwrites both fields, so when several rows match, only the last one
                ' read is returned.
                While .Read
                    JSON_class_organizationattributes.country = rd.Item("afkorting").ToString
                    JSON_class_organizationattributes.name = rd.Item("vNaam").ToString
                End While
            End With
            rd.Close()

            Return JSON_class_organizationattributes

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
