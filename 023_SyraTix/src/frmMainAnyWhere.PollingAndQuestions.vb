' Keeps the main polling toolbar form in step with the polling controller that
' AnyWhereControllerModule.AnywhereObject exposes: it answers the controller's viewer callbacks
' for state changes, responses and device changes, and it enables or disables menus and buttons,
' the title, the tray balloon tip and the seat warning. Opening a presentation poll runs
' OnPollingStateChanged, which applies anonymity, starts any countdown, opens the response grid,
' refreshes the count and then calls UpdatePollingStatus; UpdatePollingStatus then calls
' UpdateStatusLabel and SetBalloonText. The question list combo, the blank presentation question
' in m_oPresentationQuestion and the presentation window share the one-based
' TTQuestionInfo.QuestionInfo.Index and the bPopulatingQuestionListCombo and bShowLastPolled
' flags.
#Region "Imports statements"

Imports CYVIRO
Imports Lorvonia.TTSessionLibrary
Imports TTPollingController
Imports TTResponseGrids
Imports Turning.Repository
Imports Turning.Repository.Analytics

#End Region

Partial Public Class frmMainAnyWhere
    Inherits CYVIRO.PillBoxForm
    Implements TTPollingController.ITTPollingViewer, TTPollingController.ITTParticipantListViewer, TTPollingController.ITTMessagingViewer, TTPollingController.ITTSessionViewer

#Region "Controls"

#End Region

#Region "Private Variables"

    'Form level var to store current question (in future should be passing it off to Polling question for tracking of session, answers etc)

#End Region

#Region "Simplify the ShowbarInfo as a property"
#End Region

#Region "Changes To Polling Button and Controls"

#Region "BalloonText"

    ''' <summary>
    ''' Builds the tray icon's balloon text from the current session and shows it. If there is no
    ''' current question, the balloon text is not changed and no tip is shown.
    ''' </summary>
    Private Sub SetBalloonText(ByVal bPollingOpen As Boolean)

        ' The counts and question type stay empty unless a current question exists, and then only
        ' the closed-poll text uses the counts.
        Dim strBalloonPollState As String = ""
        Dim strPollListName As String = ""
        Dim strResponseCount As String = ""
        Dim strFeedbackCount As String = ""
        Dim strQuestionType As String = ""

        ' The list name is chosen in order: an anonymous session wins over an auto list, and only
        ' when it is neither is ParticipantList read for its name.
        If AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous = True Then
            strPollListName = My.Resources.Localization.plwiz_Anon
        ElseIf AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAutoList = True Then
            strPollListName = My.Resources.Localization.plwiz_Auto
        Else
            strPollListName = AnyWhereControllerModule.AnywhereObject.CurrentSession.ParticipantList.Name
        End If

        If AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion IsNot Nothing Then

            strResponseCount = AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.ResponseCount.ToString
            strFeedbackCount = CStr(AnyWhereControllerModule.AnywhereObject.CurrentSession.UserSubmittedFeedbackCount)

            ' Short answer, numeric and essay questions get their own labels. Any other type is
            ' labelled by its answer count, using the plural resource only above one: AnswerCount
            ' 4 gives NumberAnswers with "4", while 1 or 0 gives NumberAnswer.
            If AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
                strQuestionType = My.Resources.Localization.ShortAnswer
            ElseIf AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.TPQuestionType = TTQuestionType.Numeric Then
                strQuestionType = My.Resources.Localization.NumericResponse
            ElseIf AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.TPQuestionType = TTQuestionType.Essay Then
                strQuestionType = My.Resources.Localization.Essay
            ElseIf AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.AnswerCount > 1 Then
                strQuestionType = DisplayString(My.Resources.Localization.NumberAnswers, CStr(AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.AnswerCount))
            Else
                strQuestionType = DisplayString(My.Resources.Localization.NumberAnswer, CStr(AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.AnswerCount))
            End If
            ' An open poll shows type, state and list. A closed poll also shows the response and
            ' feedback counts, since by then they are final for the question.
            If bPollingOpen = True Then
                strBalloonPollState = My.Resources.Localization.PollingOpen_ShowbarCollapsed
                Me.nicoTPAW.BalloonTipText = DisplayString(My.Resources.Localization.QuesTypeColonParam, strQuestionType) & vbCrLf &
                    DisplayString(My.Resources.Localization.PollStatusColonParam, strBalloonPollState) & vbCrLf &
                    DisplayString(My.Resources.Localization.ParticipantListColonParam, strPollListName)
            Else
                strBalloonPollState = My.Resources.Localization.PollingClosed_ShowbarCollapsed
                Me.nicoTPAW.BalloonTipText = DisplayString(My.Resources.Localization.QuesTypeColonParam, strQuestionType) & vbCrLf &
                    DisplayString(My.Resources.Localization.PollStatusColonParam, strBalloonPollState) & vbCrLf &
                    DisplayString(My.Resources.Localization.ParticipantListColonParam, strPollListName) & vbCrLf &
                    DisplayString(My.Resources.Localization.ResponsesColonParam, strResponseCount) & vbCrLf &
                    DisplayString(My.Resources.Localization.FeedbackColonParam, strFeedbackCount)
            End If
            ' The argument is the timeout passed to NotifyIcon.ShowBalloonTip.
            Me.nicoTPAW.ShowBalloonTip(5)
        End If
    End Sub

