' Runs a small always-on-top toolbar window that reflects polling state and forwards the
' presenter's clicks to module-level helpers such as ControlModule, ResponseDevices, ResponseGrids
' and the pipe server. UpdateStatus is the central refresh: it reads ControlModule.IsPolling, the
' slide type and the current question to enable or disable each button, and it may hand results to
' SetPagedResults. SetPagedResults, ChangePage, the page buttons and ClearPaging keep currentPage,
' pageCount and the form height in step, and the chosen page is sent over the pipe. Dragging the
' left panel moves the window and snaps it to a screen corner through DockShowbar, which saves the
' location through g_oSettings. Visibility comes from the CanShow and TryShow pair, and a timer
' keeps the window on top and flashes a seat warning after the response count label changes.
Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports CYVIRO
Imports TurningControls
Imports Turning

Public Class frmShowbar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tracks whether the bar shows its centre panel; ExpandCollapse flips between the two values
    ''' and sizes the form from them.
    ''' </summary>
    Public Enum eDisplayState
        Expanded = 1
        Collapsed = 2
    End Enum

    ''' <summary>
    ''' Corner the bar is snapped to; None means free-floating, and DockShowbar only snaps while the
    ''' current value is None.
    ''' </summary>
    Public Enum eShowbarDock
        None = 0
        TopLeft = 1
        BottomLeft = 2
        TopRight = 3
        BottomRight = 4
    End Enum

    Public ReadOnly Property DisplayState As eDisplayState
        Get
            Return _DisplayState
        End Get
    End Property

    Public ReadOnly Property ShowbarDock As eShowbarDock
        Get
            Return _ShowbarDock
        End Get
    End Property

    ''' <summary>
    ''' Starts Expanded, so the first ExpandCollapse call collapses the bar.
    ''' </summary>
    Private _DisplayState As eDisplayState = eDisplayState.Expanded
    ''' <summary>
    ''' _CanShow and _TryShow must both be True for the TryShow setter to make the form visible.
    ''' </summary>
    Private _CanShow As Boolean = False
    Private _TryShow As Boolean = False
    ''' <summary>
    ''' Last scale factor passed to ScaleControl; it stays (1,1) until the framework scales the
    ''' form, and it is used to enlarge toolstrip images and buttons.
    ''' </summary>
    Private _scaleFactor As SizeF = New SizeF(1, 1)

    ''' <summary>
    ''' currentPage is the zero-based page sent to the pipe; pageCount is the number of six-result
    ''' pages, set by SetPagedResults.
    ''' </summary>
    Private currentPage As Integer = 0
    Private pageCount As Integer = 0
    ''' <summary>
    ''' Question and results currently paged; a pagedQuestion of Nothing tells UpdateStatus that no
    ''' paging is active and lets it turn data slicing off.
    ''' </summary>
    Private pagedResults As Lorvonia.TTSessionLibrary.TTResults = Nothing
    Private pagedQuestion As Lorvonia.TTSessionLibrary.TTQuestion = Nothing

    Private currentWork As String

    Private _ShowbarDock As eShowbarDock = eShowbarDock.None
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    ''' <summary>
    ''' Drag state for moving the bar by its left panel: drag is set on mouse down and cleared on
    ''' mouse up or when DockShowbar snaps, and mousex and mousey hold the cursor offset from the
    ''' form's top-left corner.
    ''' </summary>
    Private drag As Boolean
    Private mousex As Integer
    Private mousey As Integer

    ''' <summary>
    ''' Set by lblResponses.TextChanged and consumed by the timer, so the seat check runs once per
    ''' count change rather than on every tick.
    ''' </summary>
    Private responseCountChanged As Boolean = False
    ''' <summary>
    ''' Time the seat warning last appeared; the timer uses it to flash the warning icon.
    ''' </summary>
    Private seatWarningStart As Date = Now

    Public Sub New()

        ' Invalidate forces the two status panels to repaint after the designer setup. The
        ' toolstrip image size is then set from _scaleFactor as known at this point, and the strip
        ' is laid out again so the buttons pick up the new image size; Load repeats this after
        ' scaling.
        Me.InitializeComponent()
        Me.pnlResponseCount.Invalidate()
        Me.pnlPollingStatus.Invalidate()
        '------------------------------------------------------------
        '-------DPI Scaling------------------------------------------
        '------------------------------------------------------------
        'Adjust all my toolstripitems
        Me.tspToolStripMain.ImageScalingSize = New Size(CInt(16 * _scaleFactor.Width), CInt(16 * _scaleFactor.Height))
        Me.tspToolStripMain.PerformLayout()
        Me.tspToolStripMain.Refresh()
        Me.tsbDataSlicing.Invalidate()
    End Sub

    Public Sub StartWorking(ByVal newWork As String)
    End Sub

    Public Sub StopWorking()
    End Sub

    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        ' Records the factor before the base class scales the child controls, so Load can apply
        ' the same factor to toolstrip items by hand.
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' When message &H218 arrives with WParam 4 or 5, any open poll is ended with
        ' EndPolling(False) before the message gets its normal handling; all other messages pass
        ' straight to the base.
        Select Case m.Msg
            Case &H218
                Select Case m.WParam
                    Case New IntPtr(4), New IntPtr(5)
                        If ControlModule.IsPolling Then
                            ResponseDevices.EndPolling(False)
                        End If
                End Select
        End Select
        MyBase.WndProc(m)
    End Sub

    Friend Sub ForceCreate()
        ' Shows/Hides the window to enable fast loading.
        ' If you do not invoke this sub in Form1_Load ->
        ' ->the window will load on the first UseShowbar
        MyBase.Show()
        Me.Hide()
    End Sub

    Private Sub frmShowbar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Snaps the bar to the top-right corner of the screen returned by GetScreen without
        ' saving, then lets the saved location from g_oSettings override it.
        Dim objScreen As System.Windows.Forms.Screen
        objScreen = GetScreen()

        ' bSavePosition False keeps this default placement from overwriting the stored location
        ' before LoadWindowInformation reads it.
        DockShowbar(objScreen, eShowbarDock.TopRight, False)
        LoadWindowInformation()

        Me.ToolTip1.Active = True
        ToolTip1.SetToolTip(Me.pnlLeft, My.Resources.Localization.MoveShowbar)

        ' Starts the timer that keeps the bar on top and drives the seat-warning check.
        tmrTopMost.Enabled = True

        '------------------------------------------------------------
        '-------DPI Scaling------------------------------------------
        '------------------------------------------------------------
        'Adjust the buttons that are adjustable
        Me.tspToolStripMain.ImageScalingSize = New Size(CInt(16 * _scaleFactor.Width), CInt(16 * _scaleFactor.Height))
        ' Each item is scaled by hand: at a factor of 1.5, a 24 by 22 button becomes 36 by 33, and
        ' 16-pixel images become 24 pixels.
        For Each tsbCurrentButton As ToolStripItem In tspToolStripMain.Items
            tsbCurrentButton.Size = New Size(CInt(tsbCurrentButton.Width * _scaleFactor.Width), CInt(tsbCurrentButton.Height * _scaleFactor.Height))
        Next

        ' The bar starts with the paging panel hidden, the form at its short height and no paged
        ' question.
        ClearPaging()
        pagedQuestion = Nothing

    End Sub

    Public Sub Feedback_NewFeedback()
        ' Switches the message button to the WithFeedback image only when the messaging form is
        ' hidden or lacks focus, so feedback the presenter is already looking at does not flag the
        ' button; nothing happens while messagingBridge is Nothing.
        If messagingBridge IsNot Nothing Then
            If messagingBridge.MessagingForm.Visible = False OrElse messagingBridge.MessagingForm.ContainsFocus = False Then
                tsbMessageWindow.Image = My.Resources.WithFeedback
            End If
        End If
    End Sub


    Public Sub AddResponse(ByVal deviceId As String, ByVal response As String)
        ' Passes the response straight to the shared TTResponseSource; this form keeps no copy of
        ' it.
        Lorvonia.TTResponseSources.TTResponseSource.AddResponse(deviceId, response)
    End Sub

    Public Sub UpdateStatus()
        ' Rebuilds button states from the polling state, slide type and question; SuspendLayout
        ' and ResumeLayout batch the many changes into one layout pass.
        Me.SuspendLayout()
        If ControlModule.IsPolling Then
            ' While polling, paging is dropped and the result-related buttons (toggle, chart,
            ' attendance, repoll and data slicing) are disabled, so results cannot be shown
            ' mid-poll.
            ClearPaging()
            pagedQuestion = Nothing
            lblPollingStatus.Text = My.Resources.Localization.PollingOpen
            Me.pnlPollingStatus.BackColor = Color.Chartreuse
            lblPollingStatus.ForeColor = Color.Black
            tsbToggleResponse.Enabled = False
            tsbShowChart.Enabled = False
            tsbAttendance.Enabled = False


            ' An anonymous current question disables the response display; the response grid is
            ' also disabled for an anonymous session or a wager slide.
            If m_oSession.CurrentQuestion IsNot Nothing AndAlso m_oSession.CurrentQuestion.Anonymous = True Then
                tsbResponseDisplay.Enabled = False
            Else
                tsbResponseDisplay.Enabled = True
            End If
            If m_oSession.IsAnonymous OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.WagerSlide OrElse (m_oSession.CurrentQuestion IsNot Nothing AndAlso m_oSession.CurrentQuestion.Anonymous = True) Then
                tsbResponseGrid.Enabled = False
            Else
                tsbResponseGrid.Enabled = True
            End If
            If disableCountdownTimer = False Then
                tsbCountdownTimer.Enabled = True
            Else
                tsbCountdownTimer.Enabled = False
            End If
            tsbRepoll.Enabled = False
            tsbDataSlicing.Enabled = False
            tsbRepoll.Enabled = False

            ' Anonymous can be switched on only for a named question on a slide that is neither
            ' group assignment nor M2M, and only if the session is not already anonymous and the
            ' question is writable.
            If Not ControlModule.TPSlideType = ControlModule.eTPSlideType.GroupAssignmentSlide AndAlso Not ControlModule.TPSlideType = ControlModule.eTPSlideType.M2MSlide AndAlso m_oSession.CurrentQuestion IsNot Nothing AndAlso Not m_oSession.CurrentQuestion.Anonymous Then
                If m_oSession.IsAnonymous OrElse m_oSession.CurrentQuestion.IsReadOnly Then
                    tsbAnonymous.Enabled = False
                Else
                    tsbAnonymous.Enabled = True
                End If
            Else
                tsbAnonymous.Enabled = False
            End If

            ' A live data-slicing window is hidden when polling opens.
            If m_ofrmDataSlicing IsNot Nothing AndAlso m_ofrmDataSlicing.IsDisposed = False Then
                m_ofrmDataSlicing.Hide()
            End If
        Else
            ' With polling closed, buttons follow the slide type: chart needs a slide other than
            ' M2M or essay, toggle needs one other than essay or wager, and repoll is refused for
            ' the listed leaderboard, comparison, ranking, racing and plain slides.
            lblPollingStatus.Text = My.Resources.Localization.PollingClosed
            Me.pnlPollingStatus.BackColor = Color.IndianRed
            lblPollingStatus.ForeColor = Color.White
            If m_oSession.IsAnonymous = False Then
                tsbAttendance.Enabled = True
            Else
                tsbAttendance.Enabled = False
            End If

            If ControlModule.TPSlideType <> ControlModule.eTPSlideType.M2MSlide AndAlso ControlModule.TPSlideType <> ControlModule.eTPSlideType.EssaySlide Then
                tsbShowChart.Enabled = True
            End If
            If ControlModule.TPSlideType <> ControlModule.eTPSlideType.EssaySlide AndAlso ControlModule.TPSlideType <> ControlModule.eTPSlideType.WagerSlide Then
                tsbToggleResponse.Enabled = True
            Else
                tsbToggleResponse.Enabled = False
            End If
            tsbResponseGrid.Enabled = False
            tsbCountdownTimer.Enabled = False
            If ControlModule.TPSlideType = ControlModule.eTPSlideType.ComparativeLinkSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.DemographicComparisonSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.FastestResponderSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.ParticipantLeaderboardSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.PowerPointSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.RankingChartSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.TeamLeaderboardSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.TeamMVPSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.RacingSlide Then
                tsbRepoll.Enabled = False
            Else
                tsbRepoll.Enabled = True
            End If
            tsbAnonymous.Enabled = False

            ' Data slicing is turned on for results-showing slides of the listed types. Short
            ' answer and numeric slides also page their results, re-paging only when the displayed
            ' question differs from pagedQuestion, so the current page survives repeated
            ' refreshes.
            If DisplayedQuestion IsNot Nothing AndAlso DisplayedQuestion.ShowResults Then
                If ControlModule.TPSlideType = ControlModule.eTPSlideType.WordCloudSlideV2 OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.MultiChoiceSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.TrueFalse OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.GroupAssignmentSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.ShortAnswerSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.NumericSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.RankingDataSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.HotSpot Then
                    tsbDataSlicing.Enabled = True
                    If ControlModule.TPSlideType = ControlModule.eTPSlideType.ShortAnswerSlide OrElse ControlModule.TPSlideType = ControlModule.eTPSlideType.NumericSlide Then
                        If pagedQuestion IsNot DisplayedQuestion Then
                            SetPagedResults(DisplayedQuestion, DisplayedQuestion.GetResults, 0)
                        End If
                    Else
                        ClearPaging()
                        pagedQuestion = Nothing
                    End If
                Else
                    ' In the other cases, an existing paged question keeps paging and data slicing
                    ' as they are; only when there is no paged question are both turned off.
                    If pagedQuestion Is Nothing Then
                        ClearPaging()
                        tsbDataSlicing.Enabled = False
                    End If
                End If
            Else
                If pagedQuestion Is Nothing Then
                    ClearPaging()
                    tsbDataSlicing.Enabled = False
                End If
            End If

        End If
        tsbMessageWindow.Enabled = True
        ' Changing lblResponses.Text here raises TextChanged, which arms the timer's seat check.
        lblResponses.Text = CStr(ResponseCount)

        ' New feedback that is not yet dismissed shows the WithFeedback image, and dismissed
        ' feedback resets it to WithoutFeedback; otherwise the image is left as it is.
        If DisplayNewFeedback AndAlso NewFeedbackDismissed = False Then
            tsbMessageWindow.Image = My.Resources.WithFeedback
            NewFeedbackDismissed = False
        ElseIf NewFeedbackDismissed Then
            tsbMessageWindow.Image = My.Resources.WithoutFeedback
        End If
        Me.ResumeLayout()

    End Sub

    Public Sub SetPagedResults(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByVal results As Lorvonia.TTSessionLibrary.TTResults, ByVal displayPage As Integer)
        ' Stores the question and results, shows the paging panel when needed, clamps the
        ' requested page and sends it through ChangePage. Passing Nothing as question clears
        ' paging, and results is read only when question is not Nothing.
        pagedQuestion = question
        If pagedQuestion IsNot Nothing Then
            pagedResults = results
            ' More than 6 results turn on paging and grow the form to show the paging panel. For
            ' 14 results, (14 + 5) \ 6 gives 3 pages.
            If results.Results.Count > 6 Then
                pnlResultPaging.Visible = True
                Me.Height = Me.pnlResultPaging.Top + Me.pnlResultPaging.Height
                pageCount = (results.Results.Count + 5) \ 6
                lblPage.Text = DisplayString(My.Resources.Localization.XofY, CStr(1), CStr(pageCount))
                pagedQuestion = question
            Else
                ClearPaging()
            End If
            tsbDataSlicing.Enabled = True
            ' A negative page, or one above pageCount, falls back to page 0; for 14 results (3
            ' pages), a request for page 5 shows page 0.
            If displayPage < 0 OrElse displayPage > pageCount Then
                displayPage = 0
            End If
            currentPage = displayPage

            ' The label shows the result set's response count rather than the live ResponseCount.
            lblResponses.Text = CStr(results.Responses)
            ChangePage()
        Else
            ClearPaging()
        End If
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Adds WS_EX_NOACTIVATE so that clicking the bar does not make it the active window,
            ' leaving activation with the window the presenter was using.
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_NOACTIVATE
            Return cp
        End Get
    End Property

    Private Sub frmShowbar_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' If the bar is activated anyway, it is raised and focus goes to the toolstrip.
        Me.BringToFront()
        tspToolStripMain.Focus()
    End Sub

    Private Sub frmShowbar_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the current location so LoadWindowInformation can restore it next time.
        SaveWindowInformation()
    End Sub

    Private Sub frmShowbar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Key presses on the bar go to the shared m_oKeyStrokes handler, so shortcuts still work
        ' while the bar has focus.
        m_oKeyStrokes.HandleKeyDown(e)
    End Sub

    Private Sub tsbAnonymous_Click(sender As Object, e As EventArgs) Handles tsbAnonymous.Click
        MakeAnonymous()
    End Sub

    Private Sub tsbDeleteLastQuestion_Click(sender As Object, e As EventArgs) Handles tsbDeleteLastQuestion.Click
        RemoveLastQuestion()
    End Sub

    Private Sub tsbAttendance_Click(sender As Object, e As EventArgs) Handles tsbAttendance.Click
        ' The response display button is disabled before attendance is requested.
        tsbResponseDisplay.Enabled = False
        ControlModule.SendShowAttendance()
    End Sub

    Private Sub tsbCountdownTimer_Click(sender As Object, e As System.EventArgs) Handles tsbCountdownTimer.Click
        ShowHideTimer()
    End Sub

    Public Sub ToggleGrids()
        ' Does nothing unless ResponseDevices reports polling. A visible grid is hidden; otherwise
        ' the grid type comes from ResponseGrids, falling back to TPResponseGridType from
        ' g_oSettings when it is NONE, and only RESPONSE, NONRESPONSE and TABLE open a grid.
        Dim bHasFocus As Boolean
        Dim oResponseGrid As Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid
        ' Focus is read before any other window opens, because showing one can take focus; the bar
        ' calls Focus again afterwards only if it had focus before. The same pattern recurs in the
        ' methods below.
        bHasFocus = Me.Focused
        If ResponseDevices.IsPolling = True Then
            If ResponseGrids.IsResponseGridVisible = True Then
                ResponseGrids.HideResponseGrid()
            Else
                oResponseGrid = ResponseGrids.GetResponseGridType()
                If oResponseGrid = TTSessionLibrary.TTQuestion.TTResponseGrid.NONE Then
                    oResponseGrid = CType(g_oSettings, TTResponseGrids.iTTGridSettings).TPResponseGridType
                End If
                Select Case oResponseGrid
                    Case TTSessionLibrary.TTQuestion.TTResponseGrid.RESPONSE
                        ResponseGrids.ShowResponseGrid(TTSessionLibrary.TTQuestion.TTResponseGrid.RESPONSE)
                    Case TTSessionLibrary.TTQuestion.TTResponseGrid.NONRESPONSE
                        ResponseGrids.ShowResponseGrid(TTSessionLibrary.TTQuestion.TTResponseGrid.NONRESPONSE)
                    Case TTSessionLibrary.TTQuestion.TTResponseGrid.TABLE
                        ResponseGrids.ShowResponseGrid(TTSessionLibrary.TTQuestion.TTResponseGrid.TABLE)
                End Select
            End If

            If bHasFocus = True Then
                Me.Focus()
            End If
        End If
    End Sub
    Public Sub ToggleResponseDisplay()
        ' Skipped when the current question is anonymous, but it still runs with no session or no
        ' question. A minimized display form is shown if hidden and restored to Normal; a normal,
        ' visible one is closed through CloseRollCallGrid, and a hidden one is shown; a missing or
        ' disposed form is recreated through ShowRollCallGrid. TopMost is set before each Show so
        ' the display lands on top.
        If m_oSession Is Nothing OrElse _
                m_oSession.CurrentQuestion Is Nothing OrElse _
                Not m_oSession.CurrentQuestion.Anonymous Then
            If responseDisplayBridge.ResponseDisplayForm IsNot Nothing Then
                If responseDisplayBridge.ResponseDisplayForm.IsDisposed = False Then
                    If responseDisplayBridge.ResponseDisplayForm.WindowState = FormWindowState.Minimized Then
                        If responseDisplayBridge.isResponseDisplayVisible() = False Then
                            responseDisplayBridge.ResponseDisplayForm.TopMost = True
                            responseDisplayBridge.ResponseDisplayForm.Show()
                        End If
                        responseDisplayBridge.ResponseDisplayForm.TopMost = True
                        responseDisplayBridge.ResponseDisplayForm.WindowState = FormWindowState.Normal
                    Else
                        If Not responseDisplayBridge.ResponseDisplayForm.Visible Then
                            responseDisplayBridge.ResponseDisplayForm.TopMost = True
                            responseDisplayBridge.ResponseDisplayForm.Show()
                        Else
                            responseDisplayBridge.CloseRollCallGrid()
                        End If
                    End If
                Else
                    responseDisplayBridge.ShowRollCallGrid()
                End If
            Else
                responseDisplayBridge.ShowRollCallGrid()
            End If
        End If
    End Sub

    Public Sub MakeAnonymous()
        Dim bhasfocus As Boolean
        bhasfocus = Me.Focused

        ' Applies only to a writable, non-group-assignment current question on a slide other than
        ' M2M. During polling only the Anonymous flag is set; otherwise the question's
        ' MakeAnonymous method is called. Then BEGINANONYMOUS is sent, the button is disabled so
        ' it cannot be pressed twice, the notice form is shown (reused until disposed) and the
        ' response display is updated.
        If Not ControlModule.TPSlideType = ControlModule.eTPSlideType.M2MSlide AndAlso m_oSession IsNot Nothing AndAlso m_oSession.CurrentQuestion IsNot Nothing AndAlso Not m_oSession.CurrentQuestion.GroupAssignment AndAlso Not m_oSession.CurrentQuestion.IsReadOnly Then
            If ResponseDevices.IsPolling Then
                m_oSession.CurrentQuestion.Anonymous = True
            Else
                m_oSession.CurrentQuestion.MakeAnonymous()
            End If

            ControlModule.SendPresenterWareCommand("BEGINANONYMOUS", "")
            tsbAnonymous.Enabled = False

            If m_ofrmAnonymousQuestion Is Nothing OrElse m_ofrmAnonymousQuestion.IsDisposed = True Then
                m_ofrmAnonymousQuestion = New frmAnonymousQuestion(My.Resources.Localization.Anonymous)
            End If
            m_ofrmAnonymousQuestion.Show()
            responseDisplayBridge.MakeCurrentQuestionAnonymous()

        End If
        If bhasfocus Then
            Me.Focus()
        End If
    End Sub

    Private Sub tsbConnectionInformation_Click(sender As Object, e As EventArgs) Handles tsbConnectionInformation.Click
        ToggleConnectionInformation()
    End Sub

    Public Sub ShowConnectionInfo()
        ' Always shows the connection window, creating it when it is missing or disposed and
        ' refreshing its data first; unlike ToggleConnectionInformation, it ignores CanShow.
        Dim bhasfocus As Boolean
        bhasfocus = Me.Focused
        If m_ofrmConnectionInfo Is Nothing OrElse m_ofrmConnectionInfo.IsDisposed Then
            m_ofrmConnectionInfo = New frmConnectionInfo()
        End If
        m_ofrmConnectionInfo.UpdateConnectionInfo()

        m_ofrmConnectionInfo.Show()
        If bhasfocus = True Then
            Me.Focus()
        End If
    End Sub

    Public Sub ToggleConnectionInformation()
        ' Flips the connection window's visibility, but only while CanShow is True; otherwise the
        ' call does nothing.
        Dim bhasfocus As Boolean
        bhasfocus = Me.Focused
        If CanShow Then
            If m_ofrmConnectionInfo Is Nothing OrElse m_ofrmConnectionInfo.IsDisposed = True Then
                m_ofrmConnectionInfo = New frmConnectionInfo()
            End If

            m_ofrmConnectionInfo.ToggleVisibilty()
            If bhasfocus = True Then
                Me.Focus()
            End If
        End If
    End Sub

    Private Sub tsbDataSlicing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbDataSlicing.Click
        ' Opens, reopens or hides the data-slicing window. A new window receives the session in
        ' its constructor, while a hidden existing one is shown and then given the current
        ' m_oSession, so a reused window works on the present session.
        Dim bhasfocus As Boolean
        bhasfocus = Me.Focused
        If m_ofrmDataSlicing Is Nothing OrElse m_ofrmDataSlicing.IsDisposed Then
            m_ofrmDataSlicing = New frmDataSlicing(m_oSession)
            m_ofrmDataSlicing.Show()
        Else
            If m_ofrmDataSlicing.Visible = False Then
                m_ofrmDataSlicing.Show()
                m_ofrmDataSlicing.SetSession(m_oSession)
            Else
                m_ofrmDataSlicing.Hide()
            End If
        End If
        If bhasfocus = True Then
            Me.Focus()
        End If
    End Sub

    Private Sub tsbExpandCollapse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbExpandCollapse.Click
        ExpandCollapse()

    End Sub

    Public Sub ExpandCollapse()
        ' Expanded width is the sum of the three panels; collapsed width drops the centre panel
        ' and keeps room for the expand button plus 5 pixels. For panels of 20, 300 and 40 and a
        ' 24-pixel button, the bar is 360 wide expanded and 89 collapsed.
        If _DisplayState = eDisplayState.Collapsed Then
            _DisplayState = eDisplayState.Expanded
            tsbExpandCollapse.Image = My.Resources.Collapse
            tsbExpandCollapse.ToolTipText = My.Resources.Localization.MinimizeShowbar
            pnlDivider1.Visible = True
            Me.Width = pnlLeft.Width + pnlCenter.Width + pnlRight.Width
        ElseIf _DisplayState = eDisplayState.Expanded Then
            _DisplayState = eDisplayState.Collapsed
            tsbExpandCollapse.Image = My.Resources.Expand
            tsbExpandCollapse.ToolTipText = My.Resources.Localization.MaximizeShowbar
            pnlDivider1.Visible = False
            Me.Width = pnlLeft.Width + pnlRight.Width + tsbExpandCollapse.Width + 5
        End If
    End Sub


    Private Sub tsbInsertSlideOnFly_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tsbMessageWindow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbMessageWindow.Click
        Dim bhasfocus As Boolean
        bhasfocus = Me.Focused
        ToggleMessagingWindow()
        If bhasfocus = True Then
            Me.Focus()
        End If
    End Sub

    Private Sub tsbParticipantMonitor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbParticipantMonitor.Click
        ' Acts as a toggle: a live monitor is closed, otherwise a new one is created and shown; a
        ' closed monitor is never reused.
        Dim bhasfocus As Boolean
        bhasfocus = Me.Focused
        If m_frmPMonitor IsNot Nothing AndAlso m_frmPMonitor.IsDisposed = False Then
            m_frmPMonitor.Close()
        Else
            m_frmPMonitor = New frmParticipantMonitor()
            m_frmPMonitor.Show()
        End If
        If bhasfocus = True Then
            Me.Focus()
        End If
    End Sub

    Private Sub tsbRepoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRepoll.Click
        ' Disables the repoll, toggle and chart buttons until UpdateStatus sets them again, hides
        ' the data slicing bar and clears DisplayedQuestion before REPOLL is sent.
        tsbRepoll.Enabled = False
        tsbToggleResponse.Enabled = False
        tsbShowChart.Enabled = False
        frmDataSlicingBar.HideForm()
        ControlModule.DisplayedQuestion = Nothing
        SendPresenterCommand("REPOLL")
    End Sub

    Private Sub tsbResponseGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbResponseGrid.Click
        ToggleGrids()
    End Sub

    Private Sub tsbShowChart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbShowChart.Click
        ' Paged results are reloaded from the question and reset to page 0 before the original
        ' chart values are requested.
        frmDataSlicingBar.HideForm()
        If pagedQuestion IsNot Nothing Then
            SetPagedResults(pagedQuestion, pagedQuestion.GetResults(), 0)
        End If
        ControlModule.SendPresenterCommand("SHOWORIGINALCHARTVALUE")
    End Sub

    Private Sub tsbToggleResponse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbToggleResponse.Click
        ControlModule.SendPresenterCommand("TOGGLECHARTVALUE")
    End Sub


    Private Sub tsbResponseDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbResponseDisplay.Click
        ToggleResponseDisplay()
    End Sub


    Private Sub pnlLeft_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlLeft.MouseDown
        ' Stores the cursor's offset from the form's corner, so the form keeps the same grab point
        ' while it moves.
        drag = True
        mousex = System.Windows.Forms.Cursor.Position.X - Me.Left
        mousey = System.Windows.Forms.Cursor.Position.Y - Me.Top
    End Sub

    Private Sub pnlLeft_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlLeft.MouseMove
        ' Moves the form with the cursor, then checks each screen for a corner zone 80 pixels
        ' deep. A form whose right edge lies within the last 80 pixels of a screen, or whose left
        ' edge lies within the first 80, snaps to the top or bottom corner when its top is within
        ' 80 pixels of that edge; otherwise the next screen is tried. If no screen matches, the
        ' dock is reset to None so a later drag can snap again.
        If drag Then
            Dim objScreen As System.Windows.Forms.Screen

            For Each objScreen In System.Windows.Forms.Screen.AllScreens()
                Me.Top = Cursor.Position.Y - mousey
                Me.Left = Cursor.Position.X - mousex

                ' On a 1920 by 1080 screen at 0,0 with a 300-wide bar, Left 1580 and Top 30 give a
                ' right edge of 1880, which lies inside 1840 to 1920, and Top is below 80, so the
                ' bar snaps to TopRight at Left 1620, Top 0.
                If Me.Left + Me.Width > objScreen.Bounds.Left + objScreen.Bounds.Width - 80 AndAlso Me.Left + Me.Width <= objScreen.Bounds.Left + objScreen.Bounds.Width Then
                    If Me.Top < objScreen.Bounds.Top + 80 Then
                        DockShowbar(objScreen, eShowbarDock.TopRight)
                    ElseIf Me.Top > objScreen.Bounds.Top + objScreen.Bounds.Height - 80 Then
                        DockShowbar(objScreen, eShowbarDock.BottomRight)
                    Else
                        Continue For
                    End If

                    ' Exit Sub skips the reset below, so the dock set by DockShowbar, or kept from
                    ' an earlier snap, stays in place.
                    Exit Sub
                ElseIf Me.Left < objScreen.Bounds.Left + 80 AndAlso Me.Left >= objScreen.Bounds.Left Then

                    If Me.Top < objScreen.Bounds.Top + 80 Then
                        DockShowbar(objScreen, eShowbarDock.TopLeft)
                    ElseIf Me.Top > objScreen.Bounds.Top + objScreen.Bounds.Height - 80 Then
                        DockShowbar(objScreen, eShowbarDock.BottomLeft)
                    Else
                        Continue For
                    End If

                    Exit Sub
                End If
            Next

            _ShowbarDock = eShowbarDock.None

        End If
    End Sub

    Private Sub pnlLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlLeft.MouseUp
        drag = False

    End Sub

    Private Sub DockShowbar(ByRef oScreen As System.Windows.Forms.Screen, ByVal ShowbarDock As eShowbarDock, Optional ByVal bSavePosition As Boolean = True)

        ' Places the form flush with the chosen corner of oScreen's bounds, but only when it is
        ' not already docked, so repeated calls inside a zone keep the first snap. Docking also
        ' ends the drag, so the bar stays put until the next mouse down. By default the location
        ' is saved even when nothing moved.
        Select Case ShowbarDock
            Case eShowbarDock.TopLeft
                If _ShowbarDock = eShowbarDock.None Then
                    _ShowbarDock = eShowbarDock.TopLeft
                    Me.Left = oScreen.Bounds.Left
                    Me.Top = oScreen.Bounds.Top
                    drag = False
                End If
            Case eShowbarDock.BottomLeft
                If _ShowbarDock = eShowbarDock.None Then
                    _ShowbarDock = eShowbarDock.BottomLeft
                    Me.Left = oScreen.Bounds.Left
                    ' Bottom corners subtract the form height and right corners the form width, so
                    ' the form sits fully inside the screen bounds.
                    Me.Top = oScreen.Bounds.Top + oScreen.Bounds.Height - Me.Height
                    drag = False
                End If
            Case eShowbarDock.TopRight
                If _ShowbarDock = eShowbarDock.None Then
                    _ShowbarDock = eShowbarDock.TopRight
                    Me.Left = oScreen.Bounds.Left + oScreen.Bounds.Width - Me.Width
                    Me.Top = oScreen.Bounds.Top
                    drag = False
                End If
            Case eShowbarDock.BottomRight
                If _ShowbarDock = eShowbarDock.None Then
                    _ShowbarDock = eShowbarDock.BottomRight
                    Me.Left = oScreen.Bounds.Left + oScreen.Bounds.Width - Me.Width
                    Me.Top = oScreen.Bounds.Top + oScreen.Bounds.Height - Me.Height
                    drag = False
                End If
        End Select
        If bSavePosition Then
            SaveWindowInformation()
        End If
    End Sub

    Private Sub LoadWindowInformation()
        ' Reading and writing the location is delegated to g_oSettings, with this form passed in.
        g_oSettings.LoadFormLocation(Me)
    End Sub

    Private Sub SaveWindowInformation()
        g_oSettings.SaveFormLocation(Me)
    End Sub

    Private Sub mnuCustom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCustom.Click
        InsertCustomQuestion()
        Me.Focus()
    End Sub

    Private Sub mnu2Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu2Answers.Click
        ' Each insert menu item sends an InsertSlide request with a fixed slide id, then focuses
        ' PowerPoint and returns focus to the bar.
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""1"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnu3Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu3Answers.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""2"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnu4Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu4Answers.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""3"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnu5Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu5Answers.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""4"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnu6Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu6Answers.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""5"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnu7Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu7Answers.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""6"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnu8Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu8Answers.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""7"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnu9Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu9Answers.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""8"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnu10Answers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu10Answers.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""9"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnuFastestResponders_Click(sender As Object, e As EventArgs) Handles mnuFastestResponders.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""15"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnuNumericResponse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNumericResponse.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""11"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnuParticipantLeaderBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuParticipantLeaderBoard.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""16"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnuShortAnswer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShortAnswer.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""10"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnuTeamLeaderBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTeamLeaderBoard.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""17"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub

    Private Sub mnuTeamMVPBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTeamMVPBoard.Click
        SendPresenterWareRequest("InsertSlide", "<insertslide id=""18"" />")
        FocusPowerPoint()
        Me.Focus()
    End Sub


    Private Sub InsertCustomQuestion()
        ' Shows the custom question dialog modally over m_ofrmMain. On OK with both a title and a
        ' body, it sends an InsertSlide request built as XML and waits for the reply with a
        ' timeout of 30000; PowerPoint is focused afterwards whatever the result.
        Dim oMsg As Turning.TTNamedPipe.TTMessage
        Dim sXML As String = ""
        Dim sBody() As String
        Dim iCounter As Integer

        ' Any earlier dialog that is still open is closed, and a fresh one is created on each
        ' call.
        If (m_frmCustom IsNot Nothing) AndAlso (m_frmCustom.IsDisposed = False) Then
            m_frmCustom.Close()
        End If
        m_frmCustom = New CYVIRO.frmCustomQuestion(False, m_oSession.IsAnonymous)
        m_frmCustom.btnStartPolling.Text = My.Resources.Localization.Insert
        m_frmCustom.ShowDialog(m_ofrmMain)

        If m_frmCustom.DialogResult = Windows.Forms.DialogResult.OK Then
            If m_frmCustom.Title <> "" AndAlso m_frmCustom.Body <> "" Then
                oMsg = g_oPipeServer.CreateMessage(Turning.TTNamedPipe.Messages.ServerMessages.SendPresenterWareRequest, 0)
                oMsg.Value("Command") = "InsertSlide"
                sXML = "<insertslide><slide type=""1"""

                ' The anonymous attribute is written only when the dialog's Anonymous flag is set;
                ' otherwise the slide tag closes straight after type.
                If m_frmCustom.Anonymous = True Then
                    sXML = sXML & " anonymous=""True"">"
                Else
                    sXML = sXML & ">"
                End If
                ' SecurityElement.Escape replaces XML special characters such as < and & in the
                ' title and in each answer, so user text cannot break the message structure.
                sXML = sXML & "<title>" & System.Security.SecurityElement.Escape(m_frmCustom.Title) & "</title>"


                ' Each line of the body becomes one answer, blank lines included: a title Q and a
                ' body of A, CrLf, B produce <insertslide><slide
                ' type="1"><title>Q</title><answers><answer>A</answer><answer>B</answer></answers></slide></insertslide>.
                sBody = Split(m_frmCustom.Body, vbCrLf)

                If sBody.Length > 0 Then
                    sXML = sXML & "<answers>"
                    For iCounter = 0 To sBody.Length - 1
                        sXML = sXML & "<answer>" & System.Security.SecurityElement.Escape(sBody(iCounter)) & "</answer>"
                    Next
                    sXML = sXML & "</answers>"

                End If
                sXML = sXML & "</slide>"

                sXML = sXML & "</insertslide>"
                oMsg.Value("Data") = sXML
                g_oPipeServer.WaitForResponse(oMsg, 30000)

            End If
        End If
        FocusPowerPoint()

    End Sub

    Private Sub frmShowbar_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Hiding the bar also hides the data slicing bar and any live data-slicing window, so they
        ' do not stay on screen alone.
        If Me.Visible = False Then
            frmDataSlicingBar.HideForm()
            If m_ofrmDataSlicing IsNot Nothing AndAlso m_ofrmDataSlicing.IsDisposed = False Then
                m_ofrmDataSlicing.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting CanShow alone does not change visibility; it takes effect the next time TryShow is
    ''' set.
    ''' </summary>
    Public Property CanShow As Boolean
        Get
            Return _CanShow
        End Get
        Set(value As Boolean)
            If value <> _CanShow Then _CanShow = value
        End Set
    End Property

    Public Property TryShow As Boolean
        Get
            Return _TryShow
        End Get
        Set(value As Boolean)
            If value <> _TryShow Then _TryShow = value
            ' Every set recomputes visibility as CanShow And TryShow: with CanShow False, TryShow
            ' True keeps the bar hidden, and setting TryShow False always hides it.
            Me.Visible = _CanShow And _TryShow
        End Set
    End Property

    Private Sub tmrTopMost_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTopMost.Tick
        ' Each tick raises the bar again when it is visible and focusable; the seat limit is
        ' rechecked only after the response count has changed.
        If Me.Visible AndAlso CanFocus Then WindowsAPI.BringtoTop(Me)
        If responseCountChanged Then
            responseCountChanged = False
            ' A count of zero hides the warning without consulting the question.
            If CInt(lblResponses.Text) = 0 Then
                pnlSeatWarning.Visible = False
            Else
                If m_oSession.CurrentQuestion IsNot Nothing Then
                    ' A positive exceededBy shows the warning and raises the recorded
                    ' exceeded_seat_count to the largest excess seen; with no current question,
                    ' the warning is left unchanged.
                    Dim exceededBy = m_oSession.CurrentQuestion.ExceedsSeatCount(False)
                    If exceededBy > 0 Then
                        If Turning.Repository.Analytics.PollingSession.exceeded_seat_count < exceededBy Then
                            Turning.Repository.Analytics.PollingSession.exceeded_seat_count = exceededBy
                        End If
                        ' seatWarningStart is reset only when the warning first appears, so its
                        ' flashing phase keeps running while the warning stays visible.
                        If pnlSeatWarning.Visible = False Then
                            seatWarningStart = Now
                        End If
                        pnlSeatWarning.Visible = True
                    Else
                        pnlSeatWarning.Visible = False
                    End If
                End If
            End If
        End If
        If pnlSeatWarning.Visible = True Then
            ' Milliseconds is the sub-second part of the elapsed time, so the icon shows in the
            ' first half of every second and is blank in the second half: at 2.3 seconds it shows,
            ' and at 2.7 it is cleared.
            If (Now - seatWarningStart).Milliseconds < 500 Then
                pnlSeatWarning.BackgroundImage = My.Resources.rosterfull_icon_16px
            Else
                pnlSeatWarning.BackgroundImage = Nothing
            End If
        End If
    End Sub

    Private Sub lblResponses_TextChanged(sender As Object, e As EventArgs) Handles lblResponses.TextChanged
        responseCountChanged = True
    End Sub

    Private Sub btnPreviousPage_Click(sender As Object, e As EventArgs) Handles btnPreviousPage.Click
        ' Steps back with wrap-around: with 3 pages, page 0 goes to page 2.
        currentPage -= 1
        If currentPage < 0 Then currentPage = pageCount - 1
        ChangePage()
    End Sub

    Private Sub ChangePage()
        Dim msg As Turning.TTNamedPipe.TTMessage

        ' Sends the zero-based currentPage as a PresentationPage message and shows it one-based,
        ' so page 0 of 3 reads as 1 of 3.
        msg = g_oPipeServer.CreateMessage(Turning.TTNamedPipe.Messages.ServerMessages.PresentationPage, 0)
        msg.Value("page") = CStr(currentPage)
        g_oPipeServer.SendMessage(msg)
        lblPage.Text = DisplayString(My.Resources.Localization.XofY, CStr(currentPage + 1), CStr(pageCount))
    End Sub

    Private Sub btnNextPage_Click(sender As Object, e As EventArgs) Handles btnNextPage.Click
        ' Steps forward with wrap-around: with 3 pages, (2 + 1) Mod 3 returns to page 0.
        currentPage = (currentPage + 1) Mod pageCount
        ChangePage()
    End Sub
    Friend Sub ClearPaging()
        ' Hides the paging panel and shrinks the form to just below the panel's top. It leaves
        ' pagedQuestion, pageCount and currentPage alone, so callers clear pagedQuestion
        ' themselves when paging should end.
        pnlResultPaging.Visible = False
        Me.Height = Me.pnlResultPaging.Top + 2
    End Sub

End Class
