' The slide-show jobs of the showbar, driven through the pipe as the add-in drives them.
<Collection("showbar")>
Public Class ShowbarTests
    ''' <summary>
    ''' Shared fixture for the "showbar" collection. Reads of the showbar's state in these tests go
    ''' through fx.OnUi, so they run on the showbar's own thread.
    ''' </summary>
    Private ReadOnly fx As ShowbarFixture

    ''' <summary>
    ''' xUnit builds this class once per test but passes the same collection fixture each time. A
    ''' session or window one test leaves behind can therefore still be there in the next test.
    ''' </summary>
    Public Sub New(fixture As ShowbarFixture)
        fx = fixture
    End Sub

    ''' <summary>The question XML a polling slide sends: a one-question list, as the add-in's StartPolling saves it.</summary>
    Friend Shared Function QuestionXml(slide As Guid, ParamArray answers() As String) As String
        ' The session is built only so its question list can be serialized. Answers are added in
        ' ParamArray order, so receiver key "1" picks the first answer, key "2" the second, and so
        ' on.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.Text = "Best colour?"
        ' RepollGUID is set to the slide's GUID, the same value ShowPollingSlide sends as
        ' TPSlideID. The repoll test later asks for results by this GUID.
        q.RepollGUID = slide
        For Each a In answers
            q.AddAnswer(a)
        Next
        ' The saved question list is turned into a UTF-8 string because pipe message values travel
        ' as strings.
        Return Text.Encoding.UTF8.GetString(s.SaveQuestionList().ToArray())
    End Function

    ''' <summary>The slide show starts and a polling slide comes up, as the add-in reports them.</summary>
    Friend Shared Function ShowPollingSlide(addin As AddIn, index As Integer) As Guid
        ' Each call makes a new GUID, so each call gives a new slide identity. To poll the same
        ' slide twice, keep the returned GUID and pass it to the PollSlide overload that takes a
        ' slide.
        Dim slide = Guid.NewGuid()
        addin.Send(ClientMessages.PowerPoint_StartPresentation, "Name", "Deck.pptx")
        ' Message fields are name/value string pairs in alternating order, so the index goes
        ' through CStr.
        addin.Send(ClientMessages.PowerPoint_ExitSlide, "SlideIndex", CStr(index), "SlideType", "101", "TPSlideID", slide.ToString())
        Return slide
    End Function

    Private Function IsPolling() As Boolean
        Return fx.OnUi(Function() PPTAddInShowbar.ControlModule.IsPolling)
    End Function

    <Fact>
    Public Sub PollingSlide_OpensPolling_ReceiverResponsesArrive_AndResultsGoBackToTheAddIn()
        ' Leaving the Using block disposes the add-in and drops its pipe. The slide-program test
        ' shows that dropping the pipe also disposes the showbar.
        Using addin As New AddIn(fx)
            Dim slide = ShowPollingSlide(addin, 2)
            addin.Send(ClientMessages.ClientMessage_StartPolling, "Question", QuestionXml(slide, "Red", "Blue", "Green"),
                       "SlideIndex", "2", "HasChart", "True", "ChartColors", "CORRECT", "QuestionHTML", "<p>Best colour?</p>")
            ' StartPolling is sent without a reply, so the test waits for Slide_ClosePollingPP as
            ' the sign that polling is open before it checks IsPolling.
            Assert.NotNull(addin.WaitFor(ServerMessages.Slide_ClosePollingPP))
            Assert.True(IsPolling())
            ' Asks for live results, so recorded responses come back to the add-in as ShowResults
            ' messages.
            addin.Send(ClientMessages.ClientMessage_StartLiveResultsForRenpy)

            ' Device "1A2B3C" presses key "2", which is Blue, the second of Red, Blue, Green. Send
            ' returning False would mean the press was not delivered.
            Assert.True(fx.Receiver.Send(LorvoniaHID.HIDData.Response, "1A2B3C", "2"))
            Dim live = addin.WaitFor(ServerMessages.ShowResults)
            Assert.NotNull(live)
            ' Blue sits at index 1, so Result(1) holds the single response as a count of 1.0.
            Assert.Equal(1.0, TTResults.Load(live.Value("Results")).Result(1).Count)
            Assert.Equal("1", fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_ofrmMain.lblResponses.Text))

            ' The slide closes polling: the reply carries the results, then the final results follow.
            Dim closed = addin.Request(ClientMessages.ClientMessage_EndPolling)
            ' EndPolling is a request whose reply carries the counts in answer order: Red 0, Blue
            ' 1, Green 0.
            Assert.Equal({0.0, 1.0, 0.0}, TTResults.Load(closed.Value("Results")).GetCounts())
            ' The final results arrive as a separate message after the EndPolling reply.
            Assert.NotNull(addin.WaitFor(ServerMessages.Slide_FinalResults))
            Assert.False(IsPolling())
            ' The polled question stays in the session after polling closes.
            Assert.Equal(1, fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_oSession.QuestionCount))
        End Using
    End Sub

    ''' <summary>Polls one slide to the end with these stand-in receiver key presses (device, key).</summary>
    Private Sub PollSlide(addin As AddIn, index As Integer, ParamArray presses() As String)
        ' This overload makes a fresh slide, so each call adds a new question for a new slide.
        PollSlide(addin, ShowPollingSlide(addin, index), index, presses)
    End Sub

    Private Sub PollSlide(addin As AddIn, slide As Guid, index As Integer, ParamArray presses() As String)
        ' No chart options are sent here, unlike the full polling test.
        addin.Send(ClientMessages.ClientMessage_StartPolling, "Question", QuestionXml(slide, "Red", "Blue", "Green"), "SlideIndex", CStr(index))
        Assert.NotNull(addin.WaitFor(ServerMessages.Slide_ClosePollingPP))
        ' presses must hold an even number of items. Each pair is read as device then key.
        For i As Integer = 0 To presses.Length - 1 Step 2
            Assert.True(fx.Receiver.Send(LorvoniaHID.HIDData.Response, presses(i), presses(i + 1)))
        Next
        ' Waits up to 5 s until the showbar has recorded one response per pair, for example 1 for
        ' a single pair. Without this wait, EndPolling could close the question before the presses
        ' arrive.
        Assert.True(SpinWait.SpinUntil(Function() fx.OnUi(Function() PPTAddInShowbar.ControlModule.ResponseCount) = presses.Length \ 2, 5000))
        ' Request blocks until the reply comes back, so polling is closed when this returns.
        Assert.NotNull(addin.Request(ClientMessages.ClientMessage_EndPolling))
    End Sub

    ''' <summary>
    ''' Returns the session reference itself, so comparisons such as NotSame can tell when the
    ''' session has been replaced.
    ''' </summary>
    Private Function Session() As TTSession
        Return fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_oSession)
    End Function

    <Fact>
    Public Sub SlideShowEnds_ShowbarHides_AndClosingTheSlideProgramEndsTheShowbar()
        ' This is not a Using block because the test disposes the add-in itself partway through.
        Dim addin As New AddIn(fx)
        ShowPollingSlide(addin, 1)
        Dim bar = fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_ofrmMain)
        ' The bar appears asynchronously after the slide message, so its visibility is polled for
        ' up to 10 s.
        Assert.True(SpinWait.SpinUntil(Function() fx.OnUi(Function() bar.Visible), 10000))
        ' SlideShowEnded only hides the bar. It is disposed later, when the pipe closes.
        addin.Send(ClientMessages.SlideShowEnded, "Name", "Deck.pptx")
        Assert.True(SpinWait.SpinUntil(Function() Not fx.OnUi(Function() bar.Visible), 10000))

        ' The slide program closes: it asks for the closing window, then its pipe goes.
        Dim closing = addin.Request(ClientMessages.RetrieveMessagingWindowHandle, "Files", "")
        Assert.NotEqual("", closing.Value("Handle"))
        ' Dropping the add-in's pipe should dispose the main form and clear g_oPipeServer.
        addin.Dispose()
        Assert.True(fx.OnUi(Function() bar.IsDisposed))
        Assert.Null(fx.OnUi(Function() PPTAddInShowbar.ControlModule.g_oPipeServer))
    End Sub

    <Fact>
    Public Sub SaveSession_AsksForAFileName_AndWritesTheSessionWithItsTitle()
        ' The "N" GUID format gives 32 hex digits without hyphens, so each run writes its own file
        ' in the shared session folder.
        Dim sFile = Path.Combine(Turning.Repository.Repository.SessionDirectory, "Saved " & Guid.NewGuid().ToString("N") & ".tpzx")
        Using addin As New AddIn(fx)
            ' One response is recorded, so the session holds exactly one question to save.
            PollSlide(addin, 1, "1A2B3C", "1")
            ' The answer is queued before the request because the file dialog opens while the
            ' request is being handled.
            fx.AnswerFileDialog(sFile)
            Assert.NotNull(addin.Request(ClientMessages.SaveAndUploadSession, "Files", "", "Title", "Week 1", "Subtitle", "Colours", "SaveAs", "False", "Upload", "False"))
            Assert.True(File.Exists(sFile))
            Assert.Equal(sFile, Session().FileName)
            ' The file is loaded into a fresh temporary folder so that loading touches nothing in
            ' the repository's working files.
            Dim saved = Turning.Repository.TurningFileIO.LoadSessionFile(sFile, Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")))
            Assert.Equal(1, saved.QuestionCount)
            ' Only the start of Description is checked, against the Title that was sent.
            Assert.StartsWith("Week 1", saved.Description)
        End Using
    End Sub

    <Fact>
    Public Sub ResetSession_SavesThePolledSession_AndStartsAnEmptyOne()
        Using addin As New AddIn(fx)
            PollSlide(addin, 1, "1A2B3C", "3")
            ' The old session is kept so that, after the reset, the test can check it was replaced
            ' and that its file was written.
            Dim before = Session()
            Dim reply = addin.Request(ClientMessages.ResetSession, "Files", "")
            ' The reply reports the reset as the string "True".
            Assert.Equal("True", reply.Value("Reset"))
            Assert.NotSame(before, Session())
            Assert.Equal(0, Session().QuestionCount)
            ' With auto-save on, the polled session went to the session folder first.
            Assert.True(File.Exists(before.FileName))
        End Using
    End Sub

    <Fact>
    Public Sub ContinueSession_LoadsTheChosenSessionInPlaceOfTheCurrentOne()
        ' The unique name lets the second add-in load exactly the file the first one saved.
        Dim sFile = Path.Combine(Turning.Repository.Repository.SessionDirectory, "Earlier " & Guid.NewGuid().ToString("N") & ".tpzx")
        Using addin As New AddIn(fx)
            PollSlide(addin, 1, "1A2B3C", "2")
            ' Polling two slides leaves two questions in the session.
            PollSlide(addin, 2, "1A2B3C", "1")
            fx.AnswerFileDialog(sFile)
            ' The reply is not checked. Only the file on disk matters to the second half of the
            ' test.
            addin.Request(ClientMessages.SaveAndUploadSession, "Files", "", "SaveAs", "True", "Upload", "False")
        End Using
        Using addin As New AddIn(fx)
            ' The queued dialog answer picks the saved file when INF_GetPolledFileList asks which
            ' session to continue.
            fx.AnswerFileDialog(sFile)
            Dim reply = addin.Request(ClientMessages.INF_GetPolledFileList, "Files", "")
            Assert.Equal("auto", reply.Value("participantlisttype"))
            ' The loaded session holds the two questions polled before and replaces the session
            ' the new add-in started with.
            Assert.Equal(2, Session().QuestionCount)
        End Using
    End Sub

    ''' <summary>Clicks a showbar button on the showbar's thread.</summary>
    Private Sub Click(pick As Func(Of PPTAddInShowbar.frmShowbar, ToolStripButton))
        ' OnUi takes a function, so True is returned only to satisfy it.
        fx.OnUi(Function()
                    pick(PPTAddInShowbar.ControlModule.m_ofrmMain).PerformClick()
                    Return True
                End Function)
    End Sub

    Private Function Shown(f As Func(Of Form)) As Boolean
        ' f is called again on each poll because the form field may still be Nothing until the
        ' button creates the window. The wait lasts up to 5 s.
        Return SpinWait.SpinUntil(Function() fx.OnUi(Function() f() IsNot Nothing AndAlso f().Visible), 5000)
    End Function

    <Fact>
    Public Sub ShowbarButtons_WhilePolling_OpenTheGridDisplayMonitorConnectionInfoAndMessages()
        Using addin As New AddIn(fx)
            Dim slide = ShowPollingSlide(addin, 1)
            ' Only two answers are given here.
            addin.Send(ClientMessages.ClientMessage_StartPolling, "Question", QuestionXml(slide, "Red", "Blue"), "SlideIndex", "1")
            Assert.NotNull(addin.WaitFor(ServerMessages.Slide_ClosePollingPP))
            Assert.True(fx.Receiver.Send(LorvoniaHID.HIDData.Response, "1A2B3C", "1"))

            Click(Function(bar) bar.tsbResponseGrid)
            Assert.True(Shown(Function() PPTAddInShowbar.ResponseGrids.m_oGrid))
            Click(Function(bar) bar.tsbResponseDisplay)
            Assert.True(Shown(Function() PPTAddInShowbar.ControlModule.responseDisplayBridge.ResponseDisplayForm))
            Click(Function(bar) bar.tsbParticipantMonitor)
            Assert.True(Shown(Function() PPTAddInShowbar.TPShowBar.m_frmPMonitor))
            Click(Function(bar) bar.tsbConnectionInformation)
            Assert.True(Shown(Function() PPTAddInShowbar.ControlModule.m_ofrmConnectionInfo))
            ' The messages window's panel is WPF (not run here); the window itself opens and closes.
            Click(Function(bar) bar.tsbMessageWindow)
            Assert.True(Shown(Function() PPTAddInShowbar.ControlModule.messagingBridge.MessagingForm))
            ' A second click on the grid button hides the grid that is already open.
            Click(Function(bar) bar.tsbResponseGrid)
            Assert.False(fx.OnUi(Function() PPTAddInShowbar.ResponseGrids.m_oGrid.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub ResponseGrid_ClosedByTheUser_OpensAgainFromItsButton()
        Using addin As New AddIn(fx)
            Dim slide = ShowPollingSlide(addin, 1)
            addin.Send(ClientMessages.ClientMessage_StartPolling, "Question", QuestionXml(slide, "Red", "Blue"), "SlideIndex", "1")
            Assert.NotNull(addin.WaitFor(ServerMessages.Slide_ClosePollingPP))
            Click(Function(bar) bar.tsbResponseGrid)
            Assert.True(Shown(Function() PPTAddInShowbar.ResponseGrids.m_oGrid))
            ' The grid is closed directly, as the user closing it would, on the showbar's thread.
            fx.OnUi(Function()
                        PPTAddInShowbar.ResponseGrids.m_oGrid.Close()
                        Return True
                    End Function)
            ' Shown reads m_oGrid afresh, so a grid made anew by this click also counts.
            Click(Function(bar) bar.tsbResponseGrid)
            Assert.True(Shown(Function() PPTAddInShowbar.ResponseGrids.m_oGrid))
        End Using
    End Sub

    <Fact>
    Public Sub TwelveResults_AreShownOnTwoPagesOfSix()
        Using addin As New AddIn(fx)
            ShowPollingSlide(addin, 1)
            ' The twelve results are named "Word 1" to "Word 12".
            Dim results = New TTResults().GenerateResultsFor(Enumerable.Range(1, 12).Select(Function(i) "Word " & i).ToArray(), False)
            Dim label = fx.OnUi(Function()
                                    Dim bar = PPTAddInShowbar.ControlModule.m_ofrmMain
                                    ' The page argument 0 asks for the first page. Twelve results
                                    ' at six per page make two pages, and page 0 is labelled "1 of
                                    ' 2".
                                    bar.SetPagedResults(New TTSession(TTSessionType.DraleZa).AddQuestion(TTQuestionType.ShortAnswer), results, 0)
                                    Return bar.lblPage.Text
                                End Function)
            Assert.Equal("1 of 2", label)
        End Using
    End Sub

    <Fact>
    Public Sub AnonymousButton_MakesThePolledQuestionAnonymous_AndTellsTheAddIn()
        Using addin As New AddIn(fx)
            Dim slide = ShowPollingSlide(addin, 1)
            addin.Send(ClientMessages.ClientMessage_StartPolling, "Question", QuestionXml(slide, "Red", "Blue"), "SlideIndex", "1")
            Assert.NotNull(addin.WaitFor(ServerMessages.Slide_ClosePollingPP))
            ' The anonymous button acts on the question being polled and sends a command to the
            ' add-in.
            Click(Function(bar) bar.tsbAnonymous)
            Assert.Equal("BEGINANONYMOUS", addin.WaitFor(ServerMessages.PresenterWareCommand).Value("Command"))
            ' The current question's Anonymous flag is set on the showbar's side.
            Assert.True(fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_oSession.CurrentQuestion.Anonymous))
            Assert.True(Shown(Function() PPTAddInShowbar.ControlModule.m_ofrmAnonymousQuestion))
            ' A response given after the switch still counts toward the results.
            Assert.True(fx.Receiver.Send(LorvoniaHID.HIDData.Response, "1A2B3C", "2"))
            Dim closed = addin.Request(ClientMessages.ClientMessage_EndPolling)
            Assert.Equal(1, TTResults.Load(closed.Value("Results")).Responses)
            ' Closing an anonymous question drops who answered.
            Assert.NotNull(addin.WaitFor(ServerMessages.Slide_FinalResults))
            ' LastQuestion is checked because polling has closed. Every response kept in it has a
            ' Responder of Nothing.
            Assert.True(fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_oSession.LastQuestion.Responses.All(Function(r) r.Responder Is Nothing)))
        End Using
    End Sub

    <Fact>
    Public Sub ReportsAndStandards_OpenForTheAddIn_AndAnswerOnceClosed()
        Using addin As New AddIn(fx)
            PollSlide(addin, 1, "1A2B3C", "1")
            ' The handler closes the reports window once it is shown, so the DLG_Reports request
            ' can get its reply.
            fx.Answer(Function(f) TypeOf f Is PPTAddInShowbar.frmReports, Sub(f) f.Close())
            Assert.NotNull(addin.Request(ClientMessages.DLG_Reports))

            ' The add-in sends its question list; the standards window edits it and it comes back.
            fx.Answer(Function(f) TypeOf f Is PPTAddInShowbar.frmTPStandards, Sub(f) f.Close())
            ' This session plays the part of the add-in's question list. It is sent as an XML
            ' string, and the edited copy comes back in UpdatedSession.
            Dim sent As New TTSession(TTSessionType.DraleZa)
            sent.AddQuestion(TTQuestionType.SingleResponse).Text = "Best colour?"
            Dim reply = addin.Request(ClientMessages.DLG_Standards, "Session", sent.GetXMLString())
            Assert.Contains("Best colour?", reply.Value("UpdatedSession"))
        End Using
    End Sub

    <Fact>
    Public Sub RepollButton_PollsTheSlideAgain_AndTheSlideThenShowsItsLatestResults()
        Using addin As New AddIn(fx)
            ' The slide GUID is kept so both polls refer to the same slide.
            Dim slide = ShowPollingSlide(addin, 3)
            PollSlide(addin, slide, 3, "1A2B3C", "1")
            ' The repoll button becomes enabled only after the first poll ends, so the test waits
            ' up to 5 s for it.
            Assert.True(SpinWait.SpinUntil(Function() fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_ofrmMain.tsbRepoll.Enabled), 5000))
            Click(Function(bar) bar.tsbRepoll)
            Assert.Equal("REPOLL", addin.WaitFor(ServerMessages.PresenterCommand).Value("Command"))
            ' The add-in runs the slide again; the same keypad now picks the third answer.
            PollSlide(addin, slide, 3, "1A2B3C", "3")
            ' Asking by the slide's GUID returns the latest poll's counts, {0,0,1}, not the first
            ' poll's {1,0,0}.
            Dim results = addin.Request(ClientMessages.ClientMessage_EndPollingRelay, "QuestionID", slide.ToString())
            Assert.Equal({0.0, 0.0, 1.0}, TTResults.Load(results.Value("Results")).GetCounts())
            ' Both polls stay in the session as two questions.
            Assert.Equal(2, Session().QuestionCount)
        End Using
    End Sub

    <Fact>
    Public Sub AddInConnects_ShowbarIsUp_AndAppearsOnAPollingSlide()
        Using addin As New AddIn(fx)
            ' The main form exists as soon as the add-in connects, before any slide is shown.
            Assert.NotNull(fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_ofrmMain))
            addin.Send(ClientMessages.PowerPoint_StartPresentation, "Name", "Deck.pptx")
            addin.Send(ClientMessages.PowerPoint_ExitSlide, "SlideIndex", "2", "SlideType", "101", "TPSlideID", Guid.NewGuid().ToString())
            Assert.True(SpinWait.SpinUntil(Function() fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_ofrmMain.Visible), 10000))
        End Using
    End Sub
End Class
