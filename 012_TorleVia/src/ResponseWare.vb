' Connects a test session to a self-paced ResponseWare session. It builds test definitions from
' the session or its versions, uploads them, starts, ends and closes the test, and turns the
' session's events into recorded, scored responses on TestClient objects. Setup runs
' SetupResponseWare, then InitResponseWare, then PrepareTest and GenerateTest, then a bounded
' upload wait; StartTest, EndTest and CloseTest follow, while the event handlers act on clients
' found by device id. Every member shares the WithEvents field _responseWareSession, so assigning
' it rebinds or drops all the Handles-based handlers. Test guids are SourceID, a dot, then a
' version code or MASTER, and the recovery handlers split them back at the first dot, so both
' sides must keep that format.
Imports System.Threading
Imports Turning
Imports Turning.Repository
Imports Lorvonia.MelveRen
Imports CYVIRO

Module ResponseWare
#Region "Response Ware Constants and Variables"
    Const USER_ID As String = "userid"
    Const VERSION_CODE As String = "version"
    Const VERIFY_NAME As String = "verifyName"
    Const VERIFY_TEST As String = "verifyTest"
    ''' <summary>
    ''' Cap on versions sent to ResponseWare: test generation, random assignment and recovery
    ''' verification all clamp to this value, so with more versions only indexes 0 to 9 are ever
    ''' used.
    ''' </summary>
    Const MAX_RESPONSEWARE_VERSIONS As Integer = 10

    ''' <summary>
    ''' Because the field is declared WithEvents, the Handles clauses below attach to whatever
    ''' instance is stored here; storing Nothing detaches them all.
    ''' </summary>
    Private WithEvents _responseWareSession As ResponseWareSelfPaced
    ''' <summary>
    ''' Definitions last built by PrepareTest; cleared when upload is rejected for size and rebuilt
    ''' during recovery.
    ''' </summary>
    Private tests As Generic.List(Of RWTestDefinition)
    ''' <summary>
    ''' Assigned only on the path where the response source has no ResponseWare, keeping the session
    ''' passed to SetupResponseWare.
    ''' </summary>
    Private _storeSession As TTSessionLibrary.TTSession
    ''' <summary>
    ''' Mirrors the userIdPrompt flag from the most recent setup call on either path.
    ''' </summary>
    Private wantsUserIds As Boolean = False
    ''' <summary>
    ''' One generator is reused for all random version picks rather than creating a new Random per
    ''' assignment, which could repeat time-based seeds.
    ''' </summary>
    Private randomVersion As New Random()
    ''' <summary>
    ''' The same variable is passed to both the progress start and stop calls, so the two recovery
    ''' handlers refer to one shared value.
    ''' </summary>
    Private recoveryLock As Integer = 0


