''' <summary>
''' Small value holders for schedule, result, score, penalties and intermediate figures, plus the
''' timing, thresholds, replay quota and golden point parts of a match configuration. As module
''' members, these classes are reachable by bare name from the other modules. That is how
''' JSON_MatchAttributes and JSON_MatchConfigurationAttributes type their properties with them.
''' </summary>
Module cls_JSON_Lookup


#Region "Lookups"


    Public Class JSON_Schedule

        Public Property status As String
        ''' <summary>
        ''' All three start times are strings, and nothing here parses or checks their format.
        ''' </summary>
        Public Property scheduledStart As String
        Public Property estimatedStart As String
        Public Property actualStart As String

    End Class

    Public Class JSON_Result

        Public Property status As String
        Public Property decision As String
        Public Property homeType As String
        Public Property awayType As String


    End Class

    ''' <summary>
    ''' Puts the decision and side types of JSON_Result into one record with the home and away
    ''' figures of JSON_Score and JSON_Penalties, but leaves out status.
    ''' </summary>
    Public Class JSON_intermediate

        Public Property decision As String
        Public Property homeType As String
        Public Property awayType As String
        Public Property scorehome As Integer
        Public Property scoreaway As Integer
        Public Property Penaltieshome As Integer
        Public Property penaltiesaway As Integer

    End Class

    Public Class JSON_Score

        Public Property home As Integer
        Public Property away As Integer
    End Class

    Public Class JSON_Penalties

        Public Property home As Integer
        Public Property away As Integer

    End Class

#Region "MatchConfiguration"

    Public Class JSON_Timing

        Public Property round As String
        ''' <summary>
        ''' Round, rest and injury durations stay strings, as does the golden point time below.
        ''' </summary>
        Public Property rest As String
        Public Property injury As String

    End Class

    Public Class JSON_Thresholds

        Public Property body As Integer
        Public Property head As Integer

    End Class

    Public Class JSON_VideoReplayQuota

        Public Property home As Integer
        Public Property away As Integer

    End Class

    Public Class JSON_GoldenPoint

        Public Property enabled As Boolean
        Public Property time As String

    End Class

#End Region

#End Region

End Module
