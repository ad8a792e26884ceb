' Builds event records for the WT protocol from the active age categories and their pools, using
' the database on the shared connection cn. GetEvent reads the tournament type, then reads one row
' per pool. From each pool's division, gender, name and measurement it derives a display name and
' a weight label, and wraps each as an "events" entry in a JSON container that is passed to
' CleanUpJSON. GetEventAttributes runs the same category/pool query, filtered by pool number
' instead of pool GUID. It fills a single attributes object and adds the discipline derived from
' the tournament type. Both return Nothing when the query yields no rows or any step throws.
Imports System.Data.OleDb

Module modGetEvent

    ''' <summary>
    ''' Returns the JSON for all pools of active categories, or only for the pool whose GUID_poule
    ''' equals Addinfo when Addinfo is not empty. Of the optional lists, only a non-empty includes
    ''' changes the output, by adding an included section.
    ''' </summary>
    Public Function GetEvent(Addinfo As String,
                            Optional ByVal Filters As List(Of String) = Nothing,
                            Optional ByVal includes As List(Of String) = Nothing) As String
        Dim sSQL As String = ""
        Dim drXp As OleDbDataReader
        Dim document As New All_JSON_Classes.JSON_Container

        Dim eventlist As New List(Of Object)
        Dim info As New List(Of Object)


        Try
            sSQL = "Select wt_toernooitype from toernooitkw"
            ' Only the first row of toernooitkw is read, and the type is used only in the Select
            ' Case below, where -1 logs a warning.
            drXp = New OleDbCommand(sSQL, cn).ExecuteReader
            drXp.Read()
            Dim Toernooitype As Integer = drXp("wt_toernooitype")
            drXp.Close()

            ' The join expects poule_indeling.leeftijdcategorie to be one less than the matching
            ' leeftijdcategorien.id. Because it is a left join, an active category with no pools
            ' still yields a row whose pool columns are null; such rows are skipped below.
            sSQL = "Select lc.omschrijving,pi.geslacht,pi.naam,GUID_poule,measurement from leeftijdcategorien lc left join poule_indeling pi on pi.leeftijdcategorie+1=lc.id where actief=true "
            If Addinfo <> "" Then
                sSQL += " and GUID_poule=? "
            End If
            sSQL += "order by lc.id,pi.pouledln asc"
            Dim cmd As New OleDbCommand(sSQL, cn)
            If Addinfo <> "" Then
                cmd.Parameters.AddWithValue("@Addinfo", Addinfo)
            End If
            drXp = cmd.ExecuteReader
            ' No rows at all, for example an Addinfo that matches no pool, returns Nothing rather
            ' than an empty document.
            If drXp.HasRows = False Then
                drXp.Close()
                Return Nothing
            End If
            While drXp.Read
                If IsDBNull(drXp("GUID_poule")) Then Continue While
                Dim MeasurementText As String = ""
                ' Measurement 0 appends kg and 1 appends cm; any other value leaves the label
                ' without a unit.
                If drXp("Measurement") = 0 Then
                    MeasurementText = "kg"
                ElseIf drXp("Measurement") = 1 Then
                    MeasurementText = "cm"
                End If
                ' Keeps only the text after the last space in Naam, or all of it when there is no
                ' space, since InStrRev then gives 0: Naam "A -58" with measurement 0 gives
                ' "-58kg".
                Dim wUse As String = Mid(drXp("Naam").ToString, InStrRev(drXp("Naam").ToString, " ") + 1) & MeasurementText

                Select Case Toernooitype
                    Case -1
                        ' Logged once per row.
                        LogError("Please enter tournament type in de the basic tournament settings. For now 'Taekwondo Kyorugi' is assumed to be correct.")
                    Case 0
                    Case 4
                End Select

                Dim Event_Name As String = ""

                ' Divisions are matched case-insensitively, as in GetEventAttributes: minimes,
                ' children, kids and cadets are Boys/Girls, any other division Men/Women.
                If LCase(drXp("omschrijving")).StartsWith("chi") Or LCase(drXp("omschrijving")).StartsWith("min") Then
                    Event_Name = IIf(drXp("geslacht") = 0, "Boys ", "Girls ") & wUse
                ElseIf LCase(drXp("omschrijving")).contains("kids") Then
                    Event_Name = IIf(drXp("geslacht") = 0, "Boys ", "Girls ") & wUse
                ElseIf LCase(drXp("omschrijving")).StartsWith("cad") Then
                    Event_Name = IIf(drXp("geslacht") = 0, "Boys ", "Girls ") & wUse
                ElseIf LCase(drXp("omschrijving")).StartsWith("jun") Then
                    Event_Name = IIf(drXp("geslacht") = 0, "Men ", "Women ") & wUse
                Else
                    Event_Name = IIf(drXp("geslacht") = 0, "Men ", "Women ") & wUse
                End If

                Dim data As New cls_JSON_Event.JSON_Event
                data.type = "events"
                data.id = drXp("GUID_poule").ToString

                data.attributes = New cls_JSON_Event.JSON_EventAttributes
                With data.attributes
                    .division = drXp("omschrijving")
                    ' Any geslacht other than 0 counts as FEMALE, which matches the Girls/Women
                    ' choice made for the name.
                    .gender = IIf(drXp("geslacht") = 0, "MALE", "FEMALE")
                    .name = Event_Name
                    ' Takes the first letter of the name, so "Boys -58kg" gives "B -58kg" and
                    ' "Women -58kg" gives "W -58kg".
                    .weightCategory = Left(.name, 1) & Space(1) & wUse
                    .sportClass = Nothing
                    .category = Nothing
                    .role = "ATHLETE"
                End With

                ' The medal winners id is the event name, not the GUID, so two pools in different
                ' divisions with the same name part and gender prefix share one id.
                data.relationships = New cls_JSON_Relationships.JSON_Event_Relationships With {.medalWinners = New cls_JSON_Relationship.JSON_Event_Medalwinners_Relationship With {.data = New cls_JSON_Medalwinners.JSON_MedalWinnerdata With {.type = "medalwinners", .id = Event_Name}}}

                Dim relat As New List(Of Object)

                eventlist.Add(data)

                ' Assigned inside the loop, so data stays unset when every row was a category
                ' without pools.
                document.data = eventlist

                ' For each event an empty list is appended to info, and the included section is
                ' set only when includes has entries.
                If includes IsNot Nothing AndAlso includes.Count > 0 Then
                    info.Add(relat)
                    document.included = info
                End If
            End While
            drXp.Close()

            Return CleanUpJSON(document)
        Catch ex As Exception
            ' Any failure, including an empty toernooitkw table, is logged and returns Nothing.
            If drXp IsNot Nothing Then drXp.Close()
            LogError("WT protocol Events" & vbCrLf & vbCrLf & ex.GetBaseException.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Runs the same query as GetEvent, but compares Addinfo with pouledln. Each row with a gender
    ''' overwrites the same object, so the result describes the last such row in category and pool
    ''' order, or is a bare object when no row has a gender.
    ''' </summary>
    Public Function GetEventAttributes(Addinfo As String,
                                   Optional ByVal Filters As List(Of String) = Nothing,
                                   Optional ByVal includes As List(Of String) = Nothing) As cls_JSON_Event.JSON_EventAttributes


        Dim sSQL As String = ""
        Dim drXp As OleDbDataReader

        Try
            sSQL = "Select wt_toernooitype from toernooitkw"
            drXp = New OleDbCommand(sSQL, cn).ExecuteReader
            drXp.Read()
            ' An empty toernooitkw table makes this read throw, and the Catch turns that into
            ' Nothing.
            Dim Toernooitype As Integer = drXp("wt_toernooitype")
            drXp.Close()

            sSQL = "Select lc.omschrijving,pi.geslacht,pi.naam,GUID_poule,measurement from leeftijdcategorien lc left join poule_indeling pi on pi.leeftijdcategorie+1=lc.id where actief=true "
            If Addinfo <> "" Then
                sSQL += " and pouledln=? "
            End If
            sSQL += "order by lc.id,pouledln asc"
            Dim cmd As New OleDbCommand(sSQL, cn)
            If Addinfo <> "" Then
                cmd.Parameters.AddWithValue("@Addinfo", Addinfo)
            End If
            drXp = cmd.ExecuteReader
            If drXp.HasRows = False Then
                drXp.Close()
                Return Nothing
            End If

            Dim EventAttr As New cls_JSON_Event.JSON_EventAttributes

            While drXp.Read
                ' Skips the null rows that the left join produces for categories without pools.
                If IsDBNull(drXp("geslacht")) = False Then
                    ' Any type other than -1, 0 or 4 leaves discipline as an earlier row set it,
                    ' or unset.
                    Select Case Toernooitype
                        Case -1
                            LogError("Please enter tournament type in de the basic tournament settings. For now 'Taekwondo Kyorugi' is assumed to be correct.")
                            EventAttr.discipline = "Taekwondo Kyorugi"
                        Case 0
                            EventAttr.discipline = "Taekwondo Kyorugi"
                        Case 4
                            EventAttr.discipline = "Para Taekwondo Kyorugi"
                    End Select

                    EventAttr.division = drXp("omschrijving")
                    EventAttr.gender = IIf(drXp("geslacht") = 0, "MALE", "FEMALE")

                    Dim MeasurementText As String = ""
                    If drXp("Measurement") = 0 Then
                        MeasurementText = "kg"
                    ElseIf drXp("Measurement") = 1 Then
                        MeasurementText = "cm"
                    End If

                    Dim wUse As String = Mid(drXp("Naam").ToString, InStrRev(drXp("Naam").ToString, " ") + 1) & MeasurementText

                    ' Unlike GetEvent, kids is matched here as a prefix; juniors, seniors, masters
                    ' and any other division all get Men/Women.
                    If LCase(drXp("omschrijving")).ToString.StartsWith("min") Then
                        EventAttr.name = IIf(drXp("geslacht") = 0, "Boys ", "Girls ") & wUse
                    ElseIf LCase(drXp("omschrijving")).ToString.StartsWith("chi") Then
                        EventAttr.name = IIf(drXp("geslacht") = 0, "Boys ", "Girls ") & wUse
                    ElseIf LCase(drXp("omschrijving")).ToString.StartsWith("kid") Then
                        EventAttr.name = IIf(drXp("geslacht") = 0, "Boys ", "Girls ") & wUse
                    ElseIf LCase(drXp("omschrijving")).ToString.StartsWith("cad") Then
                        EventAttr.name = IIf(drXp("geslacht") = 0, "Boys ", "Girls ") & wUse
                    ElseIf LCase(drXp("omschrijving")).ToString.StartsWith("jun") Then
                        EventAttr.name = IIf(drXp("geslacht") = 0, "Men ", "Women ") & wUse
                    ElseIf LCase(drXp("omschrijving")).ToString.StartsWith("sen") Then
                        EventAttr.name = IIf(drXp("geslacht") = 0, "Men ", "Women ") & wUse
                    ElseIf LCase(drXp("omschrijving")).ToString.StartsWith("mas") Then
                        EventAttr.name = IIf(drXp("geslacht") = 0, "Men ", "Women ") & wUse
                    Else
                        EventAttr.name = IIf(drXp("geslacht") = 0, "Men ", "Women ") & wUse
                    End If

                    EventAttr.weightCategory = Left(EventAttr.name, 1) & Space(1) & wUse
                    EventAttr.sportClass = Nothing
                    EventAttr.category = Nothing
                    EventAttr.role = "ATHLETE"

                End If
            End While
            drXp.Close()

            Return EventAttr
        Catch ex As Exception
            If drXp IsNot Nothing Then drXp.Close()
            ' Errors here are not logged, unlike in GetEvent.
            Return Nothing
        End Try

    End Function


End Module
