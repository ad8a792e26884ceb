''' <summary>
''' Plain classes in the shape of JSON:API documents: a data list plus included resources, and
''' type/id relationship references. One function wraps a participant in a single-item container and
''' serializes it to indented JSON text.
''' </summary>
Module All_JSON_Classes
    Public Class JSON_Container
        ''' <summary>
        ''' System.Text.Json writes Object-typed elements using their runtime type, so any resource
        ''' class can go in either list.
        ''' </summary>
        Public Property data As List(Of Object)
        Public Property included As List(Of Object)
    End Class

    Public Class JSON_RelationshipData
        Public Property data As JSON_RelationshipItem
    End Class

    Public Class JSON_RelationshipItem
        Public Property type As String
        Public Property id As String
    End Class

    Public Function CreateJsonParticipantContainer(dataObject As cls_JSON_Participant.JSON_Participant) As String
        Dim participantContainer As New JSON_ParticipantContainer()
        participantContainer.data = dataObject

        ' Use System.Text.Json to serialize the object into JSON
        Dim options As New Text.Json.JsonSerializerOptions()
        options.WriteIndented = True ' Set to true for pretty formatting

        ' No naming policy is set, so property names are written exactly as declared, and the
        ' participant appears under a lowercase "data" key.
        Dim jsonText As String = Text.Json.JsonSerializer.Serialize(participantContainer, options)
        Return jsonText
    End Function

    Public Class JSON_ParticipantContainer
        Public Property data As cls_JSON_Participant.JSON_Participant
    End Class
End Module
