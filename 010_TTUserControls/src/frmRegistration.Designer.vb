<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegistration
    Inherits CYVIRO.TTForm

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents pnlHeader As CYVIRO.TTPanel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegistration))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlHeader = New CYVIRO.TTPanel()
        Me.cboParticipantsPerPage = New System.Windows.Forms.ComboBox()
        Me.lblChannel = New CYVIRO.TTLabel()
        Me.cboFieldDisplay = New System.Windows.Forms.ComboBox()
        Me.lblParticipantListName = New CYVIRO.TTLabel()
        Me.lblRegistration = New CYVIRO.TTLabel()
        Me.dgvRegistration = New System.Windows.Forms.DataGridView()
        Me.colRegNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUserID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDevID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RegisterToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlButtons = New CYVIRO.TTGradientPanel()
        Me.btnPoll = New CYVIRO.TTButton()
        Me.btnBack = New CYVIRO.TTButton()
        Me.btnForward = New CYVIRO.TTButton()
        Me.pnlBottom = New CYVIRO.TTGradientPanel()
        Me.pnlHeader.SuspendLayout()
        CType(Me.dgvRegistration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        resources.ApplyResources(Me.pnlHeader, "pnlHeader")
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pnlHeader.BorderColor = System.Drawing.Color.Gray
        Me.pnlHeader.Controls.Add(Me.cboParticipantsPerPage)
        Me.pnlHeader.Controls.Add(Me.lblChannel)
        Me.pnlHeader.Controls.Add(Me.cboFieldDisplay)
        Me.pnlHeader.Controls.Add(Me.lblParticipantListName)
        Me.pnlHeader.Controls.Add(Me.lblRegistration)
        Me.pnlHeader.CornerRadius = 2
        Me.pnlHeader.DrawCustomBorder = False
        Me.pnlHeader.DrawGlossGradient = False
        Me.pnlHeader.DrawPill = True
        Me.pnlHeader.FillArea = True
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PillFillColor = System.Drawing.Color.White
        Me.pnlHeader.PillHeight = 41
        Me.pnlHeader.PillInset = 5
        Me.pnlHeader.PillText = Nothing
        Me.pnlHeader.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RegisterToolTip.SetToolTip(Me.pnlHeader, resources.GetString("pnlHeader.ToolTip"))
        '
        'cboParticipantsPerPage
        '
        resources.ApplyResources(Me.cboParticipantsPerPage, "cboParticipantsPerPage")
        Me.cboParticipantsPerPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParticipantsPerPage.FormattingEnabled = True
        Me.cboParticipantsPerPage.Name = "cboParticipantsPerPage"
        Me.RegisterToolTip.SetToolTip(Me.cboParticipantsPerPage, resources.GetString("cboParticipantsPerPage.ToolTip"))
        '
        'lblChannel
        '
        resources.ApplyResources(Me.lblChannel, "lblChannel")
        Me.lblChannel.AutoEllipsis = True
        Me.lblChannel.ForeColor = System.Drawing.Color.Black
        Me.lblChannel.Name = "lblChannel"
        Me.RegisterToolTip.SetToolTip(Me.lblChannel, resources.GetString("lblChannel.ToolTip"))
        '
        'cboFieldDisplay
        '
        resources.ApplyResources(Me.cboFieldDisplay, "cboFieldDisplay")
        Me.cboFieldDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFieldDisplay.FormattingEnabled = True
        Me.cboFieldDisplay.Name = "cboFieldDisplay"
        Me.RegisterToolTip.SetToolTip(Me.cboFieldDisplay, resources.GetString("cboFieldDisplay.ToolTip"))
        '
        'lblParticipantListName
        '
        resources.ApplyResources(Me.lblParticipantListName, "lblParticipantListName")
        Me.lblParticipantListName.AutoEllipsis = True
        Me.lblParticipantListName.ForeColor = System.Drawing.Color.Black
        Me.lblParticipantListName.Name = "lblParticipantListName"
        Me.RegisterToolTip.SetToolTip(Me.lblParticipantListName, resources.GetString("lblParticipantListName.ToolTip"))
        '
        'lblRegistration
        '
        resources.ApplyResources(Me.lblRegistration, "lblRegistration")
        Me.lblRegistration.ForeColor = System.Drawing.Color.Red
        Me.lblRegistration.Name = "lblRegistration"
        Me.RegisterToolTip.SetToolTip(Me.lblRegistration, resources.GetString("lblRegistration.ToolTip"))
        '
        'dgvRegistration
        '
        resources.ApplyResources(Me.dgvRegistration, "dgvRegistration")
        Me.dgvRegistration.AllowUserToAddRows = False
        Me.dgvRegistration.AllowUserToDeleteRows = False
        Me.dgvRegistration.BackgroundColor = System.Drawing.Color.White
        Me.dgvRegistration.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvRegistration.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRegistration.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colRegNum, Me.colName, Me.colUserID, Me.colDevID})
        Me.dgvRegistration.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvRegistration.MultiSelect = False
        Me.dgvRegistration.Name = "dgvRegistration"
        Me.dgvRegistration.RowHeadersVisible = False
        Me.dgvRegistration.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvRegistration.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvRegistration.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvRegistration.RowTemplate.Height = 40
        Me.dgvRegistration.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRegistration.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.RegisterToolTip.SetToolTip(Me.dgvRegistration, resources.GetString("dgvRegistration.ToolTip"))
        '
        'colRegNum
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colRegNum.DefaultCellStyle = DataGridViewCellStyle2
        Me.colRegNum.Frozen = True
        resources.ApplyResources(Me.colRegNum, "colRegNum")
        Me.colRegNum.Name = "colRegNum"
        Me.colRegNum.ReadOnly = True
        Me.colRegNum.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colRegNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colName
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colName.DefaultCellStyle = DataGridViewCellStyle3
        Me.colName.Frozen = True
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colUserID
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colUserID.DefaultCellStyle = DataGridViewCellStyle4
        Me.colUserID.Frozen = True
        resources.ApplyResources(Me.colUserID, "colUserID")
        Me.colUserID.Name = "colUserID"
        Me.colUserID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colDevID
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colDevID.DefaultCellStyle = DataGridViewCellStyle5
        Me.colDevID.Frozen = True
        resources.ApplyResources(Me.colDevID, "colDevID")
        Me.colDevID.Name = "colDevID"
        Me.colDevID.ReadOnly = True
        Me.colDevID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'pnlButtons
        '
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.pnlButtons.BackColor = System.Drawing.Color.Transparent
        Me.pnlButtons.Blend = False
        Me.pnlButtons.BlendFactors = New Single() {0.0!, 0.3!, 0.7!, 1.0!}
        Me.pnlButtons.BlendPositions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        Me.pnlButtons.Border = True
        Me.pnlButtons.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.pnlButtons.BorderEdges = New Boolean() {True, True, True, True}
        Me.pnlButtons.BorderThickness = 1
        Me.pnlButtons.Color1 = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(203, Byte), Integer))
        Me.pnlButtons.Color2 = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlButtons.Controls.Add(Me.btnPoll)
        Me.pnlButtons.Controls.Add(Me.btnBack)
        Me.pnlButtons.Controls.Add(Me.btnForward)
        Me.pnlButtons.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Radius = 14
        Me.RegisterToolTip.SetToolTip(Me.pnlButtons, resources.GetString("pnlButtons.ToolTip"))
        Me.pnlButtons.UseGradient = True
        '
        'btnPoll
        '
        resources.ApplyResources(Me.btnPoll, "btnPoll")
        Me.btnPoll.AntiAlias = True
        Me.btnPoll.AsHyperlink = False
        Me.btnPoll.AutoAdjustImageColor = True
        Me.btnPoll.BackColor = System.Drawing.Color.White
        Me.btnPoll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnPoll.ButtonAlpha = 255
        Me.btnPoll.CornerRadius = 90
        Me.btnPoll.DefaultImageColor = CYVIRO.Common.DefaultImageColor.CornflowerBlue
        Me.btnPoll.DrawBGColor = False
        Me.btnPoll.DropDownContextMenuStrip = Nothing
        Me.btnPoll.ForeColor = System.Drawing.Color.White
        Me.btnPoll.Highlight = True
        Me.btnPoll.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnPoll.Image = My.Resources.Resources.poll4
        Me.btnPoll.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPoll.Name = "btnPoll"
        Me.btnPoll.Selected = False
        Me.btnPoll.ShowFocus = False
        Me.btnPoll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPoll.Toggleable = False
        Me.RegisterToolTip.SetToolTip(Me.btnPoll, resources.GetString("btnPoll.ToolTip"))
        Me.btnPoll.UseDarkStyle = False
        Me.btnPoll.UseTPStyle = False
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.AntiAlias = True
        Me.btnBack.AsHyperlink = False
        Me.btnBack.AutoAdjustImageColor = True
        Me.btnBack.BackColor = System.Drawing.Color.White
        Me.btnBack.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnBack.ButtonAlpha = 255
        Me.btnBack.CornerRadius = 14
        Me.btnBack.DefaultImageColor = CYVIRO.Common.DefaultImageColor.CornflowerBlue
        Me.btnBack.DrawBGColor = False
        Me.btnBack.DropDownContextMenuStrip = Nothing
        Me.btnBack.ForeColor = System.Drawing.Color.White
        Me.btnBack.Highlight = True
        Me.btnBack.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnBack.Image = My.Resources.Resources.Backward1
        Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Selected = False
        Me.btnBack.ShowFocus = False
        Me.btnBack.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBack.Toggleable = False
        Me.RegisterToolTip.SetToolTip(Me.btnBack, resources.GetString("btnBack.ToolTip"))
        Me.btnBack.UseDarkStyle = False
        Me.btnBack.UseTPStyle = False
        '
        'btnForward
        '
        resources.ApplyResources(Me.btnForward, "btnForward")
        Me.btnForward.AntiAlias = True
        Me.btnForward.AsHyperlink = False
        Me.btnForward.AutoAdjustImageColor = True
        Me.btnForward.BackColor = System.Drawing.Color.White
        Me.btnForward.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnForward.ButtonAlpha = 255
        Me.btnForward.CornerRadius = 14
        Me.btnForward.DefaultImageColor = CYVIRO.Common.DefaultImageColor.CornflowerBlue
        Me.btnForward.DrawBGColor = False
        Me.btnForward.DropDownContextMenuStrip = Nothing
        Me.btnForward.ForeColor = System.Drawing.Color.White
        Me.btnForward.Highlight = True
        Me.btnForward.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnForward.Image = My.Resources.Resources.Forward1
        Me.btnForward.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Selected = False
        Me.btnForward.ShowFocus = False
        Me.btnForward.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnForward.Toggleable = False
        Me.RegisterToolTip.SetToolTip(Me.btnForward, resources.GetString("btnForward.ToolTip"))
        Me.btnForward.UseDarkStyle = False
        Me.btnForward.UseTPStyle = False
        '
        'pnlBottom
        '
        resources.ApplyResources(Me.pnlBottom, "pnlBottom")
        Me.pnlBottom.Blend = False
        Me.pnlBottom.BlendFactors = New Single() {0.0!, 0.3!, 0.7!, 1.0!}
        Me.pnlBottom.BlendPositions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        Me.pnlBottom.Border = True
        Me.pnlBottom.BorderColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.pnlBottom.BorderEdges = New Boolean() {True, True, True, True}
        Me.pnlBottom.BorderThickness = 1
        Me.pnlBottom.Color1 = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.pnlBottom.Color2 = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.pnlBottom.Controls.Add(Me.pnlButtons)
        Me.pnlBottom.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Radius = 0
        Me.RegisterToolTip.SetToolTip(Me.pnlBottom, resources.GetString("pnlBottom.ToolTip"))
        Me.pnlBottom.UseGradient = True
        '
        'frmRegistration
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.dgvRegistration)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "frmRegistration"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.RegisterToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.pnlHeader.ResumeLayout(False)
        CType(Me.dgvRegistration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvRegistration As System.Windows.Forms.DataGridView
    Friend WithEvents btnForward As CYVIRO.TTButton
    Friend WithEvents btnBack As CYVIRO.TTButton
    Friend WithEvents btnPoll As CYVIRO.TTButton
    Friend WithEvents RegisterToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblRegistration As CYVIRO.TTLabel
    Friend WithEvents lblParticipantListName As CYVIRO.TTLabel
    Friend WithEvents cboFieldDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents pnlButtons As CYVIRO.TTGradientPanel
    Friend WithEvents pnlBottom As CYVIRO.TTGradientPanel
    Friend WithEvents colRegNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDevID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblChannel As CYVIRO.TTLabel
    Friend WithEvents cboParticipantsPerPage As ComboBox
End Class
