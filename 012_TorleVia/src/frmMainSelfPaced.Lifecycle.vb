' Runs the startup, loading and shutdown of the self-paced main form. The constructor builds a
' session with product details, creates the progress queue and timers, localizes the captions and
' registers the form in ControlModule. The Load handler then replaces the session from a question
' list file when one is named, applies the auto, participant and anonymous options, records the
' existing device IDs and normalizes question settings. ShowPollMenu turns the poll menu's
' settings into either a test duration or an end time. FormClosing refuses to close while polling
' is open or unsaved data remains, and otherwise stops the form's timers and tears down the
' control module.
Imports System.IO
Imports TTResponseSources
Imports System.ComponentModel
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository

Partial Public Class frmMainSelfPaced
    Inherits Form

    Dim bResetSessionPrompt As Boolean = False

#Region "Variables and Etc"
    ''' <summary>
    ''' Declared WithEvents so Handles clauses can attach to its events; InitFormControls creates it
    ''' and starts it at 500 ms, and FormClosing stops it.
    ''' </summary>
    Private WithEvents oUpdateGridTimer As Timer

    Dim bLoginPollingOpen As Boolean = False
    'Used for programmatically opening the Login Polling menu.
    Private bPollButtonHover As Boolean = False
    Private bTimerButtonHover As Boolean = False

    ''' <summary>
    ''' This is used to map the participant list (PII) to the Grid control.
    ''' Since there is a separate DB with PII data. We need to map the grid to the DataTable used to display the data.
    ''' </summary>
    ''' <remarks></remarks>
    Dim oGridMap As New Dictionary(Of Integer, DataRow)
    Dim eSortOrder As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.None

    Dim ParticipantData As New DataTable

    Dim bInitializingParticipantGrid As Boolean = False

    'old process variables
    Dim bPauseTimerEnabled As Boolean = True
    Dim bStopPollingOnTimerEnd As Boolean = True
    Private bButtonHeldLong As Boolean = False
    ''' <summary>
    ''' Filled in frmMain_Load with the device ID of each participant present at load, after
    ''' LTrimZeros; Nothing or empty IDs are never added.
    ''' </summary>
    Private oPListExistingDeviceIDs As New List(Of String)
    Dim iLoggedIn As Integer = 0
    ''' <summary>
    ''' Holds only the latest factor passed to ScaleControl, not a running product: scaling by (2,2)
    ''' and then by (1.5,1.5) leaves (1.5,1.5). It stays (1,1) if the form is never scaled.
    ''' </summary>
    Private _scaleFactor As SizeF = New SizeF(1.0F, 1.0F)
    Dim iFeedbackCount As Integer = 0

#End Region

    ''' <summary>
    ''' InitializeComponent must come first because every later step touches designer controls. The
    ''' form registers itself as m_ofrmMain only after its controls are set up.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ControlModule.InitializeControlModule()

        ' Add any initialization after the InitializeComponent() call.

        'Need to create the turning session here so that the device manager has it.
        ControlModule.m_oSession = New TTSession(TTSessionType.Unknown)
        ' The type starts as Unknown in the constructor and is overwritten here. frmMain_Load sets
        ' the same three properties again when a question list file replaces this session object.
        ControlModule.m_oSession.SessionType = TTSessionType.TorleVia
        ControlModule.m_oSession.ProductName = ControlModule.AKNAME
        ' Read from the version resource of the running executable.
        ControlModule.m_oSession.ProductVersion = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).ProductVersion

        ControlModule.HasLoggedIn = False

        ' Created before the timer starts, so the queue already exists at the first 500 ms tick.
        oEventQueue = New Queue(Of AKProgress)
        oUpdateTimer = New Timer()
        oUpdateTimer.Interval = 500
        'Timer needs to be ticking whether it's visible or not so
        'that queued progress items can be processed properly
        oUpdateTimer.Start()


        ' Creates the timers and the participant queue that later steps and FormClosing rely on.
        ' UpdateTestInfo(Nothing) then shows the no-test state until Load provides a session.
        InitFormControls()
        SetFormText()
        UpdateTestInfo(Nothing)

        ControlModule.m_ofrmMain = Me

        'These images need to be static but translated, so in here they are.
        If ilComplete Is Nothing Then

            ' The order of adding sets each image's index: 0 blank, 1 submitted/completed, 2
            ' invalid, 3 ellipsis, 4 in testing.
            ilComplete = New ImageList()
            Dim oImage As Image = My.Resources.BlankTest
            ilComplete.Images.Add(oImage)
            oImage = My.Resources._1_submittedCompleted
            ilComplete.Images.Add(oImage)
            oImage = My.Resources.InvalidTest
            ilComplete.Images.Add(oImage)
            oImage = My.Resources._1_elipsis
            ilComplete.Images.Add(oImage)
            oImage = My.Resources._1_inTesting
            ilComplete.Images.Add(oImage)

        End If

        If ilInvalid Is Nothing Then

            ' Indexes follow the order of adding: 0 blank, 1 normal button, 2 hover button.
            ilInvalid = New ImageList()
            Dim oImage As Image = My.Resources.InvBlankTest
            ilInvalid.Images.Add(oImage)
            oImage = My.Resources.InvalidButtonNormal1
            ilInvalid.Images.Add(oImage)
            oImage = My.Resources.InvalidButtonHover1
            ilInvalid.Images.Add(oImage)

        End If

    End Sub

    ''' <summary>
    ''' Stores the factor before delegating, so the base scaling still runs unchanged.
    ''' </summary>
    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    ''' <summary>
    ''' Grows the form by 15 px and moves pnlMain down by 15 while shrinking it by 15, so its bottom
    ''' edge stays put. For example, Y=40 with height 300 becomes Y=55 with height 285, and the
    ''' bottom is still 340. The toolbars and the time panel each grow 15 px taller.
    ''' </summary>
    Private Sub ResizeForTranslations()

        Dim iSizeDifference As Int32 = 15

        Me.Size = New Size(Me.Width, Me.Height + iSizeDifference)
        pnlMain.Location = New Point(pnlMain.Location.X, pnlMain.Location.Y + iSizeDifference)
        pnlMain.Size = New Size(pnlMain.Size.Width, pnlMain.Size.Height - iSizeDifference)
        pnlToolbarLeft.Size = New Size(pnlToolbarLeft.Width, pnlToolbarLeft.Height + iSizeDifference)
        pnlToolbarRight.Size = New Size(pnlToolbarRight.Width, pnlToolbarRight.Height + iSizeDifference)
        pnlTime.Size = New Size(pnlTime.Width, pnlTime.Height + iSizeDifference)

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadWindowInformation()

        'Session Loaded Properly check is in frmMessageBridge
        If m_QuestionListFile <> "" Then
            ' The loaded session replaces the one built in the constructor. It gets a fresh GUID
            ' so that each load is a distinct session.
            m_oSession = Repository.LoadQuestionListFile(m_QuestionListFile, m_QuestionPath, False)
            m_oSession.SessionID = Guid.NewGuid()

            'copy any images that the questionlist uses to the session's directory.
            CopyQuestionListImages()

            ' The plain name is read before FileName is cleared. After that the session has no
            ' file of its own and lives under the working session path.
            m_QuestionListName = m_oSession.PlainFileName
            m_oSession.FileName = ""
            m_oSession.WorkingDirectory = m_WorkingSessionPath

            ' Repeats the constructor's settings, because the object that received them has just
            ' been replaced.
            m_oSession.SessionType = TTSessionType.TorleVia
            m_oSession.ProductName = ControlModule.AKNAME
            m_oSession.ProductVersion = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).ProductVersion

        End If

        ' An auto list takes precedence over a supplied participant list. Anonymity is applied
        ' afterwards, whichever of the two ran.
        If m_oSession IsNot Nothing AndAlso m_Auto Then
            m_oSession.MakeAutoList()
        ElseIf m_oSession IsNot Nothing AndAlso m_ParticipantList IsNot Nothing Then
            m_oSession.ApplyParticipantList(m_ParticipantList, Nothing, False)
        End If
        If m_Anonymous Then
            m_oSession.MakeAnonymous()
        End If


        If ResponseDevices.m_oResponseSource.HasSelfPacedPulseReceiver = True Then
            ControlModule.CheckPulseQuestionListWarning()
        End If

        ControlModule.messagingBridge.SetSession(m_oSession)

        'We need to check which device IDs already exist in the session first, so changes don't alter the first session information.
        oPListExistingDeviceIDs = New List(Of String)

        ' For each participant, the assigned device ID is preferred; otherwise the first entry of
        ' Device is used.
        For Each oParticipant As TTParticipant In m_oSession.ParticipantList.Participants

            Dim sDevID As String
            If oParticipant.AssignedDeviceID <> "" Then
                sDevID = PublicMethods.LTrimZeros(oParticipant.AssignedDeviceID)
            Else
                sDevID = PublicMethods.LTrimZeros(oParticipant.Device(0))
            End If

            If sDevID IsNot Nothing Then
                If sDevID <> "" Then oPListExistingDeviceIDs.Add(sDevID)
            End If

        Next

        ' Runs after the participant setup and before the test info and grid are refreshed, so
        ' those displays show the normalized questions.
        UpdateSelfPacedQuestionProperties()

        If m_QuestionListFile <> "" Then
            UpdateTestInfo(m_oSession)
        End If

        UpdatePartGrid()


        ' Cleared so that no timer counts as set until ShowPollMenu picks a time limit or an end
        ' time.
        ControlModule.bTimerSet = False

    End Sub

    ''' <summary>
    ''' Runs after Load has finished and the form is visible.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        UpdateReceiverChannels()
    End Sub

    ''' <summary>
    ''' Does nothing when there is no session. For every question it turns off speed scoring,
    ''' first-response-only and anonymity. Single-response true/false questions with numeric bullets
    ''' switch to uppercase letters, so 1/2 become A/B.
    ''' </summary>
    Private Sub UpdateSelfPacedQuestionProperties()

        If Not m_oSession Is Nothing Then

            'Making sure all the question settings have the right settings in place.
            For Each oQuestion As TTQuestion In m_oSession.Questions

                'In case a user had these turned on already.
                oQuestion.ScoringInfo.SpeedScoring = False
                oQuestion.FirstResponseOnly = False

                'This is so we can force the change to the grid seamlessly.
                If oQuestion.TPQuestionType = TTQuestionType.SingleResponse Then
                    Dim oQuestionMC As MultiChoiceQuestion = oQuestion
                    If oQuestionMC.TrueFalse = True Then
                        If oQuestionMC.BulletStyle = TTBulletStyle.NUMERIC Then
                            oQuestionMC.BulletStyle = TTBulletStyle.ALPHA_UPPER
                        End If
                    End If
                End If

                'Don't make questions anonymous here if we already like anonymous things.
                oQuestion.Anonymous = False

            Next

        End If

    End Sub

    ''' <summary>
    ''' When the login window setting is on, a non-OK dialog result returns before any event is
    ''' logged or any timer is set. When the setting is off, the menu is never shown and its
    ''' settings are saved directly.
    ''' </summary>
    Private Sub ShowPollMenu()

        Dim ofrmPollMenu As New frmPollMenu()

        'Make myself modal so it doesn't behave badly
        If ControlModule.g_oSettings.ShowLoginWindow Then
            If ofrmPollMenu.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
        Else
            'Only save the settings if we didn't show them the login window.
            ofrmPollMenu.SaveSettings()
        End If

        ' The login event is added only when HasLoggedIn is already True, and it carries the
        ' question list name captured in frmMain_Load.
        If ControlModule.HasLoggedIn Then
            m_oSession.AddEvent(New TTEvents.AcceptingTestLoginsEvent(m_QuestionListName))
        End If

        'Saving timers:

        'Most convoluted way of checking of it is set correctly
        If ControlModule.m_LocalSettings.TimeLimit = AKPollingTimeLimitEnum.TimeLimit Then

            ' Seconds are always zero; for example, Hours=1 and Minutes=30 give a duration of
            ' 01:30:00.
            oTestDuration = New TimeSpan(ControlModule.m_LocalSettings.Hours, ControlModule.m_LocalSettings.Minutes, 0)
            CalculateTimeRemaining()
            ControlModule.bTimerSet = True

        ElseIf ControlModule.m_LocalSettings.TimeLimit = AKPollingTimeLimitEnum.EndTime Then

            oTestEndTime = ControlModule.m_LocalSettings.EndTime
            ' The font is reset to 22 pt each time before FitTextToLabel shrinks it, so a
            ' reduction made on an earlier call does not carry over.
            lblTime.Font = New Font("Segoe UI", 22, FontStyle.Regular)
            lblCompactTime.Font = New Font("Segoe UI", 22, FontStyle.Regular)
            lblTime.Text = ControlModule.DisplayString(My.Resources.Localization.EndTimeColon, oTestEndTime.ToLongTimeString)
            lblCompactTime.Text = lblTime.Text

            FitTextToLabel(lblTime)
            FitTextToLabel(lblCompactTime)

            ControlModule.bTimerSet = True
        Else

            ' With no limit, the duration goes back to zero and the end time is cleared before
            ' CalculateTimeRemaining runs, and bTimerSet ends False.
            oTestDuration = New TimeSpan(0)
            oTestEndTime = Nothing
            CalculateTimeRemaining()
            ControlModule.bTimerSet = False

        End If

    End Sub

    ''' <summary>
    ''' Measures the text without wrapping and then lowers the font size by 1 pt until both the
    ''' width and height ratios are at most 1. For example, text 260 px wide at 22 pt in a 200 px
    ''' label shrinks step by step until it measures 200 px or less.
    ''' </summary>
    Private Sub FitTextToLabel(ByVal myLabel As Label)

        ' Frame the object and string we want to measure.)
        Dim myGraphics As Graphics = myLabel.CreateGraphics()  'derived from Label parameter.

        Dim stringSize As SizeF
        stringSize = myGraphics.MeasureString(myLabel.Text, myLabel.Font, New PointF(1000, 1000), New StringFormat(StringFormatFlags.NoWrap))

        Do While ((stringSize.Width / myLabel.Width > 1) OrElse (stringSize.Height / myLabel.Height > 1))

            myLabel.Font = New Font(myLabel.Font.FontFamily, myLabel.Font.Size - 1)
            stringSize = myGraphics.MeasureString(myLabel.Text, myLabel.Font, New SizeF(1000, 1000))

        Loop

    End Sub

    ''' <summary>
    ''' The checks run in a fixed order. Open polling blocks the close first, then unsaved data;
    ''' only after both pass is the analytics session ended and the shutdown done, so a cancelled
    ''' close leaves everything running.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If ResponseDevices.PollingState = TTPollingState.PollingOpen Then
            CYVIRO.TTMsgBox.ShowForm(ControlModule.DisplayString(My.Resources.Localization.MustStopPolling, Application.ProductName), vbOKOnly, "", Nothing, "OK")
            e.Cancel = True
            Exit Sub
        End If

        If Not CheckUnsavedData() Then
            e.Cancel = True
            Exit Sub
        End If

        Analytics.EndPollingSession(m_oSession)

        'This needs to be done no matter what they select.
        If IsNothing(oTimer) = False Then
            oTimer.Stop()
        End If
        If IsNothing(oHoldTimer) = False Then
            oHoldTimer.Stop()
        End If
        oBackupTimer.Stop()

        If oUpdateGridTimer IsNot Nothing Then
            oUpdateGridTimer.Stop()
        End If
        If oUpdateTimer IsNot Nothing Then
            oUpdateTimer.Stop()
        End If

        ' The window position is saved before TerminateControlModule, and the progress form is
        ' closed last.
        SaveWindowInformation()
        ControlModule.TerminateControlModule()

        If ControlModule.m_ofrmProgress IsNot Nothing Then ControlModule.m_ofrmProgress.Close()

    End Sub

    ''' <summary>
    ''' Fills the form's captions, column headers and tooltips from the localized resources.
    ''' </summary>
    Sub SetFormText()

        lblLogins.Text = My.Resources.Localization.LoginCountColon

        colFirstName.HeaderText = My.Resources.Localization.FieldFName
        colLastName.HeaderText = My.Resources.Localization.FieldLName
        colUserID.HeaderText = My.Resources.Localization.FieldUserData

        mnuHelp.Text = My.Resources.Localization.Help
        mnuProgressMonitor.Text = My.Resources.Localization.LiveResultsMonitor
        Text = ControlModule.AKNAME
        mnuSession.Text = My.Resources.Localization.Session
        mnuTools.Text = My.Resources.Localization.Tools
        mnuSaveAnsKeySession.Text = My.Resources.Localization.SaveKeySession
        mnuResetAnsKeySession.Text = My.Resources.Localization.ResetKeySession
        mnuContinuePriorSession.Text = My.Resources.Localization.ContinuePriorSession
        mnuSetTimer.Text = My.Resources.Localization.SetTimer
        mnuSettings.Text = My.Resources.Localization.Settings
        mnuChangeSize.Text = My.Resources.Localization.ViewCompact

        btnLiveResults.ButtonText = My.Resources.Localization.LiveResults
        tipSPMainTips.SetToolTip(btnLiveResults, btnLiveResults.ButtonText)

        btnPoll.ButtonText = My.Resources.Localization.AcceptLogins
        tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)

        tipSPMainTips.SetToolTip(btnMessages, btnMessages.ButtonText)
        ' picPoll's tooltip reuses its existing ButtonText, which this method does not set.
        tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)

        btnSetTimer.ButtonText = My.Resources.Localization.SetTimer

        lblTestName.Text = My.Resources.Localization.NoTestLoaded

        Dim sSessionID As String = My.Resources.Localization.NA

        If g_oResponseSource.SessionID <> "" Then
            sSessionID = g_oResponseSource.SessionID
        End If


        lblConnectionInfo.Text = ResponseDevices.ConnectionInfo

        lblQuestionList.Text = My.Resources.Localization.QuestionListColon
        lblQuestions.Text = My.Resources.Localization.QuestionsColon
        lblVersions.Text = My.Resources.Localization.VersionsColon
        lblDescription.Text = My.Resources.Localization.DescriptionColon

        lblTime.Text = My.Resources.Localization.NoTime
        lblCompactTime.Text = My.Resources.Localization.NoTime

        colDeviceID.HeaderText = My.Resources.Localization.FieldDevID
        colComplete.HeaderText = My.Resources.Localization.Status


    End Sub

    Private Sub LoadWindowInformation()
        g_oSettings.LoadFormLocation(Me)
    End Sub

    Private Sub SaveWindowInformation()
        ' Skipped in compact mode, so the compact layout's bounds don't replace the saved
        ' full-size ones.
        If bCompactMode = False Then
            g_oSettings.SaveFormLocation(Me)
        End If
    End Sub

    ''' <summary>
    ''' oTimer (1 s) and oBackupTimer (5 s) are created here but not started; only the grid timer
    ''' starts. SetTimerControls receives False because the duration was just set to zero.
    ''' </summary>
    Private Sub InitFormControls()

        oControlInfo = New Dictionary(Of String, TPControlInfo)

        oTimer = New Timer()
        oTimer.Interval = 1000

        oBackupTimer = New Timer()
        oBackupTimer.Interval = 5000

        oTestDuration = New TimeSpan(0)

        pnlCompact.Visible = False
        bCompactMode = False

        oUpdateGridTimer = New Timer()
        oUpdateGridTimer.Interval = 500
        oUpdateGridTimer.Start()

        qParticipants = New Queue(Of TTParticipant)

        SetTimerControls(oTestDuration <> New TimeSpan(0))

    End Sub

    ''' <summary>
    ''' Polling is ended on suspend or standby before the message reaches the base class. Every
    ''' message, including these, is still passed to MyBase.WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Select Case m.Msg

            Case &H218 'WM_POWERBROADCAST
                Dim key As IntPtr = m.WParam

                'PBT_APMSUSPEND or PBT_APMSTANDBY
                If key = New IntPtr(4) OrElse key = New IntPtr(5) Then
                    If ResponseDevices.PollingState = TTPollingState.PollingOpen Then EndPolling(False)
                End If
        End Select

        MyBase.WndProc(m)

    End Sub

End Class
