''' <summary>
''' Turns round codes into display names for tournament brackets and schedules, reading its inputs
''' from database tables. Maak_RondenaamWT works out the size of a direct-elimination bracket from
''' counts in the draw's schema and participant tables. It then maps a round code such as R1 to a
''' label for that size, in short or long form, so the same code can name a different round
''' depending on how many players are entered. maak_ronde_naam picks Dutch, English or French from
''' the language column of the first toernooitkw row, the global programmaversie and a printing
''' flag, then looks the code up in that language's list. Each function opens its own data readers
''' and closes them before returning.
''' </summary>
Module modRondenaam
    ''' <summary>
    ''' Returns F at once for pouletype 1; otherwise it derives a bracket tier from the draw's data
    ''' and maps Afkorting to that tier's label, abbreviated when soort is 1 and spelled out when
    ''' soort is 2. A code with no entry for the tier falls through to the knockout codes (KF, HF,
    ''' F, 34 and their variants), and failing those the result is an empty string; Undefined comes
    ''' back only if the participant count gives no row.
    ''' </summary>
    Public Function Maak_RondenaamWT(ByVal Afkorting As String, ByVal dln As String, ByVal soort As Integer, ByVal pouletype As Integer) As String
        Dim aantal_1 As Integer
        Dim aantal_2 As Integer
        Dim aantaldln As Integer
        Dim totaal As Integer

        ' Pouletype 1 is named as the final without touching the database.
        If pouletype = 1 Then
            'Finale
            Maak_RondenaamWT = "F"
        Else

            'directe eliminatie
            dln = Replace(dln, "]", "")
            Dim rs3 As OleDb.OleDbDataReader
            ' Counts first-round schema slots whose first player field starts with D; the next
            ' query does the same for the second player field, and their sum becomes the starting
            ' totaal.
            rs3 = New OleDb.OleDbCommand("Select count(1) as aantal from [schema-" & dln & "] D1 where left(speler1,1)='D' and rondenummer=1", cn).ExecuteReader
            If rs3.HasRows Then
                rs3.Read()
                ' If no row is read, aantal_1 keeps its default of 0, and the same holds for
                ' aantal_2 below.
                aantal_1 = rs3("aantal")
            End If
            rs3.Close()
            rs3 = New OleDb.OleDbCommand("Select count(1) as aantal from [schema-" & dln & "] D1 where left(speler2,1)='D' and rondenummer=1", cn).ExecuteReader
            If rs3.HasRows Then
                rs3.Read()
                aantal_2 = rs3("aantal")
            End If
            rs3.Close()
            totaal = aantal_1 + aantal_2

            ' Counts participants whose weight check passed, joining the draw's participant table
            ' to the tournament participant list on start number.
            rs3 = New OleDb.OleDbCommand("Select count(1) as aantal from [deelnemers-" & dln & "] D1 left join toernooideelnemers TN on D1.startnummer=TN.startnummer where gewichtok=true", cn).ExecuteReader
            If rs3.HasRows Then
                rs3.Read()
                aantaldln = rs3("aantal")
                rs3.Close()
                ' The tier uses the larger of the two counts, so a schema with more D slots than
                ' weighed-in participants still gets a bracket big enough to hold it.
                If aantaldln < totaal Then
                    aantaldln = totaal
                End If

                ' Maps the count to half the bracket size, the largest power of two strictly below
                ' it, capped at 128: 20 players give 16, so R1 becomes R32, while exactly 16
                ' players give 8 and R1 becomes R16. Because aantaldln is already at least totaal,
                ' and each earlier branch fails only when aantaldln is at or below its bound, the
                ' totaal tests always hold when reached. Two or fewer players give 1, which
                ' matches no tier below.
                If aantaldln > 128 Then
                    totaal = 128
                ElseIf aantaldln > 64 And totaal <= 128 Then
                    totaal = 64
                ElseIf aantaldln > 32 And totaal <= 64 Then
                    totaal = 32
                ElseIf aantaldln > 16 And totaal <= 32 Then
                    totaal = 16
                ElseIf aantaldln > 8 And totaal <= 16 Then
                    totaal = 8
                ElseIf aantaldln > 4 And totaal <= 8 Then
                    totaal = 4
                ElseIf aantaldln > 2 And totaal <= 4 Then
                    totaal = 2
                ElseIf aantaldln <= 2 Then
                    totaal = 1
                End If


                ' Preset empty result, returned when neither the tier table nor the knockout codes
                ' match Afkorting.
                Maak_RondenaamWT = ""

                ' Within a tier, each later R code halves the label down to R16. Larger tiers
                ' handle more R codes: tier 128 runs R1 to R5, from R256 down to R16, while tiers
                ' 4 and 2 name only R1, as QF and SF.
                If soort = 1 Then
                    'afkorting
                    If totaal = 128 Then
                        If Afkorting = "R1" Then
                            Return "R256"
                        ElseIf Afkorting = "R2" Then
                            Return "R128"
                        ElseIf Afkorting = "R3" Then
                            Return "R64"
                        ElseIf Afkorting = "R4" Then
                            Return "R32"
                        ElseIf Afkorting = "R5" Then
                            Return "R16"
                        End If
                    ElseIf totaal = 64 Then
                        If Afkorting = "R1" Then
                            Return "R128"
                        ElseIf Afkorting = "R2" Then
                            Return "R64"
                        ElseIf Afkorting = "R3" Then
                            Return "R32"
                        ElseIf Afkorting = "R4" Then
                            Return "R16"
                        End If
                    ElseIf totaal = 32 Then
                        If Afkorting = "R1" Then
                            Return "R64"
                        ElseIf Afkorting = "R2" Then
                            Return "R32"
                        ElseIf Afkorting = "R3" Then
                            Return "R16"
                        End If
                    ElseIf totaal = 16 Then
                        If Afkorting = "R1" Then
                            Return "R32"
                        ElseIf Afkorting = "R2" Then
                            Return "R16"
                        End If
                    ElseIf totaal = 8 Then
                        If Afkorting = "R1" Then
                            Return "R16"
                        End If
                    ElseIf totaal = 4 Then
                        If Afkorting = "R1" Then
                            Return "QF"
                        End If
                    ElseIf totaal = 2 Then
                        If Afkorting = "R1" Then
                            Return "SF"
                        End If
                    End If
                    ' Knockout codes get the same label whatever the tier; the E variants and both
                    ' spellings of the bronze code share a label with their base code.
                    If Afkorting = "KF" Or Afkorting = "KFE" Then
                        Return "QF"
                    ElseIf Afkorting = "HF" Or Afkorting = "HFE" Then
                        Return "SF"
                    ElseIf Afkorting = "F" Then
                        Return "F"
                    ElseIf Afkorting = "34" Or Afkorting = "f34" Then
                        Return "BRZ"
                    End If
                ElseIf soort = 2 Then
                    'voluit
                    If totaal = 128 Then
                        ' The spelled-out table mirrors the abbreviated one but stops at tier 8,
                        ' so with tiers 4 and 2 only the knockout codes below give a name.
                        If Afkorting = "R1" Then
                            Return "Round of 256"
                        ElseIf Afkorting = "R2" Then
                            Return "Round of 128"
                        ElseIf Afkorting = "R3" Then
                            Return "Round of 64"
                        ElseIf Afkorting = "R4" Then
                            Return "Round of 32"
                        ElseIf Afkorting = "R5" Then
                            Return "Round of 16"
                        End If
                    ElseIf totaal = 64 Then
                        If Afkorting = "R1" Then
                            Return "Round of 128"
                        ElseIf Afkorting = "R2" Then
                            Return "Round of 64"
                        ElseIf Afkorting = "R3" Then
                            Return "Round of 32"
                        ElseIf Afkorting = "R4" Then
                            Return "Round of 16"
                        End If
                    ElseIf totaal = 32 Then
                        If Afkorting = "R1" Then
                            Return "Round of 64"
                        ElseIf Afkorting = "R2" Then
                            Return "Round of 32"
                        ElseIf Afkorting = "R3" Then
                            Return "Round of 16"
                        End If
                    ElseIf totaal = 16 Then
                        If Afkorting = "R1" Then
                            Return "Round of 32"
                        ElseIf Afkorting = "R2" Then
                            Return "Round of 16"
                        End If
                    ElseIf totaal = 8 Then
                        If Afkorting = "R1" Then
                            Return "Round of 16"
                        End If
                    End If
                    ' Long-form knockout labels; KF and KFE still give the short QF.
                    If Afkorting = "KF" Or Afkorting = "KFE" Then
                        Return "QF"
                    ElseIf Afkorting = "HF" Or Afkorting = "HFE" Then
                        Return "Semifinals"
                    ElseIf Afkorting = "F" Then
                        Return "Final"
                    ElseIf Afkorting = "34" Or Afkorting = "f34" Then
                        Return "Bronze"
                    End If
                End If
            Else
                ' Reached when the participant count gives no row; the reader is closed here
                ' because the Return skips the Close further down.
                rs3.Close()
                Return "Undefined"
            End If
            rs3.Close()

        End If


    End Function

    ''' <summary>
    ''' Gives the localized name of a round code, or an empty string when toernooitkw has no row, no
    ''' language branch applies, or the code has no entry in the chosen list. The ByRef parameters
    ''' are only read, never reassigned.
    ''' </summary>
    Public Function maak_ronde_naam(ByRef rondecode As String, ByRef afdrukken As Boolean) As String
        'Vertaled
        Dim rn As String = ""
        Dim rs1 As OleDb.OleDbDataReader

        ' Only the first row of toernooitkw is read; its taal column, together with
        ' programmaversie and afdrukken, picks the list.
        rs1 = New OleDb.OleDbCommand("Select * from toernooitkw", cn).ExecuteReader
        If rs1.HasRows Then
            rs1.Read()

            ' And binds tighter than Or, so Dutch is used when programmaversie is Nederlands and
            ' taal is 0, or when taal is 1 and the call is not for printing. With taal 1 and a
            ' Dutch program, afdrukken True gives English and False gives Dutch. The next branch
            ' takes every other taal 1 and every case where programmaversie is Engels, so French
            ' is reached only for taal 2 with a non-English program; taal 0 with any other
            ' programmaversie gets no name.
            If rs1("taal") = 0 And programmaversie = "Nederlands" Or (Not afdrukken And rs1("Taal") = 1 And programmaversie = "Nederlands") Then
                'treksprotocol in het nederlands = rs1("taal" )= 0
                'niet vertaalde schema's in het nedrlands en treksprotocol in het engels =rs1("taal")=1
                If InStr(rondecode, "R1E") Then
                    ' InStr gives the match position, which counts as true when nonzero, so any
                    ' code containing R1E lands here. Testing each E code before the exact R1, R2
                    ' and R3 tests keeps the two kinds apart.
                    rn = "2de Eerste ronde"
                ElseIf rondecode = "R1" Then
                    rn = "Eerste ronde"
                ElseIf InStr(rondecode, "R2E") Then
                    rn = "2de Tweede ronde"
                ElseIf rondecode = "R2" Then
                    rn = "Tweede ronde"
                ElseIf InStr(rondecode, "R3E") Then
                    rn = "2de Derde ronde"
                ElseIf rondecode = "R3" Then
                    rn = "Derde ronde"
                ElseIf rondecode = "R4" Then
                    rn = "Vierde ronde"
                ElseIf rondecode = "R5" Then
                    rn = "Vijfde ronde"
                ElseIf rondecode = "R6" Then
                    rn = "Zesde ronde"
                ElseIf rondecode = "R7" Then
                    rn = "Zevende ronde"
                ElseIf rondecode = "R8" Then
                    rn = "Achtste ronde"
                ElseIf rondecode = "R9" Then
                    rn = "Negende ronde"
                ElseIf rondecode = "R10" Then
                    rn = "Tiende ronde"
                ElseIf rondecode = "R11" Then
                    rn = "Elfde ronde"
                ElseIf rondecode = "R12" Then
                    rn = "Twaalfde ronde"
                ElseIf rondecode = "R13" Then
                    rn = "Dertiende ronde"
                ElseIf rondecode = "R14" Then
                    rn = "Veertiende ronde"
                ElseIf rondecode = "R15" Then
                    rn = "Vijftiende ronde"
                ElseIf rondecode = "KF" Then
                    rn = "Kwartfinale"
                ElseIf rondecode = "HF" Then
                    rn = "Halvefinale"
                ElseIf rondecode = "F" Then
                    rn = "Finale"
                ElseIf rondecode = "34" Then
                    rn = "3/4 Plaats"
                ElseIf rondecode = "HF34" Then
                    rn = "Finales herkansing"
                ElseIf rondecode = "HFE" Then
                    rn = "2de halvefinale"
                ElseIf rondecode = "KFE" Then
                    rn = "2de kwartfinale"
                ElseIf rondecode = "F34" Then
                    rn = "Finale 3e/4e"
                End If

            ElseIf rs1("taal") = 1 Or programmaversie = "Engels" Then
                'engelse protocol in het nederlands =rs1("taal")=1
                'niet vertaalde schema's in het engels

                If InStr(rondecode, "R1E") Then
                    ' Same order and codes as the Dutch list, with English labels.
                    rn = "Extra First round"
                ElseIf rondecode = "R1" Then
                    rn = "First round"
                ElseIf InStr(rondecode, "R2E") Then
                    rn = "2nd Second round"
                ElseIf rondecode = "R2" Then
                    rn = "Second round"
                ElseIf InStr(rondecode, "R3E") Then
                    rn = "2nd Third round"
                ElseIf rondecode = "R3" Then
                    rn = "Third round"
                ElseIf rondecode = "R4" Then
                    rn = "Fourth round"
                ElseIf rondecode = "R5" Then
                    rn = "Fifth round"
                ElseIf rondecode = "R6" Then
                    rn = "Sixth round"
                ElseIf rondecode = "R7" Then
                    rn = "Seventh round"
                ElseIf rondecode = "R8" Then
                    rn = "Eight round"
                ElseIf rondecode = "R9" Then
                    rn = "Nineth round"
                ElseIf rondecode = "R10" Then
                    rn = "Tenth round"
                ElseIf rondecode = "R11" Then
                    rn = "Eleventh round"
                ElseIf rondecode = "R12" Then
                    rn = "Twelfth round"
                ElseIf rondecode = "R13" Then
                    rn = "Thirtheenth round"
                ElseIf rondecode = "R14" Then
                    rn = "Fourteenth round"
                ElseIf rondecode = "R15" Then
                    rn = "Fiftheenth round"
                ElseIf rondecode = "KF" Then
                    rn = "Quarter final"
                ElseIf rondecode = "HF" Then
                    rn = "Semi final"
                ElseIf rondecode = "F" Then
                    rn = "Final"
                ElseIf rondecode = "34" Then
                    rn = "3/4 Place"
                ElseIf rondecode = "HF34" Then
                    rn = "Finals elimination"
                ElseIf rondecode = "HFE" Then
                    rn = "2nd semifinal"
                ElseIf rondecode = "KFE" Then
                    rn = "2nd quarterfinal"
                ElseIf rondecode = "F34" Then
                    rn = "Final 3rd/4th"
                End If

            ElseIf rs1("taal") = 2 Then
                'franse protocol in het nederlands =rs1("taal")=2

                If InStr(rondecode, "R1E") Then
                    ' The French list has no entries past R9, so R10 to R15 leave rn empty.
                    rn = "Extra 1er tour"
                ElseIf rondecode = "R1" Then
                    rn = "1er tour"
                ElseIf InStr(rondecode, "R2E") Then
                    rn = "2e 2e tour"
                ElseIf InStr(rondecode, "R2") Then
                    ' From R2 on, the French list matches by substring rather than equality, so a
                    ' code is named by the first pattern it contains, with the E form tested
                    ' first. None of the knockout codes contains an R, so they pass through to the
                    ' exact tests below.
                    rn = "2e tour"
                ElseIf InStr(rondecode, "R3E") Then
                    rn = "2e 3e tour"
                ElseIf InStr(rondecode, "R3") Then
                    rn = "3e tour"
                ElseIf InStr(rondecode, "R4") Then
                    rn = "4eme tour"
                ElseIf InStr(rondecode, "R5") Then
                    rn = "5eme tour"
                ElseIf InStr(rondecode, "R6") Then
                    rn = "6eme tour"
                ElseIf InStr(rondecode, "R7") Then
                    rn = "7eme tour"
                ElseIf InStr(rondecode, "R8") Then
                    rn = "8eme tour"
                ElseIf InStr(rondecode, "R9") Then
                    rn = "9eme tour"
                ElseIf rondecode = "KF" Then
                    rn = "Quart de finale"
                ElseIf rondecode = "HF" Then
                    rn = "Demi finale"
                ElseIf rondecode = "F" Then
                    rn = "Finale"
                ElseIf rondecode = "34" Then
                    rn = "3/4 Place"
                ElseIf rondecode = "HF34" Then
                    rn = "Finales de repechage"
                ElseIf rondecode = "HFE" Then
                    rn = "2e demifinale"
                ElseIf rondecode = "KFE" Then
                    rn = "2e quart de finale"
                ElseIf rondecode = "F34" Then
                    rn = "Finale 3e/4e"
                End If
            End If
        End If
        ' Runs on every path, including when toernooitkw has no row, so the reader never stays
        ' open after the call.
        rs1.Close()

        maak_ronde_naam = rn

    End Function

End Module
