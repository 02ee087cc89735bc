<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemoveSession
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemoveSession))
        Me.btnCancel = New CYVIRO.TTButton()
        Me.btnOk = New CYVIRO.TTButton()
        Me.lblRemove = New CYVIRO.TTLabel()
        Me.lblReove = New CYVIRO.TTLabel()
        Me.optDeleteSession = New System.Windows.Forms.RadioButton()
        Me.optRemoveSession = New System.Windows.Forms.RadioButton()
        Me.lblDescription = New CYVIRO.TTLabel()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Normal
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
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
        Me.btnCancel.UseDarkStyle = True
        Me.btnCancel.UseTPStyle = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.AntiAlias = False
        Me.btnOk.AsHyperlink = False
        Me.btnOk.AutoAdjustImageColor = True
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnOk.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnOk.ButtonAlpha = 255
        Me.btnOk.CornerRadius = 7
        Me.btnOk.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Normal
        Me.btnOk.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnOk.DrawBGColor = False
        Me.btnOk.DropDownContextMenuStrip = Nothing
        Me.btnOk.Highlight = True
        Me.btnOk.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnOk.Image = Nothing
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Selected = False
        Me.btnOk.ShowFocus = True
        Me.btnOk.Toggleable = False
        Me.btnOk.UseDarkStyle = True
        Me.btnOk.UseTPStyle = True
        '
        'lblRemove
        '
        resources.ApplyResources(Me.lblRemove, "lblRemove")
        Me.lblRemove.BackColor = System.Drawing.Color.Transparent
        Me.lblRemove.ForeColor = System.Drawing.Color.Black
        Me.lblRemove.Name = "lblRemove"
        '
        'lblReove
        '
        resources.ApplyResources(Me.lblReove, "lblReove")
        Me.lblReove.BackColor = System.Drawing.Color.Transparent
        Me.lblReove.ForeColor = System.Drawing.Color.Black
        Me.lblReove.Name = "lblReove"
        '
        'optDeleteSession
        '
        resources.ApplyResources(Me.optDeleteSession, "optDeleteSession")
        Me.optDeleteSession.BackColor = System.Drawing.Color.Transparent
        Me.optDeleteSession.ForeColor = System.Drawing.Color.Black
        Me.optDeleteSession.Name = "optDeleteSession"
        Me.optDeleteSession.TabStop = True
        Me.optDeleteSession.UseVisualStyleBackColor = False
        '
        'optRemoveSession
        '
        resources.ApplyResources(Me.optRemoveSession, "optRemoveSession")
        Me.optRemoveSession.BackColor = System.Drawing.Color.Transparent
        Me.optRemoveSession.Checked = True
        Me.optRemoveSession.ForeColor = System.Drawing.Color.Black
        Me.optRemoveSession.Name = "optRemoveSession"
        Me.optRemoveSession.TabStop = True
        Me.optRemoveSession.UseVisualStyleBackColor = False
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.ForeColor = System.Drawing.Color.Black
        Me.lblDescription.Name = "lblDescription"
        '
        'frmRemoveSession
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblRemove)
        Me.Controls.Add(Me.lblReove)
        Me.Controls.Add(Me.optDeleteSession)
        Me.Controls.Add(Me.optRemoveSession)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRemoveSession"
        Me.ShowIcon = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnOk As CYVIRO.TTButton
    Friend WithEvents lblRemove As CYVIRO.TTLabel
    Friend WithEvents lblReove As CYVIRO.TTLabel
    Friend WithEvents optDeleteSession As System.Windows.Forms.RadioButton
    Friend WithEvents optRemoveSession As System.Windows.Forms.RadioButton
    Friend WithEvents lblDescription As CYVIRO.TTLabel
End Class
