''' <summary>
''' Holds an event's fields, all plain strings with no defaults, from discipline and division to
''' weight category and role.
''' </summary>
Public Class JSON_Event
    Public Property discipline As String

    Public Property division As String

    Public Property gender As String

    Public Property name As String

    Public Property weightCategory As String

    Public Property sportClass As String

    Public Property category As String

    Public Property role As String


End Class
