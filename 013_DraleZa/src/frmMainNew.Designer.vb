<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlTop = New CYVIRO.TTGradientPanel()
        Me.pnlPollingTab = New System.Windows.Forms.Panel()
        Me.lblPolling = New System.Windows.Forms.Label()
        Me.TtGradientPanel1 = New CYVIRO.TTDoubleBufferedPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnFeedback = New CYVIRO.TTButton()
        Me.pnlContentTab = New System.Windows.Forms.Panel()
        Me.lblContent = New System.Windows.Forms.Label()
        Me.pnlManagerTab = New System.Windows.Forms.Panel()
        Me.lblManager = New System.Windows.Forms.Label()
        Me.pnlBottom = New CYVIRO.TTDoubleBufferedPanel()
        Me.btnAbout = New CYVIRO.TTButton()
        Me.btnSettings = New CYVIRO.TTButton()
        Me.btnHelp = New CYVIRO.TTButton()
        Me.tcMain = New CYVIRO.TTDoubleBufferedTabControl()
        Me.tpPollingManager = New CYVIRO.TTDoubleBufferedTabPage()
        Me.tpContentManager = New CYVIRO.TTDoubleBufferedTabPage()
        Me.tpDataManager = New CYVIRO.TTDoubleBufferedTabPage()
        Me.tmrTransition = New System.Windows.Forms.Timer(Me.components)
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.pnlMain.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlPollingTab.SuspendLayout()
        Me.pnlContentTab.SuspendLayout()
        Me.pnlManagerTab.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.tcMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Controls.Add(Me.pnlBottom)
        Me.pnlMain.Controls.Add(Me.tcMain)
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.Name = "pnlMain"
        '
        'pnlTop
        '
        resources.ApplyResources(Me.pnlTop, "pnlTop")
        Me.pnlTop.Blend = False
        Me.pnlTop.BlendFactors = New Single() {0!, 0.3!, 0.7!, 1.0!}
        Me.pnlTop.BlendPositions = New Single() {0!, 0.5!, 0.5!, 1.0!}
        Me.pnlTop.Border = False
        Me.pnlTop.BorderColor = System.Drawing.Color.Black
        Me.pnlTop.BorderEdges = New Boolean() {True, True, True, True}
        Me.pnlTop.BorderThickness = 1
        Me.pnlTop.Color1 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(163, Byte), Integer))
        Me.pnlTop.Color2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(203, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.pnlPollingTab)
        Me.pnlTop.Controls.Add(Me.TtGradientPanel1)
        Me.pnlTop.Controls.Add(Me.Panel1)
        Me.pnlTop.Controls.Add(Me.btnFeedback)
        Me.pnlTop.Controls.Add(Me.pnlContentTab)
        Me.pnlTop.Controls.Add(Me.pnlManagerTab)
        Me.pnlTop.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Radius = 0
        Me.pnlTop.UseGradient = True
        '
        'pnlPollingTab
        '
        Me.pnlPollingTab.BackColor = System.Drawing.Color.Transparent
        Me.pnlPollingTab.BackgroundImage = My.Resources.Resources.active_tab
        resources.ApplyResources(Me.pnlPollingTab, "pnlPollingTab")
        Me.pnlPollingTab.Controls.Add(Me.lblPolling)
        Me.pnlPollingTab.Name = "pnlPollingTab"
        '
        'lblPolling
        '
        Me.lblPolling.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblPolling, "lblPolling")
        Me.lblPolling.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.lblPolling.Name = "lblPolling"
        '
        'TtGradientPanel1
        '
        Me.TtGradientPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TtGradientPanel1.BackgroundImage = My.Resources.Resources.tab_base
        Me.TtGradientPanel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TtGradientPanel1, "TtGradientPanel1")
        Me.TtGradientPanel1.Name = "TtGradientPanel1"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.Panel1.Name = "Panel1"
        '
        'btnFeedback
        '
        resources.ApplyResources(Me.btnFeedback, "btnFeedback")
        Me.btnFeedback.AntiAlias = False
        Me.btnFeedback.AsHyperlink = False
        Me.btnFeedback.AutoAdjustImageColor = True
        Me.btnFeedback.BackColor = System.Drawing.Color.Transparent
        Me.btnFeedback.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFeedback.ButtonAlpha = 0
        Me.btnFeedback.CornerRadius = 7
        Me.btnFeedback.DefaultImageColor = CYVIRO.Common.DefaultImageColor.DraleZa
        Me.btnFeedback.DrawBGColor = False
        Me.btnFeedback.DropDownContextMenuStrip = Nothing
        Me.btnFeedback.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnFeedback.Highlight = True
        Me.btnFeedback.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(163, Byte), Integer))
        Me.btnFeedback.Image = My.Resources.Resources.feedback
        Me.btnFeedback.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFeedback.Name = "btnFeedback"
        Me.btnFeedback.Selected = False
        Me.btnFeedback.ShowBorder = False
        Me.btnFeedback.ShowFocus = False
        Me.btnFeedback.Toggleable = False
        Me.btnFeedback.UseDarkStyle = False
        Me.btnFeedback.UseTPStyle = False
        '
        'pnlContentTab
        '
        Me.pnlContentTab.BackColor = System.Drawing.Color.Transparent
        Me.pnlContentTab.BackgroundImage = My.Resources.Resources.inactive_tab
        resources.ApplyResources(Me.pnlContentTab, "pnlContentTab")
        Me.pnlContentTab.Controls.Add(Me.lblContent)
        Me.pnlContentTab.Name = "pnlContentTab"
        '
        'lblContent
        '
        Me.lblContent.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblContent, "lblContent")
        Me.lblContent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.lblContent.Name = "lblContent"
        '
        'pnlManagerTab
        '
        Me.pnlManagerTab.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlManagerTab, "pnlManagerTab")
        Me.pnlManagerTab.Controls.Add(Me.lblManager)
        Me.pnlManagerTab.Name = "pnlManagerTab"
        '
        'lblManager
        '
        Me.lblManager.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblManager, "lblManager")
        Me.lblManager.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.lblManager.Name = "lblManager"
        '
        'pnlBottom
        '
        Me.pnlBottom.BackgroundImage = My.Resources.Resources.bottomPanel1
        resources.ApplyResources(Me.pnlBottom, "pnlBottom")
        Me.pnlBottom.Controls.Add(Me.btnAbout)
        Me.pnlBottom.Controls.Add(Me.btnSettings)
        Me.pnlBottom.Controls.Add(Me.btnHelp)
        Me.pnlBottom.Name = "pnlBottom"
        '
        'btnAbout
        '
        resources.ApplyResources(Me.btnAbout, "btnAbout")
        Me.btnAbout.AntiAlias = True
        Me.btnAbout.AsHyperlink = False
        Me.btnAbout.AutoAdjustImageColor = True
        Me.btnAbout.BackColor = System.Drawing.Color.Transparent
        Me.btnAbout.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAbout.ButtonAlpha = 0
        Me.btnAbout.CornerRadius = 7
        Me.btnAbout.DefaultImageColor = CYVIRO.Common.DefaultImageColor.DraleZa
        Me.btnAbout.DrawBGColor = False
        Me.btnAbout.DropDownContextMenuStrip = Nothing
        Me.btnAbout.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnAbout.Highlight = True
        Me.btnAbout.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAbout.Image = My.Resources.Resources.DraleZaBanner
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Selected = False
        Me.btnAbout.ShowBorder = False
        Me.btnAbout.ShowFocus = False
        Me.btnAbout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAbout.Toggleable = False
        Me.btnAbout.UseDarkStyle = False
        Me.btnAbout.UseTPStyle = False
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.AntiAlias = False
        Me.btnSettings.AsHyperlink = False
        Me.btnSettings.AutoAdjustImageColor = True
        Me.btnSettings.BackColor = System.Drawing.Color.Transparent
        Me.btnSettings.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSettings.ButtonAlpha = 0
        Me.btnSettings.CornerRadius = 7
        Me.btnSettings.DefaultImageColor = CYVIRO.Common.DefaultImageColor.DraleZa
        Me.btnSettings.DrawBGColor = False
        Me.btnSettings.DropDownContextMenuStrip = Nothing
        Me.btnSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnSettings.Highlight = True
        Me.btnSettings.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSettings.Image = My.Resources.Resources.SettingsIcon
        Me.btnSettings.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Selected = False
        Me.btnSettings.ShowBorder = False
        Me.btnSettings.ShowFocus = False
        Me.btnSettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSettings.Toggleable = False
        Me.btnSettings.UseDarkStyle = False
        Me.btnSettings.UseTPStyle = False
        '
        'btnHelp
        '
        Me.btnHelp.AntiAlias = False
        Me.btnHelp.AsHyperlink = False
        Me.btnHelp.AutoAdjustImageColor = True
        Me.btnHelp.BackColor = System.Drawing.Color.Transparent
        Me.btnHelp.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnHelp.ButtonAlpha = 0
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.CornerRadius = 7
        Me.btnHelp.DefaultImageColor = CYVIRO.Common.DefaultImageColor.DraleZa
        Me.btnHelp.DrawBGColor = False
        Me.btnHelp.DropDownContextMenuStrip = Nothing
        Me.btnHelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnHelp.Highlight = True
        Me.btnHelp.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnHelp.Image = My.Resources.Resources.HelpIcon
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Selected = False
        Me.btnHelp.ShowBorder = False
        Me.btnHelp.ShowFocus = False
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Toggleable = False
        Me.btnHelp.UseDarkStyle = False
        Me.btnHelp.UseTPStyle = False
        '
        'tcMain
        '
        resources.ApplyResources(Me.tcMain, "tcMain")
        Me.tcMain.Controls.Add(Me.tpPollingManager)
        Me.tcMain.Controls.Add(Me.tpContentManager)
        Me.tcMain.Controls.Add(Me.tpDataManager)
        Me.tcMain.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tcMain.Name = "tcMain"
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        'tpPollingManager
        '
        resources.ApplyResources(Me.tpPollingManager, "tpPollingManager")
        Me.tpPollingManager.Name = "tpPollingManager"
        Me.tpPollingManager.UseVisualStyleBackColor = True
        '
        'tpContentManager
        '
        resources.ApplyResources(Me.tpContentManager, "tpContentManager")
        Me.tpContentManager.Name = "tpContentManager"
        Me.tpContentManager.UseVisualStyleBackColor = True
        '
        'tpDataManager
        '
        resources.ApplyResources(Me.tpDataManager, "tpDataManager")
        Me.tpDataManager.Name = "tpDataManager"
        Me.tpDataManager.UseVisualStyleBackColor = True
        '
        'tmrTransition
        '
        Me.tmrTransition.Interval = 20
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlMain)
        Me.DoubleBuffered = True
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlPollingTab.ResumeLayout(False)
        Me.pnlContentTab.ResumeLayout(False)
        Me.pnlManagerTab.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.tcMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcMain As CYVIRO.TTDoubleBufferedTabControl
    Friend WithEvents tpPollingManager As CYVIRO.TTDoubleBufferedTabPage
    Friend WithEvents tpDataManager As CYVIRO.TTDoubleBufferedTabPage
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents tpContentManager As CYVIRO.TTDoubleBufferedTabPage
    Friend WithEvents tmrTransition As System.Windows.Forms.Timer
    Friend WithEvents btnHelp As CYVIRO.TTButton
    Friend WithEvents btnSettings As CYVIRO.TTButton
    Friend WithEvents pnlTop As CYVIRO.TTGradientPanel
    Friend WithEvents TtGradientPanel1 As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents pnlPollingTab As System.Windows.Forms.Panel
    Friend WithEvents pnlContentTab As System.Windows.Forms.Panel
    Friend WithEvents pnlManagerTab As System.Windows.Forms.Panel
    Friend WithEvents lblManager As System.Windows.Forms.Label
    Friend WithEvents lblContent As System.Windows.Forms.Label
    Friend WithEvents lblPolling As System.Windows.Forms.Label
    Friend WithEvents btnFeedback As CYVIRO.TTButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAbout As CYVIRO.TTButton
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
End Class
