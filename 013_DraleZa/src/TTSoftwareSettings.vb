' A settings panel that shows the shared g_oSettings object in check boxes, combo boxes and text
' boxes, and writes each user change straight back into g_oSettings from the control event
' handlers. The constructor fills the dropdowns and adjusts the layout first, so that
' LoadSettings, called on Load, can select existing items. RestoreDefaults calls the same
' LoadSettings with a freshly built TCSettings, and the change handlers then carry those values
' into g_oSettings. Shortcut keys are edited through a modal dialog, and the text box is refreshed
' from the stored value afterwards.
Imports Turning.Repository.TTKeystrokes
Friend Class TTSoftwareSettings
    Implements iTTSettingsControl

#Region "constants"
    ''' <summary>
    ''' Returns True in every case.
    ''' </summary>
    Private ReadOnly Property NoInstall() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region

#Region "sub forms"

    ''' <summary>
    ''' Clicking the empty area of the panel moves focus to the panel itself, away from whichever
    ''' child control held it.
    ''' </summary>
    Private Sub TTSoftwareSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Focus()
    End Sub

    ''' <summary>
    ''' InitializeComponent has to run first because every Initialize call below touches
    ''' designer-created controls. The dropdowns are filled here, before Load, so LoadSettings can
    ''' find the items it selects.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        InitializeBackupSessionPurgeDropdown()
        InitializeLanguageDropdown()
        InitializeSessionImportBehaviorMenu()
        DisplaySecondarySaveLocation()
    End Sub

    ''' <summary>
    ''' Runs once, from the constructor. When the panel is shown, the administration group box grows
    ''' by the panel's height and the shortcut group box moves down by the same amount. A second
    ''' call would shift them again.
    ''' </summary>
    Private Sub DisplaySecondarySaveLocation()
        pnlSecondarySave.Visible = g_oSettings.DisplaySecondarySaveLocation
        If pnlSecondarySave.Visible Then
            gbxAdministration.Height += pnlSecondarySave.Height
            gbxShortcutKeys.Top += pnlSecondarySave.Height
        End If
    End Sub


    Private Sub TTSoftwareSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadSettings(g_oSettings)
    End Sub

    ''' <summary>
    ''' Copies every value from the given settings into the controls. Assigning Checked or a
    ''' selection raises the matching change handler only when the value actually changes, and that
    ''' handler stores it in g_oSettings. The text boxes have no handlers, so their values are
    ''' copied into g_oSettings explicitly. The secondary save location is read from g_oSettings
    ''' rather than from the parameter.
    ''' </summary>
    Private Sub LoadSettings(ByVal settings As TCSettings)
        chkAllowUserMessaging.Checked = settings.AllowMessaging
        chkAutomaticallyCheckForUpdates.Checked = settings.AutoUpdate
        chkAddInAlwaysLoaded.Checked = settings.AddInAlwaysLoaded
        chkAutoSaveSessions.Checked = settings.AutoSaveSessions
        chkBackupSessions.Checked = settings.BackupSessions
        ' Matched by value against the Integer items 1 to 90 added by
        ' InitializeBackupSessionPurgeDropdown.
        cboBackupSessionPurge.SelectedItem = settings.BackupSessionPurge
        txtDefaultSaveLocation.Text = settings.DefaultSaveLocation
        ' The text box has no change handler, so the value is written back here by hand. This
        ' matters on RestoreDefaults, where settings is not g_oSettings.
        g_oSettings.DefaultSaveLocation = settings.DefaultSaveLocation

        chkResetSoftwareOptions.Checked = settings.ResetSettingsUponClose

        ' The indexes follow the order in InitializeSessionImportBehaviorMenu. A value outside the
        ' three cases leaves the current selection as it is.
        Select Case settings.DefaultImportAction
            Case TCSettings.ImportAction.Move
                cboSessionImportBehavior.SelectedIndex = 0
            Case TCSettings.ImportAction.Leave
                cboSessionImportBehavior.SelectedIndex = 1
            Case TCSettings.ImportAction.Prompt
                cboSessionImportBehavior.SelectedIndex = 2
        End Select

        'Shortcuts
        txtRepollSlide.Text = settings.ShortcutKey_RepollSlide
        g_oSettings.ShortcutKey_RepollSlide = settings.ShortcutKey_RepollSlide

        txtShowHideCountdownTimer.Text = settings.ShortcutKey_ShowHideCountdownTimer
        g_oSettings.ShortcutKey_ShowHideCountdownTimer = settings.ShortcutKey_ShowHideCountdownTimer

        txtPlayPauseCountdownTimer.Text = settings.ShortcutKey_PlayPauseCountdownTimer
        g_oSettings.ShortcutKey_PlayPauseCountdownTimer = settings.ShortcutKey_PlayPauseCountdownTimer

        txtShowHideResponseGrid.Text = settings.ShortcutKey_ShowHideResponseGrid
        g_oSettings.ShortcutKey_ShowHideResponseGrid = settings.ShortcutKey_ShowHideResponseGrid

        txtShowHideConnectionInfo.Text = settings.ShortcutKey_ShowHideConnectionInfo
        g_oSettings.ShortcutKey_ShowHideConnectionInfo = settings.ShortcutKey_ShowHideConnectionInfo

        txtShowHideChart.Text = settings.ShortcutKey_ShowHideChart
        g_oSettings.ShortcutKey_ShowHideChart = settings.ShortcutKey_ShowHideChart

        txtShowHidePresentationWindow.Text = settings.ShortcutKey_ShowHidePresentationWindow
        g_oSettings.ShortcutKey_ShowHidePresentationWindow = settings.ShortcutKey_ShowHidePresentationWindow

        txtShowHideShowbar.Text = settings.ShortcutKey_ShowHideShowbar
        g_oSettings.ShortcutKey_ShowHideShowbar = settings.ShortcutKey_ShowHideShowbar

        txtStartStopPolling.Text = settings.ShortcutKey_StartStopPolling
        g_oSettings.ShortcutKey_StartStopPolling = settings.ShortcutKey_StartStopPolling

        txtToggleResponses.Text = settings.ShortcutKey_ToggleResponses
        g_oSettings.ShortcutKey_ToggleResponses = settings.ShortcutKey_ToggleResponses


        'Set the Secondary save location related settings
        If String.IsNullOrEmpty(g_oSettings.SecondarySaveLocation) Then
            txtSecondarySaveLocation.Text = My.Resources.Localization.BracketedNone
            btnClearSecondary.Enabled = False
        Else
            txtSecondarySaveLocation.Text = g_oSettings.SecondarySaveLocation
            btnClearSecondary.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Adds the Integers 1 through 90 inclusive, 90 items in all. Storing Integers rather than
    ''' strings is what lets the SelectedItem assignment and the CInt in the change handler work.
    ''' </summary>
    Private Sub InitializeBackupSessionPurgeDropdown()
        'Unfortunately, the GUI designer does not provide a way to dynamically add items to a combobox. 
        Dim i As Integer = 1
        While i <= 90
            cboBackupSessionPurge.Items.Add(i)
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' The handler is detached while the list is bound and the saved language is selected.
    ''' Otherwise those assignments would show the restart message and write the value back during
    ''' construction.
    ''' </summary>
    Private Sub InitializeLanguageDropdown()
        RemoveHandler cboLanguage.SelectedIndexChanged, AddressOf cboLanguage_SelectedIndexChanged
        Dim languages As New List(Of DictionaryEntry)
        languages.Add(New DictionaryEntry("default", My.Resources.Localization.AutoDetect))
        languages.Add(New DictionaryEntry("en", "English"))
        languages.Add(New DictionaryEntry("fr", "Français"))
        languages.Add(New DictionaryEntry("de", "Deutsch"))
        languages.Add(New DictionaryEntry("es", "Español"))
        ' Each DictionaryEntry shows its Value text in the list, and its Key code becomes the
        ' SelectedValue.
        cboLanguage.DataSource = languages
        cboLanguage.DisplayMember = "value"
        cboLanguage.ValueMember = "key"
        ' If assigning the stored language code throws, the list falls back to index 0, the
        ' auto-detect entry.
        Try
            cboLanguage.SelectedValue = g_oSettings.Language
        Catch
            cboLanguage.SelectedIndex = 0
        End Try
        AddHandler cboLanguage.SelectedIndexChanged, AddressOf cboLanguage_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Every user change shows the restart notice first and then stores the code. SelectedItem is
    ''' typed Object, so .key is resolved at run time against the DictionaryEntry.
    ''' </summary>
    Private Sub cboLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLanguage.SelectedIndexChanged
        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LanguageRestartMessage, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        g_oSettings.Language = cboLanguage.SelectedItem.key
    End Sub

    ''' <summary>
    ''' The order of these three items defines the index-to-ImportAction mapping used by
    ''' LoadSettings and cboSessionImportBehavior_SelectedIndexChanged.
    ''' </summary>
    Private Sub InitializeSessionImportBehaviorMenu()
        cboSessionImportBehavior.Items.Add(My.Resources.Localization.MoveFilesToDirectory)
        cboSessionImportBehavior.Items.Add(My.Resources.Localization.LeaveFiles)
        cboSessionImportBehavior.Items.Add(My.Resources.Localization.AlwaysPrompt)
    End Sub

    ''' <summary>
    ''' Cancelling the dialog leaves both the text box and the setting unchanged.
    ''' </summary>
    Private Sub btnDefaultSaveLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultSaveLocation.Click
        Dim objFBD As New FolderBrowserDialog()

        If objFBD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtDefaultSaveLocation.Text = objFBD.SelectedPath
            g_oSettings.DefaultSaveLocation = txtDefaultSaveLocation.Text
        End If
    End Sub

    Private Sub chkAllowUserMessaging_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowUserMessaging.CheckedChanged
        g_oSettings.AllowMessaging = chkAllowUserMessaging.Checked
    End Sub

    Private Sub chkAutomaticallyCheckForUpdates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomaticallyCheckForUpdates.CheckedChanged
        g_oSettings.AutoUpdate = chkAutomaticallyCheckForUpdates.Checked
    End Sub

    Private Sub chkAddInAlwaysLoaded_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddInAlwaysLoaded.CheckedChanged
        g_oSettings.AddInAlwaysLoaded = chkAddInAlwaysLoaded.Checked
    End Sub

    Private Sub chkAutoSaveSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoSaveSessions.CheckedChanged
        g_oSettings.AutoSaveSessions = chkAutoSaveSessions.Checked
    End Sub

    Private Sub chkBackupSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBackupSessions.CheckedChanged
        g_oSettings.BackupSessions = chkBackupSessions.Checked
    End Sub

    ''' <summary>
    ''' Every item is an Integer from 1 to 90, so CInt only unboxes it.
    ''' </summary>
    Private Sub cboBackupSessionPurge_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBackupSessionPurge.SelectedIndexChanged
        g_oSettings.BackupSessionPurge = CInt(cboBackupSessionPurge.SelectedItem)
    End Sub

    Private Sub chkResetSoftwareOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkResetSoftwareOptions.CheckedChanged
        g_oSettings.ResetSettingsUponClose = chkResetSoftwareOptions.Checked
    End Sub

    ''' <summary>
    ''' An index of -1, meaning nothing is selected, matches no case and leaves DefaultImportAction
    ''' untouched.
    ''' </summary>
    Private Sub cboSessionImportBehavior_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSessionImportBehavior.SelectedIndexChanged
        Select Case cboSessionImportBehavior.SelectedIndex
            Case 0
                g_oSettings.DefaultImportAction = TCSettings.ImportAction.Move
            Case 1
                g_oSettings.DefaultImportAction = TCSettings.ImportAction.Leave
            Case 2
                g_oSettings.DefaultImportAction = TCSettings.ImportAction.Prompt
        End Select
    End Sub
