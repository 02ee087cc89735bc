' Serves as the base for every request sent to the server. Each subclass supplies a type and a
' Uri. It can also override the transport settings: legacy path, HTTP method, API version, the
' failure flags and multipart data. The JsonIgnore attributes keep those settings, the retry
' count, the creation time and Result out of the body. The constructor stores the session id in
' id. CanHandleBody and HandleBody let a subclass read the reply body.
Imports Newtonsoft.Json
Imports System.Collections.Generic

Public MustInherit Class TurningCommMessage
    ''' <summary>
    ''' This is the starting value of RetryCount for every new message.
    ''' </summary>
    Public Const DEFAULT_RETRY_COUNT As Integer = 2
    Public Const RESET_SESSION As String = "RESET_SESSION"
    Public Const PRESENTATION_POLLING As String = "PRESENTATION_POLLING"
    Public Const REVIEW_CORRECT_ANSWER As String = "REVIEW_CORRECT_ANSWER"
    Public Const REVIEW As String = "REVIEW"
    Public Const WAITING As String = "WAITING"
    Public Const POLLING_CLOSED As String = "POLLING_CLOSED"
    Public Const SESSION_CHAT_MESSAGE As String = "SESSION_CHAT_MESSAGE"
    Public Const PARTICIPANT_CHAT_MESSAGE As String = "PARTICIPANT_CHAT_MESSAGE"
    Public Const SESSION_ALERT As String = "SESSION_ALERT"
    Public Const PARTICIPANT_ALERTS As String = "PARTICIPANT_ALERTS"
    Public Const SHOW_RESULTS As String = "SHOW_RESULTS"

    ' self paced
    Public Const SP_ASSIGN_TEST As String = "ASSIGN_TEST"
    Public Const SP_END_TEST As String = "END_TEST"
    Public Const SP_REQUEST_PARAM As String = "REQUEST_PARAM"
    Public Const SP_PREP_TEST As String = "PREP_TEST"
    Public Const SP_START_TEST As String = "START_TEST"
    Public Const UPLOAD_CONTENT As String = "UPLOAD_CONTENT"
    Public Const SP_UPLOAD_TEST As String = "UPLOAD_TEST"
    Public Const SP_GET_TEST_QUESTIONS As String = "GET_TEST_QUESTIONS"

    <JsonIgnore()>
    Public MustOverride ReadOnly Property type As String
    <JsonIgnore()>
    Public MustOverride ReadOnly Property Uri As String
    ''' <summary>
    ''' This is the only base property shown without JsonIgnore. It holds the session id given to
    ''' the constructor.
    ''' </summary>
    Public Property id As String
    <JsonIgnore()>
    Public Property CreationTime As Date = Now
    <JsonIgnore()>
    Public Property RetryCount As Integer = DEFAULT_RETRY_COUNT
    ''' <summary>
    ''' Defaults to True; ShowSlideMessage overrides it with False.
    ''' </summary>
    <JsonIgnore()>
    Public Overridable ReadOnly Property UseLegacy As Boolean
        Get
            Return True
        End Get
    End Property
    <JsonIgnore()>
    Public Overridable ReadOnly Property Method As String
        Get
            Return "POST"
        End Get
    End Property
    <JsonIgnore()>
    Public Overridable ReadOnly Property APIVersion As String
        Get
            Return ResponseWareServer.API_VERSION
        End Get
    End Property

    <JsonIgnore()>
    Public Overridable ReadOnly Property RaiseErrorOnFailure As Boolean
        Get
            Return False
        End Get
    End Property

    <JsonIgnore()>
    Public Overridable ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return False
        End Get
    End Property

    <JsonIgnore()>
    Public Overridable ReadOnly Property IsMultiPartFileRequest As Boolean
        Get
            Return False
        End Get
    End Property

    <JsonIgnore()>
    Public Overridable ReadOnly Property GetMultiPartFileData As Dictionary(Of String, Byte())
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' CanHandleBody and HandleBody work as a pair. Subclasses that parse the reply override both,
    ''' while the base HandleBody does nothing.
    ''' </summary>
    <JsonIgnore()>
    Public Overridable ReadOnly Property CanHandleBody As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub HandleBody(body As String)
    End Sub

    <JsonIgnore()> Public Property Result As ResponseWareResult = Nothing

    ''' <summary>
    ''' Returns an empty string by default.
    ''' </summary>
    Public Overridable Function GetErrorMessage() As String
        Return String.Empty
    End Function

    Public Sub New(sessionId As String)
        id = sessionId
    End Sub

    ''' <summary>
    ''' Because this constructor is private, derived classes cannot chain to it and must call
    ''' New(sessionId).
    ''' </summary>
    Private Sub New()
    End Sub


End Class
