<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCountdown
    Inherits CYVIRO.PillBoxForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCountdown))
        Me.btnClose = New CYVIRO.TTButton()
        Me.gbSubtract = New CYVIRO.TTGroupBox()
        Me.btnSubtract = New CYVIRO.TTButton()
        Me.gbAdd = New CYVIRO.TTGroupBox()
        Me.btnAdd = New CYVIRO.TTButton()
        Me.gbPausePlay = New CYVIRO.TTGroupBox()
        Me.btnStartStop = New CYVIRO.TTButton()
        Me.gbPoll = New CYVIRO.TTGroupBox()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.gbSubtract.SuspendLayout()
        Me.gbAdd.SuspendLayout()
        Me.gbPausePlay.SuspendLayout()
        Me.gbPoll.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.AntiAlias = False
        Me.btnClose.AsHyperlink = False
        Me.btnClose.AutoAdjustImageColor = True
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClose.ButtonAlpha = 0
        Me.btnClose.CornerRadius = 7
        Me.btnClose.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnClose.DrawBGColor = False
        Me.btnClose.DropDownContextMenuStrip = Nothing
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Highlight = True
        Me.btnClose.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Selected = False
        Me.btnClose.ShowBorder = False
        Me.btnClose.ShowFocus = False
        Me.btnClose.Toggleable = False
        Me.btnClose.UseDarkStyle = False
        Me.btnClose.UseTPStyle = False
        '
        'gbSubtract
        '
        Me.gbSubtract.BackColor = System.Drawing.Color.Transparent
        Me.gbSubtract.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.gbSubtract.BorderThickness = 1
        Me.gbSubtract.BoxColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.gbSubtract.Controls.Add(Me.btnSubtract)
        Me.gbSubtract.CornerRadius = 8
        Me.gbSubtract.DrawGradientBox = False
        resources.ApplyResources(Me.gbSubtract, "gbSubtract")
        Me.gbSubtract.GradientColor1 = System.Drawing.Color.Empty
        Me.gbSubtract.GradientColor2 = System.Drawing.Color.Empty
        Me.gbSubtract.Name = "gbSubtract"
        Me.gbSubtract.TabStop = False
        Me.gbSubtract.TextBackColor = System.Drawing.Color.White
        Me.gbSubtract.TitleInBorder = False
        '
        'btnSubtract
        '
        Me.btnSubtract.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnSubtract, "btnSubtract")
        Me.btnSubtract.AntiAlias = False
        Me.btnSubtract.AsHyperlink = False
        Me.btnSubtract.AutoAdjustImageColor = True
        Me.btnSubtract.BackColor = System.Drawing.Color.Transparent
        Me.btnSubtract.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.btnSubtract.ButtonAlpha = 0
        Me.btnSubtract.CornerRadius = 7
        Me.btnSubtract.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnSubtract.DrawBGColor = False
        Me.btnSubtract.DropDownContextMenuStrip = Nothing
        Me.btnSubtract.ForeColor = System.Drawing.Color.White
        Me.btnSubtract.Highlight = True
        Me.btnSubtract.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnSubtract.Image = CType(resources.GetObject("btnSubtract.Image"), System.Drawing.Image)
        Me.btnSubtract.Name = "btnSubtract"
        Me.btnSubtract.Selected = False
        Me.btnSubtract.ShowBorder = False
        Me.btnSubtract.ShowFocus = False
        Me.btnSubtract.Toggleable = False
        Me.btnSubtract.UseDarkStyle = False
        Me.btnSubtract.UseTPStyle = False
        '
        'gbAdd
        '
        Me.gbAdd.BackColor = System.Drawing.Color.Transparent
        Me.gbAdd.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.gbAdd.BorderThickness = 1
        Me.gbAdd.BoxColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.gbAdd.Controls.Add(Me.btnAdd)
        Me.gbAdd.CornerRadius = 8
        Me.gbAdd.DrawGradientBox = False
        resources.ApplyResources(Me.gbAdd, "gbAdd")
        Me.gbAdd.GradientColor1 = System.Drawing.Color.Empty
        Me.gbAdd.GradientColor2 = System.Drawing.Color.Empty
        Me.gbAdd.Name = "gbAdd"
        Me.gbAdd.TabStop = False
        Me.gbAdd.TextBackColor = System.Drawing.Color.White
        Me.gbAdd.TitleInBorder = False
        '
        'btnAdd
        '
        Me.btnAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.AntiAlias = False
        Me.btnAdd.AsHyperlink = False
        Me.btnAdd.AutoAdjustImageColor = True
        Me.btnAdd.BackColor = System.Drawing.Color.Transparent
        Me.btnAdd.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.btnAdd.ButtonAlpha = 0
        Me.btnAdd.CornerRadius = 7
        Me.btnAdd.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnAdd.DrawBGColor = False
        Me.btnAdd.DropDownContextMenuStrip = Nothing
        Me.btnAdd.ForeColor = System.Drawing.Color.White
        Me.btnAdd.Highlight = True
        Me.btnAdd.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Selected = False
        Me.btnAdd.ShowBorder = False
        Me.btnAdd.ShowFocus = False
        Me.btnAdd.Toggleable = False
        Me.btnAdd.UseDarkStyle = False
        Me.btnAdd.UseTPStyle = False
        '
        'gbPausePlay
        '
        Me.gbPausePlay.BackColor = System.Drawing.Color.Transparent
        Me.gbPausePlay.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.gbPausePlay.BorderThickness = 1
        Me.gbPausePlay.BoxColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.gbPausePlay.Controls.Add(Me.btnStartStop)
        Me.gbPausePlay.CornerRadius = 8
        Me.gbPausePlay.DrawGradientBox = False
        resources.ApplyResources(Me.gbPausePlay, "gbPausePlay")
        Me.gbPausePlay.GradientColor1 = System.Drawing.Color.Empty
        Me.gbPausePlay.GradientColor2 = System.Drawing.Color.Empty
        Me.gbPausePlay.Name = "gbPausePlay"
        Me.gbPausePlay.TabStop = False
        Me.gbPausePlay.TextBackColor = System.Drawing.Color.White
        Me.gbPausePlay.TitleInBorder = False
        '
        'btnStartStop
        '
        Me.btnStartStop.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnStartStop, "btnStartStop")
        Me.btnStartStop.AntiAlias = False
        Me.btnStartStop.AsHyperlink = False
        Me.btnStartStop.AutoAdjustImageColor = True
        Me.btnStartStop.BackColor = System.Drawing.Color.Transparent
        Me.btnStartStop.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.btnStartStop.ButtonAlpha = 0
        Me.btnStartStop.CornerRadius = 7
        Me.btnStartStop.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnStartStop.DrawBGColor = False
        Me.btnStartStop.DropDownContextMenuStrip = Nothing
        Me.btnStartStop.ForeColor = System.Drawing.Color.White
        Me.btnStartStop.Highlight = True
        Me.btnStartStop.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnStartStop.Image = CType(resources.GetObject("btnStartStop.Image"), System.Drawing.Image)
        Me.btnStartStop.Name = "btnStartStop"
        Me.btnStartStop.Selected = False
        Me.btnStartStop.ShowBorder = False
        Me.btnStartStop.ShowFocus = False
        Me.btnStartStop.Toggleable = False
        Me.btnStartStop.UseDarkStyle = False
        Me.btnStartStop.UseTPStyle = False
        '
        'gbPoll
        '
        Me.gbPoll.BackColor = System.Drawing.Color.Transparent
        Me.gbPoll.BorderColor = System.Drawing.Color.Black
        Me.gbPoll.BorderThickness = 1
        Me.gbPoll.BoxColor = System.Drawing.Color.Empty
        Me.gbPoll.Controls.Add(Me.lblTime)
        Me.gbPoll.CornerRadius = 8
        Me.gbPoll.DrawGradientBox = False
        resources.ApplyResources(Me.gbPoll, "gbPoll")
        Me.gbPoll.GradientColor1 = System.Drawing.Color.Empty
        Me.gbPoll.GradientColor2 = System.Drawing.Color.Empty
        Me.gbPoll.Name = "gbPoll"
        Me.gbPoll.TabStop = False
        Me.gbPoll.TextBackColor = System.Drawing.Color.White
        Me.gbPoll.TitleInBorder = False
        '
        'lblTime
        '
        resources.ApplyResources(Me.lblTime, "lblTime")
        Me.lblTime.BackColor = System.Drawing.Color.Transparent
        Me.lblTime.ForeColor = System.Drawing.Color.White
        Me.lblTime.Name = "lblTime"
        '
        'frmCountdown
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbSubtract)
        Me.Controls.Add(Me.gbAdd)
        Me.Controls.Add(Me.gbPausePlay)
        Me.Controls.Add(Me.gbPoll)
        Me.DrawPill = False
        Me.EnableGradient = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.FormTitle = "Temporizador de cuenta regresiva"
        Me.Name = "frmCountdown"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.gbSubtract.ResumeLayout(False)
        Me.gbAdd.ResumeLayout(False)
        Me.gbPausePlay.ResumeLayout(False)
        Me.gbPoll.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents btnStartStop As CYVIRO.TTButton
    Friend WithEvents btnAdd As CYVIRO.TTButton
    Friend WithEvents btnSubtract As CYVIRO.TTButton
    Friend WithEvents gbPoll As CYVIRO.TTGroupBox
    Friend WithEvents gbPausePlay As CYVIRO.TTGroupBox
    Friend WithEvents gbAdd As CYVIRO.TTGroupBox
    Friend WithEvents gbSubtract As CYVIRO.TTGroupBox
    Friend WithEvents btnClose As CYVIRO.TTButton

End Class
