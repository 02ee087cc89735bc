<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReorderGradeColumns
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReorderGradeColumns))
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.lblDescription = New System.Windows.Forms.Label
        Me.btnDown = New CYVIRO.TTButton
        Me.btnUp = New CYVIRO.TTButton
        Me.dgvGradeColumns = New CYVIRO.TTDataGridView
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDateCreated = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnCancel = New CYVIRO.TTButton
        Me.btnSave = New CYVIRO.TTButton
        CType(Me.dgvGradeColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Name = "lblDescription"
        '
        'btnDown
        '
        resources.ApplyResources(Me.btnDown, "btnDown")
        Me.btnDown.AntiAlias = False
        Me.btnDown.AsHyperlink = False
        Me.btnDown.AutoAdjustImageColor = True
        Me.btnDown.BackColor = System.Drawing.Color.Transparent
        Me.btnDown.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDown.ButtonAlpha = 0
        Me.btnDown.CornerRadius = 5
        Me.btnDown.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnDown.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnDown.DrawBGColor = False
        Me.btnDown.DropDownContextMenuStrip = Nothing
        Me.btnDown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnDown.Highlight = True
        Me.btnDown.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnDown.Image = My.Resources.Resources.DownArrow
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Selected = False
        Me.btnDown.ShowFocus = True
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDown.Toggleable = False
        Me.btnDown.UseDarkStyle = False
        Me.btnDown.UseTPStyle = False
        '
        'btnUp
        '
        resources.ApplyResources(Me.btnUp, "btnUp")
        Me.btnUp.AntiAlias = False
        Me.btnUp.AsHyperlink = False
        Me.btnUp.AutoAdjustImageColor = True
        Me.btnUp.BackColor = System.Drawing.Color.Transparent
        Me.btnUp.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnUp.ButtonAlpha = 0
        Me.btnUp.CornerRadius = 5
        Me.btnUp.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnUp.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnUp.DrawBGColor = False
        Me.btnUp.DropDownContextMenuStrip = Nothing
        Me.btnUp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnUp.Highlight = True
        Me.btnUp.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnUp.Image = My.Resources.Resources.UpArrow
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Selected = False
        Me.btnUp.ShowFocus = True
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnUp.Toggleable = False
        Me.btnUp.UseDarkStyle = False
        Me.btnUp.UseTPStyle = False
        '
        'dgvGradeColumns
        '
        Me.dgvGradeColumns.AllowDrop = True
        Me.dgvGradeColumns.AllowRowDragging = True
        Me.dgvGradeColumns.AllowUserToAddRows = False
        Me.dgvGradeColumns.AllowUserToDeleteRows = False
        Me.dgvGradeColumns.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvGradeColumns, "dgvGradeColumns")
        Me.dgvGradeColumns.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvGradeColumns.BackgroundColor = System.Drawing.Color.White
        Me.dgvGradeColumns.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvGradeColumns.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvGradeColumns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvGradeColumns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colDateCreated})
        Me.dgvGradeColumns.Name = "dgvGradeColumns"
        Me.dgvGradeColumns.ReadOnly = True
        Me.dgvGradeColumns.RowHeadersVisible = False
        Me.dgvGradeColumns.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'colName
        '
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        '
        'colDateCreated
        '
        resources.ApplyResources(Me.colDateCreated, "colDateCreated")
        Me.colDateCreated.Name = "colDateCreated"
        Me.colDateCreated.ReadOnly = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnCancel.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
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
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.AntiAlias = False
        Me.btnSave.AsHyperlink = False
        Me.btnSave.AutoAdjustImageColor = True
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnSave.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSave.ButtonAlpha = 255
        Me.btnSave.CornerRadius = 7
        Me.btnSave.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnSave.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnSave.DrawBGColor = False
        Me.btnSave.DropDownContextMenuStrip = Nothing
        Me.btnSave.Highlight = True
        Me.btnSave.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSave.Image = Nothing
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Selected = False
        Me.btnSave.ShowFocus = True
        Me.btnSave.Toggleable = False
        Me.btnSave.UseDarkStyle = False
        Me.btnSave.UseTPStyle = True
        '
        'frmReorderGradeColumns
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.dgvGradeColumns)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReorderGradeColumns"
        Me.ShowIcon = False
        CType(Me.dgvGradeColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As CYVIRO.TTButton
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents dgvGradeColumns As CYVIRO.TTDataGridView
    Friend WithEvents btnUp As CYVIRO.TTButton
    Friend WithEvents btnDown As CYVIRO.TTButton
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDateCreated As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
