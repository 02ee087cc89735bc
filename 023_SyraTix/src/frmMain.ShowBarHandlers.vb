' Runs the main show bar window: its menus, buttons, custom drawing and dragging, and it keeps the
' question, anonymity, countdown and response-grid controls in step with the current session and
' polling state. Menu and button handlers mostly flip a Selected or Checked flag and then call a
' toggle routine (ToggleCountdown, ToggleResponseGrid, ToggleLoginInfo) that creates, shows or
' hides the matching window and makes the flag match what actually happened. Polling starts from
' the custom and multiple response question dialogs through ResponseDevices, and the presentation,
' countdown and grid are updated only when IsPolling is then true. Shared fields such as
' m_oSession, m_oTest, m_oGrid and m_ofrmCountdown are read across these handlers.
' CloseQuestionList clears the loaded test before recomputing the anonymous menu and blanking the
' question.
#Region "Imports"

Option Strict On
Option Explicit On

Imports System
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports TTResponseGrids
Imports Lorvonia.TTResponseSources
Imports System.Threading
Imports System.Xml.XPath
Imports System.Management
Imports CYVIRO.Util
Imports Turning.Repository
Imports System.Web.Services.Protocols
Imports System.IO
Imports System.ComponentModel
Imports System.Web
Imports System.Runtime.InteropServices
Imports Ionic.Zip
Imports System.Web.Services

#End Region

Partial Public Class frmMain
    Inherits CYVIRO.PillBoxForm

#Region "private member varibles"

    ''' <summary>
    ''' Declared WithEvents so a handler can be bound to its events with a Handles clause.
    ''' </summary>
    Private WithEvents oUnsavedDataTimer As System.Windows.Forms.Timer

#End Region

#Region "Acquire/End test and TTQuestionList Event Handlers"

    ''' <summary>
    ''' Acts as a toggle: the menu's Checked flag is the only record here of whether the question
    ''' info window is showing, so it is flipped together with showing or hiding that window to keep
    ''' the two in step.
    ''' </summary>
    Private Sub mnuViewQuestionList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewQuestionList.Click
        ' Requirement 1.x.1.6
        ' Requirement 1.x.1.6.1.1

        If mnuViewQuestionList.Checked = False Then
            mnuViewQuestionList.Checked = True
            TTQuestionInfo.QuestionInfo.ShowQuestionInfo()
        Else
            mnuViewQuestionList.Checked = False
            TTQuestionInfo.QuestionInfo.HideQuestionInfo()
        End If

        ' END Requirement 1.x.1.6.1.1
        ' END Requirement 1.x.1.6
    End Sub

    Private Sub mnuCloseQuestionList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCloseQuestionList.Click
        ' Requirement 1.x.1.7
        ' Requirement 1.x.1.7.1.x
        CloseQuestionList()
        ' END Requirement 1.x.1.7.1.x
        ' END Requirement 1.x.1.7
    End Sub

    ''' <summary>
    ''' Closes the question info window from its own close button; unchecking the menu keeps
    ''' mnuViewQuestionList_Click toggling correctly on the next click. It has no Handles clause, so
    ''' it runs only if wired with AddHandler.
    ''' </summary>
    Private Sub btnCloseQList_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Requirement 1.x.1.6
        ' Requirement 1.x.1.6.1.1

        mnuViewQuestionList.Checked = False
        TTQuestionInfo.QuestionInfo.HideQuestionInfo()

        ' END Requirement 1.x.1.6.1.1
        ' END Requirement 1.x.1.6
    End Sub

    ''' <summary>
    ''' Clearing m_oTest first matters because SetAnonymousState, called near the end, checks
    ''' m_oTest to decide whether the anonymous menu is tied to a read-only test; with it Nothing
    ''' that branch is skipped.
    ''' </summary>
    Private Sub CloseQuestionList()
        ' Requirement 1.x.1.7
        ' Requirement 1.x.1.7.1.x

        ' This resets all menus to its original state. It should be called only 
        '    when a new Question List is to be loaded.

        m_oTest = Nothing
        mnuViewQuestionList.Checked = False
        mnuViewQuestionList.Enabled = False
        mnuCloseQuestionList.Enabled = False
        ' The list label falls back to the localized list prefix followed by the localized none
        ' text.
        mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon & " " & My.Resources.Localization.None
        TTQuestionInfo.QuestionInfo.HideQuestionInfo()
        ' The presentation form is closed only when one is held; the field itself is not cleared
        ' here.
        If m_ofrmPresentation IsNot Nothing Then
            m_ofrmPresentation.Close()
        End If
        ' Order matters: the anonymous menu state is recomputed after m_oTest is cleared, and only
        ' then is the blank question shown.
        SetAnonymousState()
        SetBlankQuestion()

        ' END Requirement 1.x.1.7.1.x
        ' END Requirement 1.x.1.7
    End Sub

#End Region

