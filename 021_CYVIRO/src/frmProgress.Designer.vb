<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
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
        Me.pnlMain = New CYVIRO.TTGradientPanel()
        Me.btnCancel = New CYVIRO.TTButton()
        Me.pnlTop = New CYVIRO.TTGradientPanel()
        Me.pnlProgressBar = New System.Windows.Forms.Panel()
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.lblProgressText = New CYVIRO.TTLabel()
        Me.pnlMain.SuspendLayout()
        Me.pnlProgressBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.pnlMain.Blend = False
        Me.pnlMain.BlendFactors = New Single() {0.0!, 0.3!, 0.7!, 1.0!}
        Me.pnlMain.BlendPositions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        Me.pnlMain.Border = True
        Me.pnlMain.BorderColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.pnlMain.BorderEdges = New Boolean() {True, True, True, True}
        Me.pnlMain.BorderThickness = 1
        Me.pnlMain.Color1 = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pnlMain.Color2 = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Controls.Add(Me.pnlProgressBar)
        Me.pnlMain.Controls.Add(Me.lblProgressText)
        Me.pnlMain.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.pnlMain.Location = New System.Drawing.Point(1, 1)
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Radius = 0
        Me.pnlMain.Size = New System.Drawing.Size(402, 128)
        Me.pnlMain.TabIndex = 3
        Me.pnlMain.UseGradient = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.ButtonText = "Cancel"
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = Common.DefaultImageColor.Black
        Me.btnCancel.DrawBGColor = False
        Me.btnCancel.DropDownContextMenuStrip = Nothing
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Highlight = True
        Me.btnCancel.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCancel.Image = Nothing
        Me.btnCancel.Location = New System.Drawing.Point(317, 99)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Selected = False
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Toggleable = False
        Me.btnCancel.UseDarkStyle = False
        Me.btnCancel.UseTPStyle = True
        Me.btnCancel.Visible = False
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.Blend = False
        Me.pnlTop.BlendFactors = New Single() {0.0!, 0.3!, 0.7!, 1.0!}
        Me.pnlTop.BlendPositions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        Me.pnlTop.Border = True
        Me.pnlTop.BorderColor = System.Drawing.Color.Black
        Me.pnlTop.BorderEdges = New Boolean() {False, False, False, True}
        Me.pnlTop.BorderThickness = 1
        Me.pnlTop.Color1 = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.pnlTop.Color2 = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.pnlTop.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.pnlTop.Location = New System.Drawing.Point(-1, -1)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Radius = 0
        Me.pnlTop.Size = New System.Drawing.Size(404, 19)
        Me.pnlTop.TabIndex = 0
        Me.pnlTop.UseGradient = True
        '
        'pnlProgressBar
        '
        Me.pnlProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlProgressBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.pnlProgressBar.Controls.Add(Me.PBar)
        Me.pnlProgressBar.Location = New System.Drawing.Point(19, 41)
        Me.pnlProgressBar.Name = "pnlProgressBar"
        Me.pnlProgressBar.Size = New System.Drawing.Size(373, 20)
        Me.pnlProgressBar.TabIndex = 4
        '
        'PBar
        '
        Me.PBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.PBar.Location = New System.Drawing.Point(1, 1)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(372, 19)
        Me.PBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.PBar.TabIndex = 0
        '
        'lblProgressText
        '
        Me.lblProgressText.AutoSize = True
        Me.lblProgressText.BackColor = System.Drawing.Color.Transparent
        Me.lblProgressText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgressText.ForeColor = System.Drawing.Color.Black
        Me.lblProgressText.Location = New System.Drawing.Point(15, 73)
        Me.lblProgressText.Name = "lblProgressText"
        Me.lblProgressText.Size = New System.Drawing.Size(106, 16)
        Me.lblProgressText.TabIndex = 1
        Me.lblProgressText.Text = "Loading Report..."
        '
        'frmProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(404, 131)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgress"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlProgressBar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgressText As CYVIRO.TTLabel
    Friend WithEvents pnlMain As CYVIRO.TTGradientPanel
    Friend WithEvents pnlProgressBar As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As CYVIRO.TTGradientPanel
    Friend WithEvents btnCancel As TTButton
End Class
