Imports PPTAddin
Imports Lorvonia.TTSessionLibrary

''' <summary>The task pane beside the slide: the question settings of the slide being edited.</summary>
<Collection("addin")>
Public Class TaskPaneTests
    Private ReadOnly fx As AddinFixture

    Public Sub New(fixture As AddinFixture)
        fx = fixture
        ' Each test here talks to the main program, so construction blocks until the add-in has
        ' found it.
        Assert.True(fx.WaitFor(Function() ControlModule.ServerFound), "ServerFound")
    End Sub

    <Fact>
    Public Sub PaneShowsTheSlidesQuestion_ACorrectAnswerSetThereIsSaved_AndGetsAnIndicator()
        NewPresentation(fx)
        Dim s = Click(fx, "TrueFalse")
        Click(fx, "TaskPane")
        Assert.True(fx.OnUI(Function() ControlModule.customTaskPane.Visible))
        Dim pane = fx.OnUI(Function() Common.questionSettingsPane)
        ' The pane's inner settings control and its question are non-public members, so they are
        ' read by reflection on the UI thread.
        Dim qs = fx.OnUI(Function() CType(pane.GetType().GetProperty("TtQuestionSettings", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pane), Control))
        Dim shown = fx.OnUI(Function() qs.GetType().GetProperty("oQuestion", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(qs))
        ' Assert.Same checks that the pane holds the very question object of the slide being
        ' edited, not an equal one.
        Assert.Same(fx.OnUI(Function() CType(TPSlides.g_oCurrentEditTPSlide, TPPollingSlide).Question), shown)

        ' Choosing "True" as the correct answer in the pane changes the slide's question.
        fx.OnUI(Sub()
                    Dim rdoTrue = CType(qs.GetType().GetProperty("rdoTrue", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(qs), RadioButton)
                    rdoTrue.Checked = True
                    ' The radio button only changes the in-memory question; SaveSlide writes it to
                    ' the slide, and the reload below proves that it was written.
                    CType(TPSlides.g_oCurrentEditTPSlide, TPPollingSlide).SaveSlide()
                End Sub)
        ' The slide is loaded afresh from the PowerPoint slide, so the answers come from what was
        ' saved, not from the pane's object.
        Dim q = fx.OnUI(Function() CType(CType(TPSlides.LoadSlide(s, True), TPPollingSlide).Question, MultiChoiceQuestion))
        ' On a true/false question, answer 0 is "True" and answer 1 is "False", so only the first
        ' is correct.
        Assert.True(q.Answers(0).IsCorrect)
        Assert.False(q.Answers(1).IsCorrect)

        ' With a correct answer the slide takes a correct-answer indicator beside it.
        Click(fx, "Checkmark")
        ' The indicator is found by its shape-name prefix, since the full name isn't fixed here.
        Assert.Contains(ShapeNames(fx, s), Function(n) n.StartsWith("CAI"))
    End Sub

    <Fact>
    Public Sub OpeningAndClosingASectionOfThePane_SendsItsStateAndThePanesPlace()
        NewPresentation(fx)
        Click(fx, "MultipleChoice")
        Click(fx, "TaskPane")
        Dim pane = fx.OnUI(Function() Common.questionSettingsPane)
        Dim qs As Object = fx.OnUI(Function() pane.GetType().GetProperty("TtQuestionSettings", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pane))
        ' The section is toggled twice, opened and then closed, and each toggle has to send one
        ' more UIPosition message than was counted before it.
        For i = 1 To 2
            Dim before = fx.MessagesOf(ClientMessages.UIPosition).Count
            fx.OnUI(Sub() qs.ScoringOptionsExpanded = Not qs.ScoringOptionsExpanded)
            Assert.True(fx.WaitFor(Function() fx.MessagesOf(ClientMessages.UIPosition).Count > before), "UIPosition sent")
        Next
        ' The last message sent has to carry the state the section has now and the pane's place as
        ' top;left;height;width.
        Dim sent = fx.MessagesOf(ClientMessages.UIPosition).Last()
        Assert.Equal(CBool(fx.OnUI(Function() qs.ScoringOptionsExpanded)), CBool(sent.Value("ScoringOptionsExpanded")))
        Assert.EndsWith(fx.OnUI(Function() String.Join(";", pane.Top, pane.Left, pane.Height, pane.Width)), sent.Value("TaskPaneLocation"))
    End Sub
End Class
