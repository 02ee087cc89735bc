' Anywhere polling and self-paced tests started from the main program (013) with its own settings object, and the way back to its main window.
Imports System.Reflection

Public Class PollingLaunchTests
    Implements IDisposable

    ''' <summary>
    ''' A new temporary folder for each test instance, removed on Dispose.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013p_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _receiver As LorvoniaHID.StandInReceiver
    Private _main As frmMain

    Public Sub New()
        UseProgramFolder(_dir)
        Common.g_oSettings.AutoUpdate = False
        ' One response source at a time: the main window makes its own, which finds this RF receiver.
        DropResponseSource()
        ' Plugged only after the old source is dropped, so the response source the main window
        ' makes finds this receiver.
        _receiver = LorvoniaHID.StandInReceiver.Plug("RCV013")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _receiver.Unplug()
        ' A failed delete is ignored, so cleanup does not fail the test.
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>The main window as the program opens it, on the test's thread; waits for its response source to take the receiver.</summary>
    Private Sub OpenMain()
        ' The main window is opened on the test's own thread, so PumpUntil pumps its messages here
        ' while waiting, for up to 15 s.
        _main = MainWindows.OpenMain()
        Assert.True(PumpUntil(Function() _receiver.Owner IsNot Nothing, 15), "The response source found no receiver")
    End Sub

    Private Sub CloseMain()
        ' Every other open form is disposed first, from a copy of the list, since disposing
        ' changes OpenForms; clearing g_frmMainNew and the response source lets the next test make
        ' its own.
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot _main).ToList()
            f.Dispose()
        Next
        _main.Dispose()
        Common.g_frmMainNew = Nothing
        DropResponseSource()
    End Sub

    ''' <summary>
    ''' cond is checked before the deadline, so one that already holds returns True at once;
    ''' otherwise messages are pumped every 20 ms until it holds or the time has passed.
    ''' </summary>
    Private Shared Function PumpUntil(ByVal cond As Func(Of Boolean), ByVal iSeconds As Integer) As Boolean
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        While Not cond()
            If Now > dEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    Private Shared Function Member(ByVal o As Object, ByVal sName As String) As Object
        ' Controls declared WithEvents are properties in VB, so private controls such as
        ' mnu2Answer are found here by name; GetProperty returns Nothing for an unknown name and
        ' GetValue then throws.
        Return o.GetType().GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

    ''' <summary>
    ''' Runs launch (which blocks while the polling window is open) and, from a timer meanwhile, each step once its condition
    ''' holds, in order, as a user works. After 30 s whatever is open is closed; a failing step's error is thrown here.
    ''' </summary>
    Private Sub RunWhile(ByVal launch As Action, ByVal steps As List(Of KeyValuePair(Of Func(Of Boolean), Action)))
        ' iNext is the next step to start, iBusy counts steps started but not finished, and
        ' failure keeps the first exception; all are touched only from timer ticks on this thread.
        Dim iNext As Integer = 0
        Dim iBusy As Integer = 0
        Dim failure As Exception = Nothing
        Dim dStart As Date = Now
        ' A Windows Forms timer ticks on this thread's message loop, which runs while launch
        ' blocks in its polling window; its Tick handler checks the next step every 100 ms.
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                If failure Is Nothing AndAlso (Now - dStart).TotalSeconds < 30 Then
                                    ' The next step waits for the one before, unless that one waits in a dialog it opened.
                                    If iNext >= steps.Count OrElse (iBusy > 0 AndAlso Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal AndAlso f.Visible)) Then Return
                                    ' A condition that does not yet hold is tried again on the
                                    ' next tick.
                                    If Not steps(iNext).Key.Invoke() Then Return
                                    Dim act As Action = steps(iNext).Value
                                    ' The step is counted as started before its action runs, so a
                                    ' later tick cannot start it twice.
                                    iNext += 1
                                    iBusy += 1
                                    ' Run from a timer of its own (Mono does not tick a timer again while its handler runs).
                                    Dim one As New Timer With {.Interval = 1}
                                    AddHandler one.Tick, Sub()
                                                             ' Stopped first, so the action runs once even if it
                                                             ' takes longer than the 1 ms interval.
                                                             one.Stop()
                                                             Try
                                                                 act()
                                                             Catch ex As Exception
                                                                 ' Only the first failure is kept; on the next tick
                                                                 ' the outer handler sees it and ends the run.
                                                                 If failure Is Nothing Then failure = ex
                                                             End Try
                                                             iBusy -= 1
                                                         End Sub
                                    one.Start()
                                Else
                                    ' Reached on a failure or after 30 s: the message names the
                                    ' zero-based index of the first step not started, and every
                                    ' form but the main window is hidden so launch can return.
                                    tm.Stop()
                                    If failure Is Nothing Then failure = New TimeoutException("Step " & iNext & " did not come")
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot _main).ToList()
                                        f.Hide()
                                    Next
                                End If
                            End Sub
        tm.Start()
        tm.Start()
        Try
            launch()
        Finally
            ' Stopped in Finally, so no tick runs after launch returns or throws.
            tm.Stop()
        End Try
        ' The step's exception is kept as the inner exception, so its stack trace stays with the
        ' report.
        If failure IsNot Nothing Then Throw New Exception("A step failed: " & failure.Message, failure)
    End Sub

    ''' <summary>A member of 012's modules (ControlModule, ResponseDevices), which are Friend.</summary>
    Private Shared Function SelfPaced(ByVal sModule As String, ByVal sMember As String) As Object
        ' The type is looked up by name in the assembly holding ITTTKSettings; GetField without
        ' flags finds only public fields, and a property is tried when no field matches.
        Dim t As Type = GetType(TorleVia.ITTTKSettings).Assembly.GetType("TorleVia." & sModule)
        Dim f As FieldInfo = t.GetField(sMember)
        ' GetValue(Nothing) reads a shared member, as a module's members are.
        Return If(f IsNot Nothing, f.GetValue(Nothing), t.GetProperty(sMember).GetValue(Nothing))
    End Function

    Private Shared Function [Step](ByVal cond As Func(Of Boolean), ByVal act As Action) As KeyValuePair(Of Func(Of Boolean), Action)
        Return New KeyValuePair(Of Func(Of Boolean), Action)(cond, act)
    End Function

    ''' <summary>The saved session the main window shows on its Manage tab after polling.</summary>
    Private Sub AssertBackWithSession(ByVal sessionsBefore As Integer)
        Assert.True(_main.Visible)
        Assert.Same(_main.tpDataManager, _main.tcMain.SelectedTab)
        ' Exactly one more session file than before the launch, which means one session was saved.
        Assert.Equal(sessionsBefore + 1, Directory.GetFiles(Repository.SessionDirectory, "*.tpzx").Length)
        Assert.Contains(Repository.Auto.Sessions, Function(s) s.IsSelected)
    End Sub

    <Fact>
    Public Sub Anywhere_LaunchedWithTheProgramsSettings_ComesBackToTheMainWindow()
        OpenMain()
        Try
            ' Auto-save is on, and no step answers a save dialog, yet one more session file is
            ' expected afterwards.
            Common.g_oSettings.AutoSaveSessions = True
            Dim iBefore As Integer = Directory.GetFiles(Repository.SessionDirectory, "*.tpzx").Length
            Dim bMainHidden As Boolean = False
            Dim bar As Form = Nothing
            ' What the Anywhere tile runs once its checks pass (frmPollingManager.LaunchPollingApplication).
            RunWhile(Sub()
                         ' Show blocks while the bar is open; AfterPollingApplication runs once it
                         ' closes, and the checks afterwards expect the main window back.
                         g_frmMainNew.Hide()
                         SyraTix.TPAWShowBar.Show("", Repository.Auto, g_oSettings, ResponseDevices.m_oResponseSource)
                         Common.AfterPollingApplication()
                     End Sub,
                New List(Of KeyValuePair(Of Func(Of Boolean), Action)) From {
                    [Step](Function() SyraTix.AnywhereObject IsNot Nothing AndAlso SyraTix.AnywhereObject.MainForm IsNot Nothing AndAlso SyraTix.AnywhereObject.MainForm.Visible,
                           Sub()
                               bar = SyraTix.AnywhereObject.MainForm
                               ' Read while the bar is open; the test expects the main window
                               ' hidden then.
                               bMainHidden = Not _main.Visible
                               ' The menu item is clicked first, then keypad 1A2B3C answers "1".
                               CType(Member(bar, "mnu2Answer"), ToolStripMenuItem).PerformClick()
                               _receiver.Send(LorvoniaHID.HIDData.Response, "1A2B3C", "1")
                           End Sub),
                    [Step](Function() SyraTix.AnywhereObject.CurrentQuestion.ResponseCount = 1,
                           Sub() CType(Member(bar, "btnPoll"), IButtonControl).PerformClick()),
                    [Step](Function() True, Sub() CType(Member(bar, "btnClose"), IButtonControl).PerformClick())})
            Assert.True(bMainHidden)
            AssertBackWithSession(iBefore)
        Finally
            CloseMain()
        End Try
    End Sub

    ''' <summary>A keypad's self-paced test frame (see the 012 tests): F1 asks for the test, a send submits its answers.</summary>
    Private Sub Keypad(ByVal sId As String, ByVal Optional sAnswer As String = Nothing)
        If sAnswer Is Nothing Then
            ' Dim data(13) gives 14 bytes: bytes 8 to 10 are set to 1, 2 and 3, the ASCII "ENG"
            ' fills bytes 11 to 13, and the rest stay zero.
            Dim data(13) As Byte
            data(8) = 1 : data(9) = 2 : data(10) = 3
            Text.Encoding.ASCII.GetBytes("ENG", 0, 3, data, 11)
            Assert.True(_receiver.SendTest(LorvoniaHID.HIDData.NXTTestMessage, sId, data, &HF1, 0))
        Else
            Dim oSource = ResponseDevices.m_oResponseSource
            ' The answer string is built with the keypad's language lookup; the built data is sent
            ' without its last byte, and that shorter length is passed as the last argument.
            Dim b As Byte() = oSource.BuildStringDown(sAnswer, oSource.GetLanguageLookup(sId))
            Assert.True(_receiver.SendTest(LorvoniaHID.HIDData.NXTTestSend, sId, b.Take(b.Length - 1).ToArray(), 0, b.Length - 1))
        End If
    End Sub

    <Fact>
    Public Sub SelfPaced_LaunchedWithTheProgramsSettings_ComesBackToTheMainWindow()
        Dim oList As New TTSession(TTSessionType.QuestionList)
        ' One question whose second answer, "4", is correct, so the keypad's "2" below is the
        ' right one.
        Dim q = CType(oList.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.Text = "Two and two?"
        q.AddAnswer("3", TTValueType.Incorrect)
        q.AddAnswer("4", TTValueType.Correct)
        ' A Windows path, as the program hands it on (012 names the session after the list's part behind the last backslash).
        Dim sList As String = Path.Combine(Repository.QuestionListDirectory, "Quiz " & Guid.NewGuid().ToString("N").Substring(0, 6) & ".tpqx").Replace("/", "\")
        Assert.True(Repository.SaveQuestionListFile(oList, sList))
        OpenMain()
        Try
            Common.g_oSettings.AutoSaveSessions = True
            ' 45 minutes is the value the poll menu must show, checked in seen as "0 45".
            Common.g_oSettings.TKMinutes = 45
            Dim iBefore As Integer = Directory.GetFiles(Repository.SessionDirectory, "*.tpzx").Length
            Dim seen As New List(Of String)
            Dim sp As Form = Nothing
            ' ControlModule is Friend in 012, so the session is read through reflection, again on
            ' each call.
            Dim Session As Func(Of TTSession) = Function() CType(SelfPaced("ControlModule", "m_oSession"), TTSession)
            ' The poll button ignores a click within 500 ms of the last.
            Dim Click As Action(Of String) = Sub(sName)
                                                 Threading.Thread.Sleep(600)
                                                 ' The button is found by name anywhere in the
                                                 ' self-paced window's control tree; Single throws
                                                 ' unless exactly one matches.
                                                 CType(sp.Controls.Find(sName, True).Single(), IButtonControl).PerformClick()
                                             End Sub
            ' What the self-paced tile runs once its checks pass (frmPollingManager.LaunchPollingApplication).
            RunWhile(Sub()
                         g_frmMainNew.Hide()
                         TorleVia.TKShowBar.Show(sList, Repository.Auto, g_oSettings, ResponseDevices.m_oResponseSource)
                         Common.AfterPollingApplication()
                     End Sub,
                New List(Of KeyValuePair(Of Func(Of Boolean), Action)) From {
                    [Step](Function() SelfPaced("ControlModule", "m_ofrmMain") IsNot Nothing AndAlso CType(SelfPaced("ControlModule", "m_ofrmMain"), Form).Visible,
                           Sub()
                               sp = CType(SelfPaced("ControlModule", "m_ofrmMain"), Form)
                               seen.Add("main visible " & _main.Visible)
                               ' Accept Logins opens the login window with the program's self-paced settings.
                               Click("btnPoll")
                           End Sub),
                    [Step](Function() Application.OpenForms.OfType(Of TorleVia.frmPollMenu).Any(Function(f) f.Visible),
                           Sub()
                               Dim oMenu = Application.OpenForms.OfType(Of TorleVia.frmPollMenu).Single()
                               ' Records the user ID choice's index and the minutes shown, which
                               ' come from the program's settings object.
                               seen.Add(CType(Member(oMenu, "cboUserID"), ComboBox).SelectedIndex & " " & CType(Member(oMenu, "tbMinutes"), Control).Text)
                               CType(Member(oMenu, "btnOK"), IButtonControl).PerformClick()
                           End Sub),
                    [Step](Function() CType(SelfPaced("ResponseDevices", "PollingState"), TorleVia.TTPollingState) = TorleVia.TTPollingState.AcceptingLogins, Sub() Keypad("100001")),
                    [Step](Function() Session().Responder("100001") IsNot Nothing, Sub() Click("btnPoll")),
                    [Step](Function() CType(SelfPaced("ResponseDevices", "PollingState"), TorleVia.TTPollingState) = TorleVia.TTPollingState.PollingOpen, Sub() Keypad("100001", "2")),
                    [Step](Function() Session().ResponderCount = 1 AndAlso Session().HasResponses, Sub() Click("btnPoll")),
                    [Step](Function() CType(SelfPaced("ResponseDevices", "PollingState"), TorleVia.TTPollingState) = TorleVia.TTPollingState.PollingClosed, Sub() sp.Close())})
            ' The main window was hidden while the self-paced window ran, and the menu showed user
            ' ID index 0 with 45 minutes.
            Assert.Equal({"main visible False", "0 45"}, seen)
            AssertBackWithSession(iBefore)
        Finally
            CloseMain()
        End Try
    End Sub
End Class

''' <summary>The settings dialog's Anywhere and self-paced sections (set up as DraleZaTests is).</summary>
Public Class PollingSettingsTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013s_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
        ' A new settings object whose file lies in _dir, so the dialog's saves land in the test
        ' folder; a response source is made only if none exists yet.
        Common.g_oSettings = New TCSettings()
        Common.g_oSettings.SetPath(Path.Combine(_dir, ".settings"))
        If ResponseDevices.m_oResponseSource Is Nothing Then ResponseDevices.Initialize()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    <Fact>
    Public Sub SelfPacedAndAnywhereSections_SavedAndReadBack_AsTheirPartsReadThem()
        Using oDialog As New frmSettings
            oDialog.Show()
            ' Each section's control is looked for only after that section is selected.
            oDialog.SelectedSection = frmSettings.SettingSection.SELF_PACED
            Dim oSelfPaced As Control = oDialog.pnlMain.Controls.OfType(Of TTTKSettings).Single()
            Dim All As Func(Of Control, IEnumerable(Of Control)) = Nothing
            ' All is declared as Nothing first, so the lambda can call itself to list every nested
            ' control under c.
            All = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
            ' Checking the "user ID" box is expected to read back as UserIDLogin 1.
            All(oSelfPaced).OfType(Of CheckBox).Single(Function(c) c.Text.Contains("user ID")).Checked = True
            ' The last NumericUpDown of the self-paced section is the one read back as TKMinutes.
            All(oSelfPaced).OfType(Of NumericUpDown).Last().Value = 50
            oDialog.SelectedSection = frmSettings.SettingSection.ANYWHERE
            All(oDialog.pnlMain.Controls.OfType(Of TTTPAWSettings).Single()).OfType(Of CheckBox).Single(Function(c) c.Text = "Show balloon tips").Checked = False
            oDialog.Close()
        End Using
        ' A second settings object loads the file the dialog had written by the time it closed,
        ' and is read through the interface each of the two parts uses.
        Dim oRead As New TCSettings()
        oRead.Load(Common.g_oSettings._SettingsPath)
        Dim oSelfPacedView As TorleVia.ITTTKSettings = oRead
        Dim oAnywhereView As SyraTix.iTTTPAWSettings = oRead
        Assert.Equal(1, oSelfPacedView.UserIDLogin)
        Assert.Equal(50, oSelfPacedView.TKMinutes)
        Assert.False(oAnywhereView.ShowBalloonTip)
    End Sub
End Class
