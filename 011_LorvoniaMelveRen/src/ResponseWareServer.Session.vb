' The session, polling, display and messaging calls of the ResponseWare server, and its health-check and token-refresh workers.
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json

Partial Public Class ResponseWareServer
    Implements ResponseWareSelfPaced

    ''' <summary>
    ''' At 3000 ms a check, three failed checks in a row end the check about nine seconds after the
    ''' last success, plus the time the requests themselves take.
    ''' </summary>
    Private Const HEALTH_CHECK_INTERVAL As Integer = 3000     'ms between two health checks
    Private Const HEALTH_CHECK_FAILURES As Integer = 3        'time-outs in a row that end the check with AuthenticationTimeout
    ''' <summary>
    ''' The refresh worker waits this long before its first refresh, and waits it again after each
    ''' attempt, whether the attempt worked or failed.
    ''' </summary>
    Private Const REFRESH_INTERVAL As Integer = 300000         'ms between two token refreshes

#Region "Session API"

    ''' <summary>
    ''' Sends a POST with the request as JSON, or with no body when request is Nothing. It parses
    ''' the reply into T only when the answer body is non-empty, so an empty answer still counts as
    ''' success and leaves reply as the caller set it. Callers therefore check reply for Nothing
    ''' after a success. A ResponseWareException keeps its own failure code; any other exception,
    ''' including a JSON parse error, becomes INVALID_RESPONSE.
    ''' </summary>
    Private Function CallServer(Of T)(uri As String, request As Object, ByRef reply As T) As ResponseWareResult
        Try
            Dim body As String = If(request Is Nothing, Nothing, JsonConvert.SerializeObject(request))
            body = ResponseWareRequest(uri, "POST", body)
            If Not String.IsNullOrEmpty(body) Then reply = JsonConvert.DeserializeObject(Of T)(body)
        Catch ex As ResponseWareException
            Return ResponseWareResult.CreateFailure(ex.FailureCode, ex)
        Catch ex As Exception
            Return ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
        End Try
        Return ResponseWareResult.CreateSuccess()
    End Function

    Friend Shared Function GetSecret() As String
        Using sha As SHA256 = SHA256.Create()
            ' SHA-256 of the UTF-8 bytes of APPLICATION_KEY, as hex text from ToHex, so the result
            ' depends only on that constant.
            Return GetInstance().ToHex(sha.ComputeHash(Encoding.UTF8.GetBytes(APPLICATION_KEY)))
        End Using
    End Function

    Public Function GetReservedSessions() As ResponseWareResult
        Dim reply As GetReservedSessionsResponse = Nothing
        Dim result As ResponseWareResult = CallServer(MethodUris.GetReservedSessions, Nothing, reply)
        ' After any success the cached list is non-null: an empty body or a missing ids field
        ' gives an empty list. A failed call leaves the previous list in place.
        If result.Success Then _reservedSessions = If(reply?.ids, New List(Of String))
        Return result
    End Function

    Public Function CreateReservedSession(id As String) As ResponseWareResult
        Return CallServer(Of Object)(MethodUris.CreateReservedSession, New GenericSessionRequest With {.id = id}, Nothing)
    End Function

    Public Function DeleteReservedSession(id As String) As ResponseWareResult
        Return CallServer(Of Object)(MethodUris.DeleteReservedSession, New GenericSessionRequest With {.id = id}, Nothing)
    End Function

    Public Function GetLicenseInformation() As ResponseWareResult
        Dim reply As GetLicenseInformationResponse = Nothing
        Dim result As ResponseWareResult = CallServer(MethodUris.GetLicenseInformation, Nothing, reply)
        If result.Success AndAlso reply IsNot Nothing Then
            ' Licensed only when the type matches CONCURRENT_LICENSE exactly; any other type,
            ' including none, clears the flag.
            _isLicensed = (reply.type = CONCURRENT_LICENSE)
            _licenseExpiration = reply.expiration
        End If
        Return result
    End Function

    Public Function GetParticipantInformation() As ResponseWareResult
        Dim reply As ParticipantInfo = Nothing
        Dim result As ResponseWareResult = CallServer(MethodUris.GetParticipantInformation, Nothing, reply)
        If result.Success AndAlso reply IsNot Nothing Then
            _firstName = reply.firstName
            _lastName = reply.lastName
            _email = reply.email
            _participantId = reply.userId
        End If
        Return result
    End Function

    Public Function GetSessionOptions() As ResponseWareResult
        ' Shares ReadSessionOptions with DefaultSessionOptions, so both replace the cached options
        ' on success.
        Return ReadSessionOptions(MethodUris.GetSessionOptions)
    End Function

    Public Function DefaultSessionOptions() As ResponseWareResult
        ' The server's defaults overwrite the cached options just as a normal read does.
        Return ReadSessionOptions(MethodUris.DefaultSessionOptions)
    End Function

    Private Function ReadSessionOptions(uri As String) As ResponseWareResult
        Dim reply As SessionOptions = Nothing
        Dim result As ResponseWareResult = CallServer(uri, Nothing, reply)
        If result.Success AndAlso reply IsNot Nothing Then _sessionOptions = reply
        Return result
    End Function

    Public Function UpdateSessionOptions(options As SessionOptions) As ResponseWareResult
        Dim result As ResponseWareResult = CallServer(Of Object)(MethodUris.UpdateSessionOptions, options, Nothing)
        ' The cache holds the caller's object itself, and only after the server accepted it.
        If result.Success Then _sessionOptions = options
        Return result
    End Function

    Public Function GetActiveSessions() As ResponseWareResult
        Dim reply As GetActiveSessionsResponse = Nothing
        Dim result As ResponseWareResult = CallServer(MethodUris.GetActiveSessions, Nothing, reply)
        ' As with reserved sessions, a success with no sessions field gives an empty list.
        ' ReconnectSession later searches this list.
        If result.Success Then _activeSessions = If(reply?.sessions, New List(Of ActiveSessionInfo))
        Return result
    End Function

    Public Function GenerateSession(id As String) As ResponseWareResult
        Dim reply As GenerateSessionResponse = Nothing
        Dim request As New GenerateSessionRequest With {.id = id, .message = My.Resources.Localization.ResponseWare_WaitingRoomMessage}
        Dim result As ResponseWareResult = CallServer(MethodUris.GenerateSession, request, reply)
        ' An empty answer is turned into an INVALID_RESPONSE failure, because OpenSession needs a
        ' URL. Otherwise the session opens with the id and socket URL the server returned, not the
        ' id that was asked for.
        If result.Success Then result = If(reply Is Nothing, ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, Nothing), OpenSession(reply.id, reply.webSocketUrl))
        Return result
    End Function

    Public Function ReconnectSession(id As String, webSocketUrl As String) As ResponseWareResult
        Dim session As ActiveSessionInfo = Nothing
        If _activeSessions IsNot Nothing Then session = _activeSessions.Find(Function(s) s.id = id)
        ' A session missing from the last GetActiveSessions list, or not in a recoverable
        ' self-paced state, is opened afresh; this clears its participants and connects the
        ' channel again.
        If session Is Nothing OrElse Not session.IsSelfPacedRecoverableState Then Return OpenSession(id, webSocketUrl)
        _webSocketUrl = webSocketUrl
        ' This path keeps the current session id and participant tables and does not start the
        ' message worker; the refresh worker starts only if the reclaim succeeds.
        Dim result As ResponseWareResult = TryReclaimSelfPacedSession(id, session.currentState)
        If result.Success Then StartRefreshWorker()
        Return result
    End Function

    Private Function OpenSession(id As String, webSocketUrl As String) As ResponseWareResult
        ' State is set before connecting. If Connect fails, the id and state are put back, but the
        ' URL and start time keep the new values.
        _sessionId = id
        _webSocketUrl = webSocketUrl
        _sessionStartTime = Now
        _currentState = ResponseWareState.WAITING
        ' The tables are cleared before the channel opens, so participants of an earlier session
        ' never mix with joins on the new one.
        ActiveParticipants.Clear()
        SessionParticipants.Clear()
        JoinAwaitingConnect.Clear()
        ' A single Atmosphere is kept and reused for later sessions.
        If _atmosphere Is Nothing Then _atmosphere = New Atmosphere
        If Not _atmosphere.Connect(New Uri(_webSocketUrl), _cookies) Then
            _sessionId = Nothing
            _currentState = ResponseWareState.NO_SESSION
            Return ResponseWareResult.CreateFailure(ErrorCodes.UNKNOWN_ERROR, Nothing)
        End If
        _orphanedId = Nothing
        ' The message worker may still be running from an earlier session; it is started only when
        ' idle, so one worker serves all sessions.
        If Not _messageWorker.IsBusy Then _messageWorker.RunWorkerAsync()
        StartRefreshWorker()
        ' Loads participants who joined before the channel was up. This runs before SessionStarted
        ' is raised, so handlers see them.
        RefreshParticipants()
        RaiseEvent SessionStarted()
        Return ResponseWareResult.CreateSuccess()
    End Function

    ' Closes the channel and ends the session on the server; the local session is dropped even when the server call fails.
    Public Function DestroySession() As ResponseWareResult
        ' The channel is closed before the server call, so it is closed even when that call fails.
        If _atmosphere IsNot Nothing Then _atmosphere.Disconnect()
        Dim result As ResponseWareResult = CallServer(Of Object)(MethodUris.DestorySession, New GenericSessionRequest With {.id = _sessionId}, Nothing)
        _sessionId = Nothing
        _webSocketUrl = Nothing
        _currentState = ResponseWareState.NO_SESSION
        ' Makes the refresh loop end within about 100 ms. The health check is not stopped here but
        ' ends by itself once IsConnected turns false.
        _runningRefreshWorker = False
        ActiveParticipants.Clear()
        SessionParticipants.Clear()
        JoinAwaitingConnect.Clear()
        RaiseEvent SessionEnded()
        Return result
    End Function

    Public Sub AbortConnection()
        If _atmosphere IsNot Nothing Then _atmosphere.Abort()
    End Sub

    Private Sub RefreshParticipants()
        Dim reply As GetParticipantsResponse = Nothing
        ' A failed or empty answer changes nothing and is not reported.
        If CallServer(MethodUris.GetParticipants, New GenericSessionRequest With {.id = _sessionId}, reply).Success AndAlso reply?.participants IsNot Nothing Then
            For Each participant In reply.participants
                ' Keyed by deviceId, so a device already known keeps its first entry.
                ' ActiveParticipants maps each deviceId to itself.
                If Not SessionParticipants.ContainsKey(participant.deviceId) Then SessionParticipants.Add(participant.deviceId, participant)
                If Not ActiveParticipants.ContainsKey(participant.deviceId) Then ActiveParticipants.Add(participant.deviceId, participant.deviceId)
            Next
        End If
    End Sub

#End Region

#Region "Polling and display"

    Public Sub StartPolling(question As RWBaseQuestion)
        ' The poll time is recorded before the message is queued, so it marks when polling was
        ' asked for, not when it was sent.
        _pollingStartTime = Now
        _currentState = ResponseWareState.PRESENTATION_POLLING_OPEN
        AddCriticalMessage(New StartQuestionPollingMessage(_sessionId, question))
    End Sub

    ''' <summary>Shows a slide (an image uploaded to the content server) on the participants' view; EndPolling(True) ends it.</summary>
    Public Sub ShowSlide(slide As RWBaseSlide)
        _currentState = ResponseWareState.PRESENTATION_POLLING_OPEN
        AddCriticalMessage(New ShowSlideMessage(_sessionId, slide))
    End Sub

    Public Sub EndPolling(clearDisplay As Boolean)
        If clearDisplay Then
            ' Clearing the display moves the state to PRESENTATION_POLLING_CLOSED with no text.
            ' Without clearing, the state becomes PRESENTATION_REVIEW and only polling is closed.
            Me.ClearDisplay(Nothing)
        Else
            _currentState = ResponseWareState.PRESENTATION_REVIEW
            AddCriticalMessage(New ClosePollingMessage(_sessionId))
        End If
    End Sub

    Public Sub ShowCorrectAnswer(correctAnswerInfo As RWCorrectAnswerInfo)
        Dim message As ShowCorrectAnswerMessage = ShowCorrectAnswerMessage.Create(_sessionId, correctAnswerInfo)
        ' Create may give Nothing; then nothing is sent and the state is unchanged.
        If message IsNot Nothing Then AddCriticalMessage(message)
    End Sub

    Public Sub ShowResults(results As RWResults)
        Dim message As New ShowResultsMessage(_sessionId)
        For Each value As RWChartDataValue In results.Values
            Dim chartValue As New ShowResultsMessage.ChartDataValue With {.color = value.Color, .label = value.Label}
            ' Each value carries either a percent or a count, never both; the other field keeps
            ' its default.
            If value.PercentBased Then chartValue.percent = value.Percent Else chartValue.count = value.Count
            message.values.Add(chartValue)
        Next
        AddCriticalMessage(message)
    End Sub

    Public Sub ResetSession(text As String)
        _currentState = ResponseWareState.WAITING
        AddCriticalMessage(New ResetSessionMessage(_sessionId, text))
    End Sub

    Public Sub ClearDisplay(text As String)
        _currentState = ResponseWareState.PRESENTATION_POLLING_CLOSED
        AddCriticalMessage(New PresentationModeMessage(_sessionId, text))
    End Sub

    ' Without a session there is no display to change (a message queued then would go out, without its session, once
    ' one starts, and its failure would end that session).
    Public Sub EnteredPresentationMode(text As String)
        _inPresentationMode = True
        ' The flag is set even without a connection, but the display message is sent only when
        ' connected.
        If IsConnected Then ClearDisplay(text)
    End Sub

    Public Sub EnteredWaitingState(text As String)
        _inPresentationMode = False
        ' Unlike presentation mode, the state changes to WAITING even when not connected.
        _currentState = ResponseWareState.WAITING
        If IsConnected Then AddCriticalMessage(New WaitingStateMessage(_sessionId, text))
    End Sub

