Partial Class frmMainAnyWhere
    Inherits CYVIRO.PillBoxForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainAnyWhere))
        Me.mnuStartPollingContainer = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAnonymousQuestion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteLastQuestion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContinueSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuResetSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAsNewSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAndUpload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuParticipant = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelectedPList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRegistrationTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuQuestion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelectedQuestionList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuChangeQuestionList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewQuestionList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCloseQuestionList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowbar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuItemQuestionInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFeedback = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuResponseWare = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserGuide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnyWhereHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTutorials = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.HereToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblResponsesCaption = New CYVIRO.TTLabel()
        Me.nicoTPAW = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCloseQList = New CYVIRO.TTButton()
        Me.btnPresentation = New CYVIRO.TTButton()
        Me.btnMenu = New CYVIRO.TTButton()
        Me.btnExpand = New CYVIRO.TTButton()
        Me.btnCharts = New CYVIRO.TTButton()
        Me.btnResponseGrid = New CYVIRO.TTButton()
        Me.btnTimer = New CYVIRO.TTButton()
        Me.btnConnInfo = New CYVIRO.TTButton()
        Me.btnInsertMenu = New CYVIRO.TTButton()
        Me.btnMessaging = New CYVIRO.TTButton()
        Me.btnResponseDisplay = New CYVIRO.TTButton()
        Me.pnlSeatWarning = New System.Windows.Forms.Panel()
        Me.mnuQuestionList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Question1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Question2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlQuestionInfo = New CYVIRO.TTPanel()
        Me.gbCloseQList = New CYVIRO.TTGroupBox()
        Me.cmbQuestionList = New CYVIRO.TTSeparatorComboBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.gbPoll = New CYVIRO.TTGroupBox()
        Me.pnlPollingButtonDivider = New System.Windows.Forms.Panel()
        Me.btnPoll = New CYVIRO.TTButton()
        Me.mnuPoll = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuStopPolling = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCustomQuestion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMultipleResponse = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu2Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu3Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu4Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu5Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu6Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu7Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu8Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu9Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu10Answer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuShortAnswer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNumericResp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEssay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGroupAssignment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeamAssignment = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAttendance = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbButtons = New CYVIRO.TTGroupBox()
        Me.gbExpand = New CYVIRO.TTGroupBox()
        Me.gbMenu = New CYVIRO.TTGroupBox()
        Me.gbResponses = New CYVIRO.TTGroupBox()
        Me.lblResponses = New CYVIRO.TTLabel()
        Me.lblResponseCount = New CYVIRO.TTLabel()
        Me.tmrSeatWarning = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMarquee = New System.Windows.Forms.Timer(Me.components)
        Me.btnClose = New CYVIRO.TTButton()
        Me.btnMinimize = New CYVIRO.TTButton()
        Me.mnuStartPollingContainer.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.mnuQuestionList.SuspendLayout()
        Me.pnlQuestionInfo.SuspendLayout()
        Me.gbCloseQList.SuspendLayout()
        Me.gbPoll.SuspendLayout()
        Me.mnuPoll.SuspendLayout()
        Me.gbButtons.SuspendLayout()
        Me.gbExpand.SuspendLayout()
        Me.gbMenu.SuspendLayout()
        Me.gbResponses.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuStartPollingContainer
        '
        Me.mnuStartPollingContainer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator8, Me.ToolStripMenuItem1, Me.ToolStripSeparator4})
        Me.mnuStartPollingContainer.Name = "mnuStartPollingContainer"
        resources.ApplyResources(Me.mnuStartPollingContainer, "mnuStartPollingContainer")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'mnuMain
        '
        Me.mnuMain.BackColor = System.Drawing.Color.White
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnonymousQuestion, Me.mnuDeleteLastQuestion, Me.ToolStripSeparator2, Me.mnuSession, Me.mnuParticipant, Me.mnuQuestion, Me.mnuView, Me.ToolStripMenuItem8, Me.mnuResponseWare, Me.mnuSettings, Me.mnuHelp, Me.ToolStripSeparator9, Me.mnuExit})
        Me.mnuMain.Name = "ContextMenuStrip1"
        Me.mnuMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        resources.ApplyResources(Me.mnuMain, "mnuMain")
        '
        'mnuAnonymousQuestion
        '
        Me.mnuAnonymousQuestion.Name = "mnuAnonymousQuestion"
        resources.ApplyResources(Me.mnuAnonymousQuestion, "mnuAnonymousQuestion")
        '
        'mnuDeleteLastQuestion
        '
        resources.ApplyResources(Me.mnuDeleteLastQuestion, "mnuDeleteLastQuestion")
        Me.mnuDeleteLastQuestion.Name = "mnuDeleteLastQuestion"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'mnuSession
        '
        Me.mnuSession.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContinueSession, Me.mnuResetSession, Me.mnuSaveSession, Me.mnuSaveAsNewSession, Me.mnuSaveAndUpload})
        Me.mnuSession.Name = "mnuSession"
        resources.ApplyResources(Me.mnuSession, "mnuSession")
        '
        'mnuContinueSession
        '
        Me.mnuContinueSession.Name = "mnuContinueSession"
        resources.ApplyResources(Me.mnuContinueSession, "mnuContinueSession")
        '
        'mnuResetSession
        '
        Me.mnuResetSession.Name = "mnuResetSession"
        resources.ApplyResources(Me.mnuResetSession, "mnuResetSession")
        '
        'mnuSaveSession
        '
        Me.mnuSaveSession.Name = "mnuSaveSession"
        resources.ApplyResources(Me.mnuSaveSession, "mnuSaveSession")
        '
        'mnuSaveAsNewSession
        '
        Me.mnuSaveAsNewSession.Name = "mnuSaveAsNewSession"
        resources.ApplyResources(Me.mnuSaveAsNewSession, "mnuSaveAsNewSession")
        '
        'mnuSaveAndUpload
        '
        Me.mnuSaveAndUpload.Name = "mnuSaveAndUpload"
        resources.ApplyResources(Me.mnuSaveAndUpload, "mnuSaveAndUpload")
        '
        'mnuParticipant
        '
        Me.mnuParticipant.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelectedPList, Me.ToolStripSeparator3, Me.mnuRegistrationTool})
        Me.mnuParticipant.Name = "mnuParticipant"
        resources.ApplyResources(Me.mnuParticipant, "mnuParticipant")
        '
        'mnuSelectedPList
        '
        Me.mnuSelectedPList.Name = "mnuSelectedPList"
        resources.ApplyResources(Me.mnuSelectedPList, "mnuSelectedPList")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'mnuRegistrationTool
        '
        resources.ApplyResources(Me.mnuRegistrationTool, "mnuRegistrationTool")
        Me.mnuRegistrationTool.Name = "mnuRegistrationTool"
        '
        'mnuQuestion
        '
        Me.mnuQuestion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelectedQuestionList, Me.ToolStripSeparator7, Me.mnuChangeQuestionList, Me.mnuViewQuestionList, Me.mnuCloseQuestionList})
        Me.mnuQuestion.Name = "mnuQuestion"
        resources.ApplyResources(Me.mnuQuestion, "mnuQuestion")
        '
        'mnuSelectedQuestionList
        '
        Me.mnuSelectedQuestionList.Name = "mnuSelectedQuestionList"
        resources.ApplyResources(Me.mnuSelectedQuestionList, "mnuSelectedQuestionList")
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'mnuChangeQuestionList
        '
        Me.mnuChangeQuestionList.Name = "mnuChangeQuestionList"
        resources.ApplyResources(Me.mnuChangeQuestionList, "mnuChangeQuestionList")
        '
        'mnuViewQuestionList
        '
        Me.mnuViewQuestionList.Name = "mnuViewQuestionList"
        resources.ApplyResources(Me.mnuViewQuestionList, "mnuViewQuestionList")
        '
        'mnuCloseQuestionList
        '
        Me.mnuCloseQuestionList.Name = "mnuCloseQuestionList"
        resources.ApplyResources(Me.mnuCloseQuestionList, "mnuCloseQuestionList")
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowbar, Me.ToolStripSeparator1, Me.mnuItemQuestionInfo, Me.ToolStripSeparator5, Me.mnuFeedback})
        Me.mnuView.Name = "mnuView"
        resources.ApplyResources(Me.mnuView, "mnuView")
        '
        'mnuShowbar
        '
        Me.mnuShowbar.Name = "mnuShowbar"
        resources.ApplyResources(Me.mnuShowbar, "mnuShowbar")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'mnuItemQuestionInfo
        '
        Me.mnuItemQuestionInfo.Name = "mnuItemQuestionInfo"
        resources.ApplyResources(Me.mnuItemQuestionInfo, "mnuItemQuestionInfo")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'mnuFeedback
        '
        Me.mnuFeedback.Name = "mnuFeedback"
        resources.ApplyResources(Me.mnuFeedback, "mnuFeedback")
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        resources.ApplyResources(Me.ToolStripMenuItem8, "ToolStripMenuItem8")
        '
        'mnuResponseWare
        '
        Me.mnuResponseWare.Name = "mnuResponseWare"
        resources.ApplyResources(Me.mnuResponseWare, "mnuResponseWare")
        '
        'mnuSettings
        '
        Me.mnuSettings.Name = "mnuSettings"
        resources.ApplyResources(Me.mnuSettings, "mnuSettings")
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUserGuide, Me.mnuAnyWhereHelp, Me.mnuTutorials})
        Me.mnuHelp.Name = "mnuHelp"
        resources.ApplyResources(Me.mnuHelp, "mnuHelp")
        '
        'mnuUserGuide
        '
        Me.mnuUserGuide.Name = "mnuUserGuide"
        resources.ApplyResources(Me.mnuUserGuide, "mnuUserGuide")
        '
        'mnuAnyWhereHelp
        '
        Me.mnuAnyWhereHelp.Name = "mnuAnyWhereHelp"
        resources.ApplyResources(Me.mnuAnyWhereHelp, "mnuAnyWhereHelp")
        '
        'mnuTutorials
        '
        Me.mnuTutorials.Name = "mnuTutorials"
        resources.ApplyResources(Me.mnuTutorials, "mnuTutorials")
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        resources.ApplyResources(Me.mnuExit, "mnuExit")
        '
        'HereToolStripMenuItem
        '
        Me.HereToolStripMenuItem.Name = "HereToolStripMenuItem"
        resources.ApplyResources(Me.HereToolStripMenuItem, "HereToolStripMenuItem")
        '
        'lblResponsesCaption
        '
        resources.ApplyResources(Me.lblResponsesCaption, "lblResponsesCaption")
        Me.lblResponsesCaption.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblResponsesCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblResponsesCaption.Name = "lblResponsesCaption"
        '
        'nicoTPAW
        '
        Me.nicoTPAW.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        resources.ApplyResources(Me.nicoTPAW, "nicoTPAW")
        Me.nicoTPAW.ContextMenuStrip = Me.mnuMain
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'btnCloseQList
        '
        Me.btnCloseQList.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCloseQList.AntiAlias = False
        Me.btnCloseQList.AsHyperlink = False
        Me.btnCloseQList.AutoAdjustImageColor = True
        Me.btnCloseQList.BackColor = System.Drawing.Color.Transparent
        Me.btnCloseQList.BorderColor = System.Drawing.Color.Transparent
        Me.btnCloseQList.ButtonAlpha = 0
        resources.ApplyResources(Me.btnCloseQList, "btnCloseQList")
        Me.btnCloseQList.CornerRadius = 0
        Me.btnCloseQList.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnCloseQList.DrawBGColor = False
        Me.btnCloseQList.DropDownContextMenuStrip = Nothing
        Me.btnCloseQList.ForeColor = System.Drawing.Color.Black
        Me.btnCloseQList.Highlight = True
        Me.btnCloseQList.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCloseQList.Image = Global.SyraTix.My.Resources.Resources.delete
        Me.btnCloseQList.Name = "btnCloseQList"
        Me.btnCloseQList.Selected = False
        Me.btnCloseQList.ShowFocus = False
        Me.btnCloseQList.Toggleable = False
        Me.ToolTip1.SetToolTip(Me.btnCloseQList, resources.GetString("btnCloseQList.ToolTip"))
        Me.btnCloseQList.UseDarkStyle = False
        Me.btnCloseQList.UseTPStyle = False
        '
        'btnPresentation
        '
        Me.btnPresentation.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        resources.ApplyResources(Me.btnPresentation, "btnPresentation")
        Me.btnPresentation.AntiAlias = False
        Me.btnPresentation.AsHyperlink = False
        Me.btnPresentation.AutoAdjustImageColor = True
        Me.btnPresentation.BackColor = System.Drawing.Color.Transparent
        Me.btnPresentation.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPresentation.ButtonAlpha = 0
        Me.btnPresentation.CornerRadius = 7
        Me.btnPresentation.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnPresentation.DrawBGColor = False
        Me.btnPresentation.DropDownContextMenuStrip = Nothing
        Me.btnPresentation.ForeColor = System.Drawing.Color.White
        Me.btnPresentation.Highlight = True
        Me.btnPresentation.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnPresentation.Image = Global.SyraTix.My.Resources.Resources.showbar_presentation
        Me.btnPresentation.Name = "btnPresentation"
        Me.btnPresentation.Selected = False
        Me.btnPresentation.ShowBorder = False
        Me.btnPresentation.ShowFocus = False
        Me.btnPresentation.Toggleable = True
        Me.ToolTip1.SetToolTip(Me.btnPresentation, resources.GetString("btnPresentation.ToolTip"))
        Me.btnPresentation.UseDarkStyle = False
        Me.btnPresentation.UseTPStyle = False
        '
        'btnMenu
        '
        Me.btnMenu.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnMenu, "btnMenu")
        Me.btnMenu.AntiAlias = False
        Me.btnMenu.AsHyperlink = False
        Me.btnMenu.AutoAdjustImageColor = True
        Me.btnMenu.BackColor = System.Drawing.Color.Transparent
        Me.btnMenu.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnMenu.ButtonAlpha = 0
        Me.btnMenu.CornerRadius = 7
        Me.btnMenu.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnMenu.DrawBGColor = False
        Me.btnMenu.DropDownContextMenuStrip = Nothing
        Me.btnMenu.ForeColor = System.Drawing.Color.White
        Me.btnMenu.Highlight = True
        Me.btnMenu.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnMenu.Image = Global.SyraTix.My.Resources.Resources.showbar_settings
        Me.btnMenu.Name = "btnMenu"
        Me.btnMenu.Selected = False
        Me.btnMenu.ShowBorder = False
        Me.btnMenu.ShowFocus = False
        Me.btnMenu.Toggleable = False
        Me.ToolTip1.SetToolTip(Me.btnMenu, resources.GetString("btnMenu.ToolTip"))
        Me.btnMenu.UseDarkStyle = False
        Me.btnMenu.UseTPStyle = False
        '
        'btnExpand
        '
        Me.btnExpand.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnExpand, "btnExpand")
        Me.btnExpand.AntiAlias = False
        Me.btnExpand.AsHyperlink = False
        Me.btnExpand.AutoAdjustImageColor = True
        Me.btnExpand.BackColor = System.Drawing.Color.Transparent
        Me.btnExpand.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExpand.ButtonAlpha = 0
        Me.btnExpand.CornerRadius = 7
        Me.btnExpand.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnExpand.DrawBGColor = False
        Me.btnExpand.DropDownContextMenuStrip = Nothing
        Me.btnExpand.ForeColor = System.Drawing.Color.White
        Me.btnExpand.Highlight = True
        Me.btnExpand.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnExpand.Image = CType(resources.GetObject("btnExpand.Image"), System.Drawing.Image)
        Me.btnExpand.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Selected = False
        Me.btnExpand.ShowBorder = False
        Me.btnExpand.ShowFocus = False
        Me.btnExpand.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExpand.Toggleable = False
        Me.ToolTip1.SetToolTip(Me.btnExpand, resources.GetString("btnExpand.ToolTip"))
        Me.btnExpand.UseDarkStyle = False
        Me.btnExpand.UseTPStyle = False
        '
        'btnCharts
        '
        Me.btnCharts.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        resources.ApplyResources(Me.btnCharts, "btnCharts")
        Me.btnCharts.AntiAlias = False
        Me.btnCharts.AsHyperlink = False
        Me.btnCharts.AutoAdjustImageColor = True
        Me.btnCharts.BackColor = System.Drawing.Color.Transparent
        Me.btnCharts.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCharts.ButtonAlpha = 0
        Me.btnCharts.CornerRadius = 7
        Me.btnCharts.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnCharts.DrawBGColor = False
        Me.btnCharts.DropDownContextMenuStrip = Nothing
        Me.btnCharts.ForeColor = System.Drawing.Color.White
        Me.btnCharts.Highlight = True
        Me.btnCharts.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCharts.Image = Global.SyraTix.My.Resources.Resources.showbar_chart
        Me.btnCharts.Name = "btnCharts"
        Me.btnCharts.Selected = False
        Me.btnCharts.ShowBorder = False
        Me.btnCharts.ShowFocus = False
        Me.btnCharts.Toggleable = True
        Me.ToolTip1.SetToolTip(Me.btnCharts, resources.GetString("btnCharts.ToolTip"))
        Me.btnCharts.UseDarkStyle = False
        Me.btnCharts.UseTPStyle = False
        '
        'btnResponseGrid
        '
        Me.btnResponseGrid.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        resources.ApplyResources(Me.btnResponseGrid, "btnResponseGrid")
        Me.btnResponseGrid.AntiAlias = False
        Me.btnResponseGrid.AsHyperlink = False
        Me.btnResponseGrid.AutoAdjustImageColor = True
        Me.btnResponseGrid.BackColor = System.Drawing.Color.Transparent
        Me.btnResponseGrid.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnResponseGrid.ButtonAlpha = 0
        Me.btnResponseGrid.CornerRadius = 7
        Me.btnResponseGrid.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnResponseGrid.DrawBGColor = False
        Me.btnResponseGrid.DropDownContextMenuStrip = Nothing
        Me.btnResponseGrid.ForeColor = System.Drawing.Color.White
        Me.btnResponseGrid.Highlight = True
        Me.btnResponseGrid.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnResponseGrid.Image = Global.SyraTix.My.Resources.Resources.showbar_responseGrid
        Me.btnResponseGrid.Name = "btnResponseGrid"
        Me.btnResponseGrid.Selected = False
        Me.btnResponseGrid.ShowBorder = False
        Me.btnResponseGrid.ShowFocus = False
        Me.btnResponseGrid.Toggleable = True
        Me.ToolTip1.SetToolTip(Me.btnResponseGrid, resources.GetString("btnResponseGrid.ToolTip"))
        Me.btnResponseGrid.UseDarkStyle = False
        Me.btnResponseGrid.UseTPStyle = False
        '
        'btnTimer
        '
        Me.btnTimer.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        resources.ApplyResources(Me.btnTimer, "btnTimer")
        Me.btnTimer.AntiAlias = False
        Me.btnTimer.AsHyperlink = False
        Me.btnTimer.AutoAdjustImageColor = True
        Me.btnTimer.BackColor = System.Drawing.Color.Transparent
        Me.btnTimer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnTimer.ButtonAlpha = 0
        Me.btnTimer.CornerRadius = 7
        Me.btnTimer.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnTimer.DrawBGColor = False
        Me.btnTimer.DropDownContextMenuStrip = Nothing
        Me.btnTimer.ForeColor = System.Drawing.Color.White
        Me.btnTimer.Highlight = True
        Me.btnTimer.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnTimer.Image = Global.SyraTix.My.Resources.Resources.showbar_timer
        Me.btnTimer.Name = "btnTimer"
        Me.btnTimer.Selected = False
        Me.btnTimer.ShowBorder = False
        Me.btnTimer.ShowFocus = False
        Me.btnTimer.Toggleable = True
        Me.ToolTip1.SetToolTip(Me.btnTimer, resources.GetString("btnTimer.ToolTip"))
        Me.btnTimer.UseDarkStyle = False
        Me.btnTimer.UseTPStyle = False
        '
        'btnConnInfo
        '
        Me.btnConnInfo.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        resources.ApplyResources(Me.btnConnInfo, "btnConnInfo")
        Me.btnConnInfo.AntiAlias = False
        Me.btnConnInfo.AsHyperlink = False
        Me.btnConnInfo.AutoAdjustImageColor = True
        Me.btnConnInfo.BackColor = System.Drawing.Color.Transparent
        Me.btnConnInfo.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnConnInfo.ButtonAlpha = 0
        Me.btnConnInfo.CornerRadius = 7
        Me.btnConnInfo.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnConnInfo.DrawBGColor = False
        Me.btnConnInfo.DropDownContextMenuStrip = Nothing
        Me.btnConnInfo.ForeColor = System.Drawing.Color.White
        Me.btnConnInfo.Highlight = True
        Me.btnConnInfo.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnConnInfo.Image = Global.SyraTix.My.Resources.Resources.showbar_connectionInformation
        Me.btnConnInfo.Name = "btnConnInfo"
        Me.btnConnInfo.Selected = False
        Me.btnConnInfo.ShowBorder = False
        Me.btnConnInfo.ShowFocus = False
        Me.btnConnInfo.Toggleable = True
        Me.ToolTip1.SetToolTip(Me.btnConnInfo, resources.GetString("btnConnInfo.ToolTip"))
        Me.btnConnInfo.UseDarkStyle = False
        Me.btnConnInfo.UseTPStyle = False
        '
        'btnInsertMenu
        '
        Me.btnInsertMenu.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnInsertMenu.AntiAlias = False
        Me.btnInsertMenu.AsHyperlink = False
        Me.btnInsertMenu.AutoAdjustImageColor = True
        Me.btnInsertMenu.BackColor = System.Drawing.Color.Transparent
        Me.btnInsertMenu.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnInsertMenu.ButtonAlpha = 0
        resources.ApplyResources(Me.btnInsertMenu, "btnInsertMenu")
        Me.btnInsertMenu.CornerRadius = 7
        Me.btnInsertMenu.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnInsertMenu.DrawBGColor = False
        Me.btnInsertMenu.DropDownContextMenuStrip = Nothing
        Me.btnInsertMenu.ForeColor = System.Drawing.Color.White
        Me.btnInsertMenu.Highlight = True
        Me.btnInsertMenu.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.btnInsertMenu.Image = Global.SyraTix.My.Resources.Resources.quickpoll_smaller
        Me.btnInsertMenu.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnInsertMenu.Name = "btnInsertMenu"
        Me.btnInsertMenu.Selected = False
        Me.btnInsertMenu.ShowBorder = False
        Me.btnInsertMenu.ShowFocus = False
        Me.btnInsertMenu.Toggleable = False
        Me.ToolTip1.SetToolTip(Me.btnInsertMenu, resources.GetString("btnInsertMenu.ToolTip"))
        Me.btnInsertMenu.UseDarkStyle = False
        Me.btnInsertMenu.UseTPStyle = False
        '
        'btnMessaging
        '
        Me.btnMessaging.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        resources.ApplyResources(Me.btnMessaging, "btnMessaging")
        Me.btnMessaging.AntiAlias = False
        Me.btnMessaging.AsHyperlink = False
        Me.btnMessaging.AutoAdjustImageColor = True
        Me.btnMessaging.BackColor = System.Drawing.Color.Transparent
        Me.btnMessaging.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnMessaging.ButtonAlpha = 0
        Me.btnMessaging.CornerRadius = 7
        Me.btnMessaging.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnMessaging.DrawBGColor = False
        Me.btnMessaging.DropDownContextMenuStrip = Nothing
        Me.btnMessaging.ForeColor = System.Drawing.Color.White
        Me.btnMessaging.Highlight = True
        Me.btnMessaging.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnMessaging.Image = Global.SyraTix.My.Resources.Resources.showbar_messaging
        Me.btnMessaging.Name = "btnMessaging"
        Me.btnMessaging.Selected = False
        Me.btnMessaging.ShowBorder = False
        Me.btnMessaging.ShowFocus = False
        Me.btnMessaging.Toggleable = True
        Me.ToolTip1.SetToolTip(Me.btnMessaging, resources.GetString("btnMessaging.ToolTip"))
        Me.btnMessaging.UseDarkStyle = False
        Me.btnMessaging.UseTPStyle = False
        '
        'btnResponseDisplay
        '
        Me.btnResponseDisplay.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        resources.ApplyResources(Me.btnResponseDisplay, "btnResponseDisplay")
        Me.btnResponseDisplay.AntiAlias = False
        Me.btnResponseDisplay.AsHyperlink = False
        Me.btnResponseDisplay.AutoAdjustImageColor = True
        Me.btnResponseDisplay.BackColor = System.Drawing.Color.Transparent
        Me.btnResponseDisplay.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnResponseDisplay.ButtonAlpha = 0
        Me.btnResponseDisplay.CornerRadius = 7
        Me.btnResponseDisplay.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnResponseDisplay.DrawBGColor = False
        Me.btnResponseDisplay.DropDownContextMenuStrip = Nothing
        Me.btnResponseDisplay.ForeColor = System.Drawing.Color.White
        Me.btnResponseDisplay.Highlight = True
        Me.btnResponseDisplay.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnResponseDisplay.Image = Global.SyraTix.My.Resources.Resources.showbar_responsedisplay
        Me.btnResponseDisplay.Name = "btnResponseDisplay"
        Me.btnResponseDisplay.Selected = False
        Me.btnResponseDisplay.ShowBorder = False
        Me.btnResponseDisplay.ShowFocus = False
        Me.btnResponseDisplay.Toggleable = True
        Me.ToolTip1.SetToolTip(Me.btnResponseDisplay, resources.GetString("btnResponseDisplay.ToolTip"))
        Me.btnResponseDisplay.UseDarkStyle = False
        Me.btnResponseDisplay.UseTPStyle = False
        '
        'pnlSeatWarning
        '
        Me.pnlSeatWarning.BackgroundImage = Global.SyraTix.My.Resources.Resources.rosterfull_icon_16px
        resources.ApplyResources(Me.pnlSeatWarning, "pnlSeatWarning")
        Me.pnlSeatWarning.Name = "pnlSeatWarning"
        Me.ToolTip1.SetToolTip(Me.pnlSeatWarning, resources.GetString("pnlSeatWarning.ToolTip"))
        '
        'mnuQuestionList
        '
        Me.mnuQuestionList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Question1ToolStripMenuItem, Me.Question2ToolStripMenuItem})
        Me.mnuQuestionList.Name = "mnuQuestionList"
        resources.ApplyResources(Me.mnuQuestionList, "mnuQuestionList")
        '
        'Question1ToolStripMenuItem
        '
        Me.Question1ToolStripMenuItem.Name = "Question1ToolStripMenuItem"
        resources.ApplyResources(Me.Question1ToolStripMenuItem, "Question1ToolStripMenuItem")
        '
        'Question2ToolStripMenuItem
        '
        Me.Question2ToolStripMenuItem.Name = "Question2ToolStripMenuItem"
        resources.ApplyResources(Me.Question2ToolStripMenuItem, "Question2ToolStripMenuItem")
        '
        'pnlQuestionInfo
        '
        resources.ApplyResources(Me.pnlQuestionInfo, "pnlQuestionInfo")
        Me.pnlQuestionInfo.BackColor = System.Drawing.Color.Transparent
        Me.pnlQuestionInfo.BorderColor = System.Drawing.Color.Gray
        Me.pnlQuestionInfo.Controls.Add(Me.gbCloseQList)
        Me.pnlQuestionInfo.Controls.Add(Me.cmbQuestionList)
        Me.pnlQuestionInfo.DrawCustomBorder = False
        Me.pnlQuestionInfo.DrawGlossGradient = False
        Me.pnlQuestionInfo.DrawPill = True
        Me.pnlQuestionInfo.FillArea = False
        Me.pnlQuestionInfo.Name = "pnlQuestionInfo"
        Me.pnlQuestionInfo.PillFillColor = System.Drawing.Color.White
        Me.pnlQuestionInfo.PillHeight = 8
        Me.pnlQuestionInfo.PillText = Nothing
        Me.pnlQuestionInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbCloseQList
        '
        resources.ApplyResources(Me.gbCloseQList, "gbCloseQList")
        Me.gbCloseQList.BackColor = System.Drawing.Color.Transparent
        Me.gbCloseQList.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbCloseQList.BorderThickness = 1
        Me.gbCloseQList.BoxColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.gbCloseQList.Controls.Add(Me.btnCloseQList)
        Me.gbCloseQList.CornerRadius = 8
        Me.gbCloseQList.DrawGradientBox = False
        Me.gbCloseQList.ForeColor = System.Drawing.Color.Transparent
        Me.gbCloseQList.GradientColor1 = System.Drawing.Color.Empty
        Me.gbCloseQList.GradientColor2 = System.Drawing.Color.Empty
        Me.gbCloseQList.Name = "gbCloseQList"
        Me.gbCloseQList.TabStop = False
        Me.gbCloseQList.TextBackColor = System.Drawing.Color.White
        Me.gbCloseQList.TitleInBorder = False
        '
        'cmbQuestionList
        '
        Me.cmbQuestionList.BackColor = System.Drawing.Color.White
        Me.cmbQuestionList.DisabledTextColor = System.Drawing.Color.DarkGray
        Me.cmbQuestionList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbQuestionList.DropDownHeight = 225
        Me.cmbQuestionList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbQuestionList, "cmbQuestionList")
        Me.cmbQuestionList.ForeColor = System.Drawing.Color.Black
        Me.cmbQuestionList.FormattingEnabled = True
        Me.cmbQuestionList.Name = "cmbQuestionList"
        Me.cmbQuestionList.SeparatorColor = System.Drawing.Color.Black
        Me.cmbQuestionList.SeparatorMargin = 1
        Me.cmbQuestionList.SeparatorStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.cmbQuestionList.SeparatorWidth = 1
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'gbPoll
        '
        Me.gbPoll.BackColor = System.Drawing.Color.Transparent
        Me.gbPoll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.gbPoll.BorderThickness = 1
        Me.gbPoll.BoxColor = System.Drawing.Color.FromArgb(CType(CType(103, Byte), Integer), CType(CType(201, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.gbPoll.Controls.Add(Me.pnlPollingButtonDivider)
        Me.gbPoll.Controls.Add(Me.btnInsertMenu)
        Me.gbPoll.Controls.Add(Me.btnPoll)
        Me.gbPoll.CornerRadius = 8
        Me.gbPoll.DrawGradientBox = True
        resources.ApplyResources(Me.gbPoll, "gbPoll")
        Me.gbPoll.ForeColor = System.Drawing.Color.Transparent
        Me.gbPoll.GradientColor1 = System.Drawing.Color.FromArgb(CType(CType(156, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.gbPoll.GradientColor2 = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(161, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.gbPoll.Name = "gbPoll"
        Me.gbPoll.TabStop = False
        Me.gbPoll.TextBackColor = System.Drawing.Color.White
        Me.gbPoll.TitleInBorder = False
        '
        'pnlPollingButtonDivider
        '
        Me.pnlPollingButtonDivider.BackgroundImage = Global.SyraTix.My.Resources.Resources.polling_button_divider
        resources.ApplyResources(Me.pnlPollingButtonDivider, "pnlPollingButtonDivider")
        Me.pnlPollingButtonDivider.Name = "pnlPollingButtonDivider"
        '
        'btnPoll
        '
        Me.btnPoll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnPoll.AntiAlias = False
        Me.btnPoll.AsHyperlink = False
        Me.btnPoll.AutoAdjustImageColor = True
        Me.btnPoll.BackColor = System.Drawing.Color.Transparent
        Me.btnPoll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPoll.ButtonAlpha = 0
        resources.ApplyResources(Me.btnPoll, "btnPoll")
        Me.btnPoll.CornerRadius = 7
        Me.btnPoll.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnPoll.DrawBGColor = False
        Me.btnPoll.DropDownContextMenuStrip = Nothing
        Me.btnPoll.ForeColor = System.Drawing.Color.White
        Me.btnPoll.Highlight = True
        Me.btnPoll.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.btnPoll.Image = Global.SyraTix.My.Resources.Resources.poll_small4
        Me.btnPoll.Name = "btnPoll"
        Me.btnPoll.Selected = False
        Me.btnPoll.ShowBorder = False
        Me.btnPoll.ShowFocus = False
        Me.btnPoll.Toggleable = False
        Me.btnPoll.UseDarkStyle = False
        Me.btnPoll.UseTPStyle = False
        '
        'mnuPoll
        '
        Me.mnuPoll.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStopPolling, Me.ToolStripSeparator12, Me.mnuCustomQuestion, Me.mnuMultipleResponse, Me.ToolStripSeparator15, Me.mnu2Answer, Me.mnu3Answer, Me.mnu4Answer, _
            Me.mnu5Answer, Me.mnu6Answer, Me.mnu7Answer, Me.mnu8Answer, Me.mnu9Answer, Me.mnu10Answer, Me.ToolStripSeparator13, Me.mnuShortAnswer, _
            Me.mnuNumericResp, Me.mnuEssay, Me.mnuGroupAssignment, Me.mnuTeamAssignment, Me.ToolStripSeparator6, Me.mnuAttendance})
        Me.mnuPoll.Name = "mnuPoll"
        resources.ApplyResources(Me.mnuPoll, "mnuPoll")
        '
        'mnuStopPolling
        '
        Me.mnuStopPolling.Name = "mnuStopPolling"
        resources.ApplyResources(Me.mnuStopPolling, "mnuStopPolling")
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        resources.ApplyResources(Me.ToolStripSeparator12, "ToolStripSeparator12")
        '
        'mnuCustomQuestion
        '
        Me.mnuCustomQuestion.Name = "mnuCustomQuestion"
        resources.ApplyResources(Me.mnuCustomQuestion, "mnuCustomQuestion")
        '
        'mnuMultipleResponse
        '
        Me.mnuMultipleResponse.Name = "mnuMultipleResponse"
        resources.ApplyResources(Me.mnuMultipleResponse, "mnuMultipleResponse")
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        resources.ApplyResources(Me.ToolStripSeparator15, "ToolStripSeparator15")
        '
        'mnu2Answer
        '
        Me.mnu2Answer.Name = "mnu2Answer"
        resources.ApplyResources(Me.mnu2Answer, "mnu2Answer")
        '
        'mnu3Answer
        '
        Me.mnu3Answer.Name = "mnu3Answer"
        resources.ApplyResources(Me.mnu3Answer, "mnu3Answer")
        '
        'mnu4Answer
        '
        Me.mnu4Answer.Name = "mnu4Answer"
        resources.ApplyResources(Me.mnu4Answer, "mnu4Answer")
        '
        'mnu5Answer
        '
        Me.mnu5Answer.Name = "mnu5Answer"
        resources.ApplyResources(Me.mnu5Answer, "mnu5Answer")
        '
        'mnu6Answer
        '
        Me.mnu6Answer.Name = "mnu6Answer"
        resources.ApplyResources(Me.mnu6Answer, "mnu6Answer")
        '
        'mnu7Answer
        '
        Me.mnu7Answer.Name = "mnu7Answer"
        resources.ApplyResources(Me.mnu7Answer, "mnu7Answer")
        '
        'mnu8Answer
        '
        Me.mnu8Answer.Name = "mnu8Answer"
        resources.ApplyResources(Me.mnu8Answer, "mnu8Answer")
        '
        'mnu9Answer
        '
        Me.mnu9Answer.Name = "mnu9Answer"
        resources.ApplyResources(Me.mnu9Answer, "mnu9Answer")
        '
        'mnu10Answer
        '
        Me.mnu10Answer.Name = "mnu10Answer"
        resources.ApplyResources(Me.mnu10Answer, "mnu10Answer")
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        resources.ApplyResources(Me.ToolStripSeparator13, "ToolStripSeparator13")
        '
        'mnuShortAnswer
        '
        Me.mnuShortAnswer.Name = "mnuShortAnswer"
        resources.ApplyResources(Me.mnuShortAnswer, "mnuShortAnswer")
        '
        'mnuNumericResp
        '
        Me.mnuNumericResp.Name = "mnuNumericResp"
        resources.ApplyResources(Me.mnuNumericResp, "mnuNumericResp")
        '
        'mnuEssay
        '
        Me.mnuEssay.Name = "mnuEssay"
        resources.ApplyResources(Me.mnuEssay, "mnuEssay")
        '
        'mnuGroupAssignment
        '
        Me.mnuGroupAssignment.Name = "mnuGroupAssignment"
        resources.ApplyResources(Me.mnuGroupAssignment, "mnuGroupAssignment")
        '
        'mnuTeamAssignment
        '
        Me.mnuTeamAssignment.Name = "mnuTeamAssignment"
        resources.ApplyResources(Me.mnuTeamAssignment, "mnuTeamAssignment")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'mnuAttendance
        '
        Me.mnuAttendance.Name = "mnuAttendance"
        resources.ApplyResources(Me.mnuAttendance, "mnuAttendance")
        '
        'gbButtons
        '
        resources.ApplyResources(Me.gbButtons, "gbButtons")
        Me.gbButtons.BackColor = System.Drawing.Color.Transparent
        Me.gbButtons.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbButtons.BorderThickness = 1
        Me.gbButtons.BoxColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.gbButtons.Controls.Add(Me.btnResponseDisplay)
        Me.gbButtons.Controls.Add(Me.btnCharts)
        Me.gbButtons.Controls.Add(Me.btnMessaging)
        Me.gbButtons.Controls.Add(Me.btnResponseGrid)
        Me.gbButtons.Controls.Add(Me.btnTimer)
        Me.gbButtons.Controls.Add(Me.btnConnInfo)
        Me.gbButtons.Controls.Add(Me.btnPresentation)
        Me.gbButtons.CornerRadius = 8
        Me.gbButtons.DrawGradientBox = False
        Me.gbButtons.ForeColor = System.Drawing.Color.Transparent
        Me.gbButtons.GradientColor1 = System.Drawing.Color.Empty
        Me.gbButtons.GradientColor2 = System.Drawing.Color.Empty
        Me.gbButtons.Name = "gbButtons"
        Me.gbButtons.TabStop = False
        Me.gbButtons.TextBackColor = System.Drawing.Color.White
        Me.gbButtons.TitleInBorder = False
        '
        'gbExpand
        '
        resources.ApplyResources(Me.gbExpand, "gbExpand")
        Me.gbExpand.BackColor = System.Drawing.Color.Transparent
        Me.gbExpand.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbExpand.BorderThickness = 1
        Me.gbExpand.BoxColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.gbExpand.Controls.Add(Me.btnExpand)
        Me.gbExpand.CornerRadius = 8
        Me.gbExpand.DrawGradientBox = False
        Me.gbExpand.ForeColor = System.Drawing.Color.Transparent
        Me.gbExpand.GradientColor1 = System.Drawing.Color.Empty
        Me.gbExpand.GradientColor2 = System.Drawing.Color.Empty
        Me.gbExpand.Name = "gbExpand"
        Me.gbExpand.TabStop = False
        Me.gbExpand.TextBackColor = System.Drawing.Color.White
        Me.gbExpand.TitleInBorder = False
        '
        'gbMenu
        '
        resources.ApplyResources(Me.gbMenu, "gbMenu")
        Me.gbMenu.BackColor = System.Drawing.Color.Transparent
        Me.gbMenu.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbMenu.BorderThickness = 1
        Me.gbMenu.BoxColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.gbMenu.Controls.Add(Me.btnMenu)
        Me.gbMenu.CornerRadius = 8
        Me.gbMenu.DrawGradientBox = False
        Me.gbMenu.ForeColor = System.Drawing.Color.Transparent
        Me.gbMenu.GradientColor1 = System.Drawing.Color.Empty
        Me.gbMenu.GradientColor2 = System.Drawing.Color.Empty
        Me.gbMenu.Name = "gbMenu"
        Me.gbMenu.TabStop = False
        Me.gbMenu.TextBackColor = System.Drawing.Color.White
        Me.gbMenu.TitleInBorder = False
        '
        'gbResponses
        '
        Me.gbResponses.BackColor = System.Drawing.Color.Transparent
        Me.gbResponses.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbResponses.BorderThickness = 1
        Me.gbResponses.BoxColor = System.Drawing.Color.Transparent
        Me.gbResponses.Controls.Add(Me.pnlSeatWarning)
        Me.gbResponses.Controls.Add(Me.lblResponsesCaption)
        Me.gbResponses.Controls.Add(Me.lblResponses)
        Me.gbResponses.CornerRadius = 12
        Me.gbResponses.DrawGradientBox = True
        resources.ApplyResources(Me.gbResponses, "gbResponses")
        Me.gbResponses.GradientColor1 = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.gbResponses.GradientColor2 = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.gbResponses.Name = "gbResponses"
        Me.gbResponses.TabStop = False
        Me.gbResponses.TextBackColor = System.Drawing.Color.White
        Me.gbResponses.TitleInBorder = False
        '
        'lblResponses
        '
        resources.ApplyResources(Me.lblResponses, "lblResponses")
        Me.lblResponses.BackColor = System.Drawing.Color.Transparent
        Me.lblResponses.ForeColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblResponses.Name = "lblResponses"
        '
        'lblResponseCount
        '
        resources.ApplyResources(Me.lblResponseCount, "lblResponseCount")
        Me.lblResponseCount.BackColor = System.Drawing.Color.Transparent
        Me.lblResponseCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblResponseCount.Name = "lblResponseCount"
        '
        'tmrSeatWarning
        '
        Me.tmrSeatWarning.Interval = 200
        '
        'tmrMarquee
        '
        Me.tmrMarquee.Enabled = True
        '
        'btnClose
        '
        Me.btnClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.AntiAlias = False
        Me.btnClose.AsHyperlink = False
        Me.btnClose.AutoAdjustImageColor = True
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClose.ButtonAlpha = 0
        Me.btnClose.CornerRadius = 7
        Me.btnClose.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnClose.DrawBGColor = False
        Me.btnClose.DropDownContextMenuStrip = Nothing
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Highlight = True
        Me.btnClose.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Selected = False
        Me.btnClose.ShowBorder = False
        Me.btnClose.ShowFocus = False
        Me.btnClose.Toggleable = False
        Me.btnClose.UseDarkStyle = False
        Me.btnClose.UseTPStyle = False
        '
        'btnMinimize
        '
        Me.btnMinimize.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnMinimize, "btnMinimize")
        Me.btnMinimize.AntiAlias = False
        Me.btnMinimize.AsHyperlink = False
        Me.btnMinimize.AutoAdjustImageColor = True
        Me.btnMinimize.BackColor = System.Drawing.Color.Transparent
        Me.btnMinimize.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnMinimize.ButtonAlpha = 0
        Me.btnMinimize.CornerRadius = 7
        Me.btnMinimize.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnMinimize.DrawBGColor = False
        Me.btnMinimize.DropDownContextMenuStrip = Nothing
        Me.btnMinimize.ForeColor = System.Drawing.Color.White
        Me.btnMinimize.Highlight = True
        Me.btnMinimize.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnMinimize.Image = CType(resources.GetObject("btnMinimize.Image"), System.Drawing.Image)
        Me.btnMinimize.Name = "btnMinimize"
        Me.btnMinimize.Selected = False
        Me.btnMinimize.ShowBorder = False
        Me.btnMinimize.ShowFocus = False
        Me.btnMinimize.Toggleable = False
        Me.btnMinimize.UseDarkStyle = False
        Me.btnMinimize.UseTPStyle = False
        '
        'frmMainAnyWhere
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnMinimize)
        Me.Controls.Add(Me.gbMenu)
        Me.Controls.Add(Me.gbExpand)
        Me.Controls.Add(Me.gbButtons)
        Me.Controls.Add(Me.pnlQuestionInfo)
        Me.Controls.Add(Me.gbPoll)
        Me.Controls.Add(Me.gbResponses)
        Me.Controls.Add(Me.lblResponseCount)
        Me.CornerRadius = 50
        Me.DrawDarkGradient = True
        Me.DrawGlossGradient = False
        Me.DrawPill = False
        Me.EnableGradient = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMainAnyWhere"
        Me.PillGradientOffset = -19
        Me.PillHeight = 45
        Me.PillInset = 25
        Me.TopMost = True
        Me.mnuStartPollingContainer.ResumeLayout(False)
        Me.mnuMain.ResumeLayout(False)
        Me.mnuQuestionList.ResumeLayout(False)
        Me.pnlQuestionInfo.ResumeLayout(False)
        Me.gbCloseQList.ResumeLayout(False)
        Me.gbPoll.ResumeLayout(False)
        Me.mnuPoll.ResumeLayout(False)
        Me.gbButtons.ResumeLayout(False)
        Me.gbExpand.ResumeLayout(False)
        Me.gbMenu.ResumeLayout(False)
        Me.gbResponses.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
