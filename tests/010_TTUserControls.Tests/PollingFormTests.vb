' The polling windows (polling test, registration, attendance) fed by the response source, the countdown and the unsaved-session dialog.
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports TTUserControls

<Collection("source")>
Public Class PollingFormTests
    ''' <summary>
    ''' xunit injects the shared fixture, so state left on _fx.Source carries over into the next
    ''' test.
    ''' </summary>
    Private ReadOnly _fx As SourceFixture

    Public Sub New(fx As SourceFixture)
        _fx = fx
    End Sub

    <Fact>
    Public Sub PollingTest_ListsEachDeviceThatAnswersOnce()
        Using form As New frmPollingTest
            ' The polling object is set before Show, so the form's load opens its poll on the
            ' fixture's source. It is cleared at the end so later tests start without it.
            _fx.Source.SetPollingObject(form)
            form.Show()
            ' Loading the form opened a poll with its ten numeric answers.
            Assert.True(_fx.Source.IsPolling)
            ' "00A1B2" and "A1B2" end up in one row. The list shows the device as A1B2 with
            ' 00000001, and the later answer 7 replaces the earlier 3. That leaves two rows, not
            ' three.
            TTResponseSource.AddResponse("00A1B2", "3")
            TTResponseSource.AddResponse("C3D4", "1")
            TTResponseSource.AddResponse("A1B2", "7")
            ' The responses arrive through posted messages, so the test pumps until both rows
            ' exist and the first row already shows the later answer, 7.
            SourceFixture.Pump(Function() form.lstvPollingTest.Items.Count = 2 AndAlso form.lstvPollingTest.Items(0).SubItems(2).Text = "7")
            Dim rows = form.lstvPollingTest.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text)
            Assert.Equal({"A1B2|00000001|7", "C3D4|00000001|1"}, rows)
            ' The header counts the listed devices: two rows give "Device ID (2)".
            Assert.Equal("Device ID (2)", form.lstvPollingTest.Columns(0).Text)
            form.Close()
            ' Closing the form ends the poll it opened on load.
            Assert.False(_fx.Source.IsPolling)
            _fx.Source.SetPollingObject(Nothing)
        End Using
    End Sub

    ''' <summary>
    ''' The participants get IDs P1 to P&lt;count&gt; in order, so count 12 gives P1..P12. The
    ''' registration test relies on this order for page positions.
    ''' </summary>
    Private Shared Function ListOf(count As Integer) As TTParticipantList
        Dim list As New TTParticipantList()
        For i = 1 To count
            Dim p = list.AddParticipant()
            p.ID = "P" & i
            p.FirstName = "First" & i
            p.LastName = "Last" & i
        Next
        Return list
    End Function

    <Fact>
    Public Sub Registration_PagesThroughParticipantsAndAssignsEachDeviceThatAnswers()
        Dim list = ListOf(12)
        ' UseSimulated is set on the shared source, so the Finally block puts it back to False for
        ' the tests that follow.
        _fx.Source.UseSimulated = True
        Try
            Dim form As New frmRegistration(list, _fx.Source, _fx.Settings)
            form.Show()
            form.btnPoll.PerformClick()
            Assert.True(form.IsPolling)
            ' Key 3 on page one takes the third participant, key 0 the tenth.
            form.Response("RF", "00AB12", "3")
            form.Response("RF", "CD34", "0")
            form.btnForward.PerformClick()
            ' The second page holds two participants: key 2 takes the twelfth, key 5 is past the page.
            form.Response("RF", "EF56", "2")
            form.Response("RF", "0777", "5")
            Assert.Equal("EF56", form.dgvRegistration.Rows(1).Cells(3).Value)
            ' Going forward from the last page lands on a page whose row 2, P3 on page one, shows
            ' AB12.
            form.btnForward.PerformClick()
            Assert.Equal("AB12", form.dgvRegistration.Rows(2).Cells(3).Value)
            ' The second click on btnPoll comes before ApplyRegistrations writes the assignments
            ' into list. After that, Participants is looked up by the stored device ID, for
            ' example "777" for 0777.
            form.btnPoll.PerformClick()
            form.ApplyRegistrations()
            Assert.Equal("P3", list.Participants("AB12").ID)
            Assert.Equal("P10", list.Participants("CD34").ID)
            Assert.Equal("P12", list.Participants("EF56").ID)
            Assert.Null(list.Participants("777"))
            form.Close()
        Finally
            _fx.Source.UseSimulated = False
        End Try
    End Sub

    <Fact>
    Public Sub Attendance_AResponseMarksItsParticipantPresent()
        Dim session As New TTSession(TTSessionType.DraleZa)
        For Each name In {"Ann", "Bob"}
            Dim p = session.ParticipantList.AddParticipant()
            p.ID = name
            p.FirstName = name
            ' Each participant is registered to a device ID built from the upper-cased name, so
            ' Bob answers from BOB123.
            p.Register(name.ToUpper() & "123")
        Next
        Dim counts As String = Nothing
        ' ShowDialog blocks the test thread, so a Timer on that thread drives the dialog. The
        ' first tick sends Bob's response and every tick reads both buttons. Once the buttons show
        ' one absent and one present, the tick clicks Close, which returns OK.
        Using owner As New Form, form As New frmAttendance(_fx.Settings, session, _fx.Source), tick As New Timer With {.Interval = 100}
            AddHandler tick.Tick, Sub()
                                      If counts Is Nothing Then form.Response("RF", "BOB123", "1")
                                      counts = form.btnAbsent.Text & "|" & form.btnAttended.Text
                                      If counts = "Absent (1)|Present (1)" Then form.btnClose.PerformClick()
                                  End Sub
            tick.Start()
            Assert.Equal(DialogResult.OK, form.ShowDialog(owner))
        End Using
        ' counts holds the texts from the last tick, so this confirms the dialog closed in the
        ' wanted state.
        Assert.Equal("Absent (1)|Present (1)", counts)
        ' A poll someone attended is kept in the session.
        Assert.Equal(1, session.AttendanceCount())
    End Sub

    <Fact>
    Public Sub Countdown_CountsDownWithAddedAndSubtractedTimeAndRaisesTimeExpired()
        ' The timer starts at 3. Adding 5 and subtracting 6 gives 3 + 5 - 6 = 2, which is checked
        ' at once, before any tick can run.
        Dim timer As New TPCountdownTimer(3)
        Dim expired = False
        AddHandler timer.TimeExpired, Sub() expired = True
        ' Its window (frmCountdownTimer) reads the time aloud through UI Automation, which Mono lacks, so the timer runs alone.
        timer.StartTimer()
        timer.AddTime(5)
        timer.SubtractTime(6)
        Assert.Equal(2.0, timer.TimeLeft)
        ' Ticks are delivered by the message loop, so the test pumps until TimeExpired fires.
        ' After that, TimeLeft is 0 and the timer has stopped.
        SourceFixture.Pump(Function() expired)
        Assert.True(expired)
        Assert.Equal(0.0, timer.TimeLeft)
        Assert.False(timer.IsRunning)
    End Sub

    <Fact>
    Public Sub UnsavedSession_EachButtonGivesItsAnswer()
        ' For each button the dialog is opened again. A one-shot timer clicks the button: it stops
        ' itself first so it cannot click twice. The expected results are btnSave to Yes,
        ' btnDontSave to No and btnCancel to Cancel.
        For Each pick In {"btnSave", "btnDontSave", "btnCancel"}
            Using form As New frmUnsavedSession, tick As New Timer With {.Interval = 50}
                AddHandler tick.Tick, Sub()
                                          tick.Stop()
                                          CType(form.Controls(pick), CYVIRO.TTButton).PerformClick()
                                      End Sub
                tick.Start()
                Assert.Equal(If(pick = "btnSave", DialogResult.Yes, If(pick = "btnDontSave", DialogResult.No, DialogResult.Cancel)), form.ShowDialog())
            End Using
        Next
    End Sub
End Class
