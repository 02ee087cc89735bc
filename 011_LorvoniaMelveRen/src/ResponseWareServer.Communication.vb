' Sends the client's HTTP calls to the ResponseWare service and takes in the live message stream
' from its Atmosphere socket connection. ResponseWareRequest builds each request, compresses the
' body, retries on 502 responses and turns failed responses into ResponseWareException. Socket
' messages arrive in bundles: an ACK gives a bundle id and message count, the messages queue until
' the count is reached, and then each one is passed to HandleResponseWareMessage, which routes it
' to a typed handler. When the socket drops, a background worker retries the connection. If that
' fails, it clears the session state shared with the rest of the partial class.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.IO.Compression
Imports System.Text
Imports Newtonsoft.Json
Imports Repository
Imports Microsoft.Win32
Imports System.Threading

Partial Public Class ResponseWareServer
    Implements ResponseWareSelfPaced


#Region " Private HTTP Attributes and Methods "


    ''' <summary>
    ''' Chooses plain or gzip reading by the response's Content-Encoding header, compared without
    ''' regard to case, and returns the whole body as one string.
    ''' </summary>
    Private Function ReadResponseStream(webResponse As WebResponse) As String
        Dim responseString As String

        If String.Compare(webResponse.Headers("Content-Encoding"), "gzip", True) = 0 Then
            Dim gzipStream As New GZipStream(webResponse.GetResponseStream, CompressionMode.Decompress)
            responseString = New StreamReader(gzipStream).ReadToEnd()
            gzipStream.Close()
            webResponse.GetResponseStream.Close()
        Else
            responseString = New StreamReader(webResponse.GetResponseStream).ReadToEnd()
            webResponse.GetResponseStream.Close()
        End If

        Return responseString
    End Function

    ''' <summary>
    ''' Compresses the UTF-8 body only when the caller has already put a Content-Encoding gzip
    ''' header on the request. ResponseWareRequest adds that header for any non-empty body, so the
    ''' header and the bytes on the wire always agree.
    ''' </summary>
    Private Sub WriteRequestStream(webRequest As WebRequest, body As String)
        Dim requestData() As Byte

        If webRequest.Headers("Content-Encoding") = "gzip" Then
            requestData = Encoding.UTF8.GetBytes(body)
            Dim gzipStream As New GZipStream(webRequest.GetRequestStream, CompressionMode.Compress)
            gzipStream.Write(requestData, 0, requestData.Length)
            gzipStream.Close()
            webRequest.GetRequestStream.Close()
        Else
            Dim requestStream As Stream = webRequest.GetRequestStream
            requestData = Encoding.UTF8.GetBytes(body)
            requestStream.Write(requestData, 0, requestData.Length)
            requestStream.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sends one API call and returns the response body text, or throws a ResponseWareException.
    ''' Only a 502 Bad Gateway starts another pass of the loop. Every other outcome ends it after
    ''' one attempt, and a stored exception is thrown once the loop is done.
    ''' </summary>
    Private Function ResponseWareRequest(uri As String, method As String, body As String) As String
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim resultStatus As RWStatus.MessageStatus = Nothing
        Dim resultException As ResponseWareException = Nothing

        Dim retries As Integer = 0
        Dim sendAgain As Boolean = True 'Between 502 errors, force send again
        ' The body parameter is overwritten with response text later on, so the outgoing payload
        ' is kept here and each retry resends the same data.
        Dim resultBody As String = body
        Dim startTime As Date = Now
        ' The loop allows at most five attempts, because retries counts 502s from zero. It also
        ' stops starting new attempts once 30 seconds have passed since the first one.
        While ((sendAgain) AndAlso (retries < 5) AndAlso ((Now - startTime).TotalMilliseconds < 30000))
            sendAgain = False
            resultException = Nothing
            Try
                ' The base URL depends on the endpoint: RefreshToken goes to the polling host,
                ' HealthCheck to the base host, and every other call to the instructor host.
                If uri = MethodUris.RefreshToken Then
                    request = DirectCast(WebRequest.Create(_pollingUrl & uri), HttpWebRequest)
                ElseIf uri = MethodUris.HealthCheck Then
                    request = DirectCast(WebRequest.Create(_baseUrl & uri), HttpWebRequest)
                Else
                    request = DirectCast(WebRequest.Create(_instructorUrl & uri), HttpWebRequest)
                End If

                request.Timeout = DEFAULT_TIMEOUT
                request.Method = method
                request.Proxy = _proxy
                request.UseDefaultCredentials = True
                request.ContentType = "application/json"
                request.Accept = "application/json"
                request.Headers.Add("Accept-Encoding", "gzip")
                request.Headers.Add("Api-Version", API_VERSION)
                request.Headers.Add("Application-Id", APPLICATION_KEY)
                request.Headers.Add("Application-Secret", GetSecret)
                ' A body of Nothing or an empty string gets no gzip header, so WriteRequestStream
                ' writes it uncompressed.
                If Not String.IsNullOrEmpty(resultBody) Then
                    request.Headers.Add("Content-Encoding", "gzip")
                End If

                ' Each stored session cookie is copied into the request's container under the base
                ' URL. The cookie's domain comes from the host of the actual request URI.
                If _cookies IsNot Nothing Then
                    If request.CookieContainer Is Nothing Then request.CookieContainer = New CookieContainer
                    For Each sessionCookie In _cookies
                        request.CookieContainer.Add(New Uri(_baseUrl & "/"), New Cookie(sessionCookie.Name, sessionCookie.Value, "/", ExtractDomainFromURL(request.RequestUri)))
                    Next
                End If

                ' A body of Nothing sends nothing and sets ContentLength to 0. Any other body,
                ' including an empty one, is written through WriteRequestStream.
                If resultBody IsNot Nothing Then WriteRequestStream(request, resultBody) Else request.ContentLength = 0

                Try
                    ' SendingMessage returns the status record whose StartTime later gives the
                    ' round-trip time passed to AddHTTPResponse.
                    resultStatus = _status.SendingMessage(uri)
                    response = DirectCast(request.GetResponse, HttpWebResponse)
                Catch wex As WebException
                    ' For HTTP error codes the WebException carries the response, so the
                    ' status-code checks below still run. For timeouts and transport failures the
                    ' response is Nothing, which leads to TIME_OUT or UNKNOWN_ERROR.
                    response = DirectCast(wex.Response, HttpWebResponse)
                    RaiseErrorLogEvent(wex.Message, wex.StackTrace)
                    request.Abort()
                    If wex.Status = WebExceptionStatus.Timeout Then
                        resultException = New ResponseWareException(ErrorCodes.TIME_OUT, Nothing)
                    End If
                End Try

                If response Is Nothing Then
                    'Make sure there is a failure if response is Nothing
                    If resultException Is Nothing Then resultException = New ResponseWareException(ErrorCodes.UNKNOWN_ERROR, Nothing)
                ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
                    'Don't throw error for bad request as it is managed and fed back to ResponseWare for correction
                    body = ReadResponseStream(response)
                    ' A 400 body is parsed as a TurningCommEvent with the same converters used for
                    ' socket messages, and GetErrorResult builds the exception from it.
                    Dim errorEvent As TurningCommEvent = JsonConvert.DeserializeObject(Of TurningCommEvent)(body, _responsewareJsonConverter, _jsonDateConverter)
                    resultException = ResponseWareException.GetErrorResult(errorEvent)
                ElseIf (response.StatusCode < HttpStatusCode.OK) Or (response.StatusCode >= HttpStatusCode.MultipleChoices) Then
                    'Define the exception to throw based upon the status of the response
                    Select Case (response.StatusCode)
                        ' Only non-2xx codes reach this switch. For example, 405 becomes
                        ' BAD_REQUEST, 502 becomes BAD_GATEWAY (the one code that is retried), and
                        ' an unlisted code such as 404 becomes UNKNOWN_ERROR.
                        Case HttpStatusCode.MethodNotAllowed
                            resultException = New ResponseWareException(ErrorCodes.BAD_REQUEST, Nothing)
                        Case HttpStatusCode.Unauthorized
                            resultException = New ResponseWareException(ErrorCodes.UNAUTHORIZED, Nothing)
                        Case HttpStatusCode.InternalServerError
                            resultException = New ResponseWareException(ErrorCodes.INTERNAL_ERROR, Nothing)
                        Case HttpStatusCode.ProxyAuthenticationRequired
                            resultException = New ResponseWareException(ErrorCodes.PROXY_AUTHENTICATION_FAILED, Nothing)
                        Case HttpStatusCode.HttpVersionNotSupported
                            resultException = New ResponseWareException(ErrorCodes.INVALID_API, Nothing)
                        Case HttpStatusCode.BadGateway
                            resultException = New ResponseWareException(ErrorCodes.BAD_GATEWAY, Nothing)
                        Case Else
                            resultException = New ResponseWareException(ErrorCodes.UNKNOWN_ERROR, Nothing)
                    End Select
                End If

                ' With no exception, the status was 2xx. The round-trip time is recorded, the body
                ' is read as the return value, and any cookies the server set are stored through
                ' AddLocalCookie for later requests.
                If resultException Is Nothing Then
                    If resultStatus IsNot Nothing Then
                        resultStatus.Success = True
                        resultStatus.EndTime = Now
                        _status.AddHTTPResponse((resultStatus.EndTime - resultStatus.StartTime).TotalMilliseconds)
                    End If
                    body = ReadResponseStream(response)
                    If response.Cookies.Count > 0 Then
                        For Each responseCookie As Cookie In response.Cookies
                            AddLocalCookie(responseCookie)
                        Next
                    End If
                Else
                    'If the Exception is BAD_GATEWAY then resend the message a max of 5 times
                    If resultException.FailureCode = ErrorCodes.BAD_GATEWAY Then
                        ' Setting sendAgain keeps the loop going, and resultException stays set.
                        ' If the retry or time limit is reached, the last BAD_GATEWAY is the one
                        ' thrown.
                        sendAgain = True
                        retries += 1
                        _status.Log502(resultStatus)
                    Else
                        resultStatus.Success = False
                        resultStatus.EndTime = Now
                        _status.AddHTTPResponse((resultStatus.EndTime - resultStatus.StartTime).TotalMilliseconds)
                        ' The body is cleared so that no error text is returned. The stored
                        ' exception is thrown after the loop anyway.
                        body = ""
                    End If
                End If
                ' The response is closed so its connection goes back to the pool.
                If response IsNot Nothing Then response.Close()

            Catch wex As WebException
                'Force a time-out status on the transmission error, otherwise return Unknown Error
                Select Case wex.Status
                    ' These are failures raised outside the inner try, for example while writing
                    ' the request body or reading the response. They map to an error code, and
                    ' sendAgain stays False, so they are never retried.
                    Case WebExceptionStatus.NameResolutionFailure
                        resultException = New ResponseWareException(ErrorCodes.NAME_RESOLUTION_FAILED, Nothing)
                    Case WebExceptionStatus.ProxyNameResolutionFailure
                        resultException = New ResponseWareException(ErrorCodes.PROXY_RESOLUTION_FAILED, Nothing)
                    Case WebExceptionStatus.Timeout : resultException = New ResponseWareException(ErrorCodes.TIME_OUT, Nothing)
                    Case Else
                        resultException = New ResponseWareException(ErrorCodes.UNKNOWN_ERROR, Nothing)
                End Select
            Catch ex As Exception
                ' Any non-web exception ends the call at once, without retrying and without the
                ' error mapping above.
                Throw New ResponseWareException(ErrorCodes.UNKNOWN_ERROR, Url)
            End Try
        End While

        ' The URL is attached only here, just before throwing, so every path that stored an
        ' exception reports it the same way.
        If resultException IsNot Nothing Then
            resultException._url = Url
            Throw resultException
        End If

        ' The last-communication time moves forward only when a request succeeds.
        _lastCommunication = Now
        Return body
    End Function

    ''' <summary>
    ''' Writes each byte as two hex digits and lowercases the whole string. For example, bytes 0x0A
    ''' and 0xFF give "0aff".
    ''' </summary>
    Private Function ToHex(Data As Byte()) As String
        Return LCase(String.Join(String.Empty, Array.ConvertAll(Data, Function(b) b.ToString("X2"))))
    End Function


