' Maps participant resources from JSON. JSON_ParticipantData is the type-and-id reference used
' inside relationship objects, and JSON_Participant holds the full record, whose attributes carry
' several name variants next to identity fields.
Imports System
Imports System.Text.Json.Serialization


Module cls_JSON_Participant

    Public Class JSON_ParticipantData
        Public Property type As String
        Public Property id As String
    End Class
    Public Class JSON_Participant
        Public Property type As String
        Public Property id As String
        Public Property attributes As JSON_ParticipantAttributes
        Public Property relationships As JSON_Participant_Relationships
    End Class
    ''' <summary>
    ''' Every attribute is a string, so values are kept exactly as sent, and a missing key leaves
    ''' the property as Nothing.
    ''' </summary>
    Public Class JSON_ParticipantAttributes
        Public Property licenseNumber As String
        Public Property givenName As String '>> Christian Name
        Public Property familyName As String
        Public Property passportGivenName As String
        Public Property passportFamilyName As String
        Public Property preferredGivenName As String
        Public Property preferredFamilyName As String
        Public Property printName As String
        Public Property printInitialName As String
        Public Property tvName As String
        Public Property tvInitialName As String
        Public Property scoreboardName As String
        Public Property gender As String
        ''' <summary>
        ''' The date is held as text and is not parsed, so any format passes through unchecked.
        ''' </summary>
        Public Property birthDate As String
        Public Property mainRole As String
        Public Property country As String
    End Class
End Module
