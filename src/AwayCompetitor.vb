''' <summary>
''' Holds one away-side competitor's GAL, last and first names, country and Flag as text.
''' </summary>
Public Class AwayCompetitor
    Property GAL As String
    Property Lastname As String
    Property Firstname As String
    Property country As String
    Property Flag As String
End Class
