''' <summary>
''' Holds one participant's identity data as sixteen independent String properties: a license
''' number, several variants of the given and family name, gender, birth date, main role and
''' country. Every getter returns exactly what its setter stored, and every value starts as Nothing.
''' No property is derived from another, so setting givenName leaves printName, tvName,
''' scoreboardName and the other name variants unchanged; each must be set on its own.
''' </summary>
Public Class JSON_Participant
    ''' <summary>
    ''' licenseNumber is a String, so leading zeros or letters are kept exactly as stored; no
    ''' uniqueness is checked between participants.
    ''' </summary>
    Private _licenseNumber As String
    Private _givenName As String
    Private _familyName As String
    ''' <summary>
    ''' The passport and preferred name pairs sit beside givenName and familyName rather than
    ''' replacing them, so one participant can carry three different spellings at once.
    ''' </summary>
    Private _passportGivenName As String
    Private _passportFamilyName As String
    Private _preferredGivenName As String
    Private _preferredFamilyName As String
    Private _printName As String
    ''' <summary>
    ''' printInitialName and tvInitialName are stored, not built from the matching full names, so
    ''' they drift apart if only one is updated.
    ''' </summary>
    Private _printInitialName As String
    Private _tvName As String
    Private _tvInitialName As String
    Private _scoreboardName As String
    Private _gender As String
    ''' <summary>
    ''' birthDate is a String rather than a Date, so no parsing or validity check happens here and
    ''' any date arithmetic must parse it first.
    ''' </summary>
    Private _birthDate As String
    Private _mainRole As String
    ''' <summary>
    ''' country and gender are free text with no code list enforced.
    ''' </summary>
    Private _country As String
    Property licenseNumber As String
        Get
            Return _licenseNumber
        End Get
        Set(ByVal Value As String)
            _licenseNumber = Value
        End Set
    End Property
    Property givenName As String
        Get
            Return _givenName
        End Get
        Set(ByVal Value As String)
            _givenName = Value
        End Set
    End Property
    Property familyName As String
        Get
            Return _familyName
        End Get
        Set(ByVal Value As String)
            _familyName = Value
        End Set
    End Property
    Property passportGivenName As String
        Get
            Return _passportGivenName
        End Get
        Set(ByVal Value As String)
            _passportGivenName = Value
        End Set
    End Property
    Property passportFamilyName As String
        Get
            Return _passportFamilyName
        End Get
        Set(ByVal Value As String)
            _passportFamilyName = Value
        End Set
    End Property
    Property preferredGivenName As String
        Get
            Return _preferredGivenName
        End Get
        Set(ByVal Value As String)
            _preferredGivenName = Value
        End Set
    End Property
    Property preferredFamilyName As String
        Get
            Return _preferredFamilyName
        End Get
        Set(ByVal Value As String)
            _preferredFamilyName = Value
        End Set
    End Property
    Property printName As String
        Get
            Return _printName
        End Get
        Set(ByVal Value As String)
            _printName = Value
        End Set
    End Property
    Property printInitialName As String
        Get
            Return _printInitialName
        End Get
        Set(ByVal Value As String)
            _printInitialName = Value
        End Set
    End Property
    Property tvName As String
        Get
            Return _tvName
        End Get
        Set(ByVal Value As String)
            _tvName = Value
        End Set
    End Property
    Property tvInitialName As String
        Get
            Return _tvInitialName
        End Get
        Set(ByVal Value As String)
            _tvInitialName = Value
        End Set
    End Property
    Property scoreboardName As String
        Get
            Return _scoreboardName
        End Get
        Set(ByVal Value As String)
            _scoreboardName = Value
        End Set
    End Property
    Property gender As String
        Get
            Return _gender
        End Get
        Set(ByVal Value As String)
            _gender = Value
        End Set
    End Property
    Property birthDate As String
        Get
            Return _birthDate
        End Get
        Set(ByVal Value As String)
            _birthDate = Value
        End Set
    End Property
    Property mainRole As String
        Get
            Return _mainRole
        End Get
        Set(ByVal Value As String)
            _mainRole = Value
        End Set
    End Property
    Property country As String
        Get
            Return _country
        End Get
        Set(ByVal Value As String)
            _country = Value
        End Set
    End Property
End Class
