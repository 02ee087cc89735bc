' Runs the main form's animated collapse and expand, menu and button handlers for starting,
' stopping and following polls, the results-chart window, and the form's close-time cleanup. The
' animation is a chain of timer ticks: each handler works out the elapsed time since a stored
' start time, moves one edge over 250 ms, then snaps to its target, sets the next start time and
' starts the next timer with the next handler. Every poll-starting handler calls a Poll routine
' first and then reads ResponseDevices.IsPolling, because the grid, presentation and countdown
' steps only run once polling has really begun. The chart members share oResultsForm and the
' _KeepChartOpen flag, which decides whether a non-forced hide is ignored.
Option Strict Off
Option Explicit On

Imports Turning
Imports Turning.Repository
Imports Turning.Common.TT_Evo_Hardware
Imports Lorvonia.TTSessionLibrary
Imports Turning.TT_Evo_Hardware.Evo
Imports TTSessionLibrary.iTTQuestion
Imports CYVIRO.TTButton
Imports SyraTix.SoldaLin
Imports SyraTix.TTQuestionInfo
Imports SyraTix.MessagingForm
Imports TTResponseGrids
Imports SyraTix.Forms

Partial Public Class frmMain
    Inherits CYVIRO.PillBoxForm

#Region " Form Transitions "

    ''' <summary>
    ''' Horizontal phase of the collapse: while under 250 ms have passed since lStart, Left moves by
    ''' leftDelta in proportion to elapsed time (initialLeft 500, leftDelta 100, 125 ms gives 500 -
    ''' 100 * 0.5 = 450). After that, Left snaps to targetLeft and the height phase is measured from
    ''' hStart, so hStart must already be set when this handler starts.
    ''' </summary>
    Private Sub collapseWidth(ByVal sender As Object, ByVal e As System.EventArgs)

        isAnimating = True

        ' Declared As Object, so with Option Strict Off the division and subtraction below are
        ' resolved at run time on the boxed Double.
        Dim dT As Object = (Now - lStart).TotalMilliseconds

        If dT < 250 Then
            lTime += tMoveRight.Interval
            Me.Left = initialLeft - (leftDelta * (dT / 250))
        Else
            wTime = 0
            lTime = 0
            Me.Left = targetLeft

            tMoveRight.Stop()

            dT = (Now - hStart).TotalMilliseconds

            ' Height shrinks over its own 250 ms window; on the first tick past it the height
            ' snaps and a new tMoveUp timer hands control to collapseHeight, with tStart set just
            ' before so that step measures from now.
            If dT < 250 Then
                hTime += tCollapse.Interval
                Me.Height = initialHeight - (heightDelta * (dT / 250))
            Else
                Me.Height = targetHeight
                tTime = 0
                hTime = 0

                tStart = Now
                tMoveUp = New Timer
                tMoveUp.Interval = kUP_TICK
                AddHandler tMoveUp.Tick, AddressOf collapseHeight

                tMoveUp.Start()
            End If

            isAnimating = False

        End If

    End Sub

    ''' <summary>
    ''' Last step of the collapse: it only counts ticks until 250 ms have passed since tStart, then
    ''' stops tMoveUp and lays out the compact bar.
    ''' </summary>
    Private Sub collapseHeight(ByVal sender As Object, ByVal e As System.EventArgs)

        isAnimating = True

        Dim dT As Object = (Now - tStart).TotalMilliseconds


        If dT < 250 Then
            tTime += tMoveUp.Interval

        Else
            hTime = 0
            tTime = 0
            Me.tMoveUp.Stop()
            isAnimating = False

            ' Compact layout: the response count label is shown and the poll button and its group
            ' box are shrunk to the small sizes; expandHeight restores the large ones.
            Me.lblResponseCount.Location = New Point(33, 28)
            Me.lblResponseCount.Visible = True

            Me.btnPoll.Size = New System.Drawing.Size(16, 19)
            Me.btnPoll.Location = New Point(4, 4)
            Me.btnPoll.Highlight = False
            Me.gbPoll.Size = New Size(24, 26)

            ' Picks the start or stop image from the live polling state, so a poll that began or
            ' ended during the animation is shown correctly.
            If ResponseDevices.IsPolling = True Then
                DisplayStopPollingButton()
            Else
                DisplayStartPollingButton()
            End If
            Me.gbPoll.Visible = True

            ' Shifts gbExpand up 2 pixels; expandHeight shifts it down 2, so the two must stay
            ' paired or the box drifts on each cycle.
            Me.gbExpand.Location = New Drawing.Point(Me.gbExpand.Location.X,
                                                 Me.gbExpand.Location.Y - 2)

        End If

    End Sub

    ''' <summary>
    ''' First step of the expand: Left moves from initialLeft by leftDelta over 250 ms from lStart,
    ''' using the same proportional formula as collapseWidth.
    ''' </summary>
    Private Sub moveLeftAndDown(ByVal sender As Object, ByVal e As System.EventArgs)

        isAnimating = True

        Dim dT As Double = (Now - lStart).TotalMilliseconds

        If dT < 250 Then
            lTime += tCollapse.Interval
            Me.Left = initialLeft - (leftDelta * (dT / 250))

        Else
            Me.Left = targetLeft
            lTime = 0
            wTime = 0

            ' wStart is set before the next timer starts so that expandWidth measures its 250 ms
            ' from the end of the move.
            wStart = Now
            tExpand.Stop()
            tMoveLeft = New Timer
            tMoveLeft.Interval = kLEFT_TICK

            AddHandler tMoveLeft.Tick, AddressOf expandWidth

            tMoveLeft.Start()

        End If


    End Sub


    ''' <summary>
    ''' Width phase of the expand: Width moves from initialWidth by widthDelta over 250 ms from
    ''' wStart, then snaps to targetWidth and restores the info caption, current question and title
    ''' before the height phase.
    ''' </summary>
    Private Sub expandWidth(ByVal sender As Object, ByVal e As System.EventArgs)

        isAnimating = True


        Dim dT As Object = (Now - wStart).TotalMilliseconds

        If dT < 250 Then

            ' tMoveRight is created here only to read its Interval for the tick counter; it is not
            ' started or given a handler.
            If tMoveRight Is Nothing Then
                tMoveRight = New Timer
                tMoveRight.Interval = kRIGHT_TICK
            End If

            wTime += tMoveRight.Interval
            Me.Width = initialWidth - (widthDelta *
                                       (dT / 250))

        Else

            Me.Width = targetWidth
            wTime = 0
            lTime = 0
            setInfoVisible(True)

            ' The current question is only reselected when a test is loaded; without one there is
            ' no question list to read from.
            If m_oTest IsNot Nothing Then
                Call setCurrentQuestion(TTQuestionInfo.CurrentQuestion)
            End If

            ' The title shows the open-poll text with the poll type when polling, otherwise the
            ' closed text.
            If ResponseDevices.IsPolling Then
                FormTitle = Common.DisplayString(My.Resources.Localization.PollingOpen,
                                              PollingTypeText)
            Else
                FormTitle = My.Resources.Localization.PollingClosed
            End If

            tMoveLeft.Stop()

            Me.Invalidate()

            ' The height phase only starts once 250 ms have passed since tStart; when it does,
            ' hStart is set and tMoveDown starts with expandHeight.
            dT = (Now - tStart).TotalMilliseconds

            If dT < 250 Then
                tTime += tCollapse.Interval

            Else
                tTime = 0
                hTime = 0

                hStart = Now
                tMoveDown = New Timer
                tMoveDown.Interval = kDOWN_TICK

                AddHandler tMoveDown.Tick, AddressOf expandHeight

                tMoveDown.Start()

            End If

            isAnimating = False

        End If


    End Sub

    ''' <summary>
    ''' Last step of the expand: Height moves from initialHeight by heightDelta over 250 ms from
    ''' hStart, then snaps and shows the full set of controls.
    ''' </summary>
    Private Sub expandHeight(ByVal sender As Object, ByVal e As System.EventArgs)

        isAnimating = True
        Dim dT As Object = (Now - hStart).TotalMilliseconds

        If dT < 250 Then

            ' Creates tMoveDown with its interval if it is missing, so the tick counter below can
            ' read tMoveDown.Interval.
            If tMoveDown Is Nothing Then
                tMoveDown = New Timer
                tMoveDown.Interval = kDOWN_TICK
            End If

            hTime += tMoveDown.Interval
            Me.Height = initialHeight - (heightDelta * (dT / 250))

        Else

            Me.Height = targetHeight
            hTime = 0
            tTime = 0

            ' The connection-info window is only reopened if its button was left selected before
            ' the bar collapsed.
            If btnConnInfo.Selected Then
                Call SoldaLin.DisplayLoginInfo()
            End If

            Call ShowExpandedControls()

            Me.lblResponseCount.Visible = False


            Me.gbExpand.Location = New Drawing.Point(Me.gbExpand.Location.X,
                                            Me.gbExpand.Location.Y + 2)

            ' Large layout for the poll button and its group box, the reverse of the sizes set in
            ' collapseHeight.
            Me.gbPoll.Size = New System.Drawing.Size(96, 53)
            Me.btnPoll.Size = New System.Drawing.Size(76, 51)
            btnPoll.Highlight = True
            Me.btnPoll.Location = New Point(0, 2)

            If ResponseDevices.IsPolling = True Then
                DisplayStopPollingButton()
            Else
                DisplayStartPollingButton()
            End If

            ' The question list is only shown for a loaded test that has at least one question and
            ' when the View menu option is checked.
            If m_oTest IsNot Nothing AndAlso
                m_oTest.QuestionCount <> 0 AndAlso
                mnuViewQuestionList.Checked Then
                ShowQuestionInfo()
            End If

            tMoveDown.Stop()
            Me.Invalidate()
            isAnimating = False

        End If

    End Sub


    ''' <summary>
    ''' Shows or hides the responses caption; expandWidth calls it with True once the width has
    ''' reached its target.
    ''' </summary>
    Private Sub setInfoVisible(ByVal visible As Boolean)
        lblResponsesCaption.Visible = visible

    End Sub


    ''' <summary>
    ''' Returns _ShowbarInfoEnabled, the same field that frmMain_FormClosing writes to
    ''' g_oSettings.ShowBarExpanded.
    ''' </summary>
    Public ReadOnly Property ShowbarExpanded() As Boolean
        Get
            Return _ShowbarInfoEnabled
        End Get
    End Property
#End Region

    Public Property CourseID As String

    Public Property CourseName As String


#Region " Menu Events "
    Private Sub mnuSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings.Click
        g_oSettings.DisplaySettings()
    End Sub

    ''' <summary>
    ''' Shared handler for the answer-count menu items: the number of choices is read from the menu
    ''' item's name, not from its text or a Tag.
    ''' </summary>
    Private Sub mnuAnswers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iAnswerCount As Integer
        Dim oCurrentMenuItem As System.Windows.Forms.ToolStripMenuItem

        oCurrentMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        ' Val of the fourth character gives the count, so a digit there gives 0 to 9 and a
        ' non-digit gives 0; Option Strict Off lets the Double result go into an Integer.
        iAnswerCount = Val(oCurrentMenuItem.Name.Chars(3))
        m_bShowPresentation = True
        ' Two-digit case: if the fourth character is "1" and the fifth is "0", the poll gets 10
        ' choices instead of 1.
        If iAnswerCount = 1 AndAlso oCurrentMenuItem.Name.Chars(4).ToString = "0" Then
            PollMultiChoiceQuestion(10)
        Else
            PollMultiChoiceQuestion(iAnswerCount)
        End If


        ' The post-poll steps depend on the poll having really opened, so they are skipped if
        ' PollMultiChoiceQuestion did not start polling.
        If ResponseDevices.IsPolling Then
            If Not IsNothing(ControlModule.m_oTest) AndAlso g_oSettings.ShowPresentationWindow Then
                frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)
            End If

            If ControlModule.g_oSettings.CountdownTimer Then
                ToggleCountdown(False)
            End If

            ' Response Grids

            m_oGrid.LoadParticipants(m_oSession.ParticipantList)

            ' The response grid is only available when neither the session nor the current
            ' question is anonymous.
            btnResponseGrid.Enabled = Not ControlModule.m_Anonymous AndAlso
                                       Not ControlModule.m_oSession.CurrentQuestion.Anonymous

            ' For these menu-driven polls the grid type comes from the global setting and is
            ' written onto the question before the grid is shown.
            If btnResponseGrid.Enabled AndAlso g_oSettings.AWResponseGrid Then
                m_oSession.CurrentQuestion.ResponseGrid = g_oSettings.TPAWResponseGridType
                ShowResponseGrid()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Opens the main menu just below the menu button, aligned with its left edge.
    ''' </summary>
    Private Sub btnMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mnuMain.Show(btnMenu, 0, btnMenu.Height)
        ToolTip1.Active = True
    End Sub

    ''' <summary>
    ''' Keeps a reference to the login-info window so that moving or resizing this form can be
    ''' passed on to it.
    ''' </summary>
    Public Sub DockCI(ByVal oForm As SoldaLin.frmLoginInfo)
        oDockedCI = oForm

    End Sub

    Public Sub UndockCI()
        oDockedCI = Nothing

    End Sub


    ''' <summary>
    ''' Forwards moves to the docked login-info window; if that window is already disposed the
    ''' handler exits early and the Refresh is skipped.
    ''' </summary>
    Private Sub frmMain_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not oDockedCI Is Nothing Then
            If oDockedCI.IsDisposed Then
                Exit Sub
            End If
            oDockedCI.WharfMoved(Me)

        End If
        Me.Refresh()

    End Sub


    ''' <summary>
    ''' Removes trailing answers that got no responses, going from the last result down and stopping
    ''' at the first with a nonzero count. Index 0 is never removed. Counts 3, 0, 5, 0, 0 lose
    ''' indexes 4 and 3 and keep 3, 0, 5; with zero or one result the loop does not run.
    ''' </summary>
    Private Sub TruncateAnswers(ByVal oResults As Lorvonia.TTSessionLibrary.TTResults)
        Dim iOldCount As Integer
        Dim iIndex As Integer
        Dim oRes As Lorvonia.TTSessionLibrary.TTResult

        bStartPollingButtonFlag = False

        iOldCount = oResults.Results.Count
        For iIndex = iOldCount - 1 To 1 Step -1
            oRes = oResults.Result(iIndex)
            If oRes.Count = 0 Then
                oResults.Results.RemoveAt(iIndex)
                ' The matching answer is removed from the current question as well, so the
                ' question's answers keep lining up with the results list.
                TTQuestionExtensions.RemoveAnswer(ControlModule.m_oSession.CurrentQuestion, iIndex)
            Else
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Refreshes a visible results window with the current question. Multiple-choice, true/false
    ''' and yes/no questions are always refreshed; other types only when bForceUpdate is True.
    ''' Nothing happens when there is no window, no session or no current question.
    ''' </summary>
    Sub UpdateResultsForm(Optional bForceUpdate As Boolean = False)

        If oResultsForm Is Nothing Then
            Return
        End If

        If oResultsForm.Visible Then
            If m_oSession Is Nothing Then
                Exit Sub
            End If

            If m_oSession.CurrentQuestion Is Nothing Then
                Exit Sub
            End If

            ' Records in the session analytics that live charting was used, each time a visible
            ' chart is refreshed.
            Analytics.PollingSession.usedLiveCharting = True

            If m_oSession.CurrentQuestion.TPQuestionType = TTSessionLibrary.eQuestionType.MC_ Then
                Call oResultsForm.UpdateData(m_oSession.CurrentQuestion, Nothing, True)

            ElseIf m_oSession.CurrentQuestion.TPQuestionType = TTSessionLibrary.eQuestionType.TF_ Then
                Call oResultsForm.UpdateData(m_oSession.CurrentQuestion, Nothing, True)

            ElseIf m_oSession.CurrentQuestion.TPQuestionType = TTSessionLibrary.eQuestionType.YN_ Then
                Call oResultsForm.UpdateData(m_oSession.CurrentQuestion, Nothing, True)
            ElseIf bForceUpdate Then
                Call oResultsForm.UpdateData(m_oSession.CurrentQuestion, Nothing, True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stops the poll if one is running, otherwise starts one. btnPoll is disabled for the whole
    ''' call so it cannot be clicked again while the poll is still changing state.
    ''' </summary>
    Public Sub TogglePolling()
        Dim bHandle As Boolean
        btnPoll.Enabled = False

        If ResponseDevices.IsPolling Then
            Call EndPolling(False)

            ' Closing the question list is only allowed again once polling stops, and only when a
            ' test is loaded.
            If m_oTest IsNot Nothing Then
                mnuCloseQuestionList.Enabled = True
                btnCloseQList.Enabled = True
            End If
        Else
            ' bHandle marks an ad hoc multiple-choice poll, as opposed to polling a question from
            ' the loaded test; it chooses which response-grid rule applies below.
            bHandle = False

            If m_oTest IsNot Nothing Then

                ' A selected index equal to QuestionCount (5 for a five-question test) starts an
                ' ad hoc multiple-choice poll with the default answer count instead of a test
                ' question.
                If cmbQuestionList.SelectedIndex = m_oTest.QuestionCount Then
                    bHandle = True
                    PollMultiChoiceQuestion(g_oSettings.DefaultAnswersCount)
                    If ResponseDevices.IsPolling Then
                        bStartPollingButtonFlag = True
                    End If
                Else
                    PollQuestion()
                End If
                If ResponseDevices.IsPolling Then
                    btnCloseQList.Enabled = False
                    mnuCloseQuestionList.Enabled = False
                End If
            Else
                bHandle = True
                PollMultiChoiceQuestion(g_oSettings.DefaultAnswersCount)
                If ResponseDevices.IsPolling Then
                    bStartPollingButtonFlag = True
                End If
            End If

            If ResponseDevices.IsPolling Then
                ' Response Grids
                m_oGrid.LoadParticipants(m_oSession.ParticipantList)

                btnResponseGrid.Enabled = Not ControlModule.m_Anonymous AndAlso Not ControlModule.m_oSession.CurrentQuestion.Anonymous

                ' A test question keeps its own ResponseGrid setting and the grid opens unless
                ' that setting is GridOff.
                If bHandle = False Then
                    If m_oSession.CurrentQuestion.ResponseGrid <> TTQuestion.eResponseGrid.GridOff Then
                        ShowResponseGrid()
                    End If
                End If

                ' Ad hoc polls get the countdown, and the response grid type comes from the global
                ' setting, as in the menu handlers.
                If bHandle = True Then

                    If g_oSettings.CountdownTimer Then
                        ToggleCountdown(False)
                    End If

                    ' Response Grids
                    If btnResponseGrid.Enabled AndAlso g_oSettings.AWResponseGrid Then
                        m_oSession.CurrentQuestion.ResponseGrid = g_oSettings.TPAWResponseGridType
                        ShowResponseGrid()
                    End If
                End If

            End If
        End If

        btnPoll.Enabled = True

    End Sub

    Private Sub btnPoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call TogglePolling()

    End Sub

    Private Sub mnuSaveSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call SaveSession()

    End Sub

    Private Sub mnuSaveAsNewSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsNewSession.Click

        Call SaveSessionPrompt()

    End Sub

    Private Sub mnuContinueSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call LoadSessionPrompt()

    End Sub

    ''' <summary>
    ''' Sets bClosing before asking the form to close.
    ''' </summary>
    Public Sub CloseForm()
        bClosing = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' When the application is exiting, all of this cleanup is skipped. Otherwise the poll is
    ''' ended, unsaved data is checked, which may cancel the close, and then the secondary windows,
    ''' tray icon and ControlModule are torn down in order.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs)
        If e.CloseReason = CloseReason.ApplicationExitCall Then
            Exit Sub
        End If

        If ResponseDevices.IsPolling Then
            Call EndPolling(True)
        End If

        ' The unsaved-data timer is paused during the check so it cannot fire while the user is
        ' answering. If the close is cancelled, it is restarted only if it had been running.
        Dim bUnsavedTimerWasOn As Boolean = oUnsavedDataTimer.Enabled
        oUnsavedDataTimer.Stop()

        If Not CheckForUnsavedData() Then
            e.Cancel = True
            If bUnsavedTimerWasOn Then
                oUnsavedDataTimer.Start()
            End If
            Exit Sub
        End If

        'Analytics
        Analytics.EndPollingSession(m_oSession)

        ' The bar's expanded state is kept in settings so it can be restored on the next start.
        g_oSettings.ShowBarExpanded = _ShowbarInfoEnabled

        If Not IsNothing(ControlModule.m_oGrid) Then
            ControlModule.m_oGrid.Close()
        End If

        If ControlModule.oResultsForm IsNot Nothing Then
            oResultsForm.Close()
        End If

        If ControlModule.m_ofrmPresentation IsNot Nothing Then
            m_ofrmPresentation.Close()
        End If

        Call SoldaLin.HideLoginInfo()

        If btnResponseGrid.Selected Then
            ToggleResponseGrid(False)
        End If

        Call MessagingForm.Hide()
        Call MessagingForm.Dispose()

        ' The tray icon is hidden explicitly so it does not remain in the notification area after
        ' the form closes.
        If nicoTPAW.Visible Then
            nicoTPAW.Visible = False
        End If

        Call SoldaLin.Destroy()


        ' ControlModule is disposed last because the steps above still use its members such as
        ' m_oGrid and oResultsForm.
        Call ControlModule.Dispose()

    End Sub

    Private Sub mnuResetSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call ResetSession()

    End Sub

#End Region


#Region " Poll Events "

    ''' <summary>
    ''' Replaces the window creation parameters: Style is assigned outright rather than combined
    ''' with the base style, and ClassStyle is chosen from the OS version.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As _
        System.Windows.Forms.CreateParams

        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams

            Dim ClassStyle As Int32 = 8


            ' The OS version becomes a single number as Major * 10 + Minor, so version 6.1 gives
            ' 61.
            Dim versioning As Integer = Environment.OSVersion.Version.Major * 10
            versioning += Environment.OSVersion.Version.Minor

            If versioning >= 51 Then
                ClassStyle = &H8
            End If

            cp.Style = &H20A0000
            cp.ClassStyle = ClassStyle

            Return cp

        End Get
    End Property

#End Region


    ''' <summary>
    ''' Starts a short-answer poll and, if polling opened, runs the same post-poll sequence as the
    ''' other menu polls: response grid, presentation window, then countdown.
    ''' </summary>
    Private Sub mnuPollFIB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call PollShortAnswerQuestion()

        If ResponseDevices.IsPolling Then
            ' Response Grids
            m_oGrid.LoadParticipants(m_oSession.ParticipantList)

            btnResponseGrid.Enabled = Not ControlModule.m_Anonymous AndAlso Not ControlModule.m_oSession.CurrentQuestion.Anonymous

            If btnResponseGrid.Enabled AndAlso g_oSettings.AWResponseGrid Then
                m_oSession.CurrentQuestion.ResponseGrid = g_oSettings.TPAWResponseGridType
                ShowResponseGrid()
            End If

            If Not IsNothing(ControlModule.m_oTest) AndAlso g_oSettings.ShowPresentationWindow Then
                frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)
            End If

            If g_oSettings.CountdownTimer Then
                ToggleCountdown(False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Essay poll, followed by the same grid, presentation and countdown steps once polling has
    ''' opened.
    ''' </summary>
    Private Sub mnuEssay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEssay.Click

        Call PollEssayQuestion()

        If ResponseDevices.IsPolling Then
            ' Response Grids
            m_oGrid.LoadParticipants(m_oSession.ParticipantList)

            btnResponseGrid.Enabled = Not ControlModule.m_Anonymous AndAlso Not ControlModule.m_oSession.CurrentQuestion.Anonymous

            If btnResponseGrid.Enabled AndAlso g_oSettings.AWResponseGrid Then
                m_oSession.CurrentQuestion.ResponseGrid = g_oSettings.TPAWResponseGridType
                ShowResponseGrid()
            End If

            If Not IsNothing(ControlModule.m_oTest) AndAlso g_oSettings.ShowPresentationWindow Then
                frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)
            End If

            If g_oSettings.CountdownTimer Then
                ToggleCountdown(False)
            End If


        End If


    End Sub

    ''' <summary>
    ''' Numeric-response poll, followed by the same grid, presentation and countdown steps once
    ''' polling has opened.
    ''' </summary>
    Private Sub mnuNumericResp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call PollNumericResponseQuestion()

        If ResponseDevices.IsPolling Then
            ' Response Grids
            m_oGrid.LoadParticipants(m_oSession.ParticipantList)

            btnResponseGrid.Enabled = Not ControlModule.m_Anonymous AndAlso Not ControlModule.m_oSession.CurrentQuestion.Anonymous

            If btnResponseGrid.Enabled AndAlso g_oSettings.AWResponseGrid Then
                m_oSession.CurrentQuestion.ResponseGrid = g_oSettings.TPAWResponseGridType
                ShowResponseGrid()
            End If

            If Not IsNothing(ControlModule.m_oTest) AndAlso g_oSettings.ShowPresentationWindow Then
                frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)
            End If

            If g_oSettings.CountdownTimer Then
                ToggleCountdown(False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Group-assignment poll; m_bShowPresentation is set before polling, and after it opens the
    ''' presentation and countdown steps run before the grid steps.
    ''' </summary>
    Private Sub mnuGroupAssignment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGroupAssignment.Click
        m_bShowPresentation = True

        Call PollGroupAssignmentQuestion()

        If ResponseDevices.IsPolling Then
            If Not IsNothing(ControlModule.m_oTest) AndAlso g_oSettings.ShowPresentationWindow Then
                frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)
            End If
            If g_oSettings.CountdownTimer Then
                ToggleCountdown(False)
            End If
            ' Response Grids
            m_oGrid.LoadParticipants(m_oSession.ParticipantList)

            btnResponseGrid.Enabled = Not ControlModule.m_Anonymous AndAlso Not ControlModule.m_oSession.CurrentQuestion.Anonymous

            If btnResponseGrid.Enabled AndAlso g_oSettings.AWResponseGrid Then
                m_oSession.CurrentQuestion.ResponseGrid = g_oSettings.TPAWResponseGridType
                ShowResponseGrid()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Team-assignment poll, with the same order of steps as the group-assignment handler.
    ''' </summary>
    Private Sub mnuTeamAssignment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTeamAssignment.Click
        m_bShowPresentation = True

        Call PollTeamAssignmentQuestion()

        If ResponseDevices.IsPolling Then
            If Not IsNothing(ControlModule.m_oTest) AndAlso g_oSettings.ShowPresentationWindow Then
                frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)
            End If
            If g_oSettings.CountdownTimer Then
                ToggleCountdown(False)
            End If
            ' Response Grids
            m_oGrid.LoadParticipants(m_oSession.ParticipantList)

            btnResponseGrid.Enabled = Not ControlModule.m_Anonymous AndAlso Not ControlModule.m_oSession.CurrentQuestion.Anonymous

            If btnResponseGrid.Enabled AndAlso g_oSettings.AWResponseGrid Then
                m_oSession.CurrentQuestion.ResponseGrid = g_oSettings.TPAWResponseGridType
                ShowResponseGrid()
            End If
        End If

    End Sub


    Private Sub mnuStopPolling_Click(sender As Object, e As EventArgs) Handles mnuStopPolling.Click
        Call EndPolling(False)
    End Sub

#Region " Charts "

    ''' <summary>
    ''' Toggles the chart through the module's main-form reference, passing True so a show pins the
    ''' chart open and a hide clears that pin.
    ''' </summary>
    Private Sub btnCharts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        If m_ofrmMain.IsChartVisible Then
            ControlModule.m_ofrmMain.HideChart(True)
        Else
            ControlModule.m_ofrmMain.ShowChart(True)

        End If

    End Sub


    ''' <summary>
    ''' Declared without a type, so under Option Strict Off it returns a boxed Boolean; True only
    ''' for an existing, undisposed and visible results window.
    ''' </summary>
    Public ReadOnly Property IsChartVisible()
        Get
            If oResultsForm IsNot Nothing AndAlso Not oResultsForm.IsDisposed _
                AndAlso oResultsForm.Visible Then
                Return True
            Else
                Return False
            End If

        End Get

    End Property


    ''' <summary>
    ''' Records whether the chart should stay pinned, then shows it. During a poll, Wager,
    ''' TruthTable and Essay questions leave without showing a chart, though the button has already
    ''' been selected.
    ''' </summary>
    Public Sub ShowChart(ByVal keepChartOpen As Boolean)
        _KeepChartOpen = keepChartOpen
        If (_KeepChartOpen) Then
            btnCharts.Selected = True
        End If

        If m_oSession.CurrentQuestion IsNot Nothing Then
            If ResponseDevices.IsPolling Then
                If m_oSession.CurrentQuestion.TPQuestionType = TTSessionLibrary.eQuestionType.Wager Then
                    Exit Sub

                ElseIf m_oSession.CurrentQuestion.TPQuestionType = TTSessionLibrary.eQuestionType.TruthTable Then
                    Exit Sub

                ElseIf m_oSession.CurrentQuestion.TPQuestionType = TTSessionLibrary.eQuestionType.Essay Then
                    Exit Sub

                End If
            End If

            ShowResultsForm()

            ' Wager questions get a second UpdateData after the window is shown; during polling
            ' this line is not reached for them because of the early exit above.
            If m_oSession.CurrentQuestion.TPQuestionType = TTSessionLibrary.eQuestionType.Wager Then
                Call oResultsForm.UpdateData(m_oSession.CurrentQuestion, Nothing, True)
            End If

            ' Lets pending window messages run so the results window can paint before the caller
            ' continues.
            Application.DoEvents()
        Else
            ' With no current question, a results window is created without a question and simply
            ' made visible.
            If oResultsForm Is Nothing OrElse oResultsForm.IsDisposed Then
                oResultsForm = New frmResults(g_oSettings)
            End If

            oResultsForm.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' A pinned chart is only hidden when forceHide is True, and a forced hide also clears the pin
    ''' so later plain hides work again.
    ''' </summary>
    Public Sub HideChart(Optional ByVal forceHide As Boolean = False)
        If Not _KeepChartOpen OrElse forceHide Then
            DestroyResultsForm()
            btnCharts.Selected = False
            If forceHide Then
                _KeepChartOpen = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Creates the results window for the current question if there is none or it was disposed;
    ''' otherwise it reuses the window and loads the current question into it.
    ''' </summary>
    Private Sub ShowResultsForm()

        If oResultsForm Is Nothing OrElse oResultsForm.IsDisposed Then

            oResultsForm = New frmResults(g_oSettings, m_oSession.CurrentQuestion)
            oResultsForm.Visible = True
        Else
            Call oResultsForm.UpdateData(m_oSession.CurrentQuestion, Nothing, True)
            oResultsForm.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Only hides the window, so ShowResultsForm can reuse the same instance later.
    ''' </summary>
    Private Sub DestroyResultsForm()
        If oResultsForm IsNot Nothing AndAlso Not oResultsForm.IsDisposed Then
            oResultsForm.Visible = False
        End If

    End Sub


#End Region

#Region "Messaging..."

    Private Sub mnuFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MessagingForm.Display()

    End Sub

#End Region

#Region " Help Order "

    ''' <summary>
    ''' Opens help with the AW help type.
    ''' </summary>
    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.AW)


    End Sub