#End Region

#Region "ShowStartPollingButton"
    ''' <summary>
    ''' Sets the tooltip and the start image on the poll button. The _ShowbarInfoEnabled flag picks
    ''' between the two image sets, one for each bar layout.
    ''' </summary>
    Public Sub DisplayStartPollingButton()
        Me.ToolTip1.SetToolTip(Me.btnPoll, My.Resources.Localization.OpenPollingMsg)
        If (_ShowbarInfoEnabled) Then
            Me.btnPoll.Image = My.Resources.Resources.poll_small4
        Else
            Me.btnPoll.Image = My.Resources.Resources.poll_collapsed
        End If
    End Sub
#End Region

#Region "ShowStopPollingButton"
    ''' <summary>
    ''' Mirrors DisplayStartPollingButton with the stop tooltip and the stop images, using the same
    ''' image-set choice.
    ''' </summary>
    Public Sub DisplayStopPollingButton()
        Me.ToolTip1.SetToolTip(Me.btnPoll, My.Resources.Localization.ClosePollingMsg)
        If (_ShowbarInfoEnabled) Then
            Me.btnPoll.Image = My.Resources.Resources.stop_small
        Else
            Me.btnPoll.Image = My.Resources.Resources.stop_collapsed
        End If
    End Sub
#End Region

#End Region

