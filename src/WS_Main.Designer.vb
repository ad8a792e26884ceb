Partial Class WS_Main
    Inherits Telerik.WinControls.UI.RadForm

    Friend WithEvents txtDatadir As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents cmbCategorie As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents cmbDatum As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents cmbToernooi As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents Button4 As Telerik.WinControls.UI.RadButton
    Friend WithEvents cmdApply As Telerik.WinControls.UI.RadButton
    Friend WithEvents Label4 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents Label2 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents Label1 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeader As Telerik.WinControls.UI.RadLabel
    Friend WithEvents Label3 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnClear As Telerik.WinControls.UI.RadButton
    Friend WithEvents ToggleData As Telerik.WinControls.UI.RadToggleSwitch
    Public WithEvents txtCommunication As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents cmdClear As Telerik.WinControls.UI.RadButton
    Friend WithEvents RadPageView1 As Telerik.WinControls.UI.RadPageView
    Friend WithEvents pageTournament As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents pageSetup As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents txtRTDSPort2 As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtRTDSPort1 As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel4 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel5 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel3 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtRTDSURL2 As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel2 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtRTDSURL1 As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel6 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtExternalPort As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel7 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel8 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtExternalURL As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents pageCommunication As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents txtPort As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel1 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents cmdStartComm As Telerik.WinControls.UI.RadButton
    Friend WithEvents txtTaekoPlanPort As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel9 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel10 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtTaekoPlanURL As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents cmdScoreboard As Telerik.WinControls.UI.RadButton
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents txtNumberOfFights As Telerik.WinControls.UI.RadSpinEditor
    Friend WithEvents TelerikMetroTheme1 As Telerik.WinControls.Themes.TelerikMetroTheme
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmbCategoryName As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents RadLabel11 As Telerik.WinControls.UI.RadLabel
    ''' <summary>
    ''' Creates the controls and lays them out plainly on the four pages.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.RadPageView1 = New Telerik.WinControls.UI.RadPageView()
        Me.pageTournament = New Telerik.WinControls.UI.RadPageViewPage() With {.Text = "Tournament"}
        Me.pageSetup = New Telerik.WinControls.UI.RadPageViewPage() With {.Text = "External setup"}
        Me.pageCommunication = New Telerik.WinControls.UI.RadPageViewPage() With {.Text = "Communication"}
        Me.pageAPI = New Telerik.WinControls.UI.RadPageViewPage() With {.Text = "API"}
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TelerikMetroTheme1 = New Telerik.WinControls.Themes.TelerikMetroTheme()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components) With {.Interval = 500, .Enabled = True}
        Me.cntOpen = New System.Windows.Forms.ToolStripMenuItem("Open")
        Me.cntClose = New System.Windows.Forms.ToolStripMenuItem("Close")
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cntOpen, Me.cntClose})
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components) With {.ContextMenuStrip = Me.ContextMenuStrip1}
        Me.SuspendLayout()

        'pageTournament
        Me.lblHeader = AddLabel(pageTournament, "Webserver for the scoring systems", 20, 15, 500)
        Me.lblHeader.Font = New System.Drawing.Font(Me.Font.FontFamily, 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1 = AddLabel(pageTournament, "Data directory", 20, 60)
        Me.txtDatadir = AddControl(pageTournament, New Telerik.WinControls.UI.RadTextBox(), 150, 58, 380)
        Me.Button4 = AddControl(pageTournament, New Telerik.WinControls.UI.RadButton() With {.Text = "..."}, 540, 56, 40, 26)
        Me.cmdApply = AddControl(pageTournament, New Telerik.WinControls.UI.RadButton() With {.Text = "Apply"}, 590, 56, 90, 26)
        Me.Label2 = AddLabel(pageTournament, "Tournament", 20, 100)
        Me.cmbToernooi = AddControl(pageTournament, New Telerik.WinControls.UI.RadDropDownList(), 150, 98, 530)
        Me.Label3 = AddLabel(pageTournament, "Date", 20, 140)
        Me.cmbDatum = AddControl(pageTournament, New Telerik.WinControls.UI.RadDropDownList(), 150, 138, 200)
        Me.Label4 = AddLabel(pageTournament, "Category", 20, 180)
        Me.cmbCategorie = AddControl(pageTournament, New Telerik.WinControls.UI.RadDropDownList(), 150, 178, 530)
        Me.lblToernooitype = AddLabel(pageTournament, "", 150, 220, 300)
        Me.cmdStartComm = AddControl(pageTournament, New Telerik.WinControls.UI.RadButton() With {.Text = "Start", .Visible = False}, 150, 260, 130, 30)
        Me.cmdScoreboard = AddControl(pageTournament, New Telerik.WinControls.UI.RadButton() With {.Text = "Scoreboard", .Visible = False}, 300, 260, 130, 30)
        Me.PictureBox1 = AddControl(pageTournament, New System.Windows.Forms.PictureBox(), 20, 320, 100, 60)
        Me.PictureBox2 = AddControl(pageTournament, New System.Windows.Forms.PictureBox(), 140, 320, 100, 60)
        Me.PictureBox3 = AddControl(pageTournament, New System.Windows.Forms.PictureBox(), 260, 320, 100, 60)
        Me.PictureBox4 = AddControl(pageTournament, New System.Windows.Forms.PictureBox(), 380, 320, 100, 60)

        'pageSetup: one row per receiver, then the servers and the scoring-system options
        Me.RadLabel2 = AddLabel(pageSetup, "RTDS 1 URL", 20, 15)
        Me.txtRTDSURL1 = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 150, 13, 200)
        Me.RadLabel4 = AddLabel(pageSetup, "Port", 360, 15, 40)
        Me.txtRTDSPort1 = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 400, 13, 60)
        Me.RadLabel15 = AddLabel(pageSetup, "Timeout (ms)", 470, 15, 90)
        Me.cmbTimeoutRTDS1 = AddControl(pageSetup, New Telerik.WinControls.UI.RadDropDownList(), 560, 13, 70)
        Me.lblRTDS1 = AddLabel(pageSetup, "", 150, 38, 480)
        Me.RadLabel3 = AddLabel(pageSetup, "RTDS 2 URL", 20, 65)
        Me.txtRTDSURL2 = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 150, 63, 200)
        Me.RadLabel5 = AddLabel(pageSetup, "Port", 360, 65, 40)
        Me.txtRTDSPort2 = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 400, 63, 60)
        Me.RadLabel16 = AddLabel(pageSetup, "Timeout (ms)", 470, 65, 90)
        Me.cmbTimeoutRTDS2 = AddControl(pageSetup, New Telerik.WinControls.UI.RadDropDownList(), 560, 63, 70)
        Me.lblRTDS2 = AddLabel(pageSetup, "", 150, 88, 480)
        Me.RadLabel7 = AddLabel(pageSetup, "External URL", 20, 115)
        Me.txtExternalURL = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 150, 113, 200)
        Me.RadLabel6 = AddLabel(pageSetup, "Port", 360, 115, 40)
        Me.txtExternalPort = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 400, 113, 60)
        Me.RadLabel17 = AddLabel(pageSetup, "Timeout (ms)", 470, 115, 90)
        Me.cmbTimeoutExternal = AddControl(pageSetup, New Telerik.WinControls.UI.RadDropDownList(), 560, 113, 70)
        Me.lblExternal = AddLabel(pageSetup, "", 150, 138, 480)
        Me.RadLabel10 = AddLabel(pageSetup, "Results receiver URL", 20, 165, 130)
        Me.txtTaekoPlanURL = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 150, 163, 200)
        Me.RadLabel9 = AddLabel(pageSetup, "Port", 360, 165, 40)
        Me.txtTaekoPlanPort = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 400, 163, 60)
        Me.RadLabel18 = AddLabel(pageSetup, "Timeout (ms)", 470, 165, 90)
        Me.cmbTimeoutTP = AddControl(pageSetup, New Telerik.WinControls.UI.RadDropDownList(), 560, 163, 70)
        Me.lblTaekoPlan = AddLabel(pageSetup, "", 150, 188, 480)
        Me.RadLabel1 = AddLabel(pageSetup, "Scoring-system port", 20, 220, 130)
        Me.txtPort = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 150, 218, 60)
        Me.RadLabel12 = AddLabel(pageSetup, "Caller app port", 230, 220, 100)
        Me.txtCallerdataPort = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 330, 218, 60)
        Me.RadLabel19 = AddLabel(pageSetup, "IP address", 20, 250)
        Me.cboIPAddress = AddControl(pageSetup, New Telerik.WinControls.UI.RadDropDownList(), 150, 248, 160)
        Me.lblOVRInfo = AddLabel(pageSetup, "Scoring systems connect to:", 330, 250, 170)
        Me.lblIP = AddLabel(pageSetup, "", 500, 250, 200)
        Me.lblDaedo = AddLabel(pageSetup, "", 20, 275, 680)
        Me.RadLabel8 = AddLabel(pageSetup, "Number of fights", 20, 305)
        Me.txtNumberOfFights = AddControl(pageSetup, New Telerik.WinControls.UI.RadSpinEditor(), 150, 303, 60)
        Me.RadLabel11 = AddLabel(pageSetup, "Category naming", 230, 305, 110)
        Me.cmbCategoryName = AddControl(pageSetup, New Telerik.WinControls.UI.RadDropDownList(), 340, 303, 160)
        Me.RadLabel20 = AddLabel(pageSetup, "Scoring actions", 20, 335)
        Me.cboRegisterPSS = AddControl(pageSetup, New Telerik.WinControls.UI.RadDropDownList(), 150, 333, 160)
        Me.cboRegisterPSS.Items.Add("do not register")
        Me.cboRegisterPSS.Items.Add("register")
        Me.RadLabel13 = AddLabel(pageSetup, "Scoring-system connection", 20, 370, 200)
        Me.RadLabel21 = AddLabel(pageSetup, "PSS host", 20, 398)
        Me.txtPSS = AddControl(pageSetup, New Telerik.WinControls.UI.RadTextBox(), 150, 396, 160)
        Me.cmdTestPSS = AddControl(pageSetup, New Telerik.WinControls.UI.RadButton() With {.Text = "Test connection", .Enabled = False}, 320, 394, 130, 26)
        Me.lblPSS = AddLabel(pageSetup, "", 150, 424, 480)
        Me.RadLabel14 = AddLabel(pageSetup, "", 460, 398, 60)
        Me.PictureBox6 = AddControl(pageSetup, New System.Windows.Forms.PictureBox(), 560, 300, 60, 40)
        Me.picPSS = AddControl(pageSetup, New System.Windows.Forms.PictureBox(), 560, 350, 60, 40)
        Me.PictureBox7 = AddControl(pageSetup, New System.Windows.Forms.PictureBox(), 630, 350, 60, 40)

        'pageCommunication
        Me.txtCommunication = AddControl(pageCommunication, New Telerik.WinControls.UI.RadTextBox() With {.Multiline = True, .ScrollBars = System.Windows.Forms.ScrollBars.Both}, 10, 45, 700, 380)
        Me.txtCommunication.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ToggleData = AddControl(pageCommunication, New Telerik.WinControls.UI.RadToggleSwitch() With {.Text = "Show data"}, 10, 10, 110, 26)
        Me.cmdClear = AddControl(pageCommunication, New Telerik.WinControls.UI.RadButton() With {.Text = "Clear"}, 130, 10, 90, 26)
        Me.btnClear = AddControl(pageCommunication, New Telerik.WinControls.UI.RadButton() With {.Text = "Clear queues"}, 230, 10, 110, 26)

        'pageAPI
        Me.txtAPI = AddControl(pageAPI, New Telerik.WinControls.UI.RadTextBox() With {.Multiline = True, .ScrollBars = System.Windows.Forms.ScrollBars.Both, .ReadOnly = True}, 10, 10, 700, 415)
        Me.txtAPI.Anchor = Me.txtCommunication.Anchor

        'RadPageView1
        Me.RadPageView1.Controls.AddRange(New System.Windows.Forms.Control() {Me.pageTournament, Me.pageSetup, Me.pageCommunication, Me.pageAPI})
        Me.RadPageView1.Dock = System.Windows.Forms.DockStyle.Fill

        'WS_Main
        Me.ClientSize = New System.Drawing.Size(740, 500)
        Me.Controls.Add(Me.RadPageView1)
        Me.Name = "WS_Main"
        Me.Text = "TP4 Webserver"
        Me.ResumeLayout(False)
    End Sub

    Private Function AddControl(Of T As System.Windows.Forms.Control)(page As Telerik.WinControls.UI.RadPageViewPage, ctl As T, x As Integer, y As Integer, width As Integer, Optional height As Integer = 0) As T
        ctl.Location = New System.Drawing.Point(x, y)
        ctl.Width = width
        If height > 0 Then ctl.Height = height
        page.Controls.Add(ctl)
        Return ctl
    End Function

    Private Function AddLabel(page As Telerik.WinControls.UI.RadPageViewPage, text As String, x As Integer, y As Integer, Optional width As Integer = 120) As Telerik.WinControls.UI.RadLabel
        Return AddControl(page, New Telerik.WinControls.UI.RadLabel() With {.Text = text, .AutoSize = False}, x, y, width, 20)
    End Function
End Class
