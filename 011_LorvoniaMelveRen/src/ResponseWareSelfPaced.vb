''' <summary>
''' Several events pass a ByRef argument. Handlers report their outcome through it, and the raiser
''' reads the value after the event returns.
''' </summary>
Public Interface ResponseWareSelfPaced

    'Session management data outside the test itself
    ''' <summary>
    ''' Called by TTRemote when the web service has login issues either from network problems or due to changes on the instructor's end.  Set response to either ResponseWARE.CONNECTION_ERROR or preferrably an error message recognizable by the user.
    ''' </summary>
    ''' <param name="response">Server response.  Default is "Serious Connection Error.  Please log off and log on again.</param>
    ''' <remarks></remarks>
    Event ServerDisconnected(ByRef response As String)
    ''' <summary>
    ''' Called by TTRemote during start of a test to allow completion of a blocking animation
    ''' </summary>
    ''' <param name="DeviceId"></param>
    ''' <param name="QuestionId"></param>
    ''' <param name="Response"></param>
    ''' <param name="TimeStamp"></param>
    ''' <remarks></remarks>
    Event TestResponseReceived(DeviceId As String, QuestionId As String, Response As String, TimeStamp As DateTime)
    ''' <summary>
    ''' Raised when a participant's answer to a question is removed.
    ''' </summary>
    Event TestResponseCleared(DeviceId As String, QuestionId As String, TimeStamp As DateTime)
    Event TestSubmitted(DeviceId As String)
    Event ParameterResponse(DeviceId As String, FieldId As String, Value As String)
    Event UserInfoReceived(deviceID As String, firstName As String, lastName As String, userID As String, email As String)
    Event NewParticipantEvent(newEvent As RWParticipantEventInfo)
    Event FailedMessageSend(message As TurningCommMessage)
    Event ErrorLogEvent(message As String, body As String)
    Event LogEvent(message As String, body As String)
    ''' <summary>
    ''' Called by TTRemote immediately after LoggingIn
    ''' </summary>
    ''' <param name="testName">Name of the test as passed to UploadTest</param>
    ''' <param name="loggingInMessage">Message to be shwon on the screen of the device as we log in</param>
    ''' <param name="waitingMessage">Messgae to be shown after we logged in and are waiting for the test to start</param>
    ''' <returns>Success or ResponseWareError.SELF_PACED_SESSION if the session is not properly configured or ResponseWareError.NO_QUESTION_LIST if the question list was not uploaded</returns>
    ''' <remarks></remarks>
    Function PrepareTest(testName As String, loggingInMessage As String, waitingMessage As String) As ResponseWareResult

    ''' <summary>
    ''' Called by TTRemote to start the test.  Final question will show wait a going to next screen animation before going for confirmation.
    ''' </summary>
    ''' <param name="endMessage">Message showing when the test is ended</param>
    ''' <param name="lateJoinMessage">Message to send to people who log in after the test has started when the test has not yet ended</param>
    ''' <returns>Success if successfully started, error if otherwise</returns>
    Function StartTest(endMessage As String, lateJoinMessage As String) As ResponseWareResult
    ''' <summary>
    ''' Called by TTRemote to completely close the test.  Should return to the TestReady state so that the next test can be uploaded from a different set of questions.
    ''' </summary>
    ''' <returns>Success if closed all right, error otherwise</returns>
    ''' <remarks></remarks>
    Function CloseTest() As ResponseWareResult

    ''' <summary>
    ''' Called by the ResponseWareServer soon after our server enters our test.
    ''' </summary>
    ''' <param name="result">
    ''' Should be set to RecoveryResult.Success if proper state can be recovered
    ''' Set to RecoveryResult.NotSelfPaced if the session was not set up for self-paced testing.
    ''' </param>
    ''' <remarks>
    ''' SUCCESS: Called once correctly.  Upon success, this should lead to startingXXX events.  Will remain in "Loading" indefinitely afterwards until a ClearQuestion or end test.
    ''' NOT_SELF_PACED: Called once and upon return, this will lead to a return of SELF_PACED_SESSION error from an attempted login and remain in the test                            list requiring a reset to be changed.
    ''' </remarks>
    Event VerifyState(ByRef result As RecoveryResult)
    ''' <summary>
    ''' The handler compares the server's version-to-question mappings with local data. It reports
    ''' the outcome through result.
    ''' </summary>
    Event VerifyQuestions(testData As TestMappings, ByRef result As RecoveryResult)
    ''' <summary>
    ''' The handler may replace the message text through the ByRef argument.
    ''' </summary>
    Event StartingRecovery(ByRef versionAssignmentWaitingMessage As String)
    Event EndingRecovery()
    ''' <summary>
    ''' Each recovery event reports through its ByRef result. Success is the only value that means
    ''' the step completed.
    ''' </summary>
    Event BuildState(state As TestStatus, ByRef result As RecoveryResult)
    Event BuildTests(testData As List(Of RWTestDefinition), ByRef result As RecoveryResult)
    ''' <summary>
    ''' The handler fills questionGuid for the given version and zero-or-one-based question index,
    ''' as its caller defines.
    ''' </summary>
    Event GetQuestionGuid(version As String, questionIndex As Integer, ByRef questionGuid As String)
    Event RecoverClients(devices As List(Of ParticipantInfo), ByRef result As RecoveryResult)
    Event RecoverVersionAssignments(assignments As List(Of VersionAssignment), ByRef result As RecoveryResult)
    Event RecoverResponses(ByRef result As RecoveryResult)
    ''' <summary>
    ''' Called by TTRemote when the user hits abort test. 
    ''' </summary>
    ''' <param name="message">Message to display on remote</param>
    ''' <returns>Success upon completion, error if the test didn't match the current running test</returns>
    Function EndTest(message As String) As ResponseWareResult
    ''' <summary>
    ''' Called by TTRemote when a UploadTest is clicked asks the ResponsewareServer to upload a new test.  This test must be fully uploaded before ready to activate with TTServer.PrepareTest is called.
    ''' </summary>
    ''' <param name="Name">Name of the test</param>
    ''' <param name="TestGuid">GUID of the test</param>
    ''' <param name="Description"></param>
    ''' <param name="Questions"></param>
    ''' <param name="ExtraContent"></param>
    ''' <returns>Success upon successfully initiating upload, Failure result if it already has a test that is ready to go.  Poll the TestState to see if the test is ready to activate</returns>
    ''' <remarks></remarks>
    Function UploadTest(Name As String, TestGuid As String, Description As String, Questions As List(Of RWBaseQuestion), ExtraContent As List(Of Byte())) As ResultCode
    ''' <summary>
    ''' No result is returned here. Progress is read from TestUpload, TotalContentUploads and
    ''' ContentUploadedCount.
    ''' </summary>
    Sub UploadTests(Tests As List(Of RWTestDefinition))

    ''' <summary>
    ''' asks for text entered by the user to an open text question in the queston.  Note: Should have no effect in an activity
    ''' </summary>
    ''' <param name="DeviceId">Device to send the request to</param>
    ''' <param name="FieldId">Unique identifer of this parameter instance.  Usually a questionId</param>
    ''' <param name="Text">Text of the question</param>
    ''' <param name="ErrorText">(Optional) Explains a bad answer that was entered</param>
    ''' <param name="DefaultValue">(Optional) Default value to be used</param>
    ''' <remarks>Sends asynchronous events as passed back</remarks>
    Sub SendTextParameterRequest(DeviceId As String, FieldId As String, Text As String, Optional ErrorText As String = Nothing, Optional DefaultValue As String = Nothing)

    ''' <summary>
    ''' Asks for a number entered by the user to an open numeric question in the question.  Second output is the resulted parsed number.
    ''' </summary>
    ''' <param name="DeviceId">Device to send request to.</param>
    ''' <param name="FieldId">Unique identifier for this parameter instance.  Usually a questionId</param>
    ''' <param name="Text">Text of the question</param>
    ''' <param name="ErrorText">(Optional) Explains a bad answer that was entered</param>
    ''' <param name="DefaultValue">(Optional) Default value to be used</param>
    ''' <remarks>Sends asynchronous events as passed back</remarks>
    Sub SendNumericParameterRequest(DeviceId As String, FieldId As String, Text As String, Optional ErrorText As String = Nothing, Optional DefaultValue As String = Nothing)

    ''' <summary>
    ''' Asks for a boolean response to an open boolean-based question in the question.  Possible responses are returned as string
    ''' </summary>
    ''' <param name="DeviceId">Device to send request to.</param>
    ''' <param name="FieldId">Unique identifier for this parameter instance.  Usually a questionId</param>
    ''' <param name="Text">Text of the question</param>
    ''' <param name="AcceptText">Text of the Accept button</param>
    ''' <param name="RejectText">Text of the Reject button</param>
    ''' <param name="ErrorText">(Optional) Explains a bad answer that was entered</param>
    ''' <param name="DefaultValue">(Optional) Default value to be used</param>
    ''' <remarks></remarks>
    Sub SendBooleanParameterRequest(DeviceId As String, FieldId As String, Text As String, AcceptText As String, RejectText As String, Optional ErrorText As String = Nothing, Optional DefaultValue As String = Nothing)

    ''' <summary>
    ''' Assigns the given version code to one device.
    ''' </summary>
    Sub TestAssignment(DeviceId As String, VersionCode As String)
    Sub SendSessionAlert(message As String)
    Sub SendParticipantAlert(deviceId As String, message As String)

    ''' <summary>
    ''' The test upload status.  During each upload/update, this guid is set to a unique identifier.  This guaurentees that if we prepare a test with one guid, if someone else uploads a test, we do not pick up on that new test.  It's data will replace all the existing data, but the guid we currently have read will not match and we will see a failure.
    ''' </summary>
    ReadOnly Property TestUUID As String

    ''' <summary>
    ''' Poll this after UploadTest. Negative values mean the upload did not complete.
    ''' </summary>
    ReadOnly Property TestUpload As TestUploadStatus
    ReadOnly Property RejectedQuestions As List(Of String)
    ''' <summary>
    ''' Set to true when we have current question data and self paced testing is enabled
    ''' </summary>
    ReadOnly Property ReadyToStart As Boolean
    ''' <summary>
    ''' Total number of content files we have to upload.
    ''' </summary>
    ReadOnly Property TotalContentUploads As Integer
    ''' <summary>
    ''' Total number of content files we have uploaded so far (null if we haven' built the question index
    ''' </summary>
    ReadOnly Property ContentUploadedCount As Integer

    ''' <summary>
    ''' Values move through TestStatus.
    ''' </summary>
    ReadOnly Property TestState As TestStatus
    Enum TestStatus
        None = 0
        EnteringTest = 1
        Started = 2
        Ended = 3
    End Enum
    ''' <summary>
    ''' YesNo, Numeric and Text correspond to the three Send…ParameterRequest methods. Choice has no
    ''' matching method in this interface.
    ''' </summary>
    Enum ParameterRequestType
        YesNo = 1
        Numeric = 2
        Text = 3
        Choice = 4
    End Enum
    ''' <summary>
    ''' Success is -1 so that 0 can mean NotSelfPaced. The other values equal the matching
    ''' ErrorCodes value minus 450, e.g. DoesNotMatch 5 and QUESTIONLIST_DOES_NOT_MATCH 455. Neither
    ''' set uses 4 (454).
    ''' </summary>
    Enum RecoveryResult
        Success = -1
        NotSelfPaced = 0
        NoQuestionList = 1
        ExistingSessionData = 2
        NotAutoList = 3
        DoesNotMatch = 5
    End Enum
    ''' <summary>
    ''' 0 and 1 are normal states. All failures are negative, so a check for "&lt; 0" catches every
    ''' failure kind.
    ''' </summary>
    Enum TestUploadStatus
        Inprogress = 0
        Completed = 1
        Failed = -1
        TestsTooLarge = -2
        QuestionsTooLarge = -3
    End Enum

    'Result codes for Sending Events and Termination of client
    Enum ResultCode
        ''' <summary>
        ''' Returned by UploadTest. Success only means the upload was started.
        ''' </summary>
        Success = 0
        Failure = 1
    End Enum
End Interface