#End Region

#Region " ResponseWare Atmosphere Events "

#Region " JsonConverter Events "

    ''' <summary>
    ''' Passes the JSON converter's own error log events on to this class's ErrorLogEvent listeners.
    ''' </summary>
    Private Sub JsonConverterErrorLog(message As String, body As String) Handles _responsewareJsonConverter.ErrorLogEvent
        RaiseEvent ErrorLogEvent(message, body)
    End Sub

#End Region

#Region " ResponseWareAtmosphere Disconnect and Reconnect "

    'Reconnect to Atmosphere after 15 seconds
    Public WithEvents reconnectWorker As BackgroundWorker
    ''' <summary>
    ''' Runs on a background thread started by AtmosphereLostConnection. It first waits 15 seconds
    ''' in 100 ms steps, then makes rounds of reconnect attempts for as long as the socket object
    ''' exists and IsConnected reports true.
    ''' </summary>
    Private Sub reconnectWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles reconnectWorker.DoWork
        Dim waitUntil As Date = Now.AddSeconds(15)
        While waitUntil > Now
            Thread.Sleep(100)
        End While
        RaiseLogEvent("Reconnecting : Connection Status", JsonConvert.SerializeObject(_status))

        ' Each pass of this loop is one reconnect round. The loop exits early on success. After a
        ' failed round that leaves the session in place, the loop condition is checked again.
        While _atmosphere IsNot Nothing AndAlso IsConnected
            Dim count As Integer = 0
            Dim success As Boolean = False
            Dim waitFor As Date = Now.AddSeconds(10)
            RaiseLogEvent("ResponseWare Atmosphere Communication Failure", Nothing)
            ' Because of the Or, a round goes on until it has both at least five failed attempts
            ' and a full 10-second window, unless an attempt succeeds. For example, five quick
            ' failures inside two seconds still leave about eight seconds of further tries.
            While ((count < 5) Or (waitFor > Now)) And Not success
                ' While the machine is suspended, no attempts are made. On wake-up the 10-second
                ' window starts again and there is a short pause before the next try.
                If powerMode = PowerModes.Suspend Then
                    RaiseLogEvent("Power mode changed", "Detected Sleeping")
                    While powerMode = PowerModes.Suspend
                        Threading.Thread.Sleep(100)
                    End While
                    RaiseLogEvent("Power mode changed", "Wakingup")
                    waitFor = Now.AddSeconds(10)
                    Threading.Thread.Sleep(500)
                End If

                RaiseLogEvent("Attempting to reconnect to Atmosphere.", Nothing)
                ' Any partly received bundle is dropped before the attempt, so the first ACK on the new
                ' connection starts from a clean state.
                _currentBundleId = Nothing
                ' The bundle id, the queue and the expected count are reset together so that
                ' AtmosphereReceivedMessage never combines messages from the old connection with
                ' messages from the new one.
                _bundleMessages.Clear()
                _bundleMessagesCount = 0
                Try
                    ' An exception from Connect is ignored and counts the same as a failed
                    ' attempt, because success stays False.
                    success = _atmosphere.Connect(New Uri(_webSocketUrl), _cookies)
                Catch ex As Exception
                End Try

                ' A rejected connection, or a socket object that is gone, sets count to 5. That
                ' satisfies the count half of the loop condition, so the round ends once the
                ' 10-second window has passed.
                If _atmosphere Is Nothing OrElse _atmosphere.ConnectionRejected Then
                    count = 5
                ElseIf Not success Then
                    count += 1
                    ' The back-off scales with ReconnectDelayFactor. For example, a factor of 2
                    ' waits 1000 ms between failed attempts.
                    Threading.Thread.Sleep(500 * ReconnectDelayFactor)
                End If
            End While

            ' On success, the flag is cleared before returning so that a later lost connection can
            ' start a new worker.
            If success Then
                RaiseLogEvent("Reconnected to Atmosphere.", Nothing)
                _isReconnecting = False
                Exit Sub
            Else
                ' The string is passed to ServerDisconnected listeners and compared with
                ' "RECONNECT" afterwards. Any other value leads to the session teardown below.
                Dim serverDisconnectSuccess As String = String.Empty
                RaiseEvent ServerDisconnected(serverDisconnectSuccess)

                ' The session id is kept as the orphaned id, with the time, before it is cleared.
                ' The socket URL and state are reset so that the client goes back to having no
                ' session.
                If serverDisconnectSuccess <> "RECONNECT" Then
                    _bundleMessages.Clear()
                    _bundleMessagesCount = 0
                    _currentBundleId = Nothing
                    _orphanedId = _sessionId
                    _orphanedTime = Now
                    _sessionId = Nothing
                    _webSocketUrl = Nothing
                    _currentState = ResponseWareState.NO_SESSION
                    RaiseLogEvent("Lost Atmosphere Connection", Nothing)
                End If
            End If
        End While
        _isReconnecting = False
    End Sub

