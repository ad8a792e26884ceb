' Builds the match configuration object (rounds, timing, golden point, penalty limit, point gap,
' sensor thresholds and video replay quota) from the database through the shared connection cn.
' The caller passes a court/match prefix and a GUID joined by an underscore. The GUID selects an
' active age-category row and decides whether its regular, semi-final or final settings apply. For
' each row, three further readers fetch the weight class's sensor thresholds, the court's scoring
' system and the tournament-wide settings. Any invalid setting shows a message box and returns
' Nothing, and any exception is logged and also returns Nothing.
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Data.OleDb
Module modGetMatchConfiguration
    Public Function GetMatchconfigurationAttributes(Addinfo As String, Optional filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing) As cls_JSON_Matchconfiguration.JSON_MatchConfigurationAttributes
        Dim oSQL As String = ""
        Dim oDBRead As OleDbDataReader = Nothing
        Dim partij_info As String = ""
        Dim datumfilter As String = ""
        ' Which set of round settings applies: 1 regular, 2 semi-final, 3 final, and 0 when the
        ' GUID matches none of the three columns.
        Dim add_info_volgorde As Integer = 0
        Try
            ' The age-category table is left-joined so that the unqualified actief column can
            ' filter out inactive categories.
            oSQL = "Select lft.lftcat,lft.rondes,lft.tijd,lft.pauze,lft.blessure,lft.GDPenabled,lft.Maxpenalties,lft.tijdGDP,lft.PTG,UsePTG_SFF,lft.rondesfinale,lft.tijdfinale,lft.rondeshalvefinale,lft.tijdhalvefinale,lft.rules,GUID_lftklasserondes,GUID_lftklasserondesHF,GUID_lftklasserondesF " & _
                " from lftcatklasserondes lft left join leeftijdcategorien lc on lft.lftcat=lc.id " & _
                "where actief=true "
            Dim oCmd As New OleDbCommand
            ' With an empty Addinfo no GUID filter is added and every active row is read.
            If Addinfo <> "" Then
                ' InStr is 1-based, so for "105_abc" filterpos is 4, partij_info becomes "105" and
                ' Addinfo becomes "abc". Without an underscore filterpos is 0 and Substring(0, -1)
                ' throws, which ends in the Catch block.
                Dim filterpos As Integer = InStr(Addinfo, "_")
                partij_info = Addinfo.Substring(0, filterpos - 1)
                Addinfo = Addinfo.Substring(filterpos)
                ' The same GUID is bound three times because OleDb placeholders are positional, so
                ' one value is needed per question mark.
                oSQL += " and (GUID_lftklasserondes=? or GUID_lftklasserondesHF=? or GUID_lftklasserondesF=?)"
                oCmd.Parameters.AddWithValue("@guid", Addinfo)
                oCmd.Parameters.AddWithValue("@guidHF", Addinfo)
                oCmd.Parameters.AddWithValue("@guidF", Addinfo)
            End If
            oSQL += " order by lft.id asc"
            oCmd.CommandText = oSQL
            oCmd.Connection = cn
            oDBRead = oCmd.ExecuteReader
            ' The selected date from the main form is inserted as a literal between # delimiters.
            ' It limits the weight-class lookup inside the loop to matches on that day.
            datumfilter = " and speeldatum=#" & ConvertDate(WS_Main_public.cmbDatum.Text) & "#"

            If Not oDBRead.HasRows Then
                Return Nothing
            End If
            ' Every row read below writes into this single object, so when several rows qualify
            ' the values from the last row are kept.
            Dim oMatchconfiguration As New cls_JSON_Matchconfiguration.JSON_MatchConfigurationAttributes
            oMatchconfiguration.timing = New cls_JSON_Lookup.JSON_Timing
            oMatchconfiguration.thresholds = New cls_JSON_Lookup.JSON_Thresholds
            oMatchconfiguration.goldenPoint = New cls_JSON_Lookup.JSON_GoldenPoint
            oMatchconfiguration.videoReplayQuota = New cls_JSON_Lookup.JSON_VideoReplayQuota
            With oDBRead
                While .Read
                    ' add_info_volgorde is not reset between rows, so a value set on one row
                    ' carries into later rows that match none of the GUID columns.
                    If Addinfo = oDBRead.Item("GUID_lftklasserondes") Then
                        add_info_volgorde = 1
                    End If
                    If Addinfo = oDBRead.Item("GUID_lftklasserondesHF") Then
                        add_info_volgorde = 2
                    End If
                    If Addinfo = oDBRead.Item("GUID_lftklasserondesF") Then
                        add_info_volgorde = 3
                    End If
                    ' check default settings for category
                    If IsDBNull(oDBRead.Item("rondes")) Or IsDBNull(oDBRead.Item("tijd")) Then
                        MsgBox("Invalid match configuration. Rounds and/or times are missing or invalid. Please check!", vbCritical + vbOKOnly + vbSystemModal)
                        Return Nothing
                    End If
                    ' check default settings for category
                    If IsDBNull(oDBRead.Item("rondeshalvefinale")) Or IsDBNull(oDBRead.Item("tijdhalvefinale")) Then
                        MsgBox("Invalid match configuration for semi finals. Rounds and/or times are missing or invalid. Please check!", vbCritical + vbOKOnly + vbSystemModal)
                        Return Nothing
                    End If
                    ' check default settings for category
                    If IsDBNull(oDBRead.Item("rondesfinale")) Or IsDBNull(oDBRead.Item("tijdfinale")) Then
                        MsgBox("Invalid match configuration for finals. Rounds and/or times are missing or invalid. Please check!", vbCritical + vbOKOnly + vbSystemModal)
                        Return Nothing
                    End If
                    If IsDBNull(oDBRead.Item("pauze")) Or IsDBNull(oDBRead.Item("blessure")) Then
                        ' 8192 + 16 is vbSystemModal + vbCritical, the same style as the other
                        ' messages minus the OK-only flag.
                        MsgBox("Invalid match configuration for break and/or injury times. Please check!", 8192 + 16)
                        Return Nothing
                    End If
                    If IsDBNull(oDBRead.Item("MaxPenalties")) Then
                        MsgBox("Invalid match configuration for number of GamJeoms. Default will be 5. Please check!", vbCritical + vbOKOnly + vbSystemModal)
                        Return Nothing
                    End If

                    ' A penalty limit of 0 is rejected just like a missing one.
                    If oDBRead.Item("MaxPenalties") = 0 Then
                        MsgBox("Invalid match configuration for number of GamJeoms. Default will be 5. Please check!", vbCritical + vbOKOnly + vbSystemModal)
                        Return Nothing
                    End If

                    ' A null or 0 rules value means conventional scoring, and any other number
                    ' means best of three.
                    Dim oRegels As Integer = CInt(IIf(IsDBNull(oDBRead.Item("rules")), 0, oDBRead.Item("rules")))
                    oMatchconfiguration.rules = IIf(oRegels = 0, "CONVENTIONAL", "BESTOF3")
                    ' set round and times based upon (partly) final
                    If add_info_volgorde = 1 Then
                        oMatchconfiguration.rounds = oDBRead.Item("rondes")
                        oMatchconfiguration.timing.round = maakrondetijd(oDBRead.Item("tijd"))
                    ElseIf add_info_volgorde = 2 Then
                        oMatchconfiguration.rounds = oDBRead.Item("rondeshalvefinale")
                        oMatchconfiguration.timing.round = maakrondetijd(oDBRead.Item("tijdhalvefinale"))
                    ElseIf add_info_volgorde = 3 Then
                        oMatchconfiguration.rounds = oDBRead.Item("rondesfinale")
                        oMatchconfiguration.timing.round = maakrondetijd(oDBRead.Item("tijdfinale"))
                    End If
                    oMatchconfiguration.timing.rest = maakrondetijd(oDBRead.Item("pauze"))
                    oMatchconfiguration.timing.injury = maakrondetijd(oDBRead.Item("blessure"))

                    ' connection_info is compared against speeltijd to find the weight class of
                    ' this specific match.
                    Dim connection_info As String = maak_partijcode(partij_info)
                    oSQL = "Select Daedovest,daedohead,daedobody," & _
                        "Daedovest2,daedohead2,daedobody2," & _
                        "KPPVest,KPPBody,KPPHead" & _
                        " from ((toernooiindex TI left join poule_indeling PI on TI.dln=PI.pouledln) " & _
                        " left join speelklasse SP on SP.speelklasseID=PI.gewichtsklasse) where speeltijd=? " & datumfilter
                    Dim oCmdContact As New OleDbCommand(oSQL, cn)
                    oCmdContact.Parameters.AddWithValue("@speeltijd", connection_info)
                    Dim oDBContact As OleDbDataReader = oCmdContact.ExecuteReader
                    Dim pintbaan As String = partij_info
                    ' A leading letter is turned into a digit by subtracting 16 from its character
                    ' code: "A" (65) becomes "1" (49) and "B" becomes "2". For example, "B05"
                    ' becomes "205".
                    If pintbaan.Substring(0, 1) >= "A" Then pintbaan = Chr(Asc(pintbaan.Substring(0, 1)) - 16) & pintbaan.Substring(1)
                    ' The court number is what remains after dropping the last two characters, or
                    ' the last four when the code contains a dot. For "205" that is Substring(0,
                    ' 1) = "2", so court 2.
                    If InStr(partij_info, ".") = 0 Then
                        oSQL = "Select EBP,DaedoGEN from banen where baan=" & CInt(pintbaan.Substring(0, pintbaan.Length - 2))
                    Else
                        oSQL = "Select EBP,DaedoGEN from banen where baan=" & CInt(pintbaan.Substring(0, pintbaan.Length - 4))
                    End If
                    Dim oDBcourt As OleDbDataReader = New OleDbCommand(oSQL, cn).ExecuteReader
                    oSQL = "Select * from toernooitkw"
                    ' toernooitkw is read as a single row of tournament-wide settings, and only
                    ' its first row is used.
                    Dim oDBTKW As OleDbDataReader = New OleDbCommand(oSQL, cn).ExecuteReader
                    oDBContact.Read()
                    oDBcourt.Read()
                    oDBTKW.Read()
                    ' Daedo thresholds apply only when the court's EBP is 3 and both Daedo flags
                    ' in the tournament settings are true. The DaedoGEN column then chooses
                    ' between the GEN1 and GEN2 columns.
                    If oDBcourt.Item("EBP") = 3 And (oDBTKW.Item("Daedoconnection") = True And oDBTKW.Item("PSSWTProtocolDaedo")) = True Then
                        If oDBcourt.Item("Daedogen") = 1 Then
                            If IsDBNull(oDBContact.Item("Daedobody")) Then
                                MsgBox("Invalid Daedo GEN1 configuration in weightclasses. Please check and correct!", vbCritical + vbOKOnly + vbSystemModal)
                                Return Nothing
                            End If
                            ' Body must be present, as checked above, while a missing head
                            ' threshold falls back to 5.
                            If Not IsDBNull(oDBContact.Item("Daedobody")) Then oMatchconfiguration.thresholds.body = oDBContact.Item("Daedobody") Else oMatchconfiguration.thresholds.body = 0
                            If Not IsDBNull(oDBContact.Item("Daedohead")) Then oMatchconfiguration.thresholds.head = oDBContact.Item("Daedohead") Else oMatchconfiguration.thresholds.head = 5
                        ElseIf oDBcourt.Item("DaedoGEN") = 2 Then
                            If IsDBNull(oDBContact.Item("Daedobody2")) Then
                                MsgBox("Invalid Daedo GEN2 configuration in weightclasses. Please check and correct!", vbCritical + vbOKOnly + vbSystemModal)
                                Return Nothing
                            End If
                            If Not IsDBNull(oDBContact.Item("Daedobody2")) Then oMatchconfiguration.thresholds.body = oDBContact.Item("Daedobody2") Else oMatchconfiguration.thresholds.body = 0
                            If Not IsDBNull(oDBContact.Item("Daedohead2")) Then oMatchconfiguration.thresholds.head = oDBContact.Item("Daedohead2") Else oMatchconfiguration.thresholds.head = 5
                        End If

                    ElseIf oDBcourt.Item("EBP") = 5 And (oDBTKW.Item("KPPconnection") And oDBTKW.Item("PSSWTProtocolKPP") = True) Then
                        If IsDBNull(oDBContact.Item("KPPbody")) Then
                            MsgBox("Invalid KP&P configuration in weightclasses. Please check and correct!", vbCritical + vbOKOnly + vbSystemModal)
                            Return Nothing
                        End If
                        ' A missing head value falls back to 1. The body fallback of 10 cannot be
                        ' reached after the check above.
                        If Not IsDBNull(oDBContact.Item("KPPbody")) Then oMatchconfiguration.thresholds.body = oDBContact.Item("KPPbody") Else oMatchconfiguration.thresholds.body = 10
                        If Not IsDBNull(oDBContact.Item("KPPHead")) Then oMatchconfiguration.thresholds.head = oDBContact.Item("KPPHead") Else oMatchconfiguration.thresholds.head = 1
                    End If

                    ' assign custom values
                    oMatchconfiguration.videoReplayQuota.home = oDBTKW.Item("VRQuota")
                    oMatchconfiguration.videoReplayQuota.away = oDBTKW.Item("VRQuota")
                    If Not IsDBNull(oDBRead.Item("MaxPenalties")) Then oMatchconfiguration.maxPenalties = oDBRead.Item("MaxPenalties") Else oMatchconfiguration.maxPenalties = 5

                    ' Golden point is used only under conventional rules. Best of three forces it
                    ' off with a zero time.
                    If oRegels = 0 Then
                        oMatchconfiguration.goldenPoint.enabled = oDBRead.Item("GDPenabled")
                        oMatchconfiguration.goldenPoint.time = maakrondetijd(oDBRead.Item("tijdGDP"))
                    Else
                        oMatchconfiguration.goldenPoint.enabled = False
                        oMatchconfiguration.goldenPoint.time = "00:00"
                    End If
                    ' The gap rule is the same for both rule sets. Regular rounds take PTG, with
                    ' null as 0. Semi-finals and finals use PTG only when UsePTG_SFF is 1 or null,
                    ' and otherwise 99.
                    If oMatchconfiguration.rules <> "BESTOF3" Then
                        If add_info_volgorde = 1 Then
                            oMatchconfiguration.maxDifference = CInt(IIf(IsDBNull(oDBRead.Item("PTG")), 0, oDBRead.Item("PTG")))
                        ElseIf add_info_volgorde = 2 Or add_info_volgorde = 3 Then
                            If Not IsDBNull(oDBRead.Item("UsePTG_SFF")) Then
                                If oDBRead.Item("UsePTG_SFF") = 1 Then
                                    oMatchconfiguration.maxDifference = CInt(IIf(IsDBNull(oDBRead.Item("PTG")), 0, oDBRead.Item("PTG")))
                                Else
                                    oMatchconfiguration.maxDifference = 99
                                End If
                            Else
                                oMatchconfiguration.maxDifference = CInt(IIf(IsDBNull(oDBRead.Item("PTG")), 0, oDBRead.Item("PTG")))
                            End If
                        End If
                    Else
                        ' The null-to-0 conversion of PTG is done once here and reused by every
                        ' branch below.
                        Dim value As Integer = CInt(IIf(IsDBNull(oDBRead.Item("PTG")), 0, oDBRead.Item("PTG")))
                        If add_info_volgorde = 1 Then
                            oMatchconfiguration.maxDifference = value
                        ElseIf add_info_volgorde = 2 Or add_info_volgorde = 3 Then
                            If Not IsDBNull(oDBRead.Item("UsePTG_SFF")) Then
                                If oDBRead.Item("UsePTG_SFF") = 1 Then
                                    oMatchconfiguration.maxDifference = value
                                Else
                                    oMatchconfiguration.maxDifference = 99
                                End If
                            Else
                                oMatchconfiguration.maxDifference = value
                            End If
                        End If
                    End If
                    ' The three inner readers are closed at the end of each row so that the next
                    ' iteration can open new ones on the same connection.
                    oDBContact.Close()
                    oDBcourt.Close()
                    oDBTKW.Close()
                End While
            End With
            oDBRead.Close()
            Return oMatchconfiguration

        Catch ex As Exception
            ' Every failure is logged, and the caller gets Nothing just as for an invalid
            ' configuration.
            LogError("WT Protocol Match configuration" & vbCrLf & vbCrLf & GetExceptionInfo(ex))
            ' Together with the message-box returns above, a Nothing result covers missing rows,
            ' invalid settings and exceptions alike.
            Return Nothing
        Finally
            ' The outer reader is closed whichever path leaves the Try block, so the shared
            ' connection is not left with an open reader.
            If oDBRead IsNot Nothing Then oDBRead.Close()
        End Try
    End Function

End Module
