' The bar's buttons and menus, ported from the older frmMain as calls on the controller (AnywhereObject).
Imports CYVIRO
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports SyraTix.TTQuestionInfo

Partial Public Class frmMainAnyWhere

#Region " Polling "

    Private Sub btnPoll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPoll.Click
        TogglePolling()
    End Sub

    ''' <summary>
    ''' Stops an open poll; otherwise polls the list question selected (a copy goes into the session),
    ''' or, with the Blank entry or no list, a quick multiple-choice question with the default
    ''' number of answers.
    ''' </summary>
    Public Sub TogglePolling()
        ' The button stays disabled for the whole toggle, so a second click can't start or stop
        ' polling again while this one runs.
        btnPoll.Enabled = False
        If AnywhereObject.IsPolling Then
            EndPolling(False)
        ElseIf Not AnywhereObject.IsReadyToPoll Then
            TTMsgBox.ShowForm(My.Resources.Localization.NoResponseSourceWarning, vbOKOnly, "", Nothing, "OK")
        ElseIf AnywhereObject.QuestionList IsNot Nothing AndAlso cmbQuestionList.SelectedIndex <> AnywhereObject.QuestionList.QuestionCount Then
            ' QuestionInfo.Index is 1-based.
            AnywhereObject.PollQuestion(AnywhereObject.QuestionList.Question(QuestionInfo.Index - 1))
        Else
            AnywhereObject.PollMultiChoiceQuestion(AnywhereObject.Settings.DefaultAnswersCount)
        End If
        btnPoll.Enabled = True
    End Sub

    Private Sub mnuStopPolling_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuStopPolling.Click
        EndPolling(False)
    End Sub

    ''' <summary>Each quick poll needs a response source; without one the user is warned and nothing is polled.</summary>
    Private Function ReadyToPoll() As Boolean
        If Not AnywhereObject.IsReadyToPoll Then
            Call TTMsgBox.ShowForm(My.Resources.Localization.NoResponseSourceWarning, vbOKOnly, "", Nothing, "OK")
            Return False
        End If
        Return True
    End Function

    Private Sub mnuShortAnswer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuShortAnswer.Click
        If ReadyToPoll() Then AnywhereObject.PollShortAnswerQuestion()
    End Sub

    Private Sub mnuNumericResp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNumericResp.Click
        If ReadyToPoll() Then AnywhereObject.PollNumericResponseQuestion()
    End Sub

    Private Sub mnuEssay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEssay.Click
        If ReadyToPoll() Then AnywhereObject.PollEssayQuestion()
    End Sub

    Private Sub mnuGroupAssignment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuGroupAssignment.Click
        If ReadyToPoll() Then AnywhereObject.PollGroupAssignmentQuestion()
    End Sub

    Private Sub mnuTeamAssignment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTeamAssignment.Click
        If ReadyToPoll() Then AnywhereObject.PollTeamAssignmentQuestion()
    End Sub

    ''' <summary>
    ''' Both title and body must be non-empty or nothing is polled; each body line becomes one answer
    ''' ("A" vbCrLf "B" gives two). The dialog's anonymous choice applies to the question.
    ''' </summary>
    Private Sub mnuCustomQuestion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCustomQuestion.Click
        If Not ReadyToPoll() Then Exit Sub
        Dim ofrmCustom As New CYVIRO.frmCustomQuestion(mnuAnonymousQuestion.Checked, AnywhereObject.CurrentSession.IsAnonymous)
        If ofrmCustom.ShowDialog(Me) <> DialogResult.Cancel AndAlso ofrmCustom.Title <> "" AndAlso ofrmCustom.Body <> "" Then
            mnuAnonymousQuestion.Checked = ofrmCustom.Anonymous
            AnywhereObject.AnonymousToggle = ofrmCustom.Anonymous
            AnywhereObject.PollMultiChoiceQuestion(ofrmCustom.Title, Split(ofrmCustom.Body, vbCrLf))
        End If
        ofrmCustom.Dispose()
    End Sub

    Private Sub btnInsertMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInsertMenu.Click
        ' The poll menu opens directly below the insert button, aligned to its left edge.
        mnuPoll.Show(btnInsertMenu, 0, btnInsertMenu.Height)
        ToolTip1.Active = True
    End Sub

#End Region