#End Region

#Region " ResponseWareAtmosphere Parsing "

    ''' <summary>
    ''' The _isReconnecting flag allows only one reconnect worker at a time. Further lost-connection
    ''' events are only logged until that worker finishes.
    ''' </summary>
    Private Sub AtmosphereLostConnection() Handles _atmosphere.LostConnection
        RaiseErrorLogEvent("Lost WebSocket Connect", Nothing)
        If Not _isReconnecting Then
            _isReconnecting = True
            reconnectWorker = New BackgroundWorker()
            reconnectWorker.RunWorkerAsync()
        End If
    End Sub

    Private Sub AtmosphereParsingError(data As String) Handles _atmosphere.ParsingError
        RaiseEvent ProccessingError(data)
    End Sub

    ''' <summary>
    ''' Gives outside code the same path as messages that arrive on the socket, including bundling
    ''' and the semaphore.
    ''' </summary>
    Public Sub ReceiveMessage(data As String)
        AtmosphereReceivedMessage(data)
    End Sub

    ''' <summary>
    ''' Builds bundles of messages. An ACK opens a bundle with an id and an expected count. The
    ''' later messages are queued, and when the queue reaches the count the bundle is dispatched and
    ''' an ACK is sent back.
    ''' </summary>
    Private Sub AtmosphereReceivedMessage(data As String) Handles _atmosphere.ReceivedMessage
        ' The semaphore handles one incoming message at a time, because the bundle fields and the
        ' queue are shared by every call.
        _atmosphereSemaphore.WaitOne()
        Try
            Dim message As TurningCommEvent

            'Attempt to deserialize the JSON message
            Try
                message = JsonConvert.DeserializeObject(Of TurningCommEvent)(data, _responsewareJsonConverter, _jsonDateConverter)

                ' A message that can't be parsed is queued as Nothing, both here and in the catch
                ' below. The placeholder still counts toward the bundle total but is skipped when
                ' the bundle is dispatched.
                If message Is Nothing Then
                    _bundleMessages.Enqueue(Nothing)
                ElseIf message.type = "ACK" Then
                    Dim ackMessage As BundleAckEvent = message
                    _status.AtmosphereBundleCount += 1
                    ' An ACK that arrives while another bundle is open drops the unfinished bundle
                    ' and counts a fault. The new bundle then replaces it.
                    If Not String.IsNullOrEmpty(_currentBundleId) Then
                        RaiseEvent ErrorLogEvent("Bundle message '" & ackMessage.id & "' came in during handling of bundle message '" & _currentBundleId & "'. " & _bundleMessages.Count & " messages cleared", data)
                        _status.AtmosphereBundleFaults += 1
                        _bundleMessages.Clear()
                    End If
                    _currentBundleId = ackMessage.id
                    _bundleMessages.Clear()
                    ' A count of zero completes the bundle on the ACK itself: the check below sees
                    ' 0 >= 0 and sends the return ACK at once.
                    _bundleMessagesCount = ackMessage.numberOfMessages
                ElseIf String.IsNullOrEmpty(_currentBundleId) Then
                    'Socket Open can occur outside of bundles
                    Select Case message.type
                        ' Outside a bundle, only the two socket handshake types are acted on. Even
                        ' those still add to the bundle-fault count.
                        Case "SOCKET_OPEN" : HandleResponseWareMessage(message)
                        Case "SOCKET_DENIED" : HandleResponseWareMessage(message)
                        Case Else : RaiseEvent ErrorLogEvent("Message came in outside of bundle " & message.type, data)
                    End Select
                    _status.AtmosphereBundleFaults += 1
                Else
                    ' Inside an open bundle, messages are only queued. Nothing is handled until
                    ' the whole bundle is present.
                    _bundleMessages.Enqueue(message)
                End If
            Catch ex As Exception
                'Suppress the exception and allow the as a message that will be ignored by the oldMessage checker
                _bundleMessages.Enqueue(Nothing)
            End Try

            ' For example, after an ACK with numberOfMessages 3, the third message queued reaches
            ' the count and triggers dispatch.
            If (_bundleMessages.Count >= _bundleMessagesCount) AndAlso Not String.IsNullOrEmpty(_currentBundleId) Then
                ' A bundle id seen before is treated as a resend. Its messages are discarded, so
                ' each bundle's events are handled only once.
                If Not _oldBundleIds.ContainsKey(_currentBundleId) Then
                    While _bundleMessages.Count > 0
                        message = _bundleMessages.Dequeue
                        If message IsNot Nothing Then
                            Try
                                ' A failure in one message is logged, and the rest of the bundle
                                ' still runs. Every entry taken from the queue, placeholders
                                ' included, adds to the message count.
                                HandleResponseWareMessage(message)
                            Catch ex As Exception
                                RaiseEvent ErrorLogEvent("Failed to process message of type '" & message.type & "'", ex.Message & vbCrLf & ex.StackTrace)
                            End Try
                        End If
                        _status.AtmosphereMessageCount += 1
                    End While
                    ' The id is recorded after dispatch and is checked with ContainsKey first, so
                    ' Add never meets a duplicate key.
                    _oldBundleIds.Add(_currentBundleId, _bundleMessagesCount)
                Else
                    _bundleMessages.Clear()
                    _status.AtmosphereBundleResends += 1
                End If

                ' The ACK with the id and count goes back whether the bundle was new or a resend.
                ' Clearing the id then closes the bundle.
                _atmosphere.SendMessage(JsonConvert.SerializeObject(New BundleAckMessage(_currentBundleId, _bundleMessagesCount)))
                _currentBundleId = Nothing
            End If
        Catch ex As Exception
            RaiseEvent ErrorLogEvent("Exception: " & ex.Message, ex.StackTrace)
        Finally
            _atmosphereSemaphore.Release()
        End Try
    End Sub

#End Region

#End Region

#Region " ResponseWare Registered Event Handler "

    ''' <summary>
    ''' Sends a bundled or handshake message to a handler chosen by its general type.
    ''' </summary>
    Private Sub HandleResponseWareMessage(message As TurningCommEvent)
        ' While the client waits for QUEUE_CLEAR, each message handled here is counted.
        If _waitingForQueueClear Then _waitingForQueueClear_MessageCount += 1

        Select Case message.GeneralType
            Case TurningCommEvent.MessageType.ParticipantEventMessage : HandleParticipantEvent(message)
            Case TurningCommEvent.MessageType.ResponseEventMessage : HandleResponseEvent(message)
            Case TurningCommEvent.MessageType.ClearResponseEventMessage : HandleClearResponseEvent(message)
            Case TurningCommEvent.MessageType.ParticipantFeedbackMessage : HandleParticipantFeedback(message)
            Case TurningCommEvent.MessageType.ParticipantMessageMessage : HandleParticipantMessageMessage(message)
            Case TurningCommEvent.MessageType.Parameter : HandleParameterMessage(message)
            Case TurningCommEvent.MessageType.SelfPacedResponse
                ' When a hold queue exists, self-paced responses are kept in it instead of being
                ' handled.
                If _selfPacedResponseHold IsNot Nothing Then
                    _selfPacedResponseHold.Enqueue(message)
                Else
                    HandleSelfPacedResponse(message)
                End If
            Case TurningCommEvent.MessageType.General
                Select Case message.type
                    Case "SOCKET_DENIED"
                        RaiseErrorLogEvent("SOCKET_DENIED received", Nothing)
                        ' SOCKET_DENIED and SOCKET_OPEN report the handshake result to the socket
                        ' object. QUEUE_CLEAR ends the wait counted above.
                        _atmosphere.SetConnectionResult(False)
                    Case "SOCKET_OPEN" : _atmosphere.SetConnectionResult(True)
                    Case "QUEUE_CLEAR" : _waitingForQueueClear = False
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Passes the device, field and value of a parameter message to CallParameterResponse without
    ''' changing them.
    ''' </summary>
    Private Sub HandleParameterMessage(message As ParameterResponse)
        CallParameterResponse(message.deviceId, message.fieldId, message.value)
    End Sub

    ''' <summary>
    ''' Each self-paced response is mapped to a test question through _questionLookup. Responses
    ''' with ids that aren't in the lookup are skipped.
    ''' </summary>
    Private Sub HandleSelfPacedResponse(message As SelfPacedResponseMessage)
        Dim questionId As String
        For Each spResponse As SelfPacedResponse In message.listOfResponses
            'Translate question to TestID
            If _questionLookup.ContainsKey(spResponse.id) Then
                questionId = _questionLookup(spResponse.id)
                ' Several answers are joined with no separator. For example, "A" and "C" become
                ' "AC". A list that is Nothing or empty is reported as a cleared answer.
                If (spResponse.responses IsNot Nothing) AndAlso (spResponse.responses.Count > 0) Then
                    Dim aggregatedResponses As String = String.Empty
                    For Each response In spResponse.responses
                        aggregatedResponses &= response
                    Next
                    ' Test responses are stamped with the local time at which they are handled.
                    CallTestResponseReceived(message.deviceId, questionId, aggregatedResponses, DateAndTime.Now)
                Else
                    CallTestResponseCleared(message.deviceId, questionId, DateAndTime.Now)
                End If
            End If
        Next

        ' The submit call comes after all the answers in the message, so the test is submitted
        ' only once its last responses have been reported.
        If (message.finalResponse) Then
            CallTestSubmitted(message.deviceId)
        End If

    End Sub

    ''' <summary>
    ''' A point response takes priority over choice responses, and the two are never both reported.
    ''' The timestamp is the polling start plus the elapsed milliseconds, so a start of 10:00:00 and
    ''' elapsedTime 2500 give 10:00:02.5.
    ''' </summary>
    Private Sub HandleResponseEvent(newEvent As ParticipantResponse)
        Dim aggregatedResponses As String = String.Empty

        If newEvent.pointResponse IsNot Nothing Then
            CallPointResponseReceived(newEvent.deviceId, newEvent.pointResponse, _pollingStartTime.AddMilliseconds(newEvent.elapsedTime))
        ElseIf newEvent.responses.Count > 0 Then

            ' Answers are joined in list order with no separator, as in HandleSelfPacedResponse.
            For j As Integer = 0 To newEvent.responses.Count - 1
                aggregatedResponses &= newEvent.responses(j)
            Next
            CallResponseReceived(newEvent.deviceId, aggregatedResponses, _pollingStartTime.AddMilliseconds(newEvent.elapsedTime))
        End If
    End Sub

    ''' <summary>
    ''' Uses the same elapsed-time stamp as HandleResponseEvent.
    ''' </summary>
    Private Sub HandleClearResponseEvent(newEvent As ParticipantClearResponse)
        CallClearResponseReceived(newEvent.deviceId, _pollingStartTime.AddMilliseconds(newEvent.elapsedTime))
    End Sub

    ''' <summary>
    ''' Turns a participant message type into the event name passed to listeners. It returns Nothing
    ''' for types that raise no event and for joins whose connect details haven't arrived yet.
    ''' </summary>
    Private Function CreateParticipantEvent(newEvent As ParticipantEventMessage) As RWParticipantEventInfo
        Select Case newEvent.type
            Case "PARTICIPANT_GAINED_FOCUS" : Return New RWParticipantEventInfo("REENTERED_APPLICATION", newEvent.deviceId)
            Case "PARTICIPANT_LOST_FOCUS" : Return New RWParticipantEventInfo("EXITED_APPLICATION", newEvent.deviceId)
            Case "PARTICIPANT_LEFT_SESSION" : Return New RWParticipantEventInfo("LEFT_SESSION", newEvent.deviceId)
            Case "PARTICIPANT_JOIN_SESSION"
                'The device has sent join information on initial connection
                If SessionParticipants.ContainsKey(newEvent.deviceId) Then
                    ' The details stored from the device's connect message supply the type, app
                    ' version and OS version for a join event.
                    Dim connectedMessage As ParticipantConnectedMessage = SessionParticipants(newEvent.deviceId)

                    ' A device already in the active list is reported as rejoining.
                    ' HandleParticipantEvent calls this function before it adds the device to
                    ' ActiveParticipants.
                    If GetInstance.ActiveParticipants.ContainsKey(newEvent.deviceId) Then
                        Return New RWParticipantEventInfo("REJOINED_SESSION", connectedMessage.deviceId, connectedMessage.deviceType, connectedMessage.appVersion, connectedMessage.deviceOsVersion)
                    Else
                        Return New RWParticipantEventInfo("JOINED_SESSION", connectedMessage.deviceId, connectedMessage.deviceType, connectedMessage.appVersion, connectedMessage.deviceOsVersion)
                    End If
                Else
                    'Race Condition: A device can send SOCKET_OPEN after it has joined the session, with the join event being sent first
                    If Not JoinAwaitingConnect.ContainsKey(newEvent.deviceId) Then
                        ' Only the first early join per device is kept. HandleParticipantEvent
                        ' replays it when PARTICIPANT_CONNECTED_TO_SESSION arrives.
                        JoinAwaitingConnect.Add(newEvent.deviceId, newEvent)
                    End If
                    ' Returning Nothing holds back the join event until the connect details
                    ' arrive.
                    Return Nothing
                End If
            Case "PARTICIPANT_RECOVERY" : Return New RWParticipantEventInfo("RECOVERED_TEST", newEvent.deviceId)
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Builds the listener event first, then updates the participant lists, and raises the event
    ''' last.
    ''' </summary>
    Private Sub HandleParticipantEvent(newEvent As ParticipantEventMessage)
        'Handle the event if necessary
        Dim participantEvent As RWParticipantEventInfo = CreateParticipantEvent(newEvent)

        Select Case newEvent.type
            Case "PARTICIPANT_CONNECTED_TO_SESSION"
                ' Only the first connect message per device is stored. Later ones are ignored
                ' until PARTICIPANT_LEFT_SESSION removes the entry.
                If Not SessionParticipants.ContainsKey(newEvent.deviceId) Then
                    Dim connectedMessage As ParticipantConnectedMessage = newEvent
                    SessionParticipants.Add(newEvent.deviceId, connectedMessage)

                    'Execute logic from Join that occured before Accept Connect
                    If JoinAwaitingConnect.ContainsKey(newEvent.deviceId) Then
                        ' The replay runs after the details are stored, so the parked join now
                        ' goes down the known-device path and raises its event. The entry is
                        ' removed after the replay.
                        HandleParticipantEvent(JoinAwaitingConnect.Item(newEvent.deviceId))
                        JoinAwaitingConnect.Remove(newEvent.deviceId)
                    End If

                End If
            ' DISCONNECT and PARTICIPANT_RECOVERY change no participant state. Recovery still
            ' raises RECOVERED_TEST through CreateParticipantEvent.
            Case "DISCONNECT"
            Case "PARTICIPANT_JOIN_SESSION"
                If SessionParticipants.ContainsKey(newEvent.deviceId) Then

                    ' A device is added to the active list at most once, so a rejoin doesn't add a
                    ' second entry.
                    If Not ActiveParticipants.ContainsKey(newEvent.deviceId) Then
                        ActiveParticipants.Add(newEvent.deviceId, newEvent.deviceId)
                    End If

                    'Participant information is used for checking registration details
                    CallNewUserData(newEvent.deviceId, SessionParticipants(newEvent.deviceId).GetValue("FIRST_NAME"), SessionParticipants(newEvent.deviceId).GetValue("LAST_NAME"), SessionParticipants(newEvent.deviceId).GetValue("USER_ID"), SessionParticipants(newEvent.deviceId).GetValue("EMAIL"))
                End If
            ' Removing the connect details means a later join from this device is parked again
            ' until it reconnects.
            Case "PARTICIPANT_LEFT_SESSION"
                If SessionParticipants.ContainsKey(newEvent.deviceId) Then SessionParticipants.Remove(newEvent.deviceId)
            Case "PARTICIPANT_RECOVERY"
        End Select

        'Raise the event if it is defined
        If participantEvent IsNot Nothing Then CallParticipantEventReceived(participantEvent)

    End Sub

    ''' <summary>
    ''' Private feedback is stamped with the local time at which it is handled, not with the
    ''' message's elapsed time.
    ''' </summary>
    Private Sub HandleParticipantFeedback(newEvent As ParticipantFeedback)
        CallPrivateChatReceived(newEvent.deviceId, newEvent.message, DateAndTime.Now)
    End Sub

    ''' <summary>
    ''' Public messages are stamped with the local time at which they are handled, as private
    ''' feedback is.
    ''' </summary>
    Private Sub HandleParticipantMessageMessage(newEvent As ParticipantMessageMessage)
        CallPublicChatReceived(newEvent.deviceId, newEvent.message, DateAndTime.Now)
    End Sub

