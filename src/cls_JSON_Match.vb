''' <summary>
''' Data holders for a match: JSON_Match joins a type and id to JSON_MatchAttributes, whose
''' schedule, result, score and penalties use the holder classes from cls_JSON_Lookup.
''' </summary>
Module cls_JSON_Match

    Public Class JSON_Match
        Public Property type As String
        Public Property id As String

        Public Property attributes As JSON_MatchAttributes
        Public Property relationships As JSON_Match_Relationships

    End Class

    Public Class JSON_MatchAttributes
        Public Property mat As Integer
        Public Property number As String
        Public Property phase As String
        Public Property schedule As JSON_Schedule
        Public Property result As JSON_Result
        Public Property score As JSON_Score
        Public Property penalties As JSON_Penalties
        Public Property round As Integer
        ''' <summary>
        ''' round is an Integer and reads as 0 when unset, while roundTime stays a string.
        ''' </summary>
        Public Property roundTime As String
    End Class

End Module