#End Region

#Region "Messaging"

    Public Sub SendChat(destination As String, message As String)
        ' A Nothing destination sends the chat to the whole session; otherwise it goes to the one
        ' participant named. Chats use the ordinary queue, not the critical one.
        If destination Is Nothing Then
            AddMessageQueue(New SessionChatMessage(_sessionId, message))
        Else
            AddMessageQueue(New ParticipantChatMessage(_sessionId, destination, message))
        End If
    End Sub

    Public Sub SendSessionAlert(message As String) Implements ResponseWareSelfPaced.SendSessionAlert
        AddMessageQueue(New SessionAlertMessage(_sessionId, message))
    End Sub

    Public Sub SendParticipantAlert(deviceId As String, message As String) Implements ResponseWareSelfPaced.SendParticipantAlert
        ' Participant alerts go on their own queue rather than being sent from here.
        _participantAlerts.Enqueue(New ParticipantAlertMessage.ParticipantAlert(deviceId, message))
    End Sub

#End Region

#Region "Health check and token refresh"

    Public Sub StartHealthCheck()
        _runningHealthCheck = True
        ' If a worker is still busy, for example stopped but not yet out of its wait, setting the
        ' flag again lets it keep running, so no second worker starts.
        If _healthWorker Is Nothing OrElse Not _healthWorker.IsBusy Then
            ' A new run's average starts from its own first check (it read the last run's until then).
            _averageHealthCheckTime = 0
            _healthWorker = New BackgroundWorker
            _healthWorker.RunWorkerAsync()
        End If
    End Sub

    Public Sub StopHealthCheck()
        _runningHealthCheck = False
    End Sub

    Private Sub HealthWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles _healthWorker.DoWork
        Dim checks As Integer = 0
        Dim failures As Integer = 0
        ' The loop ends when the check is stopped or the connection is gone, so it never runs
        ' without a session.
        While _runningHealthCheck AndAlso IsConnected
            Dim start As Date = Now
            Try
                ResponseWareRequest(MethodUris.HealthCheck, "GET", Nothing)
                failures = 0
                ' Each successful check doubles both throttles up to a cap of 50, for example 4,
                ' 8, 16, 32, 50.
                testAssignmentThrottle = Math.Min(50, testAssignmentThrottle * 2)
                participantAlertThrottle = Math.Min(50, participantAlertThrottle * 2)
            Catch ex As ResponseWareException
                ' Only time-outs and unauthorized answers count toward the limit. Other failure
                ' codes neither count nor reset the run.
                If ex.FailureCode = ErrorCodes.TIME_OUT OrElse ex.FailureCode = ErrorCodes.UNAUTHORIZED Then failures += 1
            End Try
            ' The average weighs in at most the last five checks.
            checks = Math.Min(checks + 1, 5)
            ' Running mean with weight 1/checks. Starting at 0, a 200 ms check gives 0 + (200 −
            ' 0)/1 = 200, and a following 100 ms check gives 200 + (100 − 200)/2 = 150. After five
            ' checks, each new check moves the average by a fifth of its difference.
            _averageHealthCheckTime += CInt(((Now - start).TotalMilliseconds - _averageHealthCheckTime) / checks)
            If failures >= HEALTH_CHECK_FAILURES Then
                _runningHealthCheck = False
                RaiseEvent AuthenticationTimeout()
            End If
            Dim waitUntil As Date = Now.AddMilliseconds(HEALTH_CHECK_INTERVAL)
            ' The wait is cut into 100 ms sleeps so that StopHealthCheck takes effect within about
            ' 100 ms instead of three seconds.
            While _runningHealthCheck AndAlso Now < waitUntil
                Thread.Sleep(100)
            End While
        End While
    End Sub

    Private Sub StartRefreshWorker()
        _runningRefreshWorker = True
        ' Same reuse rule as the health check: a busy worker is kept, and the flag alone lets it
        ' continue.
        If _refreshWorker Is Nothing OrElse Not _refreshWorker.IsBusy Then
            _refreshWorker = New BackgroundWorker
            _refreshWorker.RunWorkerAsync()
        End If
    End Sub

    Private Sub RefreshWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles _refreshWorker.DoWork
        Dim nextRefresh As Date = Now.AddMilliseconds(REFRESH_INTERVAL)
        ' Polling every 100 ms lets DestroySession or a lost connection end the loop almost at
        ' once, even with minutes to go before the next refresh.
        While _runningRefreshWorker AndAlso IsConnected
            If Now >= nextRefresh Then
                Try
                    ResponseWareRequest(MethodUris.RefreshToken, "POST", Nothing)
                Catch ex As ResponseWareException
                    ' A failed refresh is only logged. The session goes on, and the next attempt
                    ' comes a full interval later.
                    RaiseErrorLogEvent("Token refresh failed", ex.FailureCode.ToString())
                End Try
                nextRefresh = Now.AddMilliseconds(REFRESH_INTERVAL)
            End If
            Thread.Sleep(100)
        End While
    End Sub

#End Region

End Class
