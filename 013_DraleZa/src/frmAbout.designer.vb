#Region "Imports"
Imports CYVIRO
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.btnCheckForUpdates = New CYVIRO.TTButton()
        Me.lblDraleZa = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.pbTPLogo = New System.Windows.Forms.PictureBox()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.btnAnalytics = New CYVIRO.TTButton()
        Me.llAlvaTra = New System.Windows.Forms.LinkLabel()
        Me.pbTechLogo = New System.Windows.Forms.PictureBox()
        Me.lblAcknowledgmentsLabel = New System.Windows.Forms.Label()
        Me.btnLicenseAgreement = New CYVIRO.TTButton()
        Me.lblAcknowledgments = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.pnlLeft.SuspendLayout()
        CType(Me.pbTPLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRight.SuspendLayout()
        CType(Me.pbTechLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCheckForUpdates
        '
        resources.ApplyResources(Me.btnCheckForUpdates, "btnCheckForUpdates")
        Me.btnCheckForUpdates.AntiAlias = False
        Me.btnCheckForUpdates.AsHyperlink = False
        Me.btnCheckForUpdates.AutoAdjustImageColor = True
        Me.btnCheckForUpdates.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCheckForUpdates.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCheckForUpdates.ButtonAlpha = 255
        Me.btnCheckForUpdates.CornerRadius = 7
        Me.btnCheckForUpdates.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnCheckForUpdates.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnCheckForUpdates.DrawBGColor = False
        Me.btnCheckForUpdates.DropDownContextMenuStrip = Nothing
        Me.btnCheckForUpdates.Highlight = True
        Me.btnCheckForUpdates.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCheckForUpdates.Image = Nothing
        Me.btnCheckForUpdates.Name = "btnCheckForUpdates"
        Me.btnCheckForUpdates.Selected = False
        Me.btnCheckForUpdates.ShowFocus = True
        Me.btnCheckForUpdates.Toggleable = False
        Me.btnCheckForUpdates.UseDarkStyle = False
        Me.btnCheckForUpdates.UseTPStyle = True
        '
        'lblDraleZa
        '
        resources.ApplyResources(Me.lblDraleZa, "lblDraleZa")
        Me.lblDraleZa.BackColor = System.Drawing.Color.Transparent
        Me.lblDraleZa.Name = "lblDraleZa"
        '
        'lblVersion
        '
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Name = "lblVersion"
        '
        'lblLanguage
        '
        resources.ApplyResources(Me.lblLanguage, "lblLanguage")
        Me.lblLanguage.BackColor = System.Drawing.Color.Transparent
        Me.lblLanguage.Name = "lblLanguage"
        '
        'pnlLeft
        '
        resources.ApplyResources(Me.pnlLeft, "pnlLeft")
        Me.pnlLeft.Controls.Add(Me.pbTPLogo)
        Me.pnlLeft.Controls.Add(Me.lblDraleZa)
        Me.pnlLeft.Controls.Add(Me.lblLanguage)
        Me.pnlLeft.Controls.Add(Me.lblVersion)
        Me.pnlLeft.Name = "pnlLeft"
        '
        'pbTPLogo
        '
        resources.ApplyResources(Me.pbTPLogo, "pbTPLogo")
        Me.pbTPLogo.BackColor = System.Drawing.Color.Transparent
        Me.pbTPLogo.Image = Global.DraleZa.My.Resources.Resources.DraleZa_2012_256
        Me.pbTPLogo.Name = "pbTPLogo"
        Me.pbTPLogo.TabStop = False
        '
        'pnlRight
        '
        resources.ApplyResources(Me.pnlRight, "pnlRight")
        Me.pnlRight.Controls.Add(Me.btnAnalytics)
        Me.pnlRight.Controls.Add(Me.llAlvaTra)
        Me.pnlRight.Controls.Add(Me.pbTechLogo)
        Me.pnlRight.Controls.Add(Me.lblAcknowledgmentsLabel)
        Me.pnlRight.Controls.Add(Me.btnLicenseAgreement)
        Me.pnlRight.Controls.Add(Me.lblAcknowledgments)
        Me.pnlRight.Controls.Add(Me.lblCopyright)
        Me.pnlRight.Controls.Add(Me.btnCheckForUpdates)
        Me.pnlRight.Name = "pnlRight"
        '
        'btnAnalytics
        '
        resources.ApplyResources(Me.btnAnalytics, "btnAnalytics")
        Me.btnAnalytics.AntiAlias = False
        Me.btnAnalytics.AsHyperlink = False
        Me.btnAnalytics.AutoAdjustImageColor = True
        Me.btnAnalytics.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAnalytics.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAnalytics.ButtonAlpha = 255
        Me.btnAnalytics.CornerRadius = 7
        Me.btnAnalytics.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnAnalytics.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnAnalytics.DrawBGColor = False
        Me.btnAnalytics.DropDownContextMenuStrip = Nothing
        Me.btnAnalytics.Highlight = True
        Me.btnAnalytics.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAnalytics.Image = Nothing
        Me.btnAnalytics.Name = "btnAnalytics"
        Me.btnAnalytics.Selected = False
        Me.btnAnalytics.ShowFocus = True
        Me.btnAnalytics.Toggleable = False
        Me.btnAnalytics.UseDarkStyle = False
        Me.btnAnalytics.UseTPStyle = True
        '
        'llAlvaTra
        '
        resources.ApplyResources(Me.llAlvaTra, "llAlvaTra")
        Me.llAlvaTra.BackColor = System.Drawing.Color.Transparent
        Me.llAlvaTra.Name = "llAlvaTra"
        Me.llAlvaTra.TabStop = True
        '
        'pbTechLogo
        '
        resources.ApplyResources(Me.pbTechLogo, "pbTechLogo")
        Me.pbTechLogo.BackColor = System.Drawing.Color.Transparent
        Me.pbTechLogo.Image = Global.DraleZa.My.Resources.Resources.PrileZo_Icon
        Me.pbTechLogo.Name = "pbTechLogo"
        Me.pbTechLogo.TabStop = False
        '
        'lblAcknowledgmentsLabel
        '
        resources.ApplyResources(Me.lblAcknowledgmentsLabel, "lblAcknowledgmentsLabel")
        Me.lblAcknowledgmentsLabel.BackColor = System.Drawing.Color.Transparent
        Me.lblAcknowledgmentsLabel.Name = "lblAcknowledgmentsLabel"
        '
        'btnLicenseAgreement
        '
        resources.ApplyResources(Me.btnLicenseAgreement, "btnLicenseAgreement")
        Me.btnLicenseAgreement.AntiAlias = False
        Me.btnLicenseAgreement.AsHyperlink = False
        Me.btnLicenseAgreement.AutoAdjustImageColor = True
        Me.btnLicenseAgreement.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnLicenseAgreement.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnLicenseAgreement.ButtonAlpha = 255
        Me.btnLicenseAgreement.CornerRadius = 7
        Me.btnLicenseAgreement.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnLicenseAgreement.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnLicenseAgreement.DrawBGColor = False
        Me.btnLicenseAgreement.DropDownContextMenuStrip = Nothing
        Me.btnLicenseAgreement.Highlight = True
        Me.btnLicenseAgreement.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnLicenseAgreement.Image = Nothing
        Me.btnLicenseAgreement.Name = "btnLicenseAgreement"
        Me.btnLicenseAgreement.Selected = False
        Me.btnLicenseAgreement.ShowFocus = True
        Me.btnLicenseAgreement.Toggleable = False
        Me.btnLicenseAgreement.UseDarkStyle = False
        Me.btnLicenseAgreement.UseTPStyle = True
        '
        'lblAcknowledgments
        '
        resources.ApplyResources(Me.lblAcknowledgments, "lblAcknowledgments")
        Me.lblAcknowledgments.BackColor = System.Drawing.Color.Transparent
        Me.lblAcknowledgments.Name = "lblAcknowledgments"
        '
        'lblCopyright
        '
        resources.ApplyResources(Me.lblCopyright, "lblCopyright")
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Name = "lblCopyright"
        '
        'frmAbout
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlLeft)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.pnlLeft.ResumeLayout(False)
        CType(Me.pbTPLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRight.ResumeLayout(False)
        Me.pnlRight.PerformLayout()
        CType(Me.pbTechLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCheckForUpdates As CYVIRO.TTButton
    Friend WithEvents lblDraleZa As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pbTPLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblAcknowledgmentsLabel As System.Windows.Forms.Label
    Friend WithEvents btnLicenseAgreement As CYVIRO.TTButton
    Friend WithEvents lblAcknowledgments As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents llAlvaTra As System.Windows.Forms.LinkLabel
    Friend WithEvents pbTechLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btnAnalytics As CYVIRO.TTButton
End Class
