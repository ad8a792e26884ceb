''' <summary>
''' Exposes the displayed values of a match panel as properties: blue and red names, scores,
''' warnings and flags, three round results, and court, category, round, time, match and status.
''' Each getter and setter reads or writes one child control directly, and the class keeps no fields
''' of its own. Callers fill the panel by setting properties and read back whatever the controls
''' currently show. No value is validated or converted on the way through.
''' </summary>
Public Class pnlDaedoScreen


    ''' <summary>
    ''' Pass-through to lblBlue, so a value set here reads back unchanged unless something else
    ''' edits the label in between.
    ''' </summary>
    Public Property NameBlue As String
        Get
            Return lblBlue.Text
        End Get
        Set(value As String)
            lblBlue.Text = value
        End Set
    End Property

    Public Property NameRed As String
        Get
            Return lblRed.Text
        End Get
        Set(value As String)
            lblRed.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Scores are plain strings, so any text is accepted and shown as-is; a caller that needs
    ''' arithmetic must parse the value itself, and an empty or non-numeric box will not fail here.
    ''' </summary>
    Public Property ScoreBlue As String
        Get
            Return txtScoreBlauw.Text
        End Get
        Set(value As String)
            txtScoreBlauw.Text = value
        End Set
    End Property

    Public Property ScoreRed As String
        Get
            Return txtScoreRood.Text
        End Get
        Set(value As String)
            txtScoreRood.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Warnings are kept as text like the scores, so counting or limits must be enforced by the
    ''' caller.
    ''' </summary>
    Public Property WarningBlue As String
        Get
            Return txtWarningBlue.Text
        End Get
        Set(value As String)
            txtWarningBlue.Text = value
        End Set
    End Property

    Public Property WarningRed As String
        Get
            Return txtWarningRed.Text
        End Get
        Set(value As String)
            txtWarningRed.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The three round-result properties pair with ResultRound1BackColor to ResultRound3BackColor
    ''' below, which colour the same text boxes.
    ''' </summary>
    Public Property ResultRound1 As String
        Get
            Return txtResultRound1.Text
        End Get
        Set(value As String)
            txtResultRound1.Text = value
        End Set
    End Property

    Public Property ResultRound2 As String
        Get
            Return txtResultRound2.Text
        End Get
        Set(value As String)
            txtResultRound2.Text = value
        End Set
    End Property


    Public Property ResultRound3 As String
        Get
            Return txtResultRound3.Text
        End Get
        Set(value As String)
            txtResultRound3.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The court number lives in the group box caption, so reading CourtNo returns the whole
    ''' caption text.
    ''' </summary>
    Public Property CourtNo As String
        Get
            Return grpVeld.Text
        End Get
        Set(value As String)
            grpVeld.Text = value
        End Set
    End Property

    Public Property Category As String
        Get
            Return lblCategory.Text
        End Get
        Set(value As String)
            lblCategory.Text = value
        End Set
    End Property


    Public Property Round As String
        Get
            Return txtRonde.Text
        End Get
        Set(value As String)
            txtRonde.Text = value
        End Set
    End Property

    Public Property RoundTime As String
        Get
            Return txtTijd.Text
        End Get
        Set(value As String)
            txtTijd.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Status, StatusBackcolor and StatusForecolor all act on pnlStatus, so a caller sets them
    ''' together to change the status area's wording and colours.
    ''' </summary>
    Public Property Status As String
        Get
            Return pnlStatus.Text
        End Get
        Set(value As String)
            pnlStatus.Text = value
        End Set
    End Property

    Public Property Match As String
        Get
            Return txtMatch.Text
        End Get
        Set(value As String)
            txtMatch.Text = value
        End Set
    End Property

    Public Property Rondenaam As String
        Get
            Return lblRondenaam.Text
        End Get
        Set(value As String)
            lblRondenaam.Text = value
        End Set
    End Property

    Public Property StatusBackcolor As Color
        Get
            Return pnlStatus.BackColor
        End Get
        Set(value As Color)
            pnlStatus.BackColor = value
        End Set
    End Property
    Public Property StatusForecolor As Color
        Get
            Return pnlStatus.ForeColor
        End Get
        Set(value As Color)
            pnlStatus.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Each colour is applied straight to its result box, leaving it there until it is set again.
    ''' </summary>
    Public Property ResultRound1BackColor As Color
        Get
            Return txtResultRound1.BackColor
        End Get
        Set(value As Color)
            txtResultRound1.BackColor = value
        End Set
    End Property

    Public Property ResultRound2BackColor As Color
        Get
            Return txtResultRound2.BackColor
        End Get
        Set(value As Color)
            txtResultRound2.BackColor = value
        End Set
    End Property

    Public Property ResultRound3BackColor As Color
        Get
            Return txtResultRound3.BackColor
        End Get
        Set(value As Color)
            txtResultRound3.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' flag1picture maps to flagBlue and flag2picture to flagRed, matching the blue and red names
    ''' above.
    ''' </summary>
    Public Property flag1picture As Image
        Get
            Return flagBlue.Image
        End Get
        Set(value As Image)
            flagBlue.Image = value
        End Set
    End Property

    Public Property flag2picture As Image
        Get
            Return flagRed.Image
        End Get
        Set(value As Image)
            flagRed.Image = value
        End Set
    End Property

End Class
