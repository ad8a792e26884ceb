''' <summary>The match codes of the scoring systems turned back into the court and match of the tournament file.</summary>
Public Class MatchCodeTests
    <Fact>
    Public Sub CodesOfDigitAndLetterCourtsGiveTheirCourtAndMatch()
        Assert.Equal("03:12", maak_partijcode("312"))
        Assert.Equal("03:12", maak_partijcode("C12"))
        Assert.Equal("10:12", maak_partijcode("1012"))
        Assert.Equal("10:12", maak_partijcode("J12"))
        Assert.Equal("11B04", maak_partijcode("K04.B"))
    End Sub
End Class