#Region "Changes in Polling status"
    ''' <summary>
    ''' Brings every polling-related control in line with the controller. "Polling" here means an
    ''' open poll of the Presentation type, so an open poll of any other type leaves the form in its
    ''' not-polling layout.
    ''' </summary>
    Public Sub UpdatePollingStatus()
        Dim bPolling As Boolean = False
        bPolling = (AnyWhereControllerModule.AnywhereObject.CurrentPollingState = TTPollingController.ITTPollingController.PollingState.Open AndAlso AnyWhereControllerModule.AnywhereObject.CurrentPollingType = TTPollingController.ITTPollingController.PollingType.Presentation)

        ' Items that create questions or change the session or settings are disabled for as long
        ' as a presentation poll is open, and are enabled again by the next call after it closes.
        Me.mnu2Answer.Enabled = Not bPolling
        Me.mnu3Answer.Enabled = Not bPolling
        Me.mnu4Answer.Enabled = Not bPolling
        Me.mnu5Answer.Enabled = Not bPolling
        Me.mnu6Answer.Enabled = Not bPolling
        Me.mnu7Answer.Enabled = Not bPolling
        Me.mnu8Answer.Enabled = Not bPolling
        Me.mnu9Answer.Enabled = Not bPolling
        Me.mnu10Answer.Enabled = Not bPolling
        Me.mnuNumericResp.Enabled = Not bPolling
        Me.mnuShortAnswer.Enabled = Not bPolling
        Me.mnuEssay.Enabled = Not bPolling
        Me.mnuGroupAssignment.Enabled = Not bPolling
        Me.mnuTeamAssignment.Enabled = Not bPolling
        Me.mnuCustomQuestion.Enabled = Not bPolling
        Me.mnuMultipleResponse.Enabled = Not bPolling
        ' Attendance has one more condition than the other items: it also stays off for an
        ' anonymous session.
        Me.mnuAttendance.Enabled = Not bPolling And Not AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous
        Me.mnuContinueSession.Enabled = Not bPolling
        Me.mnuResetSession.Enabled = Not bPolling
        Me.mnuSaveSession.Enabled = Not bPolling
        Me.mnuSaveAsNewSession.Enabled = Not bPolling
        Me.mnuSettings.Enabled = Not bPolling

        ' The timer button works the other way round from the menus and is usable only while a
        ' poll is open.
        Me.btnTimer.Enabled = bPolling

        ' For an anonymous or auto-list session the registration tool is always off. Otherwise it
        ' is off while polling and, when closed, depends on ValidRegistrationParticipants for the
        ' session's participant list.
        If AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous OrElse AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAutoList Then
            Me.mnuRegistrationTool.Enabled = False
        Else
            Me.mnuRegistrationTool.Enabled = If(bPolling = True, False, ValidRegistrationParticipants(AnyWhereControllerModule.AnywhereObject.CurrentSession.ParticipantList))
        End If

        ' The question list controls are locked during a poll. When it is closed, closing the list
        ' and picking from the combo need a loaded QuestionList, while changing the list is always
        ' allowed.
        If bPolling Then
            Me.mnuCloseQuestionList.Enabled = False
            Me.mnuDeleteLastQuestion.Enabled = False
            Me.btnCloseQList.Enabled = False
            Me.cmbQuestionList.Enabled = False
            Me.mnuChangeQuestionList.Enabled = False
        Else
            Me.mnuCloseQuestionList.Enabled = (AnyWhereControllerModule.AnywhereObject.QuestionList IsNot Nothing)
            Me.btnCloseQList.Enabled = (AnyWhereControllerModule.AnywhereObject.QuestionList IsNot Nothing)
            Me.cmbQuestionList.Enabled = (AnyWhereControllerModule.AnywhereObject.QuestionList IsNot Nothing)
            Me.mnuChangeQuestionList.Enabled = True
        End If

        'Charts
        If bPolling Then
            ' While a poll is open, charts are enabled only for the single response, multiple
            ' response and moment-to-moment polling modes. When polling is closed they are always enabled.
            If AnyWhereControllerModule.AnywhereObject.CurrentPollingMode = Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.SingleResponse OrElse AnyWhereControllerModule.AnywhereObject.CurrentPollingMode = Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.MultiResponse OrElse AnyWhereControllerModule.AnywhereObject.CurrentPollingMode = Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.MomentToMoment Then
                Me.btnCharts.Enabled = True
            Else
                Me.btnCharts.Enabled = False
            End If
        Else
            Me.btnCharts.Enabled = True
        End If

        'Toggle the Polling button image to Stop
        If bPolling Then
            ' A checked anonymous item is locked during the poll, so the question's anonymity
            ' can't be toggled partway through. An unchecked item is left as it is.
            If mnuAnonymousQuestion.Checked Then
                mnuAnonymousQuestion.Enabled = False
            End If
            DisplayStopPollingButton()
        Else
            ' The response grid button is only turned off here; it is turned on by
            ' OnPollingStateChanged when a poll opens.
            Me.btnResponseGrid.Enabled = False
            DisplayStartPollingButton()
        End If

        ' The title and balloon are refreshed after the controls, so they describe the state that
        ' was just applied.
        UpdateStatusLabel(bPolling)

        If AnyWhereControllerModule.AnywhereObject.Settings.ShowBalloonTip = True Then
            SetBalloonText(bPolling)
        End If
        'Change the menu items for stopping
        Me.mnuStopPolling.Visible = bPolling
        ' The separator is shown and hidden together with the stop item above it, so it never
        ' stands alone in the menu.
        Me.ToolStripSeparator12.Visible = bPolling
    End Sub

    ''' <summary>
    ''' Asks the controller to end polling and then resets the form's anonymous toggle, both the
    ''' menu check and the controller flag. It also hides the response grid and turns charts back on
    ''' when a question was polled.
    ''' </summary>
    Public Sub EndPolling(Optional ByVal OverrideShowResults As Boolean = False)
        AnyWhereControllerModule.AnywhereObject.EndPolling()
        ' SetAnonymousState is called only for a session that is not anonymous as a whole, since
        ' an anonymous session keeps its state regardless of the per-question toggle.
        If Not AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous Then
            AnyWhereControllerModule.AnywhereObject.MainForm.SetAnonymousState()
        End If
        mnuAnonymousQuestion.Checked = False
        AnyWhereControllerModule.AnywhereObject.AnonymousToggle = False
        HideResponseGrid()

        If AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion IsNot Nothing Then
            Me.btnCharts.Enabled = True
        End If
    End Sub

