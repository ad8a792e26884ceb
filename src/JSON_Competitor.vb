''' <summary>
''' Holds one competitor's data: a type, name variants labelled print, TV and scoreboard, a country,
''' and integer rank and seed.
''' </summary>
Public Class JSON_Competitor

    Public Property competitorType As String

    Public Property printName As String

    Public Property printInitialName As String

    Public Property tvName As String

    Public Property tvInitialName As String

    Public Property scoreboardName As String

    Public Property rank As Integer

    Public Property seed As Integer

    Public Property country As String


End Class
