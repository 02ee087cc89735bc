#Region "Imports"

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Net
Imports WebSocket4Net
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Threading

#End Region

Partial Public Class ResponseWareServer
    Implements ResponseWareSelfPaced

#Region "Settings"
    ''' <summary>
    ''' These limits are Shared and writable, so changing one affects every instance in the process.
    ''' </summary>
    Public Shared QuestionTextLimit As Integer = 1000 'maximum number of characters in a question
    Public Shared AnswerTextLimit As Integer = 255 'maximum number of characters in an answer choice
    Public Shared MatchingTextLimit As Integer = 255 'maximum number of characters in a matching item

    Private Shared _settings As IMelveRenSettings
#End Region

#Region " Private Members "
    ''' <summary>
    ''' Shared, so every caller in the process sees this one instance.
    ''' </summary>
    Private Shared _instance As ResponseWareServer = Nothing        'Singleton design pattern


    ''' <summary>
    ''' Shared ReadOnly, so it can be set only here or in a Shared constructor.
    ''' </summary>
    Public Shared ReadOnly API_VERSION As String = "03"
    Private Shared CONCURRENT_LICENSE As String = "INSTRUCTOR"     'what is the concurrent license that we are using
    Friend Shared DEFAULT_TIMEOUT As Long = 10000                  'timeout on communication attempts with server
    Friend Shared APPLICATION_KEY As String = "00000000-0000-0000-0000-000000000000"

    Private _responseWareVersion As Version                         'this will be set to actual version returned by server once authenticated

    Private _licenseExpiration As DateTime                          'the day this license expires

    Private _email As String                                        'the email of the current user
    Private _participantId As String                                'the paricipantId returned by the server

    Private _reservedSessions As List(Of String)
    Private _activeSessions As List(Of ActiveSessionInfo)           'the possible sessions we could connect to
    Private _sessionId As String                                    'the id assigned to the current session, this is passed down from the server
    Private _webSocketUrl As String                                 'the url of the web socket we should be connecting to
    Private _orphanedId As String                                   'id of a previous session that might be still open

    ''' <summary>
    ''' Because this is WithEvents, assigning a new object moves every Handles clause to it and
    ''' detaches them from the previous one.
    ''' </summary>
    Private WithEvents _atmosphere As Atmosphere                      'the main server applicaiton
    Friend WithEvents _responsewareJsonConverter As New TurningJSONConverter

    Private _currentBundleId As String
    Private _bundleMessagesCount As Integer

    Private WithEvents _healthWorker As BackgroundWorker                    'the worker used health checks and throttling
    Private WithEvents _refreshWorker As BackgroundWorker               'let's try not sharing the worker thread, wackiness ensues

    'keeps track of the current state of the server

    ''' <summary>
    ''' Shared, so credentials set here apply to all instances, not only the current one.
    ''' </summary>
    Friend Shared _credentials As NetworkCredential     'can set specific user creds

#End Region

#Region " Events "

    ''' <summary>
    ''' Declared with Implements, so handlers attached through a ResponseWareSelfPaced reference
    ''' receive this same event.
    ''' </summary>
    Public Event ServerDisconnected As ResponseWareSelfPaced.ServerDisconnectedEventHandler Implements ResponseWareSelfPaced.ServerDisconnected
    Public Event AuthenticationTimeout As AuthenticationTimeoutEventHandler
    Public Event ProccessingError As ProccessingErrorEventHandler
    Public Event SessionStarted As SessionStartedEventHandler
    Public Event SessionEnded As SessionEndedEventHandler
    Public Event ResponseReceived As ResponseReceivedEventHandler
    Public Event PointResponseReceived As PointResponseReceivedEventHandler
    Public Event ClearResponseReceived As ClearResponseReceivedEventHandler
    Public Event PublicChatReceived As PublicChatReceivedEventHandler
    Public Event PrivateChatReceived As PrivateChatReceivedEventHandler
#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Declare Auto makes the runtime pick the Unicode entry point where it exists, so
    ''' pchCookieData is filled with UTF-16 text. pcchCookieData is in/out: pass the buffer size in
    ''' characters and get back the length written. If the buffer is too small the call returns
    ''' False and reports the size needed.
    ''' </summary>
    Private Declare Auto Function InternetGetCookieEx Lib "wininet.dll" (
        ByVal pchURL As [String],
        ByVal pchCookieName As [String],
        ByVal pchCookieData As StringBuilder,
        ByRef pcchCookieData As System.UInt32,
        ByVal dwFlags As Int32,
        ByVal lpReserved As IntPtr) As Boolean
    ''' <summary>
    ''' Passing this flag in dwFlags lets InternetGetCookieEx also return cookies marked HttpOnly.
    ''' Without it those cookies are left out of the result.
    ''' </summary>
    Private Const INTERNET_COOKIE_HTTPONLY As Integer = &H2000

#End Region


#Region "Test Assignment Stuff"

    Private Const HTML_CONTENT_LIMIT As Integer = 4096
    ''' <summary>
    ''' 1048576 bytes is 1024 × 1024, so one binary megabyte.
    ''' </summary>
    Private Const HTML_SIZE_LIMIT As Integer = 1048576    '  1MB in bytes
    ''' <summary>
    ''' 52428800 bytes is 50 × 1048576, fifty times the per-item HTML limit.
    ''' </summary>
    Private Const TOTAL_SIZE_LIMIT As Integer = 52428800  ' 50 MB in bytes

    Private _parameterRequestQueue As Queue(Of ParamRequest)
    Private _testAssignmentQueue As Queue(Of KeyValuePair(Of String, String))

    Private _messageQueue As Queue(Of KeyValuePair(Of String, String))
    Private _selfPacedResponseHold As Queue(Of TurningCommEvent)

#End Region

End Class
