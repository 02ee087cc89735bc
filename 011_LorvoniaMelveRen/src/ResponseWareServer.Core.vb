' Client for a polling server: it builds the server URLs, holds login cookies and session state,
' and turns server traffic into events for the host application. There is one instance, created
' lazily by GetInstance. Shared helpers send log output through that instance, so nothing is
' logged until it exists. Each received item goes through a Call method. When a sync object is
' set, that method queues the matching Raise method with BeginInvoke. Otherwise it raises the
' event directly on the caller's thread. SetURL must run before cookies are read or Authenticate
' is called, because it derives the instructor URL and clears every stored cookie.
Imports System.Diagnostics.CodeAnalysis
Imports System.Net
Imports System.Web
Imports WebSocket4Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Imports Turning.Repository
Imports System.ComponentModel

Partial Public Class ResponseWareServer
    Implements ResponseWareSelfPaced
#Region "ResponseWareBase"
#Region "Events"
    Public Event UserInfoReceived As ResponseWareSelfPaced.UserInfoReceivedEventHandler Implements ResponseWareSelfPaced.UserInfoReceived
    Public Event ParticipantEventReceived As ResponseWareSelfPaced.NewParticipantEventEventHandler Implements ResponseWareSelfPaced.NewParticipantEvent
    Public Event FailedMessageSend As ResponseWareSelfPaced.FailedMessageSendEventHandler Implements ResponseWareSelfPaced.FailedMessageSend
    Public Event ErrorLogEvent As ResponseWareSelfPaced.ErrorLogEventEventHandler Implements ResponseWareSelfPaced.ErrorLogEvent
    Public Event LogEvent As ResponseWareSelfPaced.LogEventEventHandler Implements ResponseWareSelfPaced.LogEvent
    ''' <summary>
    ''' RaiseEvent cannot be used from a Shared member, so the shared RaiseErrorLogEvent goes
    ''' through this instance method to reach subscribers.
    ''' </summary>
    Private Sub InternalRaiseErrorLogEvent(ByVal message As String, ByVal body As String)
        RaiseEvent ErrorLogEvent(message, body)
    End Sub

