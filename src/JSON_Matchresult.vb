''' <summary>
''' Holds one match result as plain data: status, round, position, description and timestamp on the
''' outer object, plus nested result, score and penalties holders. The constructor creates the three
''' nested holders so that reads such as r.score.home work on a new instance without a null check.
''' The nested objects change only through their setters, which also accept Nothing. No member
''' validates or derives anything, so for example decision is not computed from the score.
''' </summary>
Public Class JSON_Matchresult
    Private _status As String
    ''' <summary>
    ''' round and position start at 0 and are not range checked.
    ''' </summary>
    Private _round As Integer
    Private _position As Integer
    Private _result As JSON_Matchresult_result
    Private _score As JSON_Matchresult_score
    Private _penalties As JSON_Matchresult_penalties
    Private _description As String
    ''' <summary>
    ''' timestamp is a DateTime value, so it is never Nothing; until set it holds DateTime.MinValue,
    ''' which cannot be told apart here from a real MinValue.
    ''' </summary>
    Private _timestamp As DateTime

    Public Sub New()
        result = New JSON_Matchresult_result()
        score = New JSON_Matchresult_score()
        penalties = New JSON_Matchresult_penalties()
    End Sub

    Public Property status As String
        Get
            Return _status
        End Get
        Set(ByVal Value As String)
            _status = Value
        End Set
    End Property
    Public Property round As Integer
        Get
            Return _round
        End Get
        Set(ByVal Value As Integer)
            _round = Value
        End Set
    End Property
    Public Property position As Integer
        Get
            Return _position
        End Get
        Set(ByVal Value As Integer)
            _position = Value
        End Set
    End Property
    Public Property result As JSON_Matchresult_result
        Get
            Return _result
        End Get
        Set(ByVal Value As JSON_Matchresult_result)
            _result = Value
        End Set
    End Property
    ''' <summary>
    ''' The holders are classes, so assigning one score object to two results makes them share it,
    ''' and changing home on one changes it on the other.
    ''' </summary>
    Public Property score As JSON_Matchresult_score
        Get
            Return _score
        End Get
        Set(ByVal Value As JSON_Matchresult_score)
            _score = Value
        End Set
    End Property
    Public Property penalties As JSON_Matchresult_penalties
        Get
            Return _penalties
        End Get
        Set(ByVal Value As JSON_Matchresult_penalties)
            _penalties = Value
        End Set
    End Property
    Public Property description As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
        End Set
    End Property
    Public Property timestamp As DateTime
        Get
            Return _timestamp
        End Get
        Set(ByVal Value As DateTime)
            _timestamp = Value
        End Set
    End Property
    ''' <summary>
    ''' decision, homeType and awayType are free-form Strings, each Nothing until set; no set of
    ''' allowed values is enforced here.
    ''' </summary>
    Public Class JSON_Matchresult_result
        Private _decision As String
        Private _homeType As String
        Private _awayType As String
        Property decision As String
            Get
                Return _decision
            End Get
            Set(ByVal Value As String)
                _decision = Value
            End Set
        End Property
        Property homeType As String
            Get
                Return _homeType
            End Get
            Set(ByVal Value As String)
                _homeType = Value
            End Set
        End Property
        Property awayType As String
            Get
                Return _awayType
            End Get
            Set(ByVal Value As String)
                _awayType = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' score and penalties have the same home/away Integer shape but are distinct types, so one
    ''' cannot be assigned to the other without copying the two fields.
    ''' </summary>
    Public Class JSON_Matchresult_score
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
    Public Class JSON_Matchresult_penalties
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
End Class
