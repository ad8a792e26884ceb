' Runs the main webserver window. On load it fills the option lists and restores saved settings
' from the VB registry store, copying URLs, ports and timeouts into shared variables that other
' code reads. Once loading has finished, edits to the URL and port boxes are saved straight away.
' The Start button saves the tournament choice, works out the database path and play date,
' launches the worker threads, and then reads the tournament row to size the per-court competitor
' lists. Closing the form raises ThreadAbort and aborts each worker, while a timer keeps the
' buttons and connection hint in step with the inputs.
Imports System.Threading

Partial Class WS_Main

    ''' <summary>
    ''' GetSetting returns strings, so each assignment to a SelectedIndex or numeric property below
    ''' relies on implicit conversion to Integer.
    ''' </summary>
    Private Sub WS_Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With cmbCategoryName
            .Items.Clear()
            .Items.Add("WT Protocol naming")
            .Items.Add("Full category name")
            .SelectedIndex = GetSetting("TP4_webserver", "Algemeen", "CategorieNaam", 0)
        End With
        ' Each timeout list holds eleven entries, 0 to 1000 in steps of 100, so an entry's index
        ' times 100 equals its shown value; the timeout variables further down rely on this.
        With cmbTimeoutRTDS1
            .Items.Clear()
            For i As Integer = 0 To 10
                .Items.Add((i * 100).ToString)
            Next
        End With
        With cmbTimeoutRTDS2
            .Items.Clear()
            For i As Integer = 0 To 10
                .Items.Add((i * 100).ToString)
            Next
        End With
        With cmbTimeoutExternal
            .Items.Clear()
            For i As Integer = 0 To 10
                .Items.Add((i * 100).ToString)
            Next
        End With
        With cmbTimeoutTP
            .Items.Clear()
            For i As Integer = 0 To 10
                .Items.Add((i * 100).ToString)
            Next
        End With
        ToggleData.Value = ShowDataWT
        ' The default is a Data folder beside the executable; the timer refills the box with the
        ' same folder whenever it is emptied.
        txtDatadir.Text = GetSetting("TP4_webserver", "Algemeen", "data directory", My.Application.Info.DirectoryPath + "\Data")

        ' Date and category are stored under a subkey named after the tournament text, so the
        ' tournament must be selected first; DoEvents lets pending window messages from that
        ' selection be handled before the dependent lists are set.
        cmbToernooi.SelectedIndex = GetSetting("TP4_webserver", "Algemeen", "Tournament", -1)
        Windows.Forms.Application.DoEvents()

        cmbDatum.SelectedIndex = GetSetting("TP4_webserver", "Algemeen\" & cmbToernooi.Text, "Date", -1)
        cmbCategorie.SelectedIndex = GetSetting("TP4_webserver", "Algemeen\" & cmbToernooi.Text, "Category", -1)
        ' Registry key names are case-insensitive, so TP4_Webserver and TP4_webserver read and
        ' write the same settings key.
        txtPort.Text = GetSetting("TP4_Webserver", "Algemeen", "WebserverWorldTaekwondo_Port", "8085")
        txtRTDSURL1.Text = GetSetting("TP4_webserver", "Algemeen", "RTDS_URL1", "")
        txtRTDSURL2.Text = GetSetting("TP4_webserver", "Algemeen", "RTDS_URL2", "")
        txtExternalURL.Text = GetSetting("TP4_Webserver", "Algemeen", "External_URL", "")
        txtTaekoPlanURL.Text = GetSetting("TP4_Webserver", "Algemeen", "TaekoPlan_URL", "")

        ' The shared copies are set here directly because the TextChanged handlers only copy
        ' values once formload is False, which happens at the end of this method.
        URLRTDS1 = txtRTDSURL1.Text
        URLRTDS2 = txtRTDSURL2.Text
        URLExternal = txtExternalURL.Text
        URLTP = txtTaekoPlanURL.Text

        txtRTDSPort1.Text = GetSetting("TP4_webserver", "Algemeen", "RTDS_PORT1", "9001")
        txtRTDSPort2.Text = GetSetting("TP4_webserver", "Algemeen", "RTDS_PORT2", "9002")
        txtExternalPort.Text = GetSetting("TP4_Webserver", "Algemeen", "External_PORT", "9003")
        txtTaekoPlanPort.Text = GetSetting("TP4_Webserver", "Algemeen", "TaekoPlan_PORT", "8086")

        PortRTDS1 = txtRTDSPort1.Text
        PortRTDS2 = txtRTDSPort2.Text
        PortExternal = txtExternalPort.Text
        PortTP = txtTaekoPlanPort.Text

        ' The default index 5 gives 5 * 100 = 500 in the shared timeout variables below.
        cmbTimeoutRTDS1.SelectedIndex = GetSetting("TP4_webserver", "Algemeen", "Timeout_RTDS1", 5)
        cmbTimeoutRTDS2.SelectedIndex = GetSetting("TP4_webserver", "Algemeen", "Timeout_RTDS2", 5)
        cmbTimeoutExternal.SelectedIndex = GetSetting("TP4_webserver", "Algemeen", "Timeout_External", 5)
        cmbTimeoutTP.SelectedIndex = GetSetting("TP4_webserver", "Algemeen", "Timeout_TP", 5)

        TimeoutRTDS1 = cmbTimeoutRTDS1.SelectedIndex * 100
        TimeoutRTDS2 = cmbTimeoutRTDS2.SelectedIndex * 100
        TimeoutExternal = cmbTimeoutExternal.SelectedIndex * 100
        TimeoutTP = cmbTimeoutTP.SelectedIndex * 100

        txtCallerdataPort.Text = GetSetting("TP4_Webserver", "Algemeen", "Callerdata_PORT", "8087")

        ' The stored text goes through CInt, so a value that is not a number throws here and stops
        ' the load.
        txtNumberOfFights.Value = CInt(GetSetting("TP4_webserver", "Algemeen", "NoOfFights", "5"))
        ToggleData.ToggleStateMode = Telerik.WinControls.UI.ToggleStateMode.ClickAndDrag
        ToggleData.SetToggleState(True)

        cboRegisterPSS.SelectedIndex = GetSetting("TP4_Webserver", "Algemeen", "RegisterPSS", 1)
        ' RegisterPSS takes the selected index, default 1, not the item text.
        RegisterPSS = cboRegisterPSS.SelectedIndex

        ' CreateDirectory does nothing when the folder already exists; any other failure is
        ' swallowed so loading continues.
        Try
            IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\Logging")
        Catch ex As Exception
        End Try

        getLocalAddresses()
        ' The shown address comes from the stored DaedoLocalIP setting, not from the address list
        ' filled just above.
        lblIP.Text = "http://" & GetSetting("TP4_webserver", "Algemeen", "DaedoLocalIP", "localhost") & ":" & txtPort.Text

        RadPageView1.SelectedPage = pageTournament
        lees_positie(Me)
        Text = Text & Space(1) & softwareversie

        txtAPI.Text = InitAPIText()

        Me.Show()
        ' Setting formload to False enables the TextChanged handlers, which skip SaveSetting while
        ' it is True, so the values loaded above are not written straight back.
        formload = False
    End Sub


    ''' <summary>
    ''' Builds the help text for the event API, keeps it in the shared APIText field and returns it
    ''' for display in txtAPI.
    ''' </summary>
    Private Function InitAPIText() As String
        APIText = vbCrLf & vbCrLf _
            & "TaekoPlan Event API v1.1" & vbCrLf & vbCrLf _
            & "Following options are available:" & vbCrLf & vbCrLf _
            & "/help: this help info" & vbCrLf _
            & "/status: status information, returns 200 Ok when the connection is succesfull" & vbCrLf _
            & "/eventname: gives the name of the event" & vbCrLf _
            & "/events: gives a list of all weightclasses in the event" & vbCrLf _
            & "/events<id>: gives details of the weightclass with name <id>" & vbCrLf _
            & "/participants: gives a list of all participants in the events" & vbCrLf _
            & "/participants/<id>: gives details of the participant with <ID> either GAL/GOL or startnumber in the event" & vbCrLf _
            & "/competitors: gives a list of all compatitors in the event" & vbCrLf _
            & "/competitors/<id>: gives details of the competitor with <ID> either GAL/GOL or startnumber in the event" & vbCrLf _
            & "/organizations: gives a list of all particpating teams in the event" & vbCrLf _
            & "/organizations/<GAL> or <GOL> or <Teamnumber>: gives team info based on the GAL of the competitor or the GOL of an official or the teamnumber in TaekoPlan" & vbCrLf _
            & "/matches: gives all non finished matches on the court requested (requester is Daedo/KP&P). No. of fights is set on the 'External setup' tab of the TP4Webserver" & vbCrLf _
            & "/matches/day<x)-<fightnumber>: gives the data for the requested fight on the requested day, for example: /matches?day-1-204" & vbCrLf _
            & "/matches/day<x)-<fightnumber>/result: gives the resultdata for the requested fight on the requested day, for example: /matches?day-1-204/result. It is the final result, not the roundscores." & vbCrLf _
            & "/resultdetail/day<x)-<fightnumber>: gives the detailed resultdata for the requested fight on the requested day, for example: /matches?day-1-204/resultdetail." & vbCrLf & vbCrLf _
            & "Pse note: for all output the default included relationships are being provided except if defined differently by adding the 'includes='...' parameter" & vbCrLf & vbCrLf _
            & "Use the following URL: http://<IPAddress of TP4Webserver system>:<port>/<command>....." & vbCrLf _
            & "Example: http://192.168.1.5:8086/Events" & vbCrLf & vbCrLf _
            & "You can use filters, includes and sorting on the data." & vbCrLf _
            & "For example to filter the /matches for court 1 enter /matches/filter[mat]=1" & vbCrLf & vbCrLf _
            & "You can delimit or expand the outputdata by adding includes" & vbCrLf _
            & "For example to see extra competitor information for matches enter /matches/includes=homeCompetitor,awayCompetitor" & vbCrLf _
            & "If you leave these out, only the match information will be provided with GAL ID's, but no competitor details."
        Return APIText
    End Function


    ''' <summary>
    ''' Only the three data buffers are emptied; no thread is stopped or restarted.
    ''' </summary>
    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        rtds1data.Clear()
        rtds2data.Clear()
        originalmatchdata.Clear()
    End Sub

    ''' <summary>
    ''' Each URL and port handler follows the same pattern: after loading, the new text is saved
    ''' under its own key and copied to the shared variable, so readers of that variable get the new
    ''' value without pressing Start again.
    ''' </summary>
    Private Sub TxtRTDSURL1_TextChanged(sender As Object, e As EventArgs) Handles txtRTDSURL1.TextChanged
        If formload = False Then
            SaveSetting("TP4_Webserver", "Algemeen", "RTDS_URL1", txtRTDSURL1.Text)
            URLRTDS1 = txtRTDSURL1.Text
        End If
    End Sub

    Private Sub RTDSURL2_TextChanged(sender As Object, e As EventArgs) Handles txtRTDSURL2.TextChanged
        If formload = False Then
            SaveSetting("TP4_Webserver", "Algemeen", "RTDS_URL2", txtRTDSURL2.Text)
            URLRTDS2 = txtRTDSURL2.Text
        End If
    End Sub

    Private Sub TxtRTDSPort1_TextChanged(sender As Object, e As EventArgs) Handles txtRTDSPort1.TextChanged
        If formload = False Then
            SaveSetting("TP4_Webserver", "Algemeen", "RTDS_PORT1", txtRTDSPort1.Text)
            PortRTDS1 = txtRTDSPort1.Text
        End If
    End Sub

    Private Sub TxtRTDSPort2_TextChanged(sender As Object, e As EventArgs) Handles txtRTDSPort2.TextChanged
        If formload = False Then
            SaveSetting("TP4_Webserver", "Algemeen", "RTDS_PORT2", txtRTDSPort2.Text)
            PortRTDS2 = txtRTDSPort2.Text
        End If
    End Sub


    Private Sub TxtExternalURL_TextChanged(sender As Object, e As EventArgs) Handles txtExternalURL.TextChanged
        If formload = False Then
            SaveSetting("TP4_Webserver", "Algemeen", "External_URL", txtExternalURL.Text)
            URLExternal = txtExternalURL.Text
        End If
    End Sub


    Private Sub TxtExternalPort_TextChanged(sender As Object, e As EventArgs) Handles txtExternalPort.TextChanged
        If formload = False Then
            SaveSetting("TP4_Webserver", "Algemeen", "External_PORT", txtExternalPort.Text)
            PortExternal = txtExternalPort.Text
        End If
    End Sub


    Private Sub cmdStartComm_Click(sender As Object, e As EventArgs) Handles cmdStartComm.Click
        If txtTaekoPlanURL.Text = "" Then
            ' Yes returns to the setup page with the URL box focused and starts nothing; No
            ' carries on, so the server runs without a TaekoPlan URL.
            Dim answer As MsgBoxResult = MsgBox("You did not enter the URL to connect to TaekoPlan." & vbCrLf _
                                        & "If you want to do so, please enter the URL like" & vbCrLf _
                                        & "'http://<ipaddress of the TaekoPlan computer>' " & vbCrLf _
                                        & "or, if the webserver is running on the same computer, " & vbCrLf _
                                        & "you may enter 'http://localhost'. If you do not enter" & vbCrLf _
                                        & "the URL, you will not receive any results in TaekoPlan." & vbCrLf & vbCrLf _
                                        & "Do you want to enter the URL now?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, "TaekoPlan connection")
            If answer = MsgBoxResult.Yes Then
                RadPageView1.SelectedPage = pageSetup
                txtTaekoPlanURL.Focus()
                Exit Sub
            End If
        End If
        ' Selections are saved only when Start is pressed, not on change; date and category go
        ' under the tournament-specific subkey that the load reads back.
        SaveSetting("TP4_webserver", "Algemeen", "data directory", txtDatadir.Text)
        SaveSetting("TP4_webserver", "Algemeen", "Tournament", cmbToernooi.SelectedIndex)
        SaveSetting("TP4_webserver", "Algemeen\" & cmbToernooi.Text, "Date", cmbDatum.SelectedIndex)
        SaveSetting("TP4_webserver", "Algemeen\" & cmbToernooi.Text, "Category", cmbCategorie.SelectedIndex)

        ' SelectedIndex is at least 0 here because the timer only shows this button when all three
        ' lists have a selection.
        toernooiid = cmbToernooi.Items(cmbToernooi.SelectedIndex).Value

        ConvertDate(WS_Main_public.cmbDatum.Text)

        ' Dashes and dots become slashes, so day-month-year text with any of these separators
        ' matches dd/MM/yyyy; text in any other order or form throws a FormatException that is not
        ' caught here.
        SpeelDatum = DateTime.ParseExact(Replace(Replace(cmbDatum.Text, "-", "/"), ".", "/"), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
        Dim Reader As OleDb.OleDbDataReader
        ' Both category values are one-based: the first list entry becomes 1.
        categoriegroep = cmbCategorie.SelectedIndex + 1
        main_categorie = cmbCategorie.SelectedIndex + 1

        ' Adding 100 and keeping characters 1 and 2 zero-pads the id to two digits: id 7 gives
        ' 107, then 07, so the file is tn-07.mdb, while id 42 gives tn-42.mdb; the folder comes
        ' from tkw_data_dir, not from the text box.
        toernooi_database = tkw_data_dir & "tn-" & (toernooiid + 100).ToString().Substring(1, 2) & ".mdb"

        ' Threads made with New Thread are foreground threads, so they keep the process alive
        ' until they end or are aborted in FormClosing.
        WT_Thread = New Threading.Thread(AddressOf WebserverWorldTaekwondo.WTConnectionDetail)
        With WT_Thread
            .Priority = ThreadPriority.Highest
            .Name = "WT protocol communication"
        End With
        WT_Thread.Start()

        CallerdataThread = New Threading.Thread(AddressOf WebserverCallerdata.CallerDataDetail)
        With CallerdataThread
            .Priority = ThreadPriority.Highest
            .Name = "Android Caller communication"
        End With
        CallerdataThread.Start()


        'RTDS thread
        rtds1thread = New Threading.Thread(AddressOf CreateRTDS1Output) With {
            .Name = "RTDS1 Output",
            .Priority = ThreadPriority.AboveNormal
        }
        rtds1thread.Start()

        rtds2thread = New Threading.Thread(AddressOf CreateRTDS2Output) With {
            .Name = "RTDS2 Output",
            .Priority = ThreadPriority.AboveNormal
        }
        rtds2thread.Start()

        TaekoPlanThread = New Threading.Thread(AddressOf CreateTaekoPlanOutput) With {
            .Name = "TaekoPlan Output",
            .Priority = ThreadPriority.AboveNormal
        }
        TaekoPlanThread.Start()

        OriginalThread = New Threading.Thread(AddressOf CreateOriginalOutput) With {
            .Name = "Original Output",
            .Priority = ThreadPriority.AboveNormal
        }
        OriginalThread.Start()

        ' ProcessData runs on its own thread next to the output threads started above, at the same
        ' AboveNormal priority.
        Processdatathread = New Threading.Thread(AddressOf WebserverWorldTaekwondo.ProcessData) With {
            .Name = "Process actions",
            .Priority = ThreadPriority.AboveNormal
        }
        Processdatathread.Start()

        ScoreboardThread = New Threading.Thread(AddressOf CreateScoreboardOutput) With {
            .Name = "Internal Scoreboard",
            .Priority = ThreadPriority.AboveNormal
        }
        ScoreboardThread.Start()

        ' The connection test runs at Normal priority, below the output and processing threads.
        connthread = New Threading.Thread(Sub() TestConnections()) With {
            .Name = "Test connections",
            .Priority = ThreadPriority.Normal
        }
        connthread.Start()
        ' Disabling Start stops the threads being started a second time, also when the read below
        ' finds no row.
        cmdStartComm.Enabled = False

        txtCommunication.BackColor = Color.White

        ' All worker threads are already running at this point, before the tournament database is
        ' opened and the competitor lists are rebuilt below.
        open_database_main(toernooi_database)
        Reader = New OleDb.OleDbCommand("Select * from toernooiTKW", cn).ExecuteReader
        If Reader.HasRows = True Then
            ' j starts at 1 and then adds the court count, so each list gets one entry per court
            ' plus one: with banen = 4, both lists hold 5 entries, indices 0 to 4.
            Dim j As Integer = 1
            Reader.Read()
            homecp.Clear()
            awaycp.Clear()
            j += Reader("banen")
            For i As Integer = 1 To j
                homecp.Add(New HomeCompetitor)
                awaycp.Add(New AwayCompetitor)
            Next
            eventname = Reader("Naam").ToString
            Organisator = Reader("organisator").ToString
            Veldaanduiding = CType(Reader("Veldaanduiding"), Integer)
            GUID_Toernooi = Reader("GUID_Toernooi").ToString
            aantal_velden = Reader("banen")
            WT_Toernooitype = Reader("WT_Toernooitype").ToString
            ' WT_Toernooitype is a string compared with numbers through implicit conversion. -1
            ' means not set and falls back to Kyorugi after a warning; any value other than -1, 0
            ' or 4 leaves the label unchanged.
            If WT_Toernooitype = -1 Then
                MsgBox("Please enter tournament type in de the basic tournament settings. For now 'Taekwondo Kyorugi is assumed to be correct.", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Match-configuration")
                lblToernooitype.Text = "Kyorugi"
            ElseIf WT_Toernooitype = 0 Then
                lblToernooitype.Text = "Kyorugi"
            ElseIf WT_Toernooitype = 4 Then
                lblToernooitype.Text = "PARA Kyorugi"
            End If
            ' The page switch, the log entry and the started flag are reached only when the table
            ' has a row.
            RadPageView1.SelectedPage = pageCommunication
            LogError("Webserver started")
            ' WebserverStarted lets Timer1 show the scoreboard button.
            WebserverStarted = True
        End If
        ' The reader is closed, but the connection cn stays open and is only closed in
        ' FormClosing.
        Reader.Close()
    End Sub


    Private Sub TxtTaekoPlanURL_TextChanged(sender As Object, e As EventArgs) Handles txtTaekoPlanURL.TextChanged
        If formload = False Then
            SaveSetting("TP4_Webserver", "Algemeen", "TaekoPlan_URL", txtTaekoPlanURL.Text)
            URLTP = txtTaekoPlanURL.Text
        End If
    End Sub


    Private Sub TxtTaekoPlanPort_TextChanged(sender As Object, e As EventArgs) Handles txtTaekoPlanPort.TextChanged
        If formload = False Then
            SaveSetting("TP4_Webserver", "Algemeen", "TaekoPlan_PORT", txtTaekoPlanPort.Text)
            PortTP = txtTaekoPlanPort.Text
        End If
    End Sub


    ''' <summary>
    ''' Replaces the shared screens window with a new instance instead of reusing the old one, so
    ''' each click opens a newly built form.
    ''' </summary>
    Private Sub CmdScoreboard_Click(sender As Object, e As EventArgs) Handles cmdScoreboard.Click
        ws_daedoscreens_public.Close()
        ws_daedoscreens_public = New WS_DaedoScreens
        ws_daedoscreens_public.Show()
    End Sub


    ''' <summary>
    ''' ThreadAbort is raised before anything else so that worker loops that poll it can end on
    ''' their own; the Abort calls below then end any that are still running.
    ''' </summary>
    Private Sub WS_Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        bewaar_positie(Me)
        ThreadAbort = True
        Try
            ws_daedoscreens_public.Close()
        Catch ex As Exception
        End Try
        ' Both the shared screens instance and the default form instance are closed, each in its
        ' own Try.
        Try
            WS_DaedoScreens.Close()
        Catch ex As Exception
        End Try

        Try
            cn.Close()
        Catch ex As Exception

        End Try
        ' Each thread is aborted in its own Try, so a thread that was never created because Start
        ' was not pressed, or an Abort that throws, does not skip the remaining ones.
        Try
            WT_Thread.Abort()
        Catch ex As Exception
        End Try
        Try
            rtds1thread.Abort()
        Catch ex As Exception
        End Try

        Try
            rtds2thread.Abort()
        Catch ex As Exception
        End Try

        Try
            TaekoPlanThread.Abort()
        Catch ex As Exception
        End Try

        Try
            OriginalThread.Abort()
        Catch ex As Exception
        End Try

        Try
            Processdatathread.Abort()
        Catch ex As Exception
        End Try

        Try
            ScoreboardThread.Abort()
        Catch ex As Exception
        End Try
        Try
            connthread.Abort()

        Catch ex As Exception
        End Try

        Try
            connthread2.Abort()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub WS_Main_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposing after close releases the form's controls and components.
        Dispose()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Start appears only when tournament, date and category are chosen and a data directory is
        ' set; Scoreboard needs that and WebserverStarted as well, and is enabled exactly when it
        ' is visible.
        cmdStartComm.Visible = cmbToernooi.SelectedIndex > -1 And cmbDatum.SelectedIndex > -1 And cmbCategorie.SelectedIndex > -1 And txtDatadir.Text <> ""
        cmdScoreboard.Visible = cmdStartComm.Visible And WebserverStarted
        cmdScoreboard.Enabled = cmdScoreboard.Visible
        ' An emptied data directory is refilled on this tick, but Start visibility was computed
        ' just before, so the button reappears on the next tick.
        If txtDatadir.Text = "" Then txtDatadir.Text = My.Application.Info.DirectoryPath & "\data"
        ' The doubled && shows as a single & in the label, because a single & marks a keyboard
        ' mnemonic.
        Dim teksttemp = "In TKStrike or KP&&P, use the following  URL to connect: http://<IPAddress>:<Port>"
        ' The placeholders are filled from the chosen local address and the WT port box each tick,
        ' so the hint follows edits to either at once.
        lblDaedo.Text = Replace(teksttemp, "<IPAddress>", cboIPAddress.Text)
        lblDaedo.Text = Replace(lblDaedo.Text, "<Port>", txtPort.Text)
        ' The PSS test button stays disabled while the PSS box is empty.
        cmdTestPSS.Enabled = txtPSS.Text <> ""
    End Sub

End Class