#End Region

    ''' <summary>
    ''' Clears the TestClient registry only; the ResponseWare session object is left as it is.
    ''' </summary>
    Public Sub ResetResponseWare()
        TestClient.ClearClients()
    End Sub

    Friend Sub Initilize()
        ' Creating a new session here also rebinds this module's event handlers to the new
        ' instance.
        _responseWareSession = g_oResponseSource.InitializeResponseWareSelfPaced()
    End Sub

    Friend Sub Dispose()
        ' Clearing the reference detaches the Handles-based event wiring, so the old session's
        ' events no longer reach this module.
        _responseWareSession = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the test opened and the upload reached Completed within the wait;
    ''' each failure path closes the test and shows a message before returning False.
    ''' </summary>
    Private Function InitResponseWare(ByVal testSession As TTSessionLibrary.TTSession, ByVal userIdPrompt As Boolean) As Boolean
        Dim openResults As ResponseWareResult

        ' Each setup creates a fresh session object, rebinding the handlers to it before any test
        ' is prepared.
        _responseWareSession = g_oResponseSource.InitializeResponseWareSelfPaced()
        TestClient.PromptForUserId = userIdPrompt
        ' When enforcing the participant list, the client must be prompted for student ID
        TestClient.EnforcingPList = (testSession.ParticipantList.EnforceParticipantList AndAlso Not testSession.IsAutoList AndAlso Not testSession.IsAnonymous)
        wantsUserIds = userIdPrompt
        'open the test
        openResults = _responseWareSession.PrepareTest(m_QuestionListName, My.Resources.Localization.RW_LoggingIn, My.Resources.Localization.RW_WaitingForTestStart)
        ' On a failed open nothing is built or uploaded; the test is closed, the error shown, and
        ' the function falls through to return the False success flag.
        If Not openResults.Success Then
            _responseWareSession.CloseTest()
            TTMsgBox.ShowForm(My.Resources.Localization.RW_ServerErrorMessage, vbOKOnly, My.Resources.Localization.RW_ServerErrorTitle, Nothing, "OK")
        Else
            'create the test definition
            Dim timeStop As DateTime
            Try
                ' Any exception while building definitions becomes an upload error message and a
                ' closed test instead of propagating.
                tests = PrepareTest(testSession)
            Catch ex As Exception
                _responseWareSession.CloseTest()
                TTMsgBox.ShowForm(My.Resources.Localization.RW_UnableToUpload, vbOKOnly, Application.ProductName, Nothing, "OK")
                Return False
            End Try

            'upload the test
            _responseWareSession.UploadTests(tests)
            'wait for upload to finish
            timeStop = Now.AddSeconds(10)
            ' Polls every 100 ms and blocks the calling thread for at most about 10 seconds; the
            ' loop ends as soon as the status leaves InProgress or the deadline passes, and a
            ' status still InProgress at the deadline counts as failure below.
            While Now() < timeStop AndAlso _responseWareSession.TestUpload = ResponseWareSelfPaced.TestUploadStatus.InProgress
                Thread.Sleep(100)
            End While

            If _responseWareSession.TestUpload <> ResponseWareSelfPaced.TestUploadStatus.Completed Then
                _responseWareSession.CloseTest()

                ' Size rejections show a specific dialog and clear the prepared tests; any other
                ' non-Completed status, including a timed-out InProgress, shows the generic upload
                ' error and keeps them.
                Select Case _responseWareSession.TestUpload
                    Case ResponseWareSelfPaced.TestUploadStatus.QuestionsTooLarge
                        frmQuestionSizeWarning.DisplayDialog(m_oSession, _responseWareSession.RejectedQuestions)
                        tests.Clear()
                    Case ResponseWareSelfPaced.TestUploadStatus.TestsTooLarge
                        TTMsgBox.ShowForm(My.Resources.Localization.RW_TestTooLarge, vbOKOnly, Application.ProductName, Nothing, "OK")
                        tests.Clear()
                    Case Else
                        TTMsgBox.ShowForm(My.Resources.Localization.RW_UnableToUpload, vbOKOnly, Application.ProductName, Nothing, "OK")
                End Select
                Return False
            End If
        End If
        Return openResults.Success
    End Function

    ''' <summary>
    ''' Called before a test: with ResponseWare it asks the user to accept the version cap when
    ''' needed and then opens and uploads the test; without it, it only stores the session and
    ''' prompt flag and reports success.
    ''' </summary>
    Public Function SetupResponseWare(ByVal testSession As TTSessionLibrary.TTSession, ByVal userIdPrompt As Boolean) As Boolean
        If m_oResponseSource.HasResponseWare Then
            ' Example: a session with 12 versions exceeds the cap of 10, so the user must press OK
            ' to continue with versions 0 to 9 only; any other result aborts setup with False.
            If testSession.HasVersions AndAlso testSession.VersionCount > MAX_RESPONSEWARE_VERSIONS Then
                Dim result As DialogResult = TTMsgBox.ShowForm(My.Resources.Localization.ResponseWareVersionLimitWarningMessage, MsgBoxStyle.OkCancel, "", Nothing, "OK")
                If result <> DialogResult.OK Then
                    Return False
                End If
            End If
            'have response define the test and upload
            Return InitResponseWare(testSession, userIdPrompt)
        Else
            'get the default response set and store it
            _storeSession = testSession
            wantsUserIds = userIdPrompt
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds one uploadable test from a question list; the guid set here is what GetQuestionGuid,
    ''' VerifyQuestions and ClientSendRequest later rebuild or parse, so the format must stay in
    ''' step with them.
    ''' </summary>
    Private Function GenerateTest(ByVal questionList As TTSessionLibrary.ITTQuestionList) As RWTestDefinition
        Dim test As New RWTestDefinition
        Dim question As RWBaseQuestion

        test.name = m_QuestionListName
        ' A null or empty description is stored as an empty string.
        If String.IsNullOrEmpty(questionList.BaseSession.Description) Then
            test.description = ""
        Else
            test.description = questionList.BaseSession.Description
        End If

        ' The master list, or any list when m_oSession has no versions, gets the MASTER suffix;
        ' otherwise the guid is SourceID, a dot and the version code, so source S with version A
        ' yields S.A.
        If Not m_oSession.HasVersions OrElse questionList.IsMasterList Then
            test.name = My.Resources.Localization.NoVersions
            test.guid = m_oSession.SourceID & ".MASTER"
        Else
            ' Any non-master list in a versioned session must be a TTVersion for this cast to
            ' succeed.
            test.name = CType(questionList, TTSessionLibrary.TTVersion).Code
            test.guid = m_oSession.SourceID & "." & test.name
        End If

        For Each TestQuestion As TTSessionLibrary.ITTQuestion In questionList.Questions
            ' Questions are converted by the response source and added in the list's enumeration
            ' order.
            question = m_oResponseSource.GenerateRWQuestion(TestQuestion, Nothing, Nothing)
            test.AddQuestion(question)
        Next

        Return test
    End Function

    ''' <summary>
    ''' Calls TestClient.ClearClients first, then returns one definition per version taken by index
    ''' from 0 up to the cap, or a single definition when the session has no versions.
    ''' </summary>
    Private Function PrepareTest(ByVal testSession As TTSessionLibrary.TTSession) As Generic.List(Of RWTestDefinition)
        Dim result As Generic.List(Of RWTestDefinition)

        TestClient.ClearClients()
        result = New Generic.List(Of RWTestDefinition)
        If testSession.HasVersions Then
            If testSession.VersionCount > MAX_RESPONSEWARE_VERSIONS Then
                ' With 15 versions only indexes 0 through 9 are generated, so versions 10 to 14
                ' never reach devices.
                For index As Integer = 0 To MAX_RESPONSEWARE_VERSIONS - 1
                    Dim test As RWTestDefinition = GenerateTest(testSession.Version(index))
                    result.Add(test)
                Next
            Else
                For index As Integer = 0 To testSession.VersionCount - 1
                    Dim test As RWTestDefinition = GenerateTest(testSession.Version(index))
                    result.Add(test)
                Next
            End If
        Else
            ' The session itself serves as the question list and, when m_oSession has no versions,
            ' receives the MASTER guid.
            Dim test As RWTestDefinition = GenerateTest(testSession)
            result.Add(test)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Publishes the test, then rebuilds the per-version question id lookups and starts client
    ''' testing regardless of whether publishing succeeded; the returned flag reflects the publish
    ''' call only.
    ''' </summary>
    Public Function StartTest() As Boolean
        Dim startResults As ResponseWareResult

        'Publish the test
        startResults = _responseWareSession.StartTest(My.Resources.Localization.RW_TestCompleted, My.Resources.Localization.RW_LoggingIn)

        ' Clearing first keeps lookups from an earlier run out of the rebuilt set.
        TTVersionExtends.ClearVersionQuestionLookups()
        For Each version As TTSessionLibrary.TTVersion In m_oSession.Versions
            TTVersionExtends.BuildQuestionIdLookup(version)
        Next

        TestClient.StartTesting()

        Return startResults.Success
    End Function

    ''' <summary>
    ''' Ends the remote test when a session exists, then purges uncommitted clients and marks the
    ''' session dirty either way; with no session it reports True.
    ''' </summary>
    Public Function EndTest() As Boolean
        Dim endResults As ResponseWareResult = Nothing

        If _responseWareSession IsNot Nothing Then
            endResults = _responseWareSession.EndTest(My.Resources.Localization.RW_TestEnded)
        End If
        TestClient.PurgeNonCommitted()
        m_oSession.MakeDirty()

        If endResults IsNot Nothing Then
            Return endResults.Success
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads the session directly with no Nothing check, as do UploadProgress and ReadyToStart, so
    ''' a session must already exist.
    ''' </summary>
    Public ReadOnly Property Status As ResponseWareSelfPaced.TestStatus
        Get
            Return _responseWareSession.TestState
        End Get
    End Property

    ''' <summary>
    ''' Without a session only the client registry is cleared.
    ''' </summary>
    Public Sub CloseTest()
        If _responseWareSession IsNot Nothing Then
            _responseWareSession.CloseTest()
        End If
        TestClient.ClearClients()
    End Sub

    ''' <summary>
    ''' Percent of content uploads done, rounded by CInt: 3 of 8 gives 37.5, which banker's rounding
    ''' makes 38; with no content uploads counted it reports 100 rather than divide by zero.
    ''' </summary>
    Public ReadOnly Property UploadProgress As Integer
        Get
            If _responseWareSession.TotalContentUploads > 0 Then
                Return CInt(100 * _responseWareSession.ContentUploadedCount / _responseWareSession.TotalContentUploads)
            Else
                Return 100
            End If
        End Get
    End Property

    Public ReadOnly Property ReadyToStart As Boolean
        Get
            Return _responseWareSession.ReadyToStart
        End Get
    End Property

    ''' <summary>
    ''' Verification text with the version code and that version's question count when a version is
    ''' given, otherwise the whole session's question count.
    ''' </summary>
    Private ReadOnly Property TestDescription(ByVal version As TTSessionLibrary.TTVersion) As String
        Get
            If version IsNot Nothing Then
                Return (DisplayString(My.Resources.Localization.RW_TestVerficationWithVersion, m_QuestionListName, version.Code, CStr(version.QuestionCount)))
            Else
                Return (DisplayString(My.Resources.Localization.RW_TestVerificationWithoutVersion, m_QuestionListName, CStr(m_oSession.QuestionCount)))
            End If
        End Get
    End Property

#Region "ResponseWare Session Event handlers"
    ''' <summary>
    ''' ResponseWareSession New Participant Event to listen: Clients join the test
    ''' </summary>
    ''' <param name="newEvent"></param>
    ''' <remarks></remarks>
    Private Sub ResponseWareSessionNewParticipantEvent(ByVal newEvent As RWParticipantEventInfo) Handles _responseWareSession.NewParticipantEvent
        ' Only accept tests after tests are finished uploading.
        If _responseWareSession.TestUpload = ResponseWareSelfPaced.TestUploadStatus.Completed Then
            ' Only join and rejoin events lead to an assignment; other event types are ignored.
            If newEvent.EventType = "JOINED_SESSION" OrElse _
                          newEvent.EventType = "REJOINED_SESSION" Then
                Dim client As TestClient = TestClient.FindClient(newEvent.DeviceId)
                ' Assign test to client if their test status hasn't already been set.
                If client.State < TestClient.TestLoginState.AssignedTest Then
                    If m_oSession.HasVersions Then
                        If m_oSession.VersionCount > MAX_RESPONSEWARE_VERSIONS Then
                            'Cap the number of versions
                            client.AssignTest(m_oSession.Version(randomVersion.Next(0, MAX_RESPONSEWARE_VERSIONS)))
                        Else
                            client.AssignTest(m_oSession.Version(randomVersion.Next(0, m_oSession.VersionCount)))
                        End If
                    Else
                        ' Unversioned sessions assign Nothing, which ClientSendRequest turns into
                        ' an assignment without a version code.
                        client.AssignTest(Nothing)
                    End If
                    ' Sends the device its test assignment and starts the client at once if the
                    ' session is already started.
                    ClientSendRequest(client)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' ResponseWareSession event to get test responses: AK responses received
    ''' </summary>
    ''' <param name="Response"></param>
    ''' <param name="QuestionIndex"></param>
    ''' <remarks></remarks>
    Private Sub TestResponseReceived(ByRef Response As TTSessionLibrary.TTResponse, ByVal QuestionIndex As Integer)
        ' If the progress form is absent the event is built but dropped.
        Dim newEvent As New AKProgress(Response, QuestionIndex)
        If m_ofrmProgress IsNot Nothing Then
            m_ofrmProgress.QueueEvent(newEvent)
        End If
    End Sub

    ''' <summary>
    ''' ResponseWareSession event to clear responses: AK responses cleared
    ''' </summary>
    ''' <param name="Participant"></param>
    ''' <param name="QuestionIndex"></param>
    ''' <remarks></remarks>
    Private Sub TestResponseCleared(ByVal Participant As TTSessionLibrary.TTParticipant, ByVal QuestionIndex As Integer)
        Dim newEvent As New AKProgress(Participant, QuestionIndex)
        If m_ofrmProgress IsNot Nothing Then
            m_ofrmProgress.QueueEvent(newEvent)
        End If
    End Sub

    ''' <summary>
    ''' ResponseWareSession Clear Response Event to listen: Clear responses from SmartResponse devices
    ''' </summary>
    ''' <param name="DeviceId"></param>
    ''' <param name="QuestionId"></param>
    ''' <param name="TimeStamp"></param>
    ''' <remarks></remarks>
    Private Sub ResponseWareSession_TestResponseCleared(ByVal DeviceId As String, ByVal QuestionId As String, ByVal TimeStamp As System.DateTime) Handles _responseWareSession.TestResponseCleared
        ' Ignores unknown devices and clients outside the accepted-to-before-finished range, then
        ' removes the device's response to the identified question and reports the cleared
        ' position to the progress form.
        Dim client As TestClient = TestClient.FindClient(DeviceId)
        Dim response As TTSessionLibrary.TTResponse = Nothing
        Dim index As Integer

        If client Is Nothing Then
            TTLog.LogTrace(TTLog.LogEventType.Warning, "Received Clear Response from unknown device", DeviceId)
        ElseIf client.State < TestClient.TestLoginState.AcceptedTest Then
            TTLog.LogTrace(TTLog.LogEventType.ParticipantProblem, "Received Clear Response from unstarted test", DeviceId)
        ElseIf client.State < TestClient.TestLoginState.FinishedTest Then
            Dim question As TTSessionLibrary.ITTQuestion = Nothing
            If client.Version IsNot Nothing Then
                ' For versioned clients the id is resolved within the client's own version, giving
                ' that version's position; -1 means not found and only logs.
                index = client.Version.FindQuestionIndexById(New Guid(QuestionId))
                If index > -1 Then
                    question = client.Version.Questions(index)
                Else
                    TTLog.LogMessage(TTLog.LogEventType.ParticipantProblem, "Question id could not be found in version", QuestionId)
                End If
            Else
                ' Unversioned clients search the whole session, and the position comes from the
                ' question's base index.
                question = m_oSession.FindQuestionByID(New Guid(QuestionId))
                If question IsNot Nothing Then
                    index = question.Base.Index
                Else
                    TTLog.LogMessage(TTLog.LogEventType.ParticipantProblem, "Question id could not be found in question list", QuestionId)
                End If
            End If

            If question IsNot Nothing Then
                ' The stored response is looked up by the client's device id; a clear with no
                ' stored response changes nothing.
                response = question.Base.Responses(client.deviceId)
                If response IsNot Nothing Then
                    response.Remove()
                    ' A clear counts as activity, so a client that had only accepted is moved to
                    ' started.
                    If client.State < TestClient.TestLoginState.StartedTest Then
                        client.StartTest()
                    End If
                    TestResponseCleared(client.Participant, index)
                End If
            End If
        ElseIf client.State = TestClient.TestLoginState.FinishedTest Then
            'Client submitted test, any responses after test submits are ignored
            TTLog.LogTrace(TTLog.LogEventType.ParticipantProblem, "Received Response after test was submitted", DeviceId)
        End If
    End Sub

    ''' <summary>
    ''' ResponseWareSession Test Response Received Event to listen: After click an AK button, response is recorded.
    ''' </summary>
    ''' <param name="DeviceId"></param>
    ''' <param name="QuestionId"></param>
    ''' <param name="newResponse"></param>
    ''' <param name="TimeStamp"></param>
    ''' <remarks></remarks>
    Private Sub ResponseWareSession_TestResponseReceived(ByVal DeviceId As String, ByVal QuestionId As String, ByVal newResponse As String, ByVal TimeStamp As System.DateTime) Handles _responseWareSession.TestResponseReceived
        ' Uses the same state filter and question lookup as the clear handler, but replaces the
        ' stored answer only when the raw text differs, then scores it, marks the session dirty
        ' and queues progress.
        Dim client As TestClient = TestClient.FindClient(DeviceId)
        Dim response As TTSessionLibrary.TTResponse = Nothing
        Dim index As Integer

        If client Is Nothing Then
            TTLog.LogTrace(TTLog.LogEventType.Warning, "Received Response from unknown device", DeviceId)
        ElseIf client.State < TestClient.TestLoginState.AcceptedTest Then
            TTLog.LogTrace(TTLog.LogEventType.ParticipantProblem, "Received Response from unstarted test", DeviceId)
        ElseIf client.State < TestClient.TestLoginState.FinishedTest Then
            Dim question As TTSessionLibrary.ITTQuestion = Nothing
            If client.Version IsNot Nothing Then
                index = client.Version.FindQuestionIndexById(New Guid(QuestionId))
                If index > -1 Then
                    question = client.Version.Questions(index)
                Else
                    TTLog.LogMessage(TTLog.LogEventType.ParticipantProblem, "Question id could not be found in version", QuestionId)
                End If
            Else
                question = m_oSession.FindQuestionByID(New Guid(QuestionId))
                If question IsNot Nothing Then
                    index = question.Base.Index
                Else
                    TTLog.LogMessage(TTLog.LogEventType.ParticipantProblem, "Question id could not be found in question list", QuestionId)
                End If
            End If

            If question IsNot Nothing Then
                response = question.Base.Responses(client.deviceId)
                ' Resending the identical raw answer is a no-op: stored B with incoming B skips
                ' everything, while stored B with incoming C removes B and adds C.
                If response Is Nothing OrElse Not String.Equals(response.RawResponse, newResponse) Then
                    If response IsNot Nothing Then
                        response.Remove()
                    End If
                    ' AddResponse can yield Nothing; then nothing is scored or queued, but the
                    ' dirty flag and state change below still apply.
                    response = question.AddResponse(client.deviceId, newResponse, TimeStamp)
                    If response IsNot Nothing Then
                        question.Score(response)
                    End If
                    ' Marked dirty even when no new response was added, since an old one may
                    ' already have been removed.
                    m_oSession.MakeDirty()
                    If client.State < TestClient.TestLoginState.StartedTest Then
                        client.StartTest()
                    End If

                    If response IsNot Nothing Then
                        TestResponseReceived(response, index)
                    End If
                End If
            End If
        ElseIf client.State = TestClient.TestLoginState.FinishedTest Then
            'Client submitted test, any responses after test submits are ignored
            TTLog.LogTrace(TTLog.LogEventType.ParticipantProblem, "Received Response after test was submitted", DeviceId)
        End If
    End Sub

    ''' <summary>
    ''' Method for calculating the client's percentage
    ''' </summary>
    ''' <param name="client"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalculatePercentage(ByVal client As TestClient) As String
        ' Percent of possible points as text, using the client's version total or else the session
        ' total: 7.5 of 10 gives 75, and 2 of 3 gives 66.67 under the #0.## format; a zero total
        ' returns 0 without dividing.
        Dim totalPoints As Double = 0R

        If client.Version IsNot Nothing Then
            totalPoints = client.Version.CalculatedPoints
        Else
            totalPoints = m_oSession.CalculatedPoints
        End If

        If totalPoints = 0 Then
            Return "0"
        Else
            Return Format((client.Participant.RunningPoints() / totalPoints) * 100, "#0.##")
        End If
    End Function

    ''' <summary>
    ''' ResponseWareSession_TestSubmitted: Tests are uploaded from smartresponse devices
    ''' </summary>
    ''' <param name="DeviceId"></param>
    ''' <remarks></remarks>
    Private Sub ResponseWareSession_TestSubmitted(ByVal DeviceId As String) Handles _responseWareSession.TestSubmitted
        ' Finishing is accepted only from AcceptedTest up to before FinishedTest; the client is
        ' finished first, then an alert is chosen from CompletedTestMessage and sent to the
        ' device.
        Dim client As TestClient = TestClient.FindClient(DeviceId)

        If client Is Nothing Then
            TTLog.LogTrace(TTLog.LogEventType.Warning, "Received Test Submission from unknown device", DeviceId)
        ElseIf client.State < TestClient.TestLoginState.FinishedTest AndAlso client.State >= TestClient.TestLoginState.AcceptedTest Then
            client.FinishTest()
            Dim submissionMessage As String = Nothing

            ' 0 sends the received text, 1 points, 2 percent, 3 both, 4 the custom text; any other
            ' value, or an empty custom text, sends no alert.
            Select Case m_LocalSettings.CompletedTestMessage
                Case 0
                    submissionMessage = My.Resources.Localization.RW_TestReceivedMessage
                Case 1
                    ' Points show up to four decimals without trailing zeros, so 12.5 prints as
                    ' 12.5 and 3 as 3.
                    submissionMessage = DisplayString(My.Resources.Localization.RW_PointsMessage, Format(client.Participant.RunningPoints(), "0.####"))
                Case 2
                    submissionMessage = DisplayString(My.Resources.Localization.RW_PercentMessage, CalculatePercentage(client))
                Case 3
                    submissionMessage = DisplayString(My.Resources.Localization.RW_PointPercentMessage, Format(client.Participant.RunningPoints(), "0.####"), CalculatePercentage(client))
                Case 4
                    submissionMessage = m_LocalSettings.CustomMessage
            End Select

            If Not String.IsNullOrEmpty(submissionMessage) Then _responseWareSession.SendParticipantAlert(client.deviceId, submissionMessage)
        ElseIf client.State < TestClient.TestLoginState.AcceptedTest Then
            'Test submitted before it started, strange, but not a problem.
            TTLog.LogTrace(TTLog.LogEventType.ParticipantProblem, "Received test submit before test was assigned", DeviceId)
        Else
            'Test submitted after it was previously submitted, this is normal when someone closes our app
            '   but they intentionally want it open.
            TTLog.LogTrace(TTLog.LogEventType.ParticipantProblem, "Received test submit after test was already submitted", DeviceId)
        End If
    End Sub

    ''' <summary>
    ''' ResponseWareSessionUserInfoReceived: When a student gets the test for the first time, user is prompted to enter user info
    ''' </summary>
    ''' <param name="deviceID"></param>
    ''' <param name="firstName"></param>
    ''' <param name="lastName"></param>
    ''' <param name="userID"></param>
    ''' <param name="email"></param>
    ''' <remarks></remarks>
    Private Sub ResponseWareSessionUserInfoReceived(ByVal deviceID As String, ByVal firstName As String, ByVal lastName As String, ByVal userID As String, ByVal email As String) Handles _responseWareSession.UserInfoReceived
        ' Copies the four user fields onto the client found for the device, overwriting any
        ' earlier values.
        Dim client As TestClient = TestClient.FindClient(deviceID)
        client.UserId = userID
        client.firstName = firstName
        client.lastName = lastName
        client.email = email
    End Sub

#End Region

#Region "Reactivate TestClients"
    ' If SmartResponse devices are suspended during the test,
    ' after their releases, classes suspend (BS19) and responses aren't accepted.
    ' Therefore they need to be notified by app and re-realse them.
    ' Use ClientSendRequest to notify their releases when devices' response status is not accepted.

    ''' <summary>
    ''' When a SmartResponse device response status is not OK, notify ResponseWareSession can be proceeded. 
    ''' </summary>
    ''' <param name="client"></param>
    ''' <param name="ErrorText"></param>
    ''' <remarks></remarks>
    Private Sub ClientSendRequest(ByVal client As TestClient, Optional ByVal ErrorText As String = Nothing)
        ' Check status
        Select Case client.State

            ' Only assigned or accepted clients get an assignment message; other states are left
            ' alone.
            Case TestClient.TestLoginState.AssignedTest, _
                      TestClient.TestLoginState.AcceptedTest
                'Check version assigned to the device
                If client.Version Is Nothing Then
                    'version is nothing, so don't pass a code name to responseware
                    _responseWareSession.TestAssignment(client.deviceId, Nothing)
                Else
                    ' The version is sent as SourceID, a dot and the code, the same form as the
                    ' uploaded test guid, so the device is pointed at the matching definition.
                    _responseWareSession.TestAssignment(client.deviceId, m_oSession.SourceID & "." & client.Version.Code)
                End If

                'Change test state
                If _responseWareSession.TestState = ResponseWareSelfPaced.TestStatus.Started Then
                    ' When the session is already running, the client moves straight to started
                    ' instead of waiting for its first response.
                    client.StartTest()
                End If

        End Select
    End Sub
#End Region

#Region "Recovery"
    Private Sub ResponseWareSession_StartingRecovery(ByRef versionAssignmentWaitingMessage As String) Handles _responseWareSession.StartingRecovery
        ' Shows the recovery progress text using the shared recoveryLock value that EndingRecovery
        ' later passes to the stop call.
        Turning.Repository.Repository.RaiseStartProgress(My.Resources.Localization.RW_RecoveryDialog, False, False, recoveryLock)
        ' The ByRef argument hands back the text devices see while waiting for a version.
        versionAssignmentWaitingMessage = My.Resources.Localization.RW_WaitingForTestStart
    End Sub

    Private Sub ResponseWareSession_EndingRecovery() Handles _responseWareSession.EndingRecovery
        Turning.Repository.Repository.RaiseStopProgress(recoveryLock)
    End Sub

    ''' <summary>
    ''' Checks run in order and the first failure wins: no session or no questions, then existing
    ''' responses, then a list that is not auto; only a loaded, unanswered auto-list session reports
    ''' Success.
    ''' </summary>
    Private Sub ResponseWareSession_VerifyState(ByRef result As ResponseWareSelfPaced.RecoveryResult) Handles _responseWareSession.VerifyState
        If m_oSession Is Nothing OrElse m_oSession.QuestionCount = 0 Then
            result = ResponseWareSelfPaced.RecoveryResult.NoQuestionList
            Return
        End If
        If m_oSession.HasResponses Then
            result = ResponseWareSelfPaced.RecoveryResult.ExistingSessionData
            Return
        End If
        If m_oSession.IsAutoList = False Then
            result = ResponseWareSelfPaced.RecoveryResult.NotAutoList
            Return
        End If
        result = ResponseWareSelfPaced.RecoveryResult.Success
    End Sub

    ''' <summary>
    ''' Maps a test guid and question position back to a question GUID: with SourceID S, S.MASTER
    ''' uses the session's question at that index and S.B uses version B's question; an unknown
    ''' prefix or version leaves questionGuid unchanged.
    ''' </summary>
    Private Sub ResponseWareSession_GetQuestionGuid(ByVal version As String, ByVal questionIndex As Integer, ByRef questionGuid As String) Handles _responseWareSession.GetQuestionGuid
        If version.StartsWith(m_oSession.SourceID) Then
            Dim versionCode As String = version.Replace(m_oSession.SourceID & ".", String.Empty)
            If versionCode = "MASTER" Then
                questionGuid = PublicMethods.ShowGUID(m_oSession.Question(questionIndex).GUID)
            Else
                If m_oSession.Version(versionCode) IsNot Nothing Then
                    questionGuid = PublicMethods.ShowGUID(m_oSession.Version(versionCode).Questions(questionIndex).Base.GUID)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares recovered test data with the current session: unversioned needs one MASTER entry
    ''' with an equal question count, versioned needs one entry per uploaded version, each naming an
    ''' existing version of this source with the same question count.
    ''' </summary>
    Private Sub ResponseWareSession_VerifyQuestions(ByVal testData As TestMappings, ByRef result As ResponseWareSelfPaced.RecoveryResult) Handles _responseWareSession.VerifyQuestions
        Dim versionCount As Integer = m_oSession.VersionCount
        If versionCount = 0 Then
            If testData.versions(0).guid <> m_oSession.SourceID & ".MASTER" Then
                result = ResponseWareSelfPaced.RecoveryResult.DoesNotMatch
                Return
            End If
            If testData.versions.Count <> 1 Then
                result = ResponseWareSelfPaced.RecoveryResult.DoesNotMatch
                Return
            End If
            If m_oSession.QuestionCount <> testData.versions(0).ids.Count Then
                result = ResponseWareSelfPaced.RecoveryResult.DoesNotMatch
                Return
            End If
        Else
            ' Clamp mirrors PrepareTest: a 12-version session uploaded 10 tests, so 10 entries are
            ' expected.
            If versionCount > MAX_RESPONSEWARE_VERSIONS Then versionCount = MAX_RESPONSEWARE_VERSIONS

            If versionCount <> testData.versions.Count Then
                result = ResponseWareSelfPaced.RecoveryResult.DoesNotMatch
                Return
            End If

            Dim parts() As String
            Dim version As TTSessionLibrary.TTVersion

            For index As Integer = 0 To versionCount - 1
                ' Split with a limit of 2 cuts only at the first dot, so a code containing dots
                ' stays whole: S.A.1 gives S and A.1.
                parts = Split(testData.versions(index).guid, ".", 2)
                version = m_oSession.Version(parts(1))
                ' Versions are matched by code, not position, so entries need not follow the
                ' session's version order, but both source prefix and code must match.
                If version Is Nothing OrElse parts(0) <> m_oSession.SourceID Then
                    result = ResponseWareSelfPaced.RecoveryResult.DoesNotMatch
                    Return
                End If
                If version.QuestionCount <> testData.versions(index).ids.Count Then
                    result = ResponseWareSelfPaced.RecoveryResult.DoesNotMatch
                    Return
                End If
            Next
        End If

        result = ResponseWareSelfPaced.RecoveryResult.Success
    End Sub

    ''' <summary>
    ''' Recovery has no saved settings, so fixed defaults apply: logged in, UserIDLogin set to 2, no
    ''' time limit with a one hour nominal end, the plain received message, no custom text and no
    ''' prompt before display.
    ''' </summary>
    Private Sub SetupDefaultRecoveryState()
        HasLoggedIn = True
        m_LocalSettings.UserIDLogin = 2
        m_LocalSettings.TimeLimit = 0
        m_LocalSettings.Hours = 1
        m_LocalSettings.Minutes = 0
        m_LocalSettings.EndTime = Now.AddHours(1)
        m_LocalSettings.CompletedTestMessage = 0
        m_LocalSettings.CustomMessage = ""
        m_LocalSettings.PromptBeforeDisplaying = False

        'The test duration and end time can not be restored accurately (except through a 
        'lot of calculations.  It is probably not worth the time/effort to do so and it 
        'adds a lot of variables to the recovery protocol.  So the timer will either be 
        'uncontrolled (when the state isn't polling) or count forever (when the state is 
        'polling).  It will be controleld when the state is ended.
        oTestDuration = TimeSpan.Zero
        oTestEndTime = DateTime.MinValue
        ' Recomputed after the duration and end time are reset so the main form reflects the new
        ' values.
        m_ofrmMain.CalculateTimeRemaining()

        bTimerSet = False
    End Sub

    ''' <summary>
    ''' Applies the defaults, then switches the main form into the mode that matches the recovered
    ''' state; any other state gets only the defaults.
    ''' </summary>
    Private Sub ResponseWareSession_BuildState(ByVal state As ResponseWareSelfPaced.TestStatus, ByRef result As ResponseWareSelfPaced.RecoveryResult) Handles _responseWareSession.BuildState
        'At this time only the state, local settings, and opened data is recovered.
        SetupDefaultRecoveryState()

        Select Case state
            Case ResponseWareSelfPaced.TestStatus.EnteringTest
                'To accpet loginls, we need to prepare the temp list as well the form.
                m_ofrmMain.StartAcceptingLoginsMode()
            Case ResponseWareSelfPaced.TestStatus.Started
                m_ofrmMain.StartPollingMode()
            Case ResponseWareSelfPaced.TestStatus.Ended
                'Leave polling mode but allow recording should be all 
                m_ofrmMain.EndPolling(False)
        End Select
    End Sub

    ''' <summary>
    ''' Regenerates definitions from the current session, appends them to the caller's list and
    ''' rebuilds the question id lookups as StartTest does; PrepareTest also calls
    ''' TestClient.ClearClients here.
    ''' </summary>
    Private Sub ResponseWareSession_BuildTests(ByVal testData As List(Of RWTestDefinition), ByRef result As ResponseWareSelfPaced.RecoveryResult) Handles _responseWareSession.BuildTests
        tests = PrepareTest(m_oSession)
        TTVersionExtends.ClearVersionQuestionLookups()
        For Each version As TTSessionLibrary.TTVersion In m_oSession.Versions
            TTVersionExtends.BuildQuestionIdLookup(version)
        Next
        For Each test As RWTestDefinition In tests
            testData.Add(test)
        Next
    End Sub

    ''' <summary>
    ''' Clears tracked clients, then copies name, email and user id onto each device FindClient
    ''' resolves; devices for which it returns Nothing are skipped.
    ''' </summary>
    Private Sub ResponseWareSession_RecoverClients(ByVal devices As List(Of ParticipantInfo), ByRef result As ResponseWareSelfPaced.RecoveryResult) Handles _responseWareSession.RecoverClients
        Dim client As TestClient

        TestClient.ClearClients()
        For Each device As ParticipantInfo In devices
            client = TestClient.FindClient(device.deviceId)
            If client IsNot Nothing Then
                client.firstName = device.firstName
                client.lastName = device.lastName
                client.email = device.email
                client.UserId = device.userId
            End If
        Next

    End Sub

    ''' <summary>
    ''' Two passes: first restore recorded assignments by splitting the version guid at its first
    ''' dot, then give every client still unassigned a random version within the cap and send it its
    ''' assignment.
    ''' </summary>
    Private Sub ResponseWareSession_RecoverVersionAssignments(ByVal assignments As List(Of VersionAssignment), ByRef result As ResponseWareSelfPaced.RecoveryResult) Handles _responseWareSession.RecoverVersionAssignments
        Dim client As TestClient
        Dim parts() As String

        For Each assignment As VersionAssignment In assignments
            client = TestClient.FindClient(assignment.deviceId)
            If client.State < TestClient.TestLoginState.AssignedTest Then
                If m_oSession.HasVersions Then
                    parts = Split(assignment.version, ".", 2)
                    ' Only the part after the first dot is used as the code, so S.B looks up
                    ' version B.
                    client.AssignTest(m_oSession.Version(parts(1)))
                Else
                    client.AssignTest(Nothing)
                End If
            End If
        Next
        ' Clients restored in the first pass are already at AssignedTest and are skipped here, so
        ' only newly assigned clients are sent a request.
        For Each client In TestClient.Clients
            If client.State < TestClient.TestLoginState.AssignedTest Then
                If m_oSession.HasVersions Then
                    If m_oSession.VersionCount > MAX_RESPONSEWARE_VERSIONS Then
                        'Cap the number of versions
                        client.AssignTest(m_oSession.Version(randomVersion.Next(0, MAX_RESPONSEWARE_VERSIONS)))
                    Else
                        client.AssignTest(m_oSession.Version(randomVersion.Next(0, m_oSession.VersionCount)))
                    End If
                Else
                    client.AssignTest(Nothing)
                End If
                ClientSendRequest(client)
            End If

        Next

    End Sub
#End Region


End Module
