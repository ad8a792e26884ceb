''' <summary>
''' Holds one match configuration as plain data: a rules string, a round count and a maximum
''' difference on the outer object, plus four nested holder objects for timing, thresholds, video
''' replay quota and golden point. The constructor builds each nested holder through its property
''' setter, so a new instance can be read as config.timing.round without a null check. No getter or
''' setter validates or converts anything; each property just stores and returns what it was given.
''' The nested classes are declared inside this class, so outside code names them as
''' JSON_MatchConfiguration.JSON_MatchConfiguration_timing and so on.
''' </summary>
Public Class JSON_MatchConfiguration
    Private _rules As String
    ''' <summary>
    ''' rounds and maxDifference are Integers with no range check, so they start at 0 and accept
    ''' negatives; rules stays Nothing until set.
    ''' </summary>
    Private _rounds As Integer
    Private _timing As JSON_MatchConfiguration_timing
    Private _thresholds As JSON_MatchConfiguration_thresholds
    Private _videoReplayQuota As JSON_MatchConfiguration_videoreplayquota
    Private _goldenPoint As JSON_MatchConfiguration_goldenpoint
    Private _maxDifference As Integer

    Public Sub New()
        ' Assigning through the properties rather than the fields gives the same result because
        ' the setters only store the value; a later setter call with Nothing would bring the null
        ' back.
        timing = New JSON_MatchConfiguration_timing()
        thresholds = New JSON_MatchConfiguration_thresholds()
        videoReplayQuota = New JSON_MatchConfiguration_videoreplayquota()
        goldenPoint = New JSON_MatchConfiguration_goldenpoint()
    End Sub

    Property rules As String
        Get
            Return _rules
        End Get
        Set(ByVal Value As String)
            _rules = Value
        End Set
    End Property
    Property rounds As Integer
        Get
            Return _rounds
        End Get
        Set(ByVal Value As Integer)
            _rounds = Value
        End Set
    End Property
    Property timing As JSON_MatchConfiguration_timing
        Get
            Return _timing
        End Get
        Set(ByVal Value As JSON_MatchConfiguration_timing)
            _timing = Value
        End Set
    End Property
    Property thresholds As JSON_MatchConfiguration_thresholds
        Get
            Return _thresholds
        End Get
        Set(ByVal Value As JSON_MatchConfiguration_thresholds)
            _thresholds = Value
        End Set
    End Property
    Property videoReplayQuota As JSON_MatchConfiguration_videoreplayquota
        Get
            Return _videoReplayQuota
        End Get
        Set(ByVal Value As JSON_MatchConfiguration_videoreplayquota)
            _videoReplayQuota = Value
        End Set
    End Property
    Property goldenPoint As JSON_MatchConfiguration_goldenpoint
        Get
            Return _goldenPoint
        End Get
        Set(ByVal Value As JSON_MatchConfiguration_goldenpoint)
            _goldenPoint = Value
        End Set
    End Property
    Property maxDifference As Integer
        Get
            Return _maxDifference
        End Get
        Set(ByVal Value As Integer)
            _maxDifference = Value
        End Set
    End Property
    ''' <summary>
    ''' round, rest and injury are kept as Strings, not numbers or TimeSpans, so whatever text
    ''' format the caller stores comes back unparsed; each starts as Nothing.
    ''' </summary>
    Public Class JSON_MatchConfiguration_timing
        Private _round As String
        Private _rest As String
        Private _injury As String
        Property round As String
            Get
                Return _round
            End Get
            Set(ByVal Value As String)
                _round = Value
            End Set
        End Property
        Property rest As String
            Get
                Return _rest
            End Get
            Set(ByVal Value As String)
                _rest = Value
            End Set
        End Property
        Property injury As String
            Get
                Return _injury
            End Get
            Set(ByVal Value As String)
                _injury = Value
            End Set
        End Property
    End Class
    Public Class JSON_MatchConfiguration_thresholds
        Private _body As Integer
        Private _head As Integer
        Property body As Integer
            Get
                Return _body
            End Get
            Set(ByVal Value As Integer)
                _body = Value
            End Set
        End Property
        Property head As Integer
            Get
                Return _head
            End Get
            Set(ByVal Value As Integer)
                _head = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' home and away are independent Integer counters starting at 0; nothing here decrements them
    ''' or stops them going negative.
    ''' </summary>
    Public Class JSON_MatchConfiguration_videoreplayquota
        Private _home As Integer
        Private _away As Integer
        Property home As Integer
            Get
                Return _home
            End Get
            Set(ByVal Value As Integer)
                _home = Value
            End Set
        End Property
        Property away As Integer
            Get
                Return _away
            End Get
            Set(ByVal Value As Integer)
                _away = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' enabled (default False) and time (default Nothing) are not linked: time can be set while
    ''' enabled is False, so readers must check enabled themselves.
    ''' </summary>
    Public Class JSON_MatchConfiguration_goldenpoint
        Private _enabled As Boolean
        Private _time As String
        Property enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal Value As Boolean)
                _enabled = Value
            End Set
        End Property
        Property time As String
            Get
                Return _time
            End Get
            Set(ByVal Value As String)
                _time = Value
            End Set
        End Property
    End Class
End Class