#Region "Menu Event Handlers"


    ''' <summary>
    ''' Turning AutoSize off and adding one pixel of height happens only on the first opening, since
    ''' AutoSize stays False afterwards.
    ''' </summary>
    Private Sub mnuMain_Opened(ByVal sender As Object, ByVal e As System.EventArgs)
        If mnuMain.AutoSize Then
            mnuMain.AutoSize = False
            mnuMain.Height = mnuMain.Height + 1
        End If

        ' Reset and save items need a session with at least one question and no poll in progress;
        ' a session with 3 questions while polling leaves all three items disabled, and a session
        ' of Nothing short-circuits before QuestionCount is read.
        Dim bHasQuestions As Boolean = Not IsNothing(m_oSession) AndAlso m_oSession.QuestionCount > 0
        mnuResetSession.Enabled = bHasQuestions AndAlso Not ResponseDevices.IsPolling
        mnuSaveSession.Enabled = bHasQuestions AndAlso Not ResponseDevices.IsPolling
        mnuSaveAsNewSession.Enabled = bHasQuestions AndAlso Not ResponseDevices.IsPolling
    End Sub

    ''' <summary>
    ''' Cancels opening whenever the form cannot take focus, such as when it is disabled or hidden,
    ''' so the menu never opens over a window that cannot accept input.
    ''' </summary>
    Private Sub mnuMain_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Requirement 4.2.201.x
        If Me.CanFocus = False Then
            e.Cancel = True
        End If
        ' END Requirement 4.2.201.x
    End Sub

    ''' <summary>
    ''' DoEvents processes pending window messages in the middle of painting, so other queued events
    ''' can run re-entrantly at this point.
    ''' </summary>
    Private Sub mnuMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' If the form has n Keyboard.DoubleClick events it doesn't fire mnuMain_Paint correctly
        ' for every open up the TP menu.
        Application.DoEvents()

    End Sub

#End Region

#Region "TTStyle Form events"

    ''' <summary>
    ''' Chooses the poll group box border for contrast: white on backgrounds the style helper judges
    ''' dark, black otherwise.
    ''' </summary>
    Private Sub backgroundChanged(ByVal newColor As System.Drawing.Color) Handles tpStyle.BackColorChanged
        If CYVIRO.TTStyle.IsDarkBackground(newColor) Then
            gbPoll.BorderColor = Color.White
        Else
            gbPoll.BorderColor = Color.Black
        End If
    End Sub

    Private Sub handleStyleChanged() Handles tpStyle.StyleChanged
        ' The style stores the gradient flag as a number; any non-zero value turns the gloss
        ' gradient on, so 0 is the only off value.
        DrawGlossGradient = (tpStyle.ShowbarDrawGradient <> 0)
        CornerRadius = tpStyle.ShowbarCornerRadius

        Invalidate() 'redraw
    End Sub
#End Region