#End Region


    ''' <summary>
    ''' Does nothing when no instance has been created through GetInstance, so errors logged before
    ''' then are dropped instead of throwing.
    ''' </summary>
    Friend Shared Sub RaiseErrorLogEvent(ByVal message As String, ByVal body As String)
        If (_instance IsNot Nothing) Then
            _instance.InternalRaiseErrorLogEvent(message, body)
        End If
    End Sub


    Private Sub InternalRaiseLogEvent(ByVal message As String, ByVal body As String)
        RaiseEvent LogEvent(message, body)
    End Sub

    ''' <summary>
    ''' The body defaults to Nothing and is passed on unchanged, so handlers must accept a null
    ''' body.
    ''' </summary>
    Friend Shared Sub RaiseLogEvent(ByVal message As String, Optional ByVal body As String = Nothing)
        If (_instance IsNot Nothing) Then
            _instance.InternalRaiseLogEvent(message, body)
        End If
    End Sub

    'Begin Response handlers
    Private Sub RaiseResponseReceived(ByVal deviceID As String, ByVal response As String, ByVal timeStamp As Date)
        ' Target of the _RaiseResponseReceived delegate; when the event is marshalled, it runs on
        ' the sync object's thread.
        RaiseEvent ResponseReceived(deviceID, response, timeStamp)
    End Sub

    ''' <summary>
    ''' BeginInvoke returns without waiting for handlers. The object array must match the delegate's
    ''' parameters in count and order (deviceID, response, timestamp), or the invoke fails at run
    ''' time. With no sync object, handlers run synchronously on whichever thread received the data.
    ''' </summary>
    Private Sub CallResponseReceived(ByVal deviceID As String, ByVal response As String, ByVal timestamp As Date)
        If (_syncObject IsNot Nothing) Then
            _syncObject.BeginInvoke(_RaiseResponseReceived, New Object() {deviceID, response, timestamp})
        Else
            RaiseEvent ResponseReceived(deviceID, response, timestamp)
        End If
    End Sub

    Private Sub RaisePointResponseReceived(ByVal deviceID As String, ByVal response As RWPoint, ByVal timeStamp As Date)
        RaiseEvent PointResponseReceived(deviceID, response, timeStamp)
    End Sub

    ''' <summary>
    ''' Same marshalling rule as CallResponseReceived, carrying an RWPoint instead of a text
    ''' response.
    ''' </summary>
    Private Sub CallPointResponseReceived(ByVal deviceID As String, ByVal response As RWPoint, ByVal timeStamp As Date)
        If (_syncObject IsNot Nothing) Then
            _syncObject.BeginInvoke(_RaisePointResponseReceived, New Object() {deviceID, response, timeStamp})
        Else
            RaiseEvent PointResponseReceived(deviceID, response, timeStamp)
        End If
    End Sub

    'End response handlers
    'Begin Response Cleared Handlers
    Private Sub RaiseClearResponseReceived(ByVal deviceID As String, ByVal timeStamp As Date)
        RaiseEvent ClearResponseReceived(deviceID, timeStamp)
    End Sub

    ''' <summary>
    ''' Only the device and timestamp are passed; the object array holds two elements to match the
    ''' delegate.
    ''' </summary>
    Private Sub CallClearResponseReceived(ByVal deviceID As String, ByVal timeStamp As Date)
        If (_syncObject IsNot Nothing) Then
            _syncObject.BeginInvoke(_RaiseClearResponseReceived, New Object() {deviceID, timeStamp})
        Else
            RaiseEvent ClearResponseReceived(deviceID, timeStamp)
        End If
    End Sub

    'End Response Cleared Handlers
    'Begin Chat Message Handlers
    Private Sub RaisePublicChatReceived(ByVal deviceID As String, ByVal message As String, ByVal timeStamp As Date)
        RaiseEvent PublicChatReceived(deviceID, message, timeStamp)
    End Sub

    Private Sub CallPublicChatReceived(ByVal deviceID As String, ByVal message As String, ByVal timestamp As Date)
        If (_syncObject IsNot Nothing) Then
            _syncObject.BeginInvoke(_RaisePublicChatReceived, New Object() {deviceID, message, timestamp})
        Else
            RaiseEvent PublicChatReceived(deviceID, message, timestamp)
        End If
    End Sub

    Private Sub RaisePrivateChatReceived(ByVal deviceID As String, ByVal message As String, ByVal timeStamp As Date)
        ' The event receives the timestamp as a string. CStr formats it with the current culture.
        ' The marshalled path passes a Date and this conversion runs here, so both paths produce
        ' the same text.
        RaiseEvent PrivateChatReceived(deviceID, message, CStr(timeStamp))
    End Sub

    ''' <summary>
    ''' Unlike the other Call methods, the direct branch converts the timestamp with CStr so it
    ''' matches the string signature that RaisePrivateChatReceived produces.
    ''' </summary>
    Private Sub CallPrivateChatReceived(ByVal deviceID As String, ByVal message As String, ByVal timestamp As Date)
        If (_syncObject IsNot Nothing) Then
            _syncObject.BeginInvoke(_RaisePrivateChatReceived, New Object() {deviceID, message, timestamp})
        Else
            RaiseEvent PrivateChatReceived(deviceID, message, CStr(timestamp))
        End If
    End Sub

    'End Chat Message Handler
    'Begin New Participant Event Handler
    Private Sub RaiseParticipantEventReceived(ByVal newEvent As RWParticipantEventInfo)
        RaiseEvent ParticipantEventReceived(newEvent)
    End Sub

    ''' <summary>
    ''' The single participant-event object is wrapped in a one-element array for BeginInvoke.
    ''' </summary>
    Private Sub CallParticipantEventReceived(ByVal newEvent As RWParticipantEventInfo)
        If (_syncObject IsNot Nothing) Then
            _syncObject.BeginInvoke(_RaiseParticipantEventReceived, New Object() {newEvent})
        Else
            RaiseEvent ParticipantEventReceived(newEvent)
        End If
    End Sub

    'End new participant event
    'Begin User Info Event
    Private Sub RaiseUserInfoReceived(ByVal deviceID As String, ByVal firstName As String, ByVal lastName As String, ByVal userID As String, ByVal email As String)
        RaiseEvent UserInfoReceived(deviceID, firstName, lastName, userID, email)
    End Sub

    ''' <summary>
    ''' The name differs from the event it raises (UserInfoReceived). The five values must stay in
    ''' the order deviceID, firstName, lastName, userID, email in both branches.
    ''' </summary>
    Private Sub CallNewUserData(ByVal deviceID As String, ByVal firstName As String, ByVal lastName As String, ByVal userID As String, ByVal email As String)
        If (_syncObject IsNot Nothing) Then
            _syncObject.BeginInvoke(_RaiseUserInfoReceived, New Object() {deviceID, firstName, lastName, userID, email})
        Else
            RaiseEvent UserInfoReceived(deviceID, firstName, lastName, userID, email)
        End If
    End Sub

    Private Sub RaiseFailedMessageSend(ByVal message As TurningCommMessage)
        RaiseEvent FailedMessageSend(message)
    End Sub

    ''' <summary>
    ''' Lets the host learn that an outgoing message could not be delivered, on its own thread when
    ''' a sync object is set.
    ''' </summary>
    Private Sub CallFailedMessageSend(ByVal message As TurningCommMessage)
        If (_syncObject IsNot Nothing) Then
            _syncObject.BeginInvoke(_RaiseFailedMessageSend, New Object() {message})
        Else
            RaiseEvent FailedMessageSend(message)
        End If
    End Sub


