''' <summary>
''' Holds a home competitor's GAL, names, country and Flag, plus WTFName, Fullname, Round and an
''' integer Rules.
''' </summary>
Public Class HomeCompetitor
    Property GAL As String
    Property Lastname As String
    Property Firstname As String
    Property country As String
    Property Flag As String
    Property WTFName As String
    Property Fullname As String
    Property Round As String
    Property Rules As Integer
End Class
