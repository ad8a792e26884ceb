<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WS_DaedoScreens
    Inherits Telerik.WinControls.UI.RadForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WS_DaedoScreens))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miExit = New System.Windows.Forms.ToolStripButton()
        Me.miHelp = New System.Windows.Forms.ToolStripButton()
        Me.PnlDaedoScreen1 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen2 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen3 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen4 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen5 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen6 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen7 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen8 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen9 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen10 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen11 = New TP4_Webserver.pnlDaedoScreen()
        Me.PnlDaedoScreen12 = New TP4_Webserver.pnlDaedoScreen()
        Me.ToolStrip1.SuspendLayout()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.miExit, Me.miHelp})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'miExit
        '
        resources.ApplyResources(Me.miExit, "miExit")
        Me.miExit.Name = "miExit"
        '
        'miHelp
        '
        resources.ApplyResources(Me.miHelp, "miHelp")
        Me.miHelp.Name = "miHelp"
        '
        'PnlDaedoScreen1
        '
        Me.PnlDaedoScreen1.Category = "Category"
        Me.PnlDaedoScreen1.CourtNo = "Veld 1"
        Me.PnlDaedoScreen1.flag1picture = Nothing
        Me.PnlDaedoScreen1.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen1, "PnlDaedoScreen1")
        Me.PnlDaedoScreen1.Match = "000"
        Me.PnlDaedoScreen1.Name = "PnlDaedoScreen1"
        Me.PnlDaedoScreen1.NameBlue = ""
        Me.PnlDaedoScreen1.NameRed = ""
        Me.PnlDaedoScreen1.ResultRound1 = ""
        Me.PnlDaedoScreen1.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen1.ResultRound2 = ""
        Me.PnlDaedoScreen1.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen1.ResultRound3 = ""
        Me.PnlDaedoScreen1.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen1.Rondenaam = "Round of..."
        Me.PnlDaedoScreen1.Round = ""
        Me.PnlDaedoScreen1.RoundTime = ""
        Me.PnlDaedoScreen1.ScoreBlue = ""
        Me.PnlDaedoScreen1.ScoreRed = ""
        Me.PnlDaedoScreen1.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen1.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen1.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen1.WarningBlue = ""
        Me.PnlDaedoScreen1.WarningRed = ""
        '
        'PnlDaedoScreen2
        '
        Me.PnlDaedoScreen2.Category = "Category"
        Me.PnlDaedoScreen2.CourtNo = "Veld 1"
        Me.PnlDaedoScreen2.flag1picture = Nothing
        Me.PnlDaedoScreen2.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen2, "PnlDaedoScreen2")
        Me.PnlDaedoScreen2.Match = "000"
        Me.PnlDaedoScreen2.Name = "PnlDaedoScreen2"
        Me.PnlDaedoScreen2.NameBlue = ""
        Me.PnlDaedoScreen2.NameRed = ""
        Me.PnlDaedoScreen2.ResultRound1 = ""
        Me.PnlDaedoScreen2.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen2.ResultRound2 = ""
        Me.PnlDaedoScreen2.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen2.ResultRound3 = ""
        Me.PnlDaedoScreen2.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen2.Rondenaam = "Round of..."
        Me.PnlDaedoScreen2.Round = ""
        Me.PnlDaedoScreen2.RoundTime = ""
        Me.PnlDaedoScreen2.ScoreBlue = ""
        Me.PnlDaedoScreen2.ScoreRed = ""
        Me.PnlDaedoScreen2.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen2.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen2.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen2.WarningBlue = ""
        Me.PnlDaedoScreen2.WarningRed = ""
        '
        'PnlDaedoScreen3
        '
        Me.PnlDaedoScreen3.Category = "Category"
        Me.PnlDaedoScreen3.CourtNo = "Veld 1"
        Me.PnlDaedoScreen3.flag1picture = Nothing
        Me.PnlDaedoScreen3.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen3, "PnlDaedoScreen3")
        Me.PnlDaedoScreen3.Match = "000"
        Me.PnlDaedoScreen3.Name = "PnlDaedoScreen3"
        Me.PnlDaedoScreen3.NameBlue = ""
        Me.PnlDaedoScreen3.NameRed = ""
        Me.PnlDaedoScreen3.ResultRound1 = ""
        Me.PnlDaedoScreen3.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen3.ResultRound2 = ""
        Me.PnlDaedoScreen3.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen3.ResultRound3 = ""
        Me.PnlDaedoScreen3.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen3.Rondenaam = "Round of..."
        Me.PnlDaedoScreen3.Round = ""
        Me.PnlDaedoScreen3.RoundTime = ""
        Me.PnlDaedoScreen3.ScoreBlue = ""
        Me.PnlDaedoScreen3.ScoreRed = ""
        Me.PnlDaedoScreen3.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen3.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen3.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen3.WarningBlue = ""
        Me.PnlDaedoScreen3.WarningRed = ""
        '
        'PnlDaedoScreen4
        '
        Me.PnlDaedoScreen4.Category = "Category"
        Me.PnlDaedoScreen4.CourtNo = "Veld 1"
        Me.PnlDaedoScreen4.flag1picture = Nothing
        Me.PnlDaedoScreen4.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen4, "PnlDaedoScreen4")
        Me.PnlDaedoScreen4.Match = "000"
        Me.PnlDaedoScreen4.Name = "PnlDaedoScreen4"
        Me.PnlDaedoScreen4.NameBlue = ""
        Me.PnlDaedoScreen4.NameRed = ""
        Me.PnlDaedoScreen4.ResultRound1 = ""
        Me.PnlDaedoScreen4.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen4.ResultRound2 = ""
        Me.PnlDaedoScreen4.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen4.ResultRound3 = ""
        Me.PnlDaedoScreen4.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen4.Rondenaam = "Round of..."
        Me.PnlDaedoScreen4.Round = ""
        Me.PnlDaedoScreen4.RoundTime = ""
        Me.PnlDaedoScreen4.ScoreBlue = ""
        Me.PnlDaedoScreen4.ScoreRed = ""
        Me.PnlDaedoScreen4.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen4.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen4.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen4.WarningBlue = ""
        Me.PnlDaedoScreen4.WarningRed = ""
        '
        'PnlDaedoScreen5
        '
        Me.PnlDaedoScreen5.Category = "Category"
        Me.PnlDaedoScreen5.CourtNo = "Veld 1"
        Me.PnlDaedoScreen5.flag1picture = Nothing
        Me.PnlDaedoScreen5.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen5, "PnlDaedoScreen5")
        Me.PnlDaedoScreen5.Match = "000"
        Me.PnlDaedoScreen5.Name = "PnlDaedoScreen5"
        Me.PnlDaedoScreen5.NameBlue = ""
        Me.PnlDaedoScreen5.NameRed = ""
        Me.PnlDaedoScreen5.ResultRound1 = ""
        Me.PnlDaedoScreen5.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen5.ResultRound2 = ""
        Me.PnlDaedoScreen5.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen5.ResultRound3 = ""
        Me.PnlDaedoScreen5.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen5.Rondenaam = "Round of..."
        Me.PnlDaedoScreen5.Round = ""
        Me.PnlDaedoScreen5.RoundTime = ""
        Me.PnlDaedoScreen5.ScoreBlue = ""
        Me.PnlDaedoScreen5.ScoreRed = ""
        Me.PnlDaedoScreen5.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen5.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen5.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen5.WarningBlue = ""
        Me.PnlDaedoScreen5.WarningRed = ""
        '
        'PnlDaedoScreen6
        '
        Me.PnlDaedoScreen6.Category = "Category"
        Me.PnlDaedoScreen6.CourtNo = "Veld 1"
        Me.PnlDaedoScreen6.flag1picture = Nothing
        Me.PnlDaedoScreen6.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen6, "PnlDaedoScreen6")
        Me.PnlDaedoScreen6.Match = "000"
        Me.PnlDaedoScreen6.Name = "PnlDaedoScreen6"
        Me.PnlDaedoScreen6.NameBlue = ""
        Me.PnlDaedoScreen6.NameRed = ""
        Me.PnlDaedoScreen6.ResultRound1 = ""
        Me.PnlDaedoScreen6.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen6.ResultRound2 = ""
        Me.PnlDaedoScreen6.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen6.ResultRound3 = ""
        Me.PnlDaedoScreen6.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen6.Rondenaam = "Round of..."
        Me.PnlDaedoScreen6.Round = ""
        Me.PnlDaedoScreen6.RoundTime = ""
        Me.PnlDaedoScreen6.ScoreBlue = ""
        Me.PnlDaedoScreen6.ScoreRed = ""
        Me.PnlDaedoScreen6.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen6.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen6.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen6.WarningBlue = ""
        Me.PnlDaedoScreen6.WarningRed = ""
        '
        'PnlDaedoScreen7
        '
        Me.PnlDaedoScreen7.Category = "Category"
        Me.PnlDaedoScreen7.CourtNo = "Veld 1"
        Me.PnlDaedoScreen7.flag1picture = Nothing
        Me.PnlDaedoScreen7.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen7, "PnlDaedoScreen7")
        Me.PnlDaedoScreen7.Match = "000"
        Me.PnlDaedoScreen7.Name = "PnlDaedoScreen7"
        Me.PnlDaedoScreen7.NameBlue = ""
        Me.PnlDaedoScreen7.NameRed = ""
        Me.PnlDaedoScreen7.ResultRound1 = ""
        Me.PnlDaedoScreen7.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen7.ResultRound2 = ""
        Me.PnlDaedoScreen7.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen7.ResultRound3 = ""
        Me.PnlDaedoScreen7.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen7.Rondenaam = "Round of..."
        Me.PnlDaedoScreen7.Round = ""
        Me.PnlDaedoScreen7.RoundTime = ""
        Me.PnlDaedoScreen7.ScoreBlue = ""
        Me.PnlDaedoScreen7.ScoreRed = ""
        Me.PnlDaedoScreen7.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen7.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen7.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen7.WarningBlue = ""
        Me.PnlDaedoScreen7.WarningRed = ""
        '
        'PnlDaedoScreen8
        '
        Me.PnlDaedoScreen8.Category = "Category"
        Me.PnlDaedoScreen8.CourtNo = "Veld 1"
        Me.PnlDaedoScreen8.flag1picture = Nothing
        Me.PnlDaedoScreen8.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen8, "PnlDaedoScreen8")
        Me.PnlDaedoScreen8.Match = "000"
        Me.PnlDaedoScreen8.Name = "PnlDaedoScreen8"
        Me.PnlDaedoScreen8.NameBlue = ""
        Me.PnlDaedoScreen8.NameRed = ""
        Me.PnlDaedoScreen8.ResultRound1 = ""
        Me.PnlDaedoScreen8.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen8.ResultRound2 = ""
        Me.PnlDaedoScreen8.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen8.ResultRound3 = ""
        Me.PnlDaedoScreen8.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen8.Rondenaam = "Round of..."
        Me.PnlDaedoScreen8.Round = ""
        Me.PnlDaedoScreen8.RoundTime = ""
        Me.PnlDaedoScreen8.ScoreBlue = ""
        Me.PnlDaedoScreen8.ScoreRed = ""
        Me.PnlDaedoScreen8.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen8.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen8.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen8.WarningBlue = ""
        Me.PnlDaedoScreen8.WarningRed = ""
        '
        'PnlDaedoScreen9
        '
        Me.PnlDaedoScreen9.Category = "Category"
        Me.PnlDaedoScreen9.CourtNo = "Veld 1"
        Me.PnlDaedoScreen9.flag1picture = Nothing
        Me.PnlDaedoScreen9.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen9, "PnlDaedoScreen9")
        Me.PnlDaedoScreen9.Match = "000"
        Me.PnlDaedoScreen9.Name = "PnlDaedoScreen9"
        Me.PnlDaedoScreen9.NameBlue = ""
        Me.PnlDaedoScreen9.NameRed = ""
        Me.PnlDaedoScreen9.ResultRound1 = ""
        Me.PnlDaedoScreen9.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen9.ResultRound2 = ""
        Me.PnlDaedoScreen9.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen9.ResultRound3 = ""
        Me.PnlDaedoScreen9.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen9.Rondenaam = "Round of..."
        Me.PnlDaedoScreen9.Round = ""
        Me.PnlDaedoScreen9.RoundTime = ""
        Me.PnlDaedoScreen9.ScoreBlue = ""
        Me.PnlDaedoScreen9.ScoreRed = ""
        Me.PnlDaedoScreen9.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen9.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen9.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen9.WarningBlue = ""
        Me.PnlDaedoScreen9.WarningRed = ""
        '
        'PnlDaedoScreen10
        '
        Me.PnlDaedoScreen10.Category = "Category"
        Me.PnlDaedoScreen10.CourtNo = "Veld 1"
        Me.PnlDaedoScreen10.flag1picture = Nothing
        Me.PnlDaedoScreen10.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen10, "PnlDaedoScreen10")
        Me.PnlDaedoScreen10.Match = "000"
        Me.PnlDaedoScreen10.Name = "PnlDaedoScreen10"
        Me.PnlDaedoScreen10.NameBlue = ""
        Me.PnlDaedoScreen10.NameRed = ""
        Me.PnlDaedoScreen10.ResultRound1 = ""
        Me.PnlDaedoScreen10.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen10.ResultRound2 = ""
        Me.PnlDaedoScreen10.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen10.ResultRound3 = ""
        Me.PnlDaedoScreen10.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen10.Rondenaam = "Round of..."
        Me.PnlDaedoScreen10.Round = ""
        Me.PnlDaedoScreen10.RoundTime = ""
        Me.PnlDaedoScreen10.ScoreBlue = ""
        Me.PnlDaedoScreen10.ScoreRed = ""
        Me.PnlDaedoScreen10.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen10.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen10.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen10.WarningBlue = ""
        Me.PnlDaedoScreen10.WarningRed = ""
        '
        'PnlDaedoScreen11
        '
        Me.PnlDaedoScreen11.Category = "Category"
        Me.PnlDaedoScreen11.CourtNo = "Veld 1"
        Me.PnlDaedoScreen11.flag1picture = Nothing
        Me.PnlDaedoScreen11.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen11, "PnlDaedoScreen11")
        Me.PnlDaedoScreen11.Match = "000"
        Me.PnlDaedoScreen11.Name = "PnlDaedoScreen11"
        Me.PnlDaedoScreen11.NameBlue = ""
        Me.PnlDaedoScreen11.NameRed = ""
        Me.PnlDaedoScreen11.ResultRound1 = ""
        Me.PnlDaedoScreen11.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen11.ResultRound2 = ""
        Me.PnlDaedoScreen11.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen11.ResultRound3 = ""
        Me.PnlDaedoScreen11.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen11.Rondenaam = "Round of..."
        Me.PnlDaedoScreen11.Round = ""
        Me.PnlDaedoScreen11.RoundTime = ""
        Me.PnlDaedoScreen11.ScoreBlue = ""
        Me.PnlDaedoScreen11.ScoreRed = ""
        Me.PnlDaedoScreen11.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen11.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen11.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen11.WarningBlue = ""
        Me.PnlDaedoScreen11.WarningRed = ""
        '
        'PnlDaedoScreen12
        '
        Me.PnlDaedoScreen12.Category = "Category"
        Me.PnlDaedoScreen12.CourtNo = "Veld 1"
        Me.PnlDaedoScreen12.flag1picture = Nothing
        Me.PnlDaedoScreen12.flag2picture = Nothing
        resources.ApplyResources(Me.PnlDaedoScreen12, "PnlDaedoScreen12")
        Me.PnlDaedoScreen12.Match = "000"
        Me.PnlDaedoScreen12.Name = "PnlDaedoScreen12"
        Me.PnlDaedoScreen12.NameBlue = ""
        Me.PnlDaedoScreen12.NameRed = ""
        Me.PnlDaedoScreen12.ResultRound1 = ""
        Me.PnlDaedoScreen12.ResultRound1BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen12.ResultRound2 = ""
        Me.PnlDaedoScreen12.ResultRound2BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen12.ResultRound3 = ""
        Me.PnlDaedoScreen12.ResultRound3BackColor = System.Drawing.SystemColors.Window
        Me.PnlDaedoScreen12.Rondenaam = "Round of..."
        Me.PnlDaedoScreen12.Round = ""
        Me.PnlDaedoScreen12.RoundTime = ""
        Me.PnlDaedoScreen12.ScoreBlue = ""
        Me.PnlDaedoScreen12.ScoreRed = ""
        Me.PnlDaedoScreen12.Status = "FIGHT STATUS"
        Me.PnlDaedoScreen12.StatusBackcolor = System.Drawing.SystemColors.Control
        Me.PnlDaedoScreen12.StatusForecolor = System.Drawing.Color.Black
        Me.PnlDaedoScreen12.WarningBlue = ""
        Me.PnlDaedoScreen12.WarningRed = ""
        '
        'WS_DaedoScreens
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.PnlDaedoScreen12)
        Me.Controls.Add(Me.PnlDaedoScreen11)
        Me.Controls.Add(Me.PnlDaedoScreen10)
        Me.Controls.Add(Me.PnlDaedoScreen9)
        Me.Controls.Add(Me.PnlDaedoScreen8)
        Me.Controls.Add(Me.PnlDaedoScreen7)
        Me.Controls.Add(Me.PnlDaedoScreen6)
        Me.Controls.Add(Me.PnlDaedoScreen5)
        Me.Controls.Add(Me.PnlDaedoScreen4)
        Me.Controls.Add(Me.PnlDaedoScreen3)
        Me.Controls.Add(Me.PnlDaedoScreen2)
        Me.Controls.Add(Me.PnlDaedoScreen1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "WS_DaedoScreens"
        Me.ShowInTaskbar = False
        Me.ThemeName = "TelerikMetro"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents miExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents miHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents PnlDaedoScreen1 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen2 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen3 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen4 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen5 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen6 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen7 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen8 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen9 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen10 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen11 As TP4_Webserver.pnlDaedoScreen
    Friend WithEvents PnlDaedoScreen12 As TP4_Webserver.pnlDaedoScreen
End Class
