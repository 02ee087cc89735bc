' Polls started from the bar as the user starts them, with key presses from the stand-in receiver.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports SyraTix

''' <summary>
''' The xUnit collection "bar" keeps these tests from running in parallel with the other bar tests,
''' and gives them the same BarFixture instance.
''' </summary>
<Collection("bar")>
Public Class PollingTests
    Inherits BarTestBase

    ''' <summary>
    ''' xUnit passes in the collection's fixture, and the base class keeps it for the helpers used
    ''' below.
    ''' </summary>
    Public Sub New(fx As BarFixture)
        MyBase.New(fx)
    End Sub

    <Fact>
    Public Sub QuickMultipleChoiceCountsTheResponsesAsTheyArrive()
        ' Holds the response label's text before any press and after each press, then a final
        ' "question count IsPolling" entry taken once the poll button has ended the poll.
        Dim counts As New List(Of String)
        ' Holds the answer texts of the question being polled, read while the poll is still open.
        Dim answers As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub() Bar.mnu4Answer.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     ' Read before any key press, so the label should still show "0".
                     counts.Add(Bar.lblResponses.Text)
                     ' Each keypad has its own id, so the second press from "4D5E6F" raises the
                     ' count to 2 instead of replacing the first response.
                     Press("1A2B3C", "2")
                     counts.Add(Bar.lblResponses.Text)
                     Press("4D5E6F", "3")
                     counts.Add(Bar.lblResponses.Text)
                     ' The cast holds because a quick poll from the 4-answer menu is a
                     ' multiple-choice question; the assertion expects four answers.
                     answers.AddRange(CType(AnywhereObject.CurrentQuestion, MultiChoiceQuestion).Answers.Select(Function(a) a.Text))
                 End Sub),
            [Do](Sub() Bar.btnPoll.PerformClick()),
            [Do](Sub() counts.Add(AnywhereObject.CurrentSession.QuestionCount & " " & AnywhereObject.IsPolling)))
        ' Traced: "0" before the presses, "1" and "2" after them, then "1 False" once the poll
        ' button ends the poll, leaving one question in the session.
        Assert.Equal({"0", "1", "2", "1 False"}, counts)
        Assert.Equal(4, answers.Count)
    End Sub

    <Fact>
    Public Sub TenAnswerMenuPollsTenAnswersAndStopPollingKeepsTheAnsweredQuestion()
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub() Bar.mnu10Answer.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     ' While the poll is open, the expected "10 True False" means ten answers, a
                     ' visible Stop Polling item and a disabled 2-answer item.
                     seen.Add(AnywhereObject.CurrentQuestion.Base.AnswerCount & " " & Bar.mnuStopPolling.Available & " " & Bar.mnu2Answer.Enabled)
                     ' Key "0" is accepted as a response here, as the response count of 1 in the
                     ' second entry shows.
                     Press("1A2B3C", "0")
                     Bar.mnuStopPolling.PerformClick()
                     ' After Stop Polling, the expected "False 1 1 True" means polling has ended,
                     ' the question stays in the session with its one response, and the answer
                     ' menus are enabled again.
                     seen.Add(AnywhereObject.IsPolling & " " & AnywhereObject.CurrentSession.QuestionCount & " " & AnywhereObject.CurrentSession.Question(0).ResponseCount & " " & Bar.mnu2Answer.Enabled)
                 End Sub))
        Assert.Equal({"10 True False", "False 1 1 True"}, seen)
    End Sub

    <Fact>
    Public Sub QuestionListPollsTheSelectedQuestionAndMovesOnToTheNext()
        ' Two questions give a list of three items, the third being the Blank entry named further
        ' down.
        Dim file = QuestionListFile("Colours", "Best colour?", "Best fruit?")
        Dim seen As New List(Of String)
        RunBar(file, Repository.Auto,
            [Do](Sub()
                     ' The items are numbered, so the first entry reads "1) Best colour?".
                     seen.Add(Bar.cmbQuestionList.Items.Count & " " & Bar.cmbQuestionList.Text)
                     Bar.btnPoll.PerformClick()
                 End Sub),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     seen.Add(AnywhereObject.CurrentQuestion.Text)
                     Press("1A2B3C", "1")
                     ' Ending the first poll moves the selection to index 1, the next question.
                     Bar.btnPoll.PerformClick()
                     seen.Add(Bar.cmbQuestionList.SelectedIndex & " " & Bar.cmbQuestionList.Text)
                     ' This click starts the newly selected question, so the session now holds two
                     ' questions.
                     Bar.btnPoll.PerformClick()
                     seen.Add(AnywhereObject.CurrentQuestion.Text & " " & AnywhereObject.CurrentSession.QuestionCount)
                     Press("1A2B3C", "2")
                     ' Ending the last question moves the selection to index 2, the Blank entry,
                     ' and the session still holds two questions.
                     Bar.btnPoll.PerformClick()
                     ' After the last question the Blank entry is selected: the poll button then polls a quick question.
                     seen.Add(Bar.cmbQuestionList.SelectedIndex & " " & AnywhereObject.CurrentSession.QuestionCount)
                 End Sub))
        ' Each entry follows the steps above in order: list state, first question, selection moved
        ' on, second question with count 2, Blank selected with count 2.
        Assert.Equal({"3 1) Best colour?", "Best colour?", "1 2) Best fruit?", "Best fruit? 2", "2 2"}, seen)
    End Sub

    <Fact>
    Public Sub QuestionListRefreshedAfterItsQuestionsAreRemovedHasNoCurrentQuestion()
        Dim file = QuestionListFile("Emptied", "Best colour?")
        Dim seen As New List(Of String)
        RunBar(file, Repository.Auto,
            [Do](Sub()
                     ' Empties the question list before refreshing, so the refresh has no question
                     ' left to choose as current.
                     AnywhereObject.QuestionList.Question(0).Remove()
                     TTQuestionInfo.QuestionInfo.RefreshQuestions(AnywhereObject.QuestionList)
                     ' The brackets make an empty current question visible in the recorded text.
                     seen.Add(TTQuestionInfo.QuestionInfo.Count & " [" & TTQuestionInfo.QuestionInfo.CurrentQuestion & "]")
                 End Sub))
        Assert.Equal({"0 []"}, seen)
    End Sub

    <Fact>
    Public Sub QuestionInfoResetWithAnEmptySessionKeepsTheCurrentQuestion()
        Dim file = QuestionListFile("ResetEmpty", "Best colour?")
        Dim seen As New List(Of String)
        RunBar(file, Repository.Auto,
            [Do](Sub()
                     ' The new session holds no question, and the assertion shows the reset leaves
                     ' the current question at the file's first one instead of clearing it.
                     TTQuestionInfo.QuestionInfo.ResetQuestionInfo(New TTSession(TTSessionType.QuestionList))
                     seen.Add(TTQuestionInfo.QuestionInfo.CurrentQuestion)
                 End Sub))
        Assert.Equal({"Best colour?"}, seen)
    End Sub

    <Fact>
    Public Sub CustomShortAnswerNumericAndEssayQuestionsTakeTheirResponses()
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            Once(Function() True,
                 Sub() Bar.mnuCustomQuestion.PerformClick()),
            Once(Function() Visible(Of CYVIRO.frmCustomQuestion)() IsNot Nothing,
                 Sub()
                     ' The condition above has already found the dialog visible, so this lookup
                     ' returns it again.
                     Dim dialog = Visible(Of CYVIRO.frmCustomQuestion)()
                     ' Controls.Find with True searches nested containers as well; index 0 takes
                     ' the first match.
                     dialog.Controls.Find("txtTitle", True)(0).Text = "Lunch?"
                     ' Each line of the body becomes one answer, giving "Soup,Salad".
                     dialog.Controls.Find("txtBody", True)(0).Text = "Soup" & vbCrLf & "Salad"
                     CType(dialog.Controls.Find("btnStartPolling", True)(0), IButtonControl).PerformClick()
                 End Sub),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     Dim q = CType(AnywhereObject.CurrentQuestion, MultiChoiceQuestion)
                     seen.Add(q.Text & ": " & String.Join(",", q.Answers.Select(Function(a) a.Text)))
                     ' Stores the key text "2" as the response, which is the first item of the
                     ' last entry.
                     Press("1A2B3C", "2")
                     Bar.btnPoll.PerformClick()
                     Bar.mnuShortAnswer.PerformClick()
                     ' Alpha data carries free text from the keypad, used here for the
                     ' short-answer question.
                     Fx.Receiver.Send(LorvoniaHID.HIDData.AlphaData, "1A2B3C", "BLUE")
                     ' Each poll button click ends the current question before the next menu item
                     ' starts a new kind, so each question keeps exactly the one response sent to
                     ' it.
                     seen.Add(AnywhereObject.CurrentQuestion.TPQuestionType.ToString() & " " & AnywhereObject.CurrentSession.CurrentQuestion.ResponseCount)
                     Bar.btnPoll.PerformClick()
                     Bar.mnuNumericResp.PerformClick()
                     Fx.Receiver.Send(LorvoniaHID.HIDData.MultiDigitData, "1A2B3C", "42")
                     seen.Add(AnywhereObject.CurrentQuestion.TPQuestionType.ToString() & " " & AnywhereObject.CurrentSession.CurrentQuestion.ResponseCount)
                     Bar.btnPoll.PerformClick()
                     Bar.mnuEssay.PerformClick()
                     Fx.Receiver.Send(LorvoniaHID.HIDData.AlphaData, "1A2B3C", "SUNNY DAY")
                     seen.Add(AnywhereObject.CurrentQuestion.TPQuestionType.ToString() & " " & AnywhereObject.CurrentSession.CurrentQuestion.ResponseCount)
                     Bar.btnPoll.PerformClick()
                     ' Reads the first response of every question in session order: the custom
                     ' question, then short answer, numeric and essay.
                     seen.Add(String.Join("|", AnywhereObject.CurrentSession.Questions.Select(Function(x) x.Responses(0).Response)))
                 End Sub))
        Assert.Equal({"Lunch?: Soup,Salad", "ShortAnswer 1", "Numeric 1", "Essay 1", "2|BLUE|42|SUNNY DAY"}, seen)
    End Sub

    <Fact>
    Public Sub TeamAssignmentKeepsOnlyTheTeamsUpToTheHighestChosen()
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub() Bar.mnuTeamAssignment.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     ' A team assignment offers ten answers and is flagged as a team question,
                     ' hence "10 True".
                     seen.Add(AnywhereObject.CurrentQuestion.Base.AnswerCount & " " & AnywhereObject.CurrentQuestion.Base.Team)
                     ' The highest key chosen across both keypads is 3, so ending the poll keeps
                     ' Team A to Team C.
                     Press("1A2B3C", "3")
                     Press("4D5E6F", "1")
                     Bar.btnPoll.PerformClick()
                     Dim q = CType(AnywhereObject.CurrentSession.Question(0), MultiChoiceQuestion)
                     seen.Add(String.Join(",", q.Answers.Select(Function(a) a.Text)))
                     ' The trimming is for that poll only: the next quick poll keeps all its answers.
                     Bar.mnu4Answer.PerformClick()
                     Press("1A2B3C", "1")
                     Bar.btnPoll.PerformClick()
                     ' Question(1) is the second quick poll; it keeps all four answers even though
                     ' only one was chosen.
                     seen.Add(AnywhereObject.CurrentSession.Question(1).AnswerCount.ToString())
                 End Sub))
        Assert.Equal({"10 True", "Team A,Team B,Team C", "4"}, seen)
    End Sub

    <Fact>
    Public Sub AnonymousQuestionKeepsNoDeviceWithItsResponses()
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub()
                     ' Anonymous is switched on before the 2-answer poll starts, so it applies to
                     ' that poll.
                     Bar.mnuAnonymousQuestion.PerformClick()
                     Bar.mnu2Answer.PerformClick()
                 End Sub),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     ' Expected "True True False False True": the question is anonymous, the item
                     ' stays checked but is disabled while polling, the response grid button is
                     ' off, and the overlay is shown.
                     seen.Add(AnywhereObject.CurrentQuestion.Base.Anonymous & " " & Bar.mnuAnonymousQuestion.Checked & " " & Bar.mnuAnonymousQuestion.Enabled & " " & Bar.btnResponseGrid.Enabled & " " & OverlayForm.IsVisible)
                     Press("1A2B3C", "1")
                     Bar.btnPoll.PerformClick()
                     Dim q = AnywhereObject.CurrentSession.Question(0)
                     ' Expected "1 True False False": the response is kept without its responder,
                     ' and ending the poll unchecks anonymous and hides the overlay.
                     seen.Add(q.ResponseCount & " " & (q.Responses(0).Responder Is Nothing) & " " & Bar.mnuAnonymousQuestion.Checked & " " & OverlayForm.IsVisible)
                 End Sub))
        Assert.Equal({"True True False False True", "1 True False False"}, seen)
    End Sub

End Class
