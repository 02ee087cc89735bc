<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportQuestionList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportQuestionList))
        Me.btnBrowse = New CYVIRO.TTButton
        Me.txtOutputDirectory = New System.Windows.Forms.TextBox
        Me.btnCancel = New CYVIRO.TTButton
        Me.btnExport = New CYVIRO.TTButton
        Me.btnSelectAll = New CYVIRO.TTButton
        Me.lvwQuestionLists = New System.Windows.Forms.ListView
        Me.lblExport = New CYVIRO.TTLabel
        Me.chkReadOnly = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.AntiAlias = False
        Me.btnBrowse.AsHyperlink = False
        Me.btnBrowse.AutoAdjustImageColor = True
        Me.btnBrowse.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnBrowse.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnBrowse.ButtonAlpha = 255
        Me.btnBrowse.CornerRadius = 7
        Me.btnBrowse.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnBrowse.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnBrowse.DrawBGColor = False
        Me.btnBrowse.DropDownContextMenuStrip = Nothing
        Me.btnBrowse.Highlight = True
        Me.btnBrowse.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnBrowse.Image = Nothing
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Selected = False
        Me.btnBrowse.ShowFocus = True
        Me.btnBrowse.Toggleable = False
        Me.btnBrowse.UseDarkStyle = False
        Me.btnBrowse.UseTPStyle = True
        '
        'txtOutputDirectory
        '
        resources.ApplyResources(Me.txtOutputDirectory, "txtOutputDirectory")
        Me.txtOutputDirectory.Name = "txtOutputDirectory"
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
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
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
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.AntiAlias = False
        Me.btnExport.AsHyperlink = False
        Me.btnExport.AutoAdjustImageColor = True
        Me.btnExport.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnExport.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExport.ButtonAlpha = 255
        Me.btnExport.CornerRadius = 7
        Me.btnExport.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnExport.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnExport.DrawBGColor = False
        Me.btnExport.DropDownContextMenuStrip = Nothing
        Me.btnExport.Highlight = True
        Me.btnExport.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnExport.Image = Nothing
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Selected = False
        Me.btnExport.ShowFocus = True
        Me.btnExport.Toggleable = False
        Me.btnExport.UseDarkStyle = False
        Me.btnExport.UseTPStyle = True
        '
        'btnSelectAll
        '
        resources.ApplyResources(Me.btnSelectAll, "btnSelectAll")
        Me.btnSelectAll.AntiAlias = False
        Me.btnSelectAll.AsHyperlink = False
        Me.btnSelectAll.AutoAdjustImageColor = True
        Me.btnSelectAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnSelectAll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSelectAll.ButtonAlpha = 255
        Me.btnSelectAll.CornerRadius = 7
        Me.btnSelectAll.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Grey
        Me.btnSelectAll.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnSelectAll.DrawBGColor = False
        Me.btnSelectAll.DropDownContextMenuStrip = Nothing
        Me.btnSelectAll.Highlight = True
        Me.btnSelectAll.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSelectAll.Image = Nothing
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Selected = False
        Me.btnSelectAll.ShowFocus = True
        Me.btnSelectAll.Toggleable = False
        Me.btnSelectAll.UseDarkStyle = False
        Me.btnSelectAll.UseTPStyle = True
        '
        'lvwQuestionLists
        '
        resources.ApplyResources(Me.lvwQuestionLists, "lvwQuestionLists")
        Me.lvwQuestionLists.CheckBoxes = True
        Me.lvwQuestionLists.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwQuestionLists.MultiSelect = False
        Me.lvwQuestionLists.Name = "lvwQuestionLists"
        Me.lvwQuestionLists.UseCompatibleStateImageBehavior = False
        '
        'lblExport
        '
        resources.ApplyResources(Me.lblExport, "lblExport")
        Me.lblExport.BackColor = System.Drawing.Color.Transparent
        Me.lblExport.ForeColor = System.Drawing.Color.Black
        Me.lblExport.Name = "lblExport"
        '
        'chkReadOnly
        '
        resources.ApplyResources(Me.chkReadOnly, "chkReadOnly")
        Me.chkReadOnly.Name = "chkReadOnly"
        Me.chkReadOnly.UseVisualStyleBackColor = True
        '
        'frmExportQuestionList
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.chkReadOnly)
        Me.Controls.Add(Me.lblExport)
        Me.Controls.Add(Me.lvwQuestionLists)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtOutputDirectory)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnExport)
        Me.DrawGlossGradient = False
        Me.InvertDrawGradientFill = True
        Me.Name = "frmExportQuestionList"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnBrowse As CYVIRO.TTButton
    Friend WithEvents txtOutputDirectory As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnExport As CYVIRO.TTButton
    Friend WithEvents btnSelectAll As CYVIRO.TTButton
    Friend WithEvents lvwQuestionLists As System.Windows.Forms.ListView
    Friend WithEvents lblExport As CYVIRO.TTLabel
    Friend WithEvents chkReadOnly As System.Windows.Forms.CheckBox
End Class
