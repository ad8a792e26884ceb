' Drains shared work lists on polling loops and delivers each head entry either as an HTTP POST to
' one of four configured endpoints or as an update to a court scoreboard screen. Each
' Create...Output loop reads entry 0, passes it to its matching SendData function, and removes it
' only when that function returns True; it then sleeps and stops once the shared ThreadAbort flag
' is set. The send functions skip the post and report success when their URL setting is empty,
' send the body as UTF-8, and append a timestamped line to txtCommunication through Invoke, so the
' text box is changed on the thread that owns it. Only the TaekoPlan sender returns False when its
' post throws, so only its entries are retried; the other senders return True on error and their
' entry is dropped.
Imports System.Windows.Forms
Imports Telerik.WinControls.UI
Imports TP4Resources.GenericFunctions
Imports System.Net

Module modRTDS


    ''' <summary>
    ''' Posts Data to the first RTDS endpoint and logs the outcome. It returns True in every branch,
    ''' including a failed request, so CreateRTDS1Output removes the entry after a single attempt
    ''' whatever the result.
    ''' </summary>
    Public Function SendDataToRTDS_1(Data As String) As Boolean
        If Not URLRTDS1 = "" Then
            ' The address is the URL setting, a colon, the port and a trailing slash. The Uri is
            ' built before the Try, so a malformed address raises to the caller instead of being
            ' logged here.
            Dim rtdsurl As New Uri(URLRTDS1 & ":" & PortRTDS1 & "/")
            Try
                ' The timeout set below is in milliseconds and covers both opening the request
                ' stream and waiting for the response.
                Dim request As HttpWebRequest = WebRequest.Create(rtdsurl)
                'Request timeout
                request.Timeout = TimeoutRTDS1
                'Set the Method property of the request to POST.
                Dim byteArray As Byte() = New System.Text.UTF8Encoding().GetBytes(Data)
                request.Method = "POST"
                ' ContentLength must equal the byte count before the stream is opened; the UTF-8
                ' byte length can exceed Data.Length when the text holds non-ASCII characters.
                request.ContentLength = byteArray.Length
                Using dataStream As IO.Stream = request.GetRequestStream()
                    'Write the data
                    dataStream.Write(byteArray, 0, byteArray.Length)
                    'close the Stream object.
                    dataStream.Close()
                End Using
                ' Getting the response is what completes the exchange with the server; an HTTP
                ' error status raises a WebException here and goes to the Catch. The response is
                ' closed at once so its connection is released.
                request.GetResponse().Close()

                ' ShowDataWT chooses between logging the full posted body and a short confirmation
                ' line.
                If ShowDataWT Then
                    ' Invoke runs the append on the text box's owning thread and blocks until it
                    ' finishes, so logging adds UI-thread time to every send.
                    WS_Main_public.txtCommunication.Invoke(
                        New Action(Sub()
                                       WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & rtdsurl.ToString & Space(3) & "RTDS1" & vbNewLine & Data & vbNewLine)
                                   End Sub))
                Else
                    WS_Main_public.txtCommunication.Invoke(
                        New Action(Sub()
                                       WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & rtdsurl.ToString & Space(3) & "RTDS1 Data sent" & vbNewLine)
                                   End Sub))
                End If

                Return True
            Catch ex As Exception
                WS_Main_public.txtCommunication.Invoke(
                    New Action(Sub()
                                   ' The error line logs the base exception's full text, including
                                   ' its stack trace, followed by the current length of rtds1data
                                   ' in parentheses.
                                   WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & "RTDS1 Error:  " & ex.GetBaseException.ToString & " (" & rtds1data.Count & ")" & vbNewLine)
                               End Sub))

                ' Returning True after a failure tells the polling loop to discard this entry.
                Return True
            End Try
        Else
            ' With no URL configured the entry counts as delivered, so the list is emptied without
            ' any network traffic.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same flow as SendDataToRTDS_1 against the second RTDS settings, and it likewise returns True
    ''' unless it throws before its Try.
    ''' </summary>
    Public Function SendDataToRTDS_2(Data As String) As Boolean
        If Not URLRTDS2 = "" Then
            ' Unlike the first endpoint, no trailing slash is appended to this address.
            Dim rtdsurl As New Uri(URLRTDS2 & ":" & PortRTDS2)
            Try
                Dim request As WebRequest = WebRequest.Create(rtdsurl)
                'Request timeout
                request.Timeout = TimeoutRTDS2
                'Set the Method property of the request to POST.
                Dim byteArray As Byte() = New System.Text.UTF8Encoding().GetBytes(Data)
                request.Method = "POST"
                request.ContentLength = byteArray.Length
                Using dataStream As IO.Stream = request.GetRequestStream()
                    'Write the data
                    dataStream.Write(byteArray, 0, byteArray.Length)
                    'close the Stream object.
                    dataStream.Close()
                End Using
                request.GetResponse().Close()

                If ShowDataWT Then
                    WS_Main_public.txtCommunication.Invoke(
                        New Action(Sub()
                                       WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & rtdsurl.ToString & Space(3) & "RTDS2" & vbNewLine & Data & vbNewLine)
                                   End Sub))
                Else
                    WS_Main_public.txtCommunication.Invoke(
                        New Action(Sub()
                                       WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & rtdsurl.ToString & Space(3) & "RTDS2 Data sent" & vbNewLine)
                                   End Sub))
                End If

                Return True
            Catch ex As Exception
                WS_Main_public.txtCommunication.Invoke(
                    New Action(Sub()
                                   ' Only the exception message is logged here, plus the current
                                   ' length of rtds2data.
                                   WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & "RTDS2 Error:  " & ex.Message & " (" & rtds2data.Count & ")" & vbNewLine)
                               End Sub))

                Return True
            End Try
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Data is expected as "matchid/resultbody". Only the text after the first slash is posted; an
    ''' entry without a slash is dropped. A failed post returns False, so the result stays queued.
    ''' </summary>
    Public Function SendDataToTaekoPlan(Data As String, Optional addinfo As String = "") As Boolean
        Dim tpurl As Uri
        Dim resultdata As String
        Dim matchid As String = ""
        ' An empty URLTP makes the call succeed without posting, so queued results are discarded.
        If Not URLTP = "" Then
            'Split Data in MatchID and Post request
            Dim pos As Integer = InStr(Data, "/")
            ' InStr is 1-based and gives 0 when there is no slash.
            If pos = 0 Then Return True
            ' For Data "12/W:3-1", pos is 3, so matchid is the two characters before the slash
            ' ("12") and resultdata starts after it ("W:3-1"). Only the first slash splits, so
            ' later slashes stay in the body.
            matchid = Data.Substring(0, pos - 1)
            resultdata = Data.Substring(pos)
            ' The match id becomes a path segment, giving URLTP:PortTP/matches/12/results/ for the
            ' example above; a slash at the start of Data yields an empty segment,
            ' /matches//results/.
            tpurl = New Uri(URLTP & ":" & PortTP & "/matches/" & matchid & "/results/")

            Try
                Dim request As HttpWebRequest = WebRequest.Create(tpurl)
                'Request timeout
                request.Timeout = TimeoutTP
                'Set the Method property of the request to POST.
                Dim byteArray As Byte() = New System.Text.UTF8Encoding().GetBytes(resultdata)
                request.Method = "POST"
                request.ContentLength = byteArray.Length
                Using dataStream As IO.Stream = request.GetRequestStream()
                    'Write the data
                    dataStream.Write(byteArray, 0, byteArray.Length)
                    'close the Stream object.
                    dataStream.Close()
                End Using
                ' As in the other senders, an HTTP error status raises here and is handled by the
                ' Catch.
                request.GetResponse().Close()

                If ShowDataWT Then
                    WS_Main_public.txtCommunication.Invoke(
                        New Action(Sub()
                                       WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & tpurl.ToString & Space(3) & "TAEKOPLAN" & vbNewLine & resultdata & vbNewLine)
                                   End Sub))

                Else
                    WS_Main_public.txtCommunication.Invoke(
                        New Action(Sub()
                                       WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & tpurl.ToString & Space(3) & "TAEKOPLAN Data sent" & vbNewLine)
                                   End Sub))
                End If

                Return True
            Catch ex As Exception
                WS_Main_public.txtCommunication.Invoke(
                    New Action(Sub()
                                   ' The logged count is the length of webserverdataresult, which
                                   ' still includes this entry because the caller keeps it after a
                                   ' False result.
                                   WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & "TaekoPlan Error:  " & ex.Message & " (" & webserverdataresult.Count & ")" & vbNewLine)
                               End Sub))
                ' This is the only path that keeps an entry queued; CreateTaekoPlanOutput then
                ' retries the same entry on every pass until a post succeeds, and all entries
                ' behind it wait.
                Return False
            End Try

        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Posts the whole string unchanged to the external endpoint, with no splitting, using the same
    ''' timeout, logging and empty-URL rules as the RTDS senders.
    ''' </summary>
    Public Function SendDataToExternalURL(Data As String) As Boolean
        If Not URLExternal = "" Then
            Dim externalurl As New Uri(URLExternal & ":" & PortExternal & "/")
            Try
                Dim request As HttpWebRequest = WebRequest.Create(externalurl)
                'Request timeout
                request.Timeout = TimeoutExternal
                'Set the Method property of the request to POST.
                Dim byteArray As Byte() = New System.Text.UTF8Encoding().GetBytes(Data)
                request.Method = "POST"
                request.ContentLength = byteArray.Length
                Using dataStream As IO.Stream = request.GetRequestStream()
                    'Write the data
                    dataStream.Write(byteArray, 0, byteArray.Length)
                    'close the Stream object.
                    dataStream.Close()
                End Using
                request.GetResponse().Close()

                If ShowDataWT Then
                    WS_Main_public.txtCommunication.Invoke(
                        New Action(Sub()
                                       WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & externalurl.ToString & Space(3) & "EXTERNAL" & vbNewLine & Data & vbNewLine)
                                   End Sub))
                Else
                    WS_Main_public.txtCommunication.Invoke(
                        New Action(Sub()
                                       WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & externalurl.ToString & Space(3) & "EXTERNAL Data sent" & vbNewLine)
                                   End Sub))
                End If

                Return True
            Catch ex As Exception
                WS_Main_public.txtCommunication.Invoke(
                    New Action(Sub()
                                   ' The count logged is the current length of originalmatchdata.
                                   WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & "External Error:  " & ex.Message & " (" & originalmatchdata.Count & ")" & vbNewLine)
                               End Sub))
                ' As with the RTDS senders, a failed post still reports True, so the entry is
                ' dropped.
                Return True
            End Try
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs until ThreadAbort is set, handling at most one entry of rtds1data per pass.
    ''' </summary>
    Public Sub CreateRTDS1Output()
        Dim threadbusy As Boolean = True
        Dim data As String
        Do While threadbusy
            Try
                ' Only the head entry is examined each pass, so entries go out in list order.
                If rtds1data.Count > 0 Then
                    ' A Nothing entry is removed without being sent, so it cannot hold up the
                    ' list.
                    If IsNothing(rtds1data.Item(0)) = False Then

                        data = rtds1data.Item(0)

                        ' The entry is read and removed in two separate steps, and the removal
                        ' always takes whatever sits at index 0 at that moment.
                        If SendDataToRTDS_1(data) = True Then
                            'Remove data from stack if send otherwise keep it on stack
                            rtds1data.RemoveAt(0)
                        End If

                    Else  'No or no good data
                        rtds1data.RemoveAt(0)
                    End If
                End If

            Catch ex As Exception
            End Try

            ' The empty Catch above keeps the loop alive after any exception; if the sender throws
            ' before its own Try, the head entry stays and is tried again next pass. The 50 ms
            ' pause limits this loop to about 20 entries per second, less the time spent sending.
            Call System.Threading.Thread.Sleep(50)

            ' ThreadAbort is checked only after the pause, so a stop takes effect after the
            ' current send, including any timeout, plus one sleep.
            If ThreadAbort = True Then
                threadbusy = False
                Exit Do
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Same loop as CreateRTDS1Output, applied to rtds2data and the second RTDS sender.
    ''' </summary>
    Public Sub CreateRTDS2Output()
        Dim threadbusy As Boolean = True
        Dim data As String
        Do While threadbusy
            Try
                If rtds2data.Count > 0 Then
                    If Not IsNothing(rtds2data.Item(0)) Then

                        data = rtds2data.Item(0)

                        ' Because SendDataToRTDS_2 returns True unless it throws, this removal
                        ' happens after every completed attempt.
                        If SendDataToRTDS_2(data) = True Then
                            rtds2data.RemoveAt(0)
                        End If
                    Else  'No or no good data
                        rtds2data.RemoveAt(0)
                    End If
                End If

            Catch ex As Exception
            End Try

            Call System.Threading.Thread.Sleep(50)

            If ThreadAbort = True Then
                threadbusy = False
                Exit Do
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Entries are not checked for Nothing here. SendDataToTaekoPlan drops a Nothing entry as one
    ''' without a slash.
    ''' </summary>
    Public Sub CreateTaekoPlanOutput()
        Dim threadbusy As Boolean = True
        Do While threadbusy
            Try
                ' No Nothing check is made, so every head entry goes straight to the sender.
                If webserverdataresult.Count > 0 Then
                    If SendDataToTaekoPlan(webserverdataresult.Item(0)) = True Then
                        'Remove data from stack if Send Data to TaekoPlan 
                        webserverdataresult.RemoveAt(0)
                    End If
                End If

            Catch ex As Exception
            End Try

            ' The 100 ms pause sets how often a failing head entry is retried.
            Call System.Threading.Thread.Sleep(100)
            If ThreadAbort = True Then
                threadbusy = False
                Exit Do
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Drains originalmatchdata to the external URL; since SendDataToExternalURL returns True even
    ''' when the post fails, each entry is removed after one attempt unless the sender throws before
    ''' its Try.
    ''' </summary>
    Public Sub CreateOriginalOutput()
        Dim threadbusy As Boolean = True
        Do While threadbusy
            Try
                If originalmatchdata.Count > 0 Then
                    If SendDataToExternalURL(originalmatchdata.Item(0)) = True Then
                        'Remove data from stack if send OK, otherwise keep it on stack  
                        originalmatchdata.RemoveAt(0)
                    End If
                End If

            Catch ex As Exception
            End Try

            ' The 75 ms pause limits this loop to about 13 entries per second, less send time.
            Call System.Threading.Thread.Sleep(75)
            If ThreadAbort = True Then
                threadbusy = False
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Applies each queued scoreboard entry to the screen for its court and then removes it,
    ''' whether or not the update succeeded.
    ''' </summary>
    Public Sub CreateScoreboardOutput()
        Dim threadbusy As Boolean = True
        Do While threadbusy
            Try
                If scoreboarddata.Count > 0 Then
                    ' Court numbers are 1-based: court 1 maps to DaedoScreen(0). A court number
                    ' outside the array raises, and the outer Catch discards the entry.
                    Dim courtno = scoreboarddata(0).courtno                                                      'Data available, lets show it
                    Dim Screen = ws_daedoscreens_public.DaedoScreen(courtno - 1)

                    Try
                        ' Invoke runs the lambda on the screen's owning thread and waits for it,
                        ' so the lambda reads the same scoreboarddata(0) that the RemoveAt below
                        ' then removes.
                        Screen.Invoke(New Action(Sub()
                                                     Try
                                                         Screen.lblBlue.Text = scoreboarddata(0).BlueName
                                                         Screen.lblRed.Text = scoreboarddata(0).RedName
                                                         Screen.lblCategory.Text = scoreboarddata(0).Category
                                                         Screen.lblRondenaam.Text = scoreboarddata(0).Roundname

                                                         Screen.Round = scoreboarddata(0).Round
                                                         Screen.Match = scoreboarddata(0).Match

                                                         Screen.flag1picture = scoreboarddata(0).Flag1picture
                                                         Screen.flag2picture = scoreboarddata(0).Flag2Picture

                                                         Screen.RoundTime = scoreboarddata(0).Tijd

                                                         Screen.ScoreBlue = scoreboarddata(0).ScoreBlue
                                                         Screen.ScoreRed = scoreboarddata(0).ScoreRed

                                                         Screen.WarningBlue = scoreboarddata(0).PenaltyBlue
                                                         Screen.WarningRed = scoreboarddata(0).PenaltyRed
                                                         Screen.Status = scoreboarddata(0).Status
                                                         Screen.StatusBackcolor = scoreboarddata(0).Statusbackcolor
                                                         Screen.StatusForecolor = scoreboarddata(0).Statusforecolor

                                                         ' IntermediateResult picks which round result to
                                                         ' update: 1, 2 or 3 sets only that round's text and
                                                         ' back colour, -1 clears all three to empty text on
                                                         ' white, and any other value leaves the round
                                                         ' results as they were.
                                                         If scoreboarddata(0).IntermediateResult = 1 Then
                                                             Screen.ResultRound1 = scoreboarddata(0).ResultRound1
                                                             Screen.ResultRound1BackColor = scoreboarddata(0).resultRound1Backcolor
                                                         ElseIf scoreboarddata(0).IntermediateResult = 2 Then
                                                             Screen.ResultRound2 = scoreboarddata(0).ResultRound2
                                                             Screen.ResultRound2BackColor = scoreboarddata(0).ResultRound2Backcolor
                                                         ElseIf scoreboarddata(0).IntermediateResult = 3 Then
                                                             Screen.ResultRound3 = scoreboarddata(0).ResultRound3
                                                             Screen.ResultRound3BackColor = scoreboarddata(0).ResultRound3Backcolor
                                                         ElseIf scoreboarddata(0).IntermediateResult = -1 Then
                                                             Screen.ResultRound1 = ""
                                                             Screen.ResultRound2 = ""
                                                             Screen.ResultRound3 = ""
                                                             Screen.ResultRound1BackColor = Color.White
                                                             Screen.ResultRound2BackColor = Color.White
                                                             Screen.ResultRound3BackColor = Color.White
                                                         End If

                                                     Catch ex As Exception

                                                     End Try

                                                 End Sub))
                    Catch ex As Exception
                    End Try
                    ' Reached whether the screen update worked or not, since both inner Catches
                    ' swallow errors, so a bad entry cannot stall the list.
                    scoreboarddata.RemoveAt(0)

                End If
            Catch ex As Exception
                ' An exception before the update, such as an invalid court number, still removes
                ' the head entry so the loop moves on.
                scoreboarddata.RemoveAt(0)
            End Try

            ' Screen updates are paced at one entry per 75 ms pass at most.
            Call System.Threading.Thread.Sleep(75)

            If ThreadAbort = True Then
                threadbusy = False
                Exit Do
            End If
        Loop
    End Sub

End Module