#Region " Anonymous "

    Private Sub mnuAnonymousQuestion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAnonymousQuestion.Click
        MakeAnonymous()
    End Sub

    ''' <summary>
    ''' With an anonymous session the menu stays disabled. With a read-only list it is enabled only
    ''' while polling a question that is neither read-only nor already anonymous. Otherwise an
    ''' anonymous polled question locks the menu checked.
    ''' </summary>
    Public Sub SetAnonymousState()
        If AnywhereObject.CurrentSession.IsAnonymous Then
            mnuAnonymousQuestion.Enabled = False
        ElseIf AnywhereObject.QuestionList IsNot Nothing AndAlso AnywhereObject.QuestionList.IsReadOnly Then
            mnuAnonymousQuestion.Enabled = AnywhereObject.IsPolling AndAlso Not AnywhereObject.IsCurrentQuestionReadOnly AndAlso Not AnywhereObject.CurrentSession.CurrentQuestion.Anonymous
        ElseIf AnywhereObject.IsPolling AndAlso AnywhereObject.CurrentSession.CurrentQuestion.Anonymous Then
            mnuAnonymousQuestion.Checked = True
            mnuAnonymousQuestion.Enabled = False
        Else
            mnuAnonymousQuestion.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' While polling this is one-way: the check is set and the menu disabled, so the question stays
    ''' anonymous and its results are made anonymous when the poll ends. When not polling it only
    ''' flips the check, which the next poll takes.
    ''' </summary>
    Public Sub MakeAnonymous()
        If mnuAnonymousQuestion.Enabled Then
            If AnywhereObject.IsPolling Then
                mnuAnonymousQuestion.Checked = True
                mnuAnonymousQuestion.Enabled = False
                OverlayForm.ShowOverlay(My.Resources.Localization.plwiz_Anon)
                HideResponseGrid()
                btnResponseGrid.Enabled = False
            Else
                mnuAnonymousQuestion.Checked = Not mnuAnonymousQuestion.Checked
            End If
            AnywhereObject.AnonymousToggle = mnuAnonymousQuestion.Checked
        End If
    End Sub

#End Region