#Region "Update Form Title"
    ''' <summary>
    ''' Sets the window text to the polling type text or to the closed text. FormTitle copies it
    ''' only while the bar is expanded and is blank when the bar is collapsed.
    ''' </summary>
    Public Sub UpdateStatusLabel(ByVal bPolling As Boolean)
        If bPolling Then
            Me.Text = PollingTypeText()
        Else
            Me.Text = My.Resources.Localization.PollingClosed
        End If
        If ShowbarExpanded = True Then
            Me.FormTitle = Me.Text
        Else
            Me.FormTitle = ""
        End If
    End Sub

#End Region

#End Region

#Region "Drop Down"

    ''' <summary>
    ''' A right click opens the poll menu just below the button, but only when the bar is collapsed.
    ''' Other buttons are not handled here.
    ''' </summary>
    Private Sub btnPoll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPoll.MouseDown

        'check to see if mouse button pushed was the right mouse button
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            If Not ShowbarExpanded Then
                mnuPoll.Show(btnPoll, 0, btnPoll.Height)
            End If
            Exit Sub
        End If

    End Sub
#End Region

#Region "Unsaved Data"

    ''' <summary>
    ''' Hands the current session to Recovery.BackupSessionData.
    ''' </summary>
    Public Function BackupUnsavedData() As Boolean
        Recovery.BackupSessionData(AnyWhereControllerModule.AnywhereObject.CurrentSession)
    End Function

#End Region

#Region "Respond to Polling Events"

    'Raised by the PollingObject when the polling status changes
    Public Sub OnPollingStateChanged(ByVal newType As ITTPollingController.PollingType, ByVal newState As ITTPollingController.PollingState) Implements ITTPollingViewer.OnPollingStateChanged
        ' Opening a presentation poll relies on the session having a current question, which is
        ' read without a null check throughout this branch.
        If newType = ITTPollingController.PollingType.Presentation AndAlso newState = ITTPollingController.PollingState.Open Then
            ' The question is made anonymous when either the menu item is checked or the question
            ' itself is flagged anonymous.
            If mnuAnonymousQuestion.Checked OrElse AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.Anonymous Then
                MakeAnonymous()
            End If
            ' The response grid needs both the session and the question to be non-anonymous,
            ' because it shows who answered what.
            Me.btnResponseGrid.Enabled = Not AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous AndAlso Not AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.Anonymous
            ' SessionContinued is reset each time a poll opens, so a continued-session state does
            ' not carry over into the new question.
            frmResponseDisplay.SessionContinued = False
            Me.btnResponseDisplay.Enabled = Not AnyWhereControllerModule.AnywhereObject.CurrentQuestion.Base.Anonymous

            ' A list question with its own countdown time starts its countdown too.
            If AnyWhereControllerModule.AnywhereObject.Settings.CountdownTimer OrElse (AnyWhereControllerModule.AnywhereObject.PollingFromQuestionList AndAlso AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.CountdownTimer AndAlso AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.CountdownTime > 0) Then
                ToggleCountdown(False)
            End If

            ' Quick polls open the grid when the setting says so, with the bar's grid type; list
            ' questions open it when they have a grid type of their own.
            If Me.btnResponseGrid.Enabled Then
                If Not AnyWhereControllerModule.AnywhereObject.PollingFromQuestionList AndAlso AnyWhereControllerModule.AnywhereObject.Settings.AWResponseGrid Then
                    ' For a quick poll, the bar's grid type setting overwrites the question's own
                    ' grid type before the grid opens.
                    AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.ResponseGrid = AnyWhereControllerModule.AnywhereObject.Settings.TPAWResponseGridType
                    ShowResponseGrid()
                ElseIf AnyWhereControllerModule.AnywhereObject.PollingFromQuestionList AndAlso AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.ResponseGrid <> TTQuestion.TTResponseGrid.NONE Then
                    ShowResponseGrid()
                End If
            End If

            ' Refreshing the count also arms the seat warning timer, so a new poll gets a seat
            ' check straight away.
            UpdateResponseCount()

            ' The Exit Sub keeps this path from falling through to the closed-state handling
            ' below.
            UpdatePollingStatus()
            Exit Sub
        ElseIf newType = ITTPollingController.PollingType.Presentation AndAlso newState = ITTPollingController.PollingState.Closed Then
            ' On close, the countdown window and the overlay are dismissed if they are showing.
            If AnyWhereControllerModule.AnywhereObject.CountDownForm.Visible Then
                AnyWhereControllerModule.AnywhereObject.CountDownForm.Close()
            End If

            If OverlayForm.IsVisible Then
                OverlayForm.HideOverlay()
            End If

            ' When polling from a list, the combo moves to the next item after each close, and it
            ' stops on the Blank entry that populateQuestionListCombo adds last. With 3 questions
            ' the items are 0 to 3, with 3 being Blank: closing at 1 selects 2, closing at 2
            ' selects Blank, and at 3 nothing moves.
            If (AnyWhereControllerModule.AnywhereObject.PollingFromQuestionList AndAlso Me.cmbQuestionList.SelectedIndex < Me.cmbQuestionList.Items.Count - 1) Then
                Dim bCurrentPopulatingQuestionListValue As Boolean = bPopulatingQuestionListCombo
                ' The flag is raised around the index change and then set back to its saved value
                ' rather than False, so a caller that already had it set keeps it set.
                bPopulatingQuestionListCombo = True
                Me.cmbQuestionList.SelectedIndex += 1
                bPopulatingQuestionListCombo = bCurrentPopulatingQuestionListValue
            End If
            UpdatePollingStatus()
        End If

    End Sub

    ''' <summary>
    ''' Shows the current question's response count and arms the seat warning timer. The timer turns
    ''' itself off on its tick, so each update schedules one more seat check.
    ''' </summary>
    Private Sub UpdateResponseCount()
        lblResponses.Text = AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.ResponseCount
        tmrSeatWarning.Enabled = True
    End Sub

    ''' <summary>
    ''' Undoes UpdateResponseCount by stopping the seat check, zeroing the label and hiding the
    ''' warning panel.
    ''' </summary>
    Private Sub ClearResponseCount()
        tmrSeatWarning.Enabled = False
        lblResponses.Text = "0"
        pnlSeatWarning.Visible = False
    End Sub

    ''' <summary>
    ''' A cleared response and a received response are handled the same way, because both just
    ''' re-read the total from the question.
    ''' </summary>
    Public Sub OnResponseCleared(ByVal response As TTResponse) Implements ITTPollingViewer.OnResponseCleared
        UpdateResponseCount()
    End Sub

    Public Sub OnResponseReceived(ByVal response As TTResponse) Implements ITTPollingViewer.OnResponseReceived
        UpdateResponseCount()
    End Sub
    ''' <summary>
    ''' The login info is always refreshed when devices change, but it is only shown when the
    ''' DisplayConnectionInfo setting is on.
    ''' </summary>
    Public Sub OnDevicesChanged() Implements ITTPollingViewer.OnDevicesChanged
        SoldaLin.LoginInfo.UpdateLoginInfo()
        If AnyWhereControllerModule.AnywhereObject.Settings.DisplayConnectionInfo = True Then
            SoldaLin.LoginInfo.DisplayLoginInfo()
        End If
    End Sub
#End Region

#Region "Seat Warning"

    ''' <summary>
    ''' This is a one-shot check: the timer disables itself first and runs again only when
    ''' UpdateResponseCount arms it.
    ''' </summary>
    Private Sub tmrSeatWarning_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSeatWarning.Tick
        tmrSeatWarning.Enabled = False

        If AnyWhereControllerModule.AnywhereObject.CurrentQuestion IsNot Nothing Then
            ' A positive ExceedsSeatCount means the question has more participants than seats, and
            ' the session keeps the highest overage seen so far.
            Dim ExceedsSeatCount As Integer = AnyWhereControllerModule.AnywhereObject.CurrentQuestion.Base.ExceedsSeatCount()
            If ExceedsSeatCount > 0 Then
                ' For example, with 2 recorded and 5 now, the value becomes 5; a later 3 leaves it
                ' at 5.
                If PollingSession.exceeded_seat_count < ExceedsSeatCount Then
                    PollingSession.exceeded_seat_count = ExceedsSeatCount
                End If

                ' The icon, start time and marquee are set only when the warning first appears, so
                ' later ticks while it stays visible don't restart the marquee.
                If Not pnlSeatWarning.Visible Then
                    pnlSeatWarning.BackgroundImage = My.Resources.Resources.rosterfull_icon_16px
                    seatWarningStart = Now
                    tmrMarquee.Enabled = True
                End If

                pnlSeatWarning.Visible = True
            Else
                ' When the count is back within the seats, the warning and marquee stop. If there
                ' is no current question, the panel is left as it was.
                pnlSeatWarning.Visible = False
                tmrMarquee.Enabled = False
            End If
        End If
    End Sub

#End Region

#Region "Question Information Show/Hide"

    ''' <summary>
    ''' Shows or hides the question info panel, keeps the menu check in step and records the state
    ''' in m_bQListDisplayed. The form grows or shrinks by the panel height only when the gap
    ''' between gbPoll and gbButtons shows that the panel's space is not already there or still
    ''' there.
    ''' </summary>
    Public Property QuestionPanelVisible() As Boolean
        Get
            Return pnlQuestionInfo.Visible
        End Get
        Set(ByVal value As Boolean)
            pnlQuestionInfo.Visible = value
            mnuItemQuestionInfo.Checked = value
            If value Then
                PillGradientOffset = -19
                ' For example, with a gap of 10 and a panel of 40, the form grows by 40. On
                ' hiding, a gap of 50 against 40 shrinks it by 40, and a gap of 40 leaves the
                ' height alone.
                If ((gbButtons.Top - gbPoll.Bottom) < pnlQuestionInfo.Height) Then
                    Me.Height = Me.Height + pnlQuestionInfo.Height
                End If
                m_bQListDisplayed = True
            Else
                PillGradientOffset = -2
                If ((gbButtons.Top - gbPoll.Bottom) > pnlQuestionInfo.Height) Then
                    Me.Height = Me.Height - pnlQuestionInfo.Height
                End If
                m_bQListDisplayed = False
            End If
        End Set
    End Property
#End Region

#Region "Populate QuestionlistCombobox"
    ''' <summary>
    ''' Rebuilds the question list combo from the loaded list with bPopulatingQuestionListCombo held
    ''' up throughout. With no list loaded, the combo is not touched, although the flag still ends
    ''' up False.
    ''' </summary>
    Public Sub populateQuestionListCombo()
        Dim iIndex As Integer = 0
        Dim sCurText As String
        bPopulatingQuestionListCombo = True
        iIndex = 0
        If AnyWhereControllerModule.AnywhereObject.QuestionList IsNot Nothing Then

            AnyWhereControllerModule.AnywhereObject.MainForm.cmbQuestionList.Items.Clear()
            AnyWhereControllerModule.AnywhereObject.MainForm.cmbQuestionList.ClearSeparators()

            For iIndex = 0 To AnyWhereControllerModule.AnywhereObject.QuestionList.QuestionCount - 1
                sCurText = AnyWhereControllerModule.AnywhereObject.QuestionList.Question(iIndex).Text

                ' A question with empty text is listed by its EmptyQuestionText, so it never
                ' appears as a bare number.
                If sCurText = "" Then
                    sCurText = AnyWhereControllerModule.AnywhereObject.QuestionList.Question(iIndex).EmptyQuestionText
                End If

                ' Items are numbered from one: question 0 with the text "Capital?" becomes "1)
                ' Capital?", after ReplaceSpecialChars has been applied.
                AnyWhereControllerModule.AnywhereObject.MainForm.cmbQuestionList.Items.Add(ReplaceSpecialChars(CType((iIndex + 1), String) & ") " & sCurText))
            Next

            'Add Blank Item
            AnyWhereControllerModule.AnywhereObject.MainForm.cmbQuestionList.Items.Add(My.Resources.Localization.Blank)
            AnyWhereControllerModule.AnywhereObject.MainForm.cmbQuestionList.SetSeparator(-1)

            ' QuestionInfo.Index is one-based: Index 1 selects the first question, and Index equal
            ' to QuestionCount + 1 selects the Blank item.
            AnyWhereControllerModule.AnywhereObject.MainForm.cmbQuestionList.SelectedIndex = TTQuestionInfo.QuestionInfo.Index - 1
        End If
        bPopulatingQuestionListCombo = False
    End Sub
