<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTExceptionForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTExceptionForm))
        Me.btnContinue = New CYVIRO.TTButton()
        Me.btnExit = New CYVIRO.TTButton()
        Me.lblError = New CYVIRO.TTLabel()
        Me.btnDetails = New CYVIRO.TTButton()
        Me.txtDetails = New System.Windows.Forms.TextBox()
        Me.pnlMain = New CYVIRO.TTPanel()
        Me.pnlDetails = New CYVIRO.TTPanel()
        Me.pnlMidLayer = New System.Windows.Forms.Panel()
        Me.lnkCopyDetails = New System.Windows.Forms.LinkLabel()
        Me.pnlMain.SuspendLayout()
        Me.pnlDetails.SuspendLayout()
        Me.pnlMidLayer.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnContinue
        '
        Me.btnContinue.AntiAlias = False
        Me.btnContinue.AsHyperlink = False
        Me.btnContinue.AutoAdjustImageColor = True
        Me.btnContinue.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnContinue.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnContinue.ButtonAlpha = 255
        resources.ApplyResources(Me.btnContinue, "btnContinue")
        Me.btnContinue.CornerRadius = 7
        Me.btnContinue.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnContinue.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnContinue.DrawBGColor = False
        Me.btnContinue.DropDownContextMenuStrip = Nothing
        Me.btnContinue.ForeColor = System.Drawing.Color.White
        Me.btnContinue.Highlight = True
        Me.btnContinue.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnContinue.Image = Nothing
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Selected = False
        Me.btnContinue.ShowFocus = True
        Me.btnContinue.Toggleable = False
        Me.btnContinue.UseDarkStyle = False
        Me.btnContinue.UseTPStyle = True
        '
        'btnExit
        '
        Me.btnExit.AntiAlias = False
        Me.btnExit.AsHyperlink = False
        Me.btnExit.AutoAdjustImageColor = True
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnExit.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExit.ButtonAlpha = 255
        resources.ApplyResources(Me.btnExit, "btnExit")
        Me.btnExit.CornerRadius = 7
        Me.btnExit.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnExit.DrawBGColor = False
        Me.btnExit.DropDownContextMenuStrip = Nothing
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Highlight = True
        Me.btnExit.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnExit.Image = Nothing
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Selected = False
        Me.btnExit.ShowFocus = True
        Me.btnExit.Toggleable = False
        Me.btnExit.UseDarkStyle = False
        Me.btnExit.UseTPStyle = True
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblError, "lblError")
        Me.lblError.ForeColor = System.Drawing.Color.Black
        Me.lblError.Name = "lblError"
        '
        'btnDetails
        '
        Me.btnDetails.AntiAlias = False
        Me.btnDetails.AsHyperlink = False
        Me.btnDetails.AutoAdjustImageColor = True
        Me.btnDetails.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnDetails.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDetails.ButtonAlpha = 255
        resources.ApplyResources(Me.btnDetails, "btnDetails")
        Me.btnDetails.CornerRadius = 7
        Me.btnDetails.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnDetails.DrawBGColor = False
        Me.btnDetails.DropDownContextMenuStrip = Nothing
        Me.btnDetails.ForeColor = System.Drawing.Color.White
        Me.btnDetails.Highlight = True
        Me.btnDetails.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnDetails.Image = Nothing
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Selected = False
        Me.btnDetails.ShowFocus = True
        Me.btnDetails.Toggleable = False
        Me.btnDetails.UseDarkStyle = False
        Me.btnDetails.UseTPStyle = True
        '
        'txtDetails
        '
        Me.txtDetails.BackColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.txtDetails, "txtDetails")
        Me.txtDetails.ForeColor = System.Drawing.Color.Black
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.ReadOnly = True
        '
        'pnlMain
        '
        Me.pnlMain.BorderColor = System.Drawing.Color.Gray
        Me.pnlMain.Controls.Add(Me.lnkCopyDetails)
        Me.pnlMain.Controls.Add(Me.lblError)
        Me.pnlMain.Controls.Add(Me.btnContinue)
        Me.pnlMain.Controls.Add(Me.btnDetails)
        Me.pnlMain.Controls.Add(Me.btnExit)
        Me.pnlMain.DrawCustomBorder = False
        Me.pnlMain.DrawGlossGradient = False
        Me.pnlMain.DrawPill = False
        Me.pnlMain.FillArea = False
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.PillFillColor = System.Drawing.Color.White
        Me.pnlMain.PillHeight = 8
        Me.pnlMain.PillText = Nothing
        Me.pnlMain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlDetails
        '
        Me.pnlDetails.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlDetails.BorderColor = System.Drawing.Color.Gray
        Me.pnlDetails.Controls.Add(Me.pnlMidLayer)
        Me.pnlDetails.DrawCustomBorder = False
        Me.pnlDetails.DrawGlossGradient = False
        Me.pnlDetails.DrawPill = True
        Me.pnlDetails.FillArea = True
        Me.pnlDetails.InvertDrawGradientFill = True
        resources.ApplyResources(Me.pnlDetails, "pnlDetails")
        Me.pnlDetails.Name = "pnlDetails"
        Me.pnlDetails.PillFillColor = System.Drawing.Color.White
        Me.pnlDetails.PillHeight = 207
        Me.pnlDetails.PillText = Nothing
        Me.pnlDetails.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlMidLayer
        '
        Me.pnlMidLayer.BackColor = System.Drawing.Color.White
        Me.pnlMidLayer.Controls.Add(Me.txtDetails)
        resources.ApplyResources(Me.pnlMidLayer, "pnlMidLayer")
        Me.pnlMidLayer.Name = "pnlMidLayer"
        '
        'lnkCopyDetails
        '
        resources.ApplyResources(Me.lnkCopyDetails, "lnkCopyDetails")
        Me.lnkCopyDetails.Name = "lnkCopyDetails"
        Me.lnkCopyDetails.TabStop = True
        '
        'TTExceptionForm
        '
        Me.AcceptButton = Me.btnExit
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnContinue
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlDetails)
        Me.Controls.Add(Me.pnlMain)
        Me.DrawGlossGradient = False
        Me.Name = "TTExceptionForm"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlDetails.ResumeLayout(False)
        Me.pnlMidLayer.ResumeLayout(False)
        Me.pnlMidLayer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnContinue As CYVIRO.TTButton
    Friend WithEvents btnExit As CYVIRO.TTButton
    Friend WithEvents lblError As CYVIRO.TTLabel
    Friend WithEvents btnDetails As CYVIRO.TTButton
    Friend WithEvents txtDetails As System.Windows.Forms.TextBox
    Friend WithEvents pnlMain As CYVIRO.TTPanel
    Friend WithEvents pnlDetails As TTPanel
    Friend WithEvents pnlMidLayer As Panel
    Friend WithEvents lnkCopyDetails As LinkLabel
End Class
