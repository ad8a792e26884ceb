' Builds per-court caller data text from the tournament database on request. CreateCallerdata
' polls a registry flag every 200 ms until ThreadAbort is set. When the flag is 1 and a caller
' data port is filled in, it refills the shared Callerdata array for every court through
' RetrieveCallerdata and then clears the flag, so each request causes one rebuild.
' RetrieveCallerdata reads the matches for the date in cmbDatum, one court and main_categorie, and
' turns each match into one semicolon-separated line. It stores the text in Callerdata(court) and
' also returns it.
Imports System.Data.OleDb
Imports System.Text
Module modCallerdata

    Public Sub CreateCallerdata()
        Dim runCallerdata As Integer
        Dim Doorgaan As Boolean

        Doorgaan = True
        Do While Doorgaan
            ' A missing setting reads as 0, so nothing is rebuilt until a 1 has been written under
            ' TaekoPlan.NET\Algemeen\RunCallerdata.
            runCallerdata = CInt(GetSetting("TaekoPlan.NET", "Algemeen", "RunCallerdata", 0))
            If (WS_Main_public.txtCallerdataPort.Text <> "") And (runCallerdata = 1) Then
                ' Courts run from 1 to aantal_velden inclusive, and Callerdata is indexed by that
                ' number; a court without matches gets "".
                For RequestedCourt = 1 To aantal_velden
                    Callerdata(RequestedCourt) = RetrieveCallerdata(RequestedCourt, "A")
                Next
                ' Written back to 0 only after all courts are done, so the next rebuild waits for
                ' a new 1.
                SaveSetting("TaekoPlan.NET", "Algemeen", "RunCallerdata", 0)
            End If
            ' ThreadAbort is checked once per cycle, after any rebuild, so stopping can wait for a
            ' full pass over the courts.
            System.Threading.Thread.Sleep(200)
            If ThreadAbort Then
                Doorgaan = False
                Exit Sub
            End If
        Loop
        Resume Next
    End Sub

    Public Function RetrieveCallerdata(court As Integer, type As String) As String
        'type names the reader: o = officials, f = floormanagers.
        'The output is the same for every type.
        Dim call1 As Boolean = False
        Dim call2 As Boolean = False
        Dim cv2 As String = ""
        Dim cv1 As String = ""
        Dim s2 As String = ""
        Dim s1 As String = ""
        Dim Wintype As String = ""
        Dim Ronde As String = ""
        Dim partijcodeWaarde As String = ""

        ' Any error is logged and ends the function with "", so no line is built from the values of
        ' an earlier row.
        On Error GoTo CallerdataError

        Dim dr As OleDbDataReader = Nothing
        Dim selectie As String = ""
        Dim CallerdataLine As String = ""

        'Errors will be trapped

        RetrieveCallerdata = ""

        ' The date becomes a #MM/dd/yyyy# literal. Format turns "/" into the current culture's
        ' date separator, so a culture using "-" or "." would give #MM-dd-yyyy#; the two Replace
        ' calls restore the slashes.
        selectie = "#" & Format(CDate(WS_Main_public.cmbDatum.Text), "MM/dd/yyyy") & "#"
        selectie = Replace(selectie, "-", "/")
        selectie = Replace(selectie, ".", "/")

        Dim sql As New StringBuilder
        sql.Append("Select volgnummer,fullname,speeltijd,speler1,speler2,uitslag,rondenaam,partijstart,winnaar,speeltijd,origfightno,call1,call2,speelveld," &
                   "td1.naam_in_toernooi as td1naam,td2.naam_in_toernooi as td2naam, v1.naam as v1naam, v2.naam as v2naam,l1.afkorting as l1vlag,l2.afkorting as l2vlag, wintype")
        sql.Append(" from ((((((toernooiindex ti left join toernooideelnemers td1 on td1.startnummer=ti.speler1) left join toernooideelnemers td2 on td2.startnummer=ti.speler2) ")
        sql.Append(" left join poule_indeling pi on ti.dln=pi.pouledln) ")
        sql.Append(" left join verenigingen v1 on v1.verenigingsnummer=td1.verenigingsnummer) ")
        sql.Append(" left join verenigingen v2 on v2.verenigingsnummer=td2.verenigingsnummer) ")
        sql.Append(" left join landen l1 on l1.landcode=v1.landcode) ")
        sql.Append(" left join landen l2 on l2.landcode=v2.landcode ")
        ' Court and date are written into the SQL text, and only categorie is a parameter. OleDb
        ' binds "?" by position, so the single AddWithValue below fills this one placeholder.
        sql.Append(" where ti.speeldatum=" & selectie & " And speelveld = " & court & " and categorie = ? ")

        ' Sort key: characters 1-2 and 4-5 of speeltijd, then "0" if the third character is ":" or
        ' else that character. "01:23" sorts as "01230" and "01b23" as "0123b", so a plain match
        ' comes before its suffixed variants.
        sql.Append(" order by speelveld,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc")
        Dim cmd As New OleDbCommand(sql.ToString, cn)
        cmd.Parameters.AddWithValue("?", main_categorie)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            With dr
                ' Cleared before appending, so each call replaces the court's previous text
                ' instead of adding to it.
                Callerdata(court) = ""
                While .Read
                    If Not IsDBNull(dr("wintype")) Then
                        Wintype = dr("wintype")
                    Else
                        Wintype = ""
                    End If
                    If (dr("RONDENAAM") >= "R1" And dr("RONDENAAM") <= "R5") Then
                        Ronde = "Preliminary"
                    ElseIf (dr("RONDENAAM") = "KF") Then
                        Ronde = "Quarter Final"
                    ElseIf (dr("RONDENAAM") = "HF") Then
                        Ronde = "Semi Final"
                    ElseIf (dr("RONDENAAM") = "F") Then
                        Ronde = "Final"
                    End If
                    ' Concatenating with "" turns DBNull values from the left joins into empty
                    ' strings.
                    s1 = dr("td1naam") & ""
                    s2 = dr("td2naam") & ""
                    cv1 = dr("v1naam") & ""
                    cv2 = dr("v2naam") & ""
                    ' A player number of 0 means no player is assigned; the placeholder is shown
                    ' and the club is blanked.
                    If dr("Speler1") = 0 Then
                        s1 = "Not yet known"
                        cv1 = ""
                    End If
                    If dr("Speler2") = 0 Then
                        s2 = "Not yet known"
                        cv2 = ""
                    End If
                    call1 = dr("call1")
                    If call1 = True Then
                        call1 = True
                    Else : call1 = False
                    End If
                    call2 = dr("call2")
                    If call2 = True Then
                        call2 = True
                    Else : call2 = False
                    End If
                    'Convert origfightno to partijcode
                    If dr("origfightno") & "" <> "" Then
                        partijcodeWaarde = Partijcode(dr("origfightno").ToString)
                    Else
                        partijcodeWaarde = ""
                    End If

                    ' Each line has 21 fields, each followed by ";". They are: number, match code
                    ' from speeltijd, both names, both clubs, both flags, fullname, result, start,
                    ' round, winner (1 gives B, 2 gives R, otherwise empty), wintype, court, a
                    ' constant 0, call1 and call2 as True/False, current time, code from
                    ' origfightno and court count. Speeltijd "01:05" with Veldaanduiding not 1
                    ' gives code "105".
                    CallerdataLine = dr("Volgnummer") & ";" & Partijcode(dr("speeltijd").ToString) & ";" &
                                        s1 & ";" & s2 & ";" & cv1 & ";" & cv2 & ";" & (dr("l1vlag")) & ";" & (dr("l2vlag")) & ";" &
                                        dr("Fullname") & ";" & dr("Uitslag") & ";" & dr("partijstart") & ";" & Ronde & ";" &
                                        (IIf(dr("Winnaar") = "1", "B", IIf(dr("Winnaar") = "2", "R", ""))) & ";" & Wintype & ";" & dr("Speelveld") & ";" &
                                        "0" & ";" & call1 & ";" & call2 & ";" & Format(TimeOfDay, "HH:mm:ss") & ";" & partijcodeWaarde & ";" & aantal_velden.ToString & ";"

                    ' Lines are separated by a bare carriage return; a single CR LF follows the
                    ' last line only when some line was produced.
                    Callerdata(court) = Callerdata(court) & CallerdataLine & Chr(13)

                End While
                If Callerdata(court) <> "" Then Callerdata(court) = Callerdata(court) & vbCrLf

                RetrieveCallerdata = Callerdata(court)
            End With
        End If
        dr.Close()
        Exit Function

CallerdataError:
        ' The result stays the "" set before the query. Any partly built Callerdata(court) text is
        ' left as it was.
        LogError("Callerdata court " & court & ": " & Err.Description)
        If dr IsNot Nothing Then dr.Close()

    End Function


End Module