#End Region

#Region "Set QuestionProperties"

    Public Sub setCurrentQuestion(ByVal q As String)
        q = ReplaceSpecialChars(q)
    End Sub

    ''' <summary>
    ''' The index is assigned only when it differs from the current selection.
    ''' </summary>
    Public Sub setQLlistComboIndex(ByVal index As Integer)
        If (Me.cmbQuestionList.SelectedIndex <> index) Then
            Me.cmbQuestionList.SelectedIndex = index
        End If
    End Sub

    ''' <summary>
    ''' When bUpdatePresWindow is set, the cached presentation question is dropped; an index past
    ''' the last question gets a freshly built blank question, and any other index passes Nothing so
    ''' that updatePresentation falls back to the list question. When it is not set, the window goes
    ''' back to showing the last polled question.
    ''' </summary>
    Public Sub setQuestionNumber(ByVal index As Integer, Optional ByVal bUpdatePresWindow As Boolean = True)
        setCurrentQuestion(TTQuestionInfo.QuestionInfo.NextQuestion(index))
        If bUpdatePresWindow Then
            m_oPresentationQuestion = Nothing

            If (index > TTQuestionInfo.QuestionInfo.Count) Then
                SetBlankQuestion()
            End If

            If (AnyWhereControllerModule.AnywhereObject.PresentationForm.Visible) Then
                updatePresentation(m_oPresentationQuestion)
            End If
        Else
            bShowLastPolled = True 'Default
        End If

    End Sub

    ''' <summary>
    ''' Builds a stand-alone multiple-choice question in a new TPAW session that accepts one
    ''' response. Its text is numbered after the session's existing questions, so a session with 4
    ''' questions gets "5".
    ''' </summary>
    Public Sub SetBlankQuestion()
        m_oPresentationQuestion = New MultiChoiceQuestion(New TTSession(Lorvonia.TTSessionLibrary.TTSessionType.TPAW))
        With CType(m_oPresentationQuestion, Lorvonia.TTSessionLibrary.MultiChoiceQuestion)
            .ResponseLimit = 1
            .AllowDuplicates = AnyWhereControllerModule.AnywhereObject.Settings.DefaultAllowDuplicates
            .AllOrNothingScoring = False
            .BulletStyle = DirectCast(AnyWhereControllerModule.AnywhereObject.Settings, ITTControllerSettings).DefaultBulletStyle
            .Text = DisplayString(My.Resources.Localization.DefQuestText, CStr(AnyWhereControllerModule.AnywhereObject.CurrentSession.QuestionCount + 1))
            .HTML = "<SPAN style='FONT-FAMILY: " & AnyWhereControllerModule.AnywhereObject.Settings.QuickPollFontFamily & "; FONT-SIZE: " & AnyWhereControllerModule.AnywhereObject.Settings.QuickPollFontSize & "px;'>" & .Text & "</SPAN>"
            Dim IG As Integer
            Dim oAnswer As Lorvonia.TTSessionLibrary.TTAnswer = Nothing
            ' One answer is added for each default answer in the settings, with bullets from
            ' GetBullet in the chosen style; a count of 0 leaves the question without answers.
            For IG = 0 To (AnyWhereControllerModule.AnywhereObject.Settings.DefaultAnswersCount - 1)
                oAnswer = .AddAnswer(DisplayString(My.Resources.Localization.DefAnswerText, .GetBullet(IG)))
                oAnswer.HTML = "<SPAN style='FONT-FAMILY: " & AnyWhereControllerModule.AnywhereObject.Settings.QuickPollFontFamily & "; FONT-SIZE: " & AnyWhereControllerModule.AnywhereObject.Settings.QuickPollFontSize & "px;'>" & oAnswer.Text & "</SPAN>"
            Next
        End With
        ' Once the session has questions, the blank question takes its fonts from the session
        ' template so it matches them; before that it uses the quick poll font settings.
        If AnyWhereControllerModule.AnywhereObject.CurrentSession.QuestionCount > 0 Then
            'Setting the Template properties
            m_oPresentationQuestion.Parent.Template.QuestionFont = AnyWhereControllerModule.AnywhereObject.CurrentSession.Template.QuestionFont
            m_oPresentationQuestion.Parent.Template.QuestionFontSize = AnyWhereControllerModule.AnywhereObject.CurrentSession.Template.QuestionFontSize
            m_oPresentationQuestion.Parent.Template.AnswerFont = AnyWhereControllerModule.AnywhereObject.CurrentSession.Template.AnswerFont
            m_oPresentationQuestion.Parent.Template.AnswerFontSize = AnyWhereControllerModule.AnywhereObject.CurrentSession.Template.AnswerFontSize
        Else
            m_oPresentationQuestion.Parent.Template.QuestionFont = AnyWhereControllerModule.AnywhereObject.Settings.QuickPollFontFamily
            m_oPresentationQuestion.Parent.Template.QuestionFontSize = AnyWhereControllerModule.AnywhereObject.Settings.QuickPollFontSize
            m_oPresentationQuestion.Parent.Template.AnswerFont = AnyWhereControllerModule.AnywhereObject.Settings.QuickPollFontFamily
            m_oPresentationQuestion.Parent.Template.AnswerFontSize = AnyWhereControllerModule.AnywhereObject.Settings.QuickPollFontSize
        End If

    End Sub