#Region "Create/Edit/Save TTQuestions"

    ''' <summary>
    ''' The dialog is built before polling availability is checked, so the early exit must dispose
    ''' it; the first constructor argument mirrors the anonymous menu's check and the second the
    ''' session's anonymity.
    ''' </summary>
    Private Sub mnuCustomQuestion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ofrmCustom As CYVIRO.frmCustomQuestion
        If mnuAnonymousQuestion.Checked Then
            ofrmCustom = New CYVIRO.frmCustomQuestion(True, m_oSession.IsAnonymous)
        Else
            ofrmCustom = New CYVIRO.frmCustomQuestion(False, m_oSession.IsAnonymous)
        End If
        If ResponseDevices.PollingAvailable = False Then
            DisplayWarning(My.Resources.Localization.NoResponseSourceWarning, MessageBoxButtons.OK, "DraleZa")
            ofrmCustom.Dispose()
            Exit Sub
        End If
        If ofrmCustom.ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
            ' Both title and body must be non-empty for a poll to start; the non-short-circuit And
            ' evaluates both comparisons.
            If ofrmCustom.Title <> "" And ofrmCustom.Body <> "" Then
                m_bShowPresentation = True
                ' Clearing the anonymous menu check when the dialog comes back non-anonymous keeps
                ' that choice from carrying into the next question.
                If ofrmCustom.Anonymous = False Then
                    mnuAnonymousQuestion.Checked = False
                End If

                ' Each line of the body becomes one answer choice: a body of Red, Blue and Green
                ' on separate lines yields three answers.
                ResponseDevices.PollMultiChoiceQuestion( _
                                                        ofrmCustom.Title, _
                                                        Split(ofrmCustom.Body, vbCrLf))
                ' The rest runs only if the poll actually started; if IsPolling stays false after
                ' the call, nothing else in the window changes.
                If ResponseDevices.IsPolling Then
                    If ofrmCustom.Anonymous Then
                        m_oSession.CurrentQuestion.Anonymous = True
                        ' The question is flagged anonymous first; MakeAnonymous then, if the menu
                        ' is enabled, checks and locks the menu and shows the anonymous overlay
                        ' because polling is active.
                        MakeAnonymous()
                    End If
                    frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)
                    ' Passing False flips the timer button: if it was unselected a countdown form
                    ' is created for the new question, but if a countdown was already showing it
                    ' is closed instead.
                    If g_oSettings.CountdownTimer Then
                        ToggleCountdown(False)
                    End If
                    m_oGrid.LoadParticipants(m_oSession.ParticipantList)
                    ' The grid button stays disabled while either the window-level anonymous flag
                    ' or the current question is anonymous.
                    btnResponseGrid.Enabled = (m_Anonymous = False) AndAlso Not m_oSession.CurrentQuestion.Anonymous

                End If
            End If
        End If
        ' Disposed on the cancel path and the polling path alike once the dialog is done.
        ofrmCustom.Dispose()
        ofrmCustom = Nothing

    End Sub

    ''' <summary>
    ''' Shows the session's current question rather than the oQuestion argument, after enabling the
    ''' presentation button.
    ''' </summary>
    Public Sub DisplayQuestion(ByVal oQuestion As Lorvonia.TTSessionLibrary.TTQuestion)

        btnPresentation.Enabled = True
        frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)

    End Sub

#End Region

#Region "Resize/Move TTForm Event Handlers"

    Private Sub frmMain_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        'bring focus back to TPAW (after moving window [S-A-d] or changing tpStyle create new window)

        Me.Focus()
    End Sub


#End Region

#Region "Drag/Move/Close TTForm Code"

    ''' <summary>
    ''' Hit area for dragging: a strip 26 pixels tall from the left edge to 3 pixels short of the
    ''' minimize button, so with btnMinimize.Left at 300 the strip is 297 wide. A new Region is
    ''' returned on each read, so the caller owns and must dispose it.
    ''' </summary>
    Private ReadOnly Property TitleBar() As Region
        Get
            Dim oRect As Rectangle
            oRect = New Rectangle(0, 0, btnMinimize.Left - 3, 26)
            Return New Region(oRect)
        End Get
    End Property

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnMinimize_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub

    Private Sub MainForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim bInTitleBar As Boolean
        ' Using disposes the region right after the hit test, since TitleBar builds a fresh one
        ' each time.
        Using oTitleBar As Region = TitleBar
            bInTitleBar = oTitleBar.IsVisible(e.X, e.Y)
        End Using
        ' Drag mode is set only for a left-button press inside the title strip and is cleared on
        ' any other press.
        FormDrag = (e.Button = Windows.Forms.MouseButtons.Left AndAlso bInTitleBar)

        'The code below puts the forms non-client area into a dragging mode which allows the user
        'to plant the mouse cursor anywhere on the form and drag it while the left mouse button 
        'is down.

        If FormDrag Then
            ' Releasing mouse capture first lets the system take over; the synthesized non-client
            ' left-button-down on the caption then makes Windows move the window as if its real
            ' title bar were grabbed.
            Me.Capture = False
            Dim m As Message = Message.Create(Me.Handle, WM_NCLBUTTONDOWN, New IntPtr(HTCAPTION), IntPtr.Zero)
            Me.WndProc(m)
        End If

        ' A Shift+Alt press in the title strip switches the style between flat and not flat; all
        ' three conditions must be true.
        If bInTitleBar AndAlso My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.AltKeyDown Then
            tpStyle.FlatStyle = Not tpStyle.FlatStyle
        End If

        Invalidate()
    End Sub

    ''' <summary>
    ''' Ends drag mode on release and repaints so the drag state is no longer drawn.
    ''' </summary>
    Private Sub MainForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        FormDrag = False
        Invalidate()
    End Sub

    ''' <summary>
    ''' Reads the current user's double-click speed from the registry as text and converts it with
    ''' CDbl, so the result is in the units stored there, milliseconds by Windows convention.
    ''' </summary>
    Private Function GetMouseDoubleClickSpeed() As Double
        Dim oRegKey As RegistryKey
        Dim strVal As String
        oRegKey = Registry.CurrentUser.OpenSubKey("Control Panel\\Mouse", False)
        strVal = CStr(oRegKey.GetValue("DoubleClickSpeed"))
        oRegKey.Close()
        Return CDbl(strVal)
    End Function

    ''' <summary>
    ''' When TopMost and CanFocus disagree, TopMost is made to follow CanFocus and copied to the
    ''' login info window so both stay on top together. If this form can no longer take focus, focus
    ''' goes to the first open form that can, scanning Application.OpenForms in order and stopping
    ''' at the first match.
    ''' </summary>
    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs)
        'bring focus back to TPAW if its window is active window
        'restored from being accidently grayed out by no-focus screen saver
        If TopMost <> CanFocus Then
            TopMost = CanFocus
            SoldaLin.LoginInfo.TopMost = TopMost
            If Not CanFocus Then
                Dim iX As Int32
                For iX = 0 To Application.OpenForms.Count - 1
                    If CType(Application.OpenForms.Item(iX), Form).CanFocus Then
                        CType(Application.OpenForms.Item(iX), Form).Focus()
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub
#End Region

#Region "Change/Create TPAW Registration"

    'Check if the Participants list contains data in the first, last, and user info
    Public Function ValidRegistrationParticipants(ByVal oPartList As Lorvonia.TTSessionLibrary.TTParticipantList) As Boolean
        ' Returns True as soon as any participant has at least one of first name, last name or
        ' user info non-empty; Nothing or an empty list gives False. One participant with only a
        ' last name is enough for True.
        If Not oPartList Is Nothing Then
            If oPartList.Count > 0 Then
                Dim i As Integer
                For i = 0 To oPartList.Count - 1
                    ' Nothing and the empty string count alike as blank for each field, and Or
                    ' evaluates all three tests.
                    If Not (oPartList.Participants(i).FirstName Is Nothing OrElse oPartList.Participants(i).FirstName = "") Or _
                       Not (oPartList.Participants(i).LastName Is Nothing OrElse oPartList.Participants(i).LastName = "") Or _
                       Not (oPartList.Participants(i).Userinfo Is Nothing OrElse oPartList.Participants(i).Userinfo = "") Then
                        Return True
                    End If
                Next
            End If
        End If
        Return False
    End Function

    Private Sub mnuRegistrationTool_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ofrmReg As TTUserControls.frmRegistration
        ' The registration dialog works on the session's participant list and the active response
        ' source; it is made the polling object while open, and the polling object is set back to
        ' Nothing after the modal dialog closes.
        ofrmReg = New TTUserControls.frmRegistration(m_oSession.ParticipantList, ResponseDevices.m_oResponseSource)

        ResponseDevices.SetPollingObject(ofrmReg)

        ' The dialog is owned by m_ofrmMain only when that reference exists and is not disposed;
        ' otherwise it is shown without an owner.
        If Not m_ofrmMain Is Nothing Then
            If Not m_ofrmMain.IsDisposed Then
                ofrmReg.ShowDialog(m_ofrmMain)
            Else
                ofrmReg.ShowDialog()
            End If
        Else
            ofrmReg.ShowDialog()
        End If

        ResponseDevices.SetPollingObject(Nothing)
    End Sub

#End Region

#Region "Anonymous - Set/Make"
    Private Sub mnuAnonymousQuestion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MakeAnonymous()
    End Sub

    ''' <summary>
    ''' Decides whether the anonymous menu can be used. An anonymous session disables it. With a
    ''' read-only test loaded it is enabled only during a poll whose current question is neither
    ''' read-only nor already anonymous. Otherwise it is enabled, except while polling a question
    ''' that is already anonymous, where it is locked checked.
    ''' </summary>
    Public Sub SetAnonymousState()
        If m_oSession.IsAnonymous Then
            mnuAnonymousQuestion.Enabled = False
            ' Requirement 5.2.2.x
        ElseIf m_oTest IsNot Nothing AndAlso m_oTest.IsReadOnly Then
            If ResponseDevices.IsPolling = False Then
                mnuAnonymousQuestion.Enabled = False
            ElseIf _isCurrentQuestionReadOnly = False AndAlso m_oSession.CurrentQuestion.Anonymous = False Then
                mnuAnonymousQuestion.Enabled = True
            Else
                mnuAnonymousQuestion.Enabled = False
            End If
            ' END Requirement 5.2.2.x
        Else
            If ResponseDevices.IsPolling Then
                ' An already anonymous question is shown checked and the menu is locked so it
                ' cannot be unchecked mid-poll.
                If m_oSession.CurrentQuestion.Anonymous Then
                    mnuAnonymousQuestion.Checked = True
                    mnuAnonymousQuestion.Enabled = False
                Else
                    mnuAnonymousQuestion.Enabled = True
                End If
            Else
                mnuAnonymousQuestion.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the menu is enabled. During a poll it commits: the menu is locked checked,
    ''' the anonymous overlay is shown and SetAnonymous(True) applies it. Outside a poll it only
    ''' flips the check, which mnuCustomQuestion_Click later reads to choose the dialog's anonymous
    ''' default.
    ''' </summary>
    Public Sub MakeAnonymous()
        If mnuAnonymousQuestion.Enabled = True Then
            If ResponseDevices.IsPolling Then
                mnuAnonymousQuestion.Checked = True
                mnuAnonymousQuestion.Enabled = False
                OverlayForm.ShowOverlay(My.Resources.Localization.plwiz_Anon)
                SetAnonymous(True) ' Requirement 3.59
            Else
                mnuAnonymousQuestion.Checked = Not mnuAnonymousQuestion.Checked
            End If
        End If
    End Sub
#End Region

#Region "Change TPAW ShowBar and Style  (Show SoldaLin, Make Countdown, Show Grid)"

#Region "SoldaLin"

    ''******************************************************************************
    '' Procedure:    ToggleLoginInfo
    '' Created:      9/27/06
    '' 
    '' Inputs:       MakeVisible Boolean
    '' Returns:      Nothing 
    ''
    '' Description:  Hides/Shows Connection Info form and Menu item highlighted
    ''******************************************************************************
    Public Sub ToggleLoginInfo(ByVal MakeVisible As Boolean)

        'Toggle the other items that are dependent on displaying SoldaLin
        'NOTE: the btnTimer_Click highlight personally
        If MakeVisible = True Then

            If Me.WindowState = FormWindowState.Minimized Then
                SyraTix.SoldaLin.LoginInfo.DisplayLoginInfo()
            End If

            ' The button highlight is set to match MakeVisible in both branches, so callers can
            ' pass the button's own Selected state, as btnConnInfo_Click does.
            Me.btnConnInfo.Selected = True

            'Add the Connection Info to the form or show it if it is already there
            SyraTix.SoldaLin.LoginInfo.DisplayLoginInfo()

        Else

            'remove the highlight
            Me.btnConnInfo.Selected = False

            'Hide the ConnectionInfo form

            SyraTix.SoldaLin.LoginInfo.HideLoginInfo()
        End If

        'Change Connection Info if displayed

        g_oSettings.DisplayConnectionInfo = MakeVisible

    End Sub
#End Region


#Region "Change Show / Hide Countdown"

    ''' <summary>
    ''' The If and Else both end with the timer button flipped; ToggleCountdown(True) then applies
    ''' that new state without flipping again.
    ''' </summary>
    Public Sub ChangeCountdownMenuCheck()
        If Me.btnTimer.Selected Then
            Me.btnTimer.Selected = Not Me.btnTimer.Selected
        Else
            Me.btnTimer.Selected = True
        End If
        ToggleCountdown(True)
    End Sub

    ''' <summary>
    ''' bDoNotToggle True means btnTimer.Selected already holds the wanted state and only the
    ''' countdown window must follow; False flips the button here first.
    ''' </summary>
    Public Sub ToggleCountdown(Optional ByVal bDoNotToggle As Boolean = False)

        If bDoNotToggle = False Then
            btnTimer.Selected = Not btnTimer.Selected
        End If

        ' A countdown form is created whenever the button is selected and none is held or the held
        ' one was disposed. It takes
        ' the current question's time only when that question has its timer on and a time above
        ' zero, else 0.
        If btnTimer.Selected AndAlso (m_ofrmCountdown Is Nothing OrElse m_ofrmCountdown.IsDisposed) Then
            ' A current question with its timer on and CountdownTime 30 gives frmCountdown(Me,
            ' 30); the same question with time 0, or no session at all, gives frmCountdown(Me, 0).
            If Not m_oSession Is Nothing AndAlso Not m_oSession.CurrentQuestion Is Nothing AndAlso m_oSession.CurrentQuestion.CountdownTimer AndAlso m_oSession.CurrentQuestion.CountdownTime > 0 Then
                m_ofrmCountdown = New frmCountdown(Me, m_oSession.CurrentQuestion.CountdownTime)
            Else
                m_ofrmCountdown = New frmCountdown(Me, 0)
            End If
            ' Any exception from Show is swallowed, and the created form stays held in
            ' m_ofrmCountdown.
            Try
                If btnTimer.Selected Then
                    m_ofrmCountdown.Show()
                End If
            Catch ex As Exception
            End Try

        ElseIf btnTimer.Selected = False AndAlso m_ofrmCountdown IsNot Nothing Then
            ' Closing and dropping the reference lets the next selection create a fresh form.
            m_ofrmCountdown.Close()
            m_ofrmCountdown = Nothing
        End If
        btnTimer.Selected = Not m_ofrmCountdown Is Nothing ' bubble for cases where countdown does not toggle

    End Sub
#End Region

#Region "Grid Form Management"

    ''' <summary>
    ''' bDoNotToggle True shows or hides to match the button's current Selected state; False inverts
    ''' that state first, so a selected button with bDoNotToggle False hides the grid.
    ''' </summary>
    Public Sub ToggleResponseGrid(Optional ByVal bDoNotToggle As Boolean = False)
        Dim bShow As Boolean = btnResponseGrid.Selected

        If bDoNotToggle = False Then
            bShow = Not bShow
        End If

        If bShow Then
            ShowResponseGrid()
        Else
            HideResponseGrid()
        End If

    End Sub

    ''' <summary>
    ''' Picks the question to show: the session's current question while polling, otherwise the test
    ''' question at the question info index minus one, unless the combo's last item is selected,
    ''' which leaves no question.
    ''' </summary>
    Private Sub ShowResponseGrid()
        Dim oQuestion As Lorvonia.TTSessionLibrary.TTQuestion = Nothing
        'POLLING
        If ResponseDevices.IsPolling Then
            oQuestion = m_oSession.CurrentQuestion
            'ELSE NOT POLLING
        Else
            If cmbQuestionList.SelectedIndex <> cmbQuestionList.Items.Count - 1 Then
                oQuestion = m_oTest.Question(TTQuestionInfo.QuestionInfo.Index - 1)
            End If
        End If
        ' With no question, or with the window-level flag or the question anonymous, the method
        ' exits without touching the button or the grid.
        If oQuestion Is Nothing Then
            Exit Sub
        End If
        If m_Anonymous Then
            Exit Sub
        End If
        If oQuestion.Anonymous Then
            Exit Sub
        End If
        btnResponseGrid.Selected = True

        m_oGrid.UpdateSettings()

        ' A per-question Default falls back to the global grid type, setting the cell text display
        ' only when that global type is not None; Detailed and SimpleColor force their type and
        ' apply the cell text; None forces no grid.
        If IsNothing(oQuestion) OrElse oQuestion.ResponseGrid = Lorvonia.TTSessionLibrary.TTQuestion.eResponseGrid.Default Then 'Per question not set use default
            If Not g_oSettings.TPAWResponseGridType = Lorvonia.TTSessionLibrary.TTQuestion.eResponseGrid.None Then
                m_oGrid.SetDisplayType(g_oSettings.TPAWCellText)
            End If
            m_oGrid.ResponseGridType = g_oSettings.TPAWResponseGridType
        ElseIf oQuestion.ResponseGrid = Lorvonia.TTSessionLibrary.TTQuestion.eResponseGrid.Detailed Then  'Filled in cells
            m_oGrid.ResponseGridType = Lorvonia.TTSessionLibrary.TTQuestion.eResponseGrid.Detailed

            m_oGrid.SetDisplayType(g_oSettings.TPAWCellText)
        ElseIf oQuestion.ResponseGrid = Lorvonia.TTSessionLibrary.TTQuestion.eResponseGrid.None Then 'Per question set to no response grid
            m_oGrid.ResponseGridType = Lorvonia.TTSessionLibrary.TTQuestion.eResponseGrid.None
        ElseIf oQuestion.ResponseGrid = Lorvonia.TTSessionLibrary.TTQuestion.eResponseGrid.SimpleColor Then 'Per question set to simple color fill
            m_oGrid.ResponseGridType = Lorvonia.TTSessionLibrary.TTQuestion.eResponseGrid.SimpleColor
            m_oGrid.SetDisplayType(g_oSettings.TPAWCellText)
        End If

        ' Records in the analytics session that the grid was used, before showing it.
        Turning.Repository.Analytics.PollingSession.usedResponseGrid = True
        ' Show and Visible are both set, so the grid reappears after HideResponseGrid as well as
        ' on its first showing.
        m_oGrid.Show()
        m_oGrid.Visible = True
    End Sub

    ''' <summary>
    ''' Unselects the button first, then hides the grid only when it exists and is not disposed;
    ''' hiding instead of closing lets ShowResponseGrid bring the same grid back.
    ''' </summary>
    Public Sub HideResponseGrid()
        btnResponseGrid.Selected = False

        If Not IsNothing(m_oGrid) Then
            If m_oGrid.IsDisposed = False Then
                m_oGrid.Visible = False
            End If
        End If
    End Sub

