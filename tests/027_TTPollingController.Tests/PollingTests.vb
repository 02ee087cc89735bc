' BaseController as a host's controller inherits it: polling a question with the stand-in receiver's keypads, sessions, feedback.
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports LorvoniaHID
Imports Turning.Repository
Imports TTPollingController

<Collection("source")>
Public Class PollingTests
    Implements IDisposable

    Private ReadOnly _fx As SourceFixture
    Private ReadOnly _c As New HostController
    Private ReadOnly _states As New List(Of String)
    Private ReadOnly _responses As New List(Of TTResponse)

    ''' <summary>
    ''' The settings object is shared by every test in the collection, and tests here change both
    ''' flags. Each test therefore sets them back before it starts.
    ''' </summary>
    Public Sub New(fx As SourceFixture)
        _fx = fx
        fx.Settings.AllowMessaging = True
        fx.Settings.EnforceParticipantList = False
    End Sub

    ''' <summary>As the host starts its controller: settings are read here.</summary>
    Private Sub Start()
        ' A test that needs other settings changes them before calling Start, as the enforced-list
        ' test does. The handlers are attached after Initialize.
        _c.Initialize(_fx.Source, _fx.Settings)
        AddHandler _c.PollingStateChanged, Sub(t, s) _states.Add(t.ToString() & ":" & s.ToString())
        AddHandler _c.ResponseReceived, Sub(r) _responses.Add(r)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Calls EndPolling only while still polling, since several tests end it themselves.
        If _c.IsPolling Then _c.EndPolling()
        _c.Dispose(False)
    End Sub

    ''' <summary>
    ''' The question is built in a separate session. StartPolling copies it into the controller's
    ''' own session, which then holds exactly one question.
    ''' </summary>
    Private Shared Function Question(ParamArray answers() As String) As MultiChoiceQuestion
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.Text = "Best colour?"
        For Each a In answers
            q.AddAnswer(a)
        Next
        Return q
    End Function

    Private Function Press(deviceId As String, key As String) As Boolean
        ' Returns whatever Send returns. Responses are asserted straight after it with no wait, so
        ' they arrive before Send returns.
        Return _fx.Receiver.Send(HIDData.Response, deviceId, key)
    End Function

    <Fact>
    Public Sub StartPollingCopiesTheQuestionAndOpensItOnTheReceivers()
        Start()
        _c.StartPolling(Question("Red", "Blue"))

        ' StartPolling raises exactly two state changes, Opening then Open.
        Assert.Equal({"Presentation:Opening", "Presentation:Open"}, _states)
        Assert.True(_c.IsPolling)
        Assert.Equal(1, _c.CurrentSession.QuestionCount)
        Assert.Equal("Best colour?", _c.CurrentQuestion.Text)
        Assert.Equal(TTResponseSource.TPPollingMode.SingleResponse, _c.CurrentPollingMode)
    End Sub

    <Fact>
    Public Sub HotSpotQuestionWithoutAnImageOpensPolling()
        Start()
        _c.StartPolling(New TTSession(TTSessionType.DraleZa).AddQuestion(TTQuestionType.HotSpot))

        Assert.Equal({"Presentation:Opening", "Presentation:Open"}, _states)
    End Sub

    <Fact>
    Public Sub KeypressFromADeviceIsAddedToTheQuestion()
        Start()
        _c.StartPolling(Question("Red", "Blue"))

        Assert.True(Press("1A2B3C", "2"))
        ' The device was never seen before and EnforceParticipantList is False, yet its key is
        ' taken as a response.
        Assert.Equal("1A2B3C", Assert.Single(_responses).Responder.DeviceID)
        Assert.Equal(1, _c.CurrentSession.CurrentQuestion.ResponseCount)
        Assert.Equal(1, _c.ResponsesReceivedCount)
    End Sub

    <Fact>
    Public Sub SecondQuestionCountsOnlyItsOwnResponses()
        Start()
        _c.StartPolling(Question("Red", "Blue"))
        Press("1A2B3C", "1")
        _c.EndPolling()
        _c.StartPolling(Question("Red", "Blue"))
        Press("4D5E6F", "2")

        ' ResponsesReceivedCount counts only the open question, giving 1.
        ' TotalResponsesReceivedCount adds the first question's response, giving 2.
        Assert.Equal(1, _c.ResponsesReceivedCount)
        Assert.Equal(2, _c.TotalResponsesReceivedCount)
    End Sub

    <Fact>
    Public Sub EnforcedListRefusesOtherDevicesUnlessTheirUserIdIsAListedParticipantWithoutDevice()
        _fx.Settings.EnforceParticipantList = True
        Start()
        Dim list As New TTParticipantList
        ' Ada has a user ID but no device, and Bob has device B0B000. At first only Bob's press
        ' counts and AAA111 is refused.
        list.AddHeader("firstname")
        list.AddHeader("userid")
        Dim ada = list.AddParticipant()
        ada.FirstName = "Ada"
        ada.Userinfo = "ada1"
        Dim bob = list.AddParticipant()
        bob.FirstName = "Bob"
        bob.AssignDeviceID("B0B000")
        _c.ChangeParticipantList(list)
        _c.StartPolling(Question("Red", "Blue"))

        Press("B0B000", "1")
        Press("AAA111", "1")
        Assert.Equal({"B0B000"}, _responses.Select(Function(r) r.Responder.DeviceID))

        ' Ada signs in with her user ID on the unknown device; from then on it answers.
        _fx.Receiver.Send(HIDData.IDData, "AAA111", "ada1")
        Press("AAA111", "2")
        Assert.Equal({"B0B000", "AAA111"}, _responses.Select(Function(r) r.Responder.DeviceID))
    End Sub

    <Fact>
    Public Sub EndPollingTrimsUnusedTeamAnswersScoresSavesAndReportsTheQuestion()
        Start()
        Dim completed As TTQuestion = Nothing
        AddHandler _c.QuestionPollingCompleted, Sub(q) completed = q
        Dim teams As MultiChoiceQuestion = Question("Team 1", "Team 2", "Team 3", "Team 4")
        teams.Answers(1).ValueType = TTValueType.Correct
        ' With on-the-fly team assignment, EndPolling drops the answers nobody chose. Of the four
        ' answers two were picked, leaving an AnswerCount of 2.
        _c.OnTheFlyGroupOrTeamAssignment = True
        _c.StartPolling(teams)
        Press("1A2B3C", "2")
        Press("4D5E6F", "1")

        _c.EndPolling()

        Assert.Equal("Presentation:Closed", _states.Last())
        Assert.False(_c.IsPolling)
        Assert.Same(_c.CurrentSession.CurrentQuestion, completed)
        Assert.Equal(2, DirectCast(completed, MultiChoiceQuestion).AnswerCount)
        ' The device that pressed 2 scores points and the one that pressed 1 scores 0, matching
        ' the single answer marked Correct.
        Assert.True(completed.Responses("1A2B3C").Points > 0)
        Assert.Equal(0.0, completed.Responses("4D5E6F").Points)
        Assert.True(_c.HasFreshData)
        ' EndPolling also saves, so files appear in the working session folder set in
        ' HostController.Initialize.
        Assert.NotEmpty(IO.Directory.GetFiles(Repository.WorkingSessionPath))
    End Sub

    <Fact>
    Public Sub EndPollingWithoutResponsesDropsTheQuestion()
        Start()
        _c.StartPolling(Question("Red", "Blue"))
        _c.EndPolling()

        ' A question nobody answered is removed from the session and leaves no fresh data.
        Assert.Equal(0, _c.CurrentSession.QuestionCount)
        Assert.False(_c.HasFreshData)
        Assert.Equal("Presentation:Closed", _states.Last())
    End Sub

    <Fact>
    Public Sub ResetStartsAnEmptySessionWithTheListAndContinueBringsTheSavedOneBack()
        Start()
        Dim list As New TTParticipantList
        list.AddHeader("firstname")
        list.AddParticipant().FirstName = "Ada"
        _c.ChangeParticipantList(list)
        Dim changed = 0, cleared = 0
        AddHandler _c.SessionChanged, Sub() changed += 1
        AddHandler _c.MessagesCleared, Sub() cleared += 1
        _c.StartPolling(Question("Red", "Blue"))
        Press("1A2B3C", "1")
        _c.EndPolling()
        Assert.Equal(Windows.Forms.DialogResult.OK, _c.SaveSession(False))

        ' Reset keeps the participant list, raises MessagesCleared once and leaves no questions.
        ' ContinueSession then reloads the file SaveSession wrote, with its question and response.
        _c.ResetSession()
        Assert.Equal(0, _c.CurrentSession.QuestionCount)
        Assert.Equal("Ada", Assert.Single(_c.CurrentSession.ParticipantList.Participants).FirstName)
        Assert.Equal(1, cleared)

        _c.ContinueSession()
        Assert.True(_c.WasContinued)
        Assert.Equal(1, _c.CurrentSession.QuestionCount)
        Assert.Equal(1, _c.CurrentSession.CurrentQuestion.ResponseCount)
        Assert.Equal(2, changed)
    End Sub

    <Fact>
    Public Sub FeedbackIsRecordedAndRaisedOncePerDeviceAndOnlyWhenMessagingIsAllowed()
        Start()
        Dim got As New List(Of String)
        AddHandler _c.MessageReceived, Sub(d, m, t, k) got.Add(d & "|" & m & "|" & k.ToString())
        _c.StartPolling(Question("Red", "Blue"))

        ' The second ? from 1A2B3C is neither raised again nor recorded. The ? from 4D5E6F comes
        ' after AllowMessaging was turned off and is dropped, so the flag is checked as each
        ' message arrives, not only at Start.
        Press("1A2B3C", "?")
        Press("1A2B3C", "?")
        _fx.Settings.AllowMessaging = False
        Press("4D5E6F", "?")

        Assert.Equal({"1A2B3C|?|INDIVIDUAL_TO_PRESENTER"}, got)
        Assert.Equal(1, _c.CurrentSession.UserFeedBack.Count())
    End Sub
End Class
