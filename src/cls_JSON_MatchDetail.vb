''' <summary>
''' Data holders for a detailed match, laid out like JSON_Match with type, id, attributes and
''' relationships. Its attributes add three JSON_intermediate records and have no round or
''' roundTime.
''' </summary>
Module cls_JSON_MatchDetail

    Public Class JSON_MatchDetail
        Public Property type As String
        Public Property id As String

        Public Property attributes As JSON_MatchDetailAttributes
        Public Property relationships As JSON_MatchDetail_Relationships

    End Class

    Public Class JSON_MatchDetailAttributes
        Public Property mat As Integer
        Public Property number As String
        Public Property phase As String
        Public Property schedule As JSON_Schedule
        Public Property result As JSON_Result
        Public Property score As JSON_Score
        Public Property penalties As JSON_Penalties
        ''' <summary>
        ''' These are three fixed slots, one per intermediate result, and any slot that is not
        ''' assigned stays Nothing.
        ''' </summary>
        Public Property IntermediateResult1 As JSON_intermediate
        Public Property IntermediateResult2 As JSON_intermediate
        Public Property IntermediateResult3 As JSON_intermediate


    End Class

End Module