#End Region '/ResponseWareBase
#Region "Internals"
#Region "Singleton Constructor"
    'singleton class
    Public Shared Function GetInstance() As ResponseWareServer
        ' The constructor is private, so this is the only way to get an instance; the first call
        ' creates it and later calls return the same object.
        If _instance Is Nothing Then
            _instance = New ResponseWareServer()
        End If
        Return _instance
    End Function
    ''' <summary>
    ''' Captures the system default proxy at construction; the Proxy property can replace it later.
    ''' </summary>
    Private Sub New()
        'Set the proxy
        _proxy = System.Net.WebRequest.DefaultWebProxy
        'Need to set this up for reading JSON from the ResponseWare server
        _jsonSettings.NullValueHandling = NullValueHandling.Ignore
        ' With Ignore for nulls and default values, the serializer skips members whose values are
        ' null or equal to their defaults.
        _jsonSettings.DefaultValueHandling = DefaultValueHandling.Ignore
        'Start handling sleep/wake cycles
        AddHandler Microsoft.Win32.SystemEvents.PowerModeChanged, AddressOf HandlePowerModeChanged
    End Sub
#End Region 'singleton

#Region "URL Stuff"

    ''' <summary>
    ''' Friend, so other parts of the class and assembly use the same proxy for their requests.
    ''' </summary>
    Friend _proxy As System.Net.IWebProxy = Nothing
    Friend _baseUrl As String
    Friend _instructorUrl As String
    Private _pollingUrl As String
    Private _oldUrl As String
    ''' <summary>
    ''' Starts at construction time, so LastCommunication has a value before any traffic.
    ''' </summary>
    Private _lastCommunication As Date = Now
    ''' <summary>
    ''' Starts as Resume and follows every PowerModeChanged notification afterwards.
    ''' </summary>
    Private powerMode As Microsoft.Win32.PowerModes = Microsoft.Win32.PowerModes.Resume

    Public Sub SetURL(ByVal newUrl As String, ByVal oldUrl As String)
        newUrl = Trim(newUrl)
        _oldUrl = Trim(oldUrl)
        If _oldUrl.EndsWith("/") Then
            _oldUrl = _oldUrl.Substring(0, _oldUrl.Length - 1)
        Else
            _oldUrl = _oldUrl
        End If


        If newUrl.EndsWith("/") Then
            _baseUrl = newUrl.Substring(0, newUrl.Length - 1)
        Else
            _baseUrl = newUrl
        End If
        _pollingUrl = String.Format("{0}/polling-server", _baseUrl)
        _instructorUrl = String.Format("{0}/instructor-polling/legacy", _baseUrl)
        _cookies.Clear()
    End Sub

    ''' <summary>
    ''' Nothing until SetURL has run; after that it never ends in a slash.
    ''' </summary>
    Public ReadOnly Property Url() As String
        Get
            Return _baseUrl
        End Get
    End Property

    'Handle the power mode change -- it seems like WebSocket4Net (our Atmosphere lib) causes Windows to crash when it goes to sleep
    Private Sub HandlePowerModeChanged(sender As Object, e As Microsoft.Win32.PowerModeChangedEventArgs)
        ' Only records the mode and logs it; the connection is not touched here, and any use of
        ' powerMode happens elsewhere.
        powerMode = e.Mode
        Select Case e.Mode
            Case Microsoft.Win32.PowerModes.Resume
                RaiseLogEvent("Power mode changed", "Resuming...")
            Case Microsoft.Win32.PowerModes.StatusChange
                RaiseLogEvent("Power mode changed", "Changing...")
            Case Microsoft.Win32.PowerModes.Suspend
                RaiseLogEvent("Power mode changed", "Suspending...")
        End Select
    End Sub

#End Region '/URL Stuff

#Region "Authentication"
    ''' <summary>
    ''' Returned by reference through Status, so callers see later changes to the same object.
    ''' </summary>
    Private _status As New RWStatus
    Friend _cookies As New List(Of System.Net.Cookie)
    Private _isLicensed As Boolean = False
    Private _firstName As String = ""
    Private _lastName As String = ""


    Private testAssignmentThrottle As Integer = 50
    Private participantAlertThrottle As Integer = 50

    ''' <summary>
    ''' Created up front, so DisplayContent's Nothing fallback only applies if this field is later
    ''' replaced.
    ''' </summary>
    Private _sessionOptions As New SessionOptions()

    Public Shared Property Settings() As IMelveRenSettings
        Get
            Return _settings
        End Get
        Set(ByVal value As IMelveRenSettings)
            _settings = value
        End Set
    End Property

    ''' <summary>
    ''' Modifiers outside 0.5 to 3 are ignored without notice. Calls compound, because each one
    ''' scales the current shared value: a timeout of 10 becomes 15 after 1.5, then 30 after a
    ''' second call with 2.
    ''' </summary>
    Public Shared Sub ModifyResponseWareTimeout(ByVal modifier As Double)
        If modifier < 0.5 Then
            Exit Sub
        End If
        If modifier > 3 Then
            Exit Sub
        End If

        DEFAULT_TIMEOUT = DEFAULT_TIMEOUT * modifier
    End Sub

    Public ReadOnly Property Status() As RWStatus
        Get
            Return _status
        End Get
    End Property

    ''' <summary>
    ''' Reads the timestamp from the Atmosphere client, so _atmosphere must already exist.
    ''' </summary>
    Public ReadOnly Property LastAtmosphereMessage As DateTime
        Get
            Return _atmosphere.LastMessageTimeStamp
        End Get
    End Property


    ''' <summary>
    ''' Write-only. Setting Nothing returns every Call method to raising events synchronously on the
    ''' receiving thread.
    ''' </summary>
    Public WriteOnly Property SyncObject() As System.ComponentModel.ISynchronizeInvoke
        Set(ByVal value As System.ComponentModel.ISynchronizeInvoke)
            _syncObject = value
        End Set
    End Property
    'Public Properties
    Public ReadOnly Property SessionId() As String
        Get
            Return _sessionId
        End Get
    End Property

    ''' <summary>
    ''' Based only on whether a session id is held, not on the state of the transport.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return _sessionId IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsLicensed() As Boolean
        Get
            Return _isLicensed
        End Get
    End Property

    ''' <summary>
    ''' True as soon as any cookie is stored; SetURL, Authenticate and Logout all clear the list
    ''' first.
    ''' </summary>
    Public ReadOnly Property IsLoggedIn() As Boolean
        Get
            Return _cookies.Count > 0
        End Get
    End Property

    Public ReadOnly Property LicenseExpiration() As Date
        Get
            Return _licenseExpiration
        End Get
    End Property

    Public ReadOnly Property FirstName() As String
        Get
            Return _firstName
        End Get
    End Property

    Public ReadOnly Property LastName() As String
        Get
            Return _lastName
        End Get
    End Property

    Public ReadOnly Property Email() As String
        Get
            Return _email
        End Get
    End Property
    Public ReadOnly Property UserId() As String
        Get
            Return _participantId
        End Get
    End Property
    Public ReadOnly Property LastCommunication() As Date
        Get
            Return _lastCommunication
        End Get
    End Property
    Public ReadOnly Property ReservedSessions() As List(Of String)
        Get
            Return _reservedSessions
        End Get
    End Property

    Public ReadOnly Property SessionOptions() As SessionOptions
        Get
            Return _sessionOptions
        End Get
    End Property


    ''' <summary>
    ''' The text-only repository setting wins and forces True. Otherwise the session's
    ''' displayQuestion option decides, and True is the fallback.
    ''' </summary>
    Public ReadOnly Property DisplayContent() As Boolean
        Get
            If Turning.Repository.Repository.Settings.ResponseWareTextOnly Then Return True
            If _sessionOptions IsNot Nothing Then
                Return _sessionOptions.displayQuestion
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property ActiveSessions() As List(Of ActiveSessionInfo)
        Get
            Return _activeSessions
        End Get
    End Property

    ''' <summary>
    ''' True for the five SELF_PACED states; every other state, including the initial NO_SESSION,
    ''' gives False.
    ''' </summary>
    Public ReadOnly Property IsSelfPaced() As Boolean
        Get
            Select Case _currentState
                Case ResponseWareState.SELF_PACED
                    Return True
                Case ResponseWareState.SELF_PACED_ACCEPTING_LOGINS
                    Return True
                Case ResponseWareState.SELF_PACED_TEST_STARTED
                    Return True
                Case ResponseWareState.SELF_PACED_TEST_ENDED
                    Return True
                Case ResponseWareState.SELF_PACED_TEST_CLOSED
                    Return True
            End Select
            Return False
        End Get
    End Property

    Public ReadOnly Property SessionStartTime() As Date
        Get
            Return _sessionStartTime
        End Get
    End Property

    Public ReadOnly Property ParticipantCount As Integer
        Get
            ' Counts the participants reported before the session, not ActiveParticipants.
            Return SessionParticipants.Count
        End Get
    End Property

    Public ReadOnly Property TransportType As String
        Get
            ' Maps the Atmosphere transport to "ws" or "lp"; any other or unset transport gives
            ' "?".
            If _atmosphere.TransportUsed = Atmosphere.SupportedTransports.WEBSOCKETS Then
                Return "ws"
            ElseIf _atmosphere.TransportUsed = Atmosphere.SupportedTransports.LONG_POLLING Then
                Return "lp"
            Else
                Return "?"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reconnecting overrides the average. Otherwise, 0 to 100 is Strong, 101 to 400 Stable, 401 to
    ''' 1000 Weak, and higher Unstable; for example, 250 gives Stable. The average starts at 0, so
    ''' Strong is shown before any health check has run.
    ''' </summary>
    Public ReadOnly Property SignalStrength As String
        Get
            If _isReconnecting Then
                Return "Reconnecting"
            Else
                If _averageHealthCheckTime <= 100 Then
                    Return My.Resources.Localization.SignalStrength_Strong
                ElseIf _averageHealthCheckTime <= 400 Then
                    Return My.Resources.Localization.SignalStrength_Stable
                ElseIf _averageHealthCheckTime <= 1000 Then
                    Return My.Resources.Localization.SignalStrength_Weak
                End If
                Return My.Resources.Localization.SignalStrength_Unstable
            End If
        End Get
    End Property

    Public ReadOnly Property AverageResponseTime As Integer
        Get
            Return _averageHealthCheckTime
        End Get
    End Property

    'Proxy Settings
    Public Property Proxy() As System.Net.IWebProxy
        Get
            Return _proxy
        End Get
        Set(ByVal value As System.Net.IWebProxy)
            _proxy = value
        End Set
    End Property

    ReadOnly Property CurrentState() As ResponseWareState
        Get
            Return _currentState
        End Get
    End Property

    ''' <summary>
    ''' Shared, so the credentials apply to the single instance no matter when it is created.
    ''' </summary>
    Public Shared Sub SetCredentials(ByVal credentials As System.Net.NetworkCredential)
        _credentials = credentials
    End Sub

    ''' <summary>
    ''' Asks WinINet for the cookies stored for the instructor URL plus a trailing slash, including
    ''' HttpOnly ones, using a 1024-character buffer. A failed call or an empty result returns
    ''' Nothing.
    ''' </summary>
    Private Function GetGlobalCookies() As String
        Dim length As UInt32 = 1024
        Dim cookieData As New System.Text.StringBuilder(CInt(length))
        If InternetGetCookieEx(_instructorUrl & "/", Nothing, cookieData, length, INTERNET_COOKIE_HTTPONLY, IntPtr.Zero) AndAlso cookieData.Length > 0 Then
            Return cookieData.ToString()
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' An IP host or a host with no dot is returned unchanged. Otherwise the result starts at the
    ''' first dot, so "a.b.c" gives ".b.c" and "b.c" gives ".c".
    ''' </summary>
    Friend Function ExtractDomainFromURL(myUri As Uri) As String
        Dim ip As Net.IPAddress = Nothing
        If Net.IPAddress.TryParse(myUri.Host, ip) Then
            Return myUri.Host
        ElseIf Not myUri.Host.Contains(".") Then
            Return myUri.Host
        Else
            Return myUri.Host.Substring(myUri.Host.IndexOf("."))
        End If
    End Function
    ''' <summary>
    ''' The index only moves on when nothing was removed, so adjacent entries with the same name are
    ''' all removed. Names are compared case-sensitively.
    ''' </summary>
    Private Sub RemoveCookie(ByVal name As String)
        Dim x As Integer = 0
        While x < _cookies.Count
            If String.Equals(_cookies(x).Name, name) Then
                _cookies.RemoveAt(x)
            Else
                x += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Replaces any cookie with the same name, but stores only name and value. Domain, path and
    ''' expiry from the source cookie are dropped.
    ''' </summary>
    Private Sub AddDomainCookie(ByVal cookie As Cookie)
        RemoveCookie(cookie.Name)
        _cookies.Add(New Cookie(cookie.Name, cookie.Value))
    End Sub

    ''' <summary>
    ''' Updates in place only when a cookie's Domain equals the full _baseUrl string. Cookies added
    ''' by AddDomainCookie have no such domain, so they never match, and the new cookie is appended
    ''' alongside them.
    ''' </summary>
    Private Sub AddLocalCookie(ByVal cookie As Cookie)
        For Each c As Cookie In _cookies
            If c.Name = cookie.Name AndAlso c.Domain = _baseUrl Then
                c.Value = cookie.Value
                Exit Sub
            End If
        Next
        _cookies.Add(cookie)
    End Sub
    ''' <summary>
    ''' Splits a header like "a=1; b=x=y" on semicolons, then on the first equals sign only, giving
    ''' a=1 and b=x=y. A segment without an equals sign throws on pair(1); the error is logged, and
    ''' the cookies parsed before that segment are returned.
    ''' </summary>
    Private Function GetCookies() As List(Of Cookie)
        Dim globalCookies As String = GetGlobalCookies()
        If globalCookies Is Nothing Then Return New List(Of Cookie)
        Dim cookies As String() = globalCookies.Split(";"c)
        Dim cookieList As New List(Of Cookie)
        Dim instructorUri As New Uri(_instructorUrl)
        Try
            For Each c In cookies
                Dim pair As String() = Split(c, "=", 2)
                cookieList.Add(New Cookie(Trim(pair(0)), Trim(pair(1))))
            Next

        Catch ex As Exception
            RaiseErrorLogEvent("Exception: " + ex.Message, ex.StackTrace)
        End Try
        Return cookieList
    End Function

    ''' <summary>
    ''' Both cookies must be non-null, since AddDomainCookie reads their names. All earlier cookies
    ''' are discarded. The result is always success and, with no declared type, is returned as
    ''' Object.
    ''' </summary>
    Public Function Authenticate(ByVal authCookie As Cookie, ByVal identCookie As Cookie)
        _cookies.Clear()
        AddDomainCookie(authCookie)
        AddDomainCookie(identCookie)
        Return ResponseWareResult.CreateSuccess()
    End Function

    ''' <summary>
    ''' A connected session is destroyed first. If that throws a ResponseWareException, its failure
    ''' code is returned and the cookies are left in place. Any other exception clears the cookies
    ''' and reports INVALID_RESPONSE.
    ''' </summary>
    Public Function Logout() As ResponseWareResult
        Try
            If IsConnected Then DestroySession()

            _cookies.Clear()
        Catch ex As ResponseWareServer.ResponseWareException
            Return ResponseWareResult.CreateFailure(ex.FailureCode, ex)
        Catch ex As Exception
            _cookies.Clear()
            Return ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
        End Try
        Return ResponseWareResult.CreateSuccess
    End Function


#End Region 'Authentication

#Region "Private Variables"

    'Connection Vars
    Private _orphanedTime As Date = Now

    Private _sessionStartTime As Date = Now
    Private _pollingStartTime As Date = Now

    'remove a participant vars
    Friend _waitingForQueueClear As Boolean = False
    ''' <summary>
    ''' Paired with _waitingForQueueClear to count messages while waiting for the outgoing queue to
    ''' empty.
    ''' </summary>
    Private _waitingForQueueClear_MessageCount As Integer = 0

    ' Health check
    Private _lastHeartBeat As Date = Now
    Private _inPresentationMode As Boolean = False
    Private _inSelfPacedMode As Boolean = False

    'Bundle Vars
    'This is to do the event bundling
    Private _oldBundleIds As New SortedList(Of String, Integer)
    ''' <summary>
    ''' Holds events collected for bundling; _oldBundleIds above maps bundle ids to integers in
    ''' sorted key order.
    ''' </summary>
    Private _bundleMessages As New Queue(Of TurningCommEvent)

    'JSON converters and stuff
    Friend _jsonDateConverter As JsonConverter = New Newtonsoft.Json.Converters.IsoDateTimeConverter() 'Make dates just right
    Friend _jsonSettings As New JsonSerializerSettings 'Settings so that I can use defaults too

    ' Participant Lookups for Events (BlackBox and Names are used to tell device #)
    Public ActiveParticipants As New SortedList(Of String, String)
    ''' <summary>
    ''' Keyed by string, so lookups and enumeration follow sorted key order.
    ''' </summary>
    Friend SessionParticipants As New SortedList(Of String, ParticipantConnectedMessage) 'as provided in PRE_SESSION
    Friend JoinAwaitingConnect As New SortedList(Of String, ParticipantEventMessage) 'as provided during a live session

    'Health check bleh
    Private _averageHealthCheckTime As Integer = 0

    ''' <summary>
    ''' Outgoing messages are kept in two FIFO queues by priority.
    ''' </summary>
    Private _criticalMessageQueue As New Queue(Of TurningCommMessage)
    Private _nonCriticalMessageQueue As New Queue(Of TurningCommMessage)

    'Alerts for control structures
    Private _participantAlerts As New Queue(Of ParticipantAlertMessage.ParticipantAlert)
    Private _runningHealthCheck As Boolean = False
    Private _runningRefreshWorker As Boolean = False

    ''' <summary>
    ''' WithEvents lets handlers for the worker's events be wired with Handles clauses elsewhere in
    ''' the class.
    ''' </summary>
    Private WithEvents _messageWorker As New BackgroundWorker

    ''' <summary>
    ''' One slot, so only one holder at a time. Releasing it more often than it was acquired throws
    ''' SemaphoreFullException.
    ''' </summary>
    Private _atmosphereSemaphore As New Threading.Semaphore(1, 1)

    ''' <summary>
    ''' Starts at NO_SESSION, so IsSelfPaced is False until the state changes.
    ''' </summary>
    Private _currentState As ResponseWareState = ResponseWareState.NO_SESSION

    Private _syncObject As System.ComponentModel.ISynchronizeInvoke