#End Region

#Region "System Tray"

    ''' <summary>
    ''' The tray menu item toggles the form between minimized and normal.
    ''' </summary>
    Private Sub mnuShowbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Repaints the poll button after a resize and tells a docked login-info window about the new
    ''' size.
    ''' </summary>
    Private Sub frmMain_Resize(sender As Object, e As EventArgs)

        Call btnPoll.Refresh()

        If Not oDockedCI Is Nothing Then
            oDockedCI.WharfResized(Me)
        End If

    End Sub

    ''' <summary>
    ''' True starts tmrUpdateChart so the chart refreshes on its next tick. False hides any results
    ''' window and stops the timer.
    ''' </summary>
    Public WriteOnly Property UpdateChartFlag() As Boolean
        Set(ByVal value As Boolean)
            If value = True Then
                tmrUpdateChart.Start()
            Else
                If ControlModule.oResultsForm IsNot Nothing Then
                    oResultsForm.Visible = False
                End If
                tmrUpdateChart.Enabled = False
            End If
        End Set

    End Property

    ''' <summary>
    ''' The timer stops itself before refreshing, so each start gives one update. Passing False
    ''' means only multiple-choice, true/false and yes/no charts are refreshed from here.
    ''' </summary>
    Private Sub tmrUpdateChart_Tick(sender As Object, e As EventArgs)
        tmrUpdateChart.Stop()
        UpdateResultsForm(False)
    End Sub

End Class
