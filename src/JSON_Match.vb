' Models a match's state: mat, number, phase, round and round time, plus nested schedule, result,
' score and penalty objects. Every constructor fills its own fields, so a fresh match reads zeros
' and empty strings instead of Nothing; only roundTime is left unset.
Imports Newtonsoft.Json

Public Class JSON_Match
    Public Class JSON_Match_Penalties
        Public Sub New()
            home = 0
            away = 0
        End Sub

        Public Property home As Integer
        Public Property away As Integer
    End Class
    Public Class JSON_Match_Schedule
        Public Sub New()
            status = ""
            scheduledStart = ""
            estimatedStart = ""
            actualStart = ""
        End Sub

        Public Property status As String
        Public Property scheduledStart As String
        Public Property estimatedStart As String
        Public Property actualStart As String
    End Class
    Public Class JSON_Match_Score
        Public Sub New()
            home = 0
            away = 0
        End Sub

        Public Property home As Integer
        Public Property away As Integer
    End Class
    Public Class JSON_match_result
        Public Sub New()
            status = ""
            decision = ""
            homeType = ""
            awayType = ""
        End Sub

        Public Property status As String
        Public Property decision As String
        Public Property homeType As String
        Public Property awayType As String
    End Class
    Public Sub New()
        mat = 0
        number = 0
        ' number and phase are String, so the 0 assigned here is stored as the text "0", not as an
        ' empty string.
        phase = 0
        ' Creating each nested object up front lets callers set fields such as score.home or
        ' result.status without first checking for Nothing.
        schedule = New JSON_Match_Schedule
        result = New JSON_match_result
        score = New JSON_Match_Score
        penalties = New JSON_Match_Penalties
        round = 0
    End Sub

    Public Property mat As Integer

    Public Property number As String

    Public Property phase As String

    Public Property schedule As JSON_Match_Schedule

    Public Property result As JSON_match_result

    Public Property score As JSON_Match_Score

    Public Property penalties As JSON_Match_Penalties

    Public Property round As Integer

    Public Property roundTime As String


End Class