#End Region 'Private Variables

#Region "Delegates"
    'Delegates for async-invoke of logging events and such
    'Interaction Events
    Private _RaiseResponseReceived As New RaiseResponseReceivedDelegate(AddressOf RaiseResponseReceived)
    ''' <summary>
    ''' Each delegate is bound to this instance's Raise method when the field is initialized and is
    ''' what the Call methods pass to BeginInvoke.
    ''' </summary>
    Private _RaisePointResponseReceived As New RaisePointResponseReceivedDelegate(AddressOf RaisePointResponseReceived)
    Private _RaiseClearResponseReceived As New RaiseClearResponseReceivedDelegate(AddressOf RaiseClearResponseReceived)
    Private _RaisePublicChatReceived As New RaisePublicChatReceivedDelegate(AddressOf RaisePublicChatReceived)
    Private _RaisePrivateChatReceived As New RaisePrivateChatReceivedDelegate(AddressOf RaisePrivateChatReceived)
    Private _RaiseParticipantEventReceived As New RaiseParticipantEventReceivedDelegate(AddressOf RaiseParticipantEventReceived)
    Private _RaiseUserInfoReceived As New RaiseUserInfoReceivedDelegate(AddressOf RaiseUserInfoReceived)
    Private _RaiseFailedMessageSend As New RaiseFailedMessageSendDelegate(AddressOf RaiseFailedMessageSend)

