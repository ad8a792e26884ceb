''' <summary>
''' Records one match action with round, round time, position, description and timestamp, plus home
''' and away score and penalty counts; the constructor creates both nested objects, whose integers
''' start at 0, while the strings stay Nothing.
''' </summary>
Public Class JSON_MatchAction
    Public Class JSON_MatchAction_score
        Public Property home As Integer

        Public Property away As Integer

    End Class

    Public Class JSON_MatchAction_penalties
        Public Property home As Integer

        Public Property away As Integer
    End Class


    Public Sub New()
        score = New JSON_MatchAction_score
        penalties = New JSON_MatchAction_penalties
    End Sub


    Public Property action As String

    Public Property round As Integer

    Public Property roundTime As String

    Public Property position As Integer

    Public Property score As JSON_MatchAction_score

    Public Property penalties As JSON_MatchAction_penalties

    Public Property description As String

    Public Property timestamp As Date
End Class
