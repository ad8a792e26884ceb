<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlDaedoScreen
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlDaedoScreen))
        Me.grpVeld = New Telerik.WinControls.UI.RadGroupBox()
        Me.lblRondenaam = New Telerik.WinControls.UI.RadLabel()
        Me.txtMatch = New System.Windows.Forms.TextBox()
        Me.pnlStatus = New Telerik.WinControls.UI.RadPanel()
        Me.RadLabel2 = New Telerik.WinControls.UI.RadLabel()
        Me.RadLabel1 = New Telerik.WinControls.UI.RadLabel()
        Me.txtWarningRed = New System.Windows.Forms.TextBox()
        Me.txtWarningBlue = New System.Windows.Forms.TextBox()
        Me.txtScoreRood = New System.Windows.Forms.TextBox()
        Me.txtScoreBlauw = New System.Windows.Forms.TextBox()
        Me.txtTijd = New System.Windows.Forms.TextBox()
        Me.txtRonde = New System.Windows.Forms.TextBox()
        Me.RadLabel5 = New Telerik.WinControls.UI.RadLabel()
        Me.RadLabel4 = New Telerik.WinControls.UI.RadLabel()
        Me.lblCategory = New Telerik.WinControls.UI.RadLabel()
        Me.lblRed = New Telerik.WinControls.UI.RadLabel()
        Me.lblBlue = New Telerik.WinControls.UI.RadLabel()
        Me.flagRed = New System.Windows.Forms.PictureBox()
        Me.flagBlue = New System.Windows.Forms.PictureBox()
        Me.RadLabel3 = New Telerik.WinControls.UI.RadLabel()
        Me.RadLabel6 = New Telerik.WinControls.UI.RadLabel()
        Me.RadLabel7 = New Telerik.WinControls.UI.RadLabel()
        Me.txtResultRound1 = New System.Windows.Forms.TextBox()
        Me.txtResultRound2 = New System.Windows.Forms.TextBox()
        Me.txtResultRound3 = New System.Windows.Forms.TextBox()
        CType(Me.grpVeld, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpVeld.SuspendLayout()
        CType(Me.lblRondenaam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblBlue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flagRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flagBlue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpVeld
        '
        Me.grpVeld.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.grpVeld.Controls.Add(Me.txtResultRound3)
        Me.grpVeld.Controls.Add(Me.txtResultRound2)
        Me.grpVeld.Controls.Add(Me.txtResultRound1)
        Me.grpVeld.Controls.Add(Me.lblRondenaam)
        Me.grpVeld.Controls.Add(Me.RadLabel7)
        Me.grpVeld.Controls.Add(Me.RadLabel6)
        Me.grpVeld.Controls.Add(Me.RadLabel3)
        Me.grpVeld.Controls.Add(Me.txtMatch)
        Me.grpVeld.Controls.Add(Me.pnlStatus)
        Me.grpVeld.Controls.Add(Me.RadLabel2)
        Me.grpVeld.Controls.Add(Me.RadLabel1)
        Me.grpVeld.Controls.Add(Me.txtWarningRed)
        Me.grpVeld.Controls.Add(Me.txtWarningBlue)
        Me.grpVeld.Controls.Add(Me.txtScoreRood)
        Me.grpVeld.Controls.Add(Me.txtScoreBlauw)
        Me.grpVeld.Controls.Add(Me.txtTijd)
        Me.grpVeld.Controls.Add(Me.txtRonde)
        Me.grpVeld.Controls.Add(Me.RadLabel5)
        Me.grpVeld.Controls.Add(Me.RadLabel4)
        Me.grpVeld.Controls.Add(Me.lblCategory)
        Me.grpVeld.Controls.Add(Me.lblRed)
        Me.grpVeld.Controls.Add(Me.lblBlue)
        Me.grpVeld.Controls.Add(Me.flagRed)
        Me.grpVeld.Controls.Add(Me.flagBlue)
        resources.ApplyResources(Me.grpVeld, "grpVeld")
        Me.grpVeld.Name = "grpVeld"
        CType(Me.grpVeld.GetChildAt(0).GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).GradientStyle = Telerik.WinControls.GradientStyles.Linear
        CType(Me.grpVeld.GetChildAt(0).GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).GradientPercentage2 = CType(0.67!, Single)
        CType(Me.grpVeld.GetChildAt(0).GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(158, Byte), Integer))
        '
        'lblRondenaam
        '
        resources.ApplyResources(Me.lblRondenaam, "lblRondenaam")
        Me.lblRondenaam.BackColor = System.Drawing.Color.Transparent
        Me.lblRondenaam.Name = "lblRondenaam"
        '
        'txtMatch
        '
        resources.ApplyResources(Me.txtMatch, "txtMatch")
        Me.txtMatch.ForeColor = System.Drawing.Color.ForestGreen
        Me.txtMatch.Name = "txtMatch"
        '
        'pnlStatus
        '
        resources.ApplyResources(Me.pnlStatus, "pnlStatus")
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        CType(Me.pnlStatus.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.pnlStatus.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 0.0!
        CType(Me.pnlStatus.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.pnlStatus.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0!
        CType(Me.pnlStatus.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'RadLabel2
        '
        resources.ApplyResources(Me.RadLabel2, "RadLabel2")
        Me.RadLabel2.BackColor = System.Drawing.Color.Transparent
        Me.RadLabel2.Name = "RadLabel2"
        '
        'RadLabel1
        '
        resources.ApplyResources(Me.RadLabel1, "RadLabel1")
        Me.RadLabel1.BackColor = System.Drawing.Color.Transparent
        Me.RadLabel1.Name = "RadLabel1"
        '
        'txtWarningRed
        '
        resources.ApplyResources(Me.txtWarningRed, "txtWarningRed")
        Me.txtWarningRed.Name = "txtWarningRed"
        '
        'txtWarningBlue
        '
        resources.ApplyResources(Me.txtWarningBlue, "txtWarningBlue")
        Me.txtWarningBlue.Name = "txtWarningBlue"
        '
        'txtScoreRood
        '
        resources.ApplyResources(Me.txtScoreRood, "txtScoreRood")
        Me.txtScoreRood.Name = "txtScoreRood"
        '
        'txtScoreBlauw
        '
        resources.ApplyResources(Me.txtScoreBlauw, "txtScoreBlauw")
        Me.txtScoreBlauw.Name = "txtScoreBlauw"
        '
        'txtTijd
        '
        resources.ApplyResources(Me.txtTijd, "txtTijd")
        Me.txtTijd.Name = "txtTijd"
        '
        'txtRonde
        '
        resources.ApplyResources(Me.txtRonde, "txtRonde")
        Me.txtRonde.Name = "txtRonde"
        '
        'RadLabel5
        '
        resources.ApplyResources(Me.RadLabel5, "RadLabel5")
        Me.RadLabel5.BackColor = System.Drawing.Color.Transparent
        Me.RadLabel5.Name = "RadLabel5"
        '
        'RadLabel4
        '
        resources.ApplyResources(Me.RadLabel4, "RadLabel4")
        Me.RadLabel4.BackColor = System.Drawing.Color.Transparent
        Me.RadLabel4.Name = "RadLabel4"
        '
        'lblCategory
        '
        resources.ApplyResources(Me.lblCategory, "lblCategory")
        Me.lblCategory.BackColor = System.Drawing.Color.Transparent
        Me.lblCategory.Name = "lblCategory"
        '
        'lblRed
        '
        resources.ApplyResources(Me.lblRed, "lblRed")
        Me.lblRed.BackColor = System.Drawing.Color.Red
        Me.lblRed.ForeColor = System.Drawing.Color.White
        Me.lblRed.Name = "lblRed"
        CType(Me.lblRed.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.lblRed.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(138, Byte), Integer))
        '
        'lblBlue
        '
        resources.ApplyResources(Me.lblBlue, "lblBlue")
        Me.lblBlue.BackColor = System.Drawing.Color.Blue
        Me.lblBlue.ForeColor = System.Drawing.Color.White
        Me.lblBlue.Name = "lblBlue"
        CType(Me.lblBlue.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(9, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(248, Byte), Integer))
        CType(Me.lblBlue.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(250, Byte), Integer))
        '
        'flagRed
        '
        resources.ApplyResources(Me.flagRed, "flagRed")
        Me.flagRed.Name = "flagRed"
        Me.flagRed.TabStop = False
        '
        'flagBlue
        '
        resources.ApplyResources(Me.flagBlue, "flagBlue")
        Me.flagBlue.Name = "flagBlue"
        Me.flagBlue.TabStop = False
        '
        'RadLabel3
        '
        resources.ApplyResources(Me.RadLabel3, "RadLabel3")
        Me.RadLabel3.BackColor = System.Drawing.Color.Transparent
        Me.RadLabel3.Name = "RadLabel3"
        '
        'RadLabel6
        '
        resources.ApplyResources(Me.RadLabel6, "RadLabel6")
        Me.RadLabel6.BackColor = System.Drawing.Color.Transparent
        Me.RadLabel6.Name = "RadLabel6"
        '
        'RadLabel7
        '
        resources.ApplyResources(Me.RadLabel7, "RadLabel7")
        Me.RadLabel7.BackColor = System.Drawing.Color.Transparent
        Me.RadLabel7.Name = "RadLabel7"
        '
        'txtResultRound1
        '
        Me.txtResultRound1.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.txtResultRound1, "txtResultRound1")
        Me.txtResultRound1.ForeColor = System.Drawing.Color.White
        Me.txtResultRound1.Name = "txtResultRound1"
        '
        'txtResultRound2
        '
        resources.ApplyResources(Me.txtResultRound2, "txtResultRound2")
        Me.txtResultRound2.ForeColor = System.Drawing.Color.White
        Me.txtResultRound2.Name = "txtResultRound2"
        '
        'txtResultRound3
        '
        resources.ApplyResources(Me.txtResultRound3, "txtResultRound3")
        Me.txtResultRound3.ForeColor = System.Drawing.Color.White
        Me.txtResultRound3.Name = "txtResultRound3"
        '
        'pnlDaedoScreen
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.grpVeld)
        Me.Name = "pnlDaedoScreen"
        CType(Me.grpVeld, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpVeld.ResumeLayout(False)
        Me.grpVeld.PerformLayout()
        CType(Me.lblRondenaam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblCategory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblBlue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flagRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flagBlue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpVeld As Telerik.WinControls.UI.RadGroupBox
    Friend WithEvents txtWarningRed As TextBox
    Friend WithEvents txtWarningBlue As TextBox
    Friend WithEvents txtScoreRood As TextBox
    Friend WithEvents txtScoreBlauw As TextBox
    Friend WithEvents txtTijd As TextBox
    Friend WithEvents txtRonde As TextBox
    Friend WithEvents RadLabel5 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel4 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblCategory As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblRed As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblBlue As Telerik.WinControls.UI.RadLabel
    Friend WithEvents flagRed As PictureBox
    Friend WithEvents flagBlue As PictureBox
    Friend WithEvents RadLabel2 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel1 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents pnlStatus As Telerik.WinControls.UI.RadPanel
    Friend WithEvents txtMatch As TextBox
    Friend WithEvents lblRondenaam As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel3 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel7 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel6 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtResultRound3 As TextBox
    Friend WithEvents txtResultRound2 As TextBox
    Friend WithEvents txtResultRound1 As TextBox
End Class
