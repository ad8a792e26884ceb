' Manages the server window's settings and tray behaviour. Minimizing swaps the window for a tray
' icon, and the tray icon or its context menu brings it back. Most control-change handlers persist
' their value with SaveSetting under the "Algemeen" section and, where needed, mirror it into a
' shared field such as the timeouts; handlers checking formload skip writing while the form is
' being filled. getLocalAddresses fills the IP list and reselects the stored address, which
' through the selection handler also updates the displayed URL. TestConnections is a polling loop,
' meant for a background thread, that probes the configured endpoints every two seconds, shows
' results on labels through Invoke, runs the PSS probe only after the test button raises TestPSS,
' and ends once ThreadAbort is set.
Partial Public Class WS_Main

    ''' <summary>
    ''' Only the minimized state is acted on. The window is hidden so it leaves the taskbar, and the
    ''' tray icon is made visible first so the application stays reachable; the balloon tip is
    ''' requested for 500 ms.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If WindowState = FormWindowState.Minimized Then
            NotifyIcon1.Visible = True
            NotifyIcon1.Icon = My.Resources.TaekoPlan_Icon_v2_best_quality_WEB
            NotifyIcon1.Text = "TP4_Webserver for TaekoPlan"
            Me.Hide()
            NotifyIcon1.BalloonTipText = "'TP4_Webserver available in the system tray"
            NotifyIcon1.ShowBalloonTip(500)
        End If
    End Sub
    ''' <summary>
    ''' Show must come before restoring WindowState, since the form was hidden rather than merely
    ''' minimized; the tray icon is then removed so only one entry point is visible.
    ''' </summary>
    Private Sub NotifyIcon1_DoubleClick(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick

        Me.Show()
        WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
    End Sub
    Private Sub TxtNumberOfFights_ValueChanged(sender As Object, e As EventArgs) Handles txtNumberOfFights.ValueChanged
        ' While formload is set the controls are being filled from stored settings, so skipping
        ' here stops those loaded values from being written straight back.
        If formload Then Exit Sub
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="NoOfFights", setting:=txtNumberOfFights.Text)

    End Sub
    Private Sub CmbCategoryName_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cmbCategoryName.SelectedIndexChanged
        If formload Then Exit Sub
        ' The selected index is stored, not the text, so reloading depends on the list keeping the
        ' same order.
        SaveSetting(appName:="TP4_webserver", section:="Algemeen", key:="CategorieNaam", setting:=cmbCategoryName.SelectedIndex)


    End Sub

    Private Sub TxtCallerdataPort_TextChanged(sender As Object, e As EventArgs) Handles txtCallerdataPort.TextChanged
        If formload Then Exit Sub
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="Callerdata_PORT", setting:=txtCallerdataPort.Text)

    End Sub

    Private Sub TxtPort_TextChanged(sender As Object, e As EventArgs) Handles txtPort.TextChanged
        If formload Then Exit Sub
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="WebserverWorldTaekwondo_Port", setting:=txtPort.Text)

    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

    End Sub

    ''' <summary>
    ''' Same restore sequence as the tray icon double-click, offered from the tray context menu.
    ''' </summary>
    Private Sub CntOpen_click(sender As Object, e As EventArgs) Handles cntOpen.Click
        Me.Show()
        WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
    End Sub

    Private Sub CntClose_click(sender As Object, e As EventArgs) Handles cntClose.Click
        ' Closing runs the normal form-closing path rather than only hiding the window.
        Me.Close()
    End Sub

    Private Sub CmbTimeoutRTDS1_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cmbTimeoutRTDS1.SelectedIndexChanged
        If formload Then Exit Sub
        ' The stored value is the index, and the live timeout is derived from it by scaling by
        ' 100: index 0 gives 0, index 5 gives 500. The other three timeout handlers below follow
        ' the same rule.
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="Timeout_RTDS1", setting:=cmbTimeoutRTDS1.SelectedIndex)
        TimeoutRTDS1 = cmbTimeoutRTDS1.SelectedIndex * 100
    End Sub
    Private Sub CmbTimeoutRTDS2_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cmbTimeoutRTDS2.SelectedIndexChanged
        If formload Then Exit Sub
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="Timeout_RTDS2", setting:=cmbTimeoutRTDS2.SelectedIndex)
        TimeoutRTDS2 = cmbTimeoutRTDS2.SelectedIndex * 100
    End Sub
    Private Sub CmbTimeoutExternal_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cmbTimeoutExternal.SelectedIndexChanged
        If formload Then Exit Sub
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="Timeout_External", setting:=cmbTimeoutExternal.SelectedIndex)
        TimeoutExternal = cmbTimeoutExternal.SelectedIndex * 100
    End Sub
    Private Sub CmbTimeoutTP_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cmbTimeoutTP.SelectedIndexChanged
        If formload Then Exit Sub
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="Timeout_TP", setting:=cmbTimeoutTP.SelectedIndex)
        TimeoutTP = cmbTimeoutTP.SelectedIndex * 100
    End Sub

    ''' <summary>
    ''' Lists this machine's addresses and picks one; the return value is always True.
    ''' </summary>
    Private Function getLocalAddresses() As Boolean

        Dim ind As Integer
        Dim MyName As String = System.Net.Dns.GetHostName()

        Dim DaedoLocalIP As String = ""

        cboIPAddress.Items.Clear()
        ' The host entry is resolved again for each access, so the list is read several times per
        ' address.
        For ind = 0 To UBound(System.Net.Dns.GetHostEntry(MyName).AddressList)
            ' Addresses whose text contains a colon are left out, which excludes IPv6 addresses
            ' and keeps only IPv4 ones in the list.
            If InStr(System.Net.Dns.GetHostEntry(MyName).AddressList(ind).ToString(), ":") = 0 Then
                cboIPAddress.Items.Add(System.Net.Dns.GetHostEntry(MyName).AddressList(ind).ToString())
            End If
        Next
        ' Falls back to "localhost" when nothing is stored; that text is never added by the loop
        ' above, so in that case the match below finds nothing.
        DaedoLocalIP = GetSetting(appName:="TP4_Webserver", section:="Algemeen", key:="DaedoLocalIP", [Default]:="localhost")

        'Also check, what is stored in the application settings.
        If cboIPAddress.Items.Count = 1 Then   'If there's just 1 active IP item, select it. Otherwise you can choose it from the drop down list
            cboIPAddress.SelectedIndex = 0
        Else
            ' With zero or several addresses, nothing stays selected unless the stored address is
            ' still present in the list, in which case it is reselected.
            cboIPAddress.SelectedIndex = -1
            For ind = 0 To cboIPAddress.Items.Count - 1
                If DaedoLocalIP = cboIPAddress.Items(ind).Text Then
                    ' Changing SelectedIndex raises CboIPAddress_SelectedIndexChanged, which saves
                    ' the address again and rebuilds lblIP.
                    cboIPAddress.SelectedIndex = ind
                    Exit For
                End If
            Next
        End If
        Return True
    End Function
    Private Sub CboIPAddress_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cboIPAddress.SelectedIndexChanged
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="DaedoLocalIP", setting:=cboIPAddress.Text)
        lblIP.Text = "http://" & cboIPAddress.Text & ":" & txtPort.Text
    End Sub

    Private Sub cmbCategorie_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cmbCategorie.SelectedIndexChanged
        ' Both fields are one-based: the first list entry (index 0) gives group 1. This choice is
        ' not persisted.
        categoriegroep = cmbCategorie.SelectedIndex + 1
        main_categorie = cmbCategorie.SelectedIndex + 1
    End Sub

    Private Sub cboRegisterPSS_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cboRegisterPSS.SelectedIndexChanged
        SaveSetting(appName:="TP4_Webserver", section:="Algemeen", key:="RegisterPSS", setting:=cboRegisterPSS.SelectedIndex)

        ' The index is both saved and kept in RegisterPSS for the running session.
        RegisterPSS = cboRegisterPSS.SelectedIndex
    End Sub
    ''' <summary>
    ''' Runs until ThreadAbort is set. Each endpoint has its own Try, so a failed probe, for example
    ''' a port that is no number making CInt throw, only skips that endpoint and leaves its label as
    ''' it was.
    ''' </summary>
    Private Function TestConnections()

        Dim colour As Drawing.Color
        ' colour and okornot are shared by all probes and captured by the lambdas; Invoke waits
        ' for the UI update, so each label reads its own values before the next probe overwrites
        ' them.
        Dim okornot As String = ""

        While 1

            Try
                If txtRTDSURL1.Text <> "" And txtRTDSPort1.Text <> "" Then
                    Dim connected As Boolean = Task.Run(Of Boolean)(Function() IsPortOpenAsync(Replace(txtRTDSURL1.Text, "http://", ""), CInt(txtRTDSPort1.Text))).Result

                    If connected = True Then
                        colour = Drawing.Color.Green
                        okornot = "OK"
                    Else
                        colour = Drawing.Color.Red
                        okornot = "NOT"
                    End If

                    ' Labels are updated only when InvokeRequired is true, so the results appear
                    ' only while this method runs on a thread other than the UI thread.
                    If InvokeRequired = True Then
                        Invoke(New MethodInvoker(Sub()
                                                     lblRTDS1.ForeColor = colour
                                                     lblRTDS1.Text = "URL " & txtRTDSURL1.Text & " with port " & txtRTDSPort1.Text & " is " & okornot
                                                     lblRTDS1.Visible = True
                                                 End Sub))
                    End If

                Else
                    ' An empty URL or port hides the label instead of probing.
                    If InvokeRequired = True Then
                        Invoke(New MethodInvoker(Sub()
                                                     lblRTDS1.Visible = False

                                                 End Sub))
                    End If
                End If

            Catch ex As Exception

            End Try
            Try
                If txtRTDSURL2.Text <> "" And txtRTDSPort2.Text <> "" Then
                    ' Second RTDS endpoint, handled like the first.
                    Dim connected2 As Boolean = Task.Run(Of Boolean)(Function() IsPortOpenAsync(Replace(txtRTDSURL2.Text, "http://", ""), CInt(txtRTDSPort2.Text))).Result

                    If connected2 = True Then
                        colour = Drawing.Color.Green
                        okornot = "OK"
                    Else
                        colour = Drawing.Color.Red
                        okornot = "NOT"
                    End If
                    If InvokeRequired = True Then
                        Invoke(New MethodInvoker(Sub()
                                                     lblRTDS2.ForeColor = colour
                                                     lblRTDS2.Text = "URL " & txtRTDSURL2.Text & " with port " & txtRTDSPort2.Text & " is " & okornot
                                                     lblRTDS2.Visible = True
                                                 End Sub))
                    End If
                Else
                    If InvokeRequired = True Then
                        Invoke(New MethodInvoker(Sub()
                                                     lblRTDS2.Visible = False

                                                 End Sub))
                    End If

                End If

            Catch ex As Exception

            End Try
            Try
                If txtExternalURL.Text <> "" And txtExternalPort.Text <> "" Then

                    ' External endpoint, same probe and label handling as the RTDS ones.
                    Dim connected3 As Boolean = Task.Run(Of Boolean)(Function() IsPortOpenAsync(Replace(txtExternalURL.Text, "http://", ""), CInt(txtExternalPort.Text))).Result
                    If connected3 = True Then
                        colour = Drawing.Color.Green
                        okornot = "OK"
                    Else
                        colour = Drawing.Color.Red
                        okornot = "NOT"
                    End If
                    If InvokeRequired = True Then
                        Invoke(New MethodInvoker(Sub()
                                                     lblExternal.ForeColor = colour
                                                     lblExternal.Text = "URL " & txtExternalURL.Text & " with port " & txtExternalPort.Text & " is " & okornot
                                                     lblExternal.Visible = True
                                                 End Sub))

                    End If

                Else
                    If InvokeRequired = True Then
                        Invoke(New MethodInvoker(Sub()

                                                     lblExternal.Visible = False

                                                 End Sub))
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If txtTaekoPlanURL.Text <> "" And txtTaekoPlanPort.Text <> "" Then
                    ' TaekoPlan endpoint, same probe and label handling.
                    Dim connected4 As Boolean = Task.Run(Of Boolean)(Function() IsPortOpenAsync(Replace(txtTaekoPlanURL.Text, "http://", ""), CInt(txtTaekoPlanPort.Text))).Result
                    If connected4 = True Then
                        colour = Drawing.Color.Green
                        okornot = "OK"
                    Else
                        colour = Drawing.Color.Red
                        okornot = "NOT"
                    End If
                    If InvokeRequired = True Then
                        Invoke(New MethodInvoker(Sub()
                                                     lblTaekoPlan.ForeColor = colour
                                                     lblTaekoPlan.Text = "URL " & txtTaekoPlanURL.Text & " with port " & txtTaekoPlanPort.Text & " is " & okornot
                                                     lblTaekoPlan.Visible = True
                                                 End Sub))

                    End If
                Else
                    If InvokeRequired = True Then
                        Invoke(New MethodInvoker(Sub()

                                                     lblTaekoPlan.Visible = False

                                                 End Sub))
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                ' The PSS probe is one-shot: it runs only on the pass after the test button was
                ' pressed, then TestPSS is cleared.
                If TestPSS = True Then
                    If txtPSS.Text <> "" And txtPort.Text <> "" Then
                        ' This Invoke has no InvokeRequired check, so it relies on this loop
                        ' running off the UI thread.
                        Invoke(New MethodInvoker(Sub()
                                                     cmdTestPSS.Text = "Testing..."
                                                 End Sub))

                        ' The PSS host is probed on the webserver port from txtPort, not on a
                        ' separate port field, and without stripping a prefix.
                        Dim connected5 As Boolean = Task.Run(Of Boolean)(Function() IsPortOpenAsync(txtPSS.Text, CInt(txtPort.Text))).Result

                        If connected5 = True Then
                            colour = Drawing.Color.Green
                            okornot = "OK"
                        Else
                            colour = Drawing.Color.Red
                            okornot = "NOT"
                        End If
                        If InvokeRequired = True Then
                            Invoke(New MethodInvoker(Sub()
                                                         lblPSS.ForeColor = colour
                                                         lblPSS.Text = "Host " & txtPSS.Text & " with port " & txtPort.Text & " is " & okornot
                                                         lblPSS.Visible = True

                                                     End Sub))
                        End If
                        ' The button caption is restored only after the result label has been
                        ' written.
                        If InvokeRequired = True Then
                            Invoke(New MethodInvoker(Sub()

                                                         cmdTestPSS.Text = "Test connection"
                                                     End Sub))

                        End If
                    Else
                        If InvokeRequired = True Then
                            Invoke(New MethodInvoker(Sub()
                                                         lblPSS.Visible = False

                                                     End Sub))
                        End If
                    End If
                    ' Cleared even when the fields were empty, so a press with no host only hides
                    ' the label.
                    TestPSS = False
                End If

            Catch ex As Exception
                ' A probe that throws (a port that is no number) ends this press as well.
                TestPSS = False
                Invoke(New MethodInvoker(Sub() cmdTestPSS.Text = "Test connection"))
            End Try

            ' The abort flag is checked after the sleep, so stopping can take up to two seconds
            ' plus any probe still running.
            Threading.Thread.Sleep(2000)
            If ThreadAbort = True Then
                Exit While
            End If
        End While

    End Function
    Private Sub cmdTestPSS_Click(sender As Object, e As EventArgs)
        txtPSS.Text = ""
    End Sub

    Private Sub RadButton1_Click(sender As Object, e As EventArgs) Handles cmdTestPSS.Click
        ' Only raises the flag; the polling loop picks it up on its next pass, up to about two
        ' seconds later.
        TestPSS = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container holds designer-created components and is disposed only on
            ' an explicit Dispose, not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