#End Region 'Delegates

#End Region 'Internals


#Region "Private Variables"
    ''' <summary>
    ''' A multiplier that defaults to 1 and can be changed by callers.
    ''' </summary>
    Public Property ReconnectDelayFactor As Double = 1
    Private _isReconnecting As Boolean = False
    Friend _testState As ResponseWareSelfPaced.TestStatus = ResponseWareSelfPaced.TestStatus.None
    ''' <summary>
    ''' Both lookups are string-to-string SortedLists keyed by the generic question id.
    ''' </summary>
    Private _testLookup As New SortedList(Of String, String) 'converts the generic question ID back into the intenral question ID
    Private _questionLookup As New SortedList(Of String, String) 'converts the generic question ID back into the intenral question ID
    Private _testUUID As String = ""
    ''' <summary>
    ''' Starts as Inprogress before any upload result is known.
    ''' </summary>
    Private _testsUpload As ResponseWareSelfPaced.TestUploadStatus = ResponseWareSelfPaced.TestUploadStatus.Inprogress
    Private _rejectedQuestions As New List(Of String) ' this will be populated if we have rejected questions in presession

    Private _totalContentSize As Integer = 0

    Private _tests As New List(Of RWTestDefinition)
    Private _contentLookup As New SortedList(Of String, Content)
    Private _contentQueue As New Queue(Of Content)

    'Lets break our content into blocks and send them to ResponseWare beefy

    Private _contentCount As Integer = 0 ' this is for the 1 of 10 loading dialog on ActivityTab.vb

    ''' <summary>
    ''' Delegates for the test and parameter events, used with the same BeginInvoke marshalling as
    ''' the interaction events above.
    ''' </summary>
    Private _RaiseParameterResponse As New RaiseParameterResponseDelegate(AddressOf RaiseParameterResponse)
    Private _RaiseTestResponseReceived As New RaiseTestResponseReceivedDelegate(AddressOf RaiseTestResponseReceived)
    Private _RaiseTestResponseCleared As New RaiseTestResponseClearedDelegate(AddressOf RaiseTestResponseCleared)
    Private _RaiseTestSubmitted As New RaiseTestSubmittedDelegate(AddressOf RaiseTestSubmitted)

    Private _testReverseLookup As New SortedList(Of String, String)


#End Region

End Class
