''' <summary>
''' Holds nine settings with no validation and no links between them. The fields keep their type
''' defaults (0, False, Nothing and the default Date) until a caller sets them. Hours and Minutes
''' are not derived from EndTime or TimeLimit, so any code that sets one of these must keep the
''' others consistent itself. CompletedTestMessage is an integer code rather than text, while
''' CustomMessage carries free text.
''' </summary>
Public Class TKSettings

    Private _UserIDLogin As Integer
    Public Property UserIDLogin As Integer
        Get
            Return _UserIDLogin
        End Get
        Set(value As Integer)
            _UserIDLogin = value
        End Set
    End Property

    Private _TimeLimit As Integer
    Public Property TimeLimit As Integer
        Get
            Return _TimeLimit
        End Get
        Set(value As Integer)
            _TimeLimit = value
        End Set
    End Property

    Private _Hours As Integer
    Public Property Hours As Integer
        Get
            Return _Hours
        End Get
        Set(value As Integer)
            _Hours = value
        End Set
    End Property

    Private _Minutes As Integer
    Public Property Minutes As Integer
        Get
            Return _Minutes
        End Get
        Set(value As Integer)
            _Minutes = value
        End Set
    End Property

    Private _EndTime As Date
    Public Property EndTime As Date
        Get
            Return _EndTime
        End Get
        Set(value As Date)
            _EndTime = value
        End Set
    End Property


    Private _CompletedTestMessage As Integer
    Public Property CompletedTestMessage As Integer
        Get
            Return _CompletedTestMessage
        End Get
        Set(value As Integer)
            _CompletedTestMessage = value
        End Set
    End Property

    Private _CustomMessage As String
    Public Property CustomMessage As String
        Get
            Return _CustomMessage
        End Get
        Set(value As String)
            _CustomMessage = value
        End Set
    End Property

    Private _PromptBeforeDisplaying As Boolean
    Public Property PromptBeforeDisplaying As Boolean
        Get
            Return _PromptBeforeDisplaying
        End Get
        Set(value As Boolean)
            _PromptBeforeDisplaying = value
        End Set
    End Property

    Private _AllowParticipantMessaging As Boolean
    Public Property AllowParticipantMessaging As Boolean
        Get
            Return _AllowParticipantMessaging
        End Get
        Set(value As Boolean)
            _AllowParticipantMessaging = value
        End Set
    End Property
End Class
