Imports System.IO
Imports System.IO.Compression
Imports Turning
Imports System.Threading.Thread
Imports TTResponseGrids
Imports TTResults
Imports System.Collections.Generic
Imports SyraTix.MessagingForm
Imports TTUserControls.TPSubmit
Imports System.Runtime.InteropServices
Imports System.Linq
Imports System.Diagnostics

Partial Public Class frmMain
    Inherits CYVIRO.PillBoxForm

    Private WithEvents tpStyle As CYVIRO.TTStyle

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Power broadcast: stop polling when the system suspends or goes to standby.
        Select Case m.Msg
            ' 536 is the Win32 WM_POWERBROADCAST message; wParam 4 and 5 are its suspend and
            ' standby notifications, so polling ends before the machine sleeps.
            Case 536
                Dim wParam As IntPtr = m.WParam
                If wParam = New IntPtr(4) OrElse wParam = New IntPtr(5) Then
                    EndPolling(False)
                End If
        End Select
        ' The base handler runs for every message, including power broadcasts, so default
        ' processing still happens after polling is ended.
        MyBase.WndProc(m)
    End Sub

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        Static bringBack As Boolean = False

        ' The bar stays on top only while it can take focus, so it drops below when it is hidden
        ' or disabled.
        TopMost = Me.CanFocus
        If (TopMost AndAlso Not SoldaLin.LoginInfo.TopMost) Then
            SoldaLin.LoginInfo.TopMost = TopMost
            Me.Focus()
        End If

        If bringBack Then
            bringBack = False
            Exit Sub
        End If

        ' The login info window is brought forward before its TopMost is synced, so it ends up
        ' stacked with the bar.
        If (SoldaLin.LoginInfo.TopMost <> TopMost) Then
            SoldaLin.LoginInfo.BringToFront()
            SoldaLin.LoginInfo.TopMost = TopMost
        End If

        ' Focus() raises Activated again; bringBack makes that second pass exit early, so the two
        ' calls do not bounce focus back and forth forever.
        If (Form.ActiveForm IsNot Nothing AndAlso Not Form.ActiveForm.Handle = Me.Handle) Then
            bringBack = True
            Me.Focus()
        End If

        ' Any nonzero style value turns the gradient on.
        DrawGlossGradient = (tpStyle.ShowbarDrawGradient <> 0)
        CornerRadius = tpStyle.ShowbarCornerRadius

        ' Fix presentation.
        If (Me.RightToLeft = Windows.Forms.RightToLeft.No) Then
            mnuMain.ResetRightToLeft()
        Else
            mnuMain.RightToLeft = Me.RightToLeft
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Position the ShowBar
        Me.Top = 0
        ' The bar's right edge is aligned to the primary screen's working-area width. For example,
        ' 1920 - 226 gives Left = 1694.
        Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width

        ' Wire up the event that will handle when messages are viewed 
        ' In this window (/class) then set focus back to this window
        ' because of subsequent setting focus to the Messaging window
        AddHandler MessagingForm.MessagingForm.MessagesViewed, AddressOf HandleMessagesViewed

        ' The settings value read below is the opposite of the stored state because
        ' ToggleShowbarInformation flips _ShowbarInfoEnabled. A stored "expanded" starts as False,
        ' and the toggle expands the bar without animation.
        ControlModule.Initialize()

        ' Set the state of the ShowBar on startup.
        ' Make the opposite of our settings value.
        _ShowbarInfoEnabled = Not ControlModule.g_oSettings.ShowBarExpanded

        ' Toggle the ShowBar with animation.
        ToggleShowbarInformation(False)

        ' We want to enable an Auto-question menu item.
        mnuCustomQuestion.Enabled = True

        btnTimer.Enabled = False

        ' Set the style
        Dim renderer As ToolStripRenderer = New CYVIRO.TPMenuRenderer
        mnuMain.Renderer = renderer
        mnuStartPollingContainer.Renderer = renderer

        ' After the toggle this flag equals g_oSettings.ShowBarExpanded, so the login info is only
        ' toggled when the bar starts expanded.
        If _ShowbarInfoEnabled Then
            ToggleLoginInfo(ControlModule.g_oSettings.DisplayConnectionInfo)
        End If

        If (ShowbarExpanded) Then
            If (ResponseDevices.IsPolling) Then
                Me.FormTitle = Common.DisplayString(My.Resources.Localization.PollingOpen, PollingTypeText())
            Else
                Me.FormTitle = My.Resources.Localization.PollingClosed
            End If
        Else
            Me.FormTitle = ""
        End If

        ' Auto takes precedence over Anonymous, and Anonymous over an explicit list. With none
        ' set, the session's participants and the device list are left as they are.
        If ControlModule.m_Auto Then
            mnuSelectedPList.Text = My.Resources.Localization.ListColon & " " & My.Resources.Localization.plwiz_Auto
            ControlModule.m_oSession.MakeAutoList()
            ResponseDevices.SetParticipantList(Nothing)
        ElseIf ControlModule.m_Anonymous Then
            mnuSelectedPList.Text = My.Resources.Localization.ListColon & " " & My.Resources.Localization.plwiz_Anon
            ControlModule.m_oSession.MakeAnonymous()
            mnuAnonymousQuestion.Enabled = False
            ResponseDevices.SetParticipantList(Nothing)
        ElseIf ControlModule.m_ParticipantList IsNot Nothing Then
            mnuSelectedPList.Text = My.Resources.Localization.ListColon & " " & ControlModule.m_ParticipantList.Name

            ' Registration
            mnuRegistrationTool.Enabled = ValidRegistrationParticipants(ControlModule.m_ParticipantList)

            ControlModule.m_oSession.ApplyParticipantList(ControlModule.m_ParticipantList, Nothing, False)
            ResponseDevices.SetParticipantList(ControlModule.m_oSession.ParticipantList)
        End If

        ' Load the Response Grid.
        ControlModule.m_oGrid = New frmResponseGrid(ControlModule.g_oSettings, TTResponseGrids.frmResponseGrid.TTSettingsType.frmResponseGrid)
        ' The grid reads the session's list after the branch above, so it reflects whichever list
        ' was applied.
        ControlModule.m_oGrid.LoadParticipants(ControlModule.m_oSession.ParticipantList)

        ' Show the Questionlist the user selected in the Add session wizard
        If (m_QuestionListFile = "" OrElse Not m_QuestionListFile.EndsWith(".tpqx")) Then
            mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon & " " & My.Resources.Localization.None
            SetBlankQuestion()
        Else
            ' Any exception while loading or applying the list falls back to showing no list.
            Try

                ControlModule.m_oTest = Turning.Repository.Repository.LoadQuestionListFile(m_QuestionListFile, m_QuestionPath, True)
                ' The list name is read before FileName is cleared on the next line.
                ControlModule.m_QuestionListName = ControlModule.m_oTest.PlainFileName
                ControlModule.m_oTest.FileName = "" ' Make it a new test list. Not linked to a file.
                mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon & " " & ControlModule.m_QuestionListName
                TTQuestionInfo.QuestionInfo.InitializeQuestionInfo()
                ' Remember if this questionlist was readonly.
                If Not IsNothing(ControlModule.m_oTest) Then
                    ControlModule.m_oSession.IsReadOnly = ControlModule.m_oTest.IsReadOnly
                    ControlModule.m_oSession.SetQuestionListSource(ControlModule.m_oTest.CopyQuestionListSource())
                    ControlModule.m_oSession.Template = ControlModule.m_oTest.Template.CreateCopy
                End If

            Catch ex As Exception
                ' set this back to none
                ControlModule.m_oTest = Nothing
                mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon & " " & My.Resources.Localization.None
                SetBlankQuestion()
            End Try
        End If

        ' Set the anonymous state of the session
        SetAnonymousState()

        ' No show question list
        mnuCloseQuestionList.Enabled = (ControlModule.m_oTest IsNot Nothing)
        ' The panel shows only when a list is loaded and the bar is expanded. The menu check
        ' follows the setting even while collapsed.
        If IsNothing(ControlModule.m_oTest) Then
            Me.QuestionPanelVisible = False
            mnuViewQuestionList.Enabled = False
            mnuViewQuestionList.Checked = False
        Else
            If Not Me.ShowbarExpanded Then
                Me.QuestionPanelVisible = False
            Else
                Me.QuestionPanelVisible = ControlModule.g_oSettings.ShowQuestionList
            End If
            mnuViewQuestionList.Enabled = True
            mnuViewQuestionList.Checked = ControlModule.g_oSettings.ShowQuestionList
        End If

        ' Initialize the state of the button from the messaging setting.
        btnMessaging.Enabled = ControlModule.g_oSettings.AllowMessaging

        btnResponseGrid.Enabled = False

        FixResultsForm()
        ' This matches the collapsed-bar position used in ToggleShowbarInformation.
        lblResponseCount.Location = New Drawing.Point(33, 28)

        'Initialize tooltip
        ToolTip1.SetToolTip(btnPoll, My.Resources.Localization.OpenPollingMsg)
    End Sub

    ''' <summary>
    ''' The form is shown at opacity 0 so its window is created without a visible flash. It is then
    ''' hidden and made opaque again, so a later Visible = True shows it fully. Each call replaces
    ''' oResultsForm with a new instance.
    ''' </summary>
    Private Sub FixResultsForm()
        'Only need to create results once and leave invisible for voting.
        ControlModule.oResultsForm = New frmResults(g_oSettings)
        ControlModule.oResultsForm.Opacity = 0
        ControlModule.oResultsForm.Show()
        ControlModule.oResultsForm.Visible = False
        ControlModule.oResultsForm.Opacity = 1
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The flag is already true when the closing events raised by Close run.
        _ExitMenuItemClicked = True
        Me.Close()
    End Sub

    Private Sub btnExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Animate the expansion/contraction of the ShowBar.
        btnExpand.Enabled = False
        ToggleShowbarInformation()
        btnExpand.Enabled = True
    End Sub

    Public Function ThreadCanFocus() As Boolean
        Return CanFocus()
    End Function
#Region "Form Animation"

    Private Sub HideCollapsedControls()
        ' Hold all children.
        Dim oControl As Control

        For Each oControl In ControlModule.m_ofrmMain.Controls
            ' Controls are matched by name string, so renaming any of these five lets it be hidden
            ' in the collapsed bar.
            If oControl.Name <> "gbExpand" AndAlso oControl.Name <> "btnFormIcon" AndAlso oControl.Name <> "lblSeparatorTop" AndAlso oControl.Name <> "btnClose" AndAlso oControl.Name <> "btnMinimize" Then
                oControl.Visible = False
            End If
        Next
    End Sub

    Private Sub ShowExpandedControls()
        ' Show all parent losing item children.
        Dim oControl As Control

        For Each oControl In ControlModule.m_ofrmMain.Controls
            ' pnlQuestionInfo is skipped because its visibility is set elsewhere.
            If oControl.Name = "pnlQuestionInfo" Then
                ' Don't show the question logo!  Question Info will handle this.
            Else
                oControl.Visible = True
            End If
        Next
    End Sub

    Public Sub ToggleShowbarInformation(Optional ByVal animate As Boolean = True)

        ' The ShowBar form will be expanded by a call to this method if it 
        ' is in a collapsed state.
        ' The ShowBar form will be collapsed by a call to this method if it is
        ' in an expanded state.
        Dim startWidth As Integer = Me.Width
        Dim startHeight As Integer = Me.Height

        ' A call made while a timer animation runs is ignored. The caller's request is dropped,
        ' not queued.
        If (isAnimating) Then
            Exit Sub
        End If

        ' Pending messages, including user input, are processed here before sizes are read and
        ' changed.
        Application.DoEvents()

        ' True means the bar is currently expanded, so this branch collapses it.
        If (_ShowbarInfoEnabled) Then

            ' Animate the SHOWBAR to SMALL mode.
            btnExpand.Image = My.Resources.showbar_expand
            ToolTip1.SetToolTip(btnExpand, My.Resources.Localization.MaximizeShowbar)

            ' Animates the collapse/expand.  We don't want to animate when we are doing a mini-switch.
            HideCollapsedControls()
            ' Hide the login info
            SoldaLin.LoginInfo.HideLoginInfo()

            ' Setup how much we want to move each timer tick.
            tCollapse = New Timer

            ' Set the timer's tick to a constant value.
            tCollapse.Interval = kCOLLAPSE_TICK
            AddHandler tCollapse.Tick, New EventHandler(AddressOf moveRightAndUp)

            ' Set the width.
            ' Maintain the height and width and align the form to the right and top.
            targetWidth = 130
            ' Rate is pixels per millisecond of interval. For example, (130 - 226) / 10 = -9.6
            ' rounds to -10 with a 10 ms interval.
            wFrameRate = CLng((targetWidth - Me.Width) / tCollapse.Interval)

            ' Now Height
            targetHeight = 59
            hFrameRate = (targetHeight - Me.Height) / tCollapse.Interval

            ' Set the location.
            ' Maintain the left, top, and height when moving to the right/up. 
            Dim scCurrScreen As Screen = Screen.FromHandle(Me.Handle)
            ' If the bar hangs more than 5 px past its screen's right edge, it is pinned 32 px in
            ' from that edge instead.
            If (Me.Location.X + Me.Width > scCurrScreen.Bounds.Right + 5) Then
                targetLeft = scCurrScreen.Bounds.Right - (startWidth - targetWidth) - 32
            Else
                ' This keeps the right and bottom edges fixed. For example, shrinking from 226 to
                ' 130 moves Left right by 96.
                targetLeft = Me.Left + (startWidth - targetWidth)
            End If

            If (Me.Location.Y + Me.Height > scCurrScreen.Bounds.Height + 5) Then
                targetTop = scCurrScreen.Bounds.Height - (startHeight - targetHeight) - 32
            Else
                targetTop = Me.Top + (startHeight - targetHeight)
            End If

            lFrameRate = (targetLeft - Me.Left) / tCollapse.Interval
            tFrameRate = (targetTop - Me.Top) / tCollapse.Interval

            ' Set the text.
            setInfoVisible(False)

            ' Handle non-animating version.
            If Not animate Then
                Me.Width = targetWidth
                Me.Left += (startWidth - targetWidth)
                Me.Height = targetHeight
                Me.Top += (startHeight - targetHeight)

                lblResponseCount.Location = New Drawing.Point(33, 28)
                lblResponseCount.Visible = True

                btnPoll.Size = New Drawing.Size(16, 19)
                btnPoll.Location = New Drawing.Point(4, 4)
                btnPoll.Highlight = False    ' Shut the highlight off in case it was on

                gbPoll.Size = New Drawing.Size(24, 26)
                ' In the animated path, moveRightAndUp clears this flag only when the shrink ends.
                ' Here it is cleared at once.
                _ShowbarInfoEnabled = False ' Turn the general polling indicator back off.  Form state is reset for Collapse.Tick. 

                If ResponseDevices.IsPolling() Then
                    DisplayStopPollingButton()
                Else
                    DisplayStartPollingButton()
                End If

                gbPoll.Visible = True

                gbExpand.Location = New System.Drawing.Point(gbExpand.Location.X, gbExpand.Location.Y - 2)
                Exit Sub
            End If

            ' Wait for the form.Timer_Tick event to run until the current animation completes.
            If isAnimating Then Exit Sub

            ' Set the animation time.
            wStart = Now()
            ' These start values and deltas drive the time-based interpolation in the tick
            ' handlers. The deltas are positive when shrinking.
            initialWidth = Me.Width
            initialLeft = Me.Left
            widthDelta = Me.Width - targetWidth
            leftDelta = Me.Left - targetLeft

            hStart = Now()
            initialHeight = Me.Height
            initialTop = Me.Top
            heightDelta = Me.Height - targetHeight
            topDelta = Me.Top - targetTop

            ' Start the "collapse" animation.
            tCollapse.Start()

        Else

            ' Animate the SHOWBAR to LARGE mode.
            lblResponseCount.Visible = False
            btnExpand.Image = My.Resources.showbar_contract
            ToolTip1.SetToolTip(btnExpand, My.Resources.Localization.MinimizeShowbarTip)
            gbPoll.Visible = False
            'Question panel is not visible, have to reset form
            ' top and height
            If Not ControlModule.m_oTest Is Nothing AndAlso ControlModule.m_oTest.QuestionCount <> 0 AndAlso mnuViewQuestionList.Checked Then
                ' The 27 px extra height over 115 holds the question panel, used only when a
                ' non-empty list is shown.
                targetHeight = 142
            Else
                targetHeight = 115
            End If

            tExpand = New Timer

            ' Set the timer's tick to a constant value.
            tExpand.Interval = kLEFT_TICK
            AddHandler tExpand.Tick, New EventHandler(AddressOf moveLeftAndDown)

            ' Set the width.
            ' Maintain the height and left and align the form to the bottom.
            targetWidth = 226
            wFrameRate = CLng((targetWidth - Me.Width) / tExpand.Interval)
            targetLeft = Me.Left - (targetWidth - startWidth)
            lFrameRate = CLng((targetLeft - Me.Left) / tExpand.Interval)

            ' Now Height
            ' Maintain the height and left and align the form to the bottom.
            hFrameRate = CLng((targetHeight - Me.Height) / tExpand.Interval)
            targetTop = Me.Top - (targetHeight - startHeight)
            tFrameRate = CLng((targetTop - Me.Top) / tExpand.Interval)

            If animate Then
                If Not isAnimating Then
                    ' Set the animation time.
                    initialWidth = Me.Width
                    initialLeft = Me.Left
                    widthDelta = Me.Width - targetWidth
                    leftDelta = Me.Left - targetLeft

                    lStart = Now()
                    initialHeight = Me.Height
                    initialTop = Me.Top
                    heightDelta = Me.Height - targetHeight
                    topDelta = Me.Top - targetTop

                    tStart = Now()

                    ' Start the "expand" animation.
                    tExpand.Start()
                End If
            Else
                ' No animation.  Display it the way it should be.
                gbPoll.Visible = True
                setInfoVisible(True)
                If Not ControlModule.m_oTest Is Nothing AndAlso ControlModule.m_oTest.QuestionCount <> 0 AndAlso mnuViewQuestionList.Checked Then
                    TTQuestionInfo.QuestionInfo.ShowQuestionInfo()
                End If
            End If

            ' When expanding, the flag is set at once, even before the expand animation has run.
            _ShowbarInfoEnabled = True

            UpdateStatusLabel(ResponseDevices.IsPolling)
        End If
    End Sub

    ' SMALL ( collapsing )
    Private Sub moveRightAndUp(ByVal sender As Object, ByVal e As System.EventArgs)
        '  Hide the form and move right and up while shrinking to the small 'showbar'

        isAnimating = True

        ' Size follows elapsed time, not tick count, so slow ticks do not lengthen the 250 ms
        ' shrink. For example, 125 ms into a 226 to 130 shrink gives 226 - 96 * 0.5 = 178.
        Dim wDiff As Double = (Now() - wStart).TotalMilliseconds()
        ' Resize the form before the left position.
        If (wDiff < 250) Then
            wTime += tCollapse.Interval
            Me.Width = initialWidth - (widthDelta * (wDiff / 250))
        Else

            ' The last fractional step rarely lands exactly on the target, so the width is snapped
            ' to it.
            Me.Width = targetWidth  ' just in case

            ' Set the other collapsed state controls for the UI.
            setInfoVisible(False)
            FormTitle = ""

            ' Set the other collapsed state (form) controls for the UI.
            _ShowbarInfoEnabled = False

            UpdateStatusLabel(ResponseDevices.IsPolling)
            ' This timer stops here and tMoveRight takes over with collapseWidth, so the resize
            ' always finishes before the move starts.
            tCollapse.Stop()
            lTime = 0L
            wTime = 0L

            ' Start the left animation.
            lStart = Now()

            tMoveRight = New Timer
            tMoveRight.Interval = kRIGHT_TICK
            AddHandler tMoveRight.Tick, New EventHandler(AddressOf collapseWidth)
            tMoveRight.Start()

        End If


    End Sub
#End Region


End Class
