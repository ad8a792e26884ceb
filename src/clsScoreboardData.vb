''' <summary>
''' Plain data holder for what one court's scoreboard shows, with no behaviour or validation of its
''' own. It holds the two competitors' names, the category, round and match labels, a flag bitmap
''' per side, and the time. Scores, penalties and per-round results and winners are kept as display
''' strings, stored exactly as given. Colours for the status text and each round result travel with
''' the values they paint. `Rules` and `IntermediateResult` are the only integers besides the court
''' number.
''' </summary>
Public Class clsScoreboardData
    Public Property courtno As Integer
    Public Property BlueName As String
    Public Property RedName As String
    Public Property Category As String
    Public Property Roundname As String
    Public Property Round As String
    Public Property Match As String
    Public Property Flag1picture As Bitmap
    Public Property Flag2Picture As Bitmap
    Public Property Tijd As String
    Public Property ScoreBlue As String
    Public Property ScoreRed As String
    Public Property PenaltyBlue As String
    Public Property PenaltyRed As String
    Public Property ResultRound1 As String
    Public Property ResultRound2 As String
    Public Property ResultRound3 As String
    Public Property WinnerRound1 As String
    Public Property WinnerRound2 As String
    Public Property WinnerRound3 As String
    Public Property Status As String
    Public Property Statusbackcolor As Color
    Public Property Statusforecolor As Color
    Public Property resultRound1Backcolor As Color
    Public Property ResultRound2Backcolor As Color
    Public Property ResultRound3Backcolor As Color
    Public Property Rules As Integer
    Public Property IntermediateResult As Integer
End Class
