' The web response channel of 011 (sign-in, sessions, options, polling, display, messages, health, reconnect, self-paced tests) against its server's stand-in.
Imports System.Net
Imports Lorvonia.MelveRen
Imports ResponseWareStandIn
Imports Turning.Repository

Public Class ResponseWareServerTests
    Implements IDisposable

    Private Const TOKEN As String = "token-ada"
    Private ReadOnly _standIn As New StandInServer()
    Private ReadOnly _instructor As StandInServer.Instructor
    Private ReadOnly _server As ResponseWareServer = ResponseWareServer.GetInstance()

    Private Class TestSettings
        Implements IMelveRenSettings
        Public Property PreferOriginalWebsockets As Boolean Implements IMelveRenSettings.PreferOriginalWebsockets
        Public Property AlwaysDisconnectOnNetworkChange As Boolean = True Implements IMelveRenSettings.AlwaysDisconnectOnNetworkChange
    End Class

    ' As the sign-in form does: the URL setting points at the stand-in, then the account's cookies sign in.
    Public Sub New()
        ' Settings is assigned through the type itself, so each constructor replaces the value
        ' left by the previous test.
        ResponseWareServer.Settings = New TestSettings()
        _instructor = _standIn.AddInstructor(TOKEN, "Ada", "Lovelace")
        ' The URL goes into the configuration first and is then passed to SetURL together with the
        ' old URL.
        Repository.TTConfig.ResponsewareUrl = _standIn.Url
        _server.SetURL(Repository.TTConfig.ResponsewareUrl, Repository.TTConfig.OldResponsewareUrl)
        ' Sign-in is asserted in the constructor, so a refused sign-in fails every test before its
        ' own steps run.
        Assert.True(_server.Authenticate(New Cookie("A_T1", TOKEN), New Cookie("I_T1", "ident")).Success)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _server.IsConnected Then _server.DestroySession()
        _standIn.Dispose()
    End Sub

    ''' <summary>
    ''' WaitFor checks every 20 ms until the condition holds or the time runs out (5000 ms by
    ''' default). It then returns one last check, so a condition that turns true at the deadline
    ''' still counts.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal milliseconds As Integer = 5000) As Boolean
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        While Not condition() AndAlso Date.Now < until
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ' The session's workers run until it ends, after the test method: xunit must not wait for them as async operations.
    Private Function StartSession() As StandInServer.Session
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Assert.True(_server.GenerateSession(Nothing).Success)
        Return _standIn.Sessions(_server.SessionId)
    End Function

    <Fact>
    Public Sub SignInWithCookiesAndStartSessionWithRandomAndReservedId()
        ' The reservation is added before the queries, so GetReservedSessions returns exactly
        ' {"ROOM42"}.
        _instructor.Reserved.Add("ROOM42")
        Assert.True(_server.GetReservedSessions().Success)
        Assert.True(_server.GetLicenseInformation().Success)
        Assert.True(_server.GetParticipantInformation().Success)
        Assert.Equal({"ROOM42"}, _server.ReservedSessions)
        Assert.True(_server.IsLicensed)
        Assert.Equal("Ada", _server.FirstName)

        Dim random As StandInServer.Session = StartSession()
        ' A fresh session has connected its channel once. The reconnect test waits for the count
        ' to reach 2.
        Assert.Equal(1, random.ChannelConnects)
        Assert.True(_server.DestroySession().Success)
        Assert.False(_standIn.Sessions.ContainsKey(random.Id))

        Assert.True(_server.GenerateSession("ROOM42").Success)
        Assert.Equal("ROOM42", _server.SessionId)
        ' Asking again for ROOM42 while it is in use fails with SESSION_IN_USE.
        Assert.Equal(ErrorCodes.SESSION_IN_USE, _server.GenerateSession("ROOM42").Failure)

        ' The result of this sign-in with a stale token is not checked. The next call fails
        ' UNAUTHORIZED, which shows requests use the cookies from the latest Authenticate.
        _server.Authenticate(New Cookie("A_T1", "stale"), New Cookie("I_T1", "ident"))
        Assert.Equal(ErrorCodes.UNAUTHORIZED, _server.GetReservedSessions().Failure)
    End Sub

    <Fact>
    Public Sub ReserveAndDeleteReservedSession()
        Assert.True(_server.CreateReservedSession("ROOM7").Success)
        Assert.True(_server.GetReservedSessions().Success)
        Assert.Contains("ROOM7", _server.ReservedSessions)

        Assert.True(_server.DeleteReservedSession("ROOM7").Success)
        Assert.True(_server.GetReservedSessions().Success)
        Assert.Empty(_server.ReservedSessions)
        ' Deleting a reservation that no longer exists fails with SESSION_NOT_FOUND.
        Assert.Equal(ErrorCodes.SESSION_NOT_FOUND, _server.DeleteReservedSession("ROOM7").Failure)
    End Sub

    <Fact>
    Public Sub ReadAndChangeSessionOptions()
        Assert.True(_server.GetSessionOptions().Success)
        Dim options As SessionOptions = _server.SessionOptions
        Assert.True(options.displayQuestion)
        options.displayQuestion = False
        options.messagingMode = "DISABLED"
        ' Both changed fields are read back below. DefaultSessionOptions then restores
        ' displayQuestion to True.
        Assert.True(_server.UpdateSessionOptions(options).Success)

        Assert.True(_server.GetSessionOptions().Success)
        Assert.False(_server.SessionOptions.displayQuestion)
        Assert.Equal("DISABLED", _server.SessionOptions.messagingMode)
        Assert.True(_server.DefaultSessionOptions().Success)
        Assert.True(_server.SessionOptions.displayQuestion)
    End Sub

    <Fact>
    Public Sub ParticipantJoinsAndTheParticipantEventArrives()
        Dim events As New List(Of RWParticipantEventInfo)
        Dim names As New List(Of String)
        ' The handlers run on the server's threads, so the test polls the lists with WaitFor
        ' instead of reading them at once.
        AddHandler _server.ParticipantEventReceived, Sub(e) events.Add(e)
        AddHandler _server.UserInfoReceived, Sub(deviceId, firstName, lastName, userId, email) names.Add(firstName & " " & lastName)
        Dim session As StandInServer.Session = StartSession()

        Assert.True(_standIn.Join(session.Id, "D1", "Grace", "Hopper"))

        Assert.True(WaitFor(Function() events.Count = 1 AndAlso names.Count = 1))
        Assert.Equal(RWParticipantEventInfo.JOINED_SESSION, events(0).EventType)
        Assert.Equal("D1", events(0).DeviceId)
        Assert.Equal("Grace Hopper", names(0))
        Assert.Equal(1, _server.ParticipantCount)
        Assert.True(WaitFor(Function() session.Pending.Count = 0))
    End Sub

    <Fact>
    Public Sub PollStartedResponseArrivesAndPollEnds()
        Dim responses As New List(Of String)
        AddHandler _server.ResponseReceived, Sub(deviceId, response, time) responses.Add(deviceId & ":" & response)
        Dim session As StandInServer.Session = StartSession()
        _standIn.Join(session.Id, "D1")
        Dim question As New RWMultipleChoiceQuestion With {.questionText = "Which?"}
        question.answers.Add(New RWAnswer With {.displayValue = "A", .transmitValue = "A"})
        question.answers.Add(New RWAnswer With {.displayValue = "B", .transmitValue = "B"})

        _server.StartPolling(question)
        Assert.True(WaitFor(Function() session.State = "PRESENTATION_POLLING"))
        Assert.Equal("Which?", CStr(session.Question("questionText")))
        Assert.True(_standIn.Respond(session.Id, "D1", "B"))
        Assert.True(WaitFor(Function() responses.Count = 1))
        Assert.Equal("D1:B", responses(0))

        _server.EndPolling(False)
        Assert.True(WaitFor(Function() session.State = "REVIEW"))
        Assert.False(_standIn.Respond(session.Id, "D1", "A"))

        ' Closing the closed poll again is answered POLLING_CLOSED, which is no failure: the session stays.
        _server.EndPolling(False)
        ' Polling starts again after the repeated close, which shows the session is still usable.
        _server.StartPolling(question)
        Assert.True(WaitFor(Function() session.State = "PRESENTATION_POLLING"))
    End Sub

    <Fact>
    Public Sub ResultsAndCorrectAnswerAreShown()
        Dim session As StandInServer.Session = StartSession()
        Dim results As New RWResults()
        results.Values.Add(New RWChartDataValue(3, 255, 0, 0, "A"))
        results.Values.Add(New RWChartDataValue(0.25, 0, 0, 255, "B"))

        _server.ShowResults(results)
        _server.ShowCorrectAnswer(New RWCorrectAnswerInfo("B"))

        ' Only CorrectAnswer is awaited. Results are read right after it, since ShowResults was
        ' sent first.
        Assert.True(WaitFor(Function() session.CorrectAnswer IsNot Nothing))
        Assert.Equal(3, CInt(session.Results("values")(0)("count")))
        Assert.Equal(0.25, CDbl(session.Results("values")(1)("percent")))
        Assert.Null(session.Results("values")(1)("count"))
        Assert.Equal("B", CStr(session.CorrectAnswer("correctAnswerList")(0)))
    End Sub

    <Fact>
    Public Sub ChatToEveryoneAndToOneParticipant()
        Dim failed As New List(Of TurningCommMessage)
        ' FailedMessageSend collects each message the server reports as not delivered, together
        ' with its result.
        AddHandler _server.FailedMessageSend, Sub(m) failed.Add(m)
        Dim session As StandInServer.Session = StartSession()
        _standIn.Join(session.Id, "D1")
        _standIn.Join(session.Id, "D2")

        ' A Nothing target sends a SESSION_CHAT_MESSAGE to all. "D1" gets a
        ' PARTICIPANT_CHAT_MESSAGE. "D9" never joined, so its send fails with
        ' PARTICIPANT_NOT_IN_SESSION.
        _server.SendChat(Nothing, "Hello all")
        _server.SendChat("D1", "Hello one")
        _server.SendChat("D9", "Nobody")

        ' Waiting for the failure comes first; the inboxes are then expected to already hold both
        ' earlier messages.
        Assert.True(WaitFor(Function() failed.Count = 1))
        Assert.Equal({"SESSION_CHAT_MESSAGE:Hello all", "PARTICIPANT_CHAT_MESSAGE:Hello one"}, session.Participants("D1").Inbox)
        Assert.Equal({"SESSION_CHAT_MESSAGE:Hello all"}, session.Participants("D2").Inbox)
        Assert.Equal(ErrorCodes.PARTICIPANT_NOT_IN_SESSION, failed(0).Result.Failure)
    End Sub

    <Fact>
    Public Sub SessionAlertReachesEveryParticipant()
        Dim session As StandInServer.Session = StartSession()
        _standIn.Join(session.Id, "D1")
        _standIn.Join(session.Id, "D2")

        _server.SendSessionAlert("Quiz in five minutes")
        _server.SendParticipantAlert("D2", "Your turn")

        ' D2 gets both alerts, so waiting for its inbox to reach 2 covers the session alert that
        ' D1 also receives.
        Assert.True(WaitFor(Function() session.Participants("D2").Inbox.Count = 2))
        Assert.Equal({"SESSION_ALERT:Quiz in five minutes"}, session.Participants("D1").Inbox)
        Assert.Equal({"SESSION_ALERT:Quiz in five minutes", "PARTICIPANT_ALERT:Your turn"}, session.Participants("D2").Inbox)
    End Sub

    <Fact>
    Public Sub HealthCheckFigures()
        StartSession()
        _standIn.HealthCheckDelay = 200
        Dim calls As Long = _server.Status.TotalCalls_HTTP

        _server.StartHealthCheck()
        Try
            Assert.True(WaitFor(Function() _server.AverageResponseTime >= 200))
        Finally
            ' The health check is stopped in Finally so it does not keep running on the shared
            ' server into the next test.
            _server.StopHealthCheck()
        End Try
        Assert.InRange(_server.AverageResponseTime, 200, 400)
        Assert.Equal("Stable", _server.SignalStrength)
        Assert.True(_server.Status.TotalCalls_HTTP > calls)
    End Sub

    <Fact>
    Public Sub RepeatedlyRefusedHealthChecksEndWithAuthenticationTimeout()
        Dim timeouts As Integer = 0
        AddHandler _server.AuthenticationTimeout, Sub() timeouts += 1
        StartSession()
        _instructor.Token = "expired"

        _server.StartHealthCheck()
        Assert.True(WaitFor(Function() timeouts = 1, 10000))
        Threading.Thread.Sleep(500)
        Assert.Equal(1, timeouts)
    End Sub

    <Fact>
    Public Sub ConnectionDropsAndIsReconnected()
        Dim events As New List(Of RWParticipantEventInfo)
        AddHandler _server.ParticipantEventReceived, Sub(e) events.Add(e)
        Dim session As StandInServer.Session = StartSession()

        ' Dropping the channel turns SignalStrength to "Reconnecting". D1 joins while the channel
        ' is down.
        _standIn.DropChannel(session.Id)
        Assert.True(WaitFor(Function() _server.SignalStrength = "Reconnecting"))
            _standIn.Join(session.Id, "D1")

        Assert.True(WaitFor(Function() session.ChannelConnects = 2, 30000))
        Assert.True(WaitFor(Function() events.Exists(Function(e) e.DeviceId = "D1") AndAlso session.Pending.Count = 0))
        Assert.True(_server.IsConnected)
        Assert.Equal("ws", _server.TransportType)
    End Sub

    <Fact>
    Public Sub SelfPacedTestPreparedUploadedStartedAndEnded()
        Dim answers As New List(Of String)
        Dim submitted As New List(Of String)
        ' _server is assigned to a ResponseWareSelfPaced variable, so the self-paced events and
        ' members belong to the same shared instance.
        Dim selfPaced As ResponseWareSelfPaced = _server
        AddHandler selfPaced.TestResponseReceived, Sub(deviceId, questionId, response, time) answers.Add(deviceId & ":" & questionId & ":" & response)
        AddHandler selfPaced.TestSubmitted, Sub(deviceId) submitted.Add(deviceId)
        Dim session As StandInServer.Session = StartSession()
        _standIn.Join(session.Id, "D1")
        Dim test As New RWTestDefinition With {.name = "Quiz", .guid = "T1"}
        ' 5,000 characters of html is accepted. The next test shows that 1,048,577 characters, one
        ' more than 1,048,576, is rejected.
        test.AddQuestion(New RWMultipleChoiceQuestion With {.guid = "G1", .questionGuid = "Q1", .questionText = "Which?", .html = New String("x"c, 5000)})

        Assert.True(selfPaced.PrepareTest("Quiz", Nothing, Nothing).Success)
        selfPaced.UploadTests(New List(Of RWTestDefinition) From {test})
        Assert.True(WaitFor(Function() selfPaced.ReadyToStart))
        Assert.Equal(1, session.ContentUploads)
        selfPaced.TestAssignment("D1", "T1")
        Assert.True(WaitFor(Function() session.Assignments.ContainsKey("D1")))
        Assert.True(selfPaced.StartTest("Thank you", "Too late").Success)
        Assert.True(_standIn.AnswerTest(session.Id, "D1", "V1Q1", True, "A"))
        Assert.True(WaitFor(Function() submitted.Count = 1))
        Assert.Equal({"D1:Q1:A"}, answers)
        Assert.True(selfPaced.EndTest("Done").Success)

        Assert.Equal("SELF_PACED_FINISHED", session.State)
        Assert.Equal(ResponseWareSelfPaced.TestStatus.Ended, selfPaced.TestState)
    End Sub

    <Fact>
    Public Sub RejectedTestsLeaveNoContentForTheNextUpload()
        Dim selfPaced As ResponseWareSelfPaced = _server
        Dim session As StandInServer.Session = StartSession()
        Dim tooLarge As New RWTestDefinition With {.name = "Big", .guid = "T0"}
        tooLarge.AddQuestion(New RWMultipleChoiceQuestion With {.guid = "G0", .questionGuid = "Q0", .questionText = "Which?", .html = New String("x"c, 1048577)})
        Dim test As New RWTestDefinition With {.name = "Quiz", .guid = "T1"}
        test.AddQuestion(New RWMultipleChoiceQuestion With {.guid = "G1", .questionGuid = "Q1", .questionText = "Which?", .html = New String("x"c, 5000)})

        Assert.True(selfPaced.PrepareTest("Quiz", Nothing, Nothing).Success)
        selfPaced.UploadTests(New List(Of RWTestDefinition) From {tooLarge})
        ' The oversized test is rejected at once, without any waiting, with status
        ' QuestionsTooLarge.
        Assert.Equal(ResponseWareSelfPaced.TestUploadStatus.QuestionsTooLarge, selfPaced.TestUpload)
        selfPaced.UploadTests(New List(Of RWTestDefinition) From {test})
        Assert.True(WaitFor(Function() selfPaced.ReadyToStart))
        Assert.Equal(1, selfPaced.TotalContentUploads)
        ' Both counts are 1, so the rejected upload left nothing behind on either side.
        Assert.Equal(1, session.ContentUploads)
    End Sub

    ' As after a restart of the program: the server still runs the self-paced test that the program then reclaims.
    <Fact>
    Public Sub SelfPacedRecoveryFailsWhenTheTestsCannotBeRebuilt()
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim session As New StandInServer.Session With {.Id = "654321", .Owner = _instructor, .State = "SELF_PACED_POLLING"}
        session.Versions.Add(Newtonsoft.Json.Linq.JObject.Parse("{""guid"": ""T1"", ""versionId"": ""V1"", ""ids"": [""V1Q1""]}"))
        _standIn.Sessions(session.Id) = session
        Dim selfPaced As ResponseWareSelfPaced = _server
        ' The program restores its state but reports that it cannot rebuild the tests.
        Dim verifyState As ResponseWareSelfPaced.VerifyStateEventHandler = Sub(ByRef result As ResponseWareSelfPaced.RecoveryResult) result = ResponseWareSelfPaced.RecoveryResult.Success
        Dim buildTests As ResponseWareSelfPaced.BuildTestsEventHandler =
            Sub(tests As List(Of RWTestDefinition), ByRef result As ResponseWareSelfPaced.RecoveryResult)
                Dim test As New RWTestDefinition With {.name = "Quiz", .guid = "T1"}
                test.AddQuestion(New RWMultipleChoiceQuestion With {.guid = "G1", .questionGuid = "Q1", .questionText = "Which?"})
                tests.Add(test)
                result = ResponseWareSelfPaced.RecoveryResult.DoesNotMatch
            End Sub
        AddHandler selfPaced.VerifyState, verifyState
        AddHandler selfPaced.BuildTests, buildTests
        Try
            Assert.True(_server.GetActiveSessions().Success)
            Dim result As ResponseWareResult = _server.ReconnectSession(session.Id, _server.ActiveSessions.Find(Function(s) s.id = session.Id).webSocketUrl)
            Assert.False(result.Success)
            ' The failure code is SELF_PACED_SESSION plus the DoesNotMatch result reported by
            ' BuildTests, and the server is left disconnected.
            Assert.Equal(CType(ErrorCodes.SELF_PACED_SESSION + ResponseWareSelfPaced.RecoveryResult.DoesNotMatch, ErrorCodes), result.Failure)
            Assert.False(_server.IsConnected)
        Finally
            ' The handlers are removed because the shared server outlives this test instance and
            ' would call them in later tests.
            RemoveHandler selfPaced.VerifyState, verifyState
            RemoveHandler selfPaced.BuildTests, buildTests
        End Try
    End Sub

End Class
