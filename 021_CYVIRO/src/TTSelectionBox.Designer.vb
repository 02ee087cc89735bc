<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTSelectionBox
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
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.pnlSpacer = New System.Windows.Forms.Panel()
        Me.lblDescription = New CYVIRO.TTLabel()
        Me.lblPrompt = New CYVIRO.TTLabel()
        Me.cboInput = New System.Windows.Forms.ComboBox()
        Me.btnOK = New TurningControls.StandardButton()
        Me.btnCancel = New TurningControls.StandardButton()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Controls.Add(Me.pnlSpacer)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Location = New System.Drawing.Point(-1, 59)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.pnlButtons.Size = New System.Drawing.Size(180, 35)
        Me.pnlButtons.TabIndex = 14
        '
        'pnlSpacer
        '
        Me.pnlSpacer.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSpacer.Location = New System.Drawing.Point(72, 5)
        Me.pnlSpacer.Name = "pnlSpacer"
        Me.pnlSpacer.Size = New System.Drawing.Size(14, 25)
        Me.pnlSpacer.TabIndex = 14
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.Color.Black
        Me.lblDescription.Location = New System.Drawing.Point(13, 9)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(115, 13)
        Me.lblDescription.TabIndex = 6
        Me.lblDescription.Text = "Description goes here."
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.AutoSize = True
        Me.lblPrompt.BackColor = System.Drawing.Color.Transparent
        Me.lblPrompt.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrompt.ForeColor = System.Drawing.Color.Black
        Me.lblPrompt.Location = New System.Drawing.Point(13, 34)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(44, 13)
        Me.lblPrompt.TabIndex = 15
        Me.lblPrompt.Text = "Prompt"
        '
        'cboInput
        '
        Me.cboInput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInput.FormattingEnabled = True
        Me.cboInput.Location = New System.Drawing.Point(58, 31)
        Me.cboInput.Name = "cboInput"
        Me.cboInput.Size = New System.Drawing.Size(121, 21)
        Me.cboInput.TabIndex = 16
        '
        'btnOK
        '
        Me.btnOK.AutoSize = True
        Me.btnOK.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnOK.ButtonStyle = TurningControls.TurningButtonStyle.Normal
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnOK.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnOK.IncludePadding = True
        Me.btnOK.Location = New System.Drawing.Point(0, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Padding = New System.Windows.Forms.Padding(14, 1, 14, 1)
        Me.btnOK.Size = New System.Drawing.Size(72, 25)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = My.Resources.Localization.Ok
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.AutoSize = True
        Me.btnCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCancel.ButtonStyle = TurningControls.TurningButtonStyle.Normal
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnCancel.IncludePadding = True
        Me.btnCancel.Location = New System.Drawing.Point(86, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Padding = New System.Windows.Forms.Padding(14, 1, 14, 1)
        Me.btnCancel.Size = New System.Drawing.Size(94, 25)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = My.Resources.Localization.Cancel
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TTSelectionBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(188, 103)
        Me.Controls.Add(Me.cboInput)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.pnlButtons)
        Me.DrawGlossGradient = False
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InvertDrawGradientFill = True
        Me.KeyPreview = True
        Me.Name = "TTSelectionBox"
        Me.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnOK As TurningControls.StandardButton
    Friend WithEvents pnlSpacer As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As TurningControls.StandardButton
    Friend WithEvents lblDescription As CYVIRO.TTLabel
    Friend WithEvents lblPrompt As CYVIRO.TTLabel
    Friend WithEvents cboInput As System.Windows.Forms.ComboBox
End Class
