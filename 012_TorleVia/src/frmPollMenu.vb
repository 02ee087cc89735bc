' Shows a settings dialog before a polling session starts and copies the choices into per-session
' settings (m_LocalSettings) and, optionally, the global defaults (g_oSettings). The constructor
' fills labels and combo boxes from the session and from stored settings, and the
' selection-changed handlers show, hide and position the dependent controls. SaveSettings does the
' writing and runs when OK is pressed (by click or Enter) and whenever "remember selections"
' becomes checked. Callers read UserCommitted or DialogResult afterwards to see whether the user
' accepted.
Imports Turning.Repository
Imports Turning.Repository.DAL.Models

Public Class frmPollMenu
    ''' <summary>
    ''' True only after OK or a SaveSettings call with the login window off; Cancel resets it to
    ''' False.
    ''' </summary>
    Private bUserCommitted As Boolean

    ''' <summary>
    ''' DPI scale factor captured in ScaleControl; it stays 1,1 if the form is never scaled, and
    ''' Panel1_SizeChanged uses it.
    ''' </summary>
    Private _scaleFactor As SizeF = New SizeF(1, 1)

    Public Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
        InitFormControls()


        bUserCommitted = False
        ' Limits the end-time picker to the rest of the current day, from now to 23:59:59 today.
        dtTime.MinDate = Now
        dtTime.MaxDate = New Date(Now().Year, Now.Month, Now.Day, 23, 59, 59)

    End Sub
    ''' <summary>
    ''' Records the factor WinForms passes when auto-scaling, so later height changes can scale
    ''' fixed pixel offsets to match.
    ''' </summary>
    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)


        _scaleFactor = factor


        MyBase.ScaleControl(factor, specified)
    End Sub

    Private Sub SetFormText()

        Me.Text = AKNAME
        lblTestName.Text = My.Resources.Localization.QuestionListColon & " " & m_QuestionListName

        Dim strParticipantList = m_oSession.ParticipantList.Name

        If m_oSession.IsAnonymous Then
            strParticipantList = My.Resources.Localization.AnonymousList
        ElseIf m_oSession.IsAutoList Or strParticipantList = "" Then
            strParticipantList = My.Resources.Localization.AutoList
        End If

        ' Caps the list name at 40 characters plus an ellipsis, so a 45-character name shows as
        ' its first 40 characters followed by "...".
        If strParticipantList.Length > 40 Then
            strParticipantList = strParticipantList.Substring(0, 40)
            strParticipantList = strParticipantList & "..."
        End If

        lblParticipantList.Text = DisplayString(My.Resources.Localization.ParticipantListColon, strParticipantList)
        lblTimeLimit.Text = My.Resources.Localization.TimeLimitColon
        lblHours.Text = My.Resources.Localization.Hours
        lblMinutes.Text = My.Resources.Localization.Minutes
        lblTestMessage.Text = My.Resources.Localization.CompletedTestMessageColon
        lblUserID.Text = My.Resources.Localization.ParticipantLoginColon
        chkPrompt.Text = My.Resources.Localization.PromptBeforeDisplay
        chkRememberSelections.Text = My.Resources.Localization.RememberSelections
        btnOK.Text = My.Resources.Localization.OK


    End Sub
    Private Sub InitFormControls()
        'User ID Options
        cboUserID.Items.Clear()
        cboUserID.Items.Add(My.Resources.Localization.Off)
        cboUserID.Items.Add(My.Resources.Localization.RequiredDefaultPrevious)
        cboUserID.Items.Add(My.Resources.Localization.RequiredClearPrevious)

        ' Anonymous sessions have no login to ask for, so the user-ID option is locked at Off.
        If m_oSession.IsAnonymous Then
            cboUserID.Enabled = False
            cboUserID.SelectedIndex = 0
        Else
            ' For these two lmsname sources, Off is removed, leaving two items. Index 1 is then
            ' RequiredClearPrevious, and SaveSettings adds 1 to map back to the three-item
            ' numbering.
            If m_oSession.QuestionListSource("lmsname") = "Acuity" Then
                cboUserID.Enabled = True
                cboUserID.Items.RemoveAt(0)
                cboUserID.SelectedIndex = 1
            ElseIf m_oSession.QuestionListSource("lmsname") = "IGOR" Then
                cboUserID.Enabled = True
                cboUserID.Items.RemoveAt(0)
                cboUserID.SelectedIndex = 1
            Else
                cboUserID.Enabled = True
                cboUserID.SelectedIndex = g_oSettings.UserIDLogin
            End If
        End If

        'Timer Options
        cboTimeLimit.Items.Clear()
        cboTimeLimit.Items.Add(My.Resources.Localization.None)
        cboTimeLimit.Items.Add(My.Resources.Localization.SetDuration)
        cboTimeLimit.Items.Add(My.Resources.Localization.SetEndTime)

        ' When bTimerSet is true, restore this session's earlier timer choices; otherwise start
        ' from the global defaults.
        If bTimerSet Then
            cboTimeLimit.SelectedIndex = m_LocalSettings.TimeLimit
            tbHours.Text = m_LocalSettings.Hours
            tbMinutes.Text = m_LocalSettings.Minutes
            If m_LocalSettings.EndTime <> Nothing Then
                ' The stored end time is clamped up to the picker's minimum first, because a
                ' DateTimePicker throws if Value is set below MinDate.
                If (m_LocalSettings.EndTime < dtTime.MinDate) Then
                    m_LocalSettings.EndTime = dtTime.MinDate
                End If
                dtTime.Value = m_LocalSettings.EndTime
            End If
        Else
            cboTimeLimit.SelectedIndex = g_oSettings.TKTimeLimit
            tbHours.Text = g_oSettings.TKHours
            tbMinutes.Text = g_oSettings.TKMinutes
        End If

        'Test Complete Message options
        cboTestMessage.Items.Clear()
        cboTestMessage.Items.Add(My.Resources.Localization.None)
        cboTestMessage.Items.Add(My.Resources.Localization.GradePointTotal)
        cboTestMessage.Items.Add(My.Resources.Localization.GradePercentage)
        cboTestMessage.Items.Add(My.Resources.Localization.GradePointTotalPercentage)
        cboTestMessage.Items.Add(My.Resources.Localization.Custom)

        ' Setting SelectedIndex raises cboTestMessage_SelectedIndexChanged, which runs
        ' CheckEnableControls before the custom text is assigned below.
        cboTestMessage.SelectedIndex = g_oSettings.TestComplete
        ' Restricts the custom message to space through tilde, the printable ASCII characters.
        txtCustom.ValidCharacters = " !""#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~"

        If g_oSettings.TestComplete = ITTTKSettings.TestEndMessage.CUSTOM Then
            txtCustom.Text = g_oSettings.CustomTestCompleteMessage
        End If

        chkPrompt.Checked = g_oSettings.PromptDisplayMessage
        btnOK.Focus()

    End Sub

    Public ReadOnly Property UserCommitted() As Boolean
        Get
            Return bUserCommitted
        End Get
    End Property

    Private Sub cboTestMessage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTestMessage.SelectedIndexChanged
        CheckEnableControls(cboTestMessage.SelectedIndex)
        UpdateControlPositions()
    End Sub

    Private Sub txtCustom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCustom.TextChanged
        If cboTestMessage.SelectedIndex = ITTTKSettings.TestEndMessage.CUSTOM Then
            ' OK stays disabled while a custom message is chosen but empty.
            btnOK.Enabled = (txtCustom.Text <> "")
        End If
    End Sub

    Private Sub cboTimeLimit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTimeLimit.SelectedIndexChanged
        'Show or hide controls for setting polling duration
        Select Case cboTimeLimit.SelectedIndex
            Case ITTTKSettings.TimeLimit.DURATION
                pnlDuration.Visible = True
                pnlEndTime.Visible = False

            Case ITTTKSettings.TimeLimit.END_TIME
                pnlDuration.Visible = False
                pnlEndTime.Visible = True
                ' Moves the minimum up to the current moment each time end-time mode is picked,
                ' since the constructor's value ages while the dialog is open.
                dtTime.MinDate = Now

            Case Else  'None
                pnlDuration.Visible = False
                pnlEndTime.Visible = False
        End Select
        UpdateControlPositions()
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        bUserCommitted = True
        HasLoggedIn = True
        SaveSettings()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        HasLoggedIn = False
        bUserCommitted = False
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnOK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnOK.KeyDown
        ' Pressing Enter while OK has focus follows the same commit path as clicking it.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            HasLoggedIn = True
            bUserCommitted = True
            SaveSettings()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub frmPollMenu_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    Public Sub SaveSettings()
        ' With the login window turned off, saving by itself counts as committing.
        If (g_oSettings.ShowLoginWindow = False) Then
            bUserCommitted = True
            HasLoggedIn = True
        End If

        'Save UITK settings for this poll session.
        If m_oSession.QuestionListSource("lmsname") = "Acuity" Then
            ' Undoes the removal of Off in InitFormControls: selected index 0
            ' (RequiredDefaultPrevious) is stored as 1.
            m_LocalSettings.UserIDLogin = cboUserID.SelectedIndex + 1
        ElseIf m_oSession.QuestionListSource("lmsname") = "IGOR" Then
            m_LocalSettings.UserIDLogin = cboUserID.SelectedIndex + 1
        Else
            m_LocalSettings.UserIDLogin = cboUserID.SelectedIndex
        End If

        m_LocalSettings.TimeLimit = cboTimeLimit.SelectedIndex
        m_LocalSettings.Hours = tbHours.Text
        m_LocalSettings.Minutes = tbMinutes.Text
        ' End time, hours and minutes are stored whichever time-limit mode is selected.
        m_LocalSettings.EndTime = dtTime.Value
        m_LocalSettings.CompletedTestMessage = cboTestMessage.SelectedIndex
        m_LocalSettings.CustomMessage = txtCustom.Text
        m_LocalSettings.PromptBeforeDisplaying = chkPrompt.Checked

        'Save default global UITK settings.

        If chkRememberSelections.Checked Then

            ' Anonymous sessions force Off, so that choice is not kept as the default.
            If m_oSession.IsAnonymous = False Then
                g_oSettings.UserIDLogin = m_LocalSettings.UserIDLogin
            End If

            g_oSettings.TKTimeLimit = cboTimeLimit.SelectedIndex
            ' Hours and minutes become defaults only when a duration limit is chosen.
            If g_oSettings.TKTimeLimit = ITTTKSettings.TimeLimit.DURATION Then
                g_oSettings.TKHours = tbHours.Text
                g_oSettings.TKMinutes = tbMinutes.Text
            End If

            g_oSettings.TestComplete = cboTestMessage.SelectedIndex
            g_oSettings.CustomTestCompleteMessage = txtCustom.Text
            g_oSettings.PromptDisplayMessage = chkPrompt.Checked
        End If

    End Sub

    ''' <summary>
    ''' Shows the custom-text box only for CUSTOM and the prompt checkbox for every choice except
    ''' NONE. For CUSTOM it also enables OK only when text is present.
    ''' </summary>
    Private Sub CheckEnableControls(ByVal index As Integer)

        Select Case index
            Case ITTTKSettings.TestEndMessage.NONE
                txtCustom.Enabled = False
                txtCustom.Text = ""
                txtCustom.Visible = False
                chkPrompt.Enabled = False
                chkPrompt.Visible = False
                btnOK.Enabled = True

            Case ITTTKSettings.TestEndMessage.CUSTOM
                txtCustom.Enabled = True
                ' Each switch to CUSTOM reloads the global custom message, discarding unsaved
                ' edits.
                txtCustom.Text = g_oSettings.CustomTestCompleteMessage
                txtCustom.Visible = True
                chkPrompt.Enabled = True
                chkPrompt.Visible = True
                ' Places the checkbox below the text box with the same gap as between the combo
                ' and the box. Example: combo bottom 100, box top 108 and bottom 128 put the
                ' checkbox top at 136.
                chkPrompt.Top = txtCustom.Bottom + txtCustom.Top - cboTestMessage.Bottom
                If txtCustom.Text = "" Then
                    btnOK.Enabled = False
                Else
                    btnOK.Enabled = True
                End If
            Case Else
                chkPrompt.Enabled = True
                txtCustom.Enabled = False
                txtCustom.Text = ""
                txtCustom.Visible = False
                ' With the text box hidden, the checkbox moves up into its slot.
                chkPrompt.Top = txtCustom.Top
                chkPrompt.Enabled = True
                chkPrompt.Visible = True
                btnOK.Enabled = True
        End Select

    End Sub

    Private Sub UpdateControlPositions()
        'No longer used.
    End Sub

    Private Sub chkRememberSelections_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRememberSelections.CheckedChanged
        ' Checking the box writes the current selections to local and global settings at once,
        ' before OK is pressed.
        If chkRememberSelections.Checked Then
            SaveSettings()
        End If
    End Sub

    Private Sub Panel1_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.SizeChanged

        ' Keeps the form 149 design pixels taller than Panel1's bottom, scaled by DPI. At factor
        ' 1.5 the margin is 223.5, which CInt rounds to 224.
        Me.Height = CInt(Panel1.Top + Panel1.Height + 149.0F * _scaleFactor.Height)

    End Sub
    Private Const SETTING_UP_POLLING_HELP_LINK As String = "http://help.example/PC/Polling/SPP/SettingUpSelfPacedPolling.htm"
    Private Sub btnhelp_Click(sender As Object, e As EventArgs) Handles btnhelp.Click

        Repository.OpenHelpLink(SETTING_UP_POLLING_HELP_LINK)

    End Sub
End Class