#End Region

#Region "General Functions"

    ''' <summary>
    ''' Each edit button follows the same pattern. The setting property is passed ByRef, so Visual
    ''' Basic copies it in and assigns the result back to the property once the call returns. The
    ''' text box is then refreshed from the stored value.
    ''' </summary>
    Private Sub btnEditRepollSlide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditRepollSlide.Click
        EditShortcutKey(g_oSettings.ShortcutKey_RepollSlide)
        txtRepollSlide.Text = g_oSettings.ShortcutKey_RepollSlide
    End Sub

    Private Sub btnEditShowHideCountdownTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditShowHideCountdownTimer.Click
        EditShortcutKey(g_oSettings.ShortcutKey_ShowHideCountdownTimer)
        txtShowHideCountdownTimer.Text = g_oSettings.ShortcutKey_ShowHideCountdownTimer
    End Sub

    Private Sub btnEditPlayPauseCountdownTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditPlayPauseCountdownTimer.Click
        EditShortcutKey(g_oSettings.ShortcutKey_PlayPauseCountdownTimer)
        txtPlayPauseCountdownTimer.Text = g_oSettings.ShortcutKey_PlayPauseCountdownTimer
    End Sub

    Private Sub btnEditShowHideResponseGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditShowHideResponseGrid.Click
        EditShortcutKey(g_oSettings.ShortcutKey_ShowHideResponseGrid)
        txtShowHideResponseGrid.Text = g_oSettings.ShortcutKey_ShowHideResponseGrid
    End Sub

    Private Sub btnEditShowHideConnectionInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditShowHideConnectionInfo.Click
        EditShortcutKey(g_oSettings.ShortcutKey_ShowHideConnectionInfo)
        txtShowHideConnectionInfo.Text = g_oSettings.ShortcutKey_ShowHideConnectionInfo
    End Sub

    Private Sub btnShowHideChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowHideChart.Click
        EditShortcutKey(g_oSettings.ShortcutKey_ShowHideChart)
        txtShowHideChart.Text = g_oSettings.ShortcutKey_ShowHideChart
    End Sub

    Private Sub btnEditShowHidePresentationWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditShowHidePresentationWindow.Click
        EditShortcutKey(g_oSettings.ShortcutKey_ShowHidePresentationWindow)
        txtShowHidePresentationWindow.Text = g_oSettings.ShortcutKey_ShowHidePresentationWindow
    End Sub

    Private Sub btnEditShowHideShowbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditShowHideShowbar.Click
        EditShortcutKey(g_oSettings.ShortcutKey_ShowHideShowbar)
        txtShowHideShowbar.Text = g_oSettings.ShortcutKey_ShowHideShowbar
    End Sub

    Private Sub btnEditStartStopPolling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditStartStopPolling.Click
        EditShortcutKey(g_oSettings.ShortcutKey_StartStopPolling)
        txtStartStopPolling.Text = g_oSettings.ShortcutKey_StartStopPolling
    End Sub

    Private Sub btnEditToggleResponses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditToggleResponses.Click
        EditShortcutKey(g_oSettings.ShortcutKey_ToggleResponses)
        txtToggleResponses.Text = g_oSettings.ShortcutKey_ToggleResponses
    End Sub

    ''' <summary>
    ''' Edit the given setting
    ''' </summary>
    ''' <param name="shortcutKeySetting">shortcut key string to be edited</param>
    Private Sub EditShortcutKey(ByRef shortcutKeySetting As String)
        ' Collects the current values of all ten shortcuts, including the one being edited, and
        ' hands them to the dialog.
        Dim shortcutKeys As New List(Of String)
        shortcutKeys.Add(g_oSettings.ShortcutKey_RepollSlide)
        shortcutKeys.Add(g_oSettings.ShortcutKey_ShowHideCountdownTimer)
        shortcutKeys.Add(g_oSettings.ShortcutKey_PlayPauseCountdownTimer)
        shortcutKeys.Add(g_oSettings.ShortcutKey_ShowHideResponseGrid)
        shortcutKeys.Add(g_oSettings.ShortcutKey_ShowHideConnectionInfo)
        shortcutKeys.Add(g_oSettings.ShortcutKey_ShowHideChart)
        shortcutKeys.Add(g_oSettings.ShortcutKey_ShowHidePresentationWindow)
        shortcutKeys.Add(g_oSettings.ShortcutKey_ShowHideShowbar)
        shortcutKeys.Add(g_oSettings.ShortcutKey_StartStopPolling)
        shortcutKeys.Add(g_oSettings.ShortcutKey_ToggleResponses)

        ' Builds the current shortcut from its stored string, giving the Key code plus the CTRL,
        ' SHIFT and ALT flags passed to the dialog.
        Dim shortcutStr As TPKeyShortCuts = New TPKeyShortCuts(shortcutKeySetting)
        Dim strkey As String = Nothing
        ' In the Keys enumeration, 65–90 are A–Z and 112–127 are F1–F16. Those keys are passed
        ' through as Key.ToString().
        If (shortcutStr.Key >= 65 And shortcutStr.Key < 91) Or (shortcutStr.Key >= 112 And shortcutStr.Key < 128) Then
            strkey = shortcutStr.Key.ToString()
        ElseIf (shortcutStr.Key >= 96 And shortcutStr.Key < 106) Or (shortcutStr.Key >= 48 And shortcutStr.Key < 58) Then
            If shortcutStr.Key < Keys.NumPad0 Then
                strkey = (shortcutStr.Key - Keys.D0).ToString()
            Else
                strkey = (shortcutStr.Key - Keys.NumPad0).ToString()
            End If
        End If
        ' The Using block disposes the modal dialog. Only an OK result replaces the value, so on
        ' cancel the ByRef write-back stores the original string again.
        Using shortcutKeyForm = New frmShortCutKey(shortcutKeys, strkey, shortcutStr.CTRL, shortcutStr.SHIFT, shortcutStr.ALT)

            If shortcutKeyForm.ShowDialog(Me) = DialogResult.OK Then
                'Update the value
                shortcutKeySetting = shortcutKeyForm.ShortcutString
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Loads a newly constructed TCSettings, with the repository's master directory as its save
    ''' location. LoadSettings and the change handlers it triggers then push those values into the
    ''' controls and into g_oSettings.
    ''' </summary>
    Public Sub RestoreDefaults() Implements iTTSettingsControl.RestoreDefaults
        Dim settings As New TCSettings()
        settings.DefaultSaveLocation = Turning.Repository.Repository.DefaultMasterDirectory
        LoadSettings(settings)
    End Sub

