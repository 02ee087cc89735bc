Partial Class frmLMS
	Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLMS))
		Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.txtServerName = New System.Windows.Forms.TextBox()
		Me.txtUname = New System.Windows.Forms.TextBox()
		Me.txtPwd = New System.Windows.Forms.TextBox()
		Me.cboLMS = New System.Windows.Forms.ComboBox()
		Me.cboInstitution = New System.Windows.Forms.ComboBox()
		Me.lblIntegration = New System.Windows.Forms.Label()
		Me.lblServAdd = New System.Windows.Forms.Label()
		Me.lblUName = New System.Windows.Forms.Label()
		Me.lblPwd = New System.Windows.Forms.Label()
		Me.lblInst = New System.Windows.Forms.Label()
		Me.chkRemInfo = New System.Windows.Forms.CheckBox()
		Me.pnlLogin = New System.Windows.Forms.Panel()
		Me.btnCancel = New TurningControls.StandardButton()
		Me.btnConnect = New TurningControls.StandardButton()
		Me.pnlselectcourse = New System.Windows.Forms.Panel()
		Me.GPImportPartList = New System.Windows.Forms.GroupBox()
		Me.chkSelectDeselctAll = New System.Windows.Forms.CheckBox()
		Me.chkCourseImport = New System.Windows.Forms.CheckedListBox()
		Me.BtnImportCancel = New TurningControls.StandardButton()
		Me.btnImportback = New TurningControls.StandardButton()
		Me.btnImport = New TurningControls.StandardButton()
		Me.PnlUpdateParticipantList = New System.Windows.Forms.Panel()
		Me.lblNote = New System.Windows.Forms.Label()
		Me.chkActiveOnly = New System.Windows.Forms.CheckBox()
		Me.GrpSessionList = New System.Windows.Forms.GroupBox()
		Me.chklstboxexportsession = New System.Windows.Forms.CheckedListBox()
		Me.lblExportSessionOverridable = New System.Windows.Forms.Label()
		Me.chksessionselectall = New System.Windows.Forms.CheckBox()
		Me.lblUserMessage = New System.Windows.Forms.Label()
		Me.RDBUpdateList = New System.Windows.Forms.RadioButton()
		Me.BtnUpdateCancel = New TurningControls.StandardButton()
		Me.btnUpdateParticipant = New TurningControls.StandardButton()
		Me.BtnBack = New TurningControls.StandardButton()
		Me.RDBSession = New System.Windows.Forms.RadioButton()
		Me.btnBackExportSession = New TurningControls.StandardButton()
		Me.btnCancelExportSession = New TurningControls.StandardButton()
		Me.btnExportSession = New TurningControls.StandardButton()
		Me.pnlExportSession = New System.Windows.Forms.Panel()
		Me.btnSelectTest = New TurningControls.StandardButton()
		Me.pnlAdditionalExportInfo = New System.Windows.Forms.Panel()
		Me.dgvExportInfo = New System.Windows.Forms.DataGridView()
		Me.SessionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.ValidQuestions = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Responders = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Test = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.lblDescription = New System.Windows.Forms.Label()
		Me.lblExportSessionMessage = New System.Windows.Forms.Label()
		Me.loadImage = New System.Windows.Forms.PictureBox()
		Me.pnlAltLogin = New System.Windows.Forms.Panel()
		Me.pnlBrowserBottom = New System.Windows.Forms.Panel()
		Me.btnVerify = New TurningControls.StandardButton()
		Me.btnaltloginCancel = New TurningControls.StandardButton()
		Me.btnaltloginback = New TurningControls.StandardButton()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.pnlLogin.SuspendLayout()
		Me.pnlselectcourse.SuspendLayout()
		Me.GPImportPartList.SuspendLayout()
		Me.PnlUpdateParticipantList.SuspendLayout()
		Me.GrpSessionList.SuspendLayout()
		Me.pnlExportSession.SuspendLayout()
		Me.pnlAdditionalExportInfo.SuspendLayout()
		CType(Me.dgvExportInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.loadImage, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlAltLogin.SuspendLayout()
		Me.pnlBrowserBottom.SuspendLayout()
		Me.SuspendLayout()
		'
		'txtServerName
		'
		resources.ApplyResources(Me.txtServerName, "txtServerName")
		Me.txtServerName.Name = "txtServerName"
		'
		'txtUname
		'
		resources.ApplyResources(Me.txtUname, "txtUname")
		Me.txtUname.Name = "txtUname"
		'
		'txtPwd
		'
		resources.ApplyResources(Me.txtPwd, "txtPwd")
		Me.txtPwd.Name = "txtPwd"
		'
		'cboLMS
		'
		Me.cboLMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLMS.FormattingEnabled = True
		resources.ApplyResources(Me.cboLMS, "cboLMS")
		Me.cboLMS.Name = "cboLMS"
		'
		'cboInstitution
		'
		Me.cboInstitution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboInstitution.FormattingEnabled = True
		resources.ApplyResources(Me.cboInstitution, "cboInstitution")
		Me.cboInstitution.Name = "cboInstitution"
		'
		'lblIntegration
		'
		resources.ApplyResources(Me.lblIntegration, "lblIntegration")
		Me.lblIntegration.Name = "lblIntegration"
		'
		'lblServAdd
		'
		resources.ApplyResources(Me.lblServAdd, "lblServAdd")
		Me.lblServAdd.Name = "lblServAdd"
		'
		'lblUName
		'
		resources.ApplyResources(Me.lblUName, "lblUName")
		Me.lblUName.Name = "lblUName"
		'
		'lblPwd
		'
		resources.ApplyResources(Me.lblPwd, "lblPwd")
		Me.lblPwd.Name = "lblPwd"
		'
		'lblInst
		'
		resources.ApplyResources(Me.lblInst, "lblInst")
		Me.lblInst.Name = "lblInst"
		'
		'chkRemInfo
		'
		resources.ApplyResources(Me.chkRemInfo, "chkRemInfo")
		Me.chkRemInfo.Name = "chkRemInfo"
		Me.chkRemInfo.UseVisualStyleBackColor = True
		'
		'pnlLogin
		'
		Me.pnlLogin.BackColor = System.Drawing.Color.Transparent
		Me.pnlLogin.Controls.Add(Me.lblIntegration)
		Me.pnlLogin.Controls.Add(Me.txtServerName)
		Me.pnlLogin.Controls.Add(Me.btnCancel)
		Me.pnlLogin.Controls.Add(Me.btnConnect)
		Me.pnlLogin.Controls.Add(Me.txtUname)
		Me.pnlLogin.Controls.Add(Me.chkRemInfo)
		Me.pnlLogin.Controls.Add(Me.txtPwd)
		Me.pnlLogin.Controls.Add(Me.lblInst)
		Me.pnlLogin.Controls.Add(Me.cboLMS)
		Me.pnlLogin.Controls.Add(Me.lblPwd)
		Me.pnlLogin.Controls.Add(Me.cboInstitution)
		Me.pnlLogin.Controls.Add(Me.lblUName)
		Me.pnlLogin.Controls.Add(Me.lblServAdd)
		resources.ApplyResources(Me.pnlLogin, "pnlLogin")
		Me.pnlLogin.Name = "pnlLogin"
		'
		'btnCancel
		'
		Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancel.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		Me.btnCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		resources.ApplyResources(Me.btnCancel, "btnCancel")
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.UseVisualStyleBackColor = False
		'
		'btnConnect
		'
		Me.btnConnect.BackColor = System.Drawing.SystemColors.Control
		Me.btnConnect.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		Me.btnConnect.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnConnect.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		resources.ApplyResources(Me.btnConnect, "btnConnect")
		Me.btnConnect.Name = "btnConnect"
		Me.btnConnect.UseVisualStyleBackColor = False
		'
		'pnlselectcourse
		'
		Me.pnlselectcourse.BackColor = System.Drawing.Color.Transparent
		Me.pnlselectcourse.Controls.Add(Me.GPImportPartList)
		Me.pnlselectcourse.Controls.Add(Me.BtnImportCancel)
		Me.pnlselectcourse.Controls.Add(Me.btnImportback)
		Me.pnlselectcourse.Controls.Add(Me.btnImport)
		resources.ApplyResources(Me.pnlselectcourse, "pnlselectcourse")
		Me.pnlselectcourse.Name = "pnlselectcourse"
		'
		'GPImportPartList
		'
		Me.GPImportPartList.Controls.Add(Me.chkSelectDeselctAll)
		Me.GPImportPartList.Controls.Add(Me.chkCourseImport)
		resources.ApplyResources(Me.GPImportPartList, "GPImportPartList")
		Me.GPImportPartList.Name = "GPImportPartList"
		Me.GPImportPartList.TabStop = False
		'
		'chkSelectDeselctAll
		'
		resources.ApplyResources(Me.chkSelectDeselctAll, "chkSelectDeselctAll")
		Me.chkSelectDeselctAll.Name = "chkSelectDeselctAll"
		Me.chkSelectDeselctAll.UseVisualStyleBackColor = True
		'
		'chkCourseImport
		'
		Me.chkCourseImport.CheckOnClick = True
		Me.chkCourseImport.FormattingEnabled = True
		resources.ApplyResources(Me.chkCourseImport, "chkCourseImport")
		Me.chkCourseImport.Name = "chkCourseImport"
		'
		'BtnImportCancel
		'
		Me.BtnImportCancel.BackColor = System.Drawing.SystemColors.Control
		Me.BtnImportCancel.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		Me.BtnImportCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.BtnImportCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		resources.ApplyResources(Me.BtnImportCancel, "BtnImportCancel")
		Me.BtnImportCancel.Name = "BtnImportCancel"
		Me.BtnImportCancel.UseVisualStyleBackColor = False
		'
		'btnImportback
		'
		Me.btnImportback.BackColor = System.Drawing.SystemColors.Control
		Me.btnImportback.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		Me.btnImportback.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnImportback.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		resources.ApplyResources(Me.btnImportback, "btnImportback")
		Me.btnImportback.Name = "btnImportback"
		Me.btnImportback.UseVisualStyleBackColor = False
		'
		'btnImport
		'
		Me.btnImport.BackColor = System.Drawing.SystemColors.Control
		Me.btnImport.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		Me.btnImport.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnImport.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		resources.ApplyResources(Me.btnImport, "btnImport")
		Me.btnImport.Name = "btnImport"
		Me.btnImport.UseVisualStyleBackColor = False
		'
		'PnlUpdateParticipantList
		'
		Me.PnlUpdateParticipantList.Controls.Add(Me.lblNote)
		Me.PnlUpdateParticipantList.Controls.Add(Me.chkActiveOnly)
		Me.PnlUpdateParticipantList.Controls.Add(Me.GrpSessionList)
		Me.PnlUpdateParticipantList.Controls.Add(Me.lblExportSessionOverridable)
		Me.PnlUpdateParticipantList.Controls.Add(Me.chksessionselectall)
		Me.PnlUpdateParticipantList.Controls.Add(Me.lblUserMessage)
		Me.PnlUpdateParticipantList.Controls.Add(Me.RDBUpdateList)
		Me.PnlUpdateParticipantList.Controls.Add(Me.BtnUpdateCancel)
		Me.PnlUpdateParticipantList.Controls.Add(Me.btnUpdateParticipant)
		Me.PnlUpdateParticipantList.Controls.Add(Me.BtnBack)
		Me.PnlUpdateParticipantList.Controls.Add(Me.RDBSession)
		resources.ApplyResources(Me.PnlUpdateParticipantList, "PnlUpdateParticipantList")
		Me.PnlUpdateParticipantList.Name = "PnlUpdateParticipantList"
		'
		'lblNote
		'
		resources.ApplyResources(Me.lblNote, "lblNote")
		Me.lblNote.Name = "lblNote"
		'
		'chkActiveOnly
		'
		resources.ApplyResources(Me.chkActiveOnly, "chkActiveOnly")
		Me.chkActiveOnly.Name = "chkActiveOnly"
		Me.ToolTip1.SetToolTip(Me.chkActiveOnly, resources.GetString("chkActiveOnly.ToolTip"))
		Me.chkActiveOnly.UseVisualStyleBackColor = True
		'
		'GrpSessionList
		'
		Me.GrpSessionList.Controls.Add(Me.chklstboxexportsession)
		resources.ApplyResources(Me.GrpSessionList, "GrpSessionList")
		Me.GrpSessionList.Name = "GrpSessionList"
		Me.GrpSessionList.TabStop = False
		'
		'chklstboxexportsession
		'
		Me.chklstboxexportsession.CheckOnClick = True
		resources.ApplyResources(Me.chklstboxexportsession, "chklstboxexportsession")
		Me.chklstboxexportsession.FormattingEnabled = True
		Me.chklstboxexportsession.Name = "chklstboxexportsession"
		'
		'lblExportSessionOverridable
		'
		resources.ApplyResources(Me.lblExportSessionOverridable, "lblExportSessionOverridable")
		Me.lblExportSessionOverridable.Name = "lblExportSessionOverridable"
		'
		'chksessionselectall
		'
		resources.ApplyResources(Me.chksessionselectall, "chksessionselectall")
		Me.chksessionselectall.Name = "chksessionselectall"
		Me.chksessionselectall.UseVisualStyleBackColor = True
		'
		'lblUserMessage
		'
		resources.ApplyResources(Me.lblUserMessage, "lblUserMessage")
		Me.lblUserMessage.Name = "lblUserMessage"
		'
		'RDBUpdateList
		'
		resources.ApplyResources(Me.RDBUpdateList, "RDBUpdateList")
		Me.RDBUpdateList.Name = "RDBUpdateList"
		Me.RDBUpdateList.TabStop = True
		Me.RDBUpdateList.UseVisualStyleBackColor = True
		'
		'BtnUpdateCancel
		'
		Me.BtnUpdateCancel.BackColor = System.Drawing.SystemColors.Control
		Me.BtnUpdateCancel.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		resources.ApplyResources(Me.BtnUpdateCancel, "BtnUpdateCancel")
		Me.BtnUpdateCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.BtnUpdateCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.BtnUpdateCancel.Name = "BtnUpdateCancel"
		Me.BtnUpdateCancel.UseVisualStyleBackColor = False
		'
		'btnUpdateParticipant
		'
		Me.btnUpdateParticipant.BackColor = System.Drawing.SystemColors.Control
		Me.btnUpdateParticipant.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		resources.ApplyResources(Me.btnUpdateParticipant, "btnUpdateParticipant")
		Me.btnUpdateParticipant.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnUpdateParticipant.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.btnUpdateParticipant.Name = "btnUpdateParticipant"
		Me.btnUpdateParticipant.UseVisualStyleBackColor = False
		'
		'BtnBack
		'
		Me.BtnBack.BackColor = System.Drawing.SystemColors.Control
		Me.BtnBack.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		resources.ApplyResources(Me.BtnBack, "BtnBack")
		Me.BtnBack.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.BtnBack.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.BtnBack.Name = "BtnBack"
		Me.BtnBack.UseVisualStyleBackColor = False
		'
		'RDBSession
		'
		resources.ApplyResources(Me.RDBSession, "RDBSession")
		Me.RDBSession.Name = "RDBSession"
		Me.RDBSession.TabStop = True
		Me.RDBSession.UseVisualStyleBackColor = True
		'
		'btnBackExportSession
		'
		Me.btnBackExportSession.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		resources.ApplyResources(Me.btnBackExportSession, "btnBackExportSession")
		Me.btnBackExportSession.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnBackExportSession.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.btnBackExportSession.Name = "btnBackExportSession"
		Me.btnBackExportSession.UseVisualStyleBackColor = True
		'
		'btnCancelExportSession
		'
		Me.btnCancelExportSession.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancelExportSession.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		resources.ApplyResources(Me.btnCancelExportSession, "btnCancelExportSession")
		Me.btnCancelExportSession.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnCancelExportSession.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.btnCancelExportSession.Name = "btnCancelExportSession"
		Me.btnCancelExportSession.UseVisualStyleBackColor = False
		'
		'btnExportSession
		'
		Me.btnExportSession.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		resources.ApplyResources(Me.btnExportSession, "btnExportSession")
		Me.btnExportSession.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnExportSession.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.btnExportSession.Name = "btnExportSession"
		Me.btnExportSession.UseVisualStyleBackColor = True
		'
		'pnlExportSession
		'
		Me.pnlExportSession.Controls.Add(Me.btnSelectTest)
		Me.pnlExportSession.Controls.Add(Me.pnlAdditionalExportInfo)
		Me.pnlExportSession.Controls.Add(Me.lblExportSessionMessage)
		Me.pnlExportSession.Controls.Add(Me.btnBackExportSession)
		Me.pnlExportSession.Controls.Add(Me.btnExportSession)
		Me.pnlExportSession.Controls.Add(Me.btnCancelExportSession)
		resources.ApplyResources(Me.pnlExportSession, "pnlExportSession")
		Me.pnlExportSession.Name = "pnlExportSession"
		'
		'btnSelectTest
		'
		Me.btnSelectTest.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		resources.ApplyResources(Me.btnSelectTest, "btnSelectTest")
		Me.btnSelectTest.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnSelectTest.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.btnSelectTest.Name = "btnSelectTest"
		Me.btnSelectTest.UseVisualStyleBackColor = True
		'
		'pnlAdditionalExportInfo
		'
		Me.pnlAdditionalExportInfo.BackColor = System.Drawing.Color.Transparent
		Me.pnlAdditionalExportInfo.Controls.Add(Me.dgvExportInfo)
		Me.pnlAdditionalExportInfo.Controls.Add(Me.lblDescription)
		resources.ApplyResources(Me.pnlAdditionalExportInfo, "pnlAdditionalExportInfo")
		Me.pnlAdditionalExportInfo.Name = "pnlAdditionalExportInfo"
		'
		'dgvExportInfo
		'
		Me.dgvExportInfo.AllowUserToAddRows = False
		Me.dgvExportInfo.AllowUserToDeleteRows = False
		Me.dgvExportInfo.AllowUserToResizeRows = False
		DataGridViewCellStyle8.BackColor = System.Drawing.Color.LightGray
		DataGridViewCellStyle8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dgvExportInfo.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
		resources.ApplyResources(Me.dgvExportInfo, "dgvExportInfo")
		Me.dgvExportInfo.BackgroundColor = System.Drawing.Color.White
		Me.dgvExportInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
		DataGridViewCellStyle5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
		DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvExportInfo.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
		Me.dgvExportInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgvExportInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SessionName, Me.ValidQuestions, Me.Responders, Me.Test})
		DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle6.BackColor = System.Drawing.Color.White
		DataGridViewCellStyle6.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
		DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvExportInfo.DefaultCellStyle = DataGridViewCellStyle6
		Me.dgvExportInfo.EnableHeadersVisualStyles = False
		Me.dgvExportInfo.MultiSelect = False
		Me.dgvExportInfo.Name = "dgvExportInfo"
		Me.dgvExportInfo.ReadOnly = True
		Me.dgvExportInfo.RowHeadersVisible = False
		DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
		DataGridViewCellStyle7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dgvExportInfo.RowsDefaultCellStyle = DataGridViewCellStyle7
		Me.dgvExportInfo.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dgvExportInfo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dgvExportInfo.ShowCellErrors = False
		Me.dgvExportInfo.ShowEditingIcon = False
		Me.dgvExportInfo.ShowRowErrors = False
		'
		'SessionName
		'
		resources.ApplyResources(Me.SessionName, "SessionName")
		Me.SessionName.Name = "SessionName"
		Me.SessionName.ReadOnly = True
		Me.SessionName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'ValidQuestions
		'
		resources.ApplyResources(Me.ValidQuestions, "ValidQuestions")
		Me.ValidQuestions.Name = "ValidQuestions"
		Me.ValidQuestions.ReadOnly = True
		Me.ValidQuestions.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'Responders
		'
		resources.ApplyResources(Me.Responders, "Responders")
		Me.Responders.Name = "Responders"
		Me.Responders.ReadOnly = True
		Me.Responders.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'Test
		'
		resources.ApplyResources(Me.Test, "Test")
		Me.Test.Name = "Test"
		Me.Test.ReadOnly = True
		'
		'lblDescription
		'
		resources.ApplyResources(Me.lblDescription, "lblDescription")
		Me.lblDescription.Name = "lblDescription"
		'
		'lblExportSessionMessage
		'
		Me.lblExportSessionMessage.BackColor = System.Drawing.Color.Transparent
		resources.ApplyResources(Me.lblExportSessionMessage, "lblExportSessionMessage")
		Me.lblExportSessionMessage.Name = "lblExportSessionMessage"
		'
		'loadImage
		'
		resources.ApplyResources(Me.loadImage, "loadImage")
		Me.loadImage.Name = "loadImage"
		Me.loadImage.TabStop = False
		'
		'pnlAltLogin
		'
		Me.pnlAltLogin.Controls.Add(Me.pnlBrowserBottom)
		resources.ApplyResources(Me.pnlAltLogin, "pnlAltLogin")
		Me.pnlAltLogin.Name = "pnlAltLogin"
		'
		'pnlBrowserBottom
		'
		Me.pnlBrowserBottom.Controls.Add(Me.btnVerify)
		Me.pnlBrowserBottom.Controls.Add(Me.btnaltloginCancel)
		Me.pnlBrowserBottom.Controls.Add(Me.btnaltloginback)
		resources.ApplyResources(Me.pnlBrowserBottom, "pnlBrowserBottom")
		Me.pnlBrowserBottom.Name = "pnlBrowserBottom"
		'
		'btnVerify
		'
		resources.ApplyResources(Me.btnVerify, "btnVerify")
		Me.btnVerify.BackColor = System.Drawing.SystemColors.Control
		Me.btnVerify.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		Me.btnVerify.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnVerify.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.btnVerify.Name = "btnVerify"
		Me.btnVerify.UseVisualStyleBackColor = False
		'
		'btnaltloginCancel
		'
		resources.ApplyResources(Me.btnaltloginCancel, "btnaltloginCancel")
		Me.btnaltloginCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnaltloginCancel.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		Me.btnaltloginCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnaltloginCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.btnaltloginCancel.Name = "btnaltloginCancel"
		Me.btnaltloginCancel.UseVisualStyleBackColor = False
		'
		'btnaltloginback
		'
		resources.ApplyResources(Me.btnaltloginback, "btnaltloginback")
		Me.btnaltloginback.ButtonStyle = TurningControls.TurningButtonStyle.DialogCancel
		Me.btnaltloginback.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
		Me.btnaltloginback.Icon = TurningControls.TurningIcon.TurningIconEnum.X_Reject
		Me.btnaltloginback.Name = "btnaltloginback"
		Me.btnaltloginback.UseVisualStyleBackColor = True
		'
		'frmLMS
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.Controls.Add(Me.pnlExportSession)
		Me.Controls.Add(Me.pnlAltLogin)
		Me.Controls.Add(Me.pnlLogin)
		Me.Controls.Add(Me.pnlselectcourse)
		Me.Controls.Add(Me.PnlUpdateParticipantList)
		Me.Controls.Add(Me.loadImage)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmLMS"
		Me.pnlLogin.ResumeLayout(False)
		Me.pnlLogin.PerformLayout()
		Me.pnlselectcourse.ResumeLayout(False)
		Me.GPImportPartList.ResumeLayout(False)
		Me.GPImportPartList.PerformLayout()
		Me.PnlUpdateParticipantList.ResumeLayout(False)
		Me.PnlUpdateParticipantList.PerformLayout()
		Me.GrpSessionList.ResumeLayout(False)
		Me.pnlExportSession.ResumeLayout(False)
		Me.pnlAdditionalExportInfo.ResumeLayout(False)
		CType(Me.dgvExportInfo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.loadImage, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlAltLogin.ResumeLayout(False)
		Me.pnlBrowserBottom.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents txtServerName As System.Windows.Forms.TextBox
	Friend WithEvents txtUname As System.Windows.Forms.TextBox
	Friend WithEvents txtPwd As System.Windows.Forms.TextBox
End Class