#Region " Windows: chart, response grid, response display, countdown, connection information, messaging "

    Private Sub btnCharts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCharts.Click
        If IsChartVisible Then
            HideChart(True)
        Else
            ShowChart(True)
        End If
    End Sub

    Public ReadOnly Property IsChartVisible() As Boolean
        Get
            Return AnywhereObject.ResultsForm.Visible
        End Get
    End Property

    ''' <summary>
    ''' Shows the results of the question polled last (an empty chart when there is none); a kept
    ''' chart stays open through the next poll. While an essay is polled no chart opens.
    ''' </summary>
    Public Sub ShowChart(ByVal keepChartOpen As Boolean)
        If keepChartOpen Then btnCharts.Selected = True
        If AnywhereObject.IsPolling AndAlso AnywhereObject.CurrentQuestion.TPQuestionType = TTQuestionType.Essay Then Exit Sub
        Dim oResults As frmResults = AnywhereObject.ResultsForm
        If AnywhereObject.CurrentResultsQuestion IsNot Nothing Then oResults.UpdateData(AnywhereObject.CurrentResultsQuestion, Nothing, True)
        oResults.Visible = True
        oResults.KeepChartOpen = keepChartOpen
        ' DoEvents lets the shown form paint before this returns.
        Application.DoEvents()
    End Sub

    ''' <summary>A kept chart hides only when forced.</summary>
    Public Sub HideChart(Optional ByVal forceHide As Boolean = False)
        If Not AnywhereObject.ResultsForm.KeepChartOpen OrElse forceHide Then
            AnywhereObject.ResultsForm.Visible = False
            btnCharts.Selected = False
        End If
    End Sub

    ''' <summary>A click on a disabled button still clears its Selected highlight.</summary>
    Private Sub btnResponseGrid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResponseGrid.Click
        If btnResponseGrid.Enabled Then
            ToggleResponseGrid(True)
        Else
            btnResponseGrid.Selected = False
        End If
    End Sub

    ''' <summary>Callers pass True when btnResponseGrid.Selected already holds the wanted state, as after a click.</summary>
    Public Sub ToggleResponseGrid(Optional ByVal bDoNotToggle As Boolean = False)
        Dim bShow As Boolean = btnResponseGrid.Selected
        If Not bDoNotToggle Then bShow = Not bShow
        If bShow Then
            ShowResponseGrid()
        Else
            HideResponseGrid()
        End If
    End Sub

    ''' <summary>
    ''' The grid of the question polled (or, when not polling, of the list question selected); none
    ''' for an anonymous session or question. A question without its own grid type takes the bar's.
    ''' </summary>
    Private Sub ShowResponseGrid()
        Dim oQuestion As TTQuestion = Nothing
        If AnywhereObject.IsPolling Then
            oQuestion = AnywhereObject.CurrentSession.CurrentQuestion
        ElseIf AnywhereObject.QuestionList IsNot Nothing AndAlso cmbQuestionList.SelectedIndex <> cmbQuestionList.Items.Count - 1 Then
            oQuestion = AnywhereObject.QuestionList.Question(QuestionInfo.Index - 1)
        End If
        ' These early exits leave the button as it was.
        If oQuestion Is Nothing OrElse AnywhereObject.CurrentSession.IsAnonymous OrElse oQuestion.Anonymous Then Exit Sub
        btnResponseGrid.Selected = True

        Dim oGrid As TTResponseGrids.frmResponseGrid = AnywhereObject.ResponseGrid
        oGrid.UpdateSettings()
        oGrid.SetDisplayType(AnywhereObject.Settings.TPAWCellText)
        If oQuestion.ResponseGrid = TTQuestion.TTResponseGrid.NONE Then
            oGrid.ResponseGridType = AnywhereObject.Settings.TPAWResponseGridType
        Else
            oGrid.ResponseGridType = oQuestion.ResponseGrid
        End If
        Analytics.PollingSession.usedResponseGrid = True
        oGrid.Show()
    End Sub

    Public Sub HideResponseGrid()
        btnResponseGrid.Selected = False
        AnywhereObject.ResponseGrid.Visible = False
    End Sub

    Private Sub btnResponseDisplay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResponseDisplay.Click
        ToggleResponseDisplay()
    End Sub

    ''' <summary>
    ''' A visible display closes; a hidden or minimized one is shown, on top. Nothing happens while
    ''' the current question is anonymous.
    ''' </summary>
    Public Sub ToggleResponseDisplay()
        If AnywhereObject.CurrentQuestion IsNot Nothing AndAlso AnywhereObject.CurrentQuestion.Base.Anonymous Then
            btnResponseDisplay.Selected = False
            Exit Sub
        End If
        Dim oDisplay As TTResponseGrids.frmResponseDisplay = AnywhereObject.ResponseDisplayForm
        If oDisplay.Visible AndAlso oDisplay.WindowState <> FormWindowState.Minimized Then
            oDisplay.Close()
        Else
            oDisplay.TopMost = True
            oDisplay.Show()
            oDisplay.WindowState = FormWindowState.Normal
        End If
        btnResponseDisplay.Selected = Not oDisplay.IsDisposed AndAlso oDisplay.Visible
    End Sub

    Private Sub btnTimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTimer.Click
        ToggleCountdown(True)
    End Sub

    ''' <summary>
    ''' Callers pass True when btnTimer.Selected already holds the wanted state, as after a click. The
    ''' countdown takes the current question's time when that question has its own, else the default.
    ''' </summary>
    Public Sub ToggleCountdown(Optional ByVal bDoNotToggle As Boolean = False)
        If Not bDoNotToggle Then btnTimer.Selected = Not btnTimer.Selected
        Dim oCountdown As frmCountdown = AnywhereObject.CountDownForm
        If btnTimer.Selected Then
            ' An exception from Show is swallowed; the button then shows the countdown as closed.
            Try
                oCountdown.Show()
            Catch ex As Exception
            End Try
        Else
            oCountdown.Close()
        End If
        btnTimer.Selected = Not oCountdown.IsDisposed AndAlso oCountdown.Visible
    End Sub

    Private Sub btnConnInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConnInfo.Click
        ToggleLoginInfo(btnConnInfo.Selected)
    End Sub

    ''' <summary>Shows or hides the connection information and keeps the setting in step.</summary>
    Public Sub ToggleLoginInfo(ByVal MakeVisible As Boolean)
        btnConnInfo.Selected = MakeVisible
        If MakeVisible Then
            SoldaLin.LoginInfo.DisplayLoginInfo()
        Else
            SoldaLin.LoginInfo.HideLoginInfo()
        End If
        AnywhereObject.Settings.DisplayConnectionInfo = MakeVisible
    End Sub

    Private Sub btnMessaging_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMessaging.Click
        ToggleMessaging()
    End Sub

    Private Sub mnuFeedback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFeedback.Click
        btnMessaging.Selected = True
        ToggleMessaging()
    End Sub

    ''' <summary>Shows the messaging window while the button is selected; showing it marks the messages as read.</summary>
    Private Sub ToggleMessaging()
        If btnMessaging.Selected Then
            AnywhereObject.MessagingForm.Show()
            AnywhereObject.MessagingForm.BringToFront()
            btnMessaging.Image = My.Resources.showbar_messaging
            btnMessaging.Refresh()
        Else
            AnywhereObject.MessagingForm.Hide()
        End If
    End Sub

#End Region

#Region " Participants: registration and attendance "

    ''' <summary>True as soon as any participant has a first name, last name or user info; a Nothing or empty list gives False.</summary>
    Public Function ValidRegistrationParticipants(ByVal oPartList As TTParticipantList) As Boolean
        If oPartList Is Nothing Then Return False
        For i As Integer = 0 To oPartList.Count - 1
            If Not String.IsNullOrEmpty(oPartList.Participants(i).FirstName) OrElse Not String.IsNullOrEmpty(oPartList.Participants(i).LastName) OrElse Not String.IsNullOrEmpty(oPartList.Participants(i).Userinfo) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>The registration form takes the responses only while its modal dialog is open.</summary>
    Private Sub mnuRegistrationTool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRegistrationTool.Click
        Dim ofrmReg As New TTUserControls.frmRegistration(AnywhereObject.CurrentSession.ParticipantList, AnywhereObject.ResponseSource, CType(AnywhereObject.Settings, TTUserControls.iTTUserControlSettings))
        AnywhereObject.PollingObject = ofrmReg
        ofrmReg.ShowDialog(Me)
        AnywhereObject.PollingObject = Nothing
    End Sub

    ''' <summary>Takes attendance with the response devices; the attendance form takes the responses only while it is open.</summary>
    Private Sub mnuAttendance_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAttendance.Click
        If Not ReadyToPoll() Then Exit Sub
        Dim ofrmAttendance As New TTUserControls.frmAttendance(CType(AnywhereObject.Settings, TTUserControls.iTTUserControlSettings), AnywhereObject.CurrentSession, AnywhereObject.ResponseSource)
        AnywhereObject.PollingObject = ofrmAttendance
        ofrmAttendance.ShowDialog(Me)
        AnywhereObject.PollingObject = Nothing
    End Sub

#End Region

#Region " Session "

    Private Sub mnuSaveSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveSession.Click
        AnywhereObject.SaveSession(False)
    End Sub

    Private Sub mnuSaveAsNewSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveAsNewSession.Click
        AnywhereObject.SaveSessionPrompt(False)
    End Sub

    ''' <summary>Only a session whose participant list is a course that takes grades can be uploaded.</summary>
    Private Sub mnuSaveAndUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveAndUpload.Click
        If allowUpload Then AnywhereObject.SaveSession(True)
    End Sub

    Private Sub mnuResetSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuResetSession.Click
        Dim oSession As TTSession = AnywhereObject.CurrentSession
        AnywhereObject.ResetSession()
        If AnywhereObject.CurrentSession IsNot oSession Then SessionReplaced()
    End Sub

    Private Sub mnuContinueSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuContinueSession.Click
        Dim oSession As TTSession = AnywhereObject.CurrentSession
        AnywhereObject.ContinueSession()
        If AnywhereObject.CurrentSession IsNot oSession Then SessionReplaced()
    End Sub

    ''' <summary>
    ''' After a reset or a continued session: the list starts again at its first question (without a
    ''' list the blank question is renumbered), the count and the chart button clear, and the
    ''' participant list is shown again.
    ''' </summary>
    Private Sub SessionReplaced()
        bShowLastPolled = False
        If AnywhereObject.QuestionList IsNot Nothing AndAlso AnywhereObject.QuestionList.QuestionCount > 0 Then
            QuestionInfo.ResetQuestionInfo(AnywhereObject.QuestionList)
            cmbQuestionList.SelectedIndex = 0
        Else
            SetBlankQuestion()
        End If
        lblResponses.Text = "0"
        AnywhereObject.PresentationForm.Hide()
        btnCharts.Selected = False
        OnParticipantListChanged()
        SetAnonymousState()
        UpdatePollingStatus()
    End Sub

    ''' <summary>
    ''' Closing ends a poll, then asks about unsaved data (Cancel keeps the bar open); the windows the
    ''' bar opened go with it.
    ''' </summary>
    Private Sub frmMainAnyWhere_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        If AnywhereObject.IsPolling Then EndPolling(True)
        If Not AnywhereObject.CheckForUnsavedData() Then
            e.Cancel = True
            Exit Sub
        End If
        Analytics.EndPollingSession(AnywhereObject.CurrentSession)
        AnywhereObject.Settings.ShowBarExpanded = _ShowbarInfoEnabled
        HideResponseGrid()
        SoldaLin.LoginInfo.HideLoginInfo()
        If nicoTPAW.Visible Then nicoTPAW.Visible = False
        SoldaLin.LoginInfo.Destroy()
    End Sub

#End Region

#Region " Question list "

    Private Sub mnuViewQuestionList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewQuestionList.Click
        If mnuViewQuestionList.Checked Then
            mnuViewQuestionList.Checked = False
            QuestionInfo.HideQuestionInfo()
        Else
            mnuViewQuestionList.Checked = True
            QuestionInfo.ShowQuestionInfo()
        End If
    End Sub

    ''' <summary>This only hides the list row; the list stays loaded.</summary>
    Private Sub btnCloseQList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCloseQList.Click
        mnuViewQuestionList.Checked = False
        QuestionInfo.HideQuestionInfo()
    End Sub

    Private Sub mnuCloseQuestionList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCloseQuestionList.Click
        CloseQuestionList()
    End Sub

    ''' <summary>Unloads the list: its menus and row go back to the no-list state and quick polls use the blank question.</summary>
    Private Sub CloseQuestionList()
        AnywhereObject.QuestionList = Nothing
        mnuViewQuestionList.Checked = False
        mnuViewQuestionList.Enabled = False
        mnuCloseQuestionList.Enabled = False
        btnCloseQList.Enabled = False
        cmbQuestionList.Enabled = False
        mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon & " " & My.Resources.Localization.None
        mnuChangeQuestionList.Text = My.Resources.Localization.LoadQuestionList
        QuestionInfo.HideQuestionInfo()
        AnywhereObject.PresentationForm.Hide()
        SetAnonymousState()
        SetBlankQuestion()
    End Sub

#End Region

#Region " Menus, window, style and help "

    ''' <summary>
    ''' AutoSize is switched off here, so the one-pixel height bump happens on the first opening
    ''' only. Reset and save need questions and no open poll.
    ''' </summary>
    Private Sub mnuMain_Opened(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMain.Opened
        If mnuMain.AutoSize Then
            mnuMain.AutoSize = False
            mnuMain.Height = mnuMain.Height + 1
        End If
        Dim bHasQuestions As Boolean = AnywhereObject.CurrentSession IsNot Nothing AndAlso AnywhereObject.CurrentSession.QuestionCount > 0
        mnuResetSession.Enabled = bHasQuestions AndAlso Not AnywhereObject.IsPolling
        mnuSaveSession.Enabled = bHasQuestions AndAlso Not AnywhereObject.IsPolling
        mnuSaveAsNewSession.Enabled = bHasQuestions AndAlso Not AnywhereObject.IsPolling
    End Sub

    ''' <summary>The menu is cancelled while this form cannot take focus, as when it is disabled or hidden.</summary>
    Private Sub mnuMain_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuMain.Opening
        If Not Me.CanFocus Then e.Cancel = True
    End Sub

    Private Sub mnuMain_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles mnuMain.Paint
        ' Repeated double clicks can keep the menu from painting fully without this.
        Application.DoEvents()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnMinimize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMinimize.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub mnuShowbar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuShowbar.Click
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    ''' <summary>The poll group border is white on a dark background and black on a light one.</summary>
    Private Sub backgroundChanged(ByVal newColor As Color) Handles tpStyle.BackColorChanged
        gbPoll.BorderColor = If(CYVIRO.TTStyle.IsDarkBackground(newColor), Color.White, Color.Black)
    End Sub

    Private Sub handleStyleChanged() Handles tpStyle.StyleChanged
        DrawGlossGradient = tpStyle.ShowbarDrawGradient
        CornerRadius = tpStyle.ShowbarCornerRadius
        Invalidate()
    End Sub

    ''' <summary>The user guide opens at its Anywhere polling section.</summary>
    Private Sub mnuUserGuide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUserGuide.Click
        TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.Anywhere)
    End Sub

    Private Sub mnuAnyWhereHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAnyWhereHelp.Click
        Repository.OpenHelpLink(ANYWHERE_CONTEXT_HELP_LINK)
    End Sub

    Private Sub mnuTutorials_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTutorials.Click
        Repository.OpenHelpLink("https://www.tutorials.example/desktop/video-tutorials/")
    End Sub

#End Region

End Class
