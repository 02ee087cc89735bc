Namespace Global.CYVIRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEULA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEULA))
        Me.chkAccept = New System.Windows.Forms.CheckBox()
        Me.btnDecline = New CYVIRO.TTButton()
        Me.btnAcceptClose = New CYVIRO.TTButton()
        Me.btnPrint = New CYVIRO.TTButton()
        Me.webEula = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'chkAccept
        '
        resources.ApplyResources(Me.chkAccept, "chkAccept")
        Me.chkAccept.Name = "chkAccept"
        Me.chkAccept.UseVisualStyleBackColor = True
        '
        'btnDecline
        '
        resources.ApplyResources(Me.btnDecline, "btnDecline")
        Me.btnDecline.AntiAlias = False
        Me.btnDecline.AsHyperlink = False
        Me.btnDecline.AutoAdjustImageColor = True
        Me.btnDecline.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnDecline.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDecline.ButtonAlpha = 255
        Me.btnDecline.CornerRadius = 7
        Me.btnDecline.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Auto
        Me.btnDecline.DrawBGColor = False
        Me.btnDecline.DropDownContextMenuStrip = Nothing
        Me.btnDecline.Highlight = True
        Me.btnDecline.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnDecline.Image = Nothing
        Me.btnDecline.Name = "btnDecline"
        Me.btnDecline.Selected = False
        Me.btnDecline.ShowFocus = True
        Me.btnDecline.Toggleable = False
        Me.btnDecline.UseDarkStyle = False
        Me.btnDecline.UseTPStyle = True
        '
        'btnAcceptClose
        '
        resources.ApplyResources(Me.btnAcceptClose, "btnAcceptClose")
        Me.btnAcceptClose.AntiAlias = False
        Me.btnAcceptClose.AsHyperlink = False
        Me.btnAcceptClose.AutoAdjustImageColor = True
        Me.btnAcceptClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAcceptClose.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAcceptClose.ButtonAlpha = 255
        Me.btnAcceptClose.CornerRadius = 7
        Me.btnAcceptClose.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Auto
        Me.btnAcceptClose.DrawBGColor = False
        Me.btnAcceptClose.DropDownContextMenuStrip = Nothing
        Me.btnAcceptClose.Highlight = True
        Me.btnAcceptClose.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAcceptClose.Image = Nothing
        Me.btnAcceptClose.Name = "btnAcceptClose"
        Me.btnAcceptClose.Selected = False
        Me.btnAcceptClose.ShowFocus = True
        Me.btnAcceptClose.Toggleable = False
        Me.btnAcceptClose.UseDarkStyle = False
        Me.btnAcceptClose.UseTPStyle = True
        '
        'btnPrint
        '
        Me.btnPrint.AntiAlias = False
        Me.btnPrint.AsHyperlink = False
        Me.btnPrint.AutoAdjustImageColor = True
        Me.btnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnPrint.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPrint.ButtonAlpha = 255
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.CornerRadius = 7
        Me.btnPrint.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Auto
        Me.btnPrint.DrawBGColor = False
        Me.btnPrint.DropDownContextMenuStrip = Nothing
        Me.btnPrint.Highlight = True
        Me.btnPrint.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnPrint.Image = Nothing
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Selected = False
        Me.btnPrint.ShowFocus = True
        Me.btnPrint.Toggleable = False
        Me.btnPrint.UseDarkStyle = False
        Me.btnPrint.UseTPStyle = True
        '
        'webEula
        '
        Me.webEula.AllowWebBrowserDrop = False
        resources.ApplyResources(Me.webEula, "webEula")
        Me.webEula.Name = "webEula"
        '
        'frmEULA
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.webEula)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnAcceptClose)
        Me.Controls.Add(Me.btnDecline)
        Me.Controls.Add(Me.chkAccept)
        Me.Name = "frmEULA"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAccept As System.Windows.Forms.CheckBox
    Friend WithEvents btnDecline As CYVIRO.TTButton
    Friend WithEvents btnAcceptClose As CYVIRO.TTButton
    Friend WithEvents btnPrint As CYVIRO.TTButton
    Friend WithEvents webEula As System.Windows.Forms.WebBrowser

End Class
End Namespace
