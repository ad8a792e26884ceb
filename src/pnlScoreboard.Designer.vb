<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlScoreboard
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
    Me.grpVeld = New Telerik.WinControls.UI.RadGroupBox()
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
    CType(Me.grpVeld, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpVeld.SuspendLayout()
    Me.SuspendLayout()
    'lblRondenaam
    Me.lblRondenaam.AutoSize = False
    Me.lblRondenaam.BackColor = System.Drawing.Color.Transparent
    Me.lblRondenaam.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
    Me.lblRondenaam.Location = New System.Drawing.Point(125, 27)
    Me.lblRondenaam.Name = "lblRondenaam"
    Me.lblRondenaam.Size = New System.Drawing.Size(158, 18)
    Me.lblRondenaam.TabIndex = 18
    Me.lblRondenaam.Text = "Round of..."
    Me.lblRondenaam.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
    'txtMatch
    Me.txtMatch.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
    Me.txtMatch.ForeColor = System.Drawing.Color.ForestGreen
    Me.txtMatch.Location = New System.Drawing.Point(168, 0)
    Me.txtMatch.Name = "txtMatch"
    Me.txtMatch.Size = New System.Drawing.Size(65, 25)
    Me.txtMatch.TabIndex = 17
    Me.txtMatch.Text = "000"
    Me.txtMatch.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    'pnlStatus
    Me.pnlStatus.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
    Me.pnlStatus.Location = New System.Drawing.Point(245, 113)
    Me.pnlStatus.Name = "pnlStatus"
    Me.pnlStatus.Size = New System.Drawing.Size(143, 20)
    Me.pnlStatus.TabIndex = 16
    Me.pnlStatus.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
    'RadLabel2
    Me.RadLabel2.AutoSize = False
    Me.RadLabel2.BackColor = System.Drawing.Color.Transparent
    Me.RadLabel2.Font = New System.Drawing.Font("Segoe UI", 8.25!)
    Me.RadLabel2.Location = New System.Drawing.Point(343, 12)
    Me.RadLabel2.Name = "RadLabel2"
    Me.RadLabel2.Size = New System.Drawing.Size(46, 33)
    Me.RadLabel2.TabIndex = 15
    Me.RadLabel2.Text = "GAM JEOM"
    Me.RadLabel2.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
    'RadLabel1
    Me.RadLabel1.AutoSize = False
    Me.RadLabel1.BackColor = System.Drawing.Color.Transparent
    Me.RadLabel1.Location = New System.Drawing.Point(289, 27)
    Me.RadLabel1.Name = "RadLabel1"
    Me.RadLabel1.Size = New System.Drawing.Size(46, 18)
    Me.RadLabel1.TabIndex = 14
    Me.RadLabel1.Text = "Score"
    Me.RadLabel1.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
    'txtWarningRed
    Me.txtWarningRed.Location = New System.Drawing.Point(343, 80)
    Me.txtWarningRed.Name = "txtWarningRed"
    Me.txtWarningRed.Size = New System.Drawing.Size(46, 20)
    Me.txtWarningRed.TabIndex = 13
    Me.txtWarningRed.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    'txtWarningBlue
    Me.txtWarningBlue.Location = New System.Drawing.Point(343, 51)
    Me.txtWarningBlue.Name = "txtWarningBlue"
    Me.txtWarningBlue.Size = New System.Drawing.Size(46, 20)
    Me.txtWarningBlue.TabIndex = 12
    Me.txtWarningBlue.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    'txtScoreRood
    Me.txtScoreRood.Location = New System.Drawing.Point(289, 80)
    Me.txtScoreRood.Name = "txtScoreRood"
    Me.txtScoreRood.Size = New System.Drawing.Size(46, 20)
    Me.txtScoreRood.TabIndex = 11
    Me.txtScoreRood.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    'txtScoreBlauw
    Me.txtScoreBlauw.Location = New System.Drawing.Point(289, 51)
    Me.txtScoreBlauw.Name = "txtScoreBlauw"
    Me.txtScoreBlauw.Size = New System.Drawing.Size(46, 20)
    Me.txtScoreBlauw.TabIndex = 10
    Me.txtScoreBlauw.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    'txtTijd
    Me.txtTijd.Location = New System.Drawing.Point(168, 113)
    Me.txtTijd.Name = "txtTijd"
    Me.txtTijd.Size = New System.Drawing.Size(65, 20)
    Me.txtTijd.TabIndex = 9
    Me.txtTijd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    'txtRonde
    Me.txtRonde.Location = New System.Drawing.Point(75, 113)
    Me.txtRonde.Name = "txtRonde"
    Me.txtRonde.Size = New System.Drawing.Size(46, 20)
    Me.txtRonde.TabIndex = 8
    Me.txtRonde.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    'RadLabel5
    Me.RadLabel5.AutoSize = False
    Me.RadLabel5.BackColor = System.Drawing.Color.Transparent
    Me.RadLabel5.Location = New System.Drawing.Point(128, 115)
    Me.RadLabel5.Name = "RadLabel5"
    Me.RadLabel5.Size = New System.Drawing.Size(50, 18)
    Me.RadLabel5.TabIndex = 7
    Me.RadLabel5.Text = "Tijd"
    'RadLabel4
    Me.RadLabel4.AutoSize = False
    Me.RadLabel4.BackColor = System.Drawing.Color.Transparent
    Me.RadLabel4.Location = New System.Drawing.Point(14, 115)
    Me.RadLabel4.Name = "RadLabel4"
    Me.RadLabel4.Size = New System.Drawing.Size(50, 18)
    Me.RadLabel4.TabIndex = 6
    Me.RadLabel4.Text = "Ronde"
    'lblCategory
    Me.lblCategory.AutoSize = False
    Me.lblCategory.BackColor = System.Drawing.Color.Transparent
    Me.lblCategory.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
    Me.lblCategory.Location = New System.Drawing.Point(12, 27)
    Me.lblCategory.Name = "lblCategory"
    Me.lblCategory.Size = New System.Drawing.Size(107, 18)
    Me.lblCategory.TabIndex = 5
    Me.lblCategory.Text = "Category"
    'lblRed
    Me.lblRed.AutoSize = False
    Me.lblRed.BackColor = System.Drawing.Color.Red
    Me.lblRed.ForeColor = System.Drawing.Color.White
    Me.lblRed.Location = New System.Drawing.Point(75, 80)
    Me.lblRed.Name = "lblRed"
    Me.lblRed.Size = New System.Drawing.Size(208, 21)
    Me.lblRed.TabIndex = 3
    CType(Me.lblRed.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    CType(Me.lblRed.GetChildAt(0).GetChildAt(0), Telerik.WinControls.VisualElement).BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(138, Byte), Integer))
    'lblBlue
    Me.lblBlue.AutoSize = False
    Me.lblBlue.BackColor = System.Drawing.Color.Blue
    Me.lblBlue.ForeColor = System.Drawing.Color.White
    Me.lblBlue.Location = New System.Drawing.Point(75, 50)
    Me.lblBlue.Name = "lblBlue"
    Me.lblBlue.Size = New System.Drawing.Size(208, 21)
    Me.lblBlue.TabIndex = 2
    CType(Me.lblBlue.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(9, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(248, Byte), Integer))
    CType(Me.lblBlue.GetChildAt(0).GetChildAt(0), Telerik.WinControls.VisualElement).BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(250, Byte), Integer))
    'flagRed
    Me.flagRed.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.flagRed.Location = New System.Drawing.Point(12, 80)
    Me.flagRed.Name = "flagRed"
    Me.flagRed.Size = New System.Drawing.Size(52, 21)
    Me.flagRed.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.flagRed.TabIndex = 1
    Me.flagRed.TabStop = False
    'flagBlue
    Me.flagBlue.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.flagBlue.Location = New System.Drawing.Point(12, 50)
    Me.flagBlue.Name = "flagBlue"
    Me.flagBlue.Size = New System.Drawing.Size(52, 21)
    Me.flagBlue.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.flagBlue.TabIndex = 0
    Me.flagBlue.TabStop = False
    'grpVeld
    Me.grpVeld.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
    Me.grpVeld.Controls.Add(Me.lblRondenaam)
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
    Me.grpVeld.HeaderText = "Veld 1"
    Me.grpVeld.Location = New System.Drawing.Point(3, 3)
    Me.grpVeld.Name = "grpVeld"
    Me.grpVeld.Size = New System.Drawing.Size(403, 145)
    Me.grpVeld.TabIndex = 2
    Me.grpVeld.Text = "Veld 1"
    CType(Me.grpVeld.GetChildAt(0).GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).GradientStyle = Telerik.WinControls.GradientStyles.Linear
    CType(Me.grpVeld.GetChildAt(0).GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).GradientPercentage2 = 0.67!
    CType(Me.grpVeld.GetChildAt(0).GetChildAt(0).GetChildAt(0), Telerik.WinControls.VisualElement).BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(158, Byte), Integer))
    'pnlScoreboard
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.grpVeld)
    Me.Name = "pnlScoreboard"
    Me.Size = New System.Drawing.Size(413, 153)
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
    CType(Me.grpVeld, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpVeld.ResumeLayout(False)
    Me.grpVeld.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents lblRondenaam As Telerik.WinControls.UI.RadLabel
  Friend WithEvents txtMatch As System.Windows.Forms.TextBox
  Friend WithEvents pnlStatus As Telerik.WinControls.UI.RadPanel
  Friend WithEvents RadLabel2 As Telerik.WinControls.UI.RadLabel
  Friend WithEvents RadLabel1 As Telerik.WinControls.UI.RadLabel
  Friend WithEvents txtWarningRed As System.Windows.Forms.TextBox
  Friend WithEvents txtWarningBlue As System.Windows.Forms.TextBox
  Friend WithEvents txtScoreRood As System.Windows.Forms.TextBox
  Friend WithEvents txtScoreBlauw As System.Windows.Forms.TextBox
  Friend WithEvents txtTijd As System.Windows.Forms.TextBox
  Friend WithEvents txtRonde As System.Windows.Forms.TextBox
  Friend WithEvents RadLabel5 As Telerik.WinControls.UI.RadLabel
  Friend WithEvents RadLabel4 As Telerik.WinControls.UI.RadLabel
  Friend WithEvents lblCategory As Telerik.WinControls.UI.RadLabel
  Friend WithEvents lblRed As Telerik.WinControls.UI.RadLabel
  Friend WithEvents lblBlue As Telerik.WinControls.UI.RadLabel
  Friend WithEvents flagRed As PictureBox
  Friend WithEvents flagBlue As PictureBox
  Friend WithEvents grpVeld As Telerik.WinControls.UI.RadGroupBox
End Class
