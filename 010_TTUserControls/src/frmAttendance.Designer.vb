<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAttendance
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAttendance))
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblChannel = New CYVIRO.TTLabel()
        Me.lblInstructions = New CYVIRO.TTLabel()
        Me.btnAbsent = New System.Windows.Forms.RadioButton()
        Me.btnAttended = New System.Windows.Forms.RadioButton()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnCancel = New CYVIRO.TTButton()
        Me.btnIncFont = New System.Windows.Forms.Button()
        Me.btnDecFont = New System.Windows.Forms.Button()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.btnClose = New CYVIRO.TTButton()
        Me.lstParticipants = New MultiColumnListBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrRefresh
        '
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblChannel)
        Me.Panel1.Controls.Add(Me.lblInstructions)
        Me.Panel1.Controls.Add(Me.btnAbsent)
        Me.Panel1.Controls.Add(Me.btnAttended)
        Me.Panel1.Controls.Add(Me.txtName)
        Me.Panel1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'lblChannel
        '
        resources.ApplyResources(Me.lblChannel, "lblChannel")
        Me.lblChannel.AutoEllipsis = True
        Me.lblChannel.ForeColor = System.Drawing.Color.Black
        Me.lblChannel.Name = "lblChannel"
        '
        'lblInstructions
        '
        resources.ApplyResources(Me.lblInstructions, "lblInstructions")
        Me.lblInstructions.AutoEllipsis = True
        Me.lblInstructions.ForeColor = System.Drawing.Color.Black
        Me.lblInstructions.Name = "lblInstructions"
        '
        'btnAbsent
        '
        resources.ApplyResources(Me.btnAbsent, "btnAbsent")
        Me.btnAbsent.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        Me.btnAbsent.Name = "btnAbsent"
        Me.btnAbsent.UseVisualStyleBackColor = False
        '
        'btnAttended
        '
        resources.ApplyResources(Me.btnAttended, "btnAttended")
        Me.btnAttended.AccessibleRole = System.Windows.Forms.AccessibleRole.RadioButton
        Me.btnAttended.Name = "btnAttended"
        Me.btnAttended.UseVisualStyleBackColor = False
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnIncFont)
        Me.Panel2.Controls.Add(Me.btnDecFont)
        Me.Panel2.Controls.Add(Me.lblFontSize)
        Me.Panel2.Controls.Add(Me.btnClose)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Auto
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
        Me.btnCancel.UseDarkStyle = False
        Me.btnCancel.UseTPStyle = True
        '
        'btnIncFont
        '
        resources.ApplyResources(Me.btnIncFont, "btnIncFont")
        Me.btnIncFont.Name = "btnIncFont"
        Me.btnIncFont.UseVisualStyleBackColor = True
        '
        'btnDecFont
        '
        resources.ApplyResources(Me.btnDecFont, "btnDecFont")
        Me.btnDecFont.Name = "btnDecFont"
        Me.btnDecFont.UseVisualStyleBackColor = True
        '
        'lblFontSize
        '
        resources.ApplyResources(Me.lblFontSize, "lblFontSize")
        Me.lblFontSize.Name = "lblFontSize"
        '
        'btnClose
        '
        Me.btnClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.AntiAlias = False
        Me.btnClose.AsHyperlink = False
        Me.btnClose.AutoAdjustImageColor = True
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnClose.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClose.ButtonAlpha = 255
        Me.btnClose.CornerRadius = 7
        Me.btnClose.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Auto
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
        'lstParticipants
        '
        resources.ApplyResources(Me.lstParticipants, "lstParticipants")
        Me.lstParticipants.AccessibleRole = System.Windows.Forms.AccessibleRole.List
        Me.lstParticipants.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstParticipants.Name = "lstParticipants"
        '
        'frmAttendance
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.lstParticipants)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmAttendance"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents lstParticipants As MultiColumnListBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblChannel As CYVIRO.TTLabel
    Friend WithEvents lblInstructions As CYVIRO.TTLabel
    Friend WithEvents btnAbsent As RadioButton
    Friend WithEvents btnAttended As RadioButton
    Friend WithEvents txtName As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnIncFont As Button
    Friend WithEvents btnDecFont As Button
    Friend WithEvents lblFontSize As Label
    Friend WithEvents btnClose As CYVIRO.TTButton
End Class
