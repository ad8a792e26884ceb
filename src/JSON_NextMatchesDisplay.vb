''' <summary>
''' Carries the fields of one display line as plain properties: EventName, MessageID and MatchID,
''' integer Courtno and Matchline, two competitors with their Country and Vlag values, and
''' Gewichtsklasse and Rondenaam.
''' </summary>
Public Class JSON_NextMatchesDisplay
    Property EventName As String
    Property MessageID As String
    Property MatchID As String

    Property Courtno As Integer
    Property Matchline As Integer

    Property homeCompetitor1 As String
    Property AwayCompetitor1 As String
    Property Country1 As String
    Property Country2 As String
    Property Vlag1 As String
    Property Vlag2 As String

    Property Gewichtsklasse As String
    Property Rondenaam As String
End Class
