Partial Class frmResults
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResults))
        Me.cmsRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetAsCorrectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsToggle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PercentageNoDecimalPlacesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PercentageOneDecimalPlaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PercentageTwoDecimalPlacesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbsoluteCountToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblNoResults = New System.Windows.Forms.Label()
        Me.pnlFIBNumericTable = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlLeaderBoard = New System.Windows.Forms.TableLayoutPanel()
        Me.cmsChangeDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeamLeaderboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartLeaderBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFastestResponders = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlFIBNumericMain = New System.Windows.Forms.Panel()
        Me.pnlFIBNumericWordCloud = New CYVIRO.TTDoubleBufferedPanel()
        Me.pnlFIBNumericChart = New CYVIRO.TTDoubleBufferedPanel()
        Me.pnlFIBNumericData = New System.Windows.Forms.TableLayoutPanel()
        Me.cmsDemographics = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNone_Demographics = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlDemographics = New System.Windows.Forms.Panel()
        Me.pnlDemographicsChart = New CYVIRO.TTDoubleBufferedPanel()
        Me.lblDemographicName = New System.Windows.Forms.Label()
        Me.pnlChart = New CYVIRO.TTDoubleBufferedPanel()
        Me.pnlMenu = New CYVIRO.TTPanel()
        Me.pnlMenuContent = New CYVIRO.TTPanel()
        Me.lblComparative = New CYVIRO.TTLabel()
        Me.cboLink = New System.Windows.Forms.ComboBox()
        Me.lblChartToggle = New CYVIRO.TTLabel()
        Me.btnShowWordCount = New System.Windows.Forms.Button()
        Me.tmrLiveResults = New System.Windows.Forms.Timer(Me.components)
        Me.pnlEssayCloud = New System.Windows.Forms.Panel()
        Me.btnFIBNumericCloud = New System.Windows.Forms.RadioButton()
        Me.btnFIBNumericTable = New System.Windows.Forms.RadioButton()
        Me.btnFIBNumericChart = New System.Windows.Forms.RadioButton()
        Me.btnNextDemographic = New CYVIRO.TTButton()
        Me.btnPreviousDemographic = New CYVIRO.TTButton()
        Me.btnToggleMenu = New CYVIRO.TTButton()
        Me.btnDemographic = New CYVIRO.TTButton()
        Me.btnChangeDisplay = New CYVIRO.TTButton()
        Me.btnEditMode = New CYVIRO.TTButton()
        Me.btnToggle = New CYVIRO.TTButton()
        Me.btnHelp = New CYVIRO.TTButton()
        Me.cmsRightClick.SuspendLayout()
        Me.cmsToggle.SuspendLayout()
        Me.cmsChangeDisplay.SuspendLayout()
        Me.pnlFIBNumericMain.SuspendLayout()
        Me.cmsDemographics.SuspendLayout()
        Me.pnlDemographics.SuspendLayout()
        Me.pnlMenu.SuspendLayout()
        Me.pnlMenuContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmsRightClick
        '
        resources.ApplyResources(Me.cmsRightClick, "cmsRightClick")
        Me.cmsRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetAsCorrectToolStripMenuItem})
        Me.cmsRightClick.Name = "cmsRightClick"
        '
        'SetAsCorrectToolStripMenuItem
        '
        Me.SetAsCorrectToolStripMenuItem.Name = "SetAsCorrectToolStripMenuItem"
        resources.ApplyResources(Me.SetAsCorrectToolStripMenuItem, "SetAsCorrectToolStripMenuItem")
        '
        'cmsToggle
        '
        resources.ApplyResources(Me.cmsToggle, "cmsToggle")
        Me.cmsToggle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PercentageNoDecimalPlacesToolStripMenuItem, Me.PercentageOneDecimalPlaceToolStripMenuItem, Me.PercentageTwoDecimalPlacesToolStripMenuItem, Me.AbsoluteCountToolStripMenuItem})
        Me.cmsToggle.Name = "cmsToggle"
        '
        'PercentageNoDecimalPlacesToolStripMenuItem
        '
        Me.PercentageNoDecimalPlacesToolStripMenuItem.Name = "PercentageNoDecimalPlacesToolStripMenuItem"
        resources.ApplyResources(Me.PercentageNoDecimalPlacesToolStripMenuItem, "PercentageNoDecimalPlacesToolStripMenuItem")
        '
        'PercentageOneDecimalPlaceToolStripMenuItem
        '
        Me.PercentageOneDecimalPlaceToolStripMenuItem.Name = "PercentageOneDecimalPlaceToolStripMenuItem"
        resources.ApplyResources(Me.PercentageOneDecimalPlaceToolStripMenuItem, "PercentageOneDecimalPlaceToolStripMenuItem")
        '
        'PercentageTwoDecimalPlacesToolStripMenuItem
        '
        Me.PercentageTwoDecimalPlacesToolStripMenuItem.Name = "PercentageTwoDecimalPlacesToolStripMenuItem"
        resources.ApplyResources(Me.PercentageTwoDecimalPlacesToolStripMenuItem, "PercentageTwoDecimalPlacesToolStripMenuItem")
        '
        'AbsoluteCountToolStripMenuItem
        '
        Me.AbsoluteCountToolStripMenuItem.Name = "AbsoluteCountToolStripMenuItem"
        resources.ApplyResources(Me.AbsoluteCountToolStripMenuItem, "AbsoluteCountToolStripMenuItem")
        '
        'lblNoResults
        '
        resources.ApplyResources(Me.lblNoResults, "lblNoResults")
        Me.lblNoResults.Name = "lblNoResults"
        '
        'pnlFIBNumericTable
        '
        resources.ApplyResources(Me.pnlFIBNumericTable, "pnlFIBNumericTable")
        Me.pnlFIBNumericTable.BackColor = System.Drawing.Color.Gray
        Me.pnlFIBNumericTable.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns
        Me.pnlFIBNumericTable.Name = "pnlFIBNumericTable"
        '
        'pnlLeaderBoard
        '
        resources.ApplyResources(Me.pnlLeaderBoard, "pnlLeaderBoard")
        Me.pnlLeaderBoard.BackColor = System.Drawing.Color.Gray
        Me.pnlLeaderBoard.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns
        Me.pnlLeaderBoard.Name = "pnlLeaderBoard"
        '
        'cmsChangeDisplay
        '
        resources.ApplyResources(Me.cmsChangeDisplay, "cmsChangeDisplay")
        Me.cmsChangeDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNone, Me.mnuTeamLeaderboard, Me.mnuPartLeaderBoard, Me.mnuFastestResponders})
        Me.cmsChangeDisplay.Name = "cmsChangeDisplay"
        '
        'mnuNone
        '
        Me.mnuNone.Name = "mnuNone"
        resources.ApplyResources(Me.mnuNone, "mnuNone")
        '
        'mnuTeamLeaderboard
        '
        Me.mnuTeamLeaderboard.Name = "mnuTeamLeaderboard"
        resources.ApplyResources(Me.mnuTeamLeaderboard, "mnuTeamLeaderboard")
        '
        'mnuPartLeaderBoard
        '
        Me.mnuPartLeaderBoard.Name = "mnuPartLeaderBoard"
        resources.ApplyResources(Me.mnuPartLeaderBoard, "mnuPartLeaderBoard")
        '
        'mnuFastestResponders
        '
        Me.mnuFastestResponders.Name = "mnuFastestResponders"
        resources.ApplyResources(Me.mnuFastestResponders, "mnuFastestResponders")
        '
        'pnlFIBNumericMain
        '
        resources.ApplyResources(Me.pnlFIBNumericMain, "pnlFIBNumericMain")
        Me.pnlFIBNumericMain.Controls.Add(Me.pnlFIBNumericWordCloud)
        Me.pnlFIBNumericMain.Controls.Add(Me.btnFIBNumericCloud)
        Me.pnlFIBNumericMain.Controls.Add(Me.btnFIBNumericTable)
        Me.pnlFIBNumericMain.Controls.Add(Me.btnFIBNumericChart)
        Me.pnlFIBNumericMain.Controls.Add(Me.pnlFIBNumericChart)
        Me.pnlFIBNumericMain.Controls.Add(Me.pnlFIBNumericData)
        Me.pnlFIBNumericMain.Controls.Add(Me.pnlFIBNumericTable)
        Me.pnlFIBNumericMain.Name = "pnlFIBNumericMain"
        '
        'pnlFIBNumericWordCloud
        '
        resources.ApplyResources(Me.pnlFIBNumericWordCloud, "pnlFIBNumericWordCloud")
        Me.pnlFIBNumericWordCloud.Name = "pnlFIBNumericWordCloud"
        '
        'pnlFIBNumericChart
        '
        resources.ApplyResources(Me.pnlFIBNumericChart, "pnlFIBNumericChart")
        Me.pnlFIBNumericChart.Name = "pnlFIBNumericChart"
        '
        'pnlFIBNumericData
        '
        resources.ApplyResources(Me.pnlFIBNumericData, "pnlFIBNumericData")
        Me.pnlFIBNumericData.BackColor = System.Drawing.Color.Gray
        Me.pnlFIBNumericData.Name = "pnlFIBNumericData"
        '
        'cmsDemographics
        '
        resources.ApplyResources(Me.cmsDemographics, "cmsDemographics")
        Me.cmsDemographics.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNone_Demographics})
        Me.cmsDemographics.Name = "cmsChangeDisplay"
        '
        'mnuNone_Demographics
        '
        Me.mnuNone_Demographics.Checked = True
        Me.mnuNone_Demographics.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuNone_Demographics.Name = "mnuNone_Demographics"
        resources.ApplyResources(Me.mnuNone_Demographics, "mnuNone_Demographics")
        '
        'pnlDemographics
        '
        resources.ApplyResources(Me.pnlDemographics, "pnlDemographics")
        Me.pnlDemographics.Controls.Add(Me.btnNextDemographic)
        Me.pnlDemographics.Controls.Add(Me.btnPreviousDemographic)
        Me.pnlDemographics.Controls.Add(Me.pnlDemographicsChart)
        Me.pnlDemographics.Controls.Add(Me.lblDemographicName)
        Me.pnlDemographics.Name = "pnlDemographics"
        '
        'pnlDemographicsChart
        '
        resources.ApplyResources(Me.pnlDemographicsChart, "pnlDemographicsChart")
        Me.pnlDemographicsChart.Name = "pnlDemographicsChart"
        '
        'lblDemographicName
        '
        resources.ApplyResources(Me.lblDemographicName, "lblDemographicName")
        Me.lblDemographicName.AutoEllipsis = True
        Me.lblDemographicName.Name = "lblDemographicName"
        '
        'pnlChart
        '
        Me.pnlChart.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.pnlChart, "pnlChart")
        Me.pnlChart.Name = "pnlChart"
        '
        'pnlMenu
        '
        Me.pnlMenu.BackColor = System.Drawing.Color.Transparent
        Me.pnlMenu.BorderColor = System.Drawing.Color.Gray
        Me.pnlMenu.Controls.Add(Me.btnToggleMenu)
        Me.pnlMenu.Controls.Add(Me.pnlMenuContent)
        resources.ApplyResources(Me.pnlMenu, "pnlMenu")
        Me.pnlMenu.DrawCustomBorder = False
        Me.pnlMenu.DrawPill = True
        Me.pnlMenu.FillArea = False
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.PillFillColor = System.Drawing.Color.White
        Me.pnlMenu.PillHeight = 8
        Me.pnlMenu.PillText = Nothing
        Me.pnlMenu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlMenuContent
        '
        Me.pnlMenuContent.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pnlMenuContent.BorderColor = System.Drawing.Color.Gray
        Me.pnlMenuContent.Controls.Add(Me.btnHelp)
        Me.pnlMenuContent.Controls.Add(Me.btnDemographic)
        Me.pnlMenuContent.Controls.Add(Me.btnChangeDisplay)
        Me.pnlMenuContent.Controls.Add(Me.lblComparative)
        Me.pnlMenuContent.Controls.Add(Me.btnEditMode)
        Me.pnlMenuContent.Controls.Add(Me.cboLink)
        Me.pnlMenuContent.Controls.Add(Me.btnToggle)
        Me.pnlMenuContent.Controls.Add(Me.lblChartToggle)
        Me.pnlMenuContent.Controls.Add(Me.btnShowWordCount)
        resources.ApplyResources(Me.pnlMenuContent, "pnlMenuContent")
        Me.pnlMenuContent.DrawCustomBorder = True
        Me.pnlMenuContent.DrawPill = True
        Me.pnlMenuContent.FillArea = False
        Me.pnlMenuContent.Name = "pnlMenuContent"
        Me.pnlMenuContent.PillFillColor = System.Drawing.Color.White
        Me.pnlMenuContent.PillHeight = 8
        Me.pnlMenuContent.PillText = Nothing
        Me.pnlMenuContent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblComparative
        '
        resources.ApplyResources(Me.lblComparative, "lblComparative")
        Me.lblComparative.ForeColor = System.Drawing.Color.Black
        Me.lblComparative.Name = "lblComparative"
        '
        'cboLink
        '
        resources.ApplyResources(Me.cboLink, "cboLink")
        Me.cboLink.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLink.FormattingEnabled = True
        Me.cboLink.Name = "cboLink"
        '
        'lblChartToggle
        '
        resources.ApplyResources(Me.lblChartToggle, "lblChartToggle")
        Me.lblChartToggle.ForeColor = System.Drawing.Color.Black
        Me.lblChartToggle.Name = "lblChartToggle"
        '
        'btnShowWordCount
        '
        resources.ApplyResources(Me.btnShowWordCount, "btnShowWordCount")
        Me.btnShowWordCount.Name = "btnShowWordCount"
        Me.btnShowWordCount.UseVisualStyleBackColor = True
        '
        'tmrLiveResults
        '
        Me.tmrLiveResults.Interval = 500
        '
        'pnlEssayCloud
        '
        resources.ApplyResources(Me.pnlEssayCloud, "pnlEssayCloud")
        Me.pnlEssayCloud.Name = "pnlEssayCloud"
        '
        'btnFIBNumericCloud
        '
        resources.ApplyResources(Me.btnFIBNumericCloud, "btnFIBNumericCloud")
        Me.btnFIBNumericCloud.BackgroundImage = My.Resources.Resources.wordcloud_32
        Me.btnFIBNumericCloud.Name = "btnFIBNumericCloud"
        Me.btnFIBNumericCloud.TabStop = True
        Me.btnFIBNumericCloud.UseVisualStyleBackColor = True
        '
        'btnFIBNumericTable
        '
        resources.ApplyResources(Me.btnFIBNumericTable, "btnFIBNumericTable")
        Me.btnFIBNumericTable.BackgroundImage = My.Resources.Resources.ToggleGrid
        Me.btnFIBNumericTable.Name = "btnFIBNumericTable"
        Me.btnFIBNumericTable.TabStop = True
        Me.btnFIBNumericTable.UseVisualStyleBackColor = True
        '
        'btnFIBNumericChart
        '
        resources.ApplyResources(Me.btnFIBNumericChart, "btnFIBNumericChart")
        Me.btnFIBNumericChart.BackgroundImage = My.Resources.Resources.ToggleChart
        Me.btnFIBNumericChart.Name = "btnFIBNumericChart"
        Me.btnFIBNumericChart.TabStop = True
        Me.btnFIBNumericChart.UseVisualStyleBackColor = True
        '
        'btnNextDemographic
        '
        resources.ApplyResources(Me.btnNextDemographic, "btnNextDemographic")
        Me.btnNextDemographic.AntiAlias = False
        Me.btnNextDemographic.AsHyperlink = False
        Me.btnNextDemographic.AutoAdjustImageColor = True
        Me.btnNextDemographic.BackColor = System.Drawing.Color.Transparent
        Me.btnNextDemographic.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnNextDemographic.ButtonAlpha = 0
        Me.btnNextDemographic.CornerRadius = 7
        Me.btnNextDemographic.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnNextDemographic.DrawBGColor = False
        Me.btnNextDemographic.DropDownContextMenuStrip = Nothing
        Me.btnNextDemographic.Highlight = True
        Me.btnNextDemographic.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnNextDemographic.Image = My.Resources.Resources.arrowright
        Me.btnNextDemographic.Name = "btnNextDemographic"
        Me.btnNextDemographic.Selected = False
        Me.btnNextDemographic.ShowBorder = False
        Me.btnNextDemographic.ShowFocus = False
        Me.btnNextDemographic.Toggleable = False
        Me.btnNextDemographic.UseDarkStyle = False
        Me.btnNextDemographic.UseTPStyle = False
        '
        'btnPreviousDemographic
        '
        Me.btnPreviousDemographic.AntiAlias = False
        Me.btnPreviousDemographic.AsHyperlink = False
        Me.btnPreviousDemographic.AutoAdjustImageColor = True
        Me.btnPreviousDemographic.BackColor = System.Drawing.Color.Transparent
        Me.btnPreviousDemographic.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPreviousDemographic.ButtonAlpha = 0
        resources.ApplyResources(Me.btnPreviousDemographic, "btnPreviousDemographic")
        Me.btnPreviousDemographic.CornerRadius = 7
        Me.btnPreviousDemographic.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnPreviousDemographic.DrawBGColor = False
        Me.btnPreviousDemographic.DropDownContextMenuStrip = Nothing
        Me.btnPreviousDemographic.Highlight = True
        Me.btnPreviousDemographic.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnPreviousDemographic.Image = My.Resources.Resources.arrowleft
        Me.btnPreviousDemographic.Name = "btnPreviousDemographic"
        Me.btnPreviousDemographic.Selected = False
        Me.btnPreviousDemographic.ShowBorder = False
        Me.btnPreviousDemographic.ShowFocus = False
        Me.btnPreviousDemographic.Toggleable = False
        Me.btnPreviousDemographic.UseDarkStyle = False
        Me.btnPreviousDemographic.UseTPStyle = False
        '
        'btnToggleMenu
        '
        resources.ApplyResources(Me.btnToggleMenu, "btnToggleMenu")
        Me.btnToggleMenu.AntiAlias = False
        Me.btnToggleMenu.AsHyperlink = False
        Me.btnToggleMenu.AutoAdjustImageColor = True
        Me.btnToggleMenu.BackColor = System.Drawing.Color.White
        Me.btnToggleMenu.BorderColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnToggleMenu.ButtonAlpha = 255
        Me.btnToggleMenu.CornerRadius = 7
        Me.btnToggleMenu.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnToggleMenu.DrawBGColor = False
        Me.btnToggleMenu.DropDownContextMenuStrip = Nothing
        Me.btnToggleMenu.Highlight = True
        Me.btnToggleMenu.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.btnToggleMenu.Image = My.Resources.Resources.windowShadeDown
        Me.btnToggleMenu.Name = "btnToggleMenu"
        Me.btnToggleMenu.RoundCorners = CYVIRO.Common.Corners.All
        Me.btnToggleMenu.Selected = False
        Me.btnToggleMenu.ShowFocus = False
        Me.btnToggleMenu.Toggleable = False
        Me.btnToggleMenu.UseDarkStyle = False
        Me.btnToggleMenu.UseTPStyle = False
        '
        'btnDemographic
        '
        resources.ApplyResources(Me.btnDemographic, "btnDemographic")
        Me.btnDemographic.AntiAlias = False
        Me.btnDemographic.AsHyperlink = False
        Me.btnDemographic.AutoAdjustImageColor = False
        Me.btnDemographic.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnDemographic.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDemographic.ButtonAlpha = 255
        Me.btnDemographic.CornerRadius = 7
        Me.btnDemographic.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnDemographic.DrawBGColor = False
        Me.btnDemographic.DropDownContextMenuStrip = Nothing
        Me.btnDemographic.Highlight = True
        Me.btnDemographic.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnDemographic.Image = My.Resources.Resources.Demographics
        Me.btnDemographic.Name = "btnDemographic"
        Me.btnDemographic.Selected = False
        Me.btnDemographic.ShowFocus = True
        Me.btnDemographic.Toggleable = False
        Me.btnDemographic.UseDarkStyle = False
        Me.btnDemographic.UseTPStyle = True
        '
        'btnChangeDisplay
        '
        resources.ApplyResources(Me.btnChangeDisplay, "btnChangeDisplay")
        Me.btnChangeDisplay.AntiAlias = False
        Me.btnChangeDisplay.AsHyperlink = False
        Me.btnChangeDisplay.AutoAdjustImageColor = False
        Me.btnChangeDisplay.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnChangeDisplay.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnChangeDisplay.ButtonAlpha = 255
        Me.btnChangeDisplay.CornerRadius = 7
        Me.btnChangeDisplay.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnChangeDisplay.DrawBGColor = False
        Me.btnChangeDisplay.DropDownContextMenuStrip = Nothing
        Me.btnChangeDisplay.Highlight = True
        Me.btnChangeDisplay.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnChangeDisplay.Image = My.Resources.Resources.Competition
        Me.btnChangeDisplay.Name = "btnChangeDisplay"
        Me.btnChangeDisplay.Selected = False
        Me.btnChangeDisplay.ShowFocus = True
        Me.btnChangeDisplay.Toggleable = False
        Me.btnChangeDisplay.UseDarkStyle = False
        Me.btnChangeDisplay.UseTPStyle = True
        '
        'btnEditMode
        '
        resources.ApplyResources(Me.btnEditMode, "btnEditMode")
        Me.btnEditMode.AntiAlias = False
        Me.btnEditMode.AsHyperlink = False
        Me.btnEditMode.AutoAdjustImageColor = False
        Me.btnEditMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditMode.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditMode.ButtonAlpha = 255
        Me.btnEditMode.CornerRadius = 7
        Me.btnEditMode.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnEditMode.DrawBGColor = False
        Me.btnEditMode.DropDownContextMenuStrip = Nothing
        Me.btnEditMode.Highlight = True
        Me.btnEditMode.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditMode.Image = My.Resources.Resources.Correct_Incorrect
        Me.btnEditMode.Name = "btnEditMode"
        Me.btnEditMode.Selected = False
        Me.btnEditMode.ShowFocus = True
        Me.btnEditMode.Toggleable = True
        Me.btnEditMode.UseDarkStyle = False
        Me.btnEditMode.UseTPStyle = True
        '
        'btnToggle
        '
        resources.ApplyResources(Me.btnToggle, "btnToggle")
        Me.btnToggle.AntiAlias = False
        Me.btnToggle.AsHyperlink = False
        Me.btnToggle.AutoAdjustImageColor = False
        Me.btnToggle.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnToggle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnToggle.ButtonAlpha = 255
        Me.btnToggle.CornerRadius = 7
        Me.btnToggle.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnToggle.DrawBGColor = False
        Me.btnToggle.DropDownContextMenuStrip = Nothing
        Me.btnToggle.Highlight = True
        Me.btnToggle.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnToggle.Image = My.Resources.Resources.Numeric_Percent
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Selected = False
        Me.btnToggle.ShowFocus = True
        Me.btnToggle.Toggleable = False
        Me.btnToggle.UseDarkStyle = False
        Me.btnToggle.UseTPStyle = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.AntiAlias = False
        Me.btnHelp.AsHyperlink = False
        Me.btnHelp.AutoAdjustImageColor = True
        Me.btnHelp.BackColor = System.Drawing.Color.Transparent
        Me.btnHelp.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnHelp.ButtonAlpha = 0
        Me.btnHelp.CornerRadius = 7
        Me.btnHelp.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnHelp.DrawBGColor = False
        Me.btnHelp.DropDownContextMenuStrip = Nothing
        Me.btnHelp.Highlight = False
        Me.btnHelp.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnHelp.Image = My.Resources.Resources.HelpIcon
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Selected = False
        Me.btnHelp.ShowBorder = False
        Me.btnHelp.ShowFocus = False
        Me.btnHelp.Toggleable = False
        Me.btnHelp.UseDarkStyle = False
        Me.btnHelp.UseTPStyle = False
        '
        'frmResults
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlFIBNumericMain)
        Me.Controls.Add(Me.lblNoResults)
        Me.Controls.Add(Me.pnlEssayCloud)
        Me.Controls.Add(Me.pnlLeaderBoard)
        Me.Controls.Add(Me.pnlDemographics)
        Me.Controls.Add(Me.pnlChart)
        Me.Controls.Add(Me.pnlMenu)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmResults"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.cmsRightClick.ResumeLayout(False)
        Me.cmsToggle.ResumeLayout(False)
        Me.cmsChangeDisplay.ResumeLayout(False)
        Me.pnlFIBNumericMain.ResumeLayout(False)
        Me.cmsDemographics.ResumeLayout(False)
        Me.pnlDemographics.ResumeLayout(False)
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlMenuContent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmsRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SetAsCorrectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsToggle As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PercentageNoDecimalPlacesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
