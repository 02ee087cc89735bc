' Runs the self-paced test flow: preparing a session, uploading test definitions and oversized
' question HTML, assigning tests to devices, sending parameter prompts, then starting, ending and
' closing the test. PrepareTest, StartTest and EndTest post their message synchronously and change
' test state only after the request succeeds. UploadTests hands the upload to a background worker,
' which sends all versions in one message, fills the guid lookups, starts the parameter worker and
' then pushes queued content one item at a time. The parameter worker drains the request and
' assignment queues, which callers fill under _paramQueueLock, while logins are allowed and the
' connection is up.
Imports System.ComponentModel
Imports Lorvonia.MelveRen.Messages
Imports Newtonsoft.Json
Imports WebSocket4Net
Imports Lorvonia.MelveRen.Constants

Partial Public Class ResponseWareServer
    Implements ResponseWareSelfPaced

    Public Event ParameterResponse As ResponseWareSelfPaced.ParameterResponseEventHandler _
        Implements ResponseWareSelfPaced.ParameterResponse
    Public Event TestResponseReceived As ResponseWareSelfPaced.TestResponseReceivedEventHandler _
        Implements ResponseWareSelfPaced.TestResponseReceived
    Public Event TestResponseCleared As ResponseWareSelfPaced.TestResponseClearedEventHandler _
        Implements ResponseWareSelfPaced.TestResponseCleared
    Private Event RecoverResponses As ResponseWareSelfPaced.RecoverResponsesEventHandler Implements ResponseWareSelfPaced.RecoverResponses

    ''' <summary>
    ''' Guards _parameterRequestQueue and _testAssignmentQueue, which public callers fill and the
    ''' parameter worker drains and refills on another thread.
    ''' </summary>
    Private ReadOnly _paramQueueLock As New Object

    Private Sub RaiseParameterResponse(DeviceId As String, FieldId As String, Value As String)
        RaiseEvent ParameterResponse(DeviceId, FieldId, Value)
    End Sub

    ''' <summary>
    ''' With a sync object set, the raise helper and its packed arguments are posted through
    ''' BeginInvoke without waiting, so handlers run on that object's thread; otherwise the event
    ''' fires on the calling thread. The three Call helpers below follow the same pattern.
    ''' </summary>
    Private Sub CallParameterResponse(DeviceId As String, FieldId As String, Value As String)
        If _syncObject IsNot Nothing Then
            _syncObject.BeginInvoke(_RaiseParameterResponse, New Object() {DeviceId, FieldId, Value})
            Return
        End If
        RaiseEvent ParameterResponse(DeviceId, FieldId, Value)
    End Sub

    Private Sub RaiseTestResponseReceived(DeviceId As String, QuestionId As String, Response As String, TimeStamp As DateTime)
        RaiseEvent TestResponseReceived(DeviceId, QuestionId, Response, TimeStamp)
    End Sub

    Private Sub CallTestResponseReceived(DeviceId As String, QuestionId As String, Response As String, TimeStamp As DateTime)
        If _syncObject IsNot Nothing Then
            _syncObject.BeginInvoke(_RaiseTestResponseReceived, New Object() {DeviceId, QuestionId, Response, TimeStamp})
            Return
        End If
        RaiseEvent TestResponseReceived(DeviceId, QuestionId, Response, TimeStamp)
    End Sub

    Private Sub RaiseTestResponseCleared(DeviceId As String, QuestionId As String, TimeStamp As DateTime)
        RaiseEvent TestResponseCleared(DeviceId, QuestionId, TimeStamp)
    End Sub

    Private Sub CallTestResponseCleared(DeviceId As String, QuestionId As String, TimeStamp As DateTime)
        If _syncObject IsNot Nothing Then
            _syncObject.BeginInvoke(_RaiseTestResponseCleared, New Object() {DeviceId, QuestionId, TimeStamp})
            Return
        End If
        RaiseEvent TestResponseCleared(DeviceId, QuestionId, TimeStamp)
    End Sub

    Private Sub RaiseTestSubmitted(DeviceId As String)
        RaiseEvent TestSubmitted(DeviceId)
    End Sub

    Private Sub CallTestSubmitted(DeviceId As String)
        If _syncObject IsNot Nothing Then
            _syncObject.BeginInvoke(_RaiseTestSubmitted, New Object() {DeviceId})
            Return
        End If
        RaiseEvent TestSubmitted(DeviceId)
    End Sub

#Region "Self paced implementation"

    Private ReadOnly Property TestUUID As String Implements ResponseWareSelfPaced.TestUUID
        Get
            Return _testUUID
        End Get
    End Property

    ReadOnly Property TestState As ResponseWareSelfPaced.TestStatus Implements ResponseWareSelfPaced.TestState
        Get
            Return _testState
        End Get
    End Property

    Private ReadOnly Property RejectedQuestions As List(Of String) Implements ResponseWareSelfPaced.RejectedQuestions
        Get
            Return _rejectedQuestions
        End Get
    End Property

    Private ReadOnly Property TestUpload As ResponseWareSelfPaced.TestUploadStatus Implements ResponseWareSelfPaced.TestUpload
        Get
            Return _testsUpload
        End Get
    End Property

    ''' <summary>
    ''' Start is allowed only once the definitions upload has completed and every queued content
    ''' item has been sent, because the content queue empties only on successful sends.
    ''' </summary>
    Private ReadOnly Property ReadyToStart As Boolean Implements ResponseWareSelfPaced.ReadyToStart
        Get
            If _testsUpload <> ResponseWareSelfPaced.TestUploadStatus.Completed Then Return False
            Return _contentQueue.Count = 0
        End Get
    End Property

    Private ReadOnly Property TotalContentUploads As Integer Implements ResponseWareSelfPaced.TotalContentUploads
        Get
            Return _contentCount
        End Get
    End Property

    ''' <summary>
    ''' Progress is derived from the queue: with _contentCount 5 and 2 items still queued, this
    ''' reports 3 uploaded.
    ''' </summary>
    Private ReadOnly Property ContentUploadedCount As Integer Implements ResponseWareSelfPaced.ContentUploadedCount
        Get
            Return _contentCount - _contentQueue.Count
        End Get
    End Property

    ''' <summary>
    ''' The parameter worker loops only while this is true, so moving the test to Ended or None
    ''' stops it after its current pass.
    ''' </summary>
    Private ReadOnly Property AllowingLogins As Boolean
        Get

            Select Case _testState
                Case ResponseWareSelfPaced.TestStatus.EnteringTest, ResponseWareSelfPaced.TestStatus.Started
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public Function PrepareTest(name As String, loggingInMessage As String, waitingMessage As String) As ResponseWareResult _
        Implements ResponseWareSelfPaced.PrepareTest

        ' Participants and rejected questions are cleared before the request, so they stay cleared
        ' even when the request fails.
        ActiveParticipants.Clear()
        _rejectedQuestions.Clear()
        Dim request As New PrepareTestMessage(SessionId, name, loggingInMessage, waitingMessage)
        Try
            Dim json As String = JsonConvert.SerializeObject(request, Formatting.None, _jsonSettings)

            json = ResponseWareRequest(request.Uri, "POST", json)

            Dim resp As PrepareTestResponse = DirectCast(JsonConvert.DeserializeObject(json, GetType(PrepareTestResponse)),
                                              PrepareTestResponse)
            ' The returned uuid is kept for TestUUID. On any failure the method returns before the
            ' state below is reset, so a failed prepare leaves the previous lookups and queues in
            ' place.
            _testUUID = resp.uuid
        Catch ex As ResponseWareException
            Return ResponseWareResult.CreateFailure(ex.FailureCode, ex)
        Catch ex As Exception
            Return ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
        End Try
        ' Fresh lookups and queues are created for each test, so guids and pending requests from
        ' an earlier test do not carry over.
        _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Inprogress
        _currentState = ResponseWareState.SELF_PACED
        _testLookup = New SortedList(Of String, String)
        _questionLookup = New SortedList(Of String, String)
        _parameterRequestQueue = New Queue(Of ParamRequest)
        _testAssignmentQueue = New Queue(Of KeyValuePair(Of String, String))
        _messageQueue = New Queue(Of KeyValuePair(Of String, String))
        _questionLookup.Clear()
        ' EnteringTest already allows logins, so parameter requests and assignments can flow
        ' before StartTest is called.
        _testState = ResponseWareSelfPaced.TestStatus.EnteringTest
        _pollingStartTime = Now
        Return ResponseWareResult.CreateSuccess
    End Function

    Private Function StartTest(endMessage As String,
                              lateJoinMessage As String) As ResponseWareResult Implements ResponseWareSelfPaced.StartTest
        Dim request As New StartTestMessage(SessionId, endMessage, lateJoinMessage)

        Try
            Dim json As String = JsonConvert.SerializeObject(request, Formatting.None, _jsonSettings)
            ' The response body is not read; only failure matters, and on failure _testState stays
            ' as it was.
            json = ResponseWareRequest(request.Uri, "POST", json)
        Catch ex As ResponseWareException
            Return ResponseWareResult.CreateFailure(ex.FailureCode, ex)
        Catch ex As Exception
            Return ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
        End Try
        _testState = ResponseWareSelfPaced.TestStatus.Started

        Return ResponseWareResult.CreateSuccess
    End Function

    ''' <summary>
    ''' Called to send the end of test messaqge to the client.
    ''' </summary>
    Private Function EndTest(message As String) As ResponseWareResult Implements ResponseWareSelfPaced.EndTest
        Dim request As New EndTestMessage(SessionId, message)

        Try
            Dim json As String = JsonConvert.SerializeObject(request, Formatting.None, _jsonSettings)
            json = ResponseWareRequest(request.Uri, "POST", json)
            ' Both assignments sit inside the Try, so they happen only when the request succeeds.
            _testState = ResponseWareSelfPaced.TestStatus.Ended
            _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Inprogress
        Catch ex As ResponseWareException
            Return ResponseWareResult.CreateFailure(ex.FailureCode, ex)
        Catch ex As Exception
            Return ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
        End Try

        Return ResponseWareResult.CreateSuccess
    End Function

    Private Function CloseTest() As ResponseWareResult Implements ResponseWareSelfPaced.CloseTest
        ' Emptying the content queue ends the upload worker's content loop, and marking an
        ' in-progress upload as Failed ends its definitions loop.
        _contentQueue.Clear()
        If _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Inprogress Then _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Failed
        If _testState = ResponseWareSelfPaced.TestStatus.Started Then
            ' The result of EndTest is ignored, and the state is forced to None right after, which
            ' also stops the parameter worker's loop.
            EndTest("")
            _testState = ResponseWareSelfPaced.TestStatus.Ended
        End If
        _testState = ResponseWareSelfPaced.TestStatus.None
        EnteredWaitingState(Nothing)
        Return ResponseWareResult.CreateSuccess
    End Function

    Private Function UploadTest(Name As String, TestGuid As String, Description As String,
                               Questions As List(Of RWBaseQuestion), ExtraContent As List(Of Byte())) _
        As ResponseWareSelfPaced.ResultCode Implements ResponseWareSelfPaced.UploadTest
        Return ResponseWareSelfPaced.ResultCode.Success
    End Function

    Private Sub UploadTests(tests As List(Of RWTestDefinition)) Implements ResponseWareSelfPaced.UploadTests
        ' Rejected questions and the size total are reset here because ProcessTests only adds to
        ' them.
        _rejectedQuestions.Clear()
        _totalContentSize = 0
        ProcessTests(tests)
        ' Any rejected question outranks the total size check; in both failure cases _tests is
        ' emptied, so nothing is uploaded.
        If _rejectedQuestions.Count > 0 Then
            _testsUpload = ResponseWareSelfPaced.TestUploadStatus.QuestionsTooLarge
            _tests.Clear()
        ElseIf _totalContentSize > TOTAL_SIZE_LIMIT Then
            _testsUpload = ResponseWareSelfPaced.TestUploadStatus.TestsTooLarge
            _tests.Clear()
        Else
            _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Inprogress
            ' The new worker is assigned to the WithEvents field before it runs, so the Handles
            ' clause wires TestUploadWorker_DoWork to it.
            _testUploadWorker = New BackgroundWorker
            _testUploadWorker.RunWorkerAsync()
        End If
    End Sub

    Public Sub SendTextParameterRequest(DeviceId As String, FieldId As String, Text As String,
                                        Optional ErrorText As String = Nothing, Optional DefaultValue As String = Nothing) _
        Implements ResponseWareSelfPaced.SendTextParameterRequest
        ' Requests are only queued here; the parameter worker sends them in batches of at most
        ' 100, and that worker starts only after the definitions upload succeeds.
        SyncLock _paramQueueLock
            _parameterRequestQueue.Enqueue(CreateTextRequest(DeviceId, Text, FieldId, DefaultValue, ErrorText))
        End SyncLock
    End Sub

    Public Sub SendNumericParameterRequest(DeviceId As String, FieldId As String, Text As String,
                                           Optional ErrorText As String = Nothing, Optional DefaultValue As String = Nothing) _
        Implements ResponseWareSelfPaced.SendNumericParameterRequest
        SyncLock _paramQueueLock
            _parameterRequestQueue.Enqueue(CreateNumericRequest(DeviceId, Text, FieldId, DefaultValue, ErrorText))
        End SyncLock
    End Sub

    Public Sub SendBooleanParameterRequest(DeviceId As String, FieldId As String, Text As String, AcceptText As String,
                                           RejectText As String, Optional ErrorText As String = Nothing,
                                           Optional DefaultValue As String = Nothing) _
        Implements ResponseWareSelfPaced.SendBooleanParameterRequest
        SyncLock _paramQueueLock
            _parameterRequestQueue.Enqueue(CreateBooleanRequest(DeviceId, Text, AcceptText, RejectText, FieldId, DefaultValue, ErrorText))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Keys of _testLookup are test guids and values are the matching server guids, filled by the
    ''' upload worker after a successful upload.
    ''' </summary>
    Public Sub TestAssignment(DeviceId As String, VersionCode As String) Implements ResponseWareSelfPaced.TestAssignment
        Dim versionId As String
        If VersionCode Is Nothing Then
            ' A null code picks the first value of the SortedList, which is the test whose guid
            ' sorts lowest; at least one test must already be in the lookup.
            versionId = _testLookup.Values(0)
            SyncLock _paramQueueLock
                _testAssignmentQueue.Enqueue(New KeyValuePair(Of String, String)(DeviceId, versionId))
            End SyncLock
            Return
        End If

        ' An unknown version code is dropped with no assignment and no error.
        If _testLookup.ContainsKey(VersionCode) Then
            versionId = _testLookup(VersionCode)
            SyncLock _paramQueueLock
                _testAssignmentQueue.Enqueue(New KeyValuePair(Of String, String)(DeviceId, versionId))
            End SyncLock
        End If
    End Sub

    Private Sub ParameterWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles _parameterWorker.DoWork
        Dim handler As New RWRequestObject(Me)
        Dim loginQueue As New Queue(Of ParticipantConnectedMessage)
        Try

            Do While (AllowingLogins AndAlso IsConnected)
                _status.TestAssignmentsPending = _testAssignmentQueue.Count
                ' Count is read outside the lock, and the lock is taken only to move up to 100
                ' requests into a single message.
                If _parameterRequestQueue.Count > 0 Then
                    Dim paramRequests As New RequestParamMessage(_sessionId)
                    SyncLock _paramQueueLock
                        Do While _parameterRequestQueue.Count > 0 AndAlso paramRequests.requests.Count < 100
                            paramRequests.AddRequest(_parameterRequestQueue.Dequeue)
                        Loop
                    End SyncLock
                    Dim err As ResponseWareException = handler.HandleMessage(paramRequests)
                    If err IsNot Nothing Then
                        ' Unless the server reported INVALID_STATE, the whole batch goes back to
                        ' the end of the queue for a retry, now behind any requests queued
                        ' meanwhile.
                        If err.FailureCode <> ErrorCodes.INVALID_STATE Then
                            SyncLock _paramQueueLock
                                Do While paramRequests.requests.Count > 0
                                    _parameterRequestQueue.Enqueue(paramRequests.requests(0))
                                    paramRequests.requests.RemoveAt(0)
                                Loop
                            End SyncLock
                        End If
                        paramRequests.Result = ResponseWareResult.CreateFailure(err.FailureCode, err)
                        ' A disconnect-class failure remembers the session id and time as
                        ' orphaned, tears down the session and queues, and notifies listeners, but
                        ' only when the socket still reports connected.
                        If paramRequests.DisconnectOnFailure Then
                            If _atmosphere.IsConnected Then
                                _orphanedId = SessionId
                                _orphanedTime = Now
                                DestroySession()
                                ClearQueueOnDisconnect()
                                Dim info As String = String.Empty
                                RaiseEvent ServerDisconnected(info)
                                RaiseEvent ErrorLogEvent("Lost Connection caused by failure to send message of type " & paramRequests.type, Nothing)
                            End If
                        ElseIf paramRequests.RaiseErrorOnFailure Then
                            RaiseEvent ErrorLogEvent("Failure to send message of type " & paramRequests.type, Nothing)
                            CallFailedMessageSend(paramRequests)
                        End If
                    End If
                    _lastCommunication = Now
                Else
                    Threading.Thread.Sleep(1)
                End If

                ' Assignments wait until all content has been uploaded, so a device is not given a
                ' test whose content is still pending.
                If _testAssignmentQueue.Count > 0 AndAlso _contentQueue.Count = 0 Then
                    Dim assignment As New AssignTestMessage(_sessionId)
                    Dim howMany = 0
                    SyncLock _paramQueueLock
                        Do While _testAssignmentQueue.Count > 0 AndAlso howMany < testAssignmentThrottle
                            howMany += 1
                            assignment.AddAssignment(_testAssignmentQueue.Dequeue)
                        Loop
                    End SyncLock

                    Dim err As ResponseWareException = handler.HandleMessage(assignment)
                    If err IsNot Nothing Then
                        ' Each failure halves the batch size with a floor of 1: a throttle of 8
                        ' becomes 4, 2, then stays at 1 after further failures.
                        testAssignmentThrottle /= 2
                        If testAssignmentThrottle < 1 Then testAssignmentThrottle = 1
                        SyncLock _paramQueueLock
                            ' The failed assignment is split back into one queue entry per device,
                            ' keeping each device's version id.
                            For Each item In assignment.assignment
                                For Each deviceID In item.deviceIds
                                    _testAssignmentQueue.Enqueue(New KeyValuePair(Of String, String)(deviceID, item.versionId))
                                Next
                            Next
                        End SyncLock

                        assignment.Result = ResponseWareResult.CreateFailure(err.FailureCode, err)

                        If assignment.RaiseErrorOnFailure Then
                            RaiseEvent ErrorLogEvent("Failure to send message of type " & assignment.type, Nothing)
                            CallFailedMessageSend(assignment)
                        End If
                    End If
                    _lastCommunication = Now
                Else
                    Threading.Thread.Sleep(1)
                End If
            Loop

        Catch ex As Exception
            ' Any exception ends the loop, so the worker stops until it is started again.
            RaiseErrorLogEvent("Exception: " & ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub TestUploadWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles _testUploadWorker.DoWork
        Dim handler As New RWRequestObject(Me)
        Dim testMessage As New UploadTestMessage(_sessionId)

        ' The loop runs once in practice: success sets Completed and an error sets Failed, so it
        ' repeats only if the status is reset to Inprogress while it runs.
        Do While _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Inprogress
            For Each test In _tests
                testMessage.AddVersion(test)
            Next
            Dim err As ResponseWareException = handler.HandleMessage(testMessage)
            If err Is Nothing Then
                For Each test In _tests
                    ' Add throws on a duplicate key, so two tests with the same guid, or two
                    ' questions with the same server guid, would end the worker here.
                    _testLookup.Add(test.guid, test.responsewareGuid)
                    For Each Question In test.questions
                        _questionLookup.Add(Question.responsewareGuid, Question.questionGuid)
                        ' Each server guid is attached to the content entry of its question, so
                        ' the uploaded content can be matched to every server question that uses
                        ' it.
                        AddResponseWareGuidToContent(Question)
                    Next
                Next
                _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Completed
                ' The parameter worker starts only here, after a successful upload, so requests
                ' and assignments queued earlier wait until then.
                _parameterWorker = New BackgroundWorker
                _parameterWorker.RunWorkerAsync()

            Else
                _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Failed
                testMessage.Result = ResponseWareResult.CreateFailure(err.FailureCode, err)
                If testMessage.DisconnectOnFailure Then
                    If _atmosphere.IsConnected Then
                        _orphanedId = SessionId
                        _orphanedTime = Now
                        DestroySession()
                        ClearQueueOnDisconnect()
                        RaiseEvent ServerDisconnected(Nothing)
                        RaiseEvent ErrorLogEvent("Lost Connection caused by failure to send message of type " & testMessage.type, Nothing)
                    End If
                ElseIf testMessage.RaiseErrorOnFailure Then
                    RaiseEvent ErrorLogEvent("Failure to send message of type " & testMessage.type, Nothing)
                    CallFailedMessageSend(testMessage)
                End If
            End If

        Loop

        For Each test In _tests
            For Each question In test.questions
                ' The html of every question is dropped once the definitions step is over,
                ' whatever its outcome.
                question.html = Nothing
            Next
        Next

        ' The total is captured before sending so ContentUploadedCount can report progress against
        ' it.
        _contentCount = _contentQueue.Count
        Do While _contentQueue.Count > 0
            Dim contentMessage As New UploadContentMessage(SessionId)
            ' Peek rather than Dequeue keeps the item queued until the server accepts it; a
            ' failure retries the same item every 500 ms until it succeeds or the queue is
            ' cleared.
            Dim content As Content = _contentQueue.Peek
            contentMessage.questions.Add(content)
            Dim err As ResponseWareException = handler.HandleMessage(contentMessage)
            If err IsNot Nothing Then
                Threading.Thread.Sleep(500)
            Else
                ' The count is checked again because CloseTest can clear the queue while a send is
                ' in flight.
                If _contentQueue.Count > 0 Then _contentQueue.Dequeue()
            End If

        Loop
    End Sub

    Private Sub AddContentLookup(question As RWBaseQuestion)
        ' Altered content is keyed by the question's own guid, while unaltered content is keyed by
        ' questionGuid, so unaltered questions that share a questionGuid share one entry. Two such
        ' questions with 50,000 characters of html each add one entry and 50,000 to the total.
        If question.isContentAltered Then
            If _contentLookup.ContainsKey(question.guid) = False Then
                Dim content As New Content(question.html)
                _contentLookup.Add(question.guid, content)
                _contentQueue.Enqueue(content)
                _totalContentSize += question.html.Length
            End If
        Else
            If _contentLookup.ContainsKey(question.questionGuid) = False Then
                Dim content As New Content(question.html)
                _contentLookup.Add(question.questionGuid, content)
                _contentQueue.Enqueue(content)
                _totalContentSize += question.html.Length
            End If
        End If
        ' The html is cleared whether or not a new entry was made, so the question is uploaded
        ' without it and its markup travels only as content.
        question.html = Nothing
    End Sub

    Private Sub AddResponseWareGuidToContent(question As RWBaseQuestion)
        ' The guid is tried first and questionGuid second, mirroring the keys chosen in
        ' AddContentLookup; questions whose html stayed inline have no entry and are skipped.
        If _contentLookup.ContainsKey(question.guid) Then
            _contentLookup(question.guid).uuids.Add(question.responsewareGuid)
        Else
            If _contentLookup.ContainsKey(question.questionGuid) Then
                _contentLookup(question.questionGuid).uuids.Add(question.responsewareGuid)
            End If
        End If

    End Sub

    Private Sub ProcessTests(Tests As List(Of RWTestDefinition))
        _tests.Clear()
        _contentLookup.Clear()
        _contentQueue.Clear()
        ' Every test is kept even when some of its questions are rejected; UploadTests then clears
        ' _tests if anything was rejected.
        For Each test In Tests
            For Each Question In test.questions
                If Question.imageTooLargeToLoad Then
                    _rejectedQuestions.Add(Question.guid)
                    'Skip since image didn't load.
                ElseIf Question.html Is Nothing Then
                    'no html is atypical for question but okay
                Else
                    ' Html over HTML_SIZE_LIMIT both rejects the question and queues its content;
                    ' html over HTML_CONTENT_LIMIT is queued as separate content; shorter html
                    ' stays inline and only counts toward _totalContentSize.
                    If Question.html.Length > HTML_SIZE_LIMIT Then
                        _rejectedQuestions.Add(Question.guid)
                        AddContentLookup(Question)
                    ElseIf Question.html.Length > HTML_CONTENT_LIMIT Then
                        AddContentLookup(Question)
                    Else
                        _totalContentSize += Question.html.Length
                    End If
                End If
            Next
            _tests.Add(test)
        Next
    End Sub

#End Region
#Region "Parameter Request"

    Private Function CreateBooleanRequest(deviceId As String, text As String, AcceptText As String, RejectText As String, fieldId As String, defaultValue As String, errorText As String) As ParamRequest

        ' A boolean prompt is a two-answer choice: the accept text sends "true" and the reject
        ' text sends "false", in that order.
        Dim request As ParamRequest = CreateParamRequest(deviceId, "BOOLEAN", text, fieldId, defaultValue, errorText)
        request.answers = New List(Of RWAnswer)
        Dim ans As New RWAnswer()
        ans.displayValue = AcceptText
        ans.transmitValue = "true"
        request.answers.Add(ans)
        ans = New RWAnswer()
        ans.displayValue = RejectText
        ans.transmitValue = "false"
        request.answers.Add(ans)
        Return request
    End Function

    Private Function CreateNumericRequest(deviceId As String, text As String, fieldId As String, defaultValue As String, errorText As String) As ParamRequest

        Return CreateParamRequest(deviceId, "NUMERIC", text, fieldId, defaultValue, errorText)
    End Function

    Private Function CreateTextRequest(deviceId As String, text As String, fieldId As String, defaultValue As String,
                                       errorText As String) As ParamRequest

        Return CreateParamRequest(deviceId, "ALPHA_NUMERIC", text, fieldId, defaultValue, errorText)
    End Function

    Private Function CreateChoiceRequest(deviceId As String, text As String, fieldId As String, defaultValue As String,
                                         errorText As String, answers As List(Of RWAnswer)) As ParamRequest

        ' The choice request reuses the "BOOLEAN" type string and carries the caller's answer list
        ' as given.
        Dim request As ParamRequest = CreateParamRequest(deviceId, "BOOLEAN", text, fieldId, defaultValue, errorText)
        request.answers = answers

        Return request
    End Function

    ''' <summary>
    ''' The type string is set by each wrapper: "BOOLEAN", "NUMERIC" or "ALPHA_NUMERIC"; optional
    ''' values left out by callers are passed as Nothing.
    ''' </summary>
    Private Function CreateParamRequest(deviceId As String, type As String, text As String, fieldId As String,
                                        defaultValue As String, errorText As String) As ParamRequest
        Dim request As New ParamRequest
        request.deviceId = deviceId
        request.paramRequestType = type
        request.text = text
        request.fieldId = fieldId
        request.defaultValue = defaultValue
        request.errorText = errorText

        Return request
    End Function

#End Region

End Class
