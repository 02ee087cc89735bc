Partial Class TTQuestionSettings
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTQuestionSettings))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.TtTskPnlNarrative = New CYVIRO.TTTaskPanePanel()
        Me.pnlScoringOptions = New CYVIRO.TTTaskPanePanel()
        Me.pnlEditorHotSpot = New System.Windows.Forms.Panel()
        Me.btnEditHotSpot = New CYVIRO.TTButton()
        Me.pnlHotSpot = New System.Windows.Forms.Panel()
        Me.btnClearHotSpots = New CYVIRO.TTButton()
        Me.btnAddHotSpot = New CYVIRO.TTButton()
        Me.lblKeywordText = New System.Windows.Forms.Label()
        Me.tbKeywords = New System.Windows.Forms.TextBox()
        Me.lblCorrectKeywords = New System.Windows.Forms.Label()
        Me.chkEnforceCapitalization = New System.Windows.Forms.CheckBox()
        Me.pnlMatching = New System.Windows.Forms.Panel()
        Me.avAnswers = New TTUserControls.AnswerView()
        Me.rdoNoCorrect = New System.Windows.Forms.RadioButton()
        Me.rdoFalse = New System.Windows.Forms.RadioButton()
        Me.rdoTrue = New System.Windows.Forms.RadioButton()
        Me.lblCorrectAnswer = New System.Windows.Forms.Label()
        Me.tbMaximum = New CYVIRO.TTNumericBox()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.tbMinimum = New CYVIRO.TTNumericBox()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.lblAcceptableRange = New System.Windows.Forms.Label()
        Me.tbAcceptableValue = New CYVIRO.TTNumericBox()
        Me.lblAcceptableValue = New System.Windows.Forms.Label()
        Me.pnlAnswerValue = New System.Windows.Forms.Panel()
        Me.cboCorrectValue = New System.Windows.Forms.ComboBox()
        Me.lblAnswerValue = New System.Windows.Forms.Label()
        Me.chkShowAdvancedScoring = New System.Windows.Forms.CheckBox()
        Me.chkSpeedScoring = New System.Windows.Forms.CheckBox()
        Me.tbIncorrectValue = New CYVIRO.TTNumericBox()
        Me.lblIncorrectPointValue = New System.Windows.Forms.Label()
        Me.tbCorrectValue = New CYVIRO.TTNumericBox()
        Me.lblCorrectPointValue = New System.Windows.Forms.Label()
        Me.btnScoringOptions = New CYVIRO.TTExpandButton()
        Me.pnlPollingOptions = New CYVIRO.TTTaskPanePanel()
        Me.cboResponseGrid = New System.Windows.Forms.ComboBox()
        Me.chkResponseGrid = New System.Windows.Forms.CheckBox()
        Me.lblSeconds = New System.Windows.Forms.Label()
        Me.tbCountdownTime = New CYVIRO.TTNumericBox()
        Me.chkCountdownTimer = New System.Windows.Forms.CheckBox()
        Me.chkCorrectAnswerIndicator = New System.Windows.Forms.CheckBox()
        Me.chkFirstResponseOnly = New System.Windows.Forms.CheckBox()
        Me.cboLiveCharting = New System.Windows.Forms.ComboBox()
        Me.chkShowResults = New System.Windows.Forms.CheckBox()
        Me.lblM2MSeconds = New System.Windows.Forms.Label()
        Me.cboPollingCycle = New System.Windows.Forms.ComboBox()
        Me.lblPollingCycle = New System.Windows.Forms.Label()
        Me.chkAutomaticallyOpenPolling = New System.Windows.Forms.CheckBox()
        Me.btnPollingOptions = New CYVIRO.TTExpandButton()
        Me.pnlQuestionOptions = New CYVIRO.TTTaskPanePanel()
        Me.cmbNarratives = New System.Windows.Forms.ComboBox()
        Me.cbkNarratives = New System.Windows.Forms.CheckBox()
        Me.pnlResponseWeights = New System.Windows.Forms.Panel()
        Me.lblResponseWeights = New System.Windows.Forms.Label()
        Me.chkAllOrNothing = New System.Windows.Forms.CheckBox()
        Me.chkAllowDuplicates = New System.Windows.Forms.CheckBox()
        Me.cboResponses = New System.Windows.Forms.ComboBox()
        Me.lblResponses = New System.Windows.Forms.Label()
        Me.chkMultipleResponse = New System.Windows.Forms.CheckBox()
        Me.cboBulletStyle = New System.Windows.Forms.ComboBox()
        Me.lblBulletStyle = New System.Windows.Forms.Label()
        Me.chkAnonymous = New System.Windows.Forms.CheckBox()
        Me.btnQuestionOptions = New CYVIRO.TTExpandButton()
        Me.pnlGroupingOptions = New CYVIRO.TTTaskPanePanel()
        Me.lblSaveToPListMsg = New System.Windows.Forms.Label()
        Me.chkSaveToParticipantList = New System.Windows.Forms.CheckBox()
        Me.lblUseInCompetitionText = New System.Windows.Forms.Label()
        Me.chkUseInCompetition = New System.Windows.Forms.CheckBox()
        Me.tbGroupName = New System.Windows.Forms.TextBox()
        Me.lblGroupName = New System.Windows.Forms.Label()
        Me.btnGroupingOptions = New CYVIRO.TTExpandButton()
        Me.pnlConvert = New System.Windows.Forms.Panel()
        Me.btnConvert = New CYVIRO.TTButton()
        Me.pnlExcludeFromGrading = New System.Windows.Forms.Panel()
        Me.btnExcludeFromGrading = New CYVIRO.TTButton()
        Me.lblNoQuestionSelected = New System.Windows.Forms.Label()
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMain.SuspendLayout()
        Me.pnlScoringOptions.SuspendLayout()
        Me.pnlEditorHotSpot.SuspendLayout()
        Me.pnlHotSpot.SuspendLayout()
        Me.pnlAnswerValue.SuspendLayout()
        Me.pnlPollingOptions.SuspendLayout()
        Me.pnlQuestionOptions.SuspendLayout()
        Me.pnlResponseWeights.SuspendLayout()
        Me.pnlGroupingOptions.SuspendLayout()
        Me.pnlConvert.SuspendLayout()
        Me.pnlExcludeFromGrading.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMain.Controls.Add(Me.TtTskPnlNarrative)
        Me.pnlMain.Controls.Add(Me.pnlScoringOptions)
        Me.pnlMain.Controls.Add(Me.btnScoringOptions)
        Me.pnlMain.Controls.Add(Me.pnlPollingOptions)
        Me.pnlMain.Controls.Add(Me.btnPollingOptions)
        Me.pnlMain.Controls.Add(Me.pnlQuestionOptions)
        Me.pnlMain.Controls.Add(Me.btnQuestionOptions)
        Me.pnlMain.Controls.Add(Me.pnlGroupingOptions)
        Me.pnlMain.Controls.Add(Me.btnGroupingOptions)
        Me.pnlMain.Controls.Add(Me.pnlConvert)
        Me.pnlMain.Controls.Add(Me.pnlExcludeFromGrading)
        Me.pnlMain.Controls.Add(Me.lblNoQuestionSelected)
        Me.pnlMain.Name = "pnlMain"
        '
        'TtTskPnlNarrative
        '
        resources.ApplyResources(Me.TtTskPnlNarrative, "TtTskPnlNarrative")
        Me.TtTskPnlNarrative.Name = "TtTskPnlNarrative"
        '
        'pnlScoringOptions
        '
        resources.ApplyResources(Me.pnlScoringOptions, "pnlScoringOptions")
        Me.pnlScoringOptions.BackColor = System.Drawing.Color.Transparent
        Me.pnlScoringOptions.Controls.Add(Me.pnlEditorHotSpot)
        Me.pnlScoringOptions.Controls.Add(Me.pnlHotSpot)
        Me.pnlScoringOptions.Controls.Add(Me.lblKeywordText)
        Me.pnlScoringOptions.Controls.Add(Me.tbKeywords)
        Me.pnlScoringOptions.Controls.Add(Me.lblCorrectKeywords)
        Me.pnlScoringOptions.Controls.Add(Me.chkEnforceCapitalization)
        Me.pnlScoringOptions.Controls.Add(Me.pnlMatching)
        Me.pnlScoringOptions.Controls.Add(Me.avAnswers)
        Me.pnlScoringOptions.Controls.Add(Me.rdoNoCorrect)
        Me.pnlScoringOptions.Controls.Add(Me.rdoFalse)
        Me.pnlScoringOptions.Controls.Add(Me.rdoTrue)
        Me.pnlScoringOptions.Controls.Add(Me.lblCorrectAnswer)
        Me.pnlScoringOptions.Controls.Add(Me.tbMaximum)
        Me.pnlScoringOptions.Controls.Add(Me.lblMax)
        Me.pnlScoringOptions.Controls.Add(Me.tbMinimum)
        Me.pnlScoringOptions.Controls.Add(Me.lblMin)
        Me.pnlScoringOptions.Controls.Add(Me.lblAcceptableRange)
        Me.pnlScoringOptions.Controls.Add(Me.tbAcceptableValue)
        Me.pnlScoringOptions.Controls.Add(Me.lblAcceptableValue)
        Me.pnlScoringOptions.Controls.Add(Me.pnlAnswerValue)
        Me.pnlScoringOptions.Controls.Add(Me.lblAnswerValue)
        Me.pnlScoringOptions.Controls.Add(Me.chkShowAdvancedScoring)
        Me.pnlScoringOptions.Controls.Add(Me.chkSpeedScoring)
        Me.pnlScoringOptions.Controls.Add(Me.tbIncorrectValue)
        Me.pnlScoringOptions.Controls.Add(Me.lblIncorrectPointValue)
        Me.pnlScoringOptions.Controls.Add(Me.tbCorrectValue)
        Me.pnlScoringOptions.Controls.Add(Me.lblCorrectPointValue)
        Me.pnlScoringOptions.Name = "pnlScoringOptions"
        '
        'pnlEditorHotSpot
        '
        Me.pnlEditorHotSpot.Controls.Add(Me.btnEditHotSpot)
        resources.ApplyResources(Me.pnlEditorHotSpot, "pnlEditorHotSpot")
        Me.pnlEditorHotSpot.Name = "pnlEditorHotSpot"
        '
        'btnEditHotSpot
        '
        Me.btnEditHotSpot.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnEditHotSpot, "btnEditHotSpot")
        Me.btnEditHotSpot.AntiAlias = False
        Me.btnEditHotSpot.AsHyperlink = False
        Me.btnEditHotSpot.AutoAdjustImageColor = True
        Me.btnEditHotSpot.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditHotSpot.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditHotSpot.ButtonAlpha = 255
        Me.btnEditHotSpot.CornerRadius = 7
        Me.btnEditHotSpot.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Blue
        Me.btnEditHotSpot.DrawBGColor = False
        Me.btnEditHotSpot.DropDownContextMenuStrip = Nothing
        Me.btnEditHotSpot.Highlight = True
        Me.btnEditHotSpot.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditHotSpot.Image = Nothing
        Me.btnEditHotSpot.Name = "btnEditHotSpot"
        Me.btnEditHotSpot.Selected = False
        Me.btnEditHotSpot.ShowFocus = True
        Me.btnEditHotSpot.Toggleable = False
        Me.btnEditHotSpot.UseDarkStyle = False
        Me.btnEditHotSpot.UseTPStyle = True
        '
        'pnlHotSpot
        '
        Me.pnlHotSpot.Controls.Add(Me.btnClearHotSpots)
        Me.pnlHotSpot.Controls.Add(Me.btnAddHotSpot)
        resources.ApplyResources(Me.pnlHotSpot, "pnlHotSpot")
        Me.pnlHotSpot.Name = "pnlHotSpot"
        '
        'btnClearHotSpots
        '
        Me.btnClearHotSpots.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnClearHotSpots, "btnClearHotSpots")
        Me.btnClearHotSpots.AntiAlias = False
        Me.btnClearHotSpots.AsHyperlink = False
        Me.btnClearHotSpots.AutoAdjustImageColor = True
        Me.btnClearHotSpots.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnClearHotSpots.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClearHotSpots.ButtonAlpha = 255
        Me.btnClearHotSpots.CornerRadius = 7
        Me.btnClearHotSpots.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Blue
        Me.btnClearHotSpots.DrawBGColor = False
        Me.btnClearHotSpots.DropDownContextMenuStrip = Nothing
        Me.btnClearHotSpots.Highlight = True
        Me.btnClearHotSpots.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnClearHotSpots.Image = Nothing
        Me.btnClearHotSpots.Name = "btnClearHotSpots"
        Me.btnClearHotSpots.Selected = False
        Me.btnClearHotSpots.ShowFocus = True
        Me.btnClearHotSpots.Toggleable = False
        Me.btnClearHotSpots.UseDarkStyle = False
        Me.btnClearHotSpots.UseTPStyle = True
        '
        'btnAddHotSpot
        '
        Me.btnAddHotSpot.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnAddHotSpot, "btnAddHotSpot")
        Me.btnAddHotSpot.AntiAlias = False
        Me.btnAddHotSpot.AsHyperlink = False
        Me.btnAddHotSpot.AutoAdjustImageColor = True
        Me.btnAddHotSpot.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAddHotSpot.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAddHotSpot.ButtonAlpha = 255
        Me.btnAddHotSpot.CornerRadius = 7
        Me.btnAddHotSpot.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Blue
        Me.btnAddHotSpot.DrawBGColor = False
        Me.btnAddHotSpot.DropDownContextMenuStrip = Nothing
        Me.btnAddHotSpot.Highlight = True
        Me.btnAddHotSpot.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAddHotSpot.Image = Nothing
        Me.btnAddHotSpot.Name = "btnAddHotSpot"
        Me.btnAddHotSpot.Selected = False
        Me.btnAddHotSpot.ShowFocus = True
        Me.btnAddHotSpot.Toggleable = False
        Me.btnAddHotSpot.UseDarkStyle = False
        Me.btnAddHotSpot.UseTPStyle = True
        '
        'lblKeywordText
        '
        resources.ApplyResources(Me.lblKeywordText, "lblKeywordText")
        Me.lblKeywordText.Name = "lblKeywordText"
        Me.lblKeywordText.TabStop = True
        '
        'tbKeywords
        '
        resources.ApplyResources(Me.tbKeywords, "tbKeywords")
        Me.tbKeywords.Name = "tbKeywords"
        '
        'lblCorrectKeywords
        '
        Me.lblCorrectKeywords.AutoEllipsis = True
        resources.ApplyResources(Me.lblCorrectKeywords, "lblCorrectKeywords")
        Me.lblCorrectKeywords.Name = "lblCorrectKeywords"
        Me.lblCorrectKeywords.TabStop = True
        '
        'chkEnforceCapitalization
        '
        Me.chkEnforceCapitalization.AutoEllipsis = True
        resources.ApplyResources(Me.chkEnforceCapitalization, "chkEnforceCapitalization")
        Me.chkEnforceCapitalization.Name = "chkEnforceCapitalization"
        Me.chkEnforceCapitalization.UseVisualStyleBackColor = True
        '
        'pnlMatching
        '
        resources.ApplyResources(Me.pnlMatching, "pnlMatching")
        Me.pnlMatching.BackColor = System.Drawing.Color.Transparent
        Me.pnlMatching.Name = "pnlMatching"
        Me.pnlMatching.TabStop = True
        '
        'avAnswers
        '
        Me.avAnswers.AllowReorder = False
        Me.avAnswers.AllowTextEdit = True
        resources.ApplyResources(Me.avAnswers, "avAnswers")
        Me.avAnswers.CanAddDeleteAnswers = False
        Me.avAnswers.CanChangeAnswers = True
        Me.avAnswers.CanOverridePoints = True
        Me.avAnswers.Name = "avAnswers"
        Me.avAnswers.ScoringLocked = False
        Me.avAnswers.ShowAnswerText = False
        '
        'rdoNoCorrect
        '
        resources.ApplyResources(Me.rdoNoCorrect, "rdoNoCorrect")
        Me.rdoNoCorrect.Name = "rdoNoCorrect"
        Me.rdoNoCorrect.TabStop = True
        Me.rdoNoCorrect.UseVisualStyleBackColor = True
        '
        'rdoFalse
        '
        resources.ApplyResources(Me.rdoFalse, "rdoFalse")
        Me.rdoFalse.Name = "rdoFalse"
        Me.rdoFalse.TabStop = True
        Me.rdoFalse.UseVisualStyleBackColor = True
        '
        'rdoTrue
        '
        resources.ApplyResources(Me.rdoTrue, "rdoTrue")
        Me.rdoTrue.Name = "rdoTrue"
        Me.rdoTrue.TabStop = True
        Me.rdoTrue.UseVisualStyleBackColor = True
        '
        'lblCorrectAnswer
        '
        resources.ApplyResources(Me.lblCorrectAnswer, "lblCorrectAnswer")
        Me.lblCorrectAnswer.Name = "lblCorrectAnswer"
        Me.lblCorrectAnswer.TabStop = True
        '
        'tbMaximum
        '
        resources.ApplyResources(Me.tbMaximum, "tbMaximum")
        Me.tbMaximum.AllowDecimal = True
        Me.tbMaximum.AllowNoValue = True
        Me.tbMaximum.BlankAction = CYVIRO.TTNumericBox.RevertType.LeaveBlank
        Me.tbMaximum.ForeColor = System.Drawing.Color.Black
        Me.tbMaximum.Name = "tbMaximum"
        Me.tbMaximum.RemoveLeadingZeroes = True
        Me.tbMaximum.UsePlaceHolder = False
        Me.tbMaximum.ValidateOnEnter = False
        '
        'lblMax
        '
        resources.ApplyResources(Me.lblMax, "lblMax")
        Me.lblMax.Name = "lblMax"
        Me.lblMax.TabStop = True
        '
        'tbMinimum
        '
        resources.ApplyResources(Me.tbMinimum, "tbMinimum")
        Me.tbMinimum.AllowDecimal = True
        Me.tbMinimum.AllowNoValue = True
        Me.tbMinimum.BlankAction = CYVIRO.TTNumericBox.RevertType.LeaveBlank
        Me.tbMinimum.ForeColor = System.Drawing.Color.Black
        Me.tbMinimum.Name = "tbMinimum"
        Me.tbMinimum.RemoveLeadingZeroes = True
        Me.tbMinimum.UsePlaceHolder = False
        Me.tbMinimum.ValidateOnEnter = False
        '
        'lblMin
        '
        resources.ApplyResources(Me.lblMin, "lblMin")
        Me.lblMin.Name = "lblMin"
        Me.lblMin.TabStop = True
        '
        'lblAcceptableRange
        '
        resources.ApplyResources(Me.lblAcceptableRange, "lblAcceptableRange")
        Me.lblAcceptableRange.Name = "lblAcceptableRange"
        Me.lblAcceptableRange.TabStop = True
        '
        'tbAcceptableValue
        '
        resources.ApplyResources(Me.tbAcceptableValue, "tbAcceptableValue")
        Me.tbAcceptableValue.AllowDecimal = True
        Me.tbAcceptableValue.AllowNoValue = True
        Me.tbAcceptableValue.BlankAction = CYVIRO.TTNumericBox.RevertType.LeaveBlank
        Me.tbAcceptableValue.ForeColor = System.Drawing.Color.Black
        Me.tbAcceptableValue.Name = "tbAcceptableValue"
        Me.tbAcceptableValue.RemoveLeadingZeroes = True
        Me.tbAcceptableValue.UsePlaceHolder = False
        Me.tbAcceptableValue.ValidateOnEnter = False
        '
        'lblAcceptableValue
        '
        resources.ApplyResources(Me.lblAcceptableValue, "lblAcceptableValue")
        Me.lblAcceptableValue.Name = "lblAcceptableValue"
        Me.lblAcceptableValue.TabStop = True
        '
        'pnlAnswerValue
        '
        resources.ApplyResources(Me.pnlAnswerValue, "pnlAnswerValue")
        Me.pnlAnswerValue.BackColor = System.Drawing.Color.Transparent
        Me.pnlAnswerValue.Controls.Add(Me.cboCorrectValue)
        Me.pnlAnswerValue.Name = "pnlAnswerValue"
        Me.pnlAnswerValue.TabStop = True
        '
        'cboCorrectValue
        '
        Me.cboCorrectValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCorrectValue.FormattingEnabled = True
        Me.cboCorrectValue.Items.AddRange(New Object() {resources.GetString("cboCorrectValue.Items"), resources.GetString("cboCorrectValue.Items1")})
        resources.ApplyResources(Me.cboCorrectValue, "cboCorrectValue")
        Me.cboCorrectValue.Name = "cboCorrectValue"
        '
        'lblAnswerValue
        '
        resources.ApplyResources(Me.lblAnswerValue, "lblAnswerValue")
        Me.lblAnswerValue.Name = "lblAnswerValue"
        Me.lblAnswerValue.TabStop = True
        '
        'chkShowAdvancedScoring
        '
        resources.ApplyResources(Me.chkShowAdvancedScoring, "chkShowAdvancedScoring")
        Me.chkShowAdvancedScoring.Name = "chkShowAdvancedScoring"
        Me.chkShowAdvancedScoring.UseVisualStyleBackColor = True
        '
        'chkSpeedScoring
        '
        resources.ApplyResources(Me.chkSpeedScoring, "chkSpeedScoring")
        Me.chkSpeedScoring.Name = "chkSpeedScoring"
        Me.chkSpeedScoring.UseVisualStyleBackColor = True
        '
        'tbIncorrectValue
        '
        resources.ApplyResources(Me.tbIncorrectValue, "tbIncorrectValue")
        Me.tbIncorrectValue.AllowDecimal = True
        Me.tbIncorrectValue.ForeColor = System.Drawing.Color.Black
        Me.tbIncorrectValue.Maximum = 10000.0R
        Me.tbIncorrectValue.Minimum = -10000.0R
        Me.tbIncorrectValue.Name = "tbIncorrectValue"
        Me.tbIncorrectValue.RemoveLeadingZeroes = True
        Me.tbIncorrectValue.UsePlaceHolder = True
        Me.tbIncorrectValue.ValidateOnEnter = False
        '
        'lblIncorrectPointValue
        '
        resources.ApplyResources(Me.lblIncorrectPointValue, "lblIncorrectPointValue")
        Me.lblIncorrectPointValue.Name = "lblIncorrectPointValue"
        Me.lblIncorrectPointValue.TabStop = True
        '
        'tbCorrectValue
        '
        resources.ApplyResources(Me.tbCorrectValue, "tbCorrectValue")
        Me.tbCorrectValue.AllowDecimal = True
        Me.tbCorrectValue.ForeColor = System.Drawing.Color.Black
        Me.tbCorrectValue.Maximum = 10000.0R
        Me.tbCorrectValue.Minimum = -10000.0R
        Me.tbCorrectValue.Name = "tbCorrectValue"
        Me.tbCorrectValue.RemoveLeadingZeroes = True
        Me.tbCorrectValue.UsePlaceHolder = True
        Me.tbCorrectValue.ValidateOnEnter = False
        '
        'lblCorrectPointValue
        '
        resources.ApplyResources(Me.lblCorrectPointValue, "lblCorrectPointValue")
        Me.lblCorrectPointValue.Name = "lblCorrectPointValue"
        Me.lblCorrectPointValue.TabStop = True
        '
        'btnScoringOptions
        '
        Me.btnScoringOptions.CollapsedImage = My.Resources.Resources.CollapsedArrow
        resources.ApplyResources(Me.btnScoringOptions, "btnScoringOptions")
        Me.btnScoringOptions.ExpandablePanel = Me.pnlScoringOptions
        Me.btnScoringOptions.Expanded = True
        Me.btnScoringOptions.ExpandedImage = My.Resources.Resources.ExpandedArrow
        Me.btnScoringOptions.FlatAppearance.BorderSize = 0
        Me.btnScoringOptions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnScoringOptions.Image = My.Resources.Resources.ExpandedArrow
        Me.btnScoringOptions.Name = "btnScoringOptions"
        Me.btnScoringOptions.UseVisualStyleBackColor = True
        '
        'pnlPollingOptions
        '
        resources.ApplyResources(Me.pnlPollingOptions, "pnlPollingOptions")
        Me.pnlPollingOptions.Controls.Add(Me.cboResponseGrid)
        Me.pnlPollingOptions.Controls.Add(Me.chkResponseGrid)
        Me.pnlPollingOptions.Controls.Add(Me.lblSeconds)
        Me.pnlPollingOptions.Controls.Add(Me.tbCountdownTime)
        Me.pnlPollingOptions.Controls.Add(Me.chkCountdownTimer)
        Me.pnlPollingOptions.Controls.Add(Me.chkCorrectAnswerIndicator)
        Me.pnlPollingOptions.Controls.Add(Me.chkFirstResponseOnly)
        Me.pnlPollingOptions.Controls.Add(Me.cboLiveCharting)
        Me.pnlPollingOptions.Controls.Add(Me.chkShowResults)
        Me.pnlPollingOptions.Controls.Add(Me.lblM2MSeconds)
        Me.pnlPollingOptions.Controls.Add(Me.cboPollingCycle)
        Me.pnlPollingOptions.Controls.Add(Me.lblPollingCycle)
        Me.pnlPollingOptions.Controls.Add(Me.chkAutomaticallyOpenPolling)
        Me.pnlPollingOptions.Name = "pnlPollingOptions"
        '
        'cboResponseGrid
        '
        Me.cboResponseGrid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResponseGrid.FormattingEnabled = True
        Me.cboResponseGrid.Items.AddRange(New Object() {resources.GetString("cboResponseGrid.Items"), resources.GetString("cboResponseGrid.Items1"), resources.GetString("cboResponseGrid.Items2")})
        resources.ApplyResources(Me.cboResponseGrid, "cboResponseGrid")
        Me.cboResponseGrid.Name = "cboResponseGrid"
        '
        'chkResponseGrid
        '
        resources.ApplyResources(Me.chkResponseGrid, "chkResponseGrid")
        Me.chkResponseGrid.Name = "chkResponseGrid"
        Me.chkResponseGrid.UseVisualStyleBackColor = True
        '
        'lblSeconds
        '
        resources.ApplyResources(Me.lblSeconds, "lblSeconds")
        Me.lblSeconds.AutoEllipsis = True
        Me.lblSeconds.Name = "lblSeconds"
        Me.lblSeconds.TabStop = True
        '
        'tbCountdownTime
        '
        resources.ApplyResources(Me.tbCountdownTime, "tbCountdownTime")
        Me.tbCountdownTime.ForeColor = System.Drawing.Color.Black
        Me.tbCountdownTime.Maximum = 999.0R
        Me.tbCountdownTime.Minimum = 1.0R
        Me.tbCountdownTime.Name = "tbCountdownTime"
        Me.tbCountdownTime.RemoveLeadingZeroes = True
        Me.tbCountdownTime.UsePlaceHolder = True
        Me.tbCountdownTime.ValidateOnEnter = False
        '
        'chkCountdownTimer
        '
        resources.ApplyResources(Me.chkCountdownTimer, "chkCountdownTimer")
        Me.chkCountdownTimer.Name = "chkCountdownTimer"
        Me.chkCountdownTimer.UseVisualStyleBackColor = True
        '
        'chkCorrectAnswerIndicator
        '
        Me.chkCorrectAnswerIndicator.AutoEllipsis = True
        resources.ApplyResources(Me.chkCorrectAnswerIndicator, "chkCorrectAnswerIndicator")
        Me.chkCorrectAnswerIndicator.Name = "chkCorrectAnswerIndicator"
        Me.chkCorrectAnswerIndicator.UseVisualStyleBackColor = True
        '
        'chkFirstResponseOnly
        '
        resources.ApplyResources(Me.chkFirstResponseOnly, "chkFirstResponseOnly")
        Me.chkFirstResponseOnly.Name = "chkFirstResponseOnly"
        Me.chkFirstResponseOnly.UseVisualStyleBackColor = True
        '
        'cboLiveCharting
        '
        Me.cboLiveCharting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLiveCharting.FormattingEnabled = True
        Me.cboLiveCharting.Items.AddRange(New Object() {resources.GetString("cboLiveCharting.Items"), resources.GetString("cboLiveCharting.Items1")})
        resources.ApplyResources(Me.cboLiveCharting, "cboLiveCharting")
        Me.cboLiveCharting.Name = "cboLiveCharting"
        '
        'chkShowResults
        '
        resources.ApplyResources(Me.chkShowResults, "chkShowResults")
        Me.chkShowResults.Name = "chkShowResults"
        Me.chkShowResults.UseVisualStyleBackColor = True
        '
        'lblM2MSeconds
        '
        resources.ApplyResources(Me.lblM2MSeconds, "lblM2MSeconds")
        Me.lblM2MSeconds.Name = "lblM2MSeconds"
        Me.lblM2MSeconds.TabStop = True
        '
        'cboPollingCycle
        '
        Me.cboPollingCycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPollingCycle.FormattingEnabled = True
        resources.ApplyResources(Me.cboPollingCycle, "cboPollingCycle")
        Me.cboPollingCycle.Name = "cboPollingCycle"
        '
        'lblPollingCycle
        '
        resources.ApplyResources(Me.lblPollingCycle, "lblPollingCycle")
        Me.lblPollingCycle.Name = "lblPollingCycle"
        Me.lblPollingCycle.TabStop = True
        '
        'chkAutomaticallyOpenPolling
        '
        resources.ApplyResources(Me.chkAutomaticallyOpenPolling, "chkAutomaticallyOpenPolling")
        Me.chkAutomaticallyOpenPolling.Name = "chkAutomaticallyOpenPolling"
        Me.chkAutomaticallyOpenPolling.UseVisualStyleBackColor = True
        '
        'btnPollingOptions
        '
        Me.btnPollingOptions.CollapsedImage = My.Resources.Resources.CollapsedArrow
        resources.ApplyResources(Me.btnPollingOptions, "btnPollingOptions")
        Me.btnPollingOptions.ExpandablePanel = Me.pnlPollingOptions
        Me.btnPollingOptions.Expanded = True
        Me.btnPollingOptions.ExpandedImage = My.Resources.Resources.ExpandedArrow
        Me.btnPollingOptions.FlatAppearance.BorderSize = 0
        Me.btnPollingOptions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnPollingOptions.Image = My.Resources.Resources.ExpandedArrow
        Me.btnPollingOptions.Name = "btnPollingOptions"
        Me.btnPollingOptions.UseVisualStyleBackColor = True
        '
        'pnlQuestionOptions
        '
        resources.ApplyResources(Me.pnlQuestionOptions, "pnlQuestionOptions")
        Me.pnlQuestionOptions.Controls.Add(Me.cmbNarratives)
        Me.pnlQuestionOptions.Controls.Add(Me.cbkNarratives)
        Me.pnlQuestionOptions.Controls.Add(Me.pnlResponseWeights)
        Me.pnlQuestionOptions.Controls.Add(Me.chkAllOrNothing)
        Me.pnlQuestionOptions.Controls.Add(Me.chkAllowDuplicates)
        Me.pnlQuestionOptions.Controls.Add(Me.cboResponses)
        Me.pnlQuestionOptions.Controls.Add(Me.lblResponses)
        Me.pnlQuestionOptions.Controls.Add(Me.chkMultipleResponse)
        Me.pnlQuestionOptions.Controls.Add(Me.cboBulletStyle)
        Me.pnlQuestionOptions.Controls.Add(Me.lblBulletStyle)
        Me.pnlQuestionOptions.Controls.Add(Me.chkAnonymous)
        Me.pnlQuestionOptions.Name = "pnlQuestionOptions"
        '
        'cmbNarratives
        '
        Me.cmbNarratives.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNarratives.FormattingEnabled = True
        resources.ApplyResources(Me.cmbNarratives, "cmbNarratives")
        Me.cmbNarratives.Name = "cmbNarratives"
        '
        'cbkNarratives
        '
        resources.ApplyResources(Me.cbkNarratives, "cbkNarratives")
        Me.cbkNarratives.Name = "cbkNarratives"
        Me.cbkNarratives.Text = My.Resources.Localization.Narrative
        Me.cbkNarratives.UseVisualStyleBackColor = True
        '
        'pnlResponseWeights
        '
        resources.ApplyResources(Me.pnlResponseWeights, "pnlResponseWeights")
        Me.pnlResponseWeights.BackColor = System.Drawing.Color.Transparent
        Me.pnlResponseWeights.Controls.Add(Me.lblResponseWeights)
        Me.pnlResponseWeights.Name = "pnlResponseWeights"
        Me.pnlResponseWeights.TabStop = True
        '
        'lblResponseWeights
        '
        resources.ApplyResources(Me.lblResponseWeights, "lblResponseWeights")
        Me.lblResponseWeights.Name = "lblResponseWeights"
        Me.lblResponseWeights.TabStop = True
        '
        'chkAllOrNothing
        '
        resources.ApplyResources(Me.chkAllOrNothing, "chkAllOrNothing")
        Me.chkAllOrNothing.AutoEllipsis = True
        Me.chkAllOrNothing.Name = "chkAllOrNothing"
        Me.chkAllOrNothing.UseVisualStyleBackColor = True
        '
        'chkAllowDuplicates
        '
        resources.ApplyResources(Me.chkAllowDuplicates, "chkAllowDuplicates")
        Me.chkAllowDuplicates.Name = "chkAllowDuplicates"
        Me.chkAllowDuplicates.UseVisualStyleBackColor = True
        '
        'cboResponses
        '
        Me.cboResponses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResponses.FormattingEnabled = True
        Me.cboResponses.Items.AddRange(New Object() {resources.GetString("cboResponses.Items"), resources.GetString("cboResponses.Items1"), resources.GetString("cboResponses.Items2"), resources.GetString("cboResponses.Items3"), resources.GetString("cboResponses.Items4"), resources.GetString("cboResponses.Items5"), resources.GetString("cboResponses.Items6"), resources.GetString("cboResponses.Items7"), resources.GetString("cboResponses.Items8")})
        resources.ApplyResources(Me.cboResponses, "cboResponses")
        Me.cboResponses.Name = "cboResponses"
        '
        'lblResponses
        '
        resources.ApplyResources(Me.lblResponses, "lblResponses")
        Me.lblResponses.Name = "lblResponses"
        Me.lblResponses.TabStop = True
        '
        'chkMultipleResponse
        '
        Me.chkMultipleResponse.AutoEllipsis = True
        resources.ApplyResources(Me.chkMultipleResponse, "chkMultipleResponse")
        Me.chkMultipleResponse.Name = "chkMultipleResponse"
        Me.chkMultipleResponse.UseVisualStyleBackColor = True
        '
        'cboBulletStyle
        '
        Me.cboBulletStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBulletStyle.FormattingEnabled = True
        Me.cboBulletStyle.Items.AddRange(New Object() {resources.GetString("cboBulletStyle.Items"), resources.GetString("cboBulletStyle.Items1"), resources.GetString("cboBulletStyle.Items2"), resources.GetString("cboBulletStyle.Items3")})
        resources.ApplyResources(Me.cboBulletStyle, "cboBulletStyle")
        Me.cboBulletStyle.Name = "cboBulletStyle"
        '
        'lblBulletStyle
        '
        resources.ApplyResources(Me.lblBulletStyle, "lblBulletStyle")
        Me.lblBulletStyle.Name = "lblBulletStyle"
        Me.lblBulletStyle.TabStop = True
        '
        'chkAnonymous
        '
        resources.ApplyResources(Me.chkAnonymous, "chkAnonymous")
        Me.chkAnonymous.Name = "chkAnonymous"
        Me.chkAnonymous.UseVisualStyleBackColor = True
        '
        'btnQuestionOptions
        '
        Me.btnQuestionOptions.CollapsedImage = My.Resources.Resources.CollapsedArrow
        resources.ApplyResources(Me.btnQuestionOptions, "btnQuestionOptions")
        Me.btnQuestionOptions.ExpandablePanel = Me.pnlQuestionOptions
        Me.btnQuestionOptions.Expanded = True
        Me.btnQuestionOptions.ExpandedImage = My.Resources.Resources.ExpandedArrow
        Me.btnQuestionOptions.FlatAppearance.BorderSize = 0
        Me.btnQuestionOptions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnQuestionOptions.Image = My.Resources.Resources.ExpandedArrow
        Me.btnQuestionOptions.Name = "btnQuestionOptions"
        Me.btnQuestionOptions.UseVisualStyleBackColor = True
        '
        'pnlGroupingOptions
        '
        resources.ApplyResources(Me.pnlGroupingOptions, "pnlGroupingOptions")
        Me.pnlGroupingOptions.Controls.Add(Me.lblSaveToPListMsg)
        Me.pnlGroupingOptions.Controls.Add(Me.chkSaveToParticipantList)
        Me.pnlGroupingOptions.Controls.Add(Me.lblUseInCompetitionText)
        Me.pnlGroupingOptions.Controls.Add(Me.chkUseInCompetition)
        Me.pnlGroupingOptions.Controls.Add(Me.tbGroupName)
        Me.pnlGroupingOptions.Controls.Add(Me.lblGroupName)
        Me.pnlGroupingOptions.Name = "pnlGroupingOptions"
        '
        'lblSaveToPListMsg
        '
        resources.ApplyResources(Me.lblSaveToPListMsg, "lblSaveToPListMsg")
        Me.lblSaveToPListMsg.Name = "lblSaveToPListMsg"
        Me.lblSaveToPListMsg.TabStop = True
        '
        'chkSaveToParticipantList
        '
        resources.ApplyResources(Me.chkSaveToParticipantList, "chkSaveToParticipantList")
        Me.chkSaveToParticipantList.Name = "chkSaveToParticipantList"
        Me.chkSaveToParticipantList.UseVisualStyleBackColor = True
        '
        'lblUseInCompetitionText
        '
        resources.ApplyResources(Me.lblUseInCompetitionText, "lblUseInCompetitionText")
        Me.lblUseInCompetitionText.Name = "lblUseInCompetitionText"
        Me.lblUseInCompetitionText.TabStop = True
        '
        'chkUseInCompetition
        '
        resources.ApplyResources(Me.chkUseInCompetition, "chkUseInCompetition")
        Me.chkUseInCompetition.Name = "chkUseInCompetition"
        Me.chkUseInCompetition.UseVisualStyleBackColor = True
        '
        'tbGroupName
        '
        resources.ApplyResources(Me.tbGroupName, "tbGroupName")
        Me.tbGroupName.Name = "tbGroupName"
        '
        'lblGroupName
        '
        resources.ApplyResources(Me.lblGroupName, "lblGroupName")
        Me.lblGroupName.Name = "lblGroupName"
        Me.lblGroupName.TabStop = True
        '
        'btnGroupingOptions
        '
        Me.btnGroupingOptions.CollapsedImage = My.Resources.Resources.CollapsedArrow
        resources.ApplyResources(Me.btnGroupingOptions, "btnGroupingOptions")
        Me.btnGroupingOptions.ExpandablePanel = Me.pnlGroupingOptions
        Me.btnGroupingOptions.Expanded = True
        Me.btnGroupingOptions.ExpandedImage = My.Resources.Resources.ExpandedArrow
        Me.btnGroupingOptions.FlatAppearance.BorderSize = 0
        Me.btnGroupingOptions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnGroupingOptions.Image = My.Resources.Resources.ExpandedArrow
        Me.btnGroupingOptions.Name = "btnGroupingOptions"
        Me.btnGroupingOptions.UseVisualStyleBackColor = True
        '
        'pnlConvert
        '
        Me.pnlConvert.Controls.Add(Me.btnConvert)
        resources.ApplyResources(Me.pnlConvert, "pnlConvert")
        Me.pnlConvert.Name = "pnlConvert"
        '
        'btnConvert
        '
        Me.btnConvert.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnConvert, "btnConvert")
        Me.btnConvert.AntiAlias = False
        Me.btnConvert.AsHyperlink = False
        Me.btnConvert.AutoAdjustImageColor = True
        Me.btnConvert.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnConvert.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnConvert.ButtonAlpha = 255
        Me.btnConvert.CornerRadius = 7
        Me.btnConvert.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Blue
        Me.btnConvert.DrawBGColor = False
        Me.btnConvert.DropDownContextMenuStrip = Nothing
        Me.btnConvert.Highlight = True
        Me.btnConvert.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnConvert.Image = Nothing
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Selected = False
        Me.btnConvert.ShowFocus = True
        Me.btnConvert.Toggleable = False
        Me.btnConvert.UseDarkStyle = False
        Me.btnConvert.UseTPStyle = True
        '
        'pnlExcludeFromGrading
        '
        Me.pnlExcludeFromGrading.Controls.Add(Me.btnExcludeFromGrading)
        resources.ApplyResources(Me.pnlExcludeFromGrading, "pnlExcludeFromGrading")
        Me.pnlExcludeFromGrading.Name = "pnlExcludeFromGrading"
        '
        'btnExcludeFromGrading
        '
        Me.btnExcludeFromGrading.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnExcludeFromGrading, "btnExcludeFromGrading")
        Me.btnExcludeFromGrading.AntiAlias = False
        Me.btnExcludeFromGrading.AsHyperlink = False
        Me.btnExcludeFromGrading.AutoAdjustImageColor = True
        Me.btnExcludeFromGrading.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnExcludeFromGrading.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExcludeFromGrading.ButtonAlpha = 255
        Me.btnExcludeFromGrading.CornerRadius = 7
        Me.btnExcludeFromGrading.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Blue
        Me.btnExcludeFromGrading.DrawBGColor = False
        Me.btnExcludeFromGrading.DropDownContextMenuStrip = Nothing
        Me.btnExcludeFromGrading.Highlight = True
        Me.btnExcludeFromGrading.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnExcludeFromGrading.Image = Nothing
        Me.btnExcludeFromGrading.Name = "btnExcludeFromGrading"
        Me.btnExcludeFromGrading.Selected = False
        Me.btnExcludeFromGrading.ShowFocus = True
        Me.btnExcludeFromGrading.Toggleable = False
        Me.btnExcludeFromGrading.UseDarkStyle = False
        Me.btnExcludeFromGrading.UseTPStyle = True
        '
        'lblNoQuestionSelected
        '
        resources.ApplyResources(Me.lblNoQuestionSelected, "lblNoQuestionSelected")
        Me.lblNoQuestionSelected.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblNoQuestionSelected.Name = "lblNoQuestionSelected"
        '
        'TTQuestionSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pnlMain)
        Me.DoubleBuffered = True
        Me.Name = "TTQuestionSettings"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlScoringOptions.ResumeLayout(False)
        Me.pnlScoringOptions.PerformLayout()
        Me.pnlEditorHotSpot.ResumeLayout(False)
        Me.pnlHotSpot.ResumeLayout(False)
        Me.pnlAnswerValue.ResumeLayout(False)
        Me.pnlPollingOptions.ResumeLayout(False)
        Me.pnlPollingOptions.PerformLayout()
        Me.pnlQuestionOptions.ResumeLayout(False)
        Me.pnlQuestionOptions.PerformLayout()
        Me.pnlResponseWeights.ResumeLayout(False)
        Me.pnlResponseWeights.PerformLayout()
        Me.pnlGroupingOptions.ResumeLayout(False)
        Me.pnlGroupingOptions.PerformLayout()
        Me.pnlConvert.ResumeLayout(False)
        Me.pnlExcludeFromGrading.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