#End Region

    ''' <summary>
    ''' When a group box becomes active, the current scroll position is returned unchanged, so the
    ''' panel does not jump to bring the box into view. Every other control gets the base scrolling
    ''' behaviour.
    ''' </summary>
    Protected Overrides Function ScrollToControl(ByVal activeControl As Control) As System.Drawing.Point
        If TypeOf activeControl Is CYVIRO.TTGroupBox Then
            Return Me.AutoScrollPosition
        End If
        Return MyBase.ScrollToControl(activeControl)
    End Function

    Private Sub btnClearSecondary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSecondary.Click
        ' The empty string is what LoadSettings treats as "no secondary location".
        g_oSettings.SecondarySaveLocation = ""
        txtSecondarySaveLocation.Text = My.Resources.Localization.BracketedNone
        btnClearSecondary.Enabled = False
    End Sub

    ''' <summary>
    ''' Cancelling the dialog leaves the setting, the text box and the clear button's state
    ''' unchanged.
    ''' </summary>
    Private Sub btnBrowseSecondary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseSecondary.Click
        Dim objFBD As New FolderBrowserDialog()
        If objFBD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtSecondarySaveLocation.Text = objFBD.SelectedPath
            g_oSettings.SecondarySaveLocation = txtSecondarySaveLocation.Text
            btnClearSecondary.Enabled = True
        End If
    End Sub
End Class
