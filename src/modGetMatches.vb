' GetMatches turns an Addinfo selector plus filter and sort strings into one query over
' toernooiindex, and wraps each row as a match with its competitors, participants, event, match
' configuration and referee assignment. Addinfo yields a day number and match code, the ordered
' dates in dagen map that day to a date, and filters and sorts become SQL text with positional ?
' parameters. Parameters must be added in placeholder order: the match code first, then the
' filters in request order. The result is the container passed through cleanUpjson, the text "204
' No Content" when nothing qualifies, or Nothing for a bad day number or a failure in the main
' query block.
Imports System.Data.OleDb

Imports All_JSON_Classes
Module modGetMatches
	Public Function GetMatches(Addinfo As String, Optional filters As List(Of String) = Nothing _
	 , Optional includes As List(Of String) = Nothing _
	, Optional sorting As List(Of String) = Nothing) As Object
		' transform the data in the rawcommand Into a variable containing the fields which needs To be converted 
		Dim strsql As String = ""
		Dim CurrentDay As String = ""
		Dim CurrentDate As DateTime = SpeelDatum

		Dim speeldatumlijst As New List(Of Date)
		Dim ad As OleDbDataReader
		Dim MatchnoStr As String = ""
		Dim strPartijcode As String = ""
		Dim filterstr As String = ""
		Dim sortstr As String = ""
		' Values for the ? placeholders in filterstr, kept in the order their placeholders are
		' appended.
		Dim filterparams As New List(Of Object)
		Dim daedoReader As OleDbDataReader

		Try
			' A bare number selects one match without a day, so the query and the start times fall
			' back to the date chosen in cmbDatum.
			If IsNumeric(Addinfo) Then
				MatchnoStr = Addinfo
				CurrentDay = ""
				strPartijcode = maak_partijcode(MatchnoStr)
			End If
		Catch ex As Exception
		End Try

		' The day form takes one character at position 4 as the day and everything from position 6
		' as the match number, e.g. "day2-15" gives day "2" and match "15", so only single-digit
		' days fit.
		If InStr(Addinfo, "day") <> 0 Then
			CurrentDay = Mid(Addinfo, 4, 1)
			MatchnoStr = Mid(Addinfo, 6)
			strPartijcode = maak_partijcode(MatchnoStr)
		End If

		' Ascending order makes day N the (N-1)th entry, e.g. day "1" maps to speeldatumlijst(0).
		strsql = "Select * from dagen order by datum asc"

		' Every playing date is read in ascending order; with no rows the list stays empty and any
		' day selector then fails the lookup.
		daedoReader = New OleDbCommand(strsql, cn).ExecuteReader
		If daedoReader.HasRows Then
			With daedoReader
				While .Read()
					speeldatumlijst.Add(daedoReader("datum"))
				End While
			End With
		End If
		daedoReader.Close()

		If CurrentDay <> "" Then
			Try
				' Bad input throws here: with three dates, "day5" asks for index 4 and "day0" for
				' index -1, and a non-digit day fails CInt; each case returns Nothing before
				' matches are queried.
				CurrentDate = speeldatumlijst.Item(CInt(CurrentDay) - 1)
			Catch ex As Exception
				Return Nothing
			End Try
		End If

		Try
			' Filters are matched on their lowercased key, and unknown keys add nothing; a known
			' key with no "=" leaves filterpart one element long, so reading filterpart(1) throws
			' and the outer handler returns Nothing.
			If filters IsNot Nothing AndAlso filters.Count <> 0 Then
				For Each filter As String In filters
					' The text is lowercased, then brackets, their URL-encoded forms and the word
					' "filter" are stripped before splitting, e.g. "filter[mat]=3" becomes ("mat",
					' "3").
					Dim filterpart = Split(Replace(Replace(Replace(Replace(Replace(LCase(filter), "]", ""), "[", ""), "%5d", ""), "%5b", ""), "filter", ""), "=")
					'[filter]=[class]="Gevorderd"
					'[filter]=[rank]="Purple Belt"
					'[filter]=[penaltyincurred]="false"
					'[filter]=[technicalpoints]=2
					'[filter]=[phase]="Eliminations"
					If filterpart(0) = "mat" Then
						' A non-numeric mat value makes CInt throw, which also ends in Nothing.
						filterstr = filterstr & " and speelveld =?"
						filterparams.Add(CInt(filterpart(1)))
					End If

					' Status values add fixed SQL with no parameter: "available" and "scheduled"
					' give the same condition, "delayed" and "rescheduled" need a non-empty
					' origfightno, and any other status adds nothing.
					If filterpart(0) = "status" Then
						If filterpart(1) = "available" Then
							filterstr = filterstr & " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
						End If

						If filterpart(1) = "scheduled" Then
							filterstr = filterstr & " and winnaar<>'1' and winnaar <>'2' and speler1>0 and speler2>0 "
						End If

						If filterpart(1) = "delayed" Or filterpart(1) = "rescheduled" Then
							filterstr = filterstr & " and origfightno <>'' and origfightno is not null and speler1>0 and speler2>0 "
						End If

						If filterpart(1) = "finished" Then
							filterstr = filterstr & " and (winnaar='1' or winnaar='2') and speler1>0 and speler2>0 "
						End If
					End If

					If filterpart(0) = "competitor" Then
						' Two placeholders need the value twice, keeping the parameter count equal
						' to the placeholder count.
						filterstr = filterstr & " and (GAL1=? or GAL2=?)"
						filterparams.Add(filterpart(1))
						filterparams.Add(filterpart(1))
					End If

					If filterpart(0) = "event" Then
						' Keeps the text after the first "-", appends "Kg" and turns "u" into "-",
						' e.g. "x-u58" becomes "-58Kg". It is matched as a substring of fullname,
						' and the first matching poule is used; with none, no match qualifies.
						Dim filterevent As String = Mid(filterpart(1), InStr(filterpart(1), "-") + 1) & "Kg"
						filterevent = Replace(filterevent, "u", "-")
						' strsql is borrowed for this lookup and rebuilt from scratch before the
						' main query, so this text never reaches it.
						strsql = "select * from poule_indeling where instr(fullname,?) >0 "
						Dim eventcommand As New OleDbCommand(strsql, cn)
						eventcommand.Parameters.AddWithValue("?", filterevent)
						daedoReader = eventcommand.ExecuteReader
						Dim Pouledln As String = ""
						If daedoReader.Read() Then Pouledln = daedoReader("pouledln")
						daedoReader.Close()

						filterstr = filterstr & " And dln=?"
						filterparams.Add(Pouledln)
					End If

					If filterpart(0) = "phase" Then
						' Only "qf" and "sf" are translated, to "KF" and "HF"; other phases are
						' compared in their lowercased form.
						If filterpart(1) = "qf" Then
							filterpart(1) = "KF"
						ElseIf filterpart(1) = "sf" Then
							filterpart(1) = "HF"
						End If
						filterstr = filterstr & " And rondenaam=?"
						filterparams.Add(filterpart(1))
					End If
				Next
			End If

			' Sort keys are compared exactly, without the lowercasing filters get; each recognised
			' key adds to one ORDER BY, comma-separated after the first, and a list with no
			' recognised key leaves the query unordered.
			If sorting IsNot Nothing AndAlso sorting.Count <> 0 Then
				For Each sort In sorting
					'sort = [order]=partijstart
					'sort = [order]=rondenaam
					'sort = [order]=-mat
					If sort = "mat" Then
						If sortstr = "" Then
							sortstr = " order by "
						Else
							sortstr = sortstr & ","
						End If
						' The speeltijd key is text from characters 1-2, then 4-5, then character
						' 3 or "0" when it is a colon, e.g. "12:34" becomes "12340" and "12B34"
						' becomes "1234B"; it sorts as text.
						sortstr = sortstr & " speelveld asc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
					End If
					' Only the mat direction flips; the speeltijd key still sorts ascending.
					If sort = "-mat" Then
						If sortstr = "" Then
							sortstr = " order by "
						Else
							sortstr = sortstr & ","
						End If

						sortstr = sortstr & " speelveld desc,(left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc"
					End If
					If sort = "estimated" Then
						If sortstr = "" Then
							sortstr = " order by "
						Else
							sortstr = sortstr & ","
						End If
						sortstr = sortstr & " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) desc"
					End If
					If sort = "scheduled" Then
						If sortstr = "" Then
							sortstr = " order by "
						Else
							sortstr = sortstr & ","
						End If
						sortstr = sortstr & " (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
					End If
				Next
			Else
				' With no sort list, the order matches the "scheduled" key.
				sortstr = sortstr & " order by (left(speeltijd,2) & mid(speeltijd,4,2) & iif(mid(speeltijd,3,1)=':','0',mid(speeltijd,3,1))) asc,partijstart asc"
			End If

			' The value comes from the VB registry settings store and is pasted into TOP, capping
			' how many matches return; with nothing stored it gives "Select top 5".
			DaedoFightLimit = GetSetting("TP4_webserver", "Algemeen", "NoOfFights", "5")

			strsql = "Select top " & DaedoFightLimit &
				" volgnummer,speelveld,dln,speeltijd,winnaar,origfightno,partijstart,itemdata,pi.fullname,pi.geslacht," _
				& "tn1.startnummer As startnummer1, tn2.startnummer As startnummer2," _
			 & "tn1.naam_in_toernooi As naam_in_toernooi1,tn1.gal As GAL1,tn2.gal As GAL2,tn2.naam_in_toernooi As naam_in_toernooi2,tn1.nationaliteit As nationaliteit1,tn2.nationaliteit As nationaliteit2,"

			strsql = strsql & "speler1, speler2, rondenaam, daedobody, daedohead, daedobody2, daedohead2, rondes, rondesfinale, tijd, tijdfinale, rondeshalvefinale, tijdhalvefinale, tijdGDP, GDPEnabled, PTG, pauze, blessure, GUID_poule,GUID_lftklasserondes,GUID_lftklasserondesHF,GUID_lftklasserondesF,pouletype "

			' Every join is a left join, so a match row survives when its players, poule or class
			' rows are missing, and their columns come back null.
			strsql = strsql & "from (((((toernooiindex tx left join toernooideelnemers tn1 On tn1.startnummer=tx.speler1) "
			strsql = strsql & "left join toernooideelnemers tn2 On tn2.startnummer=tx.speler2) "
			strsql = strsql & "left join poule_indeling pi On pi.pouledln=tx.dln) "
			strsql = strsql & "left join speelklasse sp On sp.speelklasseid=pi.gewichtsklasse ) "
			' lft rows match where klasse and lftcat are one higher than the poule's klasse and
			' leeftijdcategorie.
			strsql = strsql & "left join lftcatklasserondes lft On (lft.klasse=pi.klasse+1 And lft.lftcat=pi.leeftijdcategorie+1)) "
			If CurrentDay <> "" Then
				' The chosen date goes in as a month-first #MM/dd/yyyy# literal, and
				' categoriegroep is concatenated into the text rather than passed as a parameter.
				strsql = strsql & "where categorie='" & categoriegroep & "' and SpeelDatum =#" & Format(CurrentDate, "MM/dd/yyyy") & "#"
			Else
				strsql = strsql & "where categorie='" & categoriegroep & "' and speeldatum=#" & ConvertDate(WS_Main_public.cmbDatum.Text) & "#"
			End If

			If strPartijcode <> "" Then
				' This placeholder precedes every filter placeholder in the text, so its value
				' must be added to the command first.
				strsql = strsql & " And tx.speeltijd=?"
			End If


			strsql = strsql & filterstr

			If sortstr <> "" Then
				strsql = strsql & sortstr
			End If

			Dim matchcommand As New OleDbCommand(strsql, cn)
			If strPartijcode <> "" Then
				matchcommand.Parameters.AddWithValue("?", strPartijcode)
			End If
			For Each filterparam In filterparams
				matchcommand.Parameters.AddWithValue("?", filterparam)
			Next
			ad = matchcommand.ExecuteReader


			If ad.HasRows = False Then
				ad.Close()
				' Callers therefore receive this text, Nothing, or the cleaned container.
				Return "204 No Content"
			End If

			Dim JSON_Container = New JSON_Container
			Dim JSON_Data As New List(Of Object)
			Dim JSON_Included As New List(Of Object)
			Dim mycats As New List(Of cls_JSON_Match.JSON_Match)

			If ad.HasRows Then
				Dim entriesinarray As Integer = 0

				With ad
					While .Read()
						' A GAL of at least four characters is the competitor id; otherwise the
						' start number is prefixed, e.g. a blank GAL with startnummer 17 gives
						' "TPL-17". This id keys the relationships, competitors and participants
						' alike.
						Dim homecompetitor As String = IIf(ad("gal1").ToString.Length >= 4, ad("GAL1").ToString, "TPL-" & ad("startnummer1"))
						Dim awaycompetitor As String = IIf(ad("gal2").ToString.Length >= 4, ad("GAL2").ToString, "TPL-" & ad("startnummer2"))

						Dim rondenaam As String
						' A pouletype of 0 names the phase from the row's rondenaam; any other
						' type passes "R1" with the last argument 1.
						If ad("pouletype") = 0 Then
							rondenaam = Maak_RondenaamWT(ad("rondenaam").ToString, ad("dln").ToString, 1, 0)
						Else
							rondenaam = Maak_RondenaamWT("R1", ad("dln").ToString, 1, 1)
						End If

						Dim MatchStatus As String
						If ad("winnaar") = "1" Or ad("winnaar") = "2" Then MatchStatus = "FINISHED" Else MatchStatus = "SCHEDULED"
						Dim Partijstart As String = ad("partijstart") & ""
						' An empty start time defaults to "09:00", and that one time fills the
						' scheduled, estimated and actual start.
						If Partijstart = "" Then Partijstart = "09:00"
						Dim rondecode As String = ad("rondenaam").ToString
						Dim JSON_MatchConfigurationID As String = ""

						' The configuration id pairs the match code with one of three round GUIDs
						' chosen by the raw round code: "F" takes the final column, "HF" the HF
						' column, and any other code the general column.
						If rondecode = "F" Then
							JSON_MatchConfigurationID = Partijcode(ad("speeltijd").ToString) & "_" & ad("GUID_lftklasserondesF")
						ElseIf rondecode = "HF" Then
							JSON_MatchConfigurationID = Partijcode(ad("speeltijd").ToString) & "_" & ad("GUID_lftklasserondesHF")
						Else
							JSON_MatchConfigurationID = Partijcode(ad("speeltijd").ToString) & "_" & ad("GUID_lftklasserondes")
						End If

						Dim JSON_ID As String = Partijcode(ad("speeltijd").ToString)

						' Result fields stay empty and score, penalties and round start at zero;
						' none of them are read from the row.
						Dim myMatch As New cls_JSON_Match.JSON_Match With {
						.type = "matches",
						.id = JSON_ID,
						.attributes = New cls_JSON_Match.JSON_MatchAttributes With {
						.mat = Integer.Parse(ad("speelveld").ToString),
						 .number = JSON_ID,
						 .phase = rondenaam,
						.schedule = New cls_JSON_Lookup.JSON_Schedule With {.status = MatchStatus, .scheduledStart = maakProtocoldatumtijd(CurrentDate, Partijstart), .estimatedStart = maakProtocoldatumtijd(CurrentDate, Partijstart), .actualStart = maakProtocoldatumtijd(CurrentDate, Partijstart)},
						.result = New cls_JSON_Lookup.JSON_Result With {.status = Nothing, .decision = Nothing, .homeType = Nothing, .awayType = Nothing},
						.score = New cls_JSON_Lookup.JSON_Score With {.home = 0, .away = 0},
						.penalties = New cls_JSON_Lookup.JSON_Penalties With {.home = 0, .away = 0},
						.round = 0,
						.roundTime = Nothing
							},
						.relationships = New cls_JSON_Relationships.JSON_Match_Relationships With {
						.homeCompetitor = New cls_JSON_Relationship.JSON_Match_HomeCompetitor_Relationship With {.data = New cls_JSON_Competitor.JSON_CompetitorData With {.type = "competitors", .id = homecompetitor}},
						.awayCompetitor = New cls_JSON_Relationship.JSON_Match_AwayCompetitor_Relationship With {.data = New cls_JSON_Competitor.JSON_CompetitorData With {.type = "competitors", .id = awaycompetitor}},
						.event = New cls_JSON_Relationship.JSON_Match_Event_Relationship With {.data = New cls_JSON_Event.JSON_EventData() With {.type = "events", .id = ad("GUID_poule").ToString}},
						.matchConfiguration = New cls_JSON_Relationship.JSON_Match_MatchConfiguration_Relationship With {.data = New cls_JSON_Matchconfiguration.JSON_MatchConfigurationData() With {.type = "match-configurations", .id = JSON_MatchConfigurationID}},
						.refereeAssignment = New cls_JSON_Relationship.JSON_Match_RefereeAssignment_Relationship With {.data = New cls_JSON_RefereeAssignment.JSON_RefereeAssignmentData() With {.type = "match-referee-assignments", .id = JSON_ID}}
									}
												 }
						' Each match gets its own list of related objects, so a competitor playing
						' several matches appears in several lists.
						Dim included As New List(Of Object) From {
						New cls_JSON_Competitor.JSON_Competitor With {.type = "competitors", .id = homecompetitor, .attributes = GetCompetitorAttributes(homecompetitor, Nothing, Nothing)},
						New cls_JSON_Competitor.JSON_Competitor With {.type = "competitors", .id = awaycompetitor, .attributes = GetCompetitorAttributes(awaycompetitor, Nothing, Nothing)},
						New cls_JSON_Matchconfiguration.JSON_MatchConfiguration With {.type = "match-configurations", .id = JSON_MatchConfigurationID, .attributes = GetMatchconfigurationAttributes(JSON_MatchConfigurationID, Nothing, Nothing)},
						New cls_JSON_Event.JSON_Event With {.type = "events", .id = ad("GUID_poule").ToString, .attributes = GetEventAttributes(ad("dln").ToString, Nothing, Nothing)},
						New cls_JSON_Participant.JSON_Participant With {.type = "participants", .id = homecompetitor, .attributes = GetParticipantAttributes(homecompetitor, Nothing, Nothing)},
						New cls_JSON_Participant.JSON_Participant With {.type = "participants", .id = awaycompetitor, .attributes = GetParticipantAttributes(awaycompetitor, Nothing, Nothing)}
							}
						included.Add(New cls_JSON_RefereeAssignment.JSON_RefereeAssignment With {.type = "match-referee-assignments", .id = Partijcode(ad("speeltijd").ToString), .attributes = GetRefereeAssignmentAttributes(JSON_ID, Nothing, Nothing, False, True)})


						' Add the data to the collection 
						' and save the element, to add relevant associated data
						JSON_Data.Add(myMatch)
						' The whole list is added as one element, so included holds one inner list
						' per match, in the same order as data.
						JSON_Included.Add(included)
						JSON_Container.data = JSON_Data
						JSON_Container.included = JSON_Included
						entriesinarray += 1
					End While
				End With
				JSON_Container.data = JSON_Data
				JSON_Container.included = JSON_Included
				daedoReader.Close()

				' A failure while closing is ignored, so the built result is still returned.
				Try
					ad.Close()
				Catch ex As Exception
				End Try
			End If

			Return cleanUpjson(JSON_Container)
		Catch ex As Exception
			' Any failure is logged and makes the function return Nothing.
			LogError("WT protocol Matches" & vbCrLf & vbCrLf & ex.GetBaseException.ToString)
			Return Nothing
		End Try
	End Function

End Module
