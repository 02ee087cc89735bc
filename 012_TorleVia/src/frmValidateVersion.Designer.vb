<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValidateVersion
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmValidateVersion))
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlMain = New TorleVia.TPPanel()
        Me.btnOK = New CYVIRO.TTButton()
        Me.btnCancel = New CYVIRO.TTButton()
        Me.lblPointsData = New System.Windows.Forms.Label()
        Me.lblPercentageData = New System.Windows.Forms.Label()
        Me.lblPoints = New System.Windows.Forms.Label()
        Me.lblPercentage = New System.Windows.Forms.Label()
        Me.cboVersions = New System.Windows.Forms.ComboBox()
        Me.dgvResponses = New System.Windows.Forms.DataGridView()
        Me.colQuestion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colResponse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblDescriptionMessage = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        CType(Me.dgvResponses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.btnOK)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.lblPointsData)
        Me.pnlMain.Controls.Add(Me.lblPercentageData)
        Me.pnlMain.Controls.Add(Me.lblPoints)
        Me.pnlMain.Controls.Add(Me.lblPercentage)
        Me.pnlMain.Controls.Add(Me.cboVersions)
        Me.pnlMain.Controls.Add(Me.dgvResponses)
        Me.pnlMain.Controls.Add(Me.lblDescriptionMessage)
        Me.pnlMain.CornerRadius = 30
        Me.pnlMain.DarkGradientColor = System.Drawing.Color.White
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.DrawGlossGradient = False
        Me.pnlMain.DrawPill = False
        Me.pnlMain.FillArea = False
        Me.pnlMain.FillRectangle = True
        Me.pnlMain.FillSolidPill = True
        Me.pnlMain.LightGradientColor = System.Drawing.Color.White
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.PillFillColor = System.Drawing.Color.White
        Me.pnlMain.PillHeight = 240
        Me.pnlMain.PillInset_Top = 0
        Me.pnlMain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnOK
        '
        Me.btnOK.AntiAlias = False
        Me.btnOK.AsHyperlink = False
        Me.btnOK.AutoAdjustImageColor = True
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnOK.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnOK.ButtonAlpha = 255
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.CornerRadius = 7
        Me.btnOK.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnOK.DrawBGColor = False
        Me.btnOK.DropDownContextMenuStrip = Nothing
        Me.btnOK.Highlight = True
        Me.btnOK.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnOK.Image = Nothing
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Selected = False
        Me.btnOK.ShowFocus = True
        Me.btnOK.Toggleable = False
        Me.btnOK.UseDarkStyle = False
        Me.btnOK.UseTPStyle = True
        '
        'btnCancel
        '
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnCancel.DrawBGColor = False
        Me.btnCancel.DropDownContextMenuStrip = Nothing
        Me.btnCancel.Highlight = True
        Me.btnCancel.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCancel.Image = Nothing
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Selected = False
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Toggleable = False
        Me.btnCancel.UseDarkStyle = False
        Me.btnCancel.UseTPStyle = True
        '
        'lblPointsData
        '
        Me.lblPointsData.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblPointsData, "lblPointsData")
        Me.lblPointsData.Name = "lblPointsData"
        '
        'lblPercentageData
        '
        Me.lblPercentageData.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblPercentageData, "lblPercentageData")
        Me.lblPercentageData.Name = "lblPercentageData"
        '
        'lblPoints
        '
        Me.lblPoints.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblPoints, "lblPoints")
        Me.lblPoints.Name = "lblPoints"
        '
        'lblPercentage
        '
        Me.lblPercentage.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblPercentage, "lblPercentage")
        Me.lblPercentage.Name = "lblPercentage"
        '
        'cboVersions
        '
        Me.cboVersions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVersions.FormattingEnabled = True
        resources.ApplyResources(Me.cboVersions, "cboVersions")
        Me.cboVersions.Name = "cboVersions"
        '
        'dgvResponses
        '
        Me.dgvResponses.AllowUserToAddRows = False
        Me.dgvResponses.AllowUserToDeleteRows = False
        Me.dgvResponses.AllowUserToResizeRows = False
        Me.dgvResponses.BackgroundColor = System.Drawing.Color.White
        Me.dgvResponses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResponses.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colQuestion, Me.colResponse})
        resources.ApplyResources(Me.dgvResponses, "dgvResponses")
        Me.dgvResponses.Name = "dgvResponses"
        Me.dgvResponses.ReadOnly = True
        Me.dgvResponses.RowHeadersVisible = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvResponses.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvResponses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'colQuestion
        '
        Me.colQuestion.Frozen = True
        resources.ApplyResources(Me.colQuestion, "colQuestion")
        Me.colQuestion.Name = "colQuestion"
        Me.colQuestion.ReadOnly = True
        '
        'colResponse
        '
        Me.colResponse.Frozen = True
        resources.ApplyResources(Me.colResponse, "colResponse")
        Me.colResponse.Name = "colResponse"
        Me.colResponse.ReadOnly = True
        '
        'lblDescriptionMessage
        '
        Me.lblDescriptionMessage.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDescriptionMessage, "lblDescriptionMessage")
        Me.lblDescriptionMessage.Name = "lblDescriptionMessage"
        '
        'frmValidateVersion
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMain)
        Me.DrawGlossGradient = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.InvertDrawGradientFill = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmValidateVersion"
        Me.ShowIcon = False
        Me.pnlMain.ResumeLayout(False)
        CType(Me.dgvResponses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As TPPanel
    Friend WithEvents lblDescriptionMessage As System.Windows.Forms.Label
    Friend WithEvents lblPoints As System.Windows.Forms.Label
    Friend WithEvents lblPercentage As System.Windows.Forms.Label
    Friend WithEvents cboVersions As System.Windows.Forms.ComboBox
    Friend WithEvents dgvResponses As System.Windows.Forms.DataGridView
    Friend WithEvents lblPointsData As System.Windows.Forms.Label
    Friend WithEvents lblPercentageData As System.Windows.Forms.Label
    Friend WithEvents colQuestion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colResponse As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnOK As CYVIRO.TTButton
    Friend WithEvents btnCancel As CYVIRO.TTButton
End Class
