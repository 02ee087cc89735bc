<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportSession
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportSession))
        Me.btnExport = New CYVIRO.TTButton
        Me.btnBack = New CYVIRO.TTButton
        Me.btnSelectAll = New CYVIRO.TTButton
        Me.btnBrowse = New CYVIRO.TTButton
        Me.lblExport = New CYVIRO.TTLabel
        Me.lvwSessions = New System.Windows.Forms.ListView
        Me.txtOutputDirectory = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.AntiAlias = False
        Me.btnExport.AsHyperlink = False
        Me.btnExport.AutoAdjustImageColor = True
        Me.btnExport.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnExport.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExport.ButtonAlpha = 255
        Me.btnExport.CornerRadius = 7
        Me.btnExport.DefaultImageColor = CYVIRO.Common.DefaultImageColor.None
        Me.btnExport.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnExport.DrawBGColor = False
        Me.btnExport.DropDownContextMenuStrip = Nothing
        Me.btnExport.ForeColor = System.Drawing.Color.White
        Me.btnExport.Highlight = True
        Me.btnExport.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnExport.Image = Nothing
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Selected = False
        Me.btnExport.ShowFocus = True
        Me.btnExport.Toggleable = False
        Me.btnExport.UseDarkStyle = True
        Me.btnExport.UseTPStyle = True
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.AntiAlias = False
        Me.btnBack.AsHyperlink = False
        Me.btnBack.AutoAdjustImageColor = True
        Me.btnBack.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnBack.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnBack.ButtonAlpha = 255
        Me.btnBack.CornerRadius = 7
        Me.btnBack.DefaultImageColor = CYVIRO.Common.DefaultImageColor.None
        Me.btnBack.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnBack.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnBack.DrawBGColor = False
        Me.btnBack.DropDownContextMenuStrip = Nothing
        Me.btnBack.ForeColor = System.Drawing.Color.White
        Me.btnBack.Highlight = True
        Me.btnBack.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnBack.Image = Nothing
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Selected = False
        Me.btnBack.ShowFocus = True
        Me.btnBack.Toggleable = False
        Me.btnBack.UseDarkStyle = True
        Me.btnBack.UseTPStyle = True
        '
        'btnSelectAll
        '
        resources.ApplyResources(Me.btnSelectAll, "btnSelectAll")
        Me.btnSelectAll.AntiAlias = False
        Me.btnSelectAll.AsHyperlink = False
        Me.btnSelectAll.AutoAdjustImageColor = True
        Me.btnSelectAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelectAll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSelectAll.ButtonAlpha = 255
        Me.btnSelectAll.CornerRadius = 7
        Me.btnSelectAll.DefaultImageColor = CYVIRO.Common.DefaultImageColor.None
        Me.btnSelectAll.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnSelectAll.DrawBGColor = False
        Me.btnSelectAll.DropDownContextMenuStrip = Nothing
        Me.btnSelectAll.ForeColor = System.Drawing.Color.White
        Me.btnSelectAll.Highlight = True
        Me.btnSelectAll.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSelectAll.Image = Nothing
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Selected = False
        Me.btnSelectAll.ShowFocus = True
        Me.btnSelectAll.Toggleable = False
        Me.btnSelectAll.UseDarkStyle = True
        Me.btnSelectAll.UseTPStyle = True
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.AntiAlias = False
        Me.btnBrowse.AsHyperlink = False
        Me.btnBrowse.AutoAdjustImageColor = True
        Me.btnBrowse.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnBrowse.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnBrowse.ButtonAlpha = 255
        Me.btnBrowse.CornerRadius = 7
        Me.btnBrowse.DefaultImageColor = CYVIRO.Common.DefaultImageColor.None
        Me.btnBrowse.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnBrowse.DrawBGColor = False
        Me.btnBrowse.DropDownContextMenuStrip = Nothing
        Me.btnBrowse.ForeColor = System.Drawing.Color.White
        Me.btnBrowse.Highlight = True
        Me.btnBrowse.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnBrowse.Image = Nothing
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Selected = False
        Me.btnBrowse.ShowFocus = True
        Me.btnBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBrowse.Toggleable = False
        Me.btnBrowse.UseDarkStyle = True
        Me.btnBrowse.UseTPStyle = True
        '
        'lblExport
        '
        resources.ApplyResources(Me.lblExport, "lblExport")
        Me.lblExport.BackColor = System.Drawing.Color.Transparent
        Me.lblExport.ForeColor = System.Drawing.Color.Black
        Me.lblExport.Name = "lblExport"
        '
        'lvwSessions
        '
        resources.ApplyResources(Me.lvwSessions, "lvwSessions")
        Me.lvwSessions.CheckBoxes = True
        Me.lvwSessions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwSessions.MultiSelect = False
        Me.lvwSessions.Name = "lvwSessions"
        Me.lvwSessions.UseCompatibleStateImageBehavior = False
        '
        'txtOutputDirectory
        '
        resources.ApplyResources(Me.txtOutputDirectory, "txtOutputDirectory")
        Me.txtOutputDirectory.Name = "txtOutputDirectory"
        '
        'frmExportSession
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.lblExport)
        Me.Controls.Add(Me.lvwSessions)
        Me.Controls.Add(Me.txtOutputDirectory)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportSession"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExport As CYVIRO.TTButton
    Friend WithEvents btnBack As CYVIRO.TTButton
    Friend WithEvents btnSelectAll As CYVIRO.TTButton
    Friend WithEvents btnBrowse As CYVIRO.TTButton
    Friend WithEvents lblExport As CYVIRO.TTLabel
    Friend WithEvents lvwSessions As System.Windows.Forms.ListView
    Friend WithEvents txtOutputDirectory As System.Windows.Forms.TextBox

End Class
