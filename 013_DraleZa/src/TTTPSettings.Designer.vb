Partial Class TTTPSettings
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTTPSettings))
        Me.chkInsertResponseGrid = New System.Windows.Forms.CheckBox()
        Me.gbxPresentation = New CYVIRO.TTGroupBox()
        Me.chkOpenConnectionInfoOnPresentationStart = New System.Windows.Forms.CheckBox()
        Me.chkCollapseShowbar = New System.Windows.Forms.CheckBox()
        Me.chkDisplayShowbar = New System.Windows.Forms.CheckBox()
        Me.chkUseSecondaryMonitor = New System.Windows.Forms.CheckBox()
        Me.chkIncludePowerPointPresentation = New System.Windows.Forms.CheckBox()
        Me.gbxCompetitions = New CYVIRO.TTGroupBox()
        Me.chkIncludeNonResponders = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnApplyAll_AnimatedImage = New CYVIRO.TTButton()
        Me.lblAnimatedImage = New System.Windows.Forms.Label()
        Me.txtAnimatedImage = New System.Windows.Forms.TextBox()
        Me.btnAnimatedImage = New CYVIRO.TTButton()
        Me.txtThreshold = New CYVIRO.TTNumericBox()
        Me.chkRacingWinnerBoard = New System.Windows.Forms.CheckBox()
        Me.lblOverallRaceSettings = New System.Windows.Forms.Label()
        Me.btnApplyAll_TeamScoreCalc = New CYVIRO.TTButton()
        Me.btnApplyAll_TeamInclude = New CYVIRO.TTButton()
        Me.btnApplyAll_TeamCount = New CYVIRO.TTButton()
        Me.btnApplyAll_PartScoreCalc = New CYVIRO.TTButton()
        Me.btnApplyAll_PartScorePartCount = New CYVIRO.TTButton()
        Me.btnApplyAll_PartScorePartInfo = New CYVIRO.TTButton()
        Me.btnApplyAll_FastestPartCount = New CYVIRO.TTButton()
        Me.btnApplyAll_FastestPartInfo = New CYVIRO.TTButton()
        Me.btnApplyAll_CorrectOnly = New CYVIRO.TTButton()
        Me.chkDisplayCorrectRespondersOnly = New System.Windows.Forms.CheckBox()
        Me.lblParticipantInfo = New System.Windows.Forms.Label()
        Me.cboParticipantInfo = New System.Windows.Forms.ComboBox()
        Me.lblParticipantCount = New System.Windows.Forms.Label()
        Me.cboParticipantCount = New System.Windows.Forms.ComboBox()
        Me.lblFastestResponders = New System.Windows.Forms.Label()
        Me.cboScoreCalculation_TeamScores = New System.Windows.Forms.ComboBox()
        Me.lblParticipantScores = New System.Windows.Forms.Label()
        Me.lblScoreCalculation_TeamScores = New System.Windows.Forms.Label()
        Me.lblParticipantInfo_ParticipantScores = New System.Windows.Forms.Label()
        Me.cboTeamDisplayCount = New System.Windows.Forms.ComboBox()
        Me.cboParticipantInfo_ParticipantScores = New System.Windows.Forms.ComboBox()
        Me.lblTeamDisplayCount = New System.Windows.Forms.Label()
        Me.lblParticipantCount_ParticipantScores = New System.Windows.Forms.Label()
        Me.chkIncludeNegativePointTeams = New System.Windows.Forms.CheckBox()
        Me.cboParticipantCount_ParticipantScores = New System.Windows.Forms.ComboBox()
        Me.lblTeamScores = New System.Windows.Forms.Label()
        Me.lblScoreCalculation_ParticipantScores = New System.Windows.Forms.Label()
        Me.cboScoreCalculation_ParticipantScores = New System.Windows.Forms.ComboBox()
        Me.gbxQuestions = New CYVIRO.TTGroupBox()
        Me.btnClearSound = New CYVIRO.TTButton()
        Me.btnApplyAll_IncorrectPoints = New CYVIRO.TTButton()
        Me.btnApplyAll_Prompts = New CYVIRO.TTButton()
        Me.btnApplyAll_CorrectPoints = New CYVIRO.TTButton()
        Me.btnApplyAll_CountdownSound = New CYVIRO.TTButton()
        Me.btnApplyAll_CountdownSeconds = New CYVIRO.TTButton()
        Me.btnApplyAll_AutoOpen = New CYVIRO.TTButton()
        Me.btnApplyAll_AutoAdvance = New CYVIRO.TTButton()
        Me.btnApplyAll_BulletFormat = New CYVIRO.TTButton()
        Me.btnApplyAll_FirstResponse = New CYVIRO.TTButton()
        Me.chkAcceptFirstResponseOnly = New System.Windows.Forms.CheckBox()
        Me.cboCountdownTimer = New System.Windows.Forms.ComboBox()
        Me.lblBulletFormat = New System.Windows.Forms.Label()
        Me.lblCountdownTimer = New System.Windows.Forms.Label()
        Me.cboBulletFormat = New System.Windows.Forms.ComboBox()
        Me.cboRotationInterval = New System.Windows.Forms.ComboBox()
        Me.chkAutoAdvanceAfterObjects = New System.Windows.Forms.CheckBox()
        Me.lblSeconds = New System.Windows.Forms.Label()
        Me.chkAutomaticallyOpenPolling = New System.Windows.Forms.CheckBox()
        Me.txtPromptText = New System.Windows.Forms.TextBox()
        Me.lblCountdownSeconds = New System.Windows.Forms.Label()
        Me.lblPromptText = New System.Windows.Forms.Label()
        Me.txtCountdownTime = New CYVIRO.TTNumericBox()
        Me.cboPrompt = New System.Windows.Forms.ComboBox()
        Me.lblCountdownSound = New System.Windows.Forms.Label()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.txtCountdownSound = New System.Windows.Forms.TextBox()
        Me.lblPointValues = New System.Windows.Forms.Label()
        Me.btnCountdownSound = New CYVIRO.TTButton()
        Me.txtIncorrectPointValue = New CYVIRO.TTNumericBox()
        Me.chkResponseGrid = New System.Windows.Forms.CheckBox()
        Me.txtCorrectPointValue = New CYVIRO.TTNumericBox()
        Me.lblResponseGridType = New System.Windows.Forms.Label()
        Me.lblIncorrectPointValues = New System.Windows.Forms.Label()
        Me.cboResponseGridType = New System.Windows.Forms.ComboBox()
        Me.lblCorrectPointValue = New System.Windows.Forms.Label()
        Me.lblResponseGridText = New System.Windows.Forms.Label()
        Me.chkAllOrNothingScoring = New System.Windows.Forms.CheckBox()
        Me.cboResponseGridText = New System.Windows.Forms.ComboBox()
        Me.chkAllowDuplicates = New System.Windows.Forms.CheckBox()
        Me.lblRotationInterval = New System.Windows.Forms.Label()
        Me.cboNumResponses = New System.Windows.Forms.ComboBox()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.lblNumResponses = New System.Windows.Forms.Label()
        Me.cboFontSize = New System.Windows.Forms.ComboBox()
        Me.chkMultipleResponses = New System.Windows.Forms.CheckBox()
        Me.lblStartingCellColor = New System.Windows.Forms.Label()
        Me.cpThirdResponse = New CYVIRO.TTColorPicker()
        Me.lblFirstResponseColor = New System.Windows.Forms.Label()
        Me.cpSecondResponse = New CYVIRO.TTColorPicker()
        Me.lblSecondResponseColor = New System.Windows.Forms.Label()
        Me.cpFirstResponse = New CYVIRO.TTColorPicker()
        Me.lblThirdResponseColor = New System.Windows.Forms.Label()
        Me.cpStartingCell = New CYVIRO.TTColorPicker()
        Me.gbxCharts = New CYVIRO.TTGroupBox()
        Me.btnApplyAll_AutoFormatCharts = New CYVIRO.TTButton()
        Me.chkAutoFormatChart = New System.Windows.Forms.CheckBox()
        Me.btnApplyAll_ShowResults = New CYVIRO.TTButton()
        Me.btnApplyAll_ChartValues = New CYVIRO.TTButton()
        Me.btnApplyAll_ChartLabels = New CYVIRO.TTButton()
        Me.btnApplyAll_ChartColors = New CYVIRO.TTButton()
        Me.lblChartColors = New System.Windows.Forms.Label()
        Me.cboResultsDisplay = New System.Windows.Forms.ComboBox()
        Me.cboChartColors = New System.Windows.Forms.ComboBox()
        Me.lblResultsDisplay = New System.Windows.Forms.Label()
        Me.lblDefinedChartColors = New System.Windows.Forms.Label()
        Me.chkShowResults = New System.Windows.Forms.CheckBox()
        Me.lblChartColor1 = New System.Windows.Forms.Label()
        Me.cboResponseDivisor = New System.Windows.Forms.ComboBox()
        Me.lblChartColor2 = New System.Windows.Forms.Label()
        Me.lblResponseDivisor = New System.Windows.Forms.Label()
        Me.lblChartColor3 = New System.Windows.Forms.Label()
        Me.cboDefaultChartType = New System.Windows.Forms.ComboBox()
        Me.lblChartColor4 = New System.Windows.Forms.Label()
        Me.lblDefaultChartType = New System.Windows.Forms.Label()
        Me.lblChartColor5 = New System.Windows.Forms.Label()
        Me.cboChartValue = New System.Windows.Forms.ComboBox()
        Me.cpChartColor1 = New CYVIRO.TTColorPicker()
        Me.lblChartValue = New System.Windows.Forms.Label()
        Me.cpChartColor2 = New CYVIRO.TTColorPicker()
        Me.cboChartLabels = New System.Windows.Forms.ComboBox()
        Me.cpChartColor3 = New CYVIRO.TTColorPicker()
        Me.lblChartLabels = New System.Windows.Forms.Label()
        Me.cpChartColor5 = New CYVIRO.TTColorPicker()
        Me.cpDefinedLabelColor = New CYVIRO.TTColorPicker()
        Me.cpChartColor4 = New CYVIRO.TTColorPicker()
        Me.cpChartColor9 = New CYVIRO.TTColorPicker()
        Me.cpChartColor10 = New CYVIRO.TTColorPicker()
        Me.cpChartColor8 = New CYVIRO.TTColorPicker()
        Me.cpChartColor7 = New CYVIRO.TTColorPicker()
        Me.cpChartColor6 = New CYVIRO.TTColorPicker()
        Me.lblDefinedLabelColors = New System.Windows.Forms.Label()
        Me.lblChartColor6 = New System.Windows.Forms.Label()
        Me.lblChartColor7 = New System.Windows.Forms.Label()
        Me.lblChartColor8 = New System.Windows.Forms.Label()
        Me.lblChartColor9 = New System.Windows.Forms.Label()
        Me.lblChartColor10 = New System.Windows.Forms.Label()
        Me.TtNumericBox1 = New CYVIRO.TTNumericBox()
        Me.txtIncorrectPointVallue = New CYVIRO.TTNumericBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbxPresentation.SuspendLayout()
        Me.gbxCompetitions.SuspendLayout()
        Me.gbxQuestions.SuspendLayout()
        Me.gbxCharts.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkInsertResponseGrid
        '
        resources.ApplyResources(Me.chkInsertResponseGrid, "chkInsertResponseGrid")
        Me.chkInsertResponseGrid.Name = "chkInsertResponseGrid"
        Me.chkInsertResponseGrid.UseVisualStyleBackColor = True
        '
        'gbxPresentation
        '
        resources.ApplyResources(Me.gbxPresentation, "gbxPresentation")
        Me.gbxPresentation.BackColor = System.Drawing.Color.Transparent
        Me.gbxPresentation.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxPresentation.BorderThickness = 1
        Me.gbxPresentation.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxPresentation.Controls.Add(Me.chkOpenConnectionInfoOnPresentationStart)
        Me.gbxPresentation.Controls.Add(Me.chkCollapseShowbar)
        Me.gbxPresentation.Controls.Add(Me.chkDisplayShowbar)
        Me.gbxPresentation.Controls.Add(Me.chkUseSecondaryMonitor)
        Me.gbxPresentation.Controls.Add(Me.chkIncludePowerPointPresentation)
        Me.gbxPresentation.CornerRadius = 12
        Me.gbxPresentation.DrawGradientBox = False
        Me.gbxPresentation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxPresentation.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxPresentation.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxPresentation.Name = "gbxPresentation"
        Me.gbxPresentation.TabStop = False
        Me.gbxPresentation.TextBackColor = System.Drawing.Color.White
        Me.gbxPresentation.TitleInBorder = False
        '
        'chkOpenConnectionInfoOnPresentationStart
        '
        resources.ApplyResources(Me.chkOpenConnectionInfoOnPresentationStart, "chkOpenConnectionInfoOnPresentationStart")
        Me.chkOpenConnectionInfoOnPresentationStart.Name = "chkOpenConnectionInfoOnPresentationStart"
        Me.ToolTip1.SetToolTip(Me.chkOpenConnectionInfoOnPresentationStart, resources.GetString("chkOpenConnectionInfoOnPresentationStart.ToolTip"))
        Me.chkOpenConnectionInfoOnPresentationStart.UseVisualStyleBackColor = True
        '
        'chkCollapseShowbar
        '
        resources.ApplyResources(Me.chkCollapseShowbar, "chkCollapseShowbar")
        Me.chkCollapseShowbar.Name = "chkCollapseShowbar"
        Me.ToolTip1.SetToolTip(Me.chkCollapseShowbar, resources.GetString("chkCollapseShowbar.ToolTip"))
        Me.chkCollapseShowbar.UseVisualStyleBackColor = True
        '
        'chkDisplayShowbar
        '
        resources.ApplyResources(Me.chkDisplayShowbar, "chkDisplayShowbar")
        Me.chkDisplayShowbar.Name = "chkDisplayShowbar"
        Me.ToolTip1.SetToolTip(Me.chkDisplayShowbar, resources.GetString("chkDisplayShowbar.ToolTip"))
        Me.chkDisplayShowbar.UseVisualStyleBackColor = True
        '
        'chkUseSecondaryMonitor
        '
        resources.ApplyResources(Me.chkUseSecondaryMonitor, "chkUseSecondaryMonitor")
        Me.chkUseSecondaryMonitor.Name = "chkUseSecondaryMonitor"
        Me.ToolTip1.SetToolTip(Me.chkUseSecondaryMonitor, resources.GetString("chkUseSecondaryMonitor.ToolTip"))
        Me.chkUseSecondaryMonitor.UseVisualStyleBackColor = True
        '
        'chkIncludePowerPointPresentation
        '
        resources.ApplyResources(Me.chkIncludePowerPointPresentation, "chkIncludePowerPointPresentation")
        Me.chkIncludePowerPointPresentation.Name = "chkIncludePowerPointPresentation"
        Me.ToolTip1.SetToolTip(Me.chkIncludePowerPointPresentation, resources.GetString("chkIncludePowerPointPresentation.ToolTip"))
        Me.chkIncludePowerPointPresentation.UseVisualStyleBackColor = True
        '
        'gbxCompetitions
        '
        resources.ApplyResources(Me.gbxCompetitions, "gbxCompetitions")
        Me.gbxCompetitions.BackColor = System.Drawing.Color.Transparent
        Me.gbxCompetitions.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxCompetitions.BorderThickness = 1
        Me.gbxCompetitions.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxCompetitions.Controls.Add(Me.chkIncludeNonResponders)
        Me.gbxCompetitions.Controls.Add(Me.Label1)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_AnimatedImage)
        Me.gbxCompetitions.Controls.Add(Me.lblAnimatedImage)
        Me.gbxCompetitions.Controls.Add(Me.txtAnimatedImage)
        Me.gbxCompetitions.Controls.Add(Me.btnAnimatedImage)
        Me.gbxCompetitions.Controls.Add(Me.txtThreshold)
        Me.gbxCompetitions.Controls.Add(Me.chkRacingWinnerBoard)
        Me.gbxCompetitions.Controls.Add(Me.lblOverallRaceSettings)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_TeamScoreCalc)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_TeamInclude)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_TeamCount)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_PartScoreCalc)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_PartScorePartCount)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_PartScorePartInfo)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_FastestPartCount)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_FastestPartInfo)
        Me.gbxCompetitions.Controls.Add(Me.btnApplyAll_CorrectOnly)
        Me.gbxCompetitions.Controls.Add(Me.chkDisplayCorrectRespondersOnly)
        Me.gbxCompetitions.Controls.Add(Me.lblParticipantInfo)
        Me.gbxCompetitions.Controls.Add(Me.cboParticipantInfo)
        Me.gbxCompetitions.Controls.Add(Me.lblParticipantCount)
        Me.gbxCompetitions.Controls.Add(Me.cboParticipantCount)
        Me.gbxCompetitions.Controls.Add(Me.lblFastestResponders)
        Me.gbxCompetitions.Controls.Add(Me.cboScoreCalculation_TeamScores)
        Me.gbxCompetitions.Controls.Add(Me.lblParticipantScores)
        Me.gbxCompetitions.Controls.Add(Me.lblScoreCalculation_TeamScores)
        Me.gbxCompetitions.Controls.Add(Me.lblParticipantInfo_ParticipantScores)
        Me.gbxCompetitions.Controls.Add(Me.cboTeamDisplayCount)
        Me.gbxCompetitions.Controls.Add(Me.cboParticipantInfo_ParticipantScores)
        Me.gbxCompetitions.Controls.Add(Me.lblTeamDisplayCount)
        Me.gbxCompetitions.Controls.Add(Me.lblParticipantCount_ParticipantScores)
        Me.gbxCompetitions.Controls.Add(Me.chkIncludeNegativePointTeams)
        Me.gbxCompetitions.Controls.Add(Me.cboParticipantCount_ParticipantScores)
        Me.gbxCompetitions.Controls.Add(Me.lblTeamScores)
        Me.gbxCompetitions.Controls.Add(Me.lblScoreCalculation_ParticipantScores)
        Me.gbxCompetitions.Controls.Add(Me.cboScoreCalculation_ParticipantScores)
        Me.gbxCompetitions.CornerRadius = 12
        Me.gbxCompetitions.DrawGradientBox = False
        Me.gbxCompetitions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxCompetitions.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxCompetitions.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxCompetitions.Name = "gbxCompetitions"
        Me.gbxCompetitions.TabStop = False
        Me.gbxCompetitions.TextBackColor = System.Drawing.Color.White
        Me.gbxCompetitions.TitleInBorder = False
        '
        'chkIncludeNonResponders
        '
        resources.ApplyResources(Me.chkIncludeNonResponders, "chkIncludeNonResponders")
        Me.chkIncludeNonResponders.Name = "chkIncludeNonResponders"
        Me.ToolTip1.SetToolTip(Me.chkIncludeNonResponders, resources.GetString("chkIncludeNonResponders.ToolTip"))
        Me.chkIncludeNonResponders.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'btnApplyAll_AnimatedImage
        '
        resources.ApplyResources(Me.btnApplyAll_AnimatedImage, "btnApplyAll_AnimatedImage")
        Me.btnApplyAll_AnimatedImage.AntiAlias = False
        Me.btnApplyAll_AnimatedImage.AsHyperlink = False
        Me.btnApplyAll_AnimatedImage.AutoAdjustImageColor = True
        Me.btnApplyAll_AnimatedImage.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_AnimatedImage.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_AnimatedImage.ButtonAlpha = 255
        Me.btnApplyAll_AnimatedImage.CornerRadius = 7
        Me.btnApplyAll_AnimatedImage.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_AnimatedImage.DrawBGColor = False
        Me.btnApplyAll_AnimatedImage.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_AnimatedImage.Highlight = True
        Me.btnApplyAll_AnimatedImage.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_AnimatedImage.Image = Nothing
        Me.btnApplyAll_AnimatedImage.Name = "btnApplyAll_AnimatedImage"
        Me.btnApplyAll_AnimatedImage.Selected = False
        Me.btnApplyAll_AnimatedImage.ShowFocus = True
        Me.btnApplyAll_AnimatedImage.Toggleable = False
        Me.btnApplyAll_AnimatedImage.UseDarkStyle = False
        Me.btnApplyAll_AnimatedImage.UseTPStyle = True
        '
        'lblAnimatedImage
        '
        resources.ApplyResources(Me.lblAnimatedImage, "lblAnimatedImage")
        Me.lblAnimatedImage.Name = "lblAnimatedImage"
        Me.ToolTip1.SetToolTip(Me.lblAnimatedImage, resources.GetString("lblAnimatedImage.ToolTip"))
        '
        'txtAnimatedImage
        '
        resources.ApplyResources(Me.txtAnimatedImage, "txtAnimatedImage")
        Me.txtAnimatedImage.Name = "txtAnimatedImage"
        Me.txtAnimatedImage.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtAnimatedImage, resources.GetString("txtAnimatedImage.ToolTip"))
        '
        'btnAnimatedImage
        '
        resources.ApplyResources(Me.btnAnimatedImage, "btnAnimatedImage")
        Me.btnAnimatedImage.AntiAlias = False
        Me.btnAnimatedImage.AsHyperlink = False
        Me.btnAnimatedImage.AutoAdjustImageColor = True
        Me.btnAnimatedImage.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAnimatedImage.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAnimatedImage.ButtonAlpha = 255
        Me.btnAnimatedImage.CornerRadius = 7
        Me.btnAnimatedImage.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnAnimatedImage.DrawBGColor = False
        Me.btnAnimatedImage.DropDownContextMenuStrip = Nothing
        Me.btnAnimatedImage.Highlight = True
        Me.btnAnimatedImage.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAnimatedImage.Image = Nothing
        Me.btnAnimatedImage.Name = "btnAnimatedImage"
        Me.btnAnimatedImage.Selected = False
        Me.btnAnimatedImage.ShowFocus = True
        Me.btnAnimatedImage.Toggleable = False
        Me.btnAnimatedImage.UseDarkStyle = False
        Me.btnAnimatedImage.UseTPStyle = True
        '
        'txtThreshold
        '
        resources.ApplyResources(Me.txtThreshold, "txtThreshold")
        Me.txtThreshold.ForeColor = System.Drawing.Color.Black
        Me.txtThreshold.Maximum = 99999.0R
        Me.txtThreshold.Minimum = 1.0R
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.RemoveLeadingZeroes = True
        Me.ToolTip1.SetToolTip(Me.txtThreshold, resources.GetString("txtThreshold.ToolTip"))
        Me.txtThreshold.UsePlaceHolder = True
        Me.txtThreshold.ValidateOnEnter = False
        '
        'chkRacingWinnerBoard
        '
        resources.ApplyResources(Me.chkRacingWinnerBoard, "chkRacingWinnerBoard")
        Me.chkRacingWinnerBoard.Name = "chkRacingWinnerBoard"
        Me.ToolTip1.SetToolTip(Me.chkRacingWinnerBoard, resources.GetString("chkRacingWinnerBoard.ToolTip"))
        Me.chkRacingWinnerBoard.UseVisualStyleBackColor = True
        '
        'lblOverallRaceSettings
        '
        resources.ApplyResources(Me.lblOverallRaceSettings, "lblOverallRaceSettings")
        Me.lblOverallRaceSettings.Name = "lblOverallRaceSettings"
        '
        'btnApplyAll_TeamScoreCalc
        '
        resources.ApplyResources(Me.btnApplyAll_TeamScoreCalc, "btnApplyAll_TeamScoreCalc")
        Me.btnApplyAll_TeamScoreCalc.AntiAlias = False
        Me.btnApplyAll_TeamScoreCalc.AsHyperlink = False
        Me.btnApplyAll_TeamScoreCalc.AutoAdjustImageColor = True
        Me.btnApplyAll_TeamScoreCalc.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_TeamScoreCalc.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_TeamScoreCalc.ButtonAlpha = 255
        Me.btnApplyAll_TeamScoreCalc.CornerRadius = 7
        Me.btnApplyAll_TeamScoreCalc.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_TeamScoreCalc.DrawBGColor = False
        Me.btnApplyAll_TeamScoreCalc.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_TeamScoreCalc.Highlight = True
        Me.btnApplyAll_TeamScoreCalc.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_TeamScoreCalc.Image = Nothing
        Me.btnApplyAll_TeamScoreCalc.Name = "btnApplyAll_TeamScoreCalc"
        Me.btnApplyAll_TeamScoreCalc.Selected = False
        Me.btnApplyAll_TeamScoreCalc.ShowFocus = True
        Me.btnApplyAll_TeamScoreCalc.Toggleable = False
        Me.btnApplyAll_TeamScoreCalc.UseDarkStyle = False
        Me.btnApplyAll_TeamScoreCalc.UseTPStyle = True
        '
        'btnApplyAll_TeamInclude
        '
        resources.ApplyResources(Me.btnApplyAll_TeamInclude, "btnApplyAll_TeamInclude")
        Me.btnApplyAll_TeamInclude.AntiAlias = False
        Me.btnApplyAll_TeamInclude.AsHyperlink = False
        Me.btnApplyAll_TeamInclude.AutoAdjustImageColor = True
        Me.btnApplyAll_TeamInclude.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_TeamInclude.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_TeamInclude.ButtonAlpha = 255
        Me.btnApplyAll_TeamInclude.CornerRadius = 7
        Me.btnApplyAll_TeamInclude.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_TeamInclude.DrawBGColor = False
        Me.btnApplyAll_TeamInclude.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_TeamInclude.Highlight = True
        Me.btnApplyAll_TeamInclude.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_TeamInclude.Image = Nothing
        Me.btnApplyAll_TeamInclude.Name = "btnApplyAll_TeamInclude"
        Me.btnApplyAll_TeamInclude.Selected = False
        Me.btnApplyAll_TeamInclude.ShowFocus = True
        Me.btnApplyAll_TeamInclude.Toggleable = False
        Me.btnApplyAll_TeamInclude.UseDarkStyle = False
        Me.btnApplyAll_TeamInclude.UseTPStyle = True
        '
        'btnApplyAll_TeamCount
        '
        resources.ApplyResources(Me.btnApplyAll_TeamCount, "btnApplyAll_TeamCount")
        Me.btnApplyAll_TeamCount.AntiAlias = False
        Me.btnApplyAll_TeamCount.AsHyperlink = False
        Me.btnApplyAll_TeamCount.AutoAdjustImageColor = True
        Me.btnApplyAll_TeamCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_TeamCount.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_TeamCount.ButtonAlpha = 255
        Me.btnApplyAll_TeamCount.CornerRadius = 7
        Me.btnApplyAll_TeamCount.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_TeamCount.DrawBGColor = False
        Me.btnApplyAll_TeamCount.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_TeamCount.Highlight = True
        Me.btnApplyAll_TeamCount.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_TeamCount.Image = Nothing
        Me.btnApplyAll_TeamCount.Name = "btnApplyAll_TeamCount"
        Me.btnApplyAll_TeamCount.Selected = False
        Me.btnApplyAll_TeamCount.ShowFocus = True
        Me.btnApplyAll_TeamCount.Toggleable = False
        Me.btnApplyAll_TeamCount.UseDarkStyle = False
        Me.btnApplyAll_TeamCount.UseTPStyle = True
        '
        'btnApplyAll_PartScoreCalc
        '
        resources.ApplyResources(Me.btnApplyAll_PartScoreCalc, "btnApplyAll_PartScoreCalc")
        Me.btnApplyAll_PartScoreCalc.AntiAlias = False
        Me.btnApplyAll_PartScoreCalc.AsHyperlink = False
        Me.btnApplyAll_PartScoreCalc.AutoAdjustImageColor = True
        Me.btnApplyAll_PartScoreCalc.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_PartScoreCalc.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_PartScoreCalc.ButtonAlpha = 255
        Me.btnApplyAll_PartScoreCalc.CornerRadius = 7
        Me.btnApplyAll_PartScoreCalc.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_PartScoreCalc.DrawBGColor = False
        Me.btnApplyAll_PartScoreCalc.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_PartScoreCalc.Highlight = True
        Me.btnApplyAll_PartScoreCalc.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_PartScoreCalc.Image = Nothing
        Me.btnApplyAll_PartScoreCalc.Name = "btnApplyAll_PartScoreCalc"
        Me.btnApplyAll_PartScoreCalc.Selected = False
        Me.btnApplyAll_PartScoreCalc.ShowFocus = True
        Me.btnApplyAll_PartScoreCalc.Toggleable = False
        Me.btnApplyAll_PartScoreCalc.UseDarkStyle = False
        Me.btnApplyAll_PartScoreCalc.UseTPStyle = True
        '
        'btnApplyAll_PartScorePartCount
        '
        resources.ApplyResources(Me.btnApplyAll_PartScorePartCount, "btnApplyAll_PartScorePartCount")
        Me.btnApplyAll_PartScorePartCount.AntiAlias = False
        Me.btnApplyAll_PartScorePartCount.AsHyperlink = False
        Me.btnApplyAll_PartScorePartCount.AutoAdjustImageColor = True
        Me.btnApplyAll_PartScorePartCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_PartScorePartCount.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_PartScorePartCount.ButtonAlpha = 255
        Me.btnApplyAll_PartScorePartCount.CornerRadius = 7
        Me.btnApplyAll_PartScorePartCount.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_PartScorePartCount.DrawBGColor = False
        Me.btnApplyAll_PartScorePartCount.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_PartScorePartCount.Highlight = True
        Me.btnApplyAll_PartScorePartCount.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_PartScorePartCount.Image = Nothing
        Me.btnApplyAll_PartScorePartCount.Name = "btnApplyAll_PartScorePartCount"
        Me.btnApplyAll_PartScorePartCount.Selected = False
        Me.btnApplyAll_PartScorePartCount.ShowFocus = True
        Me.btnApplyAll_PartScorePartCount.Toggleable = False
        Me.btnApplyAll_PartScorePartCount.UseDarkStyle = False
        Me.btnApplyAll_PartScorePartCount.UseTPStyle = True
        '
        'btnApplyAll_PartScorePartInfo
        '
        resources.ApplyResources(Me.btnApplyAll_PartScorePartInfo, "btnApplyAll_PartScorePartInfo")
        Me.btnApplyAll_PartScorePartInfo.AntiAlias = False
        Me.btnApplyAll_PartScorePartInfo.AsHyperlink = False
        Me.btnApplyAll_PartScorePartInfo.AutoAdjustImageColor = True
        Me.btnApplyAll_PartScorePartInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_PartScorePartInfo.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_PartScorePartInfo.ButtonAlpha = 255
        Me.btnApplyAll_PartScorePartInfo.CornerRadius = 7
        Me.btnApplyAll_PartScorePartInfo.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_PartScorePartInfo.DrawBGColor = False
        Me.btnApplyAll_PartScorePartInfo.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_PartScorePartInfo.Highlight = True
        Me.btnApplyAll_PartScorePartInfo.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_PartScorePartInfo.Image = Nothing
        Me.btnApplyAll_PartScorePartInfo.Name = "btnApplyAll_PartScorePartInfo"
        Me.btnApplyAll_PartScorePartInfo.Selected = False
        Me.btnApplyAll_PartScorePartInfo.ShowFocus = True
        Me.btnApplyAll_PartScorePartInfo.Toggleable = False
        Me.btnApplyAll_PartScorePartInfo.UseDarkStyle = False
        Me.btnApplyAll_PartScorePartInfo.UseTPStyle = True
        '
        'btnApplyAll_FastestPartCount
        '
        resources.ApplyResources(Me.btnApplyAll_FastestPartCount, "btnApplyAll_FastestPartCount")
        Me.btnApplyAll_FastestPartCount.AntiAlias = False
        Me.btnApplyAll_FastestPartCount.AsHyperlink = False
        Me.btnApplyAll_FastestPartCount.AutoAdjustImageColor = True
        Me.btnApplyAll_FastestPartCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_FastestPartCount.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_FastestPartCount.ButtonAlpha = 255
        Me.btnApplyAll_FastestPartCount.CornerRadius = 7
        Me.btnApplyAll_FastestPartCount.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_FastestPartCount.DrawBGColor = False
        Me.btnApplyAll_FastestPartCount.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_FastestPartCount.Highlight = True
        Me.btnApplyAll_FastestPartCount.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_FastestPartCount.Image = Nothing
        Me.btnApplyAll_FastestPartCount.Name = "btnApplyAll_FastestPartCount"
        Me.btnApplyAll_FastestPartCount.Selected = False
        Me.btnApplyAll_FastestPartCount.ShowFocus = True
        Me.btnApplyAll_FastestPartCount.Toggleable = False
        Me.btnApplyAll_FastestPartCount.UseDarkStyle = False
        Me.btnApplyAll_FastestPartCount.UseTPStyle = True
        '
        'btnApplyAll_FastestPartInfo
        '
        resources.ApplyResources(Me.btnApplyAll_FastestPartInfo, "btnApplyAll_FastestPartInfo")
        Me.btnApplyAll_FastestPartInfo.AntiAlias = False
        Me.btnApplyAll_FastestPartInfo.AsHyperlink = False
        Me.btnApplyAll_FastestPartInfo.AutoAdjustImageColor = True
        Me.btnApplyAll_FastestPartInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_FastestPartInfo.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_FastestPartInfo.ButtonAlpha = 255
        Me.btnApplyAll_FastestPartInfo.CornerRadius = 7
        Me.btnApplyAll_FastestPartInfo.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_FastestPartInfo.DrawBGColor = False
        Me.btnApplyAll_FastestPartInfo.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_FastestPartInfo.Highlight = True
        Me.btnApplyAll_FastestPartInfo.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_FastestPartInfo.Image = Nothing
        Me.btnApplyAll_FastestPartInfo.Name = "btnApplyAll_FastestPartInfo"
        Me.btnApplyAll_FastestPartInfo.Selected = False
        Me.btnApplyAll_FastestPartInfo.ShowFocus = True
        Me.btnApplyAll_FastestPartInfo.Toggleable = False
        Me.btnApplyAll_FastestPartInfo.UseDarkStyle = False
        Me.btnApplyAll_FastestPartInfo.UseTPStyle = True
        '
        'btnApplyAll_CorrectOnly
        '
        resources.ApplyResources(Me.btnApplyAll_CorrectOnly, "btnApplyAll_CorrectOnly")
        Me.btnApplyAll_CorrectOnly.AntiAlias = False
        Me.btnApplyAll_CorrectOnly.AsHyperlink = False
        Me.btnApplyAll_CorrectOnly.AutoAdjustImageColor = True
        Me.btnApplyAll_CorrectOnly.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_CorrectOnly.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_CorrectOnly.ButtonAlpha = 255
        Me.btnApplyAll_CorrectOnly.CornerRadius = 7
        Me.btnApplyAll_CorrectOnly.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_CorrectOnly.DrawBGColor = False
        Me.btnApplyAll_CorrectOnly.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_CorrectOnly.Highlight = True
        Me.btnApplyAll_CorrectOnly.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_CorrectOnly.Image = Nothing
        Me.btnApplyAll_CorrectOnly.Name = "btnApplyAll_CorrectOnly"
        Me.btnApplyAll_CorrectOnly.Selected = False
        Me.btnApplyAll_CorrectOnly.ShowFocus = True
        Me.btnApplyAll_CorrectOnly.Toggleable = False
        Me.btnApplyAll_CorrectOnly.UseDarkStyle = False
        Me.btnApplyAll_CorrectOnly.UseTPStyle = True
        '
        'chkDisplayCorrectRespondersOnly
        '
        resources.ApplyResources(Me.chkDisplayCorrectRespondersOnly, "chkDisplayCorrectRespondersOnly")
        Me.chkDisplayCorrectRespondersOnly.Name = "chkDisplayCorrectRespondersOnly"
        Me.ToolTip1.SetToolTip(Me.chkDisplayCorrectRespondersOnly, resources.GetString("chkDisplayCorrectRespondersOnly.ToolTip"))
        Me.chkDisplayCorrectRespondersOnly.UseVisualStyleBackColor = True
        '
        'lblParticipantInfo
        '
        resources.ApplyResources(Me.lblParticipantInfo, "lblParticipantInfo")
        Me.lblParticipantInfo.Name = "lblParticipantInfo"
        Me.ToolTip1.SetToolTip(Me.lblParticipantInfo, resources.GetString("lblParticipantInfo.ToolTip"))
        '
        'cboParticipantInfo
        '
        resources.ApplyResources(Me.cboParticipantInfo, "cboParticipantInfo")
        Me.cboParticipantInfo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParticipantInfo.FormattingEnabled = True
        Me.cboParticipantInfo.Name = "cboParticipantInfo"
        Me.ToolTip1.SetToolTip(Me.cboParticipantInfo, resources.GetString("cboParticipantInfo.ToolTip"))
        '
        'lblParticipantCount
        '
        resources.ApplyResources(Me.lblParticipantCount, "lblParticipantCount")
        Me.lblParticipantCount.Name = "lblParticipantCount"
        Me.ToolTip1.SetToolTip(Me.lblParticipantCount, resources.GetString("lblParticipantCount.ToolTip"))
        '
        'cboParticipantCount
        '
        resources.ApplyResources(Me.cboParticipantCount, "cboParticipantCount")
        Me.cboParticipantCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParticipantCount.FormattingEnabled = True
        Me.cboParticipantCount.Name = "cboParticipantCount"
        Me.ToolTip1.SetToolTip(Me.cboParticipantCount, resources.GetString("cboParticipantCount.ToolTip"))
        '
        'lblFastestResponders
        '
        resources.ApplyResources(Me.lblFastestResponders, "lblFastestResponders")
        Me.lblFastestResponders.Name = "lblFastestResponders"
        '
        'cboScoreCalculation_TeamScores
        '
        resources.ApplyResources(Me.cboScoreCalculation_TeamScores, "cboScoreCalculation_TeamScores")
        Me.cboScoreCalculation_TeamScores.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScoreCalculation_TeamScores.FormattingEnabled = True
        Me.cboScoreCalculation_TeamScores.Name = "cboScoreCalculation_TeamScores"
        Me.ToolTip1.SetToolTip(Me.cboScoreCalculation_TeamScores, resources.GetString("cboScoreCalculation_TeamScores.ToolTip"))
        '
        'lblParticipantScores
        '
        resources.ApplyResources(Me.lblParticipantScores, "lblParticipantScores")
        Me.lblParticipantScores.Name = "lblParticipantScores"
        '
        'lblScoreCalculation_TeamScores
        '
        resources.ApplyResources(Me.lblScoreCalculation_TeamScores, "lblScoreCalculation_TeamScores")
        Me.lblScoreCalculation_TeamScores.Name = "lblScoreCalculation_TeamScores"
        Me.ToolTip1.SetToolTip(Me.lblScoreCalculation_TeamScores, resources.GetString("lblScoreCalculation_TeamScores.ToolTip"))
        '
        'lblParticipantInfo_ParticipantScores
        '
        resources.ApplyResources(Me.lblParticipantInfo_ParticipantScores, "lblParticipantInfo_ParticipantScores")
        Me.lblParticipantInfo_ParticipantScores.Name = "lblParticipantInfo_ParticipantScores"
        Me.ToolTip1.SetToolTip(Me.lblParticipantInfo_ParticipantScores, resources.GetString("lblParticipantInfo_ParticipantScores.ToolTip"))
        '
        'cboTeamDisplayCount
        '
        resources.ApplyResources(Me.cboTeamDisplayCount, "cboTeamDisplayCount")
        Me.cboTeamDisplayCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTeamDisplayCount.FormattingEnabled = True
        Me.cboTeamDisplayCount.Name = "cboTeamDisplayCount"
        Me.ToolTip1.SetToolTip(Me.cboTeamDisplayCount, resources.GetString("cboTeamDisplayCount.ToolTip"))
        '
        'cboParticipantInfo_ParticipantScores
        '
        resources.ApplyResources(Me.cboParticipantInfo_ParticipantScores, "cboParticipantInfo_ParticipantScores")
        Me.cboParticipantInfo_ParticipantScores.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParticipantInfo_ParticipantScores.FormattingEnabled = True
        Me.cboParticipantInfo_ParticipantScores.Name = "cboParticipantInfo_ParticipantScores"
        Me.ToolTip1.SetToolTip(Me.cboParticipantInfo_ParticipantScores, resources.GetString("cboParticipantInfo_ParticipantScores.ToolTip"))
        '
        'lblTeamDisplayCount
        '
        resources.ApplyResources(Me.lblTeamDisplayCount, "lblTeamDisplayCount")
        Me.lblTeamDisplayCount.Name = "lblTeamDisplayCount"
        Me.ToolTip1.SetToolTip(Me.lblTeamDisplayCount, resources.GetString("lblTeamDisplayCount.ToolTip"))
        '
        'lblParticipantCount_ParticipantScores
        '
        resources.ApplyResources(Me.lblParticipantCount_ParticipantScores, "lblParticipantCount_ParticipantScores")
        Me.lblParticipantCount_ParticipantScores.Name = "lblParticipantCount_ParticipantScores"
        Me.ToolTip1.SetToolTip(Me.lblParticipantCount_ParticipantScores, resources.GetString("lblParticipantCount_ParticipantScores.ToolTip"))
        '
        'chkIncludeNegativePointTeams
        '
        resources.ApplyResources(Me.chkIncludeNegativePointTeams, "chkIncludeNegativePointTeams")
        Me.chkIncludeNegativePointTeams.Name = "chkIncludeNegativePointTeams"
        Me.ToolTip1.SetToolTip(Me.chkIncludeNegativePointTeams, resources.GetString("chkIncludeNegativePointTeams.ToolTip"))
        Me.chkIncludeNegativePointTeams.UseVisualStyleBackColor = True
        '
        'cboParticipantCount_ParticipantScores
        '
        resources.ApplyResources(Me.cboParticipantCount_ParticipantScores, "cboParticipantCount_ParticipantScores")
        Me.cboParticipantCount_ParticipantScores.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParticipantCount_ParticipantScores.FormattingEnabled = True
        Me.cboParticipantCount_ParticipantScores.Name = "cboParticipantCount_ParticipantScores"
        Me.ToolTip1.SetToolTip(Me.cboParticipantCount_ParticipantScores, resources.GetString("cboParticipantCount_ParticipantScores.ToolTip"))
        '
        'lblTeamScores
        '
        resources.ApplyResources(Me.lblTeamScores, "lblTeamScores")
        Me.lblTeamScores.Name = "lblTeamScores"
        '
        'lblScoreCalculation_ParticipantScores
        '
        resources.ApplyResources(Me.lblScoreCalculation_ParticipantScores, "lblScoreCalculation_ParticipantScores")
        Me.lblScoreCalculation_ParticipantScores.Name = "lblScoreCalculation_ParticipantScores"
        Me.ToolTip1.SetToolTip(Me.lblScoreCalculation_ParticipantScores, resources.GetString("lblScoreCalculation_ParticipantScores.ToolTip"))
        '
        'cboScoreCalculation_ParticipantScores
        '
        resources.ApplyResources(Me.cboScoreCalculation_ParticipantScores, "cboScoreCalculation_ParticipantScores")
        Me.cboScoreCalculation_ParticipantScores.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScoreCalculation_ParticipantScores.FormattingEnabled = True
        Me.cboScoreCalculation_ParticipantScores.Name = "cboScoreCalculation_ParticipantScores"
        Me.ToolTip1.SetToolTip(Me.cboScoreCalculation_ParticipantScores, resources.GetString("cboScoreCalculation_ParticipantScores.ToolTip"))
        '
        'gbxQuestions
        '
        resources.ApplyResources(Me.gbxQuestions, "gbxQuestions")
        Me.gbxQuestions.BackColor = System.Drawing.Color.Transparent
        Me.gbxQuestions.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxQuestions.BorderThickness = 1
        Me.gbxQuestions.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxQuestions.Controls.Add(Me.btnClearSound)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_IncorrectPoints)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_Prompts)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_CorrectPoints)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_CountdownSound)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_CountdownSeconds)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_AutoOpen)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_AutoAdvance)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_BulletFormat)
        Me.gbxQuestions.Controls.Add(Me.btnApplyAll_FirstResponse)
        Me.gbxQuestions.Controls.Add(Me.chkAcceptFirstResponseOnly)
        Me.gbxQuestions.Controls.Add(Me.cboCountdownTimer)
        Me.gbxQuestions.Controls.Add(Me.lblBulletFormat)
        Me.gbxQuestions.Controls.Add(Me.lblCountdownTimer)
        Me.gbxQuestions.Controls.Add(Me.cboBulletFormat)
        Me.gbxQuestions.Controls.Add(Me.cboRotationInterval)
        Me.gbxQuestions.Controls.Add(Me.chkAutoAdvanceAfterObjects)
        Me.gbxQuestions.Controls.Add(Me.lblSeconds)
        Me.gbxQuestions.Controls.Add(Me.chkAutomaticallyOpenPolling)
        Me.gbxQuestions.Controls.Add(Me.txtPromptText)
        Me.gbxQuestions.Controls.Add(Me.lblCountdownSeconds)
        Me.gbxQuestions.Controls.Add(Me.lblPromptText)
        Me.gbxQuestions.Controls.Add(Me.txtCountdownTime)
        Me.gbxQuestions.Controls.Add(Me.cboPrompt)
        Me.gbxQuestions.Controls.Add(Me.lblCountdownSound)
        Me.gbxQuestions.Controls.Add(Me.lblPrompt)
        Me.gbxQuestions.Controls.Add(Me.txtCountdownSound)
        Me.gbxQuestions.Controls.Add(Me.lblPointValues)
        Me.gbxQuestions.Controls.Add(Me.btnCountdownSound)
        Me.gbxQuestions.Controls.Add(Me.txtIncorrectPointValue)
        Me.gbxQuestions.Controls.Add(Me.chkResponseGrid)
        Me.gbxQuestions.Controls.Add(Me.txtCorrectPointValue)
        Me.gbxQuestions.Controls.Add(Me.lblResponseGridType)
        Me.gbxQuestions.Controls.Add(Me.lblIncorrectPointValues)
        Me.gbxQuestions.Controls.Add(Me.cboResponseGridType)
        Me.gbxQuestions.Controls.Add(Me.lblCorrectPointValue)
        Me.gbxQuestions.Controls.Add(Me.lblResponseGridText)
        Me.gbxQuestions.Controls.Add(Me.chkAllOrNothingScoring)
        Me.gbxQuestions.Controls.Add(Me.cboResponseGridText)
        Me.gbxQuestions.Controls.Add(Me.chkAllowDuplicates)
        Me.gbxQuestions.Controls.Add(Me.lblRotationInterval)
        Me.gbxQuestions.Controls.Add(Me.cboNumResponses)
        Me.gbxQuestions.Controls.Add(Me.lblFontSize)
        Me.gbxQuestions.Controls.Add(Me.lblNumResponses)
        Me.gbxQuestions.Controls.Add(Me.cboFontSize)
        Me.gbxQuestions.Controls.Add(Me.chkMultipleResponses)
        Me.gbxQuestions.Controls.Add(Me.lblStartingCellColor)
        Me.gbxQuestions.Controls.Add(Me.cpThirdResponse)
        Me.gbxQuestions.Controls.Add(Me.lblFirstResponseColor)
        Me.gbxQuestions.Controls.Add(Me.cpSecondResponse)
        Me.gbxQuestions.Controls.Add(Me.lblSecondResponseColor)
        Me.gbxQuestions.Controls.Add(Me.cpFirstResponse)
        Me.gbxQuestions.Controls.Add(Me.lblThirdResponseColor)
        Me.gbxQuestions.Controls.Add(Me.cpStartingCell)
        Me.gbxQuestions.CornerRadius = 12
        Me.gbxQuestions.DrawGradientBox = False
        Me.gbxQuestions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxQuestions.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxQuestions.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxQuestions.Name = "gbxQuestions"
        Me.gbxQuestions.TabStop = False
        Me.gbxQuestions.TextBackColor = System.Drawing.Color.White
        Me.gbxQuestions.TitleInBorder = False
        '
        'btnClearSound
        '
        resources.ApplyResources(Me.btnClearSound, "btnClearSound")
        Me.btnClearSound.AntiAlias = False
        Me.btnClearSound.AsHyperlink = False
        Me.btnClearSound.AutoAdjustImageColor = True
        Me.btnClearSound.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnClearSound.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClearSound.ButtonAlpha = 255
        Me.btnClearSound.CornerRadius = 7
        Me.btnClearSound.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnClearSound.DrawBGColor = False
        Me.btnClearSound.DropDownContextMenuStrip = Nothing
        Me.btnClearSound.Highlight = True
        Me.btnClearSound.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnClearSound.Image = Nothing
        Me.btnClearSound.Name = "btnClearSound"
        Me.btnClearSound.Selected = False
        Me.btnClearSound.ShowFocus = True
        Me.btnClearSound.Toggleable = False
        Me.btnClearSound.UseDarkStyle = False
        Me.btnClearSound.UseTPStyle = True
        '
        'btnApplyAll_IncorrectPoints
        '
        resources.ApplyResources(Me.btnApplyAll_IncorrectPoints, "btnApplyAll_IncorrectPoints")
        Me.btnApplyAll_IncorrectPoints.AntiAlias = False
        Me.btnApplyAll_IncorrectPoints.AsHyperlink = False
        Me.btnApplyAll_IncorrectPoints.AutoAdjustImageColor = True
        Me.btnApplyAll_IncorrectPoints.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_IncorrectPoints.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_IncorrectPoints.ButtonAlpha = 255
        Me.btnApplyAll_IncorrectPoints.CornerRadius = 7
        Me.btnApplyAll_IncorrectPoints.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_IncorrectPoints.DrawBGColor = False
        Me.btnApplyAll_IncorrectPoints.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_IncorrectPoints.Highlight = True
        Me.btnApplyAll_IncorrectPoints.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_IncorrectPoints.Image = Nothing
        Me.btnApplyAll_IncorrectPoints.Name = "btnApplyAll_IncorrectPoints"
        Me.btnApplyAll_IncorrectPoints.Selected = False
        Me.btnApplyAll_IncorrectPoints.ShowFocus = True
        Me.btnApplyAll_IncorrectPoints.Toggleable = False
        Me.btnApplyAll_IncorrectPoints.UseDarkStyle = False
        Me.btnApplyAll_IncorrectPoints.UseTPStyle = True
        '
        'btnApplyAll_Prompts
        '
        resources.ApplyResources(Me.btnApplyAll_Prompts, "btnApplyAll_Prompts")
        Me.btnApplyAll_Prompts.AntiAlias = False
        Me.btnApplyAll_Prompts.AsHyperlink = False
        Me.btnApplyAll_Prompts.AutoAdjustImageColor = True
        Me.btnApplyAll_Prompts.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_Prompts.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_Prompts.ButtonAlpha = 255
        Me.btnApplyAll_Prompts.CornerRadius = 7
        Me.btnApplyAll_Prompts.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_Prompts.DrawBGColor = False
        Me.btnApplyAll_Prompts.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_Prompts.Highlight = True
        Me.btnApplyAll_Prompts.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_Prompts.Image = Nothing
        Me.btnApplyAll_Prompts.Name = "btnApplyAll_Prompts"
        Me.btnApplyAll_Prompts.Selected = False
        Me.btnApplyAll_Prompts.ShowFocus = True
        Me.btnApplyAll_Prompts.Toggleable = False
        Me.btnApplyAll_Prompts.UseDarkStyle = False
        Me.btnApplyAll_Prompts.UseTPStyle = True
        '
        'btnApplyAll_CorrectPoints
        '
        resources.ApplyResources(Me.btnApplyAll_CorrectPoints, "btnApplyAll_CorrectPoints")
        Me.btnApplyAll_CorrectPoints.AntiAlias = False
        Me.btnApplyAll_CorrectPoints.AsHyperlink = False
        Me.btnApplyAll_CorrectPoints.AutoAdjustImageColor = True
        Me.btnApplyAll_CorrectPoints.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_CorrectPoints.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_CorrectPoints.ButtonAlpha = 255
        Me.btnApplyAll_CorrectPoints.CornerRadius = 7
        Me.btnApplyAll_CorrectPoints.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_CorrectPoints.DrawBGColor = False
        Me.btnApplyAll_CorrectPoints.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_CorrectPoints.Highlight = True
        Me.btnApplyAll_CorrectPoints.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_CorrectPoints.Image = Nothing
        Me.btnApplyAll_CorrectPoints.Name = "btnApplyAll_CorrectPoints"
        Me.btnApplyAll_CorrectPoints.Selected = False
        Me.btnApplyAll_CorrectPoints.ShowFocus = True
        Me.btnApplyAll_CorrectPoints.Toggleable = False
        Me.btnApplyAll_CorrectPoints.UseDarkStyle = False
        Me.btnApplyAll_CorrectPoints.UseTPStyle = True
        '
        'btnApplyAll_CountdownSound
        '
        resources.ApplyResources(Me.btnApplyAll_CountdownSound, "btnApplyAll_CountdownSound")
        Me.btnApplyAll_CountdownSound.AntiAlias = False
        Me.btnApplyAll_CountdownSound.AsHyperlink = False
        Me.btnApplyAll_CountdownSound.AutoAdjustImageColor = True
        Me.btnApplyAll_CountdownSound.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_CountdownSound.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_CountdownSound.ButtonAlpha = 255
        Me.btnApplyAll_CountdownSound.CornerRadius = 7
        Me.btnApplyAll_CountdownSound.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_CountdownSound.DrawBGColor = False
        Me.btnApplyAll_CountdownSound.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_CountdownSound.Highlight = True
        Me.btnApplyAll_CountdownSound.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_CountdownSound.Image = Nothing
        Me.btnApplyAll_CountdownSound.Name = "btnApplyAll_CountdownSound"
        Me.btnApplyAll_CountdownSound.Selected = False
        Me.btnApplyAll_CountdownSound.ShowFocus = True
        Me.btnApplyAll_CountdownSound.Toggleable = False
        Me.btnApplyAll_CountdownSound.UseDarkStyle = False
        Me.btnApplyAll_CountdownSound.UseTPStyle = True
        '
        'btnApplyAll_CountdownSeconds
        '
        resources.ApplyResources(Me.btnApplyAll_CountdownSeconds, "btnApplyAll_CountdownSeconds")
        Me.btnApplyAll_CountdownSeconds.AntiAlias = False
        Me.btnApplyAll_CountdownSeconds.AsHyperlink = False
        Me.btnApplyAll_CountdownSeconds.AutoAdjustImageColor = True
        Me.btnApplyAll_CountdownSeconds.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_CountdownSeconds.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_CountdownSeconds.ButtonAlpha = 255
        Me.btnApplyAll_CountdownSeconds.CornerRadius = 7
        Me.btnApplyAll_CountdownSeconds.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_CountdownSeconds.DrawBGColor = False
        Me.btnApplyAll_CountdownSeconds.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_CountdownSeconds.Highlight = True
        Me.btnApplyAll_CountdownSeconds.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_CountdownSeconds.Image = Nothing
        Me.btnApplyAll_CountdownSeconds.Name = "btnApplyAll_CountdownSeconds"
        Me.btnApplyAll_CountdownSeconds.Selected = False
        Me.btnApplyAll_CountdownSeconds.ShowFocus = True
        Me.btnApplyAll_CountdownSeconds.Toggleable = False
        Me.btnApplyAll_CountdownSeconds.UseDarkStyle = False
        Me.btnApplyAll_CountdownSeconds.UseTPStyle = True
        '
        'btnApplyAll_AutoOpen
        '
        resources.ApplyResources(Me.btnApplyAll_AutoOpen, "btnApplyAll_AutoOpen")
        Me.btnApplyAll_AutoOpen.AntiAlias = False
        Me.btnApplyAll_AutoOpen.AsHyperlink = False
        Me.btnApplyAll_AutoOpen.AutoAdjustImageColor = True
        Me.btnApplyAll_AutoOpen.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_AutoOpen.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_AutoOpen.ButtonAlpha = 255
        Me.btnApplyAll_AutoOpen.CornerRadius = 7
        Me.btnApplyAll_AutoOpen.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_AutoOpen.DrawBGColor = False
        Me.btnApplyAll_AutoOpen.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_AutoOpen.Highlight = True
        Me.btnApplyAll_AutoOpen.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_AutoOpen.Image = Nothing
        Me.btnApplyAll_AutoOpen.Name = "btnApplyAll_AutoOpen"
        Me.btnApplyAll_AutoOpen.Selected = False
        Me.btnApplyAll_AutoOpen.ShowFocus = True
        Me.btnApplyAll_AutoOpen.Toggleable = False
        Me.btnApplyAll_AutoOpen.UseDarkStyle = False
        Me.btnApplyAll_AutoOpen.UseTPStyle = True
        '
        'btnApplyAll_AutoAdvance
        '
        resources.ApplyResources(Me.btnApplyAll_AutoAdvance, "btnApplyAll_AutoAdvance")
        Me.btnApplyAll_AutoAdvance.AntiAlias = False
        Me.btnApplyAll_AutoAdvance.AsHyperlink = False
        Me.btnApplyAll_AutoAdvance.AutoAdjustImageColor = True
        Me.btnApplyAll_AutoAdvance.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_AutoAdvance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_AutoAdvance.ButtonAlpha = 255
        Me.btnApplyAll_AutoAdvance.CornerRadius = 7
        Me.btnApplyAll_AutoAdvance.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_AutoAdvance.DrawBGColor = False
        Me.btnApplyAll_AutoAdvance.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_AutoAdvance.Highlight = True
        Me.btnApplyAll_AutoAdvance.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_AutoAdvance.Image = Nothing
        Me.btnApplyAll_AutoAdvance.Name = "btnApplyAll_AutoAdvance"
        Me.btnApplyAll_AutoAdvance.Selected = False
        Me.btnApplyAll_AutoAdvance.ShowFocus = True
        Me.btnApplyAll_AutoAdvance.Toggleable = False
        Me.btnApplyAll_AutoAdvance.UseDarkStyle = False
        Me.btnApplyAll_AutoAdvance.UseTPStyle = True
        '
        'btnApplyAll_BulletFormat
        '
        resources.ApplyResources(Me.btnApplyAll_BulletFormat, "btnApplyAll_BulletFormat")
        Me.btnApplyAll_BulletFormat.AntiAlias = False
        Me.btnApplyAll_BulletFormat.AsHyperlink = False
        Me.btnApplyAll_BulletFormat.AutoAdjustImageColor = True
        Me.btnApplyAll_BulletFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_BulletFormat.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_BulletFormat.ButtonAlpha = 255
        Me.btnApplyAll_BulletFormat.CornerRadius = 7
        Me.btnApplyAll_BulletFormat.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_BulletFormat.DrawBGColor = False
        Me.btnApplyAll_BulletFormat.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_BulletFormat.Highlight = True
        Me.btnApplyAll_BulletFormat.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_BulletFormat.Image = Nothing
        Me.btnApplyAll_BulletFormat.Name = "btnApplyAll_BulletFormat"
        Me.btnApplyAll_BulletFormat.Selected = False
        Me.btnApplyAll_BulletFormat.ShowFocus = True
        Me.btnApplyAll_BulletFormat.Toggleable = False
        Me.btnApplyAll_BulletFormat.UseDarkStyle = False
        Me.btnApplyAll_BulletFormat.UseTPStyle = True
        '
        'btnApplyAll_FirstResponse
        '
        resources.ApplyResources(Me.btnApplyAll_FirstResponse, "btnApplyAll_FirstResponse")
        Me.btnApplyAll_FirstResponse.AntiAlias = False
        Me.btnApplyAll_FirstResponse.AsHyperlink = False
        Me.btnApplyAll_FirstResponse.AutoAdjustImageColor = True
        Me.btnApplyAll_FirstResponse.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_FirstResponse.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_FirstResponse.ButtonAlpha = 255
        Me.btnApplyAll_FirstResponse.CornerRadius = 7
        Me.btnApplyAll_FirstResponse.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_FirstResponse.DrawBGColor = False
        Me.btnApplyAll_FirstResponse.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_FirstResponse.Highlight = True
        Me.btnApplyAll_FirstResponse.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_FirstResponse.Image = Nothing
        Me.btnApplyAll_FirstResponse.Name = "btnApplyAll_FirstResponse"
        Me.btnApplyAll_FirstResponse.Selected = False
        Me.btnApplyAll_FirstResponse.ShowFocus = True
        Me.btnApplyAll_FirstResponse.Toggleable = False
        Me.btnApplyAll_FirstResponse.UseDarkStyle = False
        Me.btnApplyAll_FirstResponse.UseTPStyle = True
        '
        'chkAcceptFirstResponseOnly
        '
        resources.ApplyResources(Me.chkAcceptFirstResponseOnly, "chkAcceptFirstResponseOnly")
        Me.chkAcceptFirstResponseOnly.Name = "chkAcceptFirstResponseOnly"
        Me.ToolTip1.SetToolTip(Me.chkAcceptFirstResponseOnly, resources.GetString("chkAcceptFirstResponseOnly.ToolTip"))
        Me.chkAcceptFirstResponseOnly.UseVisualStyleBackColor = True
        '
        'cboCountdownTimer
        '
        resources.ApplyResources(Me.cboCountdownTimer, "cboCountdownTimer")
        Me.cboCountdownTimer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCountdownTimer.FormattingEnabled = True
        Me.cboCountdownTimer.Name = "cboCountdownTimer"
        Me.ToolTip1.SetToolTip(Me.cboCountdownTimer, resources.GetString("cboCountdownTimer.ToolTip"))
        '
        'lblBulletFormat
        '
        resources.ApplyResources(Me.lblBulletFormat, "lblBulletFormat")
        Me.lblBulletFormat.Name = "lblBulletFormat"
        Me.ToolTip1.SetToolTip(Me.lblBulletFormat, resources.GetString("lblBulletFormat.ToolTip"))
        '
        'lblCountdownTimer
        '
        resources.ApplyResources(Me.lblCountdownTimer, "lblCountdownTimer")
        Me.lblCountdownTimer.Name = "lblCountdownTimer"
        Me.ToolTip1.SetToolTip(Me.lblCountdownTimer, resources.GetString("lblCountdownTimer.ToolTip"))
        '
        'cboBulletFormat
        '
        resources.ApplyResources(Me.cboBulletFormat, "cboBulletFormat")
        Me.cboBulletFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBulletFormat.FormattingEnabled = True
        Me.cboBulletFormat.Name = "cboBulletFormat"
        Me.ToolTip1.SetToolTip(Me.cboBulletFormat, resources.GetString("cboBulletFormat.ToolTip"))
        '
        'cboRotationInterval
        '
        resources.ApplyResources(Me.cboRotationInterval, "cboRotationInterval")
        Me.cboRotationInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRotationInterval.FormattingEnabled = True
        Me.cboRotationInterval.Name = "cboRotationInterval"
        Me.ToolTip1.SetToolTip(Me.cboRotationInterval, resources.GetString("cboRotationInterval.ToolTip"))
        '
        'chkAutoAdvanceAfterObjects
        '
        resources.ApplyResources(Me.chkAutoAdvanceAfterObjects, "chkAutoAdvanceAfterObjects")
        Me.chkAutoAdvanceAfterObjects.Name = "chkAutoAdvanceAfterObjects"
        Me.ToolTip1.SetToolTip(Me.chkAutoAdvanceAfterObjects, resources.GetString("chkAutoAdvanceAfterObjects.ToolTip"))
        Me.chkAutoAdvanceAfterObjects.UseVisualStyleBackColor = True
        '
        'lblSeconds
        '
        resources.ApplyResources(Me.lblSeconds, "lblSeconds")
        Me.lblSeconds.Name = "lblSeconds"
        '
        'chkAutomaticallyOpenPolling
        '
        resources.ApplyResources(Me.chkAutomaticallyOpenPolling, "chkAutomaticallyOpenPolling")
        Me.chkAutomaticallyOpenPolling.Name = "chkAutomaticallyOpenPolling"
        Me.ToolTip1.SetToolTip(Me.chkAutomaticallyOpenPolling, resources.GetString("chkAutomaticallyOpenPolling.ToolTip"))
        Me.chkAutomaticallyOpenPolling.UseVisualStyleBackColor = True
        '
        'txtPromptText
        '
        resources.ApplyResources(Me.txtPromptText, "txtPromptText")
        Me.txtPromptText.Name = "txtPromptText"
        Me.ToolTip1.SetToolTip(Me.txtPromptText, resources.GetString("txtPromptText.ToolTip"))
        '
        'lblCountdownSeconds
        '
        resources.ApplyResources(Me.lblCountdownSeconds, "lblCountdownSeconds")
        Me.lblCountdownSeconds.Name = "lblCountdownSeconds"
        Me.ToolTip1.SetToolTip(Me.lblCountdownSeconds, resources.GetString("lblCountdownSeconds.ToolTip"))
        '
        'lblPromptText
        '
        resources.ApplyResources(Me.lblPromptText, "lblPromptText")
        Me.lblPromptText.Name = "lblPromptText"
        Me.ToolTip1.SetToolTip(Me.lblPromptText, resources.GetString("lblPromptText.ToolTip"))
        '
        'txtCountdownTime
        '
        resources.ApplyResources(Me.txtCountdownTime, "txtCountdownTime")
        Me.txtCountdownTime.ForeColor = System.Drawing.Color.Gray
        Me.txtCountdownTime.Maximum = 999.0R
        Me.txtCountdownTime.Minimum = 1.0R
        Me.txtCountdownTime.Name = "txtCountdownTime"
        Me.txtCountdownTime.RemoveLeadingZeroes = True
        Me.ToolTip1.SetToolTip(Me.txtCountdownTime, resources.GetString("txtCountdownTime.ToolTip"))
        Me.txtCountdownTime.UsePlaceHolder = True
        Me.txtCountdownTime.ValidateOnEnter = False
        '
        'cboPrompt
        '
        resources.ApplyResources(Me.cboPrompt, "cboPrompt")
        Me.cboPrompt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrompt.FormattingEnabled = True
        Me.cboPrompt.Name = "cboPrompt"
        Me.ToolTip1.SetToolTip(Me.cboPrompt, resources.GetString("cboPrompt.ToolTip"))
        '
        'lblCountdownSound
        '
        resources.ApplyResources(Me.lblCountdownSound, "lblCountdownSound")
        Me.lblCountdownSound.Name = "lblCountdownSound"
        Me.ToolTip1.SetToolTip(Me.lblCountdownSound, resources.GetString("lblCountdownSound.ToolTip"))
        '
        'lblPrompt
        '
        resources.ApplyResources(Me.lblPrompt, "lblPrompt")
        Me.lblPrompt.Name = "lblPrompt"
        Me.ToolTip1.SetToolTip(Me.lblPrompt, resources.GetString("lblPrompt.ToolTip"))
        '
        'txtCountdownSound
        '
        resources.ApplyResources(Me.txtCountdownSound, "txtCountdownSound")
        Me.txtCountdownSound.Name = "txtCountdownSound"
        Me.txtCountdownSound.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtCountdownSound, resources.GetString("txtCountdownSound.ToolTip"))
        '
        'lblPointValues
        '
        resources.ApplyResources(Me.lblPointValues, "lblPointValues")
        Me.lblPointValues.Name = "lblPointValues"
        '
        'btnCountdownSound
        '
        resources.ApplyResources(Me.btnCountdownSound, "btnCountdownSound")
        Me.btnCountdownSound.AntiAlias = False
        Me.btnCountdownSound.AsHyperlink = False
        Me.btnCountdownSound.AutoAdjustImageColor = True
        Me.btnCountdownSound.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCountdownSound.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCountdownSound.ButtonAlpha = 255
        Me.btnCountdownSound.CornerRadius = 7
        Me.btnCountdownSound.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnCountdownSound.DrawBGColor = False
        Me.btnCountdownSound.DropDownContextMenuStrip = Nothing
        Me.btnCountdownSound.Highlight = True
        Me.btnCountdownSound.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCountdownSound.Image = Nothing
        Me.btnCountdownSound.Name = "btnCountdownSound"
        Me.btnCountdownSound.Selected = False
        Me.btnCountdownSound.ShowFocus = True
        Me.btnCountdownSound.Toggleable = False
        Me.btnCountdownSound.UseDarkStyle = False
        Me.btnCountdownSound.UseTPStyle = True
        '
        'txtIncorrectPointValue
        '
        Me.txtIncorrectPointValue.AllowDecimal = True
        resources.ApplyResources(Me.txtIncorrectPointValue, "txtIncorrectPointValue")
        Me.txtIncorrectPointValue.ForeColor = System.Drawing.Color.Black
        Me.txtIncorrectPointValue.Maximum = 10000.0R
        Me.txtIncorrectPointValue.Minimum = -10000.0R
        Me.txtIncorrectPointValue.Name = "txtIncorrectPointValue"
        Me.txtIncorrectPointValue.RemoveLeadingZeroes = True
        Me.ToolTip1.SetToolTip(Me.txtIncorrectPointValue, resources.GetString("txtIncorrectPointValue.ToolTip"))
        Me.txtIncorrectPointValue.UsePlaceHolder = True
        Me.txtIncorrectPointValue.ValidateOnEnter = False
        '
        'chkResponseGrid
        '
        resources.ApplyResources(Me.chkResponseGrid, "chkResponseGrid")
        Me.chkResponseGrid.Name = "chkResponseGrid"
        Me.ToolTip1.SetToolTip(Me.chkResponseGrid, resources.GetString("chkResponseGrid.ToolTip"))
        Me.chkResponseGrid.UseVisualStyleBackColor = True
        '
        'txtCorrectPointValue
        '
        Me.txtCorrectPointValue.AllowDecimal = True
        resources.ApplyResources(Me.txtCorrectPointValue, "txtCorrectPointValue")
        Me.txtCorrectPointValue.ForeColor = System.Drawing.Color.Black
        Me.txtCorrectPointValue.Maximum = 10000.0R
        Me.txtCorrectPointValue.Minimum = -10000.0R
        Me.txtCorrectPointValue.Name = "txtCorrectPointValue"
        Me.txtCorrectPointValue.RemoveLeadingZeroes = True
        Me.ToolTip1.SetToolTip(Me.txtCorrectPointValue, resources.GetString("txtCorrectPointValue.ToolTip"))
        Me.txtCorrectPointValue.UsePlaceHolder = True
        Me.txtCorrectPointValue.ValidateOnEnter = False
        '
        'lblResponseGridType
        '
        resources.ApplyResources(Me.lblResponseGridType, "lblResponseGridType")
        Me.lblResponseGridType.Name = "lblResponseGridType"
        Me.ToolTip1.SetToolTip(Me.lblResponseGridType, resources.GetString("lblResponseGridType.ToolTip"))
        '
        'lblIncorrectPointValues
        '
        resources.ApplyResources(Me.lblIncorrectPointValues, "lblIncorrectPointValues")
        Me.lblIncorrectPointValues.Name = "lblIncorrectPointValues"
        Me.ToolTip1.SetToolTip(Me.lblIncorrectPointValues, resources.GetString("lblIncorrectPointValues.ToolTip"))
        '
        'cboResponseGridType
        '
        resources.ApplyResources(Me.cboResponseGridType, "cboResponseGridType")
        Me.cboResponseGridType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResponseGridType.FormattingEnabled = True
        Me.cboResponseGridType.Name = "cboResponseGridType"
        Me.ToolTip1.SetToolTip(Me.cboResponseGridType, resources.GetString("cboResponseGridType.ToolTip"))
        '
        'lblCorrectPointValue
        '
        resources.ApplyResources(Me.lblCorrectPointValue, "lblCorrectPointValue")
        Me.lblCorrectPointValue.Name = "lblCorrectPointValue"
        Me.ToolTip1.SetToolTip(Me.lblCorrectPointValue, resources.GetString("lblCorrectPointValue.ToolTip"))
        '
        'lblResponseGridText
        '
        resources.ApplyResources(Me.lblResponseGridText, "lblResponseGridText")
        Me.lblResponseGridText.Name = "lblResponseGridText"
        Me.ToolTip1.SetToolTip(Me.lblResponseGridText, resources.GetString("lblResponseGridText.ToolTip"))
        '
        'chkAllOrNothingScoring
        '
        resources.ApplyResources(Me.chkAllOrNothingScoring, "chkAllOrNothingScoring")
        Me.chkAllOrNothingScoring.Name = "chkAllOrNothingScoring"
        Me.ToolTip1.SetToolTip(Me.chkAllOrNothingScoring, resources.GetString("chkAllOrNothingScoring.ToolTip"))
        Me.chkAllOrNothingScoring.UseVisualStyleBackColor = True
        '
        'cboResponseGridText
        '
        resources.ApplyResources(Me.cboResponseGridText, "cboResponseGridText")
        Me.cboResponseGridText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResponseGridText.DropDownWidth = 160
        Me.cboResponseGridText.FormattingEnabled = True
        Me.cboResponseGridText.Name = "cboResponseGridText"
        Me.ToolTip1.SetToolTip(Me.cboResponseGridText, resources.GetString("cboResponseGridText.ToolTip"))
        '
        'chkAllowDuplicates
        '
        resources.ApplyResources(Me.chkAllowDuplicates, "chkAllowDuplicates")
        Me.chkAllowDuplicates.Name = "chkAllowDuplicates"
        Me.ToolTip1.SetToolTip(Me.chkAllowDuplicates, resources.GetString("chkAllowDuplicates.ToolTip"))
        Me.chkAllowDuplicates.UseVisualStyleBackColor = True
        '
        'lblRotationInterval
        '
        resources.ApplyResources(Me.lblRotationInterval, "lblRotationInterval")
        Me.lblRotationInterval.Name = "lblRotationInterval"
        Me.ToolTip1.SetToolTip(Me.lblRotationInterval, resources.GetString("lblRotationInterval.ToolTip"))
        '
        'cboNumResponses
        '
        resources.ApplyResources(Me.cboNumResponses, "cboNumResponses")
        Me.cboNumResponses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNumResponses.FormattingEnabled = True
        Me.cboNumResponses.Name = "cboNumResponses"
        Me.ToolTip1.SetToolTip(Me.cboNumResponses, resources.GetString("cboNumResponses.ToolTip"))
        '
        'lblFontSize
        '
        resources.ApplyResources(Me.lblFontSize, "lblFontSize")
        Me.lblFontSize.Name = "lblFontSize"
        Me.ToolTip1.SetToolTip(Me.lblFontSize, resources.GetString("lblFontSize.ToolTip"))
        '
        'lblNumResponses
        '
        resources.ApplyResources(Me.lblNumResponses, "lblNumResponses")
        Me.lblNumResponses.Name = "lblNumResponses"
        Me.ToolTip1.SetToolTip(Me.lblNumResponses, resources.GetString("lblNumResponses.ToolTip"))
        '
        'cboFontSize
        '
        resources.ApplyResources(Me.cboFontSize, "cboFontSize")
        Me.cboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontSize.FormattingEnabled = True
        Me.cboFontSize.Name = "cboFontSize"
        Me.ToolTip1.SetToolTip(Me.cboFontSize, resources.GetString("cboFontSize.ToolTip"))
        '
        'chkMultipleResponses
        '
        resources.ApplyResources(Me.chkMultipleResponses, "chkMultipleResponses")
        Me.chkMultipleResponses.Name = "chkMultipleResponses"
        Me.ToolTip1.SetToolTip(Me.chkMultipleResponses, resources.GetString("chkMultipleResponses.ToolTip"))
        Me.chkMultipleResponses.UseVisualStyleBackColor = True
        '
        'lblStartingCellColor
        '
        resources.ApplyResources(Me.lblStartingCellColor, "lblStartingCellColor")
        Me.lblStartingCellColor.Name = "lblStartingCellColor"
        Me.ToolTip1.SetToolTip(Me.lblStartingCellColor, resources.GetString("lblStartingCellColor.ToolTip"))
        '
        'cpThirdResponse
        '
        resources.ApplyResources(Me.cpThirdResponse, "cpThirdResponse")
        Me.cpThirdResponse.BackColor = System.Drawing.Color.Transparent
        Me.cpThirdResponse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpThirdResponse.Color = System.Drawing.Color.Gray
        Me.cpThirdResponse.ColorIndex = -1
        Me.cpThirdResponse.Name = "cpThirdResponse"
        Me.ToolTip1.SetToolTip(Me.cpThirdResponse, resources.GetString("cpThirdResponse.ToolTip"))
        Me.cpThirdResponse.UseLimitedColors = False
        '
        'lblFirstResponseColor
        '
        resources.ApplyResources(Me.lblFirstResponseColor, "lblFirstResponseColor")
        Me.lblFirstResponseColor.Name = "lblFirstResponseColor"
        Me.ToolTip1.SetToolTip(Me.lblFirstResponseColor, resources.GetString("lblFirstResponseColor.ToolTip"))
        '
        'cpSecondResponse
        '
        resources.ApplyResources(Me.cpSecondResponse, "cpSecondResponse")
        Me.cpSecondResponse.BackColor = System.Drawing.Color.Transparent
        Me.cpSecondResponse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpSecondResponse.Color = System.Drawing.Color.Gray
        Me.cpSecondResponse.ColorIndex = -1
        Me.cpSecondResponse.Name = "cpSecondResponse"
        Me.ToolTip1.SetToolTip(Me.cpSecondResponse, resources.GetString("cpSecondResponse.ToolTip"))
        Me.cpSecondResponse.UseLimitedColors = False
        '
        'lblSecondResponseColor
        '
        resources.ApplyResources(Me.lblSecondResponseColor, "lblSecondResponseColor")
        Me.lblSecondResponseColor.Name = "lblSecondResponseColor"
        Me.ToolTip1.SetToolTip(Me.lblSecondResponseColor, resources.GetString("lblSecondResponseColor.ToolTip"))
        '
        'cpFirstResponse
        '
        resources.ApplyResources(Me.cpFirstResponse, "cpFirstResponse")
        Me.cpFirstResponse.BackColor = System.Drawing.Color.Transparent
        Me.cpFirstResponse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpFirstResponse.Color = System.Drawing.Color.Gray
        Me.cpFirstResponse.ColorIndex = -1
        Me.cpFirstResponse.Name = "cpFirstResponse"
        Me.ToolTip1.SetToolTip(Me.cpFirstResponse, resources.GetString("cpFirstResponse.ToolTip"))
        Me.cpFirstResponse.UseLimitedColors = False
        '
        'lblThirdResponseColor
        '
        resources.ApplyResources(Me.lblThirdResponseColor, "lblThirdResponseColor")
        Me.lblThirdResponseColor.Name = "lblThirdResponseColor"
        Me.ToolTip1.SetToolTip(Me.lblThirdResponseColor, resources.GetString("lblThirdResponseColor.ToolTip"))
        '
        'cpStartingCell
        '
        resources.ApplyResources(Me.cpStartingCell, "cpStartingCell")
        Me.cpStartingCell.BackColor = System.Drawing.Color.Transparent
        Me.cpStartingCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpStartingCell.Color = System.Drawing.Color.Gray
        Me.cpStartingCell.ColorIndex = -1
        Me.cpStartingCell.Name = "cpStartingCell"
        Me.ToolTip1.SetToolTip(Me.cpStartingCell, resources.GetString("cpStartingCell.ToolTip"))
        Me.cpStartingCell.UseLimitedColors = False
        '
        'gbxCharts
        '
        resources.ApplyResources(Me.gbxCharts, "gbxCharts")
        Me.gbxCharts.BackColor = System.Drawing.Color.Transparent
        Me.gbxCharts.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxCharts.BorderThickness = 1
        Me.gbxCharts.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxCharts.Controls.Add(Me.btnApplyAll_AutoFormatCharts)
        Me.gbxCharts.Controls.Add(Me.chkAutoFormatChart)
        Me.gbxCharts.Controls.Add(Me.btnApplyAll_ShowResults)
        Me.gbxCharts.Controls.Add(Me.btnApplyAll_ChartValues)
        Me.gbxCharts.Controls.Add(Me.btnApplyAll_ChartLabels)
        Me.gbxCharts.Controls.Add(Me.btnApplyAll_ChartColors)
        Me.gbxCharts.Controls.Add(Me.lblChartColors)
        Me.gbxCharts.Controls.Add(Me.cboResultsDisplay)
        Me.gbxCharts.Controls.Add(Me.cboChartColors)
        Me.gbxCharts.Controls.Add(Me.lblResultsDisplay)
        Me.gbxCharts.Controls.Add(Me.lblDefinedChartColors)
        Me.gbxCharts.Controls.Add(Me.chkShowResults)
        Me.gbxCharts.Controls.Add(Me.lblChartColor1)
        Me.gbxCharts.Controls.Add(Me.cboResponseDivisor)
        Me.gbxCharts.Controls.Add(Me.lblChartColor2)
        Me.gbxCharts.Controls.Add(Me.lblResponseDivisor)
        Me.gbxCharts.Controls.Add(Me.lblChartColor3)
        Me.gbxCharts.Controls.Add(Me.cboDefaultChartType)
        Me.gbxCharts.Controls.Add(Me.lblChartColor4)
        Me.gbxCharts.Controls.Add(Me.lblDefaultChartType)
        Me.gbxCharts.Controls.Add(Me.lblChartColor5)
        Me.gbxCharts.Controls.Add(Me.cboChartValue)
        Me.gbxCharts.Controls.Add(Me.cpChartColor1)
        Me.gbxCharts.Controls.Add(Me.lblChartValue)
        Me.gbxCharts.Controls.Add(Me.cpChartColor2)
        Me.gbxCharts.Controls.Add(Me.cboChartLabels)
        Me.gbxCharts.Controls.Add(Me.cpChartColor3)
        Me.gbxCharts.Controls.Add(Me.lblChartLabels)
        Me.gbxCharts.Controls.Add(Me.cpChartColor5)
        Me.gbxCharts.Controls.Add(Me.cpDefinedLabelColor)
        Me.gbxCharts.Controls.Add(Me.cpChartColor4)
        Me.gbxCharts.Controls.Add(Me.cpChartColor9)
        Me.gbxCharts.Controls.Add(Me.cpChartColor10)
        Me.gbxCharts.Controls.Add(Me.cpChartColor8)
        Me.gbxCharts.Controls.Add(Me.cpChartColor7)
        Me.gbxCharts.Controls.Add(Me.cpChartColor6)
        Me.gbxCharts.Controls.Add(Me.lblDefinedLabelColors)
        Me.gbxCharts.Controls.Add(Me.lblChartColor6)
        Me.gbxCharts.Controls.Add(Me.lblChartColor7)
        Me.gbxCharts.Controls.Add(Me.lblChartColor8)
        Me.gbxCharts.Controls.Add(Me.lblChartColor9)
        Me.gbxCharts.Controls.Add(Me.lblChartColor10)
        Me.gbxCharts.CornerRadius = 12
        Me.gbxCharts.DrawGradientBox = False
        Me.gbxCharts.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxCharts.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxCharts.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxCharts.Name = "gbxCharts"
        Me.gbxCharts.TabStop = False
        Me.gbxCharts.TextBackColor = System.Drawing.Color.White
        Me.gbxCharts.TitleInBorder = False
        '
        'btnApplyAll_AutoFormatCharts
        '
        resources.ApplyResources(Me.btnApplyAll_AutoFormatCharts, "btnApplyAll_AutoFormatCharts")
        Me.btnApplyAll_AutoFormatCharts.AntiAlias = False
        Me.btnApplyAll_AutoFormatCharts.AsHyperlink = False
        Me.btnApplyAll_AutoFormatCharts.AutoAdjustImageColor = True
        Me.btnApplyAll_AutoFormatCharts.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_AutoFormatCharts.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_AutoFormatCharts.ButtonAlpha = 255
        Me.btnApplyAll_AutoFormatCharts.CornerRadius = 7
        Me.btnApplyAll_AutoFormatCharts.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_AutoFormatCharts.DrawBGColor = False
        Me.btnApplyAll_AutoFormatCharts.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_AutoFormatCharts.Highlight = True
        Me.btnApplyAll_AutoFormatCharts.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_AutoFormatCharts.Image = Nothing
        Me.btnApplyAll_AutoFormatCharts.Name = "btnApplyAll_AutoFormatCharts"
        Me.btnApplyAll_AutoFormatCharts.Selected = False
        Me.btnApplyAll_AutoFormatCharts.ShowFocus = True
        Me.btnApplyAll_AutoFormatCharts.Toggleable = False
        Me.btnApplyAll_AutoFormatCharts.UseDarkStyle = False
        Me.btnApplyAll_AutoFormatCharts.UseTPStyle = True
        '
        'chkAutoFormatChart
        '
        resources.ApplyResources(Me.chkAutoFormatChart, "chkAutoFormatChart")
        Me.chkAutoFormatChart.Name = "chkAutoFormatChart"
        Me.ToolTip1.SetToolTip(Me.chkAutoFormatChart, resources.GetString("chkAutoFormatChart.ToolTip"))
        Me.chkAutoFormatChart.UseVisualStyleBackColor = True
        '
        'btnApplyAll_ShowResults
        '
        resources.ApplyResources(Me.btnApplyAll_ShowResults, "btnApplyAll_ShowResults")
        Me.btnApplyAll_ShowResults.AntiAlias = False
        Me.btnApplyAll_ShowResults.AsHyperlink = False
        Me.btnApplyAll_ShowResults.AutoAdjustImageColor = True
        Me.btnApplyAll_ShowResults.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_ShowResults.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_ShowResults.ButtonAlpha = 255
        Me.btnApplyAll_ShowResults.CornerRadius = 7
        Me.btnApplyAll_ShowResults.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_ShowResults.DrawBGColor = False
        Me.btnApplyAll_ShowResults.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_ShowResults.Highlight = True
        Me.btnApplyAll_ShowResults.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_ShowResults.Image = Nothing
        Me.btnApplyAll_ShowResults.Name = "btnApplyAll_ShowResults"
        Me.btnApplyAll_ShowResults.Selected = False
        Me.btnApplyAll_ShowResults.ShowFocus = True
        Me.btnApplyAll_ShowResults.Toggleable = False
        Me.btnApplyAll_ShowResults.UseDarkStyle = False
        Me.btnApplyAll_ShowResults.UseTPStyle = True
        '
        'btnApplyAll_ChartValues
        '
        resources.ApplyResources(Me.btnApplyAll_ChartValues, "btnApplyAll_ChartValues")
        Me.btnApplyAll_ChartValues.AntiAlias = False
        Me.btnApplyAll_ChartValues.AsHyperlink = False
        Me.btnApplyAll_ChartValues.AutoAdjustImageColor = True
        Me.btnApplyAll_ChartValues.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_ChartValues.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_ChartValues.ButtonAlpha = 255
        Me.btnApplyAll_ChartValues.CornerRadius = 7
        Me.btnApplyAll_ChartValues.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_ChartValues.DrawBGColor = False
        Me.btnApplyAll_ChartValues.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_ChartValues.Highlight = True
        Me.btnApplyAll_ChartValues.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_ChartValues.Image = Nothing
        Me.btnApplyAll_ChartValues.Name = "btnApplyAll_ChartValues"
        Me.btnApplyAll_ChartValues.Selected = False
        Me.btnApplyAll_ChartValues.ShowFocus = True
        Me.btnApplyAll_ChartValues.Toggleable = False
        Me.btnApplyAll_ChartValues.UseDarkStyle = False
        Me.btnApplyAll_ChartValues.UseTPStyle = True
        '
        'btnApplyAll_ChartLabels
        '
        resources.ApplyResources(Me.btnApplyAll_ChartLabels, "btnApplyAll_ChartLabels")
        Me.btnApplyAll_ChartLabels.AntiAlias = False
        Me.btnApplyAll_ChartLabels.AsHyperlink = False
        Me.btnApplyAll_ChartLabels.AutoAdjustImageColor = True
        Me.btnApplyAll_ChartLabels.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_ChartLabels.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_ChartLabels.ButtonAlpha = 255
        Me.btnApplyAll_ChartLabels.CornerRadius = 7
        Me.btnApplyAll_ChartLabels.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_ChartLabels.DrawBGColor = False
        Me.btnApplyAll_ChartLabels.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_ChartLabels.Highlight = True
        Me.btnApplyAll_ChartLabels.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_ChartLabels.Image = Nothing
        Me.btnApplyAll_ChartLabels.Name = "btnApplyAll_ChartLabels"
        Me.btnApplyAll_ChartLabels.Selected = False
        Me.btnApplyAll_ChartLabels.ShowFocus = True
        Me.btnApplyAll_ChartLabels.Toggleable = False
        Me.btnApplyAll_ChartLabels.UseDarkStyle = False
        Me.btnApplyAll_ChartLabels.UseTPStyle = True
        '
        'btnApplyAll_ChartColors
        '
        resources.ApplyResources(Me.btnApplyAll_ChartColors, "btnApplyAll_ChartColors")
        Me.btnApplyAll_ChartColors.AntiAlias = False
        Me.btnApplyAll_ChartColors.AsHyperlink = False
        Me.btnApplyAll_ChartColors.AutoAdjustImageColor = True
        Me.btnApplyAll_ChartColors.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAll_ChartColors.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAll_ChartColors.ButtonAlpha = 255
        Me.btnApplyAll_ChartColors.CornerRadius = 7
        Me.btnApplyAll_ChartColors.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Standard
        Me.btnApplyAll_ChartColors.DrawBGColor = False
        Me.btnApplyAll_ChartColors.DropDownContextMenuStrip = Nothing
        Me.btnApplyAll_ChartColors.Highlight = True
        Me.btnApplyAll_ChartColors.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAll_ChartColors.Image = Nothing
        Me.btnApplyAll_ChartColors.Name = "btnApplyAll_ChartColors"
        Me.btnApplyAll_ChartColors.Selected = False
        Me.btnApplyAll_ChartColors.ShowFocus = True
        Me.btnApplyAll_ChartColors.Toggleable = False
        Me.btnApplyAll_ChartColors.UseDarkStyle = False
        Me.btnApplyAll_ChartColors.UseTPStyle = True
        '
        'lblChartColors
        '
        resources.ApplyResources(Me.lblChartColors, "lblChartColors")
        Me.lblChartColors.Name = "lblChartColors"
        Me.ToolTip1.SetToolTip(Me.lblChartColors, resources.GetString("lblChartColors.ToolTip"))
        '
        'cboResultsDisplay
        '
        resources.ApplyResources(Me.cboResultsDisplay, "cboResultsDisplay")
        Me.cboResultsDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResultsDisplay.DropDownWidth = 270
        Me.cboResultsDisplay.FormattingEnabled = True
        Me.cboResultsDisplay.Name = "cboResultsDisplay"
        Me.ToolTip1.SetToolTip(Me.cboResultsDisplay, resources.GetString("cboResultsDisplay.ToolTip"))
        '
        'cboChartColors
        '
        resources.ApplyResources(Me.cboChartColors, "cboChartColors")
        Me.cboChartColors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartColors.FormattingEnabled = True
        Me.cboChartColors.Name = "cboChartColors"
        Me.ToolTip1.SetToolTip(Me.cboChartColors, resources.GetString("cboChartColors.ToolTip"))
        '
        'lblResultsDisplay
        '
        resources.ApplyResources(Me.lblResultsDisplay, "lblResultsDisplay")
        Me.lblResultsDisplay.Name = "lblResultsDisplay"
        Me.ToolTip1.SetToolTip(Me.lblResultsDisplay, resources.GetString("lblResultsDisplay.ToolTip"))
        '
        'lblDefinedChartColors
        '
        resources.ApplyResources(Me.lblDefinedChartColors, "lblDefinedChartColors")
        Me.lblDefinedChartColors.Name = "lblDefinedChartColors"
        '
        'chkShowResults
        '
        resources.ApplyResources(Me.chkShowResults, "chkShowResults")
        Me.chkShowResults.Name = "chkShowResults"
        Me.ToolTip1.SetToolTip(Me.chkShowResults, resources.GetString("chkShowResults.ToolTip"))
        Me.chkShowResults.UseVisualStyleBackColor = True
        '
        'lblChartColor1
        '
        resources.ApplyResources(Me.lblChartColor1, "lblChartColor1")
        Me.lblChartColor1.Name = "lblChartColor1"
        Me.ToolTip1.SetToolTip(Me.lblChartColor1, resources.GetString("lblChartColor1.ToolTip"))
        '
        'cboResponseDivisor
        '
        resources.ApplyResources(Me.cboResponseDivisor, "cboResponseDivisor")
        Me.cboResponseDivisor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResponseDivisor.FormattingEnabled = True
        Me.cboResponseDivisor.Name = "cboResponseDivisor"
        Me.ToolTip1.SetToolTip(Me.cboResponseDivisor, resources.GetString("cboResponseDivisor.ToolTip"))
        '
        'lblChartColor2
        '
        resources.ApplyResources(Me.lblChartColor2, "lblChartColor2")
        Me.lblChartColor2.Name = "lblChartColor2"
        Me.ToolTip1.SetToolTip(Me.lblChartColor2, resources.GetString("lblChartColor2.ToolTip"))
        '
        'lblResponseDivisor
        '
        resources.ApplyResources(Me.lblResponseDivisor, "lblResponseDivisor")
        Me.lblResponseDivisor.Name = "lblResponseDivisor"
        Me.ToolTip1.SetToolTip(Me.lblResponseDivisor, resources.GetString("lblResponseDivisor.ToolTip"))
        '
        'lblChartColor3
        '
        resources.ApplyResources(Me.lblChartColor3, "lblChartColor3")
        Me.lblChartColor3.Name = "lblChartColor3"
        Me.ToolTip1.SetToolTip(Me.lblChartColor3, resources.GetString("lblChartColor3.ToolTip"))
        '
        'cboDefaultChartType
        '
        resources.ApplyResources(Me.cboDefaultChartType, "cboDefaultChartType")
        Me.cboDefaultChartType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefaultChartType.FormattingEnabled = True
        Me.cboDefaultChartType.Name = "cboDefaultChartType"
        Me.ToolTip1.SetToolTip(Me.cboDefaultChartType, resources.GetString("cboDefaultChartType.ToolTip"))
        '
        'lblChartColor4
        '
        resources.ApplyResources(Me.lblChartColor4, "lblChartColor4")
        Me.lblChartColor4.Name = "lblChartColor4"
        Me.ToolTip1.SetToolTip(Me.lblChartColor4, resources.GetString("lblChartColor4.ToolTip"))
        '
        'lblDefaultChartType
        '
        resources.ApplyResources(Me.lblDefaultChartType, "lblDefaultChartType")
        Me.lblDefaultChartType.Name = "lblDefaultChartType"
        Me.ToolTip1.SetToolTip(Me.lblDefaultChartType, resources.GetString("lblDefaultChartType.ToolTip"))
        '
        'lblChartColor5
        '
        resources.ApplyResources(Me.lblChartColor5, "lblChartColor5")
        Me.lblChartColor5.Name = "lblChartColor5"
        Me.ToolTip1.SetToolTip(Me.lblChartColor5, resources.GetString("lblChartColor5.ToolTip"))
        '
        'cboChartValue
        '
        resources.ApplyResources(Me.cboChartValue, "cboChartValue")
        Me.cboChartValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartValue.FormattingEnabled = True
        Me.cboChartValue.Name = "cboChartValue"
        Me.ToolTip1.SetToolTip(Me.cboChartValue, resources.GetString("cboChartValue.ToolTip"))
        '
        'cpChartColor1
        '
        Me.cpChartColor1.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor1.Color = System.Drawing.Color.Gray
        Me.cpChartColor1.ColorIndex = -1
        resources.ApplyResources(Me.cpChartColor1, "cpChartColor1")
        Me.cpChartColor1.Name = "cpChartColor1"
        Me.ToolTip1.SetToolTip(Me.cpChartColor1, resources.GetString("cpChartColor1.ToolTip"))
        Me.cpChartColor1.UseLimitedColors = True
        '
        'lblChartValue
        '
        resources.ApplyResources(Me.lblChartValue, "lblChartValue")
        Me.lblChartValue.Name = "lblChartValue"
        Me.ToolTip1.SetToolTip(Me.lblChartValue, resources.GetString("lblChartValue.ToolTip"))
        '
        'cpChartColor2
        '
        Me.cpChartColor2.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor2.Color = System.Drawing.Color.Gray
        Me.cpChartColor2.ColorIndex = -1
        resources.ApplyResources(Me.cpChartColor2, "cpChartColor2")
        Me.cpChartColor2.Name = "cpChartColor2"
        Me.ToolTip1.SetToolTip(Me.cpChartColor2, resources.GetString("cpChartColor2.ToolTip"))
        Me.cpChartColor2.UseLimitedColors = True
        '
        'cboChartLabels
        '
        resources.ApplyResources(Me.cboChartLabels, "cboChartLabels")
        Me.cboChartLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartLabels.FormattingEnabled = True
        Me.cboChartLabels.Name = "cboChartLabels"
        Me.ToolTip1.SetToolTip(Me.cboChartLabels, resources.GetString("cboChartLabels.ToolTip"))
        '
        'cpChartColor3
        '
        Me.cpChartColor3.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor3.Color = System.Drawing.Color.Gray
        Me.cpChartColor3.ColorIndex = -1
        resources.ApplyResources(Me.cpChartColor3, "cpChartColor3")
        Me.cpChartColor3.Name = "cpChartColor3"
        Me.ToolTip1.SetToolTip(Me.cpChartColor3, resources.GetString("cpChartColor3.ToolTip"))
        Me.cpChartColor3.UseLimitedColors = True
        '
        'lblChartLabels
        '
        resources.ApplyResources(Me.lblChartLabels, "lblChartLabels")
        Me.lblChartLabels.Name = "lblChartLabels"
        Me.ToolTip1.SetToolTip(Me.lblChartLabels, resources.GetString("lblChartLabels.ToolTip"))
        '
        'cpChartColor5
        '
        Me.cpChartColor5.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor5.Color = System.Drawing.Color.Gray
        Me.cpChartColor5.ColorIndex = -1
        resources.ApplyResources(Me.cpChartColor5, "cpChartColor5")
        Me.cpChartColor5.Name = "cpChartColor5"
        Me.ToolTip1.SetToolTip(Me.cpChartColor5, resources.GetString("cpChartColor5.ToolTip"))
        Me.cpChartColor5.UseLimitedColors = True
        '
        'cpDefinedLabelColor
        '
        resources.ApplyResources(Me.cpDefinedLabelColor, "cpDefinedLabelColor")
        Me.cpDefinedLabelColor.BackColor = System.Drawing.Color.Transparent
        Me.cpDefinedLabelColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpDefinedLabelColor.Color = System.Drawing.Color.Gray
        Me.cpDefinedLabelColor.ColorIndex = -1
        Me.cpDefinedLabelColor.Name = "cpDefinedLabelColor"
        Me.ToolTip1.SetToolTip(Me.cpDefinedLabelColor, resources.GetString("cpDefinedLabelColor.ToolTip"))
        Me.cpDefinedLabelColor.UseLimitedColors = True
        '
        'cpChartColor4
        '
        Me.cpChartColor4.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor4.Color = System.Drawing.Color.Gray
        Me.cpChartColor4.ColorIndex = -1
        resources.ApplyResources(Me.cpChartColor4, "cpChartColor4")
        Me.cpChartColor4.Name = "cpChartColor4"
        Me.ToolTip1.SetToolTip(Me.cpChartColor4, resources.GetString("cpChartColor4.ToolTip"))
        Me.cpChartColor4.UseLimitedColors = True
        '
        'cpChartColor9
        '
        resources.ApplyResources(Me.cpChartColor9, "cpChartColor9")
        Me.cpChartColor9.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor9.Color = System.Drawing.Color.Gray
        Me.cpChartColor9.ColorIndex = -1
        Me.cpChartColor9.Name = "cpChartColor9"
        Me.ToolTip1.SetToolTip(Me.cpChartColor9, resources.GetString("cpChartColor9.ToolTip"))
        Me.cpChartColor9.UseLimitedColors = True
        '
        'cpChartColor10
        '
        resources.ApplyResources(Me.cpChartColor10, "cpChartColor10")
        Me.cpChartColor10.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor10.Color = System.Drawing.Color.Gray
        Me.cpChartColor10.ColorIndex = -1
        Me.cpChartColor10.Name = "cpChartColor10"
        Me.ToolTip1.SetToolTip(Me.cpChartColor10, resources.GetString("cpChartColor10.ToolTip"))
        Me.cpChartColor10.UseLimitedColors = True
        '
        'cpChartColor8
        '
        resources.ApplyResources(Me.cpChartColor8, "cpChartColor8")
        Me.cpChartColor8.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor8.Color = System.Drawing.Color.Gray
        Me.cpChartColor8.ColorIndex = -1
        Me.cpChartColor8.Name = "cpChartColor8"
        Me.ToolTip1.SetToolTip(Me.cpChartColor8, resources.GetString("cpChartColor8.ToolTip"))
        Me.cpChartColor8.UseLimitedColors = True
        '
        'cpChartColor7
        '
        resources.ApplyResources(Me.cpChartColor7, "cpChartColor7")
        Me.cpChartColor7.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor7.Color = System.Drawing.Color.Gray
        Me.cpChartColor7.ColorIndex = -1
        Me.cpChartColor7.Name = "cpChartColor7"
        Me.ToolTip1.SetToolTip(Me.cpChartColor7, resources.GetString("cpChartColor7.ToolTip"))
        Me.cpChartColor7.UseLimitedColors = True
        '
        'cpChartColor6
        '
        resources.ApplyResources(Me.cpChartColor6, "cpChartColor6")
        Me.cpChartColor6.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor6.Color = System.Drawing.Color.Gray
        Me.cpChartColor6.ColorIndex = -1
        Me.cpChartColor6.Name = "cpChartColor6"
        Me.ToolTip1.SetToolTip(Me.cpChartColor6, resources.GetString("cpChartColor6.ToolTip"))
        Me.cpChartColor6.UseLimitedColors = True
        '
        'lblDefinedLabelColors
        '
        resources.ApplyResources(Me.lblDefinedLabelColors, "lblDefinedLabelColors")
        Me.lblDefinedLabelColors.Name = "lblDefinedLabelColors"
        Me.ToolTip1.SetToolTip(Me.lblDefinedLabelColors, resources.GetString("lblDefinedLabelColors.ToolTip"))
        '
        'lblChartColor6
        '
        resources.ApplyResources(Me.lblChartColor6, "lblChartColor6")
        Me.lblChartColor6.Name = "lblChartColor6"
        Me.ToolTip1.SetToolTip(Me.lblChartColor6, resources.GetString("lblChartColor6.ToolTip"))
        '
        'lblChartColor7
        '
        resources.ApplyResources(Me.lblChartColor7, "lblChartColor7")
        Me.lblChartColor7.Name = "lblChartColor7"
        Me.ToolTip1.SetToolTip(Me.lblChartColor7, resources.GetString("lblChartColor7.ToolTip"))
        '
        'lblChartColor8
        '
        resources.ApplyResources(Me.lblChartColor8, "lblChartColor8")
        Me.lblChartColor8.Name = "lblChartColor8"
        Me.ToolTip1.SetToolTip(Me.lblChartColor8, resources.GetString("lblChartColor8.ToolTip"))
        '
        'lblChartColor9
        '
        resources.ApplyResources(Me.lblChartColor9, "lblChartColor9")
        Me.lblChartColor9.Name = "lblChartColor9"
        Me.ToolTip1.SetToolTip(Me.lblChartColor9, resources.GetString("lblChartColor9.ToolTip"))
        '
        'lblChartColor10
        '
        resources.ApplyResources(Me.lblChartColor10, "lblChartColor10")
        Me.lblChartColor10.Name = "lblChartColor10"
        Me.ToolTip1.SetToolTip(Me.lblChartColor10, resources.GetString("lblChartColor10.ToolTip"))
        '
        'TtNumericBox1
        '
        Me.TtNumericBox1.ForeColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.TtNumericBox1, "TtNumericBox1")
        Me.TtNumericBox1.Name = "TtNumericBox1"
        Me.TtNumericBox1.RemoveLeadingZeroes = True
        Me.TtNumericBox1.UsePlaceHolder = True
        Me.TtNumericBox1.ValidateOnEnter = False
        '
        'txtIncorrectPointVallue
        '
        Me.txtIncorrectPointVallue.AllowDecimal = True
        Me.txtIncorrectPointVallue.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.txtIncorrectPointVallue, "txtIncorrectPointVallue")
        Me.txtIncorrectPointVallue.Maximum = 10000.0R
        Me.txtIncorrectPointVallue.Minimum = -10000.0R
        Me.txtIncorrectPointVallue.Name = "txtIncorrectPointVallue"
        Me.txtIncorrectPointVallue.RemoveLeadingZeroes = True
        Me.txtIncorrectPointVallue.UsePlaceHolder = True
        Me.txtIncorrectPointVallue.ValidateOnEnter = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 1000
        Me.ToolTip1.ReshowDelay = 1000
        '
        'TTTPSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.gbxPresentation)
        Me.Controls.Add(Me.gbxCompetitions)
        Me.Controls.Add(Me.gbxQuestions)
        Me.Controls.Add(Me.gbxCharts)
        Me.Name = "TTTPSettings"
        Me.gbxPresentation.ResumeLayout(False)
        Me.gbxPresentation.PerformLayout()
        Me.gbxCompetitions.ResumeLayout(False)
        Me.gbxCompetitions.PerformLayout()
        Me.gbxQuestions.ResumeLayout(False)
        Me.gbxQuestions.PerformLayout()
        Me.gbxCharts.ResumeLayout(False)
        Me.gbxCharts.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
