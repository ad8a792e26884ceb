''' <summary>
''' The relationships object of each resource: one property per link, named as its JSON key.
''' </summary>
Module cls_JSON_Relationships

    ''' <summary>
    ''' An event links only to its medal winners.
    ''' </summary>
    Public Class JSON_Event_Relationships
        Public Property medalWinners As JSON_Event_Medalwinners_Relationship
    End Class

    Public Class JSON_Competitor_Relationships
        Public Property organization As JSON_Competitor_Organization_Relationship
        ''' <summary>
        ''' The brackets let the Visual Basic keyword Event serve as a property name, so it still
        ''' matches the JSON key event.
        ''' </summary>
        Public Property [event] As JSON_Competitor_Event_Relationship
    End Class

    Public Class JSON_Match_Relationships
        Public Property homeCompetitor As JSON_Match_HomeCompetitor_Relationship
        Public Property awayCompetitor As JSON_Match_AwayCompetitor_Relationship
        Public Property [event] As JSON_Match_Event_Relationship
        Public Property matchConfiguration As JSON_Match_MatchConfiguration_Relationship
        Public Property refereeAssignment As JSON_Match_RefereeAssignment_Relationship
    End Class

    ''' <summary>
    ''' Has the same five links as JSON_Match_Relationships, but each one uses its own MatchDetail
    ''' link class.
    ''' </summary>
    Public Class JSON_MatchDetail_Relationships
        Public Property homeCompetitor As JSON_MatchDetail_HomeCompetitor_Relationship
        Public Property awayCompetitor As JSON_MatchDetail_AwayCompetitor_Relationship
        Public Property [event] As JSON_MatchDetail_Event_Relationship
        Public Property matchConfiguration As JSON_MatchDetail_MatchConfiguration_Relationship
        Public Property refereeAssignment As JSON_MatchDetail_RefereeAssignment_Relationship
    End Class

    ''' <summary>
    ''' Has no properties, so no links are read for a medal winner.
    ''' </summary>
    Public Class JSON_MedalWinner_Relationships
    End Class

    ''' <summary>
    ''' A participant links only to its organization.
    ''' </summary>
    Public Class JSON_Participant_Relationships
        Public Property organization As JSON_Participant_Organization_Relationship
    End Class

End Module