#End Region

#End Region

#Region "Key Down Events"

    ''' <summary>
    ''' All key handling is delegated to m_oKeyStrokes.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Call m_oKeyStrokes.HandleKeyDown(e)
    End Sub

#End Region

#Region "Active Directory User Name"

    ''' <summary>
    ''' Calls the two-argument GetUserName overload with a buffer of 50 spaces and that length, then
    ''' keeps only the text before the first null character, so a buffer holding a name, a null and
    ''' trailing spaces yields just the name.
    ''' </summary>
    Public Function GetUserName() As String
        Dim count As Integer
        'Use 50 charactors as a default and if the users length is larger
        'then 50 then count will be updated to indicate the size and
        'GetUserName Api should be recalled.
        Dim strUser As New String(" "c, 50)
        Dim longLen As Integer = 50
        count = Me.GetUserName(strUser, longLen)
        Dim sUserName As String
        sUserName = strUser.Substring(0, strUser.IndexOf(Microsoft.VisualBasic.ChrW(0)))
        GetUserName = sUserName
    End Function

#End Region

#Region " ShowBar Button Clicks "

    ''' <summary>
    ''' True makes ToggleCountdown use the button's current Selected state as is rather than
    ''' flipping it.
    ''' </summary>
    Private Sub btnTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToggleCountdown(True)
    End Sub

    ''' <summary>
    ''' A disabled grid button is forced back to unselected instead of toggling the grid.
    ''' </summary>
    Private Sub btnResponseGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If btnResponseGrid.Enabled Then
            ToggleResponseGrid(True)
        Else
            btnResponseGrid.Selected = False
        End If
    End Sub

    ''' <summary>
    ''' Passes the button's own Selected state, so the login info window follows the highlight.
    ''' </summary>
    Private Sub btnConnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToggleLoginInfo(btnConnInfo.Selected)
    End Sub

    Private Sub btnMessaging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMessaging.Click
        ' The button's Selected state decides whether the messaging form is displayed or hidden.
        If btnMessaging.Selected Then
            SyraTix.MessagingForm.MessagingForm.Display()
        Else
            SyraTix.MessagingForm.MessagingForm.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Restores the messaging button's standard image once messages have been viewed.
    ''' </summary>
    Private Sub HandleMessagesViewed()
        btnMessaging.Image = My.Resources.showbar_messaging
    End Sub
