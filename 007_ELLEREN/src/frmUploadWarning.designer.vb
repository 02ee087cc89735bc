<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUploadWarning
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUploadWarning))
        Me.pnlUnregistered = New System.Windows.Forms.Panel()
        Me.lblUnregisteredWarning = New System.Windows.Forms.Label()
        Me.lstUnregisteredDetails = New System.Windows.Forms.ListBox()
        Me.pnlUnlicensed = New System.Windows.Forms.Panel()
        Me.lblUnlicensedWarning = New System.Windows.Forms.Label()
        Me.lstUnlicensedDetails = New System.Windows.Forms.ListBox()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New CYVIRO.TTButton()
        Me.btnOk = New CYVIRO.TTButton()
        Me.btnCopy = New CYVIRO.TTButton()
        Me.pnlUnregistered.SuspendLayout()
        Me.pnlUnlicensed.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUnregistered
        '
        Me.pnlUnregistered.Controls.Add(Me.lblUnregisteredWarning)
        Me.pnlUnregistered.Controls.Add(Me.lstUnregisteredDetails)
        resources.ApplyResources(Me.pnlUnregistered, "pnlUnregistered")
        Me.pnlUnregistered.Name = "pnlUnregistered"
        '
        'lblUnregisteredWarning
        '
        resources.ApplyResources(Me.lblUnregisteredWarning, "lblUnregisteredWarning")
        Me.lblUnregisteredWarning.Name = "lblUnregisteredWarning"
        '
        'lstUnregisteredDetails
        '
        resources.ApplyResources(Me.lstUnregisteredDetails, "lstUnregisteredDetails")
        Me.lstUnregisteredDetails.FormattingEnabled = True
        Me.lstUnregisteredDetails.Name = "lstUnregisteredDetails"
        '
        'pnlUnlicensed
        '
        Me.pnlUnlicensed.Controls.Add(Me.lblUnlicensedWarning)
        Me.pnlUnlicensed.Controls.Add(Me.lstUnlicensedDetails)
        resources.ApplyResources(Me.pnlUnlicensed, "pnlUnlicensed")
        Me.pnlUnlicensed.Name = "pnlUnlicensed"
        '
        'lblUnlicensedWarning
        '
        resources.ApplyResources(Me.lblUnlicensedWarning, "lblUnlicensedWarning")
        Me.lblUnlicensedWarning.Name = "lblUnlicensedWarning"
        '
        'lstUnlicensedDetails
        '
        resources.ApplyResources(Me.lstUnlicensedDetails, "lstUnlicensedDetails")
        Me.lstUnlicensedDetails.FormattingEnabled = True
        Me.lstUnlicensedDetails.Name = "lstUnlicensedDetails"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCopy)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOk)
        resources.ApplyResources(Me.pnlBottom, "pnlBottom")
        Me.pnlBottom.Name = "pnlBottom"
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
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
        Me.btnOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.AntiAlias = False
        Me.btnOk.AsHyperlink = False
        Me.btnOk.AutoAdjustImageColor = True
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnOk.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnOk.ButtonAlpha = 255
        Me.btnOk.CornerRadius = 7
        Me.btnOk.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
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
        'btnCopy
        '
        Me.btnCopy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnCopy, "btnCopy")
        Me.btnCopy.AntiAlias = False
        Me.btnCopy.AsHyperlink = False
        Me.btnCopy.AutoAdjustImageColor = True
        Me.btnCopy.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnCopy.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCopy.ButtonAlpha = 255
        Me.btnCopy.CornerRadius = 7
        Me.btnCopy.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnCopy.DrawBGColor = False
        Me.btnCopy.DropDownContextMenuStrip = Nothing
        Me.btnCopy.Highlight = True
        Me.btnCopy.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCopy.Image = Nothing
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Selected = False
        Me.btnCopy.ShowFocus = True
        Me.btnCopy.Toggleable = False
        Me.btnCopy.UseDarkStyle = True
        Me.btnCopy.UseTPStyle = True
        '
        'frmUploadWarning
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.pnlUnlicensed)
        Me.Controls.Add(Me.pnlUnregistered)
        Me.Controls.Add(Me.pnlBottom)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUploadWarning"
        Me.ShowIcon = False
        Me.pnlUnregistered.ResumeLayout(False)
        Me.pnlUnlicensed.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlUnregistered As System.Windows.Forms.Panel
    Friend WithEvents lblUnregisteredWarning As System.Windows.Forms.Label
    Friend WithEvents lstUnregisteredDetails As System.Windows.Forms.ListBox
    Friend WithEvents pnlUnlicensed As System.Windows.Forms.Panel
    Friend WithEvents lblUnlicensedWarning As System.Windows.Forms.Label
    Friend WithEvents lstUnlicensedDetails As System.Windows.Forms.ListBox
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnOk As CYVIRO.TTButton
    Friend WithEvents btnCopy As CYVIRO.TTButton
End Class
