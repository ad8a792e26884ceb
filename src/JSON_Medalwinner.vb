''' <summary>
''' Pairs a position Integer (default 0) with a medalType String (default Nothing), both stored and
''' returned unchecked, with no link between them.
''' </summary>
Public Class JSON_Medalwinner
    Private _position As Integer
    Private _medalType As String
    Property position As Integer
        Get
            Return _position
        End Get
        Set(ByVal Value As Integer)
            _position = Value
        End Set
    End Property
    Property medalType As String
        Get
            Return _medalType
        End Get
        Set(ByVal Value As String)
            _medalType = Value
        End Set
    End Property
End Class