#End Region

#Region "Insert Menu Button Clicks"
    ''' <summary>
    ''' Drops the poll menu directly below the insert button by anchoring it at the button's
    ''' bottom-left, then reactivates the tooltip.
    ''' </summary>
    Private Sub btnInsertMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mnuPoll.Show(btnInsertMenu, 0, btnInsertMenu.Height)
        ToolTip1.Active = True
    End Sub
#End Region

#Region "Change current question list number (click on cmbQuestionList)"

    ''' <summary>
    ''' The combo is zero-based and question numbers are one-based, so index 2 selects question 3;
    ''' the second argument is False while the combo is being filled by code.
    ''' </summary>
    Private Sub cmbQuestionList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        setQuestionNumber(cmbQuestionList.SelectedIndex + 1, Not bPopulatingQuestionListCombo)
    End Sub

#End Region

#Region "Paint/Draw on the actual Form"

    ''' <summary>
    ''' Paints the custom frame: an 18-pixel dark title strip, a vertical grey gradient for the
    ''' rest, and a one-pixel border around the body. Each brush, pen, font and format made here is
    ''' disposed after use.
    ''' </summary>
    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rect As Rectangle = ClientRectangle
        Dim trect As Rectangle = New Rectangle(rect.X, ClientRectangle.Y, ClientRectangle.Width, 18)
        Dim brect As Rectangle = New Rectangle(rect.X, ClientRectangle.Y + trect.Height, ClientRectangle.Width, ClientRectangle.Height - trect.Height)
        ' Width and height are reduced by one because DrawRectangle draws one pixel past its
        ' rectangle on the right and bottom.
        Dim border As Rectangle = New Rectangle(brect.X, brect.Y, brect.Width - 1, brect.Height - 1)

        'title
        Dim oTitleBrush As New SolidBrush(Color.FromArgb(67, 67, 67))
        e.Graphics.FillRectangle(oTitleBrush, trect)
        oTitleBrush.Dispose()

        'get length of title text
        Dim oBoldFont As New Font(Font, FontStyle.Bold)
        ' The title rectangle is narrowed in proportion to the text width so the centred title
        ' stays left of the minimize button: with a 400 wide form, btnMinimize.Left 300 and text
        ' 150 wide, the width becomes 400 - 100 * 0.5 = 350.
        Dim length As Integer = CInt(e.Graphics.MeasureString(FormTitle, oBoldFont).Width)
        'set width so as not to overlap minimize button
        trect.Width = CInt(trect.Width - (trect.Width - btnMinimize.Left) * (length / btnMinimize.Left))
        'center text on its new size
        Dim oTitleFormat As New StringFormat
        oTitleFormat.Alignment = StringAlignment.Center
        oTitleFormat.LineAlignment = StringAlignment.Center
        Dim oTextBrush As New SolidBrush(Color.FromArgb(190, 190, 190))
        e.Graphics.DrawString(FormTitle, oBoldFont, oTextBrush, trect, oTitleFormat)
        oTextBrush.Dispose()
        oBoldFont.Dispose()
        oTitleFormat.Dispose()

        'form background
        Dim oFormBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(brect.X, brect.Y), New Point(brect.X, brect.Y + brect.Height), Color.FromArgb(215, 217, 215), Color.FromArgb(180, 180, 180))
        ' The gradient runs from the top of the body to its bottom, lighter at the top and darker
        ' at the bottom.
        e.Graphics.FillRectangle(oFormBrush, brect)
        oFormBrush.Dispose()

        'form border
        Dim oBorderPen As New Pen(Color.FromArgb(136, 136, 136))
        e.Graphics.DrawRectangle(oBorderPen, border)
        oBorderPen.Dispose()
    End Sub

#End Region

#Region "Handle TTQuestion Form Response"

    ''' <summary>
    ''' Mirrors the response label's text into the count label whenever it changes.
    ''' </summary>
    Private Sub lblResponses_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblResponses.TextChanged
        lblResponseCount.Text = lblResponses.Text
    End Sub

