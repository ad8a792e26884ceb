' Maps referee-assignment resources from JSON. JSON_RefereeAssignmentData is the type-and-id
' reference a match points to, and JSON_RefereeAssignment is the full record.
Imports System
Imports System.Text.Json.Serialization


Module cls_JSON_RefereeAssignment

    ''' <summary>
    ''' Each of the six roles is stored as a plain string rather than as a linked participant.
    ''' </summary>
    Public Class JSON_RefereeAssignmentAttributes
        Public Property refJ1 As String
        Public Property refJ2 As String
        Public Property refJ3 As String
        Public Property refCR As String
        Public Property refRJ As String
        Public Property refTA As String
    End Class

    Public Class JSON_RefereeAssignment
        Public Property type As String
        Public Property id As String
        Public Property attributes As JSON_RefereeAssignmentAttributes

    End Class
    Public Class JSON_RefereeAssignmentData
        Public Property type As String
        Public Property id As String
    End Class
End Module
