''' <summary>
''' Holds one match's setup with every scalar typed String, so numeric and on/off values such as
''' rounds, round times or goldenPointEnabled stay text and callers must parse them. The blue and
''' red sides are each an array of the nested Athlete type, not a single athlete. Round, kyeShi,
''' rest and golden-point durations sit in the nested RoundsConfig, reached through roundsConfig1,
''' each split into separate minute and second fields. There is no constructor, so unset properties
''' stay Nothing.
''' </summary>
Public Class JSON_DaedoMatchConfig

    Public Class Athlete
        Public Property name As String
        Public Property wtfID As String
        Public Property flagAbbreviation As String
        Public Property blueAthleteVideoQuota As String


    End Class

    Public Class RoundsConfig
        Public Property rounds As String
        Public Property roundTimeMinutes As String
        Public Property roundTimeSeconds As String
        Public Property kyeShiTimeMinutes As String
        Public Property kyeShiTimeSeconds As String
        Public Property restTimeMinutes As String
        Public Property restTimeSeconds As String
        Public Property goldenPointEnabled As String
        Public Property goldenPointTimeMinutes As String
        Public Property goldenPointTimeSeconds As String


    End Class

    Public Property internalId As String
    Public Property ringNumber As String
    Public Property matchNumber As String
    Public Property phase As String
    Public Property category As String
    Public Property gender As String
    Public Property subCategory As String
    Public Property bodyLevel As String
    Public Property headLevel As String
    Public Property blueAthlete As Athlete()
    Public Property redAthlete As Athlete()
    Public Property roundsConfig1 As RoundsConfig
    Public Property differencialScore As String
    Public Property maxAllowedGamJeoms As String
    Public Property paraTkdMatch As String

End Class