#End Region

#Region "Open active Response Source"

    ''' <summary>
    ''' Opens the response source's form, passing whether FIPS mode is enabled.
    ''' </summary>
    Private Sub mnuResponseWare_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuResponseWare.Click
        g_oResponseSource.ShowResponseWareForm(Repository.FIPSEnabled)
    End Sub

#End Region

#Region "Create Multiple Response Questions"

    ''' <summary>
    ''' Follows the custom question flow: the dialog is created first and disposed on every path,
    ''' the poll starts through ResponseDevices, and the presentation, countdown and grid are
    ''' updated only if polling began. No anonymity handling is done here.
    ''' </summary>
    Private Sub mnuMultipleResponse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMultipleResponse.Click
        Dim ofrmMultipleResponse As New CYVIRO.frmMultipleResponseQuestion

        If ResponseDevices.PollingAvailable = False Then
            DisplayWarning(My.Resources.Localization.NoResponseSourceWarning, MessageBoxButtons.OK, "DraleZa")
            ofrmMultipleResponse.Dispose()
            Exit Sub
        End If
        If ofrmMultipleResponse.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            ' Passes the answer count, the response limit and whether duplicate answers are
            ' allowed, as entered in the dialog.
            ResponseDevices.PollMultipleReponseQuestion(ofrmMultipleResponse.NumberOfAnswers, _
                                    ofrmMultipleResponse.ResponseLimit, _
                                    ofrmMultipleResponse.AllowDuplicates)
            If ResponseDevices.IsPolling Then
                frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, False)
                If g_oSettings.CountdownTimer Then
                    ToggleCountdown(False)
                End If
                m_oGrid.LoadParticipants(m_oSession.ParticipantList)
                btnResponseGrid.Enabled = (m_Anonymous = False) AndAlso Not m_oSession.CurrentQuestion.Anonymous
            End If
        End If
        ofrmMultipleResponse.Dispose()


    End Sub


