''' <summary>
''' Holds one session's name, start time, end time and schedule status as plain Strings, each
''' Nothing until set. The times are not parsed, so nothing here checks that endTime follows
''' startTime.
''' </summary>
Public Class JSON_Session
    Private _name As String
    Private _startTime As String
    Private _endTime As String
    ''' <summary>
    ''' scheduleStatus accepts any text; no fixed set of values is enforced.
    ''' </summary>
    Private _scheduleStatus As String
    Property name As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property
    Property startTime As String
        Get
            Return _startTime
        End Get
        Set(ByVal Value As String)
            _startTime = Value
        End Set
    End Property
    Property endTime As String
        Get
            Return _endTime
        End Get
        Set(ByVal Value As String)
            _endTime = Value
        End Set
    End Property
    Property scheduleStatus As String
        Get
            Return _scheduleStatus
        End Get
        Set(ByVal Value As String)
            _scheduleStatus = Value
        End Set
    End Property
End Class
