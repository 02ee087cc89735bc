Imports PPTAddin
Imports PP = Microsoft.Office.Interop.PowerPoint

''' <summary>The slide show with the main program at the other end of the pipe.</summary>
<Collection("addin")>
Public Class ShowTests
    ''' <summary>
    ''' Shared add-in fixture; it records the messages the add-in sends over the pipe, plays the
    ''' main program's replies and sends its messages.
    ''' </summary>
    Private ReadOnly fx As AddinFixture

    Public Sub New(fixture As AddinFixture)
        fx = fixture
        ' The show tests need the pipe to the main program, so each test first waits until the
        ' server has been found.
        Assert.True(fx.WaitFor(Function() ControlModule.ServerFound), "ServerFound")
    End Sub

    ''' <summary>
    ''' Number of messages of one kind recorded so far. Tests take this count before acting and then
    ''' wait for it to grow, so that messages from earlier tests cannot satisfy the wait.
    ''' </summary>
    Private Function Count(ByVal id As ClientMessages) As Integer
        Return fx.MessagesOf(id).Count
    End Function

    ''' <summary>
    ''' Fails unless a message of the kind arrives beyond the given count within WaitFor's time, and
    ''' then returns the newest one.
    ''' </summary>
    Private Function WaitForMessage(ByVal id As ClientMessages, ByVal before As Integer) As TTMessage
        Assert.True(fx.WaitFor(Function() Count(id) > before), "message " & id.ToString())
        Return fx.MessagesOf(id).Last()
    End Function

    <Fact>
    Public Sub PollingSlide_OpensPolling_ShowsLiveAndFinalResults_ThenAdvances()
        NewPresentation(fx)
        Dim s = Click(fx, "TrueFalse")
        ' The LiveCharting tag lets results that arrive while polling redraw the chart.
        fx.OnUI(Sub() s.Tags.Add("LiveCharting", "True"))
        Dim polls = Count(ClientMessages.ClientMessage_StartPolling), ends = Count(ClientMessages.ClientMessage_EndPolling)
        ' A redraw is detected by the chart fill's picture file changing from this starting value.
        Dim before = FillPicture(fx, s, "TPChart")

        fx.OnUI(Sub() fx.Host.StartSlideShow())
        ' Polling opens by itself on the slide: the question goes to the main program.
        Dim start = WaitForMessage(ClientMessages.ClientMessage_StartPolling, polls)
        ' The question sent holds the True/False slide's answer text, and the slide index is 1
        ' because it is the only slide in the new presentation.
        Assert.Contains("True Text", start.Value("Question"))
        Assert.Equal("1", start.Value("SlideIndex"))
        Assert.Equal("True", start.Value("HasChart"))
        Assert.True(fx.WaitFor(Function() CType(TPSlides.g_oCurrentShowTPSlide, TPPollingSlide).IsPolling))

        ' Live results redraw the slide's chart while polling.
        fx.Send(ServerMessages.ShowResults, "Results", Results("True Text", 3, "False Text", 1))
        ' The live results, 3 against 1, must produce a new chart picture.
        Assert.True(fx.WaitFor(Function() FillPicture(fx, s, "TPChart") <> before), "chart redrawn")
        Dim live = FillPicture(fx, s, "TPChart")

        ' The main program closes polling; the add-in asks for the results and draws them.
        fx.Replies(ClientMessages.ClientMessage_EndPolling) = New Dictionary(Of String, String) From {{"Results", Results("True Text", 4, "False Text", 2)}}
        ' When the main program ends polling, the add-in replies with EndPolling and receives the
        ' final results, 4 against 2, set in Replies above.
        fx.Send(ServerMessages.PollingEnded)
        WaitForMessage(ClientMessages.ClientMessage_EndPolling, ends)
        Assert.True(fx.WaitFor(Function() Not CType(TPSlides.g_oCurrentShowTPSlide, TPPollingSlide).IsPolling))
        Assert.True(fx.WaitFor(Function() FillPicture(fx, s, "TPChart") <> live), "final chart")
        ' Receiving the results is what marks the slide with its HasResults tag.
        fx.Send(ServerMessages.M2MResultReceived, "Results", Results("True Text", 4, "False Text", 2))
        Assert.True(fx.WaitFor(Function() s.Tags("HasResults") = "True"))

        ' Advancing past the last slide ends the show, and the main program is told.
        Dim ended = Count(ClientMessages.SlideShowEnded)
        ' Next is called until no show window is left; the view is taken once, before the loop.
        fx.OnUI(Sub()
                    Dim v = fx.App.SlideShowWindows(1).View
                    Do While fx.App.SlideShowWindows.Count > 0
                        v.Next()
                    Loop
                End Sub)
        WaitForMessage(ClientMessages.SlideShowEnded, ended)
    End Sub

    <Fact>
    Public Sub Countdown_ClosesPollingWhenItRunsOut()
        NewPresentation(fx)
        Dim s = Click(fx, "MultipleChoice")
        Click(fx, "Square")
        ' A countdown of 1 is set so that it runs out soon after the show opens.
        fx.OnUI(Sub() TPCountdownTimer.SetCountdownTime(s.Shapes("TPCountdown"), 1))
        Dim ends = Count(ClientMessages.ClientMessage_EndPolling), polls = Count(ClientMessages.ClientMessage_StartPolling)
        fx.OnUI(Sub() fx.Host.StartSlideShow())
        ' The StartPolling message reports that the slide has a countdown.
        Assert.Equal("True", WaitForMessage(ClientMessages.ClientMessage_StartPolling, polls).Value("CountdownTimer"))
        WaitForMessage(ClientMessages.ClientMessage_EndPolling, ends)
        ' The countdown group's second item is its text, which reads 0:00 once the time has run
        ' out.
        Assert.Equal("0:00", fx.OnUI(Function() s.Shapes("TPCountdown").GroupItems.Item(2).TextFrame.TextRange.Text))
        ' The show is closed so that the next test starts with no show running.
        fx.OnUI(Sub() fx.App.SlideShowWindows(1).View.Exit())
    End Sub

    <Fact>
    Public Sub Leaderboard_FillsItsTableWithTheScoresTheMainProgramSends()
        NewPresentation(fx)
        Dim s = Click(fx, "TeamLeaderBoard")
        ' The main program answers the score request with Red 12 and Blue 7.
        fx.Replies(ClientMessages.TPMsg_GetTeamScores) = New Dictionary(Of String, String) From {{"Results", Results("Red", 12, "Blue", 7)}}
        fx.OnUI(Sub() fx.Host.StartSlideShow())
        ' Red, the higher score, fills row 2, the first row below the header; row 3 holds Blue,
        ' with 7 in its first column.
        Assert.True(fx.WaitFor(Function() s.Shapes("TPLeaderBoardTable").Table.Cell(2, 2).Shape.TextFrame.TextRange.Text = "Red"))
        Assert.Equal("7", fx.OnUI(Function() s.Shapes("TPLeaderBoardTable").Table.Cell(3, 1).Shape.TextFrame.TextRange.Text))
        ' The request asks for 5 scores, the same number of score rows the table was inserted
        ' with.
        Assert.Equal("5", fx.MessagesOf(ClientMessages.TPMsg_GetTeamScores).Last().Value("Count"))
        fx.OnUI(Sub() fx.App.SlideShowWindows(1).View.Exit())
    End Sub
End Class

''' <summary>Rules of the show the jobs rest on.</summary>
<Collection("addin")>
Public Class ShowRuleTests
    Private ReadOnly fx As AddinFixture

    Public Sub New(fixture As AddinFixture)
        fx = fixture
        ' The show rules also run over the pipe, so each test first waits until the server has
        ' been found.
        Assert.True(fx.WaitFor(Function() ControlModule.ServerFound), "ServerFound")
    End Sub

    <Fact>
    Public Sub MainProgramsCountdownEnd_AdvancesOnlyASlideMarkedToAutoAdvance()
        NewPresentation(fx)
        Dim first = Click(fx, "MultipleChoice")
        Click(fx, "ShortAnswer")
        ' Only the first slide is marked to advance by itself; the second slide exists so there is
        ' somewhere to advance to.
        fx.OnUI(Sub() first.Tags.Add("AutoAdvanceSlide", "True"))
        fx.OnUI(Sub() fx.Host.StartSlideShow())
        ' The current show slide can be Nothing before the show reaches the first slide, so it is
        ' checked before the cast.
        Assert.True(fx.WaitFor(Function() TPSlides.g_oCurrentShowTPSlide IsNot Nothing AndAlso CType(TPSlides.g_oCurrentShowTPSlide, TPPollingSlide).IsPolling))
        ' Ended by the response counter: polling closes, the show stays on the slide.
        fx.Send(ServerMessages.PollingEnded, "FromResponseCounter", "True")
        Assert.True(fx.WaitFor(Function() Not CType(TPSlides.g_oCurrentShowTPSlide, TPPollingSlide).IsPolling))
        ' An end coming from the response counter closes polling but leaves the show on slide 1
        ' despite the auto-advance tag.
        Assert.Equal(1, fx.OnUI(Function() fx.App.SlideShowWindows(1).View.Slide.SlideIndex))
        ' Polling again on the same slide, ended by the countdown: the slide's auto-advance moves the show on.
        fx.OnUI(Sub() fx.App.SlideShowWindows(1).View.GotoSlide(1))
        Assert.True(fx.WaitFor(Function() CType(TPSlides.g_oCurrentShowTPSlide, TPPollingSlide).IsPolling))
        fx.Send(ServerMessages.PollingEnded, "FromCountdownTimer", "True")
        ' An end coming from the countdown, on a slide marked to auto-advance, moves the show to
        ' slide 2.
        Assert.True(fx.WaitFor(Function() fx.App.SlideShowWindows(1).View.Slide.SlideIndex = 2), "advanced")
        fx.OnUI(Sub() fx.App.SlideShowWindows(1).View.Exit())
    End Sub

    <Fact>
    Public Sub BranchingRule_SendsTheShowToItsSlide_WhenTheResultsMeetIt()
        NewPresentation(fx)
        Dim first = Click(fx, "TrueFalse")
        Click(fx, "MultipleChoice")
        Click(fx, "MultipleChoice")
        ' If more than 2 chose answer 1, go to slide 3.
        fx.OnUI(Sub() first.Tags.Add("Branches", "0,1,1,1,2,3"))
        fx.OnUI(Sub() fx.Host.StartSlideShow())
        ' The main program's final results, 4 for the first answer and 1 for the second, are set
        ' up to meet the rule.
        Assert.True(fx.WaitFor(Function() CType(TPSlides.g_oCurrentShowTPSlide, TPPollingSlide).IsPolling))
        fx.Replies(ClientMessages.ClientMessage_EndPolling) = New Dictionary(Of String, String) From {{"Results", Results("True Text", 4, "False Text", 1)}}
        fx.Send(ServerMessages.PollingEnded)
        Assert.True(fx.WaitFor(Function() Not CType(TPSlides.g_oCurrentShowTPSlide, TPPollingSlide).IsPolling))
        Threading.Thread.Sleep(1000) ' lets the add-in take in the final results before the show advances
        fx.OnUI(Sub()
                    Dim v = fx.App.SlideShowWindows(1).View
                    ' Next is pressed until the show leaves slide 1, and the branch must land on
                    ' slide 3 rather than slide 2.
                    Do While v.Slide.SlideIndex = 1
                        v.Next()
                    Loop
                End Sub)
        Assert.Equal(3, fx.OnUI(Function() fx.App.SlideShowWindows(1).View.Slide.SlideIndex))
        ' All shows are ended so that no show window is left for the next test.
        fx.EndShows()
    End Sub
End Class