#End Region

#Region "Presentation Window"

    ''' <summary>
    ''' A visible window is hidden. A hidden window with no poll open shows the last polled
    ''' question, with its correct-answer indicator setting, when bShowLastPolled is set and a
    ''' current question exists, and otherwise shows the presentation question. During a poll the
    ''' window is just made visible with its current content.
    ''' </summary>
    Public Sub TogglePresWindowVisibility()
        If AnyWhereControllerModule.AnywhereObject.PresentationForm.Visible Then
            AnyWhereControllerModule.AnywhereObject.PresentationForm.Hide()
        Else
            If Not AnyWhereControllerModule.AnywhereObject.IsPolling Then
                If bShowLastPolled AndAlso AnyWhereControllerModule.AnywhereObject.CurrentQuestion IsNot Nothing Then
                    updatePresentation(AnyWhereControllerModule.AnywhereObject.CurrentQuestion, AnyWhereControllerModule.AnywhereObject.CurrentQuestion.Base.UseCorrectAnswerIndicator)
                Else
                    updatePresentation(m_oPresentationQuestion)
                End If
            Else
                If AnyWhereControllerModule.AnywhereObject.IsPolling Then
                    AnyWhereControllerModule.AnywhereObject.PresentationForm.Visible = True
                End If

            End If
        End If
    End Sub

    Private Sub btnPresentation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPresentation.Click
        TogglePresWindowVisibility()
    End Sub

    'Switches the question number on the presentation window
    Private Sub updatePresentation(Optional ByVal oQuestion As Lorvonia.TTSessionLibrary.TTQuestion = Nothing, Optional ByVal bShowCAIndicator As Boolean = False)
        ' With no question passed, the list question at the one-based QuestionInfo.Index is used
        ' if it is in range. With Index 4 and 3 questions, the check 3 > 3 fails and nothing is
        ' displayed.
        If oQuestion Is Nothing Then
            If AnyWhereControllerModule.AnywhereObject.QuestionList IsNot Nothing Then
                If AnyWhereControllerModule.AnywhereObject.QuestionList.QuestionCount > TTQuestionInfo.QuestionInfo.Index - 1 Then
                    oQuestion = AnyWhereControllerModule.AnywhereObject.QuestionList.Question(TTQuestionInfo.QuestionInfo.Index - 1)
                End If
            End If
        End If
        If oQuestion IsNot Nothing Then
            frmPresentation.DisplayQuestion(oQuestion, bShowCAIndicator)
        End If
    End Sub

#End Region

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the components
        ' throws.
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

#End Region

End Class
