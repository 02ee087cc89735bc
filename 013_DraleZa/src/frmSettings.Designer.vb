<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.pnlSections = New System.Windows.Forms.Panel()
        Me.lbxSections = New System.Windows.Forms.ListBox()
        Me.btnRestoreAllDefaults = New CYVIRO.TTButton()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.btnClose = New CYVIRO.TTButton()
        Me.btnRestoreCurrentDefaults = New CYVIRO.TTButton()
        Me.pnlSections.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSections
        '
        resources.ApplyResources(Me.pnlSections, "pnlSections")
        Me.pnlSections.BackColor = System.Drawing.Color.White
        Me.pnlSections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSections.Controls.Add(Me.lbxSections)
        Me.pnlSections.Name = "pnlSections"
        '
        'lbxSections
        '
        resources.ApplyResources(Me.lbxSections, "lbxSections")
        Me.lbxSections.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbxSections.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lbxSections.ForeColor = System.Drawing.Color.FromArgb(CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbxSections.FormattingEnabled = True
        Me.lbxSections.Items.AddRange(New Object() {resources.GetString("lbxSections.Items"), resources.GetString("lbxSections.Items1"), resources.GetString("lbxSections.Items2"), resources.GetString("lbxSections.Items3"), resources.GetString("lbxSections.Items4")})
        Me.lbxSections.Name = "lbxSections"
        '
        'btnRestoreAllDefaults
        '
        resources.ApplyResources(Me.btnRestoreAllDefaults, "btnRestoreAllDefaults")
        Me.btnRestoreAllDefaults.AntiAlias = False
        Me.btnRestoreAllDefaults.AsHyperlink = False
        Me.btnRestoreAllDefaults.AutoAdjustImageColor = True
        Me.btnRestoreAllDefaults.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnRestoreAllDefaults.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnRestoreAllDefaults.ButtonAlpha = 255
        Me.btnRestoreAllDefaults.CornerRadius = 7
        Me.btnRestoreAllDefaults.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Blue
        Me.btnRestoreAllDefaults.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnRestoreAllDefaults.DrawBGColor = False
        Me.btnRestoreAllDefaults.DropDownContextMenuStrip = Nothing
        Me.btnRestoreAllDefaults.Highlight = True
        Me.btnRestoreAllDefaults.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnRestoreAllDefaults.Image = Nothing
        Me.btnRestoreAllDefaults.Name = "btnRestoreAllDefaults"
        Me.btnRestoreAllDefaults.Selected = False
        Me.btnRestoreAllDefaults.ShowFocus = True
        Me.btnRestoreAllDefaults.Toggleable = False
        Me.btnRestoreAllDefaults.UseDarkStyle = False
        Me.btnRestoreAllDefaults.UseTPStyle = True
        '
        'pnlMain
        '
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMain.Name = "pnlMain"
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.AntiAlias = False
        Me.btnClose.AsHyperlink = False
        Me.btnClose.AutoAdjustImageColor = True
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnClose.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClose.ButtonAlpha = 255
        Me.btnClose.CornerRadius = 7
        Me.btnClose.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Blue
        Me.btnClose.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnClose.DrawBGColor = False
        Me.btnClose.DropDownContextMenuStrip = Nothing
        Me.btnClose.Highlight = True
        Me.btnClose.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnClose.Image = Nothing
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Selected = False
        Me.btnClose.ShowFocus = True
        Me.btnClose.Toggleable = False
        Me.btnClose.UseDarkStyle = False
        Me.btnClose.UseTPStyle = True
        '
        'btnRestoreCurrentDefaults
        '
        resources.ApplyResources(Me.btnRestoreCurrentDefaults, "btnRestoreCurrentDefaults")
        Me.btnRestoreCurrentDefaults.AntiAlias = False
        Me.btnRestoreCurrentDefaults.AsHyperlink = False
        Me.btnRestoreCurrentDefaults.AutoAdjustImageColor = True
        Me.btnRestoreCurrentDefaults.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnRestoreCurrentDefaults.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnRestoreCurrentDefaults.ButtonAlpha = 255
        Me.btnRestoreCurrentDefaults.CornerRadius = 7
        Me.btnRestoreCurrentDefaults.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Blue
        Me.btnRestoreCurrentDefaults.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnRestoreCurrentDefaults.DrawBGColor = False
        Me.btnRestoreCurrentDefaults.DropDownContextMenuStrip = Nothing
        Me.btnRestoreCurrentDefaults.Highlight = True
        Me.btnRestoreCurrentDefaults.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnRestoreCurrentDefaults.Image = Nothing
        Me.btnRestoreCurrentDefaults.Name = "btnRestoreCurrentDefaults"
        Me.btnRestoreCurrentDefaults.Selected = False
        Me.btnRestoreCurrentDefaults.ShowFocus = True
        Me.btnRestoreCurrentDefaults.Toggleable = False
        Me.btnRestoreCurrentDefaults.UseDarkStyle = False
        Me.btnRestoreCurrentDefaults.UseTPStyle = True
        '
        'frmSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Controls.Add(Me.btnRestoreCurrentDefaults)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRestoreAllDefaults)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlSections)
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.pnlSections.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents pnlSections As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents btnRestoreAllDefaults As CYVIRO.TTButton
    Friend WithEvents btnClose As CYVIRO.TTButton
    Friend WithEvents lbxSections As System.Windows.Forms.ListBox
    Friend WithEvents btnRestoreCurrentDefaults As CYVIRO.TTButton
End Class