#End Region

    ''' <summary>
    ''' Critical messages go into their own queue, apart from the non-critical queue filled by
    ''' AddMessageQueue.
    ''' </summary>
    Private Sub AddCriticalMessage(message As TurningCommMessage)
        _criticalMessageQueue.Enqueue(message)
    End Sub

    Private Sub AddMessageQueue(message As TurningCommMessage)
        _nonCriticalMessageQueue.Enqueue(message)
    End Sub

    ''' <summary>
    ''' Sends one outgoing message through its request object. On failure, the message either closes
    ''' the session or reports the failure, depending on its flags.
    ''' </summary>
    Private Sub HandleMessage(requestObject As RWRequestObject, message As TurningCommMessage)
        ' A returned exception means failure. Nothing means the message was handled without error.
        Dim requestException As ResponseWareException = requestObject.HandleMessage(message)

        ' The failure is stored on the message before any disconnect or report, so listeners can
        ' read the result.
        If requestException IsNot Nothing Then
            message.Result = ResponseWareResult.CreateFailure(requestException.FailureCode, requestException)
            If message.DisconnectOnFailure Then
                'The device message has indicated that any error should cause a disconnect
                If _atmosphere.IsConnected Then
                    ' The session id is saved as orphaned before DestroySession runs. Teardown
                    ' happens only while the socket reports itself connected.
                    _orphanedId = _sessionId
                    _orphanedTime = Now
                    DestroySession()
                    ClearQueueOnDisconnect()
                    RaiseEvent ServerDisconnected(Nothing)
                    RaiseEvent ErrorLogEvent("Lost Connection caused by failure to send message of type " & message.type, Nothing)
                End If
            ElseIf message.RaiseErrorOnFailure Then
                ' This branch runs only when DisconnectOnFailure is not set, so a message with
                ' both flags disconnects without being reported as a failed send.
                RaiseEvent ErrorLogEvent("Failure to send message of type " & message.type, Nothing)
                CallFailedMessageSend(message)
            End If
        End If
        ' The last-communication time is updated after every message handled here, whether it
        ' succeeded or failed.
        _lastCommunication = Now

    End Sub

End Class
