''' <summary>
''' Exposes the scoreboard's child controls as properties so callers can update the display by
''' assignment. Every getter and setter reads or writes one control's Text, BackColor or Image, and
''' the class stores no state of its own. Scores, warnings, rounds and times travel as strings, so
''' any counting or formatting is done by the caller before assigning.
''' </summary>
Public Class pnlScoreboard

    ''' <summary>
    ''' Reading returns the label's current text, including anything set on the label directly.
    ''' </summary>
    Property NameBlue As String
        Get
            Return lblBlue.Text
        End Get
        Set(value As String)
            lblBlue.Text = value
        End Set
    End Property


    Property NameRed As String
        Get
            Return lblRed.Text
        End Get
        Set(value As String)
            lblRed.Text = value
        End Set
    End Property

    ''' <summary>
    ''' A caller adding points must parse this string, add to the number and write back the new
    ''' text.
    ''' </summary>
    Property ScoreBlue As String
        Get
            Return txtScoreBlauw.Text
        End Get
        Set(value As String)
            txtScoreBlauw.Text = value
        End Set
    End Property

    Property ScoreRed As String
        Get
            Return txtScoreRood.Text
        End Get
        Set(value As String)
            txtScoreRood.Text = value
        End Set
    End Property

    Property WarningBlue As String
        Get
            Return txtWarningBlue.Text
        End Get
        Set(value As String)
            txtWarningBlue.Text = value
        End Set
    End Property

    Property WarningRed As String
        Get
            Return txtWarningRed.Text
        End Get
        Set(value As String)
            txtWarningRed.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The court number becomes the group box caption, so it appears as the frame's title.
    ''' </summary>
    Property CourtNo As String
        Get
            Return grpVeld.Text
        End Get
        Set(value As String)
            grpVeld.Text = value
        End Set
    End Property

    Property Category As String
        Get
            Return lblCategory.Text
        End Get
        Set(value As String)
            lblCategory.Text = value
        End Set
    End Property

    Property Round As String
        Get
            Return txtRonde.Text
        End Get
        Set(value As String)
            txtRonde.Text = value
        End Set
    End Property

    Property RoundTime As String
        Get
            Return txtTijd.Text
        End Get
        Set(value As String)
            txtTijd.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Status and StatusBackcolor both act on pnlStatus, so its text and colour are set separately
    ''' and changing one leaves the other as it was.
    ''' </summary>
    Property Status As String
        Get
            Return pnlStatus.Text
        End Get
        Set(value As String)
            pnlStatus.Text = value
        End Set
    End Property

    Property Match As String
        Get
            Return txtMatch.Text
        End Get
        Set(value As String)
            txtMatch.Text = value
        End Set
    End Property

    Property Rondenaam As String
        Get
            Return lblRondenaam.Text
        End Get
        Set(value As String)
            lblRondenaam.Text = value
        End Set
    End Property

    Property StatusBackcolor As Color
        Get
            Return pnlStatus.BackColor
        End Get
        Set(value As Color)
            pnlStatus.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' flag1picture fills the blue side's picture box and flag2picture the red side's.
    ''' </summary>
    Property flag1picture As Image
        Get
            Return flagBlue.Image
        End Get
        Set(value As Image)
            flagBlue.Image = value
        End Set
    End Property

    Property flag2picture As Image
        Get
            Return flagRed.Image
        End Get
        Set(value As Image)
            flagRed.Image = value
        End Set
    End Property
End Class
