''' <summary>
''' Exposes nine shared public lists, one per record type, each created empty; any code can add,
''' remove or clear entries, and every caller sees the same list objects.
''' </summary>
Module JSON_Setup
    Public JSON_events As New List(Of JSON_Event)
    Public JSON_participants As New List(Of JSON_Participant)
    Public JSON_competitors As New List(Of JSON_Competitor)
    Public JSON_matches As New List(Of JSON_Match)
    Public JSON_sessions As New List(Of JSON_Session)
    Public JSON_Matchconfigurations As New List(Of JSON_MatchConfiguration)
    Public JSON_Matchactions As New List(Of JSON_MatchAction)
    Public JSON_Matchresults As New List(Of JSON_Matchresult)
    Public JSON_Medalwinners As New List(Of JSON_Medalwinner)

End Module