#End Region

#Region "Polling Status Text"

    ''' <summary>
    ''' Maps the current question type to a localized label; no session or no current question gives
    ''' an empty string, and a type outside the listed cases gives Nothing. Multiple choice is
    ''' refined: group assignment wins over true/false, which wins over plain multiple choice.
    ''' </summary>
    Private Function PollingTypeText() As String
        If m_oSession Is Nothing Then
            Return ""
        End If
        If m_oSession.CurrentQuestion Is Nothing Then
            Return ""
        End If

        Select Case m_oSession.CurrentQuestion.TPQuestionType
            Case eQuestionType.MultiChoice
                If m_oSession.CurrentQuestion.GroupAssignment Then
                    Return My.Resources.Localization.Demographic
                End If
                ' CType throws if a question typed MultiChoice is not a MultiChoiceQuestion
                ' object.
                Dim oMultiChoice As MultiChoiceQuestion = CType(m_oSession.CurrentQuestion, MultiChoiceQuestion)
                If oMultiChoice.TrueFalse Then
                    Return My.Resources.Localization.TrueFalse
                End If
                Return My.Resources.Localization.MultipleChoice
            Case eQuestionType.MultiResponse
                Return My.Resources.Localization.MultiResponse
            Case eQuestionType.ShortAnswer
                Return My.Resources.Localization.ShortAnswer
            Case eQuestionType.NumericResponse
                Return My.Resources.Localization.NumericResponse
            Case eQuestionType.Essay
                Return My.Resources.Localization.Essay
            Case eQuestionType.MomentToMoment
                Return My.Resources.Localization.M2M
            Case eQuestionType.Matching
                Return My.Resources.Localization.Matching
            Case eQuestionType.PriorityRanking
                Return My.Resources.Localization.PriorityRanking
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the tray icon balloon text from the session and shows it; nothing is shown when there
    ''' is no current question.
    ''' </summary>
    Private Sub SetBalloonText(ByVal bPollingOpen As Boolean)
        Dim strPollStatus As String = ""
        Dim strListName As String = ""
        Dim strResponses As String = ""
        Dim strFeedback As String = ""
        Dim strQuesType As String = ""

        ' The list name is the anonymous label, else the auto-list label, else the participant
        ' list's own name, in that order of precedence.
        If m_oSession.Anonymous Then
            strListName = My.Resources.Localization.plwiz_Anon
        ElseIf m_oSession.IsAutoList Then
            strListName = My.Resources.Localization.plwiz_Auto
        Else
            strListName = m_oSession.ParticipantList.Name
        End If

        If m_oSession.CurrentQuestion IsNot Nothing Then
            strResponses = m_oSession.CurrentQuestion.ResponseCount.ToString()
            strFeedback = CStr(m_oSession.UserSubmittedFeedbackCount)

            ' Text-entry types get their own name; other types are described by answer count, with
            ' the singular form for one or fewer, so 4 answers uses NumberAnswers with 4 and 1
            ' answer uses NumberAnswer.
            If m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.ShortAnswer Then
                strQuesType = My.Resources.Localization.ShortAnswer
            ElseIf m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.NumericResponse Then
                strQuesType = My.Resources.Localization.NumericResponse
            ElseIf m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.Essay Then
                strQuesType = My.Resources.Localization.Essay
            ElseIf m_oSession.CurrentQuestion.AnswerCount() > 1 Then
                strQuesType = Common.DisplayString(My.Resources.Localization.NumberAnswers, CStr(m_oSession.CurrentQuestion.AnswerCount()))
            Else
                strQuesType = Common.DisplayString(My.Resources.Localization.NumberAnswer, CStr(m_oSession.CurrentQuestion.AnswerCount()))
            End If

            ' While polling is open the balloon shows type, status and list only; once closed it
            ' adds the response and feedback counts.
            If bPollingOpen Then
                strPollStatus = My.Resources.Localization.PollingOpen_ShowbarCollapsed
                With nicoTPAW
                    .BalloonTipText = Common.DisplayString(My.Resources.Localization.QuesTypeColonParam, strQuesType) & vbCrLf & _
                                      Common.DisplayString(My.Resources.Localization.PollStatusColonParam, strPollStatus) & vbCrLf & _
                                      Common.DisplayString(My.Resources.Localization.ParticipantListColonParam, strListName)
                End With
            Else
                strPollStatus = My.Resources.Localization.PollingClosed_ShowbarCollapsed
                With nicoTPAW
                    .BalloonTipText = Common.DisplayString(My.Resources.Localization.QuesTypeColonParam, strQuesType) & vbCrLf & _
                                      Common.DisplayString(My.Resources.Localization.PollStatusColonParam, strPollStatus) & vbCrLf & _
                                      Common.DisplayString(My.Resources.Localization.ParticipantListColonParam, strListName) & vbCrLf & _
                                      Common.DisplayString(My.Resources.Localization.ResponsesColonParam, strResponses) & vbCrLf & _
                                      Common.DisplayString(My.Resources.Localization.FeedbackColonParam, strFeedback)
                End With
            End If
            ' The timeout argument is in milliseconds.
            nicoTPAW.ShowBalloonTip(5)
        End If
    End Sub

#End Region

End Class '  Public Partial Class frmMain
