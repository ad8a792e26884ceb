Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports TP4Resources

Module modGlobal

    ''' <summary>
    ''' This is the one connection shared by every query module. Because a connection allows only
    ''' one open reader, each reader must be closed before another query runs.
    ''' </summary>
    Public cn As OleDbConnection
    Public adapter As OleDbDataAdapter
    Public dbcomm As OleDbCommand
    Public databasetype As String = ""
    Public toernooi_database_img As String
    Public toernooi_database As String
    Public toernooiid As Integer
    Public toernooidatabase As String
    Public tkw_data_dir As String
    Public programmaversie As String
    Public aantal_velden As Integer
    Public systeemdirectory As String
    Public actieve_veld As Integer
    Public laatste_actieve_veld As Integer
    Public datum As String
    Public SpeelDatum As Date
    Public categoriegroep As Integer
    Public Usage As Integer
    Public ShowDataWT As Boolean
    Public vrdata() As String
    Public LastAction As String
    Public processingrequest As Boolean
    Public Processingresult As Boolean
    Public Daedo As Boolean
    Public KPP As Boolean
    Public eventname As String
    Public Organisator As String
    Public GUID_Toernooi As String
    Public Veldaanduiding As Integer
    Public main_categorie As String
    ''' <summary>
    ''' These module-level fields are shared by every thread declared here and by the forms, so a
    ''' value written on one thread is seen by all the others.
    ''' </summary>
    Public WT_Thread As Threading.Thread
    Public rtds1thread As Threading.Thread
    Public rtds2thread As Threading.Thread
    Public Processdatathread As Threading.Thread
    Public processdataresultsthread As Threading.Thread
    Public ScoreboardThread As Threading.Thread
    Public TaekoPlanThread As Threading.Thread
    Public OriginalThread As Threading.Thread
    Public CallerdataThread As Threading.Thread
    Public connthread As Threading.Thread
    Public connthread2 As Threading.Thread

    ''' <summary>
    ''' Timeout for connection with RTDS1
    ''' </summary>
    Public TimeoutRTDS1 As Integer
    ''' <summary>
    ''' Timeout for connection with RTDS2
    ''' </summary>
    Public TimeoutRTDS2 As Integer
    ''' <summary>
    ''' Timeout for connection with external device
    ''' </summary>
    Public TimeoutExternal As Integer
    ''' <summary>
    ''' Timeout for connection with TAekoplan Electronic Scoring
    ''' </summary>
    Public TimeoutTP As Integer
    ''' <summary>
    ''' Port for connection with RTDS1
    ''' </summary>
    Public PortRTDS1 As String
    ''' <summary>
    ''' Port for connection with RTDS2
    ''' </summary>
    Public PortRTDS2 As String
    ''' <summary>
    ''' Port for connection with external device
    ''' </summary>

    Public PortExternal As String
    ''' <summary>
    ''' Port for connection with TAekoplan Electronic Scoring
    ''' </summary>
    Public PortTP As String
    ''' <summary>
    ''' URL for connection with RTDS1
    ''' </summary>
    Public URLRTDS1 As String
    ''' <summary>
    ''' URL for connection with RTDS2
    ''' </summary>
    Public URLRTDS2 As String
    ''' <summary>
    ''' URL for connection with external device
    ''' </summary>
    Public URLExternal As String
    ''' <summary>
    ''' URL for connection with TAekoplan Electronic Scoring
    ''' </summary>
    Public URLTP As String
    ''' <summary>
    ''' The values set here are in place from module initialization onward, before any settings are
    ''' loaded.
    ''' </summary>
    Public WebserverStarted As Boolean = False
    Public RequestedCourt As Integer = 0
    ''' <summary>
    ''' This instance is created once when the module initializes and is shared by all callers.
    ''' </summary>
    Public WS_Main_public As New WS_Main
    Public WT_Toernooitype As String = ""
    Public rtds1data As New List(Of String)
    Public rtds2data As New List(Of String)
    Public originalmatchdata As New List(Of String)
    Public scoreboarddata As New List(Of clsScoreboardData)
    Public ws_daedoscreens_public As New WS_DaedoScreens
    Public homecp As New List(Of HomeCompetitor)
    Public awaycp As New List(Of AwayCompetitor)
    Public DaedoFightLimit As Integer = 10
    Public GUID_matches As String = ""
    Public GUID_events As String = ""
    Public GUID_Competitors As String = ""
    ''' <summary>
    ''' ID of the participants file after pointers to the individual XML file have been mapped in API
    ''' </summary>
    Public GUID_Participants As String = ""
    Public GUID_sessions As String = ""
    ''' <summary>
    ''' ID of the organizations file after pointers to the individual XML file have been mapped in API
    ''' </summary>
    Public GUID_Organizations As String = ""
    Public GUID_Matchconfiguration As String = ""
    Public FlagsFromResource As New Flags
    ''' <summary>
    ''' This flag is only declared here. Any thread that should stop must read it itself.
    ''' </summary>
    Public ThreadAbort As Boolean = False
    ''' <summary>
    ''' VB sizes an array by its upper bound, so this array has 21 elements, indices 0 to 20.
    ''' </summary>
    Public Callerdata(20) As String
    Public RegisterPSS As Integer = 0
    Public webserverdataresult As New List(Of String)
    Public webserverdata As New List(Of String)
    Public LastMatchresult As New List(Of String)
    Public APIText As String = ""

    ''' <summary>
    ''' Records one action together with its sequence number.
    ''' </summary>
    Public Class ActionEvent
        Public Property volgnummer As Integer
        Public Property action As String

    End Class

    ''' <summary>
    ''' LastActions holds the ActionEvent entries in the order they are added.
    ''' </summary>
    Public LastActions As New List(Of ActionEvent)

    Public softwareversie As String = ""


End Module
