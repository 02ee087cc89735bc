<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTSoftwareSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTSoftwareSettings))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblRepollSlideKey = New System.Windows.Forms.Label()
        Me.lblShowHideCountdownTimerKey = New System.Windows.Forms.Label()
        Me.lblPlayPauseCountdownTimerKey = New System.Windows.Forms.Label()
        Me.lblShowHideResponseGridKey = New System.Windows.Forms.Label()
        Me.lblShowHideConnectionInfo = New System.Windows.Forms.Label()
        Me.lblShowHideChartKey = New System.Windows.Forms.Label()
        Me.lblShowHidePresentationWindowKey = New System.Windows.Forms.Label()
        Me.lblShowHideShowbarKey = New System.Windows.Forms.Label()
        Me.lblStartStopPolling = New System.Windows.Forms.Label()
        Me.lblToggleResponsesKey = New System.Windows.Forms.Label()
        Me.txtRepollSlide = New System.Windows.Forms.TextBox()
        Me.txtShowHideCountdownTimer = New System.Windows.Forms.TextBox()
        Me.txtToggleResponses = New System.Windows.Forms.TextBox()
        Me.txtPlayPauseCountdownTimer = New System.Windows.Forms.TextBox()
        Me.txtStartStopPolling = New System.Windows.Forms.TextBox()
        Me.txtShowHideResponseGrid = New System.Windows.Forms.TextBox()
        Me.txtShowHideShowbar = New System.Windows.Forms.TextBox()
        Me.txtShowHideConnectionInfo = New System.Windows.Forms.TextBox()
        Me.txtShowHidePresentationWindow = New System.Windows.Forms.TextBox()
        Me.txtShowHideChart = New System.Windows.Forms.TextBox()
        Me.lblSecondarySaveLocation = New System.Windows.Forms.Label()
        Me.txtSecondarySaveLocation = New System.Windows.Forms.TextBox()
        Me.chkAutomaticallyCheckForUpdates = New System.Windows.Forms.CheckBox()
        Me.chkAddInAlwaysLoaded = New System.Windows.Forms.CheckBox()
        Me.chkAllowUserMessaging = New System.Windows.Forms.CheckBox()
        Me.chkAutoSaveSessions = New System.Windows.Forms.CheckBox()
        Me.cboBackupSessionPurge = New System.Windows.Forms.ComboBox()
        Me.lblBackupSessionPurge = New System.Windows.Forms.Label()
        Me.chkBackupSessions = New System.Windows.Forms.CheckBox()
        Me.lblDefaultSaveLocation = New System.Windows.Forms.Label()
        Me.txtDefaultSaveLocation = New System.Windows.Forms.TextBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.chkResetSoftwareOptions = New System.Windows.Forms.CheckBox()
        Me.cboSessionImportBehavior = New System.Windows.Forms.ComboBox()
        Me.lblSessionImportBehavior = New System.Windows.Forms.Label()
        Me.gbxShortcutKeys = New CYVIRO.TTGroupBox()
        Me.btnEditToggleResponses = New CYVIRO.TTButton()
        Me.btnEditStartStopPolling = New CYVIRO.TTButton()
        Me.btnEditShowHideShowbar = New CYVIRO.TTButton()
        Me.btnEditShowHidePresentationWindow = New CYVIRO.TTButton()
        Me.btnShowHideChart = New CYVIRO.TTButton()
        Me.btnEditShowHideConnectionInfo = New CYVIRO.TTButton()
        Me.btnEditShowHideResponseGrid = New CYVIRO.TTButton()
        Me.btnEditPlayPauseCountdownTimer = New CYVIRO.TTButton()
        Me.btnEditShowHideCountdownTimer = New CYVIRO.TTButton()
        Me.btnEditRepollSlide = New CYVIRO.TTButton()
        Me.gbxAdministration = New CYVIRO.TTGroupBox()
        Me.pnlSecondarySave = New System.Windows.Forms.Panel()
        Me.btnClearSecondary = New CYVIRO.TTButton()
        Me.btnBrowseSecondary = New CYVIRO.TTButton()
        Me.btnDefaultSaveLocation = New CYVIRO.TTButton()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.gbxShortcutKeys.SuspendLayout()
        Me.gbxAdministration.SuspendLayout()
        Me.pnlSecondarySave.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 1000
        Me.ToolTip1.ReshowDelay = 1000
        '
        'lblRepollSlideKey
        '
        resources.ApplyResources(Me.lblRepollSlideKey, "lblRepollSlideKey")
        Me.lblRepollSlideKey.Name = "lblRepollSlideKey"
        Me.ToolTip1.SetToolTip(Me.lblRepollSlideKey, resources.GetString("lblRepollSlideKey.ToolTip"))
        '
        'lblShowHideCountdownTimerKey
        '
        resources.ApplyResources(Me.lblShowHideCountdownTimerKey, "lblShowHideCountdownTimerKey")
        Me.lblShowHideCountdownTimerKey.Name = "lblShowHideCountdownTimerKey"
        Me.ToolTip1.SetToolTip(Me.lblShowHideCountdownTimerKey, resources.GetString("lblShowHideCountdownTimerKey.ToolTip"))
        '
        'lblPlayPauseCountdownTimerKey
        '
        resources.ApplyResources(Me.lblPlayPauseCountdownTimerKey, "lblPlayPauseCountdownTimerKey")
        Me.lblPlayPauseCountdownTimerKey.Name = "lblPlayPauseCountdownTimerKey"
        Me.ToolTip1.SetToolTip(Me.lblPlayPauseCountdownTimerKey, resources.GetString("lblPlayPauseCountdownTimerKey.ToolTip"))
        '
        'lblShowHideResponseGridKey
        '
        resources.ApplyResources(Me.lblShowHideResponseGridKey, "lblShowHideResponseGridKey")
        Me.lblShowHideResponseGridKey.Name = "lblShowHideResponseGridKey"
        Me.ToolTip1.SetToolTip(Me.lblShowHideResponseGridKey, resources.GetString("lblShowHideResponseGridKey.ToolTip"))
        '
        'lblShowHideConnectionInfo
        '
        resources.ApplyResources(Me.lblShowHideConnectionInfo, "lblShowHideConnectionInfo")
        Me.lblShowHideConnectionInfo.Name = "lblShowHideConnectionInfo"
        Me.ToolTip1.SetToolTip(Me.lblShowHideConnectionInfo, resources.GetString("lblShowHideConnectionInfo.ToolTip"))
        '
        'lblShowHideChartKey
        '
        resources.ApplyResources(Me.lblShowHideChartKey, "lblShowHideChartKey")
        Me.lblShowHideChartKey.Name = "lblShowHideChartKey"
        Me.ToolTip1.SetToolTip(Me.lblShowHideChartKey, resources.GetString("lblShowHideChartKey.ToolTip"))
        '
        'lblShowHidePresentationWindowKey
        '
        resources.ApplyResources(Me.lblShowHidePresentationWindowKey, "lblShowHidePresentationWindowKey")
        Me.lblShowHidePresentationWindowKey.Name = "lblShowHidePresentationWindowKey"
        Me.ToolTip1.SetToolTip(Me.lblShowHidePresentationWindowKey, resources.GetString("lblShowHidePresentationWindowKey.ToolTip"))
        '
        'lblShowHideShowbarKey
        '
        resources.ApplyResources(Me.lblShowHideShowbarKey, "lblShowHideShowbarKey")
        Me.lblShowHideShowbarKey.Name = "lblShowHideShowbarKey"
        Me.ToolTip1.SetToolTip(Me.lblShowHideShowbarKey, resources.GetString("lblShowHideShowbarKey.ToolTip"))
        '
        'lblStartStopPolling
        '
        resources.ApplyResources(Me.lblStartStopPolling, "lblStartStopPolling")
        Me.lblStartStopPolling.Name = "lblStartStopPolling"
        Me.ToolTip1.SetToolTip(Me.lblStartStopPolling, resources.GetString("lblStartStopPolling.ToolTip"))
        '
        'lblToggleResponsesKey
        '
        resources.ApplyResources(Me.lblToggleResponsesKey, "lblToggleResponsesKey")
        Me.lblToggleResponsesKey.Name = "lblToggleResponsesKey"
        Me.ToolTip1.SetToolTip(Me.lblToggleResponsesKey, resources.GetString("lblToggleResponsesKey.ToolTip"))
        '
        'txtRepollSlide
        '
        resources.ApplyResources(Me.txtRepollSlide, "txtRepollSlide")
        Me.txtRepollSlide.Name = "txtRepollSlide"
        Me.txtRepollSlide.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtRepollSlide, resources.GetString("txtRepollSlide.ToolTip"))
        '
        'txtShowHideCountdownTimer
        '
        resources.ApplyResources(Me.txtShowHideCountdownTimer, "txtShowHideCountdownTimer")
        Me.txtShowHideCountdownTimer.Name = "txtShowHideCountdownTimer"
        Me.txtShowHideCountdownTimer.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtShowHideCountdownTimer, resources.GetString("txtShowHideCountdownTimer.ToolTip"))
        '
        'txtToggleResponses
        '
        resources.ApplyResources(Me.txtToggleResponses, "txtToggleResponses")
        Me.txtToggleResponses.Name = "txtToggleResponses"
        Me.txtToggleResponses.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtToggleResponses, resources.GetString("txtToggleResponses.ToolTip"))
        '
        'txtPlayPauseCountdownTimer
        '
        resources.ApplyResources(Me.txtPlayPauseCountdownTimer, "txtPlayPauseCountdownTimer")
        Me.txtPlayPauseCountdownTimer.Name = "txtPlayPauseCountdownTimer"
        Me.txtPlayPauseCountdownTimer.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtPlayPauseCountdownTimer, resources.GetString("txtPlayPauseCountdownTimer.ToolTip"))
        '
        'txtStartStopPolling
        '
        resources.ApplyResources(Me.txtStartStopPolling, "txtStartStopPolling")
        Me.txtStartStopPolling.Name = "txtStartStopPolling"
        Me.txtStartStopPolling.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtStartStopPolling, resources.GetString("txtStartStopPolling.ToolTip"))
        '
        'txtShowHideResponseGrid
        '
        resources.ApplyResources(Me.txtShowHideResponseGrid, "txtShowHideResponseGrid")
        Me.txtShowHideResponseGrid.Name = "txtShowHideResponseGrid"
        Me.txtShowHideResponseGrid.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtShowHideResponseGrid, resources.GetString("txtShowHideResponseGrid.ToolTip"))
        '
        'txtShowHideShowbar
        '
        resources.ApplyResources(Me.txtShowHideShowbar, "txtShowHideShowbar")
        Me.txtShowHideShowbar.Name = "txtShowHideShowbar"
        Me.txtShowHideShowbar.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtShowHideShowbar, resources.GetString("txtShowHideShowbar.ToolTip"))
        '
        'txtShowHideConnectionInfo
        '
        resources.ApplyResources(Me.txtShowHideConnectionInfo, "txtShowHideConnectionInfo")
        Me.txtShowHideConnectionInfo.Name = "txtShowHideConnectionInfo"
        Me.txtShowHideConnectionInfo.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtShowHideConnectionInfo, resources.GetString("txtShowHideConnectionInfo.ToolTip"))
        '
        'txtShowHidePresentationWindow
        '
        resources.ApplyResources(Me.txtShowHidePresentationWindow, "txtShowHidePresentationWindow")
        Me.txtShowHidePresentationWindow.Name = "txtShowHidePresentationWindow"
        Me.txtShowHidePresentationWindow.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtShowHidePresentationWindow, resources.GetString("txtShowHidePresentationWindow.ToolTip"))
        '
        'txtShowHideChart
        '
        resources.ApplyResources(Me.txtShowHideChart, "txtShowHideChart")
        Me.txtShowHideChart.Name = "txtShowHideChart"
        Me.txtShowHideChart.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtShowHideChart, resources.GetString("txtShowHideChart.ToolTip"))
        '
        'lblSecondarySaveLocation
        '
        resources.ApplyResources(Me.lblSecondarySaveLocation, "lblSecondarySaveLocation")
        Me.lblSecondarySaveLocation.Name = "lblSecondarySaveLocation"
        Me.ToolTip1.SetToolTip(Me.lblSecondarySaveLocation, resources.GetString("lblSecondarySaveLocation.ToolTip"))
        '
        'txtSecondarySaveLocation
        '
        resources.ApplyResources(Me.txtSecondarySaveLocation, "txtSecondarySaveLocation")
        Me.txtSecondarySaveLocation.Name = "txtSecondarySaveLocation"
        Me.txtSecondarySaveLocation.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtSecondarySaveLocation, resources.GetString("txtSecondarySaveLocation.ToolTip"))
        '
        'chkAutomaticallyCheckForUpdates
        '
        resources.ApplyResources(Me.chkAutomaticallyCheckForUpdates, "chkAutomaticallyCheckForUpdates")
        Me.chkAutomaticallyCheckForUpdates.Name = "chkAutomaticallyCheckForUpdates"
        Me.ToolTip1.SetToolTip(Me.chkAutomaticallyCheckForUpdates, resources.GetString("chkAutomaticallyCheckForUpdates.ToolTip"))
        Me.chkAutomaticallyCheckForUpdates.UseVisualStyleBackColor = True
        '
        'chkAddInAlwaysLoaded
        '
        resources.ApplyResources(Me.chkAddInAlwaysLoaded, "chkAddInAlwaysLoaded")
        Me.chkAddInAlwaysLoaded.Name = "chkAddInAlwaysLoaded"
        Me.ToolTip1.SetToolTip(Me.chkAddInAlwaysLoaded, resources.GetString("chkAddInAlwaysLoaded.ToolTip"))
        Me.chkAddInAlwaysLoaded.UseVisualStyleBackColor = True
        '
        'chkAllowUserMessaging
        '
        resources.ApplyResources(Me.chkAllowUserMessaging, "chkAllowUserMessaging")
        Me.chkAllowUserMessaging.Name = "chkAllowUserMessaging"
        Me.ToolTip1.SetToolTip(Me.chkAllowUserMessaging, resources.GetString("chkAllowUserMessaging.ToolTip"))
        Me.chkAllowUserMessaging.UseVisualStyleBackColor = True
        '
        'chkAutoSaveSessions
        '
        resources.ApplyResources(Me.chkAutoSaveSessions, "chkAutoSaveSessions")
        Me.chkAutoSaveSessions.Name = "chkAutoSaveSessions"
        Me.ToolTip1.SetToolTip(Me.chkAutoSaveSessions, resources.GetString("chkAutoSaveSessions.ToolTip"))
        Me.chkAutoSaveSessions.UseVisualStyleBackColor = True
        '
        'cboBackupSessionPurge
        '
        resources.ApplyResources(Me.cboBackupSessionPurge, "cboBackupSessionPurge")
        Me.cboBackupSessionPurge.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBackupSessionPurge.FormattingEnabled = True
        Me.cboBackupSessionPurge.Name = "cboBackupSessionPurge"
        Me.ToolTip1.SetToolTip(Me.cboBackupSessionPurge, resources.GetString("cboBackupSessionPurge.ToolTip"))
        '
        'lblBackupSessionPurge
        '
        resources.ApplyResources(Me.lblBackupSessionPurge, "lblBackupSessionPurge")
        Me.lblBackupSessionPurge.BackColor = System.Drawing.Color.Transparent
        Me.lblBackupSessionPurge.Name = "lblBackupSessionPurge"
        Me.ToolTip1.SetToolTip(Me.lblBackupSessionPurge, resources.GetString("lblBackupSessionPurge.ToolTip"))
        '
        'chkBackupSessions
        '
        resources.ApplyResources(Me.chkBackupSessions, "chkBackupSessions")
        Me.chkBackupSessions.Name = "chkBackupSessions"
        Me.ToolTip1.SetToolTip(Me.chkBackupSessions, resources.GetString("chkBackupSessions.ToolTip"))
        Me.chkBackupSessions.UseVisualStyleBackColor = True
        '
        'lblDefaultSaveLocation
        '
        resources.ApplyResources(Me.lblDefaultSaveLocation, "lblDefaultSaveLocation")
        Me.lblDefaultSaveLocation.Name = "lblDefaultSaveLocation"
        Me.ToolTip1.SetToolTip(Me.lblDefaultSaveLocation, resources.GetString("lblDefaultSaveLocation.ToolTip"))
        '
        'txtDefaultSaveLocation
        '
        resources.ApplyResources(Me.txtDefaultSaveLocation, "txtDefaultSaveLocation")
        Me.txtDefaultSaveLocation.Name = "txtDefaultSaveLocation"
        Me.txtDefaultSaveLocation.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtDefaultSaveLocation, resources.GetString("txtDefaultSaveLocation.ToolTip"))
        '
        'lblLanguage
        '
        resources.ApplyResources(Me.lblLanguage, "lblLanguage")
        Me.lblLanguage.Name = "lblLanguage"
        Me.ToolTip1.SetToolTip(Me.lblLanguage, resources.GetString("lblLanguage.ToolTip"))
        '
        'cboLanguage
        '
        resources.ApplyResources(Me.cboLanguage, "cboLanguage")
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Name = "cboLanguage"
        Me.ToolTip1.SetToolTip(Me.cboLanguage, resources.GetString("cboLanguage.ToolTip"))
        '
        'chkResetSoftwareOptions
        '
        resources.ApplyResources(Me.chkResetSoftwareOptions, "chkResetSoftwareOptions")
        Me.chkResetSoftwareOptions.Name = "chkResetSoftwareOptions"
        Me.ToolTip1.SetToolTip(Me.chkResetSoftwareOptions, resources.GetString("chkResetSoftwareOptions.ToolTip"))
        Me.chkResetSoftwareOptions.UseVisualStyleBackColor = True
        '
        'cboSessionImportBehavior
        '
        resources.ApplyResources(Me.cboSessionImportBehavior, "cboSessionImportBehavior")
        Me.cboSessionImportBehavior.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSessionImportBehavior.DropDownWidth = 270
        Me.cboSessionImportBehavior.FormattingEnabled = True
        Me.cboSessionImportBehavior.Name = "cboSessionImportBehavior"
        Me.ToolTip1.SetToolTip(Me.cboSessionImportBehavior, resources.GetString("cboSessionImportBehavior.ToolTip"))
        '
        'lblSessionImportBehavior
        '
        resources.ApplyResources(Me.lblSessionImportBehavior, "lblSessionImportBehavior")
        Me.lblSessionImportBehavior.BackColor = System.Drawing.Color.Transparent
        Me.lblSessionImportBehavior.Name = "lblSessionImportBehavior"
        Me.ToolTip1.SetToolTip(Me.lblSessionImportBehavior, resources.GetString("lblSessionImportBehavior.ToolTip"))
        '
        'gbxShortcutKeys
        '
        resources.ApplyResources(Me.gbxShortcutKeys, "gbxShortcutKeys")
        Me.gbxShortcutKeys.BackColor = System.Drawing.Color.Transparent
        Me.gbxShortcutKeys.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxShortcutKeys.BorderThickness = 1
        Me.gbxShortcutKeys.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxShortcutKeys.Controls.Add(Me.lblRepollSlideKey)
        Me.gbxShortcutKeys.Controls.Add(Me.lblShowHideCountdownTimerKey)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditToggleResponses)
        Me.gbxShortcutKeys.Controls.Add(Me.lblPlayPauseCountdownTimerKey)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditStartStopPolling)
        Me.gbxShortcutKeys.Controls.Add(Me.lblShowHideResponseGridKey)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditShowHideShowbar)
        Me.gbxShortcutKeys.Controls.Add(Me.lblShowHideConnectionInfo)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditShowHidePresentationWindow)
        Me.gbxShortcutKeys.Controls.Add(Me.lblShowHideChartKey)
        Me.gbxShortcutKeys.Controls.Add(Me.btnShowHideChart)
        Me.gbxShortcutKeys.Controls.Add(Me.lblShowHidePresentationWindowKey)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditShowHideConnectionInfo)
        Me.gbxShortcutKeys.Controls.Add(Me.lblShowHideShowbarKey)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditShowHideResponseGrid)
        Me.gbxShortcutKeys.Controls.Add(Me.lblStartStopPolling)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditPlayPauseCountdownTimer)
        Me.gbxShortcutKeys.Controls.Add(Me.lblToggleResponsesKey)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditShowHideCountdownTimer)
        Me.gbxShortcutKeys.Controls.Add(Me.txtRepollSlide)
        Me.gbxShortcutKeys.Controls.Add(Me.btnEditRepollSlide)
        Me.gbxShortcutKeys.Controls.Add(Me.txtShowHideCountdownTimer)
        Me.gbxShortcutKeys.Controls.Add(Me.txtToggleResponses)
        Me.gbxShortcutKeys.Controls.Add(Me.txtPlayPauseCountdownTimer)
        Me.gbxShortcutKeys.Controls.Add(Me.txtStartStopPolling)
        Me.gbxShortcutKeys.Controls.Add(Me.txtShowHideResponseGrid)
        Me.gbxShortcutKeys.Controls.Add(Me.txtShowHideShowbar)
        Me.gbxShortcutKeys.Controls.Add(Me.txtShowHideConnectionInfo)
        Me.gbxShortcutKeys.Controls.Add(Me.txtShowHidePresentationWindow)
        Me.gbxShortcutKeys.Controls.Add(Me.txtShowHideChart)
        Me.gbxShortcutKeys.CornerRadius = 12
        Me.gbxShortcutKeys.DrawGradientBox = False
        Me.gbxShortcutKeys.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxShortcutKeys.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxShortcutKeys.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxShortcutKeys.Name = "gbxShortcutKeys"
        Me.gbxShortcutKeys.TabStop = False
        Me.gbxShortcutKeys.TextBackColor = System.Drawing.Color.White
        Me.gbxShortcutKeys.TitleInBorder = False
        '
        'btnEditToggleResponses
        '
        resources.ApplyResources(Me.btnEditToggleResponses, "btnEditToggleResponses")
        Me.btnEditToggleResponses.AntiAlias = False
        Me.btnEditToggleResponses.AsHyperlink = False
        Me.btnEditToggleResponses.AutoAdjustImageColor = True
        Me.btnEditToggleResponses.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditToggleResponses.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditToggleResponses.ButtonAlpha = 255
        Me.btnEditToggleResponses.CornerRadius = 7
        Me.btnEditToggleResponses.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditToggleResponses.DrawBGColor = False
        Me.btnEditToggleResponses.DropDownContextMenuStrip = Nothing
        Me.btnEditToggleResponses.Highlight = True
        Me.btnEditToggleResponses.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditToggleResponses.Image = Nothing
        Me.btnEditToggleResponses.Name = "btnEditToggleResponses"
        Me.btnEditToggleResponses.Selected = False
        Me.btnEditToggleResponses.ShowFocus = True
        Me.btnEditToggleResponses.Toggleable = False
        Me.btnEditToggleResponses.UseDarkStyle = False
        Me.btnEditToggleResponses.UseTPStyle = True
        '
        'btnEditStartStopPolling
        '
        resources.ApplyResources(Me.btnEditStartStopPolling, "btnEditStartStopPolling")
        Me.btnEditStartStopPolling.AntiAlias = False
        Me.btnEditStartStopPolling.AsHyperlink = False
        Me.btnEditStartStopPolling.AutoAdjustImageColor = True
        Me.btnEditStartStopPolling.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditStartStopPolling.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditStartStopPolling.ButtonAlpha = 255
        Me.btnEditStartStopPolling.CornerRadius = 7
        Me.btnEditStartStopPolling.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditStartStopPolling.DrawBGColor = False
        Me.btnEditStartStopPolling.DropDownContextMenuStrip = Nothing
        Me.btnEditStartStopPolling.Highlight = True
        Me.btnEditStartStopPolling.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditStartStopPolling.Image = Nothing
        Me.btnEditStartStopPolling.Name = "btnEditStartStopPolling"
        Me.btnEditStartStopPolling.Selected = False
        Me.btnEditStartStopPolling.ShowFocus = True
        Me.btnEditStartStopPolling.Toggleable = False
        Me.btnEditStartStopPolling.UseDarkStyle = False
        Me.btnEditStartStopPolling.UseTPStyle = True
        '
        'btnEditShowHideShowbar
        '
        resources.ApplyResources(Me.btnEditShowHideShowbar, "btnEditShowHideShowbar")
        Me.btnEditShowHideShowbar.AntiAlias = False
        Me.btnEditShowHideShowbar.AsHyperlink = False
        Me.btnEditShowHideShowbar.AutoAdjustImageColor = True
        Me.btnEditShowHideShowbar.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditShowHideShowbar.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditShowHideShowbar.ButtonAlpha = 255
        Me.btnEditShowHideShowbar.CornerRadius = 7
        Me.btnEditShowHideShowbar.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditShowHideShowbar.DrawBGColor = False
        Me.btnEditShowHideShowbar.DropDownContextMenuStrip = Nothing
        Me.btnEditShowHideShowbar.Highlight = True
        Me.btnEditShowHideShowbar.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditShowHideShowbar.Image = Nothing
        Me.btnEditShowHideShowbar.Name = "btnEditShowHideShowbar"
        Me.btnEditShowHideShowbar.Selected = False
        Me.btnEditShowHideShowbar.ShowFocus = True
        Me.btnEditShowHideShowbar.Toggleable = False
        Me.btnEditShowHideShowbar.UseDarkStyle = False
        Me.btnEditShowHideShowbar.UseTPStyle = True
        '
        'btnEditShowHidePresentationWindow
        '
        resources.ApplyResources(Me.btnEditShowHidePresentationWindow, "btnEditShowHidePresentationWindow")
        Me.btnEditShowHidePresentationWindow.AntiAlias = False
        Me.btnEditShowHidePresentationWindow.AsHyperlink = False
        Me.btnEditShowHidePresentationWindow.AutoAdjustImageColor = True
        Me.btnEditShowHidePresentationWindow.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditShowHidePresentationWindow.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditShowHidePresentationWindow.ButtonAlpha = 255
        Me.btnEditShowHidePresentationWindow.CornerRadius = 7
        Me.btnEditShowHidePresentationWindow.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditShowHidePresentationWindow.DrawBGColor = False
        Me.btnEditShowHidePresentationWindow.DropDownContextMenuStrip = Nothing
        Me.btnEditShowHidePresentationWindow.Highlight = True
        Me.btnEditShowHidePresentationWindow.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditShowHidePresentationWindow.Image = Nothing
        Me.btnEditShowHidePresentationWindow.Name = "btnEditShowHidePresentationWindow"
        Me.btnEditShowHidePresentationWindow.Selected = False
        Me.btnEditShowHidePresentationWindow.ShowFocus = True
        Me.btnEditShowHidePresentationWindow.Toggleable = False
        Me.btnEditShowHidePresentationWindow.UseDarkStyle = False
        Me.btnEditShowHidePresentationWindow.UseTPStyle = True
        '
        'btnShowHideChart
        '
        resources.ApplyResources(Me.btnShowHideChart, "btnShowHideChart")
        Me.btnShowHideChart.AntiAlias = False
        Me.btnShowHideChart.AsHyperlink = False
        Me.btnShowHideChart.AutoAdjustImageColor = True
        Me.btnShowHideChart.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnShowHideChart.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnShowHideChart.ButtonAlpha = 255
        Me.btnShowHideChart.CornerRadius = 7
        Me.btnShowHideChart.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnShowHideChart.DrawBGColor = False
        Me.btnShowHideChart.DropDownContextMenuStrip = Nothing
        Me.btnShowHideChart.Highlight = True
        Me.btnShowHideChart.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnShowHideChart.Image = Nothing
        Me.btnShowHideChart.Name = "btnShowHideChart"
        Me.btnShowHideChart.Selected = False
        Me.btnShowHideChart.ShowFocus = True
        Me.btnShowHideChart.Toggleable = False
        Me.btnShowHideChart.UseDarkStyle = False
        Me.btnShowHideChart.UseTPStyle = True
        '
        'btnEditShowHideConnectionInfo
        '
        resources.ApplyResources(Me.btnEditShowHideConnectionInfo, "btnEditShowHideConnectionInfo")
        Me.btnEditShowHideConnectionInfo.AntiAlias = False
        Me.btnEditShowHideConnectionInfo.AsHyperlink = False
        Me.btnEditShowHideConnectionInfo.AutoAdjustImageColor = True
        Me.btnEditShowHideConnectionInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditShowHideConnectionInfo.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditShowHideConnectionInfo.ButtonAlpha = 255
        Me.btnEditShowHideConnectionInfo.CornerRadius = 7
        Me.btnEditShowHideConnectionInfo.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditShowHideConnectionInfo.DrawBGColor = False
        Me.btnEditShowHideConnectionInfo.DropDownContextMenuStrip = Nothing
        Me.btnEditShowHideConnectionInfo.Highlight = True
        Me.btnEditShowHideConnectionInfo.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditShowHideConnectionInfo.Image = Nothing
        Me.btnEditShowHideConnectionInfo.Name = "btnEditShowHideConnectionInfo"
        Me.btnEditShowHideConnectionInfo.Selected = False
        Me.btnEditShowHideConnectionInfo.ShowFocus = True
        Me.btnEditShowHideConnectionInfo.Toggleable = False
        Me.btnEditShowHideConnectionInfo.UseDarkStyle = False
        Me.btnEditShowHideConnectionInfo.UseTPStyle = True
        '
        'btnEditShowHideResponseGrid
        '
        resources.ApplyResources(Me.btnEditShowHideResponseGrid, "btnEditShowHideResponseGrid")
        Me.btnEditShowHideResponseGrid.AntiAlias = False
        Me.btnEditShowHideResponseGrid.AsHyperlink = False
        Me.btnEditShowHideResponseGrid.AutoAdjustImageColor = True
        Me.btnEditShowHideResponseGrid.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditShowHideResponseGrid.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditShowHideResponseGrid.ButtonAlpha = 255
        Me.btnEditShowHideResponseGrid.CornerRadius = 7
        Me.btnEditShowHideResponseGrid.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditShowHideResponseGrid.DrawBGColor = False
        Me.btnEditShowHideResponseGrid.DropDownContextMenuStrip = Nothing
        Me.btnEditShowHideResponseGrid.Highlight = True
        Me.btnEditShowHideResponseGrid.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditShowHideResponseGrid.Image = Nothing
        Me.btnEditShowHideResponseGrid.Name = "btnEditShowHideResponseGrid"
        Me.btnEditShowHideResponseGrid.Selected = False
        Me.btnEditShowHideResponseGrid.ShowFocus = True
        Me.btnEditShowHideResponseGrid.Toggleable = False
        Me.btnEditShowHideResponseGrid.UseDarkStyle = False
        Me.btnEditShowHideResponseGrid.UseTPStyle = True
        '
        'btnEditPlayPauseCountdownTimer
        '
        resources.ApplyResources(Me.btnEditPlayPauseCountdownTimer, "btnEditPlayPauseCountdownTimer")
        Me.btnEditPlayPauseCountdownTimer.AntiAlias = False
        Me.btnEditPlayPauseCountdownTimer.AsHyperlink = False
        Me.btnEditPlayPauseCountdownTimer.AutoAdjustImageColor = True
        Me.btnEditPlayPauseCountdownTimer.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditPlayPauseCountdownTimer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditPlayPauseCountdownTimer.ButtonAlpha = 255
        Me.btnEditPlayPauseCountdownTimer.CornerRadius = 7
        Me.btnEditPlayPauseCountdownTimer.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditPlayPauseCountdownTimer.DrawBGColor = False
        Me.btnEditPlayPauseCountdownTimer.DropDownContextMenuStrip = Nothing
        Me.btnEditPlayPauseCountdownTimer.Highlight = True
        Me.btnEditPlayPauseCountdownTimer.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditPlayPauseCountdownTimer.Image = Nothing
        Me.btnEditPlayPauseCountdownTimer.Name = "btnEditPlayPauseCountdownTimer"
        Me.btnEditPlayPauseCountdownTimer.Selected = False
        Me.btnEditPlayPauseCountdownTimer.ShowFocus = True
        Me.btnEditPlayPauseCountdownTimer.Toggleable = False
        Me.btnEditPlayPauseCountdownTimer.UseDarkStyle = False
        Me.btnEditPlayPauseCountdownTimer.UseTPStyle = True
        '
        'btnEditShowHideCountdownTimer
        '
        resources.ApplyResources(Me.btnEditShowHideCountdownTimer, "btnEditShowHideCountdownTimer")
        Me.btnEditShowHideCountdownTimer.AntiAlias = False
        Me.btnEditShowHideCountdownTimer.AsHyperlink = False
        Me.btnEditShowHideCountdownTimer.AutoAdjustImageColor = True
        Me.btnEditShowHideCountdownTimer.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditShowHideCountdownTimer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditShowHideCountdownTimer.ButtonAlpha = 255
        Me.btnEditShowHideCountdownTimer.CornerRadius = 7
        Me.btnEditShowHideCountdownTimer.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditShowHideCountdownTimer.DrawBGColor = False
        Me.btnEditShowHideCountdownTimer.DropDownContextMenuStrip = Nothing
        Me.btnEditShowHideCountdownTimer.Highlight = True
        Me.btnEditShowHideCountdownTimer.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditShowHideCountdownTimer.Image = Nothing
        Me.btnEditShowHideCountdownTimer.Name = "btnEditShowHideCountdownTimer"
        Me.btnEditShowHideCountdownTimer.Selected = False
        Me.btnEditShowHideCountdownTimer.ShowFocus = True
        Me.btnEditShowHideCountdownTimer.Toggleable = False
        Me.btnEditShowHideCountdownTimer.UseDarkStyle = False
        Me.btnEditShowHideCountdownTimer.UseTPStyle = True
        '
        'btnEditRepollSlide
        '
        resources.ApplyResources(Me.btnEditRepollSlide, "btnEditRepollSlide")
        Me.btnEditRepollSlide.AntiAlias = False
        Me.btnEditRepollSlide.AsHyperlink = False
        Me.btnEditRepollSlide.AutoAdjustImageColor = True
        Me.btnEditRepollSlide.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditRepollSlide.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditRepollSlide.ButtonAlpha = 255
        Me.btnEditRepollSlide.CornerRadius = 7
        Me.btnEditRepollSlide.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditRepollSlide.DrawBGColor = False
        Me.btnEditRepollSlide.DropDownContextMenuStrip = Nothing
        Me.btnEditRepollSlide.Highlight = True
        Me.btnEditRepollSlide.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditRepollSlide.Image = Nothing
        Me.btnEditRepollSlide.Name = "btnEditRepollSlide"
        Me.btnEditRepollSlide.Selected = False
        Me.btnEditRepollSlide.ShowFocus = True
        Me.btnEditRepollSlide.Toggleable = False
        Me.btnEditRepollSlide.UseDarkStyle = False
        Me.btnEditRepollSlide.UseTPStyle = True
        '
        'gbxAdministration
        '
        resources.ApplyResources(Me.gbxAdministration, "gbxAdministration")
        Me.gbxAdministration.BackColor = System.Drawing.Color.Transparent
        Me.gbxAdministration.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxAdministration.BorderThickness = 1
        Me.gbxAdministration.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxAdministration.Controls.Add(Me.pnlSecondarySave)
        Me.gbxAdministration.Controls.Add(Me.chkAutomaticallyCheckForUpdates)
        Me.gbxAdministration.Controls.Add(Me.chkAddInAlwaysLoaded)
        Me.gbxAdministration.Controls.Add(Me.chkAllowUserMessaging)
        Me.gbxAdministration.Controls.Add(Me.chkAutoSaveSessions)
        Me.gbxAdministration.Controls.Add(Me.cboBackupSessionPurge)
        Me.gbxAdministration.Controls.Add(Me.lblBackupSessionPurge)
        Me.gbxAdministration.Controls.Add(Me.chkBackupSessions)
        Me.gbxAdministration.Controls.Add(Me.lblDefaultSaveLocation)
        Me.gbxAdministration.Controls.Add(Me.txtDefaultSaveLocation)
        Me.gbxAdministration.Controls.Add(Me.btnDefaultSaveLocation)
        Me.gbxAdministration.Controls.Add(Me.lblLanguage)
        Me.gbxAdministration.Controls.Add(Me.cboLanguage)
        Me.gbxAdministration.Controls.Add(Me.chkResetSoftwareOptions)
        Me.gbxAdministration.Controls.Add(Me.lblDays)
        Me.gbxAdministration.Controls.Add(Me.cboSessionImportBehavior)
        Me.gbxAdministration.Controls.Add(Me.lblSessionImportBehavior)
        Me.gbxAdministration.CornerRadius = 12
        Me.gbxAdministration.DrawGradientBox = False
        Me.gbxAdministration.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxAdministration.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxAdministration.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxAdministration.Name = "gbxAdministration"
        Me.gbxAdministration.TabStop = False
        Me.gbxAdministration.TextBackColor = System.Drawing.Color.White
        Me.gbxAdministration.TitleInBorder = False
        '
        'pnlSecondarySave
        '
        resources.ApplyResources(Me.pnlSecondarySave, "pnlSecondarySave")
        Me.pnlSecondarySave.BackColor = System.Drawing.Color.Transparent
        Me.pnlSecondarySave.Controls.Add(Me.btnClearSecondary)
        Me.pnlSecondarySave.Controls.Add(Me.lblSecondarySaveLocation)
        Me.pnlSecondarySave.Controls.Add(Me.txtSecondarySaveLocation)
        Me.pnlSecondarySave.Controls.Add(Me.btnBrowseSecondary)
        Me.pnlSecondarySave.Name = "pnlSecondarySave"
        '
        'btnClearSecondary
        '
        resources.ApplyResources(Me.btnClearSecondary, "btnClearSecondary")
        Me.btnClearSecondary.AntiAlias = False
        Me.btnClearSecondary.AsHyperlink = False
        Me.btnClearSecondary.AutoAdjustImageColor = True
        Me.btnClearSecondary.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnClearSecondary.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClearSecondary.ButtonAlpha = 255
        Me.btnClearSecondary.CornerRadius = 7
        Me.btnClearSecondary.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnClearSecondary.DrawBGColor = False
        Me.btnClearSecondary.DropDownContextMenuStrip = Nothing
        Me.btnClearSecondary.Highlight = True
        Me.btnClearSecondary.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnClearSecondary.Image = Nothing
        Me.btnClearSecondary.Name = "btnClearSecondary"
        Me.btnClearSecondary.Selected = False
        Me.btnClearSecondary.ShowFocus = True
        Me.btnClearSecondary.Toggleable = False
        Me.btnClearSecondary.UseDarkStyle = False
        Me.btnClearSecondary.UseTPStyle = True
        '
        'btnBrowseSecondary
        '
        resources.ApplyResources(Me.btnBrowseSecondary, "btnBrowseSecondary")
        Me.btnBrowseSecondary.AntiAlias = False
        Me.btnBrowseSecondary.AsHyperlink = False
        Me.btnBrowseSecondary.AutoAdjustImageColor = True
        Me.btnBrowseSecondary.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnBrowseSecondary.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnBrowseSecondary.ButtonAlpha = 255
        Me.btnBrowseSecondary.CornerRadius = 7
        Me.btnBrowseSecondary.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnBrowseSecondary.DrawBGColor = False
        Me.btnBrowseSecondary.DropDownContextMenuStrip = Nothing
        Me.btnBrowseSecondary.Highlight = True
        Me.btnBrowseSecondary.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnBrowseSecondary.Image = Nothing
        Me.btnBrowseSecondary.Name = "btnBrowseSecondary"
        Me.btnBrowseSecondary.Selected = False
        Me.btnBrowseSecondary.ShowFocus = True
        Me.btnBrowseSecondary.Toggleable = False
        Me.btnBrowseSecondary.UseDarkStyle = False
        Me.btnBrowseSecondary.UseTPStyle = True
        '
        'btnDefaultSaveLocation
        '
        resources.ApplyResources(Me.btnDefaultSaveLocation, "btnDefaultSaveLocation")
        Me.btnDefaultSaveLocation.AntiAlias = False
        Me.btnDefaultSaveLocation.AsHyperlink = False
        Me.btnDefaultSaveLocation.AutoAdjustImageColor = True
        Me.btnDefaultSaveLocation.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnDefaultSaveLocation.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDefaultSaveLocation.ButtonAlpha = 255
        Me.btnDefaultSaveLocation.CornerRadius = 7
        Me.btnDefaultSaveLocation.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnDefaultSaveLocation.DrawBGColor = False
        Me.btnDefaultSaveLocation.DropDownContextMenuStrip = Nothing
        Me.btnDefaultSaveLocation.Highlight = True
        Me.btnDefaultSaveLocation.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnDefaultSaveLocation.Image = Nothing
        Me.btnDefaultSaveLocation.Name = "btnDefaultSaveLocation"
        Me.btnDefaultSaveLocation.Selected = False
        Me.btnDefaultSaveLocation.ShowFocus = True
        Me.btnDefaultSaveLocation.Toggleable = False
        Me.btnDefaultSaveLocation.UseDarkStyle = False
        Me.btnDefaultSaveLocation.UseTPStyle = True
        '
        'lblDays
        '
        resources.ApplyResources(Me.lblDays, "lblDays")
        Me.lblDays.Name = "lblDays"
        '
        'TTSoftwareSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.gbxShortcutKeys)
        Me.Controls.Add(Me.gbxAdministration)
        Me.Name = "TTSoftwareSettings"
        Me.gbxShortcutKeys.ResumeLayout(False)
        Me.gbxShortcutKeys.PerformLayout()
        Me.gbxAdministration.ResumeLayout(False)
        Me.gbxAdministration.PerformLayout()
        Me.pnlSecondarySave.ResumeLayout(False)
        Me.pnlSecondarySave.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkAddInAlwaysLoaded As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowUserMessaging As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoSaveSessions As System.Windows.Forms.CheckBox
    Friend WithEvents cboBackupSessionPurge As System.Windows.Forms.ComboBox
    Friend WithEvents lblBackupSessionPurge As System.Windows.Forms.Label
    Friend WithEvents chkBackupSessions As System.Windows.Forms.CheckBox
    Friend WithEvents btnDefaultSaveLocation As CYVIRO.TTButton
    Friend WithEvents txtDefaultSaveLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblDefaultSaveLocation As System.Windows.Forms.Label
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents chkResetSoftwareOptions As System.Windows.Forms.CheckBox
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents lblSessionImportBehavior As System.Windows.Forms.Label
    Friend WithEvents cboSessionImportBehavior As System.Windows.Forms.ComboBox
    Friend WithEvents lblRepollSlideKey As System.Windows.Forms.Label
    Friend WithEvents lblShowHideCountdownTimerKey As System.Windows.Forms.Label
    Friend WithEvents lblPlayPauseCountdownTimerKey As System.Windows.Forms.Label
    Friend WithEvents lblShowHideChartKey As System.Windows.Forms.Label
    Friend WithEvents lblShowHideConnectionInfo As System.Windows.Forms.Label
    Friend WithEvents lblShowHideResponseGridKey As System.Windows.Forms.Label
    Friend WithEvents lblStartStopPolling As System.Windows.Forms.Label
    Friend WithEvents lblShowHideShowbarKey As System.Windows.Forms.Label
    Friend WithEvents lblShowHidePresentationWindowKey As System.Windows.Forms.Label
    Friend WithEvents lblToggleResponsesKey As System.Windows.Forms.Label
    Friend WithEvents txtRepollSlide As System.Windows.Forms.TextBox
    Friend WithEvents txtShowHideCountdownTimer As System.Windows.Forms.TextBox
    Friend WithEvents txtShowHideResponseGrid As System.Windows.Forms.TextBox
    Friend WithEvents txtPlayPauseCountdownTimer As System.Windows.Forms.TextBox
    Friend WithEvents txtShowHideShowbar As System.Windows.Forms.TextBox
    Friend WithEvents txtShowHidePresentationWindow As System.Windows.Forms.TextBox
    Friend WithEvents txtShowHideChart As System.Windows.Forms.TextBox
    Friend WithEvents txtShowHideConnectionInfo As System.Windows.Forms.TextBox
    Friend WithEvents txtToggleResponses As System.Windows.Forms.TextBox
    Friend WithEvents txtStartStopPolling As System.Windows.Forms.TextBox
    Friend WithEvents btnEditRepollSlide As CYVIRO.TTButton
    Friend WithEvents btnEditShowHideCountdownTimer As CYVIRO.TTButton
    Friend WithEvents btnEditShowHideResponseGrid As CYVIRO.TTButton
    Friend WithEvents btnEditPlayPauseCountdownTimer As CYVIRO.TTButton
    Friend WithEvents btnEditShowHideShowbar As CYVIRO.TTButton
    Friend WithEvents btnEditShowHidePresentationWindow As CYVIRO.TTButton
    Friend WithEvents btnShowHideChart As CYVIRO.TTButton
    Friend WithEvents btnEditShowHideConnectionInfo As CYVIRO.TTButton
    Friend WithEvents btnEditToggleResponses As CYVIRO.TTButton
    Friend WithEvents btnEditStartStopPolling As CYVIRO.TTButton
    Friend WithEvents gbxAdministration As CYVIRO.TTGroupBox
    Friend WithEvents gbxShortcutKeys As CYVIRO.TTGroupBox
    Friend WithEvents chkAutomaticallyCheckForUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlSecondarySave As System.Windows.Forms.Panel
    Friend WithEvents btnClearSecondary As CYVIRO.TTButton
    Friend WithEvents lblSecondarySaveLocation As System.Windows.Forms.Label
    Friend WithEvents txtSecondarySaveLocation As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseSecondary As CYVIRO.TTButton
End Class
