Partial Class frmMainSelfPaced
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainSelfPaced))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.mnuMain = New CYVIRO.TPMenuStrip(Me.components)
        Me.mnuSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContinuePriorSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuResetAnsKeySession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAnsKeySession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAsNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetTimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProgressMonitor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuIntegrations = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuResponseWare = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuChangeSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepTools2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserGuide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelfPacedHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTutorials = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlMain = New TorleVia.TPPanel()
        Me.gbPartList = New CYVIRO.TTGroupBox()
        Me.lblLoginsData = New System.Windows.Forms.Label()
        Me.lblLogins = New CYVIRO.TTLabel()
        Me.lblTestsReceivedData = New System.Windows.Forms.LinkLabel()
        Me.dgvParticipants = New System.Windows.Forms.DataGridView()
        Me.colParticipantID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDeviceID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFirstName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLastName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUserID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplete = New System.Windows.Forms.DataGridViewImageColumn()
        Me.gbLoadedTest = New CYVIRO.TTGroupBox()
        Me.tbTags = New System.Windows.Forms.TextBox()
        Me.lblTags = New CYVIRO.TTLabel()
        Me.lblQuestionList = New CYVIRO.TTLabel()
        Me.lblTestName = New CYVIRO.TTLabel()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblVersionsData = New CYVIRO.TTLabel()
        Me.lblQuestionsData = New CYVIRO.TTLabel()
        Me.lblVersions = New CYVIRO.TTLabel()
        Me.lblQuestions = New CYVIRO.TTLabel()
        Me.lblDescription = New CYVIRO.TTLabel()
        Me.lblConnectionInfo = New CYVIRO.TTLabel()
        Me.sepConnectionInfo = New TorleVia.TPTitleSeparator()
        Me.mnuClient = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuClearTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlCompact = New TorleVia.TPPanel()
        Me.pnlPolling = New TorleVia.TPPanel()
        Me.picPoll = New CYVIRO.TTButton()
        Me.pnlTimer = New TorleVia.TPPanel()
        Me.pnlInfo = New TorleVia.TPPanel()
        Me.gbCompactTime = New CYVIRO.TTGroupBox()
        Me.btnPauseTimerCompact = New CYVIRO.TTButton()
        Me.btnRemoveTimeCompact = New CYVIRO.TTButton()
        Me.btnAddTimeCompact = New CYVIRO.TTButton()
        Me.lblCompactTime = New System.Windows.Forms.Label()
        Me.picTimer = New System.Windows.Forms.PictureBox()
        Me.pnlToolbarLeft = New TorleVia.TPPanel()
        Me.btnLiveResults = New CYVIRO.TTButton()
        Me.btnPoll = New CYVIRO.TTButton()
        Me.btnSetTimer = New CYVIRO.TTButton()
        Me.pnlToolbarRight = New TorleVia.TPPanel()
        Me.btnMessages = New CYVIRO.TTButton()
        Me.pnlTime = New TorleVia.TPPanel()
        Me.TtGroupBox3 = New CYVIRO.TTGroupBox()
        Me.btnPauseTimer = New CYVIRO.TTButton()
        Me.btnRemoveTime = New CYVIRO.TTButton()
        Me.btnAddTime = New CYVIRO.TTButton()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.tipSPMainTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuMain.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.gbPartList.SuspendLayout()
        CType(Me.dgvParticipants, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbLoadedTest.SuspendLayout()
        Me.mnuClient.SuspendLayout()
        Me.pnlCompact.SuspendLayout()
        Me.pnlPolling.SuspendLayout()
        Me.pnlTimer.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.gbCompactTime.SuspendLayout()
        CType(Me.picTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlToolbarLeft.SuspendLayout()
        Me.pnlToolbarRight.SuspendLayout()
        Me.pnlTime.SuspendLayout()
        Me.TtGroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.mnuMain.ForeColor = System.Drawing.Color.White
        Me.mnuMain.GripMargin = New System.Windows.Forms.Padding(0)
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSession, Me.mnuTools, Me.mnuHelp})
        resources.ApplyResources(Me.mnuMain, "mnuMain")
        Me.mnuMain.Name = "mnuMain"
        '
        'mnuSession
        '
        Me.mnuSession.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContinuePriorSession, Me.mnuResetAnsKeySession, Me.mnuSaveAnsKeySession, Me.mnuSaveAsNew})
        Me.mnuSession.ForeColor = System.Drawing.Color.Black
        Me.mnuSession.Name = "mnuSession"
        resources.ApplyResources(Me.mnuSession, "mnuSession")
        '
        'mnuContinuePriorSession
        '
        Me.mnuContinuePriorSession.Name = "mnuContinuePriorSession"
        resources.ApplyResources(Me.mnuContinuePriorSession, "mnuContinuePriorSession")
        '
        'mnuResetAnsKeySession
        '
        Me.mnuResetAnsKeySession.Name = "mnuResetAnsKeySession"
        resources.ApplyResources(Me.mnuResetAnsKeySession, "mnuResetAnsKeySession")
        '
        'mnuSaveAnsKeySession
        '
        Me.mnuSaveAnsKeySession.Name = "mnuSaveAnsKeySession"
        resources.ApplyResources(Me.mnuSaveAnsKeySession, "mnuSaveAnsKeySession")
        '
        'mnuSaveAsNew
        '
        Me.mnuSaveAsNew.Name = "mnuSaveAsNew"
        resources.ApplyResources(Me.mnuSaveAsNew, "mnuSaveAsNew")
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetTimer, Me.mnuProgressMonitor, Me.mnuIntegrations, Me.mnuResponseWare, Me.ToolStripSeparator1, Me.mnuChangeSize, Me.sepTools2, Me.mnuSettings})
        Me.mnuTools.ForeColor = System.Drawing.Color.Black
        Me.mnuTools.Name = "mnuTools"
        resources.ApplyResources(Me.mnuTools, "mnuTools")
        '
        'mnuSetTimer
        '
        Me.mnuSetTimer.Name = "mnuSetTimer"
        resources.ApplyResources(Me.mnuSetTimer, "mnuSetTimer")
        '
        'mnuProgressMonitor
        '
        Me.mnuProgressMonitor.Name = "mnuProgressMonitor"
        resources.ApplyResources(Me.mnuProgressMonitor, "mnuProgressMonitor")
        '
        'mnuIntegrations
        '
        Me.mnuIntegrations.Name = "mnuIntegrations"
        resources.ApplyResources(Me.mnuIntegrations, "mnuIntegrations")
        '
        'mnuResponseWare
        '
        Me.mnuResponseWare.Name = "mnuResponseWare"
        resources.ApplyResources(Me.mnuResponseWare, "mnuResponseWare")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'mnuChangeSize
        '
        Me.mnuChangeSize.Name = "mnuChangeSize"
        resources.ApplyResources(Me.mnuChangeSize, "mnuChangeSize")
        '
        'sepTools2
        '
        Me.sepTools2.Name = "sepTools2"
        resources.ApplyResources(Me.sepTools2, "sepTools2")
        '
        'mnuSettings
        '
        Me.mnuSettings.Name = "mnuSettings"
        resources.ApplyResources(Me.mnuSettings, "mnuSettings")
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUserGuide, Me.mnuSelfPacedHelp, Me.mnuTutorials})
        Me.mnuHelp.ForeColor = System.Drawing.Color.Black
        Me.mnuHelp.Name = "mnuHelp"
        resources.ApplyResources(Me.mnuHelp, "mnuHelp")
        '
        'mnuUserGuide
        '
        Me.mnuUserGuide.Name = "mnuUserGuide"
        resources.ApplyResources(Me.mnuUserGuide, "mnuUserGuide")
        '
        'mnuSelfPacedHelp
        '
        Me.mnuSelfPacedHelp.Name = "mnuSelfPacedHelp"
        resources.ApplyResources(Me.mnuSelfPacedHelp, "mnuSelfPacedHelp")
        '
        'mnuTutorials
        '
        Me.mnuTutorials.Name = "mnuTutorials"
        resources.ApplyResources(Me.mnuTutorials, "mnuTutorials")
        '
        'pnlMain
        '
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.gbPartList)
        Me.pnlMain.Controls.Add(Me.gbLoadedTest)
        Me.pnlMain.Controls.Add(Me.lblConnectionInfo)
        Me.pnlMain.Controls.Add(Me.sepConnectionInfo)
        Me.pnlMain.CornerRadius = 30
        Me.pnlMain.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.pnlMain.DrawGlossGradient = False
        Me.pnlMain.DrawPill = False
        Me.pnlMain.FillArea = False
        Me.pnlMain.FillSolidPill = True
        Me.pnlMain.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.PillFillColor = System.Drawing.Color.WhiteSmoke
        Me.pnlMain.PillHeight = 290
        Me.pnlMain.PillInset_Top = 0
        Me.pnlMain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlMain.UseManualColorBounds = True
        '
        'gbPartList
        '
        resources.ApplyResources(Me.gbPartList, "gbPartList")
        Me.gbPartList.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.gbPartList.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbPartList.BorderThickness = 2
        Me.gbPartList.BoxColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.gbPartList.Controls.Add(Me.lblLoginsData)
        Me.gbPartList.Controls.Add(Me.lblLogins)
        Me.gbPartList.Controls.Add(Me.lblTestsReceivedData)
        Me.gbPartList.Controls.Add(Me.dgvParticipants)
        Me.gbPartList.CornerRadius = 12
        Me.gbPartList.DrawGradientBox = False
        Me.gbPartList.ForeColor = System.Drawing.Color.Black
        Me.gbPartList.GradientColor1 = System.Drawing.Color.Empty
        Me.gbPartList.GradientColor2 = System.Drawing.Color.Empty
        Me.gbPartList.Name = "gbPartList"
        Me.gbPartList.TabStop = False
        Me.gbPartList.TextBackColor = System.Drawing.Color.White
        Me.gbPartList.TitleInBorder = False
        '
        'lblLoginsData
        '
        resources.ApplyResources(Me.lblLoginsData, "lblLoginsData")
        Me.lblLoginsData.BackColor = System.Drawing.Color.Transparent
        Me.lblLoginsData.Name = "lblLoginsData"
        '
        'lblLogins
        '
        resources.ApplyResources(Me.lblLogins, "lblLogins")
        Me.lblLogins.BackColor = System.Drawing.Color.Transparent
        Me.lblLogins.ForeColor = System.Drawing.Color.Black
        Me.lblLogins.Name = "lblLogins"
        '
        'lblTestsReceivedData
        '
        Me.lblTestsReceivedData.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblTestsReceivedData, "lblTestsReceivedData")
        Me.lblTestsReceivedData.BackColor = System.Drawing.Color.Transparent
        Me.lblTestsReceivedData.ForeColor = System.Drawing.Color.Black
        Me.lblTestsReceivedData.LinkColor = System.Drawing.Color.Black
        Me.lblTestsReceivedData.Name = "lblTestsReceivedData"
        Me.lblTestsReceivedData.TabStop = True
        Me.lblTestsReceivedData.VisitedLinkColor = System.Drawing.Color.Black
        '
        'dgvParticipants
        '
        Me.dgvParticipants.AllowUserToAddRows = False
        Me.dgvParticipants.AllowUserToDeleteRows = False
        Me.dgvParticipants.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvParticipants, "dgvParticipants")
        Me.dgvParticipants.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvParticipants.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.dgvParticipants.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParticipants.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colParticipantID, Me.colDeviceID, Me.colFirstName, Me.colLastName, Me.colUserID, Me.colComplete})
        Me.dgvParticipants.MultiSelect = False
        Me.dgvParticipants.Name = "dgvParticipants"
        Me.dgvParticipants.ReadOnly = True
        Me.dgvParticipants.RowHeadersVisible = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvParticipants.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvParticipants.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'colParticipantID
        '
        Me.colParticipantID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colParticipantID.DataPropertyName = "ParticipantID"
        Me.colParticipantID.FillWeight = 5.0!
        resources.ApplyResources(Me.colParticipantID, "colParticipantID")
        Me.colParticipantID.Name = "colParticipantID"
        Me.colParticipantID.ReadOnly = True
        '
        'colDeviceID
        '
        Me.colDeviceID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDeviceID.DataPropertyName = "DeviceID"
        Me.colDeviceID.FillWeight = 80.0!
        resources.ApplyResources(Me.colDeviceID, "colDeviceID")
        Me.colDeviceID.Name = "colDeviceID"
        Me.colDeviceID.ReadOnly = True
        '
        'colFirstName
        '
        Me.colFirstName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFirstName.DataPropertyName = "FirstName"
        Me.colFirstName.FillWeight = 85.0!
        resources.ApplyResources(Me.colFirstName, "colFirstName")
        Me.colFirstName.Name = "colFirstName"
        Me.colFirstName.ReadOnly = True
        '
        'colLastName
        '
        Me.colLastName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colLastName.DataPropertyName = "LastName"
        Me.colLastName.FillWeight = 85.0!
        resources.ApplyResources(Me.colLastName, "colLastName")
        Me.colLastName.Name = "colLastName"
        Me.colLastName.ReadOnly = True
        '
        'colUserID
        '
        Me.colUserID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colUserID.DataPropertyName = "UserID"
        Me.colUserID.FillWeight = 69.0!
        resources.ApplyResources(Me.colUserID, "colUserID")
        Me.colUserID.Name = "colUserID"
        Me.colUserID.ReadOnly = True
        '
        'colComplete
        '
        Me.colComplete.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComplete.DataPropertyName = "Status"
        Me.colComplete.FillWeight = 57.0!
        resources.ApplyResources(Me.colComplete, "colComplete")
        Me.colComplete.Name = "colComplete"
        Me.colComplete.ReadOnly = True
        Me.colComplete.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colComplete.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'gbLoadedTest
        '
        resources.ApplyResources(Me.gbLoadedTest, "gbLoadedTest")
        Me.gbLoadedTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.gbLoadedTest.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbLoadedTest.BorderThickness = 2
        Me.gbLoadedTest.BoxColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.gbLoadedTest.Controls.Add(Me.tbTags)
        Me.gbLoadedTest.Controls.Add(Me.lblTags)
        Me.gbLoadedTest.Controls.Add(Me.lblQuestionList)
        Me.gbLoadedTest.Controls.Add(Me.lblTestName)
        Me.gbLoadedTest.Controls.Add(Me.txtDescription)
        Me.gbLoadedTest.Controls.Add(Me.lblVersionsData)
        Me.gbLoadedTest.Controls.Add(Me.lblQuestionsData)
        Me.gbLoadedTest.Controls.Add(Me.lblVersions)
        Me.gbLoadedTest.Controls.Add(Me.lblQuestions)
        Me.gbLoadedTest.Controls.Add(Me.lblDescription)
        Me.gbLoadedTest.CornerRadius = 12
        Me.gbLoadedTest.DrawGradientBox = False
        Me.gbLoadedTest.GradientColor1 = System.Drawing.Color.Empty
        Me.gbLoadedTest.GradientColor2 = System.Drawing.Color.Empty
        Me.gbLoadedTest.Name = "gbLoadedTest"
        Me.gbLoadedTest.TabStop = False
        Me.gbLoadedTest.TextBackColor = System.Drawing.Color.White
        Me.gbLoadedTest.TitleInBorder = False
        '
        'tbTags
        '
        resources.ApplyResources(Me.tbTags, "tbTags")
        Me.tbTags.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbTags.Name = "tbTags"
        Me.tbTags.ReadOnly = True
        '
        'lblTags
        '
        Me.lblTags.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblTags, "lblTags")
        Me.lblTags.ForeColor = System.Drawing.Color.Black
        Me.lblTags.Name = "lblTags"
        '
        'lblQuestionList
        '
        Me.lblQuestionList.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblQuestionList, "lblQuestionList")
        Me.lblQuestionList.ForeColor = System.Drawing.Color.Black
        Me.lblQuestionList.Name = "lblQuestionList"
        '
        'lblTestName
        '
        Me.lblTestName.AutoEllipsis = True
        Me.lblTestName.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblTestName, "lblTestName")
        Me.lblTestName.ForeColor = System.Drawing.Color.Black
        Me.lblTestName.Name = "lblTestName"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = True
        '
        'lblVersionsData
        '
        Me.lblVersionsData.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblVersionsData, "lblVersionsData")
        Me.lblVersionsData.ForeColor = System.Drawing.Color.Black
        Me.lblVersionsData.Name = "lblVersionsData"
        '
        'lblQuestionsData
        '
        Me.lblQuestionsData.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblQuestionsData, "lblQuestionsData")
        Me.lblQuestionsData.ForeColor = System.Drawing.Color.Black
        Me.lblQuestionsData.Name = "lblQuestionsData"
        '
        'lblVersions
        '
        Me.lblVersions.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblVersions, "lblVersions")
        Me.lblVersions.ForeColor = System.Drawing.Color.Black
        Me.lblVersions.Name = "lblVersions"
        '
        'lblQuestions
        '
        Me.lblQuestions.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblQuestions, "lblQuestions")
        Me.lblQuestions.ForeColor = System.Drawing.Color.Black
        Me.lblQuestions.Name = "lblQuestions"
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.ForeColor = System.Drawing.Color.Black
        Me.lblDescription.Name = "lblDescription"
        '
        'lblConnectionInfo
        '
        resources.ApplyResources(Me.lblConnectionInfo, "lblConnectionInfo")
        Me.lblConnectionInfo.AutoEllipsis = True
        Me.lblConnectionInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblConnectionInfo.ForeColor = System.Drawing.Color.Black
        Me.lblConnectionInfo.Name = "lblConnectionInfo"
        '
        'sepConnectionInfo
        '
        resources.ApplyResources(Me.sepConnectionInfo, "sepConnectionInfo")
        Me.sepConnectionInfo.BackColor = System.Drawing.Color.Transparent
        Me.sepConnectionInfo.ForeColor = System.Drawing.Color.Black
        Me.sepConnectionInfo.LineThickness = 1.0R
        Me.sepConnectionInfo.Name = "sepConnectionInfo"
        '
        'mnuClient
        '
        Me.mnuClient.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClearTest})
        Me.mnuClient.Name = "mnuClient"
        resources.ApplyResources(Me.mnuClient, "mnuClient")
        '
        'mnuClearTest
        '
        Me.mnuClearTest.Name = "mnuClearTest"
        resources.ApplyResources(Me.mnuClearTest, "mnuClearTest")
        '
        'pnlCompact
        '
        Me.pnlCompact.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.pnlCompact.Controls.Add(Me.pnlPolling)
        Me.pnlCompact.Controls.Add(Me.pnlTimer)
        Me.pnlCompact.DarkGradientColor = System.Drawing.Color.White
        Me.pnlCompact.DrawPill = False
        Me.pnlCompact.FillArea = False
        Me.pnlCompact.LightGradientColor = System.Drawing.Color.White
        resources.ApplyResources(Me.pnlCompact, "pnlCompact")
        Me.pnlCompact.Name = "pnlCompact"
        Me.pnlCompact.PillFillColor = System.Drawing.Color.White
        Me.pnlCompact.PillHeight = 8
        Me.pnlCompact.PillInset_Top = 0
        Me.pnlCompact.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlPolling
        '
        Me.pnlPolling.BackColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.pnlPolling.Controls.Add(Me.picPoll)
        Me.pnlPolling.CornerRadius = 100
        Me.pnlPolling.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer))
        resources.ApplyResources(Me.pnlPolling, "pnlPolling")
        Me.pnlPolling.DrawGlossGradient = False
        Me.pnlPolling.DrawPill = False
        Me.pnlPolling.FillArea = False
        Me.pnlPolling.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.pnlPolling.Name = "pnlPolling"
        Me.pnlPolling.PillFillColor = System.Drawing.Color.White
        Me.pnlPolling.PillHeight = 70
        Me.pnlPolling.PillInset_Top = 0
        Me.pnlPolling.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlPolling.UseManualColorBounds = True
        '
        'picPoll
        '
        Me.picPoll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.picPoll, "picPoll")
        Me.picPoll.AntiAlias = False
        Me.picPoll.AsHyperlink = False
        Me.picPoll.AutoAdjustImageColor = True
        Me.picPoll.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.picPoll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.picPoll.ButtonAlpha = 255
        Me.picPoll.CornerRadius = 7
        Me.picPoll.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.picPoll.DrawBGColor = False
        Me.picPoll.DropDownContextMenuStrip = Nothing
        Me.picPoll.ForeColor = System.Drawing.Color.Black
        Me.picPoll.Highlight = True
        Me.picPoll.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.picPoll.Image = My.Resources.Resources.acceptLogins_32
        Me.picPoll.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.picPoll.Name = "picPoll"
        Me.picPoll.Selected = False
        Me.picPoll.ShowBorder = False
        Me.picPoll.ShowFocus = True
        Me.picPoll.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.picPoll.Toggleable = False
        Me.picPoll.UseDarkStyle = False
        Me.picPoll.UseTPStyle = True
        '
        'pnlTimer
        '
        resources.ApplyResources(Me.pnlTimer, "pnlTimer")
        Me.pnlTimer.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.pnlTimer.Controls.Add(Me.pnlInfo)
        Me.pnlTimer.Controls.Add(Me.picTimer)
        Me.pnlTimer.CornerRadius = 100
        Me.pnlTimer.DarkGradientColor = System.Drawing.Color.White
        Me.pnlTimer.DrawDarkGradient = True
        Me.pnlTimer.DrawGlossGradient = False
        Me.pnlTimer.DrawPill = False
        Me.pnlTimer.FillArea = False
        Me.pnlTimer.InvertDrawGradientFill = True
        Me.pnlTimer.LightGradientColor = System.Drawing.Color.White
        Me.pnlTimer.Name = "pnlTimer"
        Me.pnlTimer.PillFillColor = System.Drawing.Color.White
        Me.pnlTimer.PillHeight = 70
        Me.pnlTimer.PillInset_Top = 0
        Me.pnlTimer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlInfo
        '
        resources.ApplyResources(Me.pnlInfo, "pnlInfo")
        Me.pnlInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.pnlInfo.Controls.Add(Me.gbCompactTime)
        Me.pnlInfo.CornerRadius = 12
        Me.pnlInfo.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.pnlInfo.DrawGlossGradient = False
        Me.pnlInfo.DrawPill = False
        Me.pnlInfo.FillArea = False
        Me.pnlInfo.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.PillFillColor = System.Drawing.Color.White
        Me.pnlInfo.PillHeight = 78
        Me.pnlInfo.PillInset_Top = 0
        Me.pnlInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlInfo.UseManualColorBounds = True
        '
        'gbCompactTime
        '
        resources.ApplyResources(Me.gbCompactTime, "gbCompactTime")
        Me.gbCompactTime.BackColor = System.Drawing.Color.Transparent
        Me.gbCompactTime.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbCompactTime.BorderThickness = 2
        Me.gbCompactTime.BoxColor = System.Drawing.Color.Transparent
        Me.gbCompactTime.Controls.Add(Me.btnPauseTimerCompact)
        Me.gbCompactTime.Controls.Add(Me.btnRemoveTimeCompact)
        Me.gbCompactTime.Controls.Add(Me.btnAddTimeCompact)
        Me.gbCompactTime.Controls.Add(Me.lblCompactTime)
        Me.gbCompactTime.CornerRadius = 12
        Me.gbCompactTime.DrawGradientBox = True
        Me.gbCompactTime.GradientColor1 = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.gbCompactTime.GradientColor2 = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.gbCompactTime.Name = "gbCompactTime"
        Me.gbCompactTime.TabStop = False
        Me.gbCompactTime.TextBackColor = System.Drawing.Color.White
        Me.gbCompactTime.TitleInBorder = False
        '
        'btnPauseTimerCompact
        '
        Me.btnPauseTimerCompact.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnPauseTimerCompact, "btnPauseTimerCompact")
        Me.btnPauseTimerCompact.AntiAlias = False
        Me.btnPauseTimerCompact.AsHyperlink = False
        Me.btnPauseTimerCompact.AutoAdjustImageColor = True
        Me.btnPauseTimerCompact.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnPauseTimerCompact.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPauseTimerCompact.ButtonAlpha = 255
        Me.btnPauseTimerCompact.CornerRadius = 7
        Me.btnPauseTimerCompact.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnPauseTimerCompact.DrawBGColor = False
        Me.btnPauseTimerCompact.DropDownContextMenuStrip = Nothing
        Me.btnPauseTimerCompact.Highlight = True
        Me.btnPauseTimerCompact.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnPauseTimerCompact.Image = My.Resources.Resources.PauseTimer2
        Me.btnPauseTimerCompact.Name = "btnPauseTimerCompact"
        Me.btnPauseTimerCompact.Selected = False
        Me.btnPauseTimerCompact.ShowFocus = True
        Me.btnPauseTimerCompact.Toggleable = False
        Me.btnPauseTimerCompact.UseDarkStyle = False
        Me.btnPauseTimerCompact.UseTPStyle = True
        '
        'btnRemoveTimeCompact
        '
        Me.btnRemoveTimeCompact.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnRemoveTimeCompact, "btnRemoveTimeCompact")
        Me.btnRemoveTimeCompact.AntiAlias = False
        Me.btnRemoveTimeCompact.AsHyperlink = False
        Me.btnRemoveTimeCompact.AutoAdjustImageColor = True
        Me.btnRemoveTimeCompact.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnRemoveTimeCompact.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnRemoveTimeCompact.ButtonAlpha = 255
        Me.btnRemoveTimeCompact.CornerRadius = 7
        Me.btnRemoveTimeCompact.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnRemoveTimeCompact.DrawBGColor = False
        Me.btnRemoveTimeCompact.DropDownContextMenuStrip = Nothing
        Me.btnRemoveTimeCompact.Highlight = True
        Me.btnRemoveTimeCompact.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnRemoveTimeCompact.Image = My.Resources.Resources.RemoveTime
        Me.btnRemoveTimeCompact.Name = "btnRemoveTimeCompact"
        Me.btnRemoveTimeCompact.Selected = False
        Me.btnRemoveTimeCompact.ShowFocus = True
        Me.btnRemoveTimeCompact.Toggleable = False
        Me.btnRemoveTimeCompact.UseDarkStyle = False
        Me.btnRemoveTimeCompact.UseTPStyle = True
        '
        'btnAddTimeCompact
        '
        Me.btnAddTimeCompact.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnAddTimeCompact, "btnAddTimeCompact")
        Me.btnAddTimeCompact.AntiAlias = False
        Me.btnAddTimeCompact.AsHyperlink = False
        Me.btnAddTimeCompact.AutoAdjustImageColor = True
        Me.btnAddTimeCompact.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAddTimeCompact.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAddTimeCompact.ButtonAlpha = 255
        Me.btnAddTimeCompact.CornerRadius = 7
        Me.btnAddTimeCompact.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnAddTimeCompact.DrawBGColor = False
        Me.btnAddTimeCompact.DropDownContextMenuStrip = Nothing
        Me.btnAddTimeCompact.Highlight = True
        Me.btnAddTimeCompact.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAddTimeCompact.Image = My.Resources.Resources.AddTime
        Me.btnAddTimeCompact.Name = "btnAddTimeCompact"
        Me.btnAddTimeCompact.Selected = False
        Me.btnAddTimeCompact.ShowFocus = True
        Me.btnAddTimeCompact.Toggleable = False
        Me.btnAddTimeCompact.UseDarkStyle = False
        Me.btnAddTimeCompact.UseTPStyle = True
        '
        'lblCompactTime
        '
        resources.ApplyResources(Me.lblCompactTime, "lblCompactTime")
        Me.lblCompactTime.ForeColor = System.Drawing.Color.Black
        Me.lblCompactTime.Name = "lblCompactTime"
        '
        'picTimer
        '
        resources.ApplyResources(Me.picTimer, "picTimer")
        Me.picTimer.BackColor = System.Drawing.Color.Transparent
        Me.picTimer.Image = My.Resources.Resources.timer_64
        Me.picTimer.Name = "picTimer"
        Me.picTimer.TabStop = False
        '
        'pnlToolbarLeft
        '
        Me.pnlToolbarLeft.BackColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.pnlToolbarLeft.Controls.Add(Me.btnLiveResults)
        Me.pnlToolbarLeft.Controls.Add(Me.btnPoll)
        Me.pnlToolbarLeft.Controls.Add(Me.btnSetTimer)
        Me.pnlToolbarLeft.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.pnlToolbarLeft.DrawGlossGradient = False
        Me.pnlToolbarLeft.DrawPill = False
        Me.pnlToolbarLeft.FillArea = False
        Me.pnlToolbarLeft.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        resources.ApplyResources(Me.pnlToolbarLeft, "pnlToolbarLeft")
        Me.pnlToolbarLeft.Name = "pnlToolbarLeft"
        Me.pnlToolbarLeft.PillFillColor = System.Drawing.Color.White
        Me.pnlToolbarLeft.PillHeight = 8
        Me.pnlToolbarLeft.PillInset_Top = 0
        Me.pnlToolbarLeft.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlToolbarLeft.UseManualColorBounds = True
        '
        'btnLiveResults
        '
        Me.btnLiveResults.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnLiveResults, "btnLiveResults")
        Me.btnLiveResults.AntiAlias = False
        Me.btnLiveResults.AsHyperlink = False
        Me.btnLiveResults.AutoAdjustImageColor = True
        Me.btnLiveResults.BackColor = System.Drawing.Color.Transparent
        Me.btnLiveResults.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnLiveResults.ButtonAlpha = 0
        Me.btnLiveResults.CornerRadius = 7
        Me.btnLiveResults.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnLiveResults.DrawBGColor = False
        Me.btnLiveResults.DropDownContextMenuStrip = Nothing
        Me.btnLiveResults.ForeColor = System.Drawing.Color.Black
        Me.btnLiveResults.Highlight = True
        Me.btnLiveResults.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnLiveResults.Image = My.Resources.Resources.sessions_321
        Me.btnLiveResults.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnLiveResults.Name = "btnLiveResults"
        Me.btnLiveResults.Selected = False
        Me.btnLiveResults.ShowBorder = False
        Me.btnLiveResults.ShowFocus = False
        Me.btnLiveResults.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnLiveResults.Toggleable = False
        Me.btnLiveResults.UseDarkStyle = False
        Me.btnLiveResults.UseTPStyle = False
        '
        'btnPoll
        '
        Me.btnPoll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnPoll, "btnPoll")
        Me.btnPoll.AntiAlias = False
        Me.btnPoll.AsHyperlink = False
        Me.btnPoll.AutoAdjustImageColor = True
        Me.btnPoll.BackColor = System.Drawing.Color.Transparent
        Me.btnPoll.BorderColor = System.Drawing.Color.Empty
        Me.btnPoll.ButtonAlpha = 0
        Me.btnPoll.CornerRadius = 7
        Me.btnPoll.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnPoll.DrawBGColor = False
        Me.btnPoll.DropDownContextMenuStrip = Nothing
        Me.btnPoll.ForeColor = System.Drawing.Color.Black
        Me.btnPoll.Highlight = True
        Me.btnPoll.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnPoll.Image = My.Resources.Resources.acceptLogins_32
        Me.btnPoll.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPoll.Name = "btnPoll"
        Me.btnPoll.Selected = False
        Me.btnPoll.ShowBorder = False
        Me.btnPoll.ShowFocus = False
        Me.btnPoll.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnPoll.Toggleable = False
        Me.btnPoll.UseDarkStyle = False
        Me.btnPoll.UseTPStyle = False
        '
        'btnSetTimer
        '
        Me.btnSetTimer.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnSetTimer, "btnSetTimer")
        Me.btnSetTimer.AntiAlias = False
        Me.btnSetTimer.AsHyperlink = False
        Me.btnSetTimer.AutoAdjustImageColor = True
        Me.btnSetTimer.BackColor = System.Drawing.Color.Transparent
        Me.btnSetTimer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSetTimer.ButtonAlpha = 0
        Me.btnSetTimer.CornerRadius = 7
        Me.btnSetTimer.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnSetTimer.DrawBGColor = False
        Me.btnSetTimer.DropDownContextMenuStrip = Nothing
        Me.btnSetTimer.ForeColor = System.Drawing.Color.Black
        Me.btnSetTimer.Highlight = True
        Me.btnSetTimer.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSetTimer.Image = My.Resources.Resources.timer_32
        Me.btnSetTimer.Name = "btnSetTimer"
        Me.btnSetTimer.Selected = False
        Me.btnSetTimer.ShowBorder = False
        Me.btnSetTimer.ShowFocus = True
        Me.btnSetTimer.Toggleable = False
        Me.btnSetTimer.UseDarkStyle = False
        Me.btnSetTimer.UseTPStyle = True
        '
        'pnlToolbarRight
        '
        resources.ApplyResources(Me.pnlToolbarRight, "pnlToolbarRight")
        Me.pnlToolbarRight.BackColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.pnlToolbarRight.Controls.Add(Me.btnMessages)
        Me.pnlToolbarRight.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.pnlToolbarRight.DrawGlossGradient = False
        Me.pnlToolbarRight.DrawPill = False
        Me.pnlToolbarRight.FillArea = False
        Me.pnlToolbarRight.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.pnlToolbarRight.Name = "pnlToolbarRight"
        Me.pnlToolbarRight.PillFillColor = System.Drawing.Color.White
        Me.pnlToolbarRight.PillHeight = 8
        Me.pnlToolbarRight.PillInset_Top = 0
        Me.pnlToolbarRight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlToolbarRight.UseManualColorBounds = True
        '
        'btnMessages
        '
        Me.btnMessages.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnMessages, "btnMessages")
        Me.btnMessages.AntiAlias = False
        Me.btnMessages.AsHyperlink = False
        Me.btnMessages.AutoAdjustImageColor = True
        Me.btnMessages.BackColor = System.Drawing.Color.Transparent
        Me.btnMessages.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnMessages.ButtonAlpha = 0
        Me.btnMessages.CornerRadius = 7
        Me.btnMessages.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnMessages.DrawBGColor = False
        Me.btnMessages.DropDownContextMenuStrip = Nothing
        Me.btnMessages.ForeColor = System.Drawing.Color.Black
        Me.btnMessages.Highlight = True
        Me.btnMessages.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnMessages.Image = My.Resources.Resources.noAvailableMessages_32
        Me.btnMessages.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnMessages.Name = "btnMessages"
        Me.btnMessages.Selected = False
        Me.btnMessages.ShowBorder = False
        Me.btnMessages.ShowFocus = False
        Me.btnMessages.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnMessages.Toggleable = False
        Me.btnMessages.UseDarkStyle = False
        Me.btnMessages.UseTPStyle = False
        '
        'pnlTime
        '
        resources.ApplyResources(Me.pnlTime, "pnlTime")
        Me.pnlTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.pnlTime.Controls.Add(Me.TtGroupBox3)
        Me.pnlTime.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.pnlTime.DrawGlossGradient = False
        Me.pnlTime.DrawPill = False
        Me.pnlTime.FillArea = False
        Me.pnlTime.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.pnlTime.Name = "pnlTime"
        Me.pnlTime.PillFillColor = System.Drawing.Color.White
        Me.pnlTime.PillHeight = 59
        Me.pnlTime.PillInset = 5
        Me.pnlTime.PillInset_Top = 0
        Me.pnlTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlTime.UseManualColorBounds = True
        '
        'TtGroupBox3
        '
        resources.ApplyResources(Me.TtGroupBox3, "TtGroupBox3")
        Me.TtGroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.TtGroupBox3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.TtGroupBox3.BorderThickness = 2
        Me.TtGroupBox3.BoxColor = System.Drawing.Color.Transparent
        Me.TtGroupBox3.Controls.Add(Me.btnPauseTimer)
        Me.TtGroupBox3.Controls.Add(Me.btnRemoveTime)
        Me.TtGroupBox3.Controls.Add(Me.btnAddTime)
        Me.TtGroupBox3.Controls.Add(Me.lblTime)
        Me.TtGroupBox3.CornerRadius = 12
        Me.TtGroupBox3.DrawGradientBox = True
        Me.TtGroupBox3.GradientColor1 = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.TtGroupBox3.GradientColor2 = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.TtGroupBox3.Name = "TtGroupBox3"
        Me.TtGroupBox3.TabStop = False
        Me.TtGroupBox3.TextBackColor = System.Drawing.Color.White
        Me.TtGroupBox3.TitleInBorder = False
        '
        'btnPauseTimer
        '
        Me.btnPauseTimer.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnPauseTimer, "btnPauseTimer")
        Me.btnPauseTimer.AntiAlias = False
        Me.btnPauseTimer.AsHyperlink = False
        Me.btnPauseTimer.AutoAdjustImageColor = True
        Me.btnPauseTimer.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnPauseTimer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPauseTimer.ButtonAlpha = 255
        Me.btnPauseTimer.CornerRadius = 7
        Me.btnPauseTimer.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnPauseTimer.DrawBGColor = False
        Me.btnPauseTimer.DropDownContextMenuStrip = Nothing
        Me.btnPauseTimer.Highlight = True
        Me.btnPauseTimer.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnPauseTimer.Image = My.Resources.Resources.PauseTimer2
        Me.btnPauseTimer.Name = "btnPauseTimer"
        Me.btnPauseTimer.Selected = False
        Me.btnPauseTimer.ShowFocus = True
        Me.btnPauseTimer.Toggleable = False
        Me.btnPauseTimer.UseDarkStyle = False
        Me.btnPauseTimer.UseTPStyle = True
        '
        'btnRemoveTime
        '
        Me.btnRemoveTime.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnRemoveTime, "btnRemoveTime")
        Me.btnRemoveTime.AntiAlias = False
        Me.btnRemoveTime.AsHyperlink = False
        Me.btnRemoveTime.AutoAdjustImageColor = True
        Me.btnRemoveTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnRemoveTime.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnRemoveTime.ButtonAlpha = 255
        Me.btnRemoveTime.CornerRadius = 7
        Me.btnRemoveTime.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnRemoveTime.DrawBGColor = False
        Me.btnRemoveTime.DropDownContextMenuStrip = Nothing
        Me.btnRemoveTime.Highlight = True
        Me.btnRemoveTime.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnRemoveTime.Image = My.Resources.Resources.RemoveTime
        Me.btnRemoveTime.Name = "btnRemoveTime"
        Me.btnRemoveTime.Selected = False
        Me.btnRemoveTime.ShowFocus = True
        Me.btnRemoveTime.Toggleable = False
        Me.btnRemoveTime.UseDarkStyle = False
        Me.btnRemoveTime.UseTPStyle = True
        '
        'btnAddTime
        '
        Me.btnAddTime.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnAddTime, "btnAddTime")
        Me.btnAddTime.AntiAlias = False
        Me.btnAddTime.AsHyperlink = False
        Me.btnAddTime.AutoAdjustImageColor = True
        Me.btnAddTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAddTime.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAddTime.ButtonAlpha = 255
        Me.btnAddTime.CornerRadius = 7
        Me.btnAddTime.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnAddTime.DrawBGColor = False
        Me.btnAddTime.DropDownContextMenuStrip = Nothing
        Me.btnAddTime.Highlight = True
        Me.btnAddTime.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAddTime.Image = My.Resources.Resources.AddTime
        Me.btnAddTime.Name = "btnAddTime"
        Me.btnAddTime.Selected = False
        Me.btnAddTime.ShowFocus = True
        Me.btnAddTime.Toggleable = False
        Me.btnAddTime.UseDarkStyle = False
        Me.btnAddTime.UseTPStyle = True
        '
        'lblTime
        '
        resources.ApplyResources(Me.lblTime, "lblTime")
        Me.lblTime.ForeColor = System.Drawing.Color.Black
        Me.lblTime.Name = "lblTime"
        '
        'frmMainSelfPaced
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.Controls.Add(Me.pnlCompact)
        Me.Controls.Add(Me.pnlToolbarLeft)
        Me.Controls.Add(Me.pnlTime)
        Me.Controls.Add(Me.pnlToolbarRight)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.mnuMain)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmMainSelfPaced"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        Me.gbPartList.ResumeLayout(False)
        CType(Me.dgvParticipants, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbLoadedTest.ResumeLayout(False)
        Me.gbLoadedTest.PerformLayout()
        Me.mnuClient.ResumeLayout(False)
        Me.pnlCompact.ResumeLayout(False)
        Me.pnlPolling.ResumeLayout(False)
        Me.pnlTimer.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.gbCompactTime.ResumeLayout(False)
        CType(Me.picTimer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlToolbarLeft.ResumeLayout(False)
        Me.pnlToolbarRight.ResumeLayout(False)
        Me.pnlTime.ResumeLayout(False)
        Me.TtGroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
