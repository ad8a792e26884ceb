' Defines the relationship wrappers that link one resource to another, so a deserializer can
' follow the JSON nesting from a resource through its relationships to the linked records. Each
' wrapper that has content holds a single data property, which is either a type-and-id reference
' or a full resource object. Because data is one object, a JSON array in that slot cannot be read
' into these classes.
Imports System
Imports System.Text.Json.Serialization


Module cls_JSON_Relationship

    Public Class JSON_Match_HomeCompetitor_Relationship
        Public Property data As JSON_CompetitorData
    End Class

    Public Class JSON_Match_AwayCompetitor_Relationship
        Public Property data As JSON_CompetitorData
    End Class

    Public Class JSON_Match_MatchConfiguration_Relationship
        Public Property data As JSON_MatchConfigurationData
    End Class

    Public Class JSON_Match_RefereeAssignment_Relationship
        Public Property data As JSON_RefereeAssignmentData
    End Class

    ''' <summary>
    ''' This class has no properties, so reading it only creates an empty object, and any linked
    ''' content in the JSON is dropped.
    ''' </summary>
    Public Class JSON_Match_Session_Relationship
    End Class

    Public Class JSON_Match_Event_Relationship
        Public Property data As JSON_EventData
    End Class

    ''' <summary>
    ''' Like the session wrapper, this class keeps nothing from the JSON it is read from.
    ''' </summary>
    Public Class JSON_Match_Result_Relationship
    End Class

    Public Class JSON_Competitor_Participant_Relationship
        Public Property data As JSON_ParticipantData
    End Class

    Public Class JSON_Competitor_Event_Relationship
        Public Property data As JSON_EventData
    End Class

    Public Class JSON_Competitor_Organization_Relationship
        Public Property data As JSON_OrganizationData
    End Class
    ''' <summary>
    ''' Unlike the referee role wrappers, data here is a full JSON_Match rather than a reference
    ''' type.
    ''' </summary>
    Public Class JSON_RefereeAssignment_Match_Relationship
        Public Property data As JSON_Match
    End Class
    ''' <summary>
    ''' Each referee role wrapper points to a participant reference, which gives a linked
    ''' counterpart to the string role fields in the assignment attributes.
    ''' </summary>
    Public Class JSON_RefereeAssignment_RefJ1_Relationship
        Public Property data As JSON_ParticipantData
    End Class
    Public Class JSON_RefereeAssignment_RefJ2_Relationship
        Public Property data As JSON_ParticipantData
    End Class
    Public Class JSON_RefereeAssignment_RefJ3_Relationship
        Public Property data As JSON_ParticipantData
    End Class
    Public Class JSON_RefereeAssignment_RefCR_Relationship
        Public Property data As JSON_ParticipantData
    End Class
    Public Class JSON_RefereeAssignment_RefTA_Relationship
        Public Property data As JSON_ParticipantData
    End Class
    Public Class JSON_RefereeAssignment_RefRJ_Relationship
        Public Property data As JSON_ParticipantData
    End Class
    Public Class JSON_Participant_Organization_Relationship
        Public Property data As JSON_OrganizationData
    End Class

    Public Class JSON_Event_Medalwinners_Relationship
        Public Property data As JSON_MedalWinnerdata
    End Class
    Public Class JSON_Session_Match_Relationship
        Public Property data As JSON_Match
    End Class
    Public Class JSON_Event_Match_Relationship
        Public Property data As JSON_Match
    End Class
    ''' <summary>
    ''' These two wrappers hold JSON_Event and JSON_Competitor instead of the Data-suffixed types
    ''' that the match wrappers use.
    ''' </summary>
    Public Class JSON_Medalwinner_Event_Relationship
        Public Property data As JSON_Event
    End Class
    Public Class JSON_Medalwinner_Competitor_Relationship
        Public Property data As JSON_Competitor
    End Class

    ' Matchdetail

    Public Class JSON_MatchDetail_HomeCompetitor_Relationship
        ''' <summary>
        ''' The MatchDetail wrappers mirror the match wrappers one for one, including the empty
        ''' session and result classes.
        ''' </summary>
        Public Property data As JSON_CompetitorData
    End Class

    Public Class JSON_MatchDetail_AwayCompetitor_Relationship
        Public Property data As JSON_CompetitorData
    End Class

    Public Class JSON_MatchDetail_MatchConfiguration_Relationship
        Public Property data As JSON_MatchConfigurationData
    End Class

    Public Class JSON_MatchDetail_RefereeAssignment_Relationship
        Public Property data As JSON_RefereeAssignmentData
    End Class

    Public Class JSON_MatchDetail_Session_Relationship
    End Class

    Public Class JSON_MatchDetail_Event_Relationship
        Public Property data As JSON_EventData
    End Class

    Public Class JSON_MatchDetail_Result_Relationship
    End Class
End Module
