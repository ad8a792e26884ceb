''' <summary>
''' Data holders for a match configuration: JSON_MatchConfiguration wraps a type, an id and
''' JSON_MatchConfigurationAttributes, whose timing, thresholds, replay quota and golden point use
''' classes from cls_JSON_Lookup, and JSON_MatchConfigurationData keeps just the type and id.
''' </summary>
Module cls_JSON_Matchconfiguration

    Public Class JSON_MatchConfigurationData

        Public Property type As String
        Public Property id As String

    End Class

    Public Class JSON_MatchConfiguration

        Public Property type As String
        Public Property id As String

        ''' <summary>
        ''' Unlike the match and competitor wrappers, this class has no relationships property.
        ''' </summary>
        Public Property attributes As JSON_MatchConfigurationAttributes

    End Class

    Public Class JSON_MatchConfigurationAttributes

        Public Property rules As String
        Public Property rounds As Integer
        Public Property timing As JSON_Timing
        Public Property thresholds As JSON_Thresholds
        Public Property videoReplayQuota As JSON_VideoReplayQuota
        Public Property goldenPoint As JSON_GoldenPoint
        Public Property maxDifference As Integer
        Public Property maxPenalties As Integer

    End Class

End Module
