Imports System.Net
Imports Telerik.WinControls.UI
Imports Webserver2

''' <summary>
''' CallerDataDetail reads the port, registers one request handler and starts the server. Each
''' request body is flattened into a pipe-separated list, and the /caller routes index into that
''' list by position.
''' </summary>
Module WebserverCallerdata
    Private Delegate Sub UpdateGUIDelegate(ByVal Bval As String)
#Region "Callerdata"
    'Webserver 2 - For callerdata
    Public Sub CallerDataDetail()
        Dim Hostname As String
        Dim ServerCallerdata As SimpleWebServer2
        Dim Port As String

        Hostname = System.Net.Dns.GetHostName

        ' The handler lambda captures these locals, so every request this server handles shares
        ' one copy. ResultaatJSON is cleared at the end of a handled request or on an exception,
        ' so /caller/checkin, which never sets it, sends no body.
        Dim ResultaatJSON As String = ""
        Dim CallerdataJSON As String = ""
        Dim updateVeld As String = ""
        Dim readedMatID As Integer = 0
        Dim SQLQuery As String = ""
        Dim callerdataVeld As String = ""

        Try
            ' The port comes from the per-user VB program settings, with 8087 as the default. The
            ' + host in the prefix accepts any host name on that port.
            Port = GetSetting("TP4_Webserver", "Algemeen", "Callerdata_PORT", "8087")
            ServerCallerdata = New Webserver2.SimpleWebServer2("http://+:" & Port & "/")
            'Handle the requests to the web server
            AddHandler ServerCallerdata.RequestReceived,
                Function(ByVal sender As Object, ByVal context As System.Net.HttpListenerContext) As Boolean
                    ' Dim Buffer(2048) makes 2049 bytes, but only one Read of up to 2048 bytes is
                    ' made, so a longer body is cut off.
                    Dim Buffer(2048) As Byte
                    Dim bVal As String
                    Dim Received As Integer = 0

                    bVal = ""
                    Try
                        Dim requestedUrl As String

                        Received = context.Request.InputStream.Read(Buffer, 0, 2048)
                        ' The whole buffer is decoded, including its unread zero-filled tail,
                        ' which is why the next line strips Chr(0).
                        bVal = System.Text.Encoding.Default.GetString(Buffer)
                        bVal = Replace(bVal, Chr(0), "")
                        'Verwijder unneeded karakters
                        bVal = bVal.Replace("""", "")
                        bVal = Replace(bVal, "{", "")
                        bVal = LCase(Replace(bVal, "}", ""))
                        ' By this point quotes and braces are gone and the text is lowercased, so
                        ' spaces become the field separators. For example, the body {"Blue" 3 41
                        ' 2} turns into blue|3|41|2. Commas and colons are kept, so "a": 1 would
                        ' become a:|1.
                        bVal = Replace(bVal, " ", "|")
                        ' RawUrl keeps the query string, so /status?x=1 matches no case below.
                        requestedUrl = context.Request.RawUrl

                        If ShowDataWT Then
                            ' Invoke runs the append on the text box's UI thread and waits for it
                            ' to finish. The flattened body is logged only when ShowDataWT is set.
                            WS_Main_public.txtCommunication.Invoke(Sub() WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & requestedUrl & " - " & bVal & vbNewLine))
                        Else
                            WS_Main_public.txtCommunication.Invoke(Sub() WS_Main_public.txtCommunication.AppendText(Now.ToString("HH:mm:ss.fff tt") & "  " & requestedUrl & vbNewLine))
                        End If
                        ' Other HTTP methods skip routing, leave ResultaatJSON empty and so get no
                        ' body written.
                        If context.Request.HttpMethod = "GET" Or context.Request.HttpMethod = "POST" Then

                            Select Case requestedUrl
                                Case "/status"
                                    ResultaatJSON = "200 OK"

                                'Url post from callerdata
                                Case "/caller/callerdata"
                                    SaveSetting("TaekoPlan.NET", "Algemeen", "RunCallerdata", 1)
                                    ' vrdata is not a local of this handler, so it is shared
                                    ' beyond this request.
                                    vrdata = Split(bVal, "|")
                                    ' Fields 2 and 3 carry the mat number and the field name:
                                    ' a|b|3|name gives mat 3 and "name". Too few fields or a
                                    ' non-numeric mat number throws, and the catch ends the
                                    ' request without a response.
                                    readedMatID = vrdata(2)
                                    callerdataVeld = vrdata(3)

                                    CallerdataJSON = RetrieveCallerdata(readedMatID, callerdataVeld)
                                    If CallerdataJSON = "" Then
                                        ' An empty lookup returns before any response is written.
                                        Return True
                                    Else
                                        ResultaatJSON = CallerdataJSON
                                    End If

                                Case "/caller/checkin"
                                    vrdata = Split(bVal, "|")
                                    updateVeld = ""
                                    ' Only blue and red map to a column, call1 and call2
                                    ' respectively; any other value skips the update.
                                    If vrdata(0) = "blue" Then
                                        updateVeld = "call1"
                                    ElseIf vrdata(0) = "red" Then
                                        updateVeld = "call2"
                                    End If
                                    Dim callValue As Long
                                    Dim volgnummer As Long
                                    ' Both numbers must parse before they are concatenated into
                                    ' the SQL. For example, blue|3|41|2 runs Update toernooiindex
                                    ' set call1=3 where volgnummer=41.
                                    If updateVeld <> "" AndAlso Long.TryParse(vrdata(1), callValue) AndAlso Long.TryParse(vrdata(2), volgnummer) Then
                                        SQLQuery = "Update toernooiindex set " & updateVeld & "=" & callValue & " where volgnummer=" & volgnummer
                                        ExecuteSQL(SQLQuery, cn)
                                    End If
                                    ' Field 3 is read after the update, so a body with only three
                                    ' fields still updates the row and then throws into the catch.
                                    readedMatID = vrdata(3)
                                    SaveSetting("TaekoPlan.NET", "Algemeen", "RunCallerdata", 1)
                                    Exit Select

                            End Select

                        End If
                        Dim responseBytes As Byte()
                        ' ASCII encoding turns non-ASCII characters into question marks. An empty
                        ' result writes nothing back.
                        responseBytes = System.Text.Encoding.ASCII.GetBytes(ResultaatJSON)
                        If responseBytes.Length > 0 Then
                            With context.Response
                                .StatusCode = 200
                                .ContentType = "Application/vnd.api+json"
                                .ContentLength64 = responseBytes.Length
                                .AddHeader("x-api-key", "YOUR-API-KEY")
                                .OutputStream.Write(responseBytes, 0, responseBytes.Length)
                                .OutputStream.Flush()
                                ' Closing the output stream completes the response sent to the
                                ' client.
                                .OutputStream.Close()
                            End With
                        End If

                        ' Clearing the captured values stops this response from being sent again
                        ' with the next request.
                        bVal = ""
                        ResultaatJSON = ""
                        Return True

                    Catch ex As Exception
                        ResultaatJSON = ""
                    End Try

                    ' Every path through the handler, failures included, returns True.
                    Return True
                End Function

            ' Start the web server
            ServerCallerdata.ServerStart()

        Catch ex As Exception
            ' Only setup errors arrive here; exceptions inside the handler are caught by the
            ' handler's own Try.
            LogError("Callerdata webserver did not start: " & ex.GetBaseException.ToString)
        End Try
    End Sub
#End Region

End Module
