' Runs the polling lifecycle of the self-paced main form: a click on either poll control moves
' through accepting logins, open polling and a closed state where the next click saves. The shared
' fields PollingState, HasLoggedIn and bResetSessionPrompt decide what each click does, and every
' transition relabels both poll controls together. Starting polling starts a periodic session
' backup, and ending it stops that timer and writes one last backup. The form can also reload an
' earlier session file, switch to a compact layout by saving and restoring control bounds in
' oControlInfo, and route menu clicks to the progress monitor, messaging window and settings.
Imports System.IO
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTSessionLibrary.TTEvents
Imports Turning.TalvoLor
Imports Turning.Repository
Imports Lorvonia.MelveRen

Partial Public Class frmMainSelfPaced
	Inherits Form

#Region "Form & User Control Events"
	''' <summary>
	''' Runs only when CheckUnsavedData returns True. The loaded file must be a TorleVia session
	''' that is neither merged nor anonymous; any other file only shows a message.
	''' </summary>
	Private Sub ContinueSession()
		If CheckUnsavedData() Then
			Dim offdSelectSession As New OpenFileDialog
			offdSelectSession.InitialDirectory = SessionDirectory
			offdSelectSession.Filter = "Session Files (*.tpzx)|*.tpzx"

			' Any dialog result except Cancel is taken as a chosen file.
			If offdSelectSession.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
				' The current session is reset and the polling flags are cleared before the file
				' is read, so a file that fails to load or is rejected still leaves the form
				' reset.
				ResetSession(False)
				Analytics.PollingSession.continued = True
				bResetSessionPrompt = False
				HasLoggedIn = False
				m_bSetQuestionStartTime = False

				Dim oPrevSession As TTSession = LoadSessionFile(offdSelectSession.FileName, m_WorkingSessionPath, Nothing)

				If oPrevSession IsNot Nothing Then

					If oPrevSession.SessionType <> TTSessionType.TorleVia Then
						CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidSessionMsg, MsgBoxStyle.OkOnly, AKNAME, Nothing, "OK")

					ElseIf oPrevSession.Merged Then
						CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidSession_Merged, MsgBoxStyle.OkOnly, AKNAME, Nothing, "OK")

					ElseIf oPrevSession.IsAnonymous Then
						CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.AnonymousSessionMsg, MsgBoxStyle.OkOnly, AKNAME, Nothing, "OK")

					Else
						' InitializeSession must run before Clean and the grid refreshes, because
						' it recomputes each participant's submit status, which those views show.
						m_oSession = oPrevSession
						m_QuestionListName = m_oSession.PlainFileName

						InitializeSession()

						m_oSession.Clean()
						UpdateTestInfo(m_oSession)
						UpdatePartGrid()
						IncrementFeedbackCount(m_oSession.UserSubmittedFeedbackCount)

						' The progress monitor exists only if it was opened earlier, so its grids
						' are rebuilt only in that case.
						If m_ofrmProgress IsNot Nothing Then
							m_ofrmProgress.RepopulateIndividualGrid()
							m_ofrmProgress.InitOverallGrid()
						End If

						ShowPollMenu()
						' HasLoggedIn was set to False above, so this branch runs only if one of
						' the calls in between sets it again.
						If HasLoggedIn Then
							If OpenLoginPolling() Then
								btnPoll.Image = My.Resources.startPoll_32
								picPoll.Image = My.Resources.startPoll_32
								picPoll.ButtonText = My.Resources.Localization.StartPolling
								tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)
								btnPoll.ButtonText = My.Resources.Localization.StartPolling
								tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)
								PollingState = TTPollingState.AcceptingLogins
							End If

						End If
					End If

				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Forces the session type and working directory, then derives each participant's submit status
	''' from its responder. Terminated gives NoSubmit, Finalized gives SubmitValid, and any other
	''' state gives InProgress. Participants without a responder keep their status.
	''' </summary>
	Private Sub InitializeSession()
		Dim oResponder As TTResponder

		If m_oSession IsNot Nothing Then
			m_oSession.SessionType = TTSessionType.TorleVia
			m_oSession.WorkingDirectory = ActiveSessionPath

			For Each oParticipant As TTParticipant In m_oSession.Participants
				oResponder = oParticipant.Responder

				If oResponder IsNot Nothing Then
					' A responder's version is copied to the participant only when the session
					' uses versions.
					If m_oSession.HasVersions AndAlso oResponder.Version IsNot Nothing Then
						oParticipant.ValidVersionRef = oResponder.Version
					End If

					Select Case oResponder.TestState
						Case ResponderStates.Terminated
							oParticipant.TestSubmitStatus = TTSubmitStatus.NoSubmit
							oResponder.TestState = ResponderStates.Terminated

						Case TTResponder.TTTestState.Finalized
							oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitValid

						Case Else
							oParticipant.TestSubmitStatus = TTSubmitStatus.InProgress

					End Select
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Removes only the TTSession.dat backup, if present, and reports True even when no file
	''' existed.
	''' </summary>
	Public Function ResetAllBackupFiles() As Boolean
		If File.Exists(Repository.RepositoryBackupDirectory & "TTSession.dat") Then File.Delete(Repository.RepositoryBackupDirectory & "TTSession.dat")
		Return True
	End Function

	''' <summary>
	''' Accepts either a file or a directory path. Directories are deleted with their contents, and
	''' a path that matches neither is ignored.
	''' </summary>
	Private Sub DeleteIfExists(sFile As String)
		If File.Exists(sFile) Then
			File.Delete(sFile)
		ElseIf Directory.Exists(sFile) Then
			Directory.Delete(sFile, True)
		End If
	End Sub

	Private Sub frmMain_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
		If oUpdateTimer IsNot Nothing Then oUpdateTimer.Stop()
	End Sub

	Private WithEvents oBackupTimer As Timer
	Private WithEvents oUpdateTimer As Timer

	Private Sub btnPoll_ButtonClicked() Handles btnPoll.Click
		' Debounce: a click within 500 ms of the last accepted click is ignored. dClickTime is
		' shared with picPoll_Click, so a click on either control blocks the other. For example,
		' with clicks at 0, 300 and 600 ms, the first and third are taken.
		If (dClickTime = DateTime.MinValue) OrElse (Not Now - dClickTime < New TimeSpan(0, 0, 0, 0, 500)) Then
			dClickTime = Now

			TogglePolling()
		End If
	End Sub

	Private Sub picPoll_Click() Handles picPoll.Click
		If (dClickTime = DateTime.MinValue) OrElse (Not Now - dClickTime < New TimeSpan(0, 0, 0, 0, 500)) Then
			dClickTime = Now

			TogglePolling()
		End If
	End Sub

	''' <summary>
	''' Both poll controls are disabled while the toggle runs, so a second click cannot start
	''' another transition partway through.
	''' </summary>
	Private Sub TogglePolling()
		picPoll.Enabled = False
		btnPoll.Enabled = False
		InternalTogglePolling()
		picPoll.Enabled = True
		btnPoll.Enabled = True
	End Sub

	''' <summary>
	''' Opens logins and, on success, sets HasLoggedIn, relabels both controls to Start Polling and
	''' enters AcceptingLogins. It returns False, with nothing changed, when OpenLoginPolling fails.
	''' </summary>
	Friend Function StartAcceptingLoginsMode()
		If OpenLoginPolling() Then
			HasLoggedIn = True
			btnPoll.Image = My.Resources.startPoll_32
			picPoll.Image = My.Resources.startPoll_32
			btnPoll.ButtonText = My.Resources.Localization.StartPolling
			picPoll.ButtonText = My.Resources.Localization.StartPolling
			tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)
			tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)
			PollingState = TTPollingState.AcceptingLogins

			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Moves from accepting logins, or from a direct start, into open polling. It relabels both
	''' controls to Stop, starts any countdown and the backup timer, starts the test on every source
	''' and logs a TestStartedEvent. It always returns True.
	''' </summary>
	Friend Function StartPollingMode()
		btnPoll.Image = My.Resources.stopPoll_32
		btnPoll.ButtonText = My.Resources.Localization.StopPolling
		tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)
		picPoll.Image = My.Resources.stopPoll_32
		picPoll.ButtonText = My.Resources.Localization.StopPolling
		tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)

		' A countdown runs only when a duration or an end time has been set. A zero TimeSpan
		' together with MinValue means no timer was set, so oTimer stays stopped.
		If oTestDuration <> New TimeSpan OrElse oTestEndTime <> DateTime.MinValue Then
			oTimer.Start()
			bTimerCounting = True
			btnPauseTimer.Image = My.Resources.PauseTimer2
			btnSetTimer.Image = My.Resources.PauseTimer
			' A fixed end time cannot be paused, so the pause controls are disabled.
			' Duration-based timers stay pausable.
			If oTestEndTime <> DateTime.MinValue Then
				bPauseTimerEnabled = False
				btnSetTimer.Enabled = False
				picTimer.Image = My.Resources.PauseTimerDisabled_Large
			Else
				bPauseTimerEnabled = True
				picTimer.Image = My.Resources.PauseTimerNormal_Large
			End If
		End If
		' start the backup timer
		oBackupTimer.Start()

		PollingState = TTPollingState.PollingOpen

		' If logins were opened first, the test is started through ToggleTestStart; otherwise the
		' session is polled directly.
		If bLoginPollingOpen Then
			bLoginPollingOpen = False
			If m_oResponseSource.HasResponseWare Then
				ResponseWare.StartTest()
			End If
			ToggleTestStart(True)
		Else
			If m_oResponseSource.HasResponseWare Then
				ResponseWare.StartTest()
			End If
			PollTest(m_oSession, True)
		End If

		' From here on, a toggle made while not logged in asks whether to start a new session or
		' continue the current one.
		bResetSessionPrompt = True

		' Question start times are stamped only while this flag is set, and it is cleared so a
		' later start keeps the first timestamps.
		If m_bSetQuestionStartTime Then
			SetQuestionStartTime()
			m_bSetQuestionStartTime = False
		End If

		m_oSession.AddEvent(New TestStartedEvent(m_QuestionListName))
		Return True
	End Function


	''' <summary>
	''' When HasLoggedIn is False, the click first makes sure there is a self-paced source and at
	''' least one question. It then either asks how to proceed or opens logins. When logged in, the
	''' current PollingState picks the next step.
	''' </summary>
	Private Sub InternalTogglePolling()
		If Not HasLoggedIn Then
			If Not g_oResponseSource.HasSelfPacedSource OrElse m_oSession.QuestionCount = 0 Then
				CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.SelfPacedWarning, MsgBoxStyle.OkOnly, My.Application.Info.ProductName, Nothing, "OK")
				Exit Sub
			End If

			If bResetSessionPrompt Then
				Select Case frmOpenSession.ShowForm()
					Case frmOpenSession.Result.Cancel
						Exit Sub

					Case frmOpenSession.Result.StartNew
						ResetSession(True)
						ShowPollMenu()
						If HasLoggedIn Then StartAcceptingLoginsMode()
						Exit Sub

					' There is no Exit Sub here, so execution continues to the state dispatch
					' below. If logins opened, PollingState is AcceptingLogins there, and the same
					' click goes on to start polling.
					Case frmOpenSession.Result.ContinueCurrent
						StartAcceptingLoginsMode()

				End Select
			Else
				ShowPollMenu()
				If HasLoggedIn Then
					' The result overwrites HasLoggedIn, so a failed attempt to open logins leaves
					' the form logged out.
					HasLoggedIn = StartAcceptingLoginsMode()
				Else
					' With no login available, polling is ended without the save step, and both
					' controls return to Accept Logins.
					EndPolling(True)
					btnPoll.Image = My.Resources.acceptLogins_32
					picPoll.Image = My.Resources.acceptLogins_32
					btnPoll.ButtonText = My.Resources.Localization.AcceptLogins
					picPoll.ButtonText = My.Resources.Localization.AcceptLogins
					tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)
					tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)
					PollingState = TTPollingState.PollingClosed
				End If

				If Not (g_oResponseSource.HasResponseWare) AndAlso PollingState <> TTPollingState.PollingClosed Then
					g_oResponseSource.HideResponseWareForm()
				End If

				mnuResponseWare.Enabled = (PollingState = TTPollingState.PollingClosed) OrElse (g_oResponseSource.HasResponseWare)
				Exit Sub
			End If
		End If

		' AcceptingLogins starts the test, PollingOpen ends it, and PollingClosed saves it.
		' EndPolling sets PollingClosed, so after ending, the next click saves.
		If PollingState = TTPollingState.AcceptingLogins Then
			' If the source is not ready, a warning dialog gets a chance to fix that. The start is
			' abandoned if the source is still not ready afterwards.
			If m_oResponseSource.HasResponseWare AndAlso Not ResponseWare.ReadyToStart Then
				frmContentWarning.DisplayDialog()
				If Not ResponseWare.ReadyToStart Then Exit Sub
			End If

			' Polling needs a loaded key with at least one version or question.
			If m_oSession IsNot Nothing AndAlso (m_oSession.VersionCount > 0 Or m_oSession.QuestionCount > 0) Then
				' For these two LMS source names the participant list is always enforced and new
				' devices are refused. For every other source the setting decides, and
				' AcceptNewDevices is always the opposite of enforcement.
				If m_oSession.QuestionListSource("lmsname") = "Acuity" Then
					m_oSession.ParticipantList.EnforceParticipantList = True
					m_oSession.AcceptNewDevices = False
				ElseIf m_oSession.QuestionListSource("lmsname") = "IGOR" Then
					m_oSession.ParticipantList.EnforceParticipantList = True
					m_oSession.AcceptNewDevices = False
				Else
					m_oSession.ParticipantList.EnforceParticipantList = g_oSettings.TKEnforceParticipantList
					m_oSession.AcceptNewDevices = Not g_oSettings.TKEnforceParticipantList
				End If

				If m_oResponseSource.HasSelfPacedPulseReceiver AndAlso m_oSession.HasVersions Then
					' Cancelling the version prompt leaves the state at AcceptingLogins.
					If Not PulseVersionPrompt(m_oSession) Then Exit Sub
				End If
				StartPollingMode()

			Else
				MessageBox.Show(My.Resources.Localization.LoadAnswerKeyBeforePoll, AKNAME)
			End If
		ElseIf PollingState = TTPollingState.PollingOpen Then
			EndPolling(False)
		ElseIf PollingState = TTPollingState.PollingClosed Then
			SaveSession(False, False)
		End If

		' Menu availability is recomputed after every transition. Save, reset and settings are
		' locked while polling is open, and continuing a prior session is allowed only when
		' polling is closed.
		If Not (g_oResponseSource.HasResponseWare) AndAlso PollingState <> TTPollingState.PollingClosed Then
			g_oResponseSource.HideResponseWareForm()
		End If

		mnuResponseWare.Enabled = (PollingState = TTPollingState.PollingClosed) OrElse (g_oResponseSource.HasResponseWare)

		mnuSaveAnsKeySession.Enabled = PollingState <> TTPollingState.PollingOpen
		mnuResetAnsKeySession.Enabled = PollingState <> TTPollingState.PollingOpen
		mnuContinuePriorSession.Enabled = PollingState = TTPollingState.PollingClosed
		mnuSettings.Enabled = PollingState <> TTPollingState.PollingOpen
	End Sub

	''' <summary>
	''' Returns False only when a started test still has unfinished participants and the user
	''' declines. For example, with three unfinished and a Yes answer, the test is closed and True
	''' is returned. When no test has started, it returns True without closing anything.
	''' </summary>
	Private Function TryCloseTest() As Boolean
		Dim bReturn As Boolean = False

		If m_oResponseSource.HasResponseWare Then
			If ResponseWare.Status = ResponseWareSelfPaced.TestStatus.Started Then
				If TestClient.NotFinishedCount > 0 Then
					' We want to warn the user that a test is not done
					Dim dResult As DialogResult = CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.XMissingTestsWarning, CStr(TestClient.NotFinishedCount)), MsgBoxStyle.YesNo, My.Resources.Localization.MissingTestsWarningTitle, Nothing, "OK")

					If dResult = DialogResult.Yes Then
						bReturn = True
					Else
						bReturn = False
					End If

				Else
					bReturn = True
				End If

				If bReturn Then
					ResponseWare.CloseTest()
				End If
			Else
				bReturn = True
			End If
		Else
			bReturn = True
		End If

		Return bReturn
	End Function

	''' <summary>
	''' Both branches end in PollingClosed. When the session holds data and skipSave is False, the
	''' controls show Save, so the next click calls SaveSession. Otherwise logins are reset,
	''' HasLoggedIn becomes False, and the next click takes the logged-out path in
	''' InternalTogglePolling.
	''' </summary>
	Friend Sub EndPolling(Optional skipSave As Boolean = False)
		If m_oResponseSource.HasResponseWare Then
			ResponseWare.EndTest()
		End If
		ResponseDevices.EndPolling()
		SetQuestionEndTime()

		If m_oSession IsNot Nothing AndAlso Not skipSave AndAlso (m_oResponseSource.HasResponseWare OrElse m_oSession.HasResponses OrElse m_oSession.ResponderCount > 0) Then
			btnPoll.Image = My.Resources.save_32
			picPoll.Image = My.Resources.save_32
			btnPoll.ButtonText = My.Resources.Localization.Save
			picPoll.ButtonText = My.Resources.Localization.Save
			tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)
			tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)
			PollingState = TTPollingState.PollingClosed
		Else
			bResetSessionPrompt = False
			btnPoll.Image = My.Resources.acceptLogins_32
			picPoll.Image = My.Resources.acceptLogins_32
			btnPoll.ButtonText = My.Resources.Localization.AcceptLogins
			picPoll.ButtonText = My.Resources.Localization.AcceptLogins
			tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)
			tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)
			HasLoggedIn = False
			PollingState = TTPollingState.PollingClosed
			If m_oResponseSource.HasResponseWare Then
				ResponseWare.CloseTest()
			End If
		End If


		' Every timer setting is cleared, so the next polling start runs without a countdown
		' unless a timer is set again.
		oTestDuration = New TimeSpan
		oTestEndTime = DateTime.MinValue
		bTimerSet = False
		picTimer.Image = My.Resources.SetTimer_Large
		btnSetTimer.Image = My.Resources.timer_32
		btnSetTimer.Enabled = True
		bPauseTimerEnabled = True
		CalculateTimeRemaining()

		oTimer.Stop()
		btnPauseTimer.Image = My.Resources.PauseTimer2
		bTimerCounting = False

		' Stop the backup timer
		oBackupTimer.Stop()

		' backup the data
		BackupSessionData()

		' The TestEndedEvent is added after the final backup, so that backup does not contain it.
		m_oSession.AddEvent(New TestEndedEvent(m_QuestionListName))

	End Sub

	''' <summary>
	''' Backups the current session
	''' </summary>
	Public Function BackupSessionData() As Boolean
		' Called on each backup-timer tick while polling is open, and once more by EndPolling
		' after that timer stops.
		Return TurningFileIO.SaveSessionData(m_oSession)
	End Function


	''' <summary>
	''' Ticks only between StartPollingMode and EndPolling, since those methods start and stop the
	''' timer.
	''' </summary>
	Private Sub oBackupTimer_Tick(sender As Object, e As EventArgs) Handles oBackupTimer.Tick
		BackupSessionData()
	End Sub

	Private Sub SetQuestionStartTime()
		' The time is read once, so every question gets the same start timestamp.
		' SetQuestionEndTime does the same for end times.
		Dim dQueTime As Date = Now

		If m_oSession IsNot Nothing Then
			Dim nIndex As Integer

			For nIndex = 0 To m_oSession.QuestionCount - 1
				m_oSession.Question(nIndex).StartTime = dQueTime
			Next
		End If
	End Sub

	Private Sub SetQuestionEndTime()
		Dim dQueTime As Date = Now

		If m_oSession IsNot Nothing Then
			Dim nIndex As Integer

			For nIndex = 0 To m_oSession.QuestionCount - 1
				m_oSession.Question(nIndex).EndTime = dQueTime
			Next
		End If
	End Sub


	Public Sub QueueEvent(oProgress As AKProgress)
		' Nothing is dropped, so the queue holds only real progress items.
		If oProgress IsNot Nothing Then oEventQueue.Enqueue(oProgress)
	End Sub

	Private Sub oUpdateTimer_Tick(sender As Object, e As EventArgs) Handles oUpdateTimer.Tick
		' Check to see if the flash message should be disabled
		If DisplayNewFeedback AndAlso Not NewFeedbackDismissed Then
			btnMessages.Image = My.Resources.availableMessages_32
		ElseIf NewFeedbackDismissed Then
			btnMessages.Image = My.Resources.noAvailableMessages_32
		End If
	End Sub

	Private Sub mnuChangeSize_Click() Handles mnuChangeSize.Click
		ToggleCompactMode()
	End Sub

	''' <summary>
	''' Going compact records the bounds of the four panels and of the form in oControlInfo, keyed
	''' by name, hides the panels and sizes the form around pnlCompact. Going back restores those
	''' bounds and removes the entries, so the next switch can add them again.
	''' </summary>
	Public Sub ToggleCompactMode()
		Dim oInfo As TPControlInfo

		' The window is restored first, so the saved Location and Size are its normal bounds
		' rather than the maximized ones.
		Me.WindowState = FormWindowState.Normal

		Me.SuspendLayout()

		If Not bCompactMode Then
			SaveWindowInformation()

			' The minimum size is cleared before shrinking; otherwise the earlier limit would stop
			' the form from getting smaller.
			Me.MinimumSize = New Size

			' switch to compact mode
			oInfo = New TPControlInfo()

			PrepForCompactMode(pnlToolbarLeft)
			PrepForCompactMode(pnlToolbarRight)
			PrepForCompactMode(pnlMain)
			PrepForCompactMode(pnlTime)

			oInfo.ControlLoc = Me.Location
			oInfo.ControlSize = Me.Size
			oControlInfo.Add(Me.Name, oInfo)

			pnlCompact.Visible = True
			' At a scale factor of 1.0, a 200-pixel compact panel and a 24-pixel menu give a
			' height of 254. Resizing is then limited to 1.5 times that width and twice that
			' height.
			Me.Height = CInt(pnlCompact.Height + mnuMain.Height + 30 * _scaleFactor.Height)
			Me.Width = CInt(pnlCompact.Width + 7 * _scaleFactor.Width)
			pnlCompact.Dock = DockStyle.Fill
			pnlCompact.BringToFront()
			mnuChangeSize.Text = My.Resources.Localization.ViewFull

			Me.MinimumSize = Me.Size
			Me.MaximumSize = New Size(CInt(Me.Size.Width * 1.5), Me.Size.Height * 2)
		Else
			' switch to regular mode
			Me.MaximumSize = New Size

			pnlCompact.Dock = DockStyle.None
			pnlCompact.Visible = False
			Me.Location = oControlInfo(Me.Name).ControlLoc
			Me.Size = oControlInfo(Me.Name).ControlSize
			oControlInfo.Remove(Me.Name)

			PrepForFullMode(pnlToolbarLeft)
			PrepForFullMode(pnlToolbarRight)
			PrepForFullMode(pnlMain)
			PrepForFullMode(pnlTime)

			mnuChangeSize.Text = My.Resources.Localization.ViewCompact
			' In full mode the minimum size is 814 by 453, scaled by the display factor.
			Me.MinimumSize = New Size(CInt(814 * _scaleFactor.Width), CInt(453 * _scaleFactor.Height))
			Me.MaximumSize = New Size
		End If

		Me.ResumeLayout()

		bCompactMode = Not bCompactMode
	End Sub

	''' <summary>
	''' Must be paired with PrepForFullMode for the same control, because both use the control's
	''' Name as the key in oControlInfo.
	''' </summary>
	Public Sub PrepForCompactMode(oControl As Control)
		Dim oInfo As New TPControlInfo

		oInfo.ControlAnchor = oControl.Anchor
		oInfo.ControlLoc = oControl.Location
		oInfo.ControlSize = oControl.Size
		oControlInfo.Add(oControl.Name, oInfo)
		oControl.Anchor = AnchorStyles.None
		oControl.Visible = False
	End Sub

	Public Sub PrepForFullMode(oControl As Control)
		oControl.Location = oControlInfo(oControl.Name).ControlLoc
		oControl.Size = oControlInfo(oControl.Name).ControlSize
		oControl.Anchor = oControlInfo(oControl.Name).ControlAnchor
		oControl.Visible = True
		oControlInfo.Remove(oControl.Name)
	End Sub


	Private Sub mnuSession_DropDownOpened() Handles mnuSession.DropDownOpened
		' Save, reset and save-as are enabled only when a session exists, has responses or
		' responders, and polling is closed.
		If (m_oSession IsNot Nothing) AndAlso (m_oSession.HasResponses Or m_oSession.ResponderCount > 0) And PollingState = TTPollingState.PollingClosed Then
			mnuSaveAnsKeySession.Enabled = True
			mnuResetAnsKeySession.Enabled = True
			mnuSaveAsNew.Enabled = True
		Else
			mnuSaveAnsKeySession.Enabled = False
			mnuResetAnsKeySession.Enabled = False
			mnuSaveAsNew.Enabled = False
		End If

		mnuContinuePriorSession.Enabled = PollingState = TTPollingState.PollingClosed

	End Sub

	Private Sub mnuSaveAnsKeySession_Click() Handles mnuSaveAnsKeySession.Click
		SaveSession(False, False)
	End Sub

	Private Sub mnuSaveAsNew_Click() Handles mnuSaveAsNew.Click
		SaveSession(True, False)
	End Sub

	Private Sub mnuResetAnsKeySession_Click() Handles mnuResetAnsKeySession.Click
		ResetSession(True)
	End Sub

	Private Sub mnuContinuePriorSession_Click() Handles mnuContinuePriorSession.Click
		ContinueSession()
	End Sub


	Private Sub mnuTimerOptions_Click() Handles mnuSetTimer.Click
		SetTimer()
	End Sub

	Private Sub mnuSettings_Click() Handles mnuSettings.Click
		g_oSettings.DisplaySettings()
	End Sub

	Private Sub mnuProgressMonitor_Click() Handles mnuProgressMonitor.Click
		ShowProgressMonitor(frmProgressMonitor.ActivePanel.IndividualProgress)
	End Sub

	Private Sub btnLiveResults_Click() Handles btnLiveResults.Click
		ShowProgressMonitor(frmProgressMonitor.ActivePanel.IndividualProgress)
	End Sub

	Private Sub btnMessages_ButtonClicked() Handles btnMessages.Click
		' A minimized window is shown if hidden and then restored. Otherwise each click toggles
		' its visibility.
		If messagingBridge.MessagingForm.WindowState = FormWindowState.Minimized Then
			If Not messagingBridge.MessagingForm.Visible Then
				messagingBridge.MessagingForm.Show()
			End If
			messagingBridge.MessagingForm.WindowState = FormWindowState.Normal
		Else
			If Not messagingBridge.MessagingForm.Visible Then
				messagingBridge.MessagingForm.Show()
			Else
				messagingBridge.MessagingForm.Hide()
			End If
		End If
	End Sub

	Private Sub lblTestsReceivedData_Click(sender As Object, e As EventArgs) Handles lblTestsReceivedData.Click
		ShowProgressMonitor(frmProgressMonitor.ActivePanel.OverallProgress)
	End Sub

	''' <summary>
	''' Only one progress monitor is kept. Once created, later calls restore it if minimized, bring
	''' it forward and switch its panel.
	''' </summary>
	Private Sub ShowProgressMonitor(eActivePanel As frmProgressMonitor.ActivePanel)
		If m_ofrmProgress Is Nothing Then
			m_ofrmProgress = New frmProgressMonitor(eActivePanel)
			m_ofrmProgress.Show()
		Else
			If m_ofrmProgress.WindowState = FormWindowState.Minimized Then m_ofrmProgress.WindowState = FormWindowState.Normal
			m_ofrmProgress.BringToFront()
			m_ofrmProgress.DisplayPanel(eActivePanel)
		End If
	End Sub

	Private Sub mnuUserGuide_Click() Handles mnuUserGuide.Click
		Turning.Repository.OpenHelpLink("http://help.example/UserGuide/PC")
	End Sub

	Private Sub mnuSelfPacedHelp_Click() Handles mnuSelfPacedHelp.Click
		Turning.Repository.OpenHelpLink(SELF_PACED_CONTEXT_HELP_LINK)
	End Sub

	Private Sub mnuTutorials_Click() Handles mnuTutorials.Click
		Turning.Repository.OpenHelpLink("https://www.tutorials.example/desktop/video-tutorials/")
	End Sub

	Private Sub mnuTools_DropDownOpening() Handles mnuTools.DropDownOpening
		' This reads the poll button's text instead of PollingState, so Integrations is enabled
		' only while the button shows Accept Logins or Save, that is, while polling is not open.
		If btnPoll.ButtonText = My.Resources.Localization.AcceptLogins OrElse btnPoll.ButtonText = My.Resources.Localization.Save Then
			mnuIntegrations.Enabled = True
		Else
			mnuIntegrations.Enabled = False
		End If
	End Sub

#End Region

End Class
