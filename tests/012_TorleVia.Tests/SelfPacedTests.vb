' Self-paced testing started as 013's polling manager starts it, with keypads on a stand-in receiver.
<Collection("selfpaced")>
Public Class SelfPacedTests
    ''' <summary>
    ''' The fixture is shared across the collection, so settings a test changes stay until the next
    ''' constructor sets them again.
    ''' </summary>
    Private ReadOnly fx As SelfPacedFixture

    Public Sub New(fixture As SelfPacedFixture)
        fx = fixture
        ' Each test starts with no login window and no time limit; a test that wants a limit sets
        ' it before fx.Start.
        fx.Settings.ShowLoginWindow = False
        fx.Settings.TKTimeLimit = ITTTKSettings.TimeLimit.NONE
    End Sub

    ''' <summary>
    ''' ControlModule.m_oSession is read again on each use, on the UI thread, so every check sees
    ''' the session object current at that moment.
    ''' </summary>
    Private ReadOnly Property Session As TTSession
        Get
            Return fx.OnUi(Function() ControlModule.m_oSession)
        End Get
    End Property

    ''' <summary>Accept Logins, the keypads join, Start Polling.</summary>
    Private Sub OpenTest(form As frmMainSelfPaced, ParamArray keypads() As Keypad)
        fx.Click("btnPoll")
        For Each k In keypads
            k.NewTest()
        Next
        ' The second click comes only once the grid holds one row per keypad, so every login has
        ' been taken before polling opens; a timeout fails here.
        Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() form.dgvParticipants.Rows.Count) = keypads.Length))
        fx.Click("btnPoll")
    End Sub

    Private Sub WaitSubmitted(k As Keypad)
        ' The participant is checked for Nothing first, since the keypad may not be known yet; the
        ' wait ends only when its submission is SubmitValid.
        Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Session.Participants(k.Id) IsNot Nothing AndAlso Session.Participants(k.Id).TestSubmitStatus = TTSubmitStatus.SubmitValid)))
    End Sub

    <Fact>
    Public Sub KeypadsLogIn_TestRunsWithATimeLimit_AnswersAreGraded()
        ' DURATION with 0 hours and 20 minutes is what the 20-minute TimeSpan below is checked
        ' against.
        fx.Settings.TKTimeLimit = ITTTKSettings.TimeLimit.DURATION
        fx.Settings.TKHours = 0
        fx.Settings.TKMinutes = 20
        Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz1", "A", "C"))
        Try
            ' Accept Logins: two keypads ask for the test and join the participant grid.
            fx.Click("btnPoll")
            Assert.Equal(TTPollingState.AcceptingLogins, fx.OnUi(Function() ResponseDevices.PollingState))
            Dim k1 As New Keypad(fx, "100001"), k2 As New Keypad(fx, "100002")
            k1.NewTest()
            k2.NewTest()
            Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() form.dgvParticipants.Rows.Count) = 2))
            ' Start polling: the 20-minute countdown runs.
            fx.Click("btnPoll")
            Assert.Equal(TTPollingState.PollingOpen, fx.OnUi(Function() ResponseDevices.PollingState))
            Assert.Equal(New TimeSpan(0, 20, 0), fx.OnUi(Function() ControlModule.oTestDuration))
            ' Each keypad submits its test; the answers are graded against the key (100 points a question).
            k1.Submit("1", "3")
            k2.Submit("2", "3")
            WaitSubmitted(k2)
            Assert.Equal(200.0, fx.OnUi(Function() Session.Participants(k1.Id).RunningPoints))
            Assert.Equal(100.0, fx.OnUi(Function() Session.Participants(k2.Id).RunningPoints))
            ' Stop polling: the session waits to be saved.
            fx.Click("btnPoll")
            Assert.Equal(TTPollingState.PollingClosed, fx.OnUi(Function() ResponseDevices.PollingState))
            ' Once polling is closed the same button offers Save.
            Assert.Equal("Save", fx.OnUi(Function() form.btnPoll.ButtonText))
        Finally
            fx.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub SavedSession_ResetEmptiesIt_ContinueBringsItBack()
        Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz2", "B"))
        Try
            Dim k As New Keypad(fx, "100011")
            OpenTest(form, k)
            k.Submit("2")
            WaitSubmitted(k)
            ' This click closes polling, so the next press of btnPoll is the Save one.
            fx.Click("btnPoll")
            ' Save: the file dialog names the .tpzx.
            Dim file = Path.Combine(Repository.SessionDirectory, "Quiz2 saved.tpzx")
            ' The Save click is handed to fx.Later and the dialog it opens is answered by the
            ' following line, with the saved file's path.
            Thread.Sleep(600)
            fx.Later(Sub() form.btnPoll.PerformClick())
            fx.AnswerFileDialog(file)
            Assert.True(SelfPacedFixture.WaitUntil(Function() IO.File.Exists(file)))
            ' After saving, the poll button is back at Accept Logins, ready for a new round.
            Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() form.btnPoll.ButtonText) = "Accept Logins"))
            ' Live Results stays open through Reset and Continue, which rebuild its grid.
            fx.Click("btnLiveResults")
            Dim monitor = fx.WaitForForm(Of frmProgressMonitor)()
            ' One row, for the single keypad, before Reset empties the grid.
            Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() monitor.dgvIndividual.Rows.Count) = 1))
            ' Reset: responses and responders are gone.
            fx.OnUi(Sub() form.mnuResetAnsKeySession.PerformClick())
            Assert.Equal(0, fx.OnUi(Function() Session.ResponderCount))
            Assert.Equal(0, fx.OnUi(Function() form.dgvParticipants.Rows.Count))
            Assert.Equal(0, fx.OnUi(Function() monitor.dgvIndividual.Rows.Count))
            ' Continue Prior Session: the saved responses come back and logins reopen.
            fx.Later(Sub() form.mnuContinuePriorSession.PerformClick())
            fx.AnswerFileDialog(file)
            Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() ResponseDevices.PollingState) = TTPollingState.AcceptingLogins))
            ' The single answer "2" against key B is right, so the restored participant again has
            ' 100 points.
            Assert.Equal(100.0, fx.OnUi(Function() Session.Participants(k.Id).RunningPoints))
            Assert.Equal(1, fx.OnUi(Function() monitor.dgvIndividual.Rows.Count))
        Finally
            fx.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub Timer_IsSet_Paused_AndGetsAMinuteMore()
        Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz3", "A"))
        Try
            ' Logins are accepted first; the timer is set from the Tools menu before the test
            ' starts.
            fx.Click("btnPoll")
            ' Tools > Set Timer: a 10-minute duration.
            fx.Later(Sub() form.mnuSetTimer.PerformClick())
            Dim timer = fx.WaitForForm(Of frmTimer)()
            fx.OnUi(Sub()
                        timer.rdoDuration.Checked = True
                        timer.txtHours.Text = "0"
                        timer.txtMinutes.Text = "10"
                        timer.btnSet.PerformClick()
                    End Sub)
            ' The set duration shows in oTestDuration before the test starts.
            Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() ControlModule.oTestDuration) = New TimeSpan(0, 10, 0)))
            ' The test starts and the countdown runs; pausing stops it.
            fx.Click("btnPoll")
            ' A value below 10 minutes shows the countdown is running.
            Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() ControlModule.oTestDuration) < New TimeSpan(0, 10, 0)))
            fx.Click("btnPauseTimer")
            ' The value is taken once paused and read again 1.5 s later; any change would mean the
            ' timer still runs.
            Dim paused = fx.OnUi(Function() ControlModule.oTestDuration)
            Thread.Sleep(1500)
            Assert.Equal(paused, fx.OnUi(Function() ControlModule.oTestDuration))
            ' A press of + adds one minute.
            fx.Press(form.btnAddTime)
            ' Exact equality with paused plus one minute holds only if nothing ticked between the
            ' pause and the press.
            Assert.Equal(paused.Add(New TimeSpan(0, 1, 0)), fx.OnUi(Function() ControlModule.oTestDuration))
        Finally
            fx.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub LiveResultsMonitor_ShowsEachParticipantsProgress()
        Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz4", "A", "B"))
        Try
            Dim k1 As New Keypad(fx, "100021"), k2 As New Keypad(fx, "100022")
            OpenTest(form, k1, k2)
            fx.Click("btnLiveResults")
            Dim monitor = fx.WaitForForm(Of frmProgressMonitor)()
            k1.Submit("1", "2")
            WaitSubmitted(k1)
            ' The individual grid has a row per participant.
            Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() monitor.dgvIndividual.Rows.Count) = 2))
            ' Both of k1's answers are marked correct; k2 has none yet.
            Dim row = Function(id As String) fx.OnUi(Function() monitor.dgvIndividual.Rows.Cast(Of DataGridViewRow).Single(
                Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) Equals(c.Value, id))))
            ' Counts the cells showing "✓" in that row, one for each answer marked correct.
            Dim marks = Function(id As String) fx.OnUi(Function() row(id).Cells.Cast(Of DataGridViewCell).Count(Function(c) Equals(c.Value, "✓")))
            Assert.True(SelfPacedFixture.WaitUntil(Function() marks(k1.Id) = 2))
            Assert.Equal(0, marks(k2.Id))
            ' Score shows beside Progress (k1: 200); the tooltip column stays hidden.
            Dim shown = fx.OnUi(Function() monitor.dgvIndividual.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).ToList())
            Dim score = shown.Single(Function(c) c.HeaderText = "Score")
            ' The neighbour is found in the list of visible columns, so hidden columns between
            ' Progress and Score don't count.
            Assert.Equal("Progress", shown(shown.IndexOf(score) - 1).HeaderText)
            ' score.Index is the column's real index, which is used to pick the cell; two right
            ' answers at 100 points each show as "200".
            Assert.Equal("200", fx.OnUi(Function() row(k1.Id).Cells(score.Index).FormattedValue))
            Assert.DoesNotContain(shown, Function(c) c.DataPropertyName = "ToolTip")
        Finally
            fx.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ClearTest_DropsOneKeypadsAnswers()
        Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz5", "A"))
        Try
            Dim k1 As New Keypad(fx, "100031"), k2 As New Keypad(fx, "100032")
            OpenTest(form, k1, k2)
            k1.Submit("1")
            k2.Submit("1")
            WaitSubmitted(k1)
            WaitSubmitted(k2)
            ' The grid's Clear Test on k1's row, confirmed.
            fx.OnUi(Sub()
                        form.dgvParticipants.ClearSelection()
                        ' ClearSelection first, so k1's row, found by the DeviceId of its bound
                        ' DataRowView, is the only one Clear Test acts on.
                        form.dgvParticipants.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(CType(r.DataBoundItem, DataRowView)("DeviceId")) = k1.Id).Selected = True
                    End Sub)
            fx.Later(Sub() form.mnuClearTest.PerformClick())
            ' "Yes" confirms the Clear Test prompt that the menu click raised.
            fx.AnswerMessage("Yes")
            Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Session.Responder(k1.Id) Is Nothing)))
            ' k1's response to the first question is gone as well as k1 itself, while k2 stays.
            Assert.Null(fx.OnUi(Function() Session.Question(0).Responses(k1.Id)))
            Assert.NotNull(fx.OnUi(Function() Session.Responder(k2.Id)))
        Finally
            fx.Finish()
        End Try
    End Sub
    <Fact>
    Public Sub SortedGrid_StatusTooltipLandsOnTheSubmittersRow()
        Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz9", "A"))
        Try
            Dim k1 As New Keypad(fx, "100061"), k2 As New Keypad(fx, "100062")
            OpenTest(form, k1, k2)
            ' The user sorts the grid by device ID, highest first: k2's row now shows above k1's.
            fx.OnUi(Sub() form.dgvParticipants.Sort(form.dgvParticipants.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "DeviceID"),
                                                    System.ComponentModel.ListSortDirection.Descending))
            k1.Submit("1")
            WaitSubmitted(k1)
            ' Rows are found by their bound DeviceId, not by position, and the tooltip of cell 5
            ' is read.
            Dim tip = Function(id As String) fx.OnUi(Function() form.dgvParticipants.Rows.Cast(Of DataGridViewRow).Single(
                Function(r) CStr(CType(r.DataBoundItem, DataRowView)("DeviceId")) = id).Cells(5).ToolTipText)
            Assert.True(SelfPacedFixture.WaitUntil(Function() tip(k1.Id) = TorleVia.My.Resources.Localization.TestReceived), "k1's row says received")
            ' k2 has not submitted, so its row must not carry the received tooltip.
            Assert.NotEqual(TorleVia.My.Resources.Localization.TestReceived, tip(k2.Id))
        Finally
            fx.Finish()
        End Try
    End Sub
End Class
