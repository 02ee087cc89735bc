' Runs the main showbar window: its startup, its reactions to activation, power suspend and DPI
' scaling, and the timer-driven animation between a small collapsed polling button and the full
' toolbar. Load copies session, participant-list and question-list state from AnywhereObject into
' the menus, then calls ToggleShowbarInformation without animation to apply the saved expanded or
' collapsed setting. An animated collapse chains timers through moveRightAndUp, collapseWidth and
' collapseHeight; an expand chains moveLeftAndDown, expandWidth and expandHeight. Each stage
' interpolates from shared initial and delta fields over 250 milliseconds measured with Now, and a
' toggle does nothing while isAnimating is set.
Imports System.Threading
Imports System.Windows.Forms.Form
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Turning
Imports Turning.Interop
Imports Turning.Interop.Interop
Imports SyraTix.TTQuestionInfo
Imports SyraTix.SoldaLin
Imports SyraTix.TTSessionInfo
Imports SyraTix.TurningAnywhereController
Imports SyraTix.My.Resources
Imports CYVIRO
Imports Turning.Anywhere.Localization
Imports System.Drawing.Drawing2D
Imports Turning.TTMessaging
Imports SyraTix.Form2
Imports Lorvonia.TTResponseSources


Partial Public Class frmMainAnyWhere
    Inherits CYVIRO.PillBoxForm
    Implements TTPollingController.ITTPollingViewer
    Implements TTPollingController.ITTParticipantListViewer
    Implements TTPollingController.ITTMessagingViewer
    Implements TTPollingController.ITTSessionViewer

    'WndProc override to end polling when the system suspends or goes to standby
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case 536
                Dim key As IntPtr = m.WParam

                ' WParam holds the power event code; only codes 4 and 5 end the poll, and every
                ' other power event passes straight to the base handler.
                If key = New IntPtr(4) OrElse key = New IntPtr(5) Then
                    'power broadcast suspend or standby: exit poll
                    EndPolling(False)
                End If
        End Select

        ' The base handler runs for every message, including power broadcasts, so ending the poll
        ' does not swallow the message.
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Keeps only the most recent factor the framework scales by. Every hard-coded pixel size in
    ''' this class is multiplied by scaleFactor, so at a factor of 1.5 the collapsed width of 130
    ''' becomes 195.
    ''' </summary>
    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Static, so the flag survives between activations of this form.
        Static blockActivation As Boolean = False

        ' The form stays on top only while it can take focus, and the connection info panel is
        ' brought to the same topmost state.
        Me.TopMost = Me.CanFocus

        If Me.TopMost AndAlso SoldaLin.LoginInfo.TopMost = False Then
            SoldaLin.LoginInfo.TopMost = Me.TopMost
            Me.Focus()
        End If

        ' The activation right after one that was flagged below returns early once and clears the
        ' flag, so the panel reordering and restyling don't run for it.
        If blockActivation Then
            blockActivation = False
            Return
        End If

        'keep the connection info panel in the same order as this form
        If SoldaLin.LoginInfo.TopMost <> Me.TopMost Then
            SoldaLin.LoginInfo.BringToFront()
            SoldaLin.LoginInfo.TopMost = Me.TopMost
        End If

        If Not Form.ActiveForm Is Nothing AndAlso Form.ActiveForm.Handle <> Me.Handle Then
            'must be a message form from some other app - don't force order on this form
            blockActivation = True
            Me.Focus()
        End If

        ' tpStyle is set in Load, which runs before the first activation.
        Me.DrawGlossGradient = tpStyle.ShowbarDrawGradient
        Me.CornerRadius = tpStyle.ShowbarCornerRadius

        ' The main menu mirrors the form's right-to-left setting; with No it goes back to its
        ' default instead of copying the value.
        If Me.RightToLeft = Windows.Forms.RightToLeft.No Then
            mnuMain.ResetRightToLeft()
        Else
            mnuMain.RightToLeft = Me.RightToLeft
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tpStyle = CYVIRO.TTStyle.GetInstance()
        ' Pins the form to the top right corner of the primary screen's working area.
        Me.Top = 0
        Me.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        ' The flag is set to the opposite of the saved setting because the toggle below flips it:
        ' with ShowBarExpanded True the flag starts False, the toggle takes its expand branch, and
        ' the bar opens expanded.
        _ShowbarInfoEnabled = Not AnywhereObject.Settings.ShowBarExpanded
        ToggleShowbarInformation(False)

        'enable custom question buttons
        mnuCustomQuestion.Enabled = True
 
        'start with polling gb disabled until polling is underway
        btnTimer.Enabled = False

        'set up menu rendering
        Dim menuRenderer As New CYVIRO.TPMenuRenderer
        mnuMain.Renderer = menuRenderer
        mnuStartPollingContainer.Renderer = menuRenderer

        'display connection information
        If _ShowbarInfoEnabled Then
            ' Connection info is shown only when the bar starts expanded.
            ToggleLoginInfo(AnywhereObject.Settings.DisplayConnectionInfo)
        End If

        UpdatePollingStatus()

        ' The list label has three cases: automatic list, anonymous session (which also disables
        ' the anonymous question item), or the named participant list.
        If AnywhereObject.CurrentSession.IsAutoList Then
            mnuSelectedPList.Text = My.Resources.Localization.ParticipantListColon & " " & My.Resources.Localization.plwiz_Auto
        ElseIf AnywhereObject.CurrentSession.IsAnonymous Then
            mnuSelectedPList.Text = My.Resources.Localization.ParticipantListColon & " " & My.Resources.Localization.plwiz_Anon
            mnuAnonymousQuestion.Enabled = False
        Else
            mnuSelectedPList.Text = My.Resources.Localization.ParticipantListColon & " " & AnywhereObject.CurrentSession.ParticipantList.Name
        End If
        OnParticipantListChanged()

        AnywhereObject.ResponseGrid.LoadParticipants(AnywhereObject.CurrentSession.ParticipantList)

        ' With no question list the menus show "None" and a blank question is set.
        If IsNothing(AnywhereObject.QuestionList) Then
            mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon & " " & My.Resources.Localization.None
            SetBlankQuestion()
            mnuChangeQuestionList.Text = My.Resources.Localization.LoadQuestionList
        Else
            ' Any exception while loading the question list clears it and falls back to the same
            ' "None" state used when no list exists.
            Try
                mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon & " " & AnywhereObject.QuestionList.PlainFileName
                mnuChangeQuestionList.Text = My.Resources.Localization.ChangeQuestionList
                QuestionInfo.InitializeQuestionInfo(AnywhereObject.QuestionList)

                ' The session takes its read-only flag, its question source and a template from
                ' the loaded list.
                If Not IsNothing(AnywhereObject.QuestionList) Then
                    'replicate qlist metadata to current session
                    AnywhereObject.CurrentSession.IsReadOnly = AnywhereObject.QuestionList.IsReadOnly

                    'the first time through (before the questionlist has been opened
                    'the question list's datasource will be a dmp, not a session
                    AnywhereObject.CurrentSession.SetQuestionListSource(AnywhereObject.QuestionList.CopyQuestionListSource())

                    AnywhereObject.CurrentSession.Template = AnywhereObject.QuestionList.Template.CreateCopy
                End If
            Catch ex As Exception
                AnywhereObject.QuestionList = Nothing
                mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon & " " & My.Resources.Localization.None
                SetBlankQuestion()
                mnuChangeQuestionList.Text = My.Resources.Localization.LoadQuestionList
            End Try
        End If

        SetAnonymousState()

        ' Closing the list is only possible when one is loaded.
        mnuCloseQuestionList.Enabled = Not IsNothing(AnywhereObject.QuestionList)

        ' The question panel is shown only with a loaded list and an expanded bar; the view menu
        ' check still follows the saved setting when collapsed.
        If IsNothing(AnywhereObject.QuestionList) Then
            Me.QuestionPanelVisible = False
            mnuViewQuestionList.Enabled = False
            mnuViewQuestionList.Checked = False
        Else
            If Me.ShowbarExpanded Then
                Me.QuestionPanelVisible = AnywhereObject.Settings.ShowQuestionList
            Else
                Me.QuestionPanelVisible = False
            End If
            mnuViewQuestionList.Enabled = True
            mnuViewQuestionList.Checked = AnywhereObject.Settings.ShowQuestionList
        End If


        'messaging is now always enabled
        btnMessaging.Enabled = True
        btnResponseGrid.Enabled = False

        'adjust response count location
        lblResponseCount.Location = New System.Drawing.Point(33 * scaleFactor.Width, 28 * scaleFactor.Height)
        ToolTip1.SetToolTip(btnPoll, My.Resources.Localization.OpenPollingMsg)
    End Sub


    Public Sub AddResponse(ByVal deviceId As String, ByVal response As String)
        ' Passes the device's response straight to the response source.
        TTResponseSource.AddResponse(deviceId, response)
    End Sub

    'Exit from the System Tray Menu
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles mnuExit.Click
        ' The flag is set before Close because closing events are raised during the Close call.
        _ExitMenuItemClicked = True
        Me.Close()
    End Sub

    Private Sub btnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpand.Click
        ' Disabling the button stops a second click, which the DoEvents call inside the toggle
        ' could otherwise process, from starting another toggle.
        btnExpand.Enabled = False
        ToggleShowbarInformation(True)
        btnExpand.Enabled = True
    End Sub

    Public Function ThreadCanFocus() As Boolean
        ' Returns whether the form can take focus.
        Return Me.CanFocus
    End Function

    ''' <summary>
    ''' Hides every top-level control except five found by their Name strings; renaming one of them
    ''' makes it vanish on collapse. Controls nested in containers are not visited.
    ''' </summary>
    Private Sub HideCollapsedControls()
        For Each c As Control In Controls
            If c.Name <> "gbExpand" AndAlso c.Name <> "btnFormIcon" AndAlso c.Name <> "lblSeparatorTop" AndAlso c.Name <> "btnClose" AndAlso c.Name <> "btnMinimize" Then
                c.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows every top-level control, including the ones hidden on collapse, except
    ''' pnlQuestionInfo.
    ''' </summary>
    Private Sub ShowExpandedControls()
        For Each c As Control In Controls
            If c.Name <> "pnlQuestionInfo" Then 'pnlQuestionInfo is a special case that is always hidden out-of-view if it shouldn't be visible
                c.Visible = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collapses or expands the extended toolbar info
    ''' </summary>
    Public Sub ToggleShowbarInformation(Optional ByVal animate As Boolean = True)
        ' The size before any change is kept so the new left and top can be worked out from it.
        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height
        If Not isAnimating Then
            ' Pending window messages are processed before the sizes are read.
            Application.DoEvents()

            'if we're collapsing the window, we're moving right/up
            If _ShowbarInfoEnabled Then

                btnExpand.Image = My.Resources.showbar_expand
                ToolTip1.SetToolTip(btnExpand, My.Resources.Localization.MaximizeShowbar)
                HideCollapsedControls()
                LoginInfo.HideLoginInfo()
                tCollapse = New Windows.Forms.Timer
                tCollapse.Interval = CInt(kCOLLAPSE_TICK)
                AddHandler tCollapse.Tick, AddressOf moveRightAndUp

                ' Collapsed size is 130 by 59 before scaling.
                targetWidth = 130 * scaleFactor.Width
                wFrameRate = (targetWidth - Me.Width) / tCollapse.Interval
                targetHeight = 59 * scaleFactor.Height
                hFrameRate = (targetHeight - Me.Height) / tCollapse.Interval
                Dim s As Screen = System.Windows.Forms.Screen.FromHandle(Me.Handle)

                ' Normally the right edge stays fixed: with Left 1000, width 400 and target width
                ' 130, targetLeft is 1270 and the right edge stays at 1400. Only when the form
                ' reaches more than 5 scaled pixels past the screen's right side is the left taken
                ' from the screen edge instead.
                If Me.Location.X + Me.Width > s.Bounds.Right + 5 * scaleFactor.Height Then
                    targetLeft = s.Bounds.Right - (w - targetWidth) - 32 * scaleFactor.Width
                Else
                    targetLeft = Me.Left + w - targetWidth
                End If

                ' Normally the bottom edge stays fixed: with Top 0, height 200 and target height
                ' 59, targetTop is 141.
                If Me.Location.Y + Me.Height > s.Bounds.Height + 5 * scaleFactor.Height Then
                    targetTop = s.Bounds.Height - (h - targetHeight) - 32 * scaleFactor.Width
                Else
                    targetTop = Me.Top + h - targetHeight

                End If


                lFrameRate = (targetLeft - Me.Left) / tCollapse.Interval
                tFrameRate = (targetTop - Me.Top) / tCollapse.Interval

                setInfoVisible(False)
                ' Without animation the final collapsed layout is applied at once, matching what
                ' collapseHeight does when the animation ends; the right edge stays fixed and the
                ' top does not move.
                If Not animate Then

                    Me.Width = targetWidth
                    Me.Left += (w - targetWidth)
                    Me.Height = targetHeight
                    lblResponseCount.Location = New System.Drawing.Point(33 * scaleFactor.Width, 28 * scaleFactor.Height)
                    lblResponseCount.Visible = True
                    'move the btnPoll to size and location
                    btnPoll.Size = New System.Drawing.Size(16 * scaleFactor.Width, 19 * scaleFactor.Height)
                    btnPoll.Location = New System.Drawing.Point(4 * scaleFactor.Width, 4 * scaleFactor.Height)

                    btnPoll.Highlight = False
                    'in case there is any resizing the height to account for the frame  
                    gbPoll.Size = New System.Drawing.Size(24 * scaleFactor.Width, 26 * scaleFactor.Height)
                    _ShowbarInfoEnabled = False

                    'Toggle Polling buttons
                    If AnywhereObject.IsPolling Then
                        DisplayStopPollingButton()
                    Else
                        DisplayStartPollingButton()

                    End If

                    gbPoll.Visible = True
                    ' The expand group moves up 2 pixels here and expandHeight moves it back down
                    ' 2, so each collapse must be matched by one expand or the group drifts.
                    gbExpand.Location = New Point(gbExpand.Location.X, gbExpand.Location.Y - 2)

                ElseIf Not isAnimating Then
                    wStart = Now
                    initialWidth = Me.Width
                    initialLeft = Me.Left
                    widthDelta = Me.Width - (targetWidth)
                    leftDelta = Me.Left - (targetLeft)

                    hStart = Now
                    initialHeight = Me.Height
                    initialTop = Me.Top
                    heightDelta = Me.Height - (targetHeight)
                    topDelta = Me.Top - (targetTop)

                    tCollapse.Start()

                End If

                'if we're expanding the window, we're moving left/down
            Else
                ' Expand branch: the caption and poll group are hidden until the animation ends.
                lblResponseCount.Visible = False
                btnExpand.Image = My.Resources.showbar_contract
                ToolTip1.SetToolTip(btnExpand, My.Resources.Localization.MinimizeShowbarTip)

                gbPoll.Visible = False
                ' A taller height is used only when a non-empty question list is shown.
                If Not AnywhereObject.QuestionList Is Nothing AndAlso AnywhereObject.QuestionList.QuestionCount <> 0 AndAlso Me.mnuViewQuestionList.Checked Then
                    targetHeight = FORM_EXPANDED_HEIGHT_QUESTIONLIST * scaleFactor.Height
                Else
                    targetHeight = FORM_EXPANDED_HEIGHT * scaleFactor.Height
                End If

                tExpand = New Windows.Forms.Timer
                tExpand.Interval = CInt(kLEFT_TICK)
                AddHandler tExpand.Tick, AddressOf moveLeftAndDown

                targetWidth = FORM_EXPANDED_WIDTH * scaleFactor.Width
                wFrameRate = (targetWidth - Me.Width) / tExpand.Interval
                ' The form grows leftward and upward so its right and bottom edges stay in place.
                targetLeft = Me.Left - (targetWidth - w)
                lFrameRate = (targetLeft - Me.Left) / tExpand.Interval

                hFrameRate = (targetHeight - Me.Height) / tExpand.Interval
                targetTop = Me.Top - (targetHeight - h)
                tFrameRate = (targetTop - Me.Top) / tExpand.Interval

                If animate Then
                    If Not isAnimating Then
                        initialWidth = Me.Width
                        initialLeft = Me.Left
                        widthDelta = Me.Width - targetWidth
                        leftDelta = Me.Left - targetLeft
                        ' lStart times the first stage; tStart is checked later by expandWidth.
                        lStart = Now
                        initialHeight = Me.Height
                        initialTop = Me.Top
                        heightDelta = Me.Height - targetHeight
                        topDelta = Me.Top - targetTop
                        tStart = Now
                        tExpand.Start()
                    End If
                Else
                    ' Without animation only the poll group, caption and question panel are shown
                    ' here.
                    gbPoll.Visible = True
                    setInfoVisible(True)
                    If Not AnywhereObject.QuestionList Is Nothing AndAlso AnywhereObject.QuestionList.QuestionCount <> 0 AndAlso Me.mnuViewQuestionList.Checked Then
                        QuestionInfo.ShowQuestionInfo()
                    End If
                End If
                ' The flag turns True at once, before any animated expand has finished.
                _ShowbarInfoEnabled = True
                UpdateStatusLabel(AnywhereObject.IsPolling)
            End If

        End If

    End Sub

    ''' <summary>
    ''' First collapse stage: shrinks the width over 250 ms from wStart without changing Left.
    ''' </summary>
    Private Sub moveRightAndUp(ByVal sender As Object, ByVal e As System.EventArgs)
        isAnimating = True
        Dim elapsedW As Double = (Now - wStart).TotalMilliseconds
        If elapsedW < 250.0 Then
            wTime += tCollapse.Interval
            Me.Width = initialWidth - (widthDelta * (elapsedW / 250.0))
        Else
            ' The final tick snaps to the exact target so no rounding remainder is left.
            Me.Width = targetWidth
            setInfoVisible(False)
            FormTitle = ""
            _ShowbarInfoEnabled = False
            UpdateStatusLabel(AnywhereObject.IsPolling)
            tCollapse.Stop()
            lTime = 0
            wTime = 0
            ' Each stage resets its own start time, so every stage gets its own 250 ms.
            lStart = Now
            tMoveRight = New Windows.Forms.Timer
            tMoveRight.Interval = CInt(kRIGHT_TICK)
            AddHandler tMoveRight.Tick, AddressOf collapseWidth
            tMoveRight.Start()
        End If
    End Sub

    ''' <summary>
    ''' Second collapse stage: moves Left toward targetLeft over 250 ms from lStart.
    ''' </summary>
    Private Sub collapseWidth(ByVal sender As Object, ByVal e As System.EventArgs)
        isAnimating = True
        Dim elapsed = (Now - lStart).TotalMilliseconds
        If elapsed < 250 Then
            lTime += tMoveRight.Interval
            Me.Left = initialLeft - (leftDelta * (elapsed / 250))
        Else
            wTime = 0
            lTime = 0
            Me.Left = targetLeft
            tMoveRight.Stop()

            ' hStart was taken when the collapse began and both earlier stages each last at least
            ' 250 ms, so this check finds the time passed and the height is set straight to its
            ' target.
            elapsed = (Now - hStart).TotalMilliseconds
            If elapsed < 250 Then
                hTime += tCollapse.Interval
                Me.Height = initialHeight - (heightDelta * (elapsed / 250))
            Else
                Me.Height = targetHeight
                tTime = 0
                hTime = 0
                tStart = Now
                tMoveUp = New Windows.Forms.Timer
                tMoveUp.Interval = CInt(kUP_TICK)
                AddHandler tMoveUp.Tick, AddressOf collapseHeight
                tMoveUp.Start()
            End If
        End If
        ' The flag is cleared at the end of every tick.
        isAnimating = False
    End Sub

    ''' <summary>
    ''' Last collapse stage: waits 250 ms from tStart, then lays out the collapsed button the same
    ''' way as the non-animated collapse.
    ''' </summary>
    Private Sub collapseHeight(ByVal sender As Object, ByVal e As System.EventArgs)
        isAnimating = True
        Dim elapsed = (Now - tStart).TotalMilliseconds
        If elapsed < 250 Then
            tTime += tMoveUp.Interval
        Else
            hTime = 0
            tTime = 0
            tMoveUp.Stop()
            isAnimating = False
            lblResponseCount.Location = New System.Drawing.Point(33 * scaleFactor.Width, 28 * scaleFactor.Height)
            lblResponseCount.Visible = True
            'move the btnPoll to size and location
            btnPoll.Size = New System.Drawing.Size(16 * scaleFactor.Width, 19 * scaleFactor.Height)
            btnPoll.Location = New System.Drawing.Point(4 * scaleFactor.Width, 4 * scaleFactor.Height)
            btnPoll.Highlight = False

            'in case there is any resizing the height to account for the frame  
            gbPoll.Size = New System.Drawing.Size(24 * scaleFactor.Width, 26 * scaleFactor.Height)
            'Toggle Polling buttons
            If AnywhereObject.IsPolling Then
                DisplayStopPollingButton()
            Else
                DisplayStartPollingButton()
            End If
            gbPoll.Visible = True
            gbExpand.Location = New Point(gbExpand.Location.X, gbExpand.Location.Y - 2)
        End If
    End Sub

    ''' <summary>
    ''' First expand stage: moves Left toward targetLeft over 250 ms from lStart.
    ''' </summary>
    Private Sub moveLeftAndDown(ByVal sender As Object, ByVal e As System.EventArgs)
        isAnimating = True
        Dim elapsed = (Now - lStart).TotalMilliseconds
        If elapsed < 250 Then
            lTime += tCollapse.Interval
            Me.Left = initialLeft - (leftDelta * (elapsed / 250.0))
        Else
            Me.Left = targetLeft
            lTime = 0
            wTime = 0
            wStart = Now
            tExpand.Stop()
            tMoveLeft = New Windows.Forms.Timer
            tMoveLeft.Interval = CInt(kLEFT_TICK)
            AddHandler tMoveLeft.Tick, AddressOf expandWidth
            tMoveLeft.Start()
        End If
    End Sub

    ''' <summary>
    ''' Second expand stage: the width delta is negative here, so growing 130 to 400 gives delta
    ''' -270 and the width rises to 265 at 125 ms.
    ''' </summary>
    Private Sub expandWidth(ByVal sender As Object, ByVal e As System.EventArgs)
        isAnimating = True
        Dim elapsed = (Now - wStart).TotalMilliseconds
        If elapsed < 250 Then
            ' A timer is created only to read its interval when none exists yet.
            If tMoveRight Is Nothing Then
                tMoveRight = New Windows.Forms.Timer
                tMoveRight.Interval = CInt(kRIGHT_TICK)
            End If
            wTime += tMoveRight.Interval
            Me.Width = initialWidth - (widthDelta * (elapsed / 250))
        Else
            Me.Width = targetWidth
            wTime = 0
            lTime = 0
            setInfoVisible(True)
            If Not IsNothing(AnywhereObject.QuestionList) Then
                setCurrentQuestion(QuestionInfo.CurrentQuestion)
            End If
            If AnywhereObject.IsPolling Then
                FormTitle = Common.DisplayString(My.Resources.Localization.PollingOpen, PollingTypeText())
            Else
                FormTitle = My.Resources.Localization.PollingClosed
            End If

            tMoveLeft.Stop()

            Invalidate()

            ' tStart was taken when the expand began and both earlier stages each run at least 250
            ' ms, so this moves straight on to the height stage.
            elapsed = (Now - tStart).TotalMilliseconds

            If elapsed < 250 Then
                tTime += tCollapse.Interval
            Else
                tTime = 0
                hTime = 0
                ' lStart is reused as the start time of the height stage.
                lStart = Now
                tMoveDown = New Windows.Forms.Timer
                tMoveDown.Interval = CInt(kDOWN_TICK)
                AddHandler tMoveDown.Tick, AddressOf expandHeight
                tMoveDown.Start()
            End If
        End If
        isAnimating = False
    End Sub

    ''' <summary>
    ''' Last expand stage: grows the height over 250 ms with Top unchanged, then reveals the full
    ''' toolbar.
    ''' </summary>
    Private Sub expandHeight(ByVal sender As Object, ByVal e As System.EventArgs)
        isAnimating = True
        Dim elapsed = (Now - lStart).TotalMilliseconds
        If elapsed < 250 Then
            If tMoveDown Is Nothing Then
                tMoveDown = New Windows.Forms.Timer
                tMoveDown.Interval = CInt(kDOWN_TICK)
            End If
            hTime += tMoveDown.Interval
            Me.Height = initialHeight - (heightDelta * (elapsed / 250))
        Else
            Me.Height = targetHeight
            hTime = 0
            tTime = 0
            ' Login info comes back only when the connection info button is selected.
            If Me.btnConnInfo.Selected Then
                LoginInfo.DisplayLoginInfo()
            End If
            ShowExpandedControls()
            lblResponseCount.Visible = False


            ' Undoes the 2 pixel lift made when collapsing.
            gbExpand.Location = New Point(gbExpand.Location.X, gbExpand.Location.Y + 2)
            gbPoll.Size = New System.Drawing.Size(POLL_GROUP_EXPANDED_WIDTH * scaleFactor.Width, 53 * scaleFactor.Height)
            btnPoll.Size = New System.Drawing.Size(POLL_BUTTON_EXPANDED_WIDTH * scaleFactor.Width, 51 * scaleFactor.Height)
            btnPoll.Highlight = True
            btnPoll.Location = New System.Drawing.Point(0, 2 * scaleFactor.Height)
            If AnywhereObject.IsPolling Then
                DisplayStopPollingButton()
            Else
                DisplayStartPollingButton()
            End If
            If Not AnywhereObject.QuestionList Is Nothing AndAlso AnywhereObject.QuestionList.QuestionCount <> 0 AndAlso Me.mnuViewQuestionList.Checked Then
                QuestionInfo.ShowQuestionInfo()
            End If
            tMoveDown.Stop()

            Invalidate()
            isAnimating = False
        End If
    End Sub


    ''' <summary>
    ''' Only the responses caption is toggled.
    ''' </summary>
    Private Sub setInfoVisible(ByVal visible As Boolean)
        lblResponsesCaption.Visible = visible
    End Sub
    Public ReadOnly Property ShowbarExpanded() As Boolean
        Get
            ' Becomes True as soon as an expand starts, and False when a collapse finishes its
            ' first stage or is applied without animation.
            Return _ShowbarInfoEnabled
        End Get
    End Property

    Private Sub mnuSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSettings.Click
        AnyWhereControllerModule.AnywhereObject.Settings.DisplaySettings()
    End Sub

    Private Sub mnuAnswers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu2Answer.Click, mnu3Answer.Click, mnu4Answer.Click, mnu5Answer.Click, mnu6Answer.Click, mnu7Answer.Click, mnu8Answer.Click, mnu9Answer.Click, mnu10Answer.Click

        ' Polling needs a ready response source; otherwise a warning is shown and nothing is
        ' polled.
        If Not AnywhereObject.IsReadyToPoll Then
            Call TTMsgBox.ShowForm(My.Resources.Localization.NoResponseSourceWarning, vbOKOnly, "", Nothing, "OK")
            Return
        End If

        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        'access the index stored in the name property
        Dim index As Integer = Val(mnu.Name(3))
        If index = 1 AndAlso mnu.Name(4).ToString = "0" Then
            index = 10
        End If
        AnywhereObject.PollMultiChoiceQuestion(index)

    End Sub

    Private Sub btnMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMenu.Click
        ' Opens the main menu just below the menu button and switches tooltips back on.
        mnuMain.Show(btnMenu, 0, btnMenu.Height)
        ToolTip1.Active = True
    End Sub

#Region "ConnectionInfo Support"
    Public Sub DockCI(ByVal oForm As SoldaLin.frmLoginInfo)
        ' Keeps the docked connection info form; UndockCI clears it.
        oDockedCI = oForm
    End Sub

    Public Sub UndockCI()
        oDockedCI = Nothing
    End Sub
#End Region

End Class
