<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTCompetitionSlideSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTCompetitionSlideSettings))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlRacingOptions = New CYVIRO.TTExpandingPanel()
        Me.lblAnimatedImage = New System.Windows.Forms.Label()
        Me.txtAnimatedImage = New System.Windows.Forms.TextBox()
        Me.lblAnimationSpeed = New System.Windows.Forms.Label()
        Me.btnAnimatedImage = New CYVIRO.TTButton()
        Me.cboAnimationSpeed = New System.Windows.Forms.ComboBox()
        Me.lblAnimation = New System.Windows.Forms.Label()
        Me.cboAnimation = New System.Windows.Forms.ComboBox()
        Me.pnlWagerSettings = New System.Windows.Forms.Panel()
        Me.chkAutomaticallyOpenPolling = New System.Windows.Forms.CheckBox()
        Me.lblBulletStyle = New System.Windows.Forms.Label()
        Me.cboBulletStyle = New System.Windows.Forms.ComboBox()
        Me.pnlDisplayParticipant = New System.Windows.Forms.Panel()
        Me.cboDisplayParticipant = New System.Windows.Forms.ComboBox()
        Me.lblDisplayParticipant = New System.Windows.Forms.Label()
        Me.chkDisplayCorrectRespondersOnly = New System.Windows.Forms.CheckBox()
        Me.chkIncludeTeamsLessThanOne = New System.Windows.Forms.CheckBox()
        Me.pnlScoreCalculations = New System.Windows.Forms.Panel()
        Me.cboScoreCalculations = New System.Windows.Forms.ComboBox()
        Me.lblScoreCalculations = New System.Windows.Forms.Label()
        Me.pnlNumberToDisplay = New System.Windows.Forms.Panel()
        Me.cboNumberToDisplay = New System.Windows.Forms.ComboBox()
        Me.lblNumberToDisplay = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        Me.pnlRacingOptions.SuspendLayout()
        Me.pnlWagerSettings.SuspendLayout()
        Me.pnlDisplayParticipant.SuspendLayout()
        Me.pnlScoreCalculations.SuspendLayout()
        Me.pnlNumberToDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMain.Controls.Add(Me.pnlRacingOptions)
        Me.pnlMain.Controls.Add(Me.pnlWagerSettings)
        Me.pnlMain.Controls.Add(Me.pnlDisplayParticipant)
        Me.pnlMain.Controls.Add(Me.chkDisplayCorrectRespondersOnly)
        Me.pnlMain.Controls.Add(Me.chkIncludeTeamsLessThanOne)
        Me.pnlMain.Controls.Add(Me.pnlScoreCalculations)
        Me.pnlMain.Controls.Add(Me.pnlNumberToDisplay)
        Me.pnlMain.Name = "pnlMain"
        '
        'pnlRacingOptions
        '
        Me.pnlRacingOptions.CollapsedImage = My.Resources.Resources.CollapsedArrow
        Me.pnlRacingOptions.Controls.Add(Me.lblAnimatedImage)
        Me.pnlRacingOptions.Controls.Add(Me.txtAnimatedImage)
        Me.pnlRacingOptions.Controls.Add(Me.lblAnimationSpeed)
        Me.pnlRacingOptions.Controls.Add(Me.btnAnimatedImage)
        Me.pnlRacingOptions.Controls.Add(Me.cboAnimationSpeed)
        Me.pnlRacingOptions.Controls.Add(Me.lblAnimation)
        Me.pnlRacingOptions.Controls.Add(Me.cboAnimation)
        Me.pnlRacingOptions.ExpandedHeight = 172.0R
        Me.pnlRacingOptions.ExpandedImage = My.Resources.Resources.ExpandedArrow
        resources.ApplyResources(Me.pnlRacingOptions, "pnlRacingOptions")
        Me.pnlRacingOptions.Name = "pnlRacingOptions"
        Me.pnlRacingOptions.TabStop = True
        Me.pnlRacingOptions.TitleFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        '
        'lblAnimatedImage
        '
        resources.ApplyResources(Me.lblAnimatedImage, "lblAnimatedImage")
        Me.lblAnimatedImage.Name = "lblAnimatedImage"
        Me.lblAnimatedImage.TabStop = True
        '
        'txtAnimatedImage
        '
        resources.ApplyResources(Me.txtAnimatedImage, "txtAnimatedImage")
        Me.txtAnimatedImage.Name = "txtAnimatedImage"
        Me.txtAnimatedImage.ReadOnly = True
        '
        'lblAnimationSpeed
        '
        resources.ApplyResources(Me.lblAnimationSpeed, "lblAnimationSpeed")
        Me.lblAnimationSpeed.Name = "lblAnimationSpeed"
        Me.lblAnimationSpeed.TabStop = True
        '
        'btnAnimatedImage
        '
        resources.ApplyResources(Me.btnAnimatedImage, "btnAnimatedImage")
        Me.btnAnimatedImage.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnAnimatedImage.AntiAlias = False
        Me.btnAnimatedImage.AsHyperlink = False
        Me.btnAnimatedImage.AutoAdjustImageColor = True
        Me.btnAnimatedImage.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAnimatedImage.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAnimatedImage.ButtonAlpha = 255
        Me.btnAnimatedImage.CornerRadius = 7
        Me.btnAnimatedImage.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Orange
        Me.btnAnimatedImage.DrawBGColor = False
        Me.btnAnimatedImage.DropDownContextMenuStrip = Nothing
        Me.btnAnimatedImage.Highlight = True
        Me.btnAnimatedImage.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAnimatedImage.Image = Nothing
        Me.btnAnimatedImage.Name = "btnAnimatedImage"
        Me.btnAnimatedImage.Selected = False
        Me.btnAnimatedImage.ShowFocus = True
        Me.btnAnimatedImage.Toggleable = False
        Me.btnAnimatedImage.UseDarkStyle = False
        Me.btnAnimatedImage.UseTPStyle = True
        '
        'cboAnimationSpeed
        '
        Me.cboAnimationSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnimationSpeed.FormattingEnabled = True
        Me.cboAnimationSpeed.Items.AddRange(New Object() {resources.GetString("cboAnimationSpeed.Items"), resources.GetString("cboAnimationSpeed.Items1"), resources.GetString("cboAnimationSpeed.Items2"), resources.GetString("cboAnimationSpeed.Items3"), resources.GetString("cboAnimationSpeed.Items4")})
        resources.ApplyResources(Me.cboAnimationSpeed, "cboAnimationSpeed")
        Me.cboAnimationSpeed.Name = "cboAnimationSpeed"
        '
        'lblAnimation
        '
        resources.ApplyResources(Me.lblAnimation, "lblAnimation")
        Me.lblAnimation.Name = "lblAnimation"
        Me.lblAnimation.TabStop = True
        '
        'cboAnimation
        '
        Me.cboAnimation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnimation.FormattingEnabled = True
        Me.cboAnimation.Items.AddRange(New Object() {resources.GetString("cboAnimation.Items"), resources.GetString("cboAnimation.Items1")})
        resources.ApplyResources(Me.cboAnimation, "cboAnimation")
        Me.cboAnimation.Name = "cboAnimation"
        '
        'pnlWagerSettings
        '
        Me.pnlWagerSettings.Controls.Add(Me.chkAutomaticallyOpenPolling)
        Me.pnlWagerSettings.Controls.Add(Me.lblBulletStyle)
        Me.pnlWagerSettings.Controls.Add(Me.cboBulletStyle)
        resources.ApplyResources(Me.pnlWagerSettings, "pnlWagerSettings")
        Me.pnlWagerSettings.Name = "pnlWagerSettings"
        '
        'chkAutomaticallyOpenPolling
        '
        resources.ApplyResources(Me.chkAutomaticallyOpenPolling, "chkAutomaticallyOpenPolling")
        Me.chkAutomaticallyOpenPolling.Name = "chkAutomaticallyOpenPolling"
        Me.chkAutomaticallyOpenPolling.UseVisualStyleBackColor = True
        '
        'lblBulletStyle
        '
        resources.ApplyResources(Me.lblBulletStyle, "lblBulletStyle")
        Me.lblBulletStyle.Name = "lblBulletStyle"
        '
        'cboBulletStyle
        '
        Me.cboBulletStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBulletStyle.FormattingEnabled = True
        Me.cboBulletStyle.Items.AddRange(New Object() {resources.GetString("cboBulletStyle.Items"), resources.GetString("cboBulletStyle.Items1"), resources.GetString("cboBulletStyle.Items2"), resources.GetString("cboBulletStyle.Items3")})
        resources.ApplyResources(Me.cboBulletStyle, "cboBulletStyle")
        Me.cboBulletStyle.Name = "cboBulletStyle"
        '
        'pnlDisplayParticipant
        '
        resources.ApplyResources(Me.pnlDisplayParticipant, "pnlDisplayParticipant")
        Me.pnlDisplayParticipant.Controls.Add(Me.cboDisplayParticipant)
        Me.pnlDisplayParticipant.Controls.Add(Me.lblDisplayParticipant)
        Me.pnlDisplayParticipant.Name = "pnlDisplayParticipant"
        '
        'cboDisplayParticipant
        '
        Me.cboDisplayParticipant.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDisplayParticipant.FormattingEnabled = True
        Me.cboDisplayParticipant.Items.AddRange(New Object() {resources.GetString("cboDisplayParticipant.Items"), resources.GetString("cboDisplayParticipant.Items1"), resources.GetString("cboDisplayParticipant.Items2")})
        resources.ApplyResources(Me.cboDisplayParticipant, "cboDisplayParticipant")
        Me.cboDisplayParticipant.Name = "cboDisplayParticipant"
        '
        'lblDisplayParticipant
        '
        resources.ApplyResources(Me.lblDisplayParticipant, "lblDisplayParticipant")
        Me.lblDisplayParticipant.Name = "lblDisplayParticipant"
        '
        'chkDisplayCorrectRespondersOnly
        '
        resources.ApplyResources(Me.chkDisplayCorrectRespondersOnly, "chkDisplayCorrectRespondersOnly")
        Me.chkDisplayCorrectRespondersOnly.Name = "chkDisplayCorrectRespondersOnly"
        Me.chkDisplayCorrectRespondersOnly.UseVisualStyleBackColor = True
        '
        'chkIncludeTeamsLessThanOne
        '
        resources.ApplyResources(Me.chkIncludeTeamsLessThanOne, "chkIncludeTeamsLessThanOne")
        Me.chkIncludeTeamsLessThanOne.Name = "chkIncludeTeamsLessThanOne"
        Me.chkIncludeTeamsLessThanOne.UseVisualStyleBackColor = True
        '
        'pnlScoreCalculations
        '
        resources.ApplyResources(Me.pnlScoreCalculations, "pnlScoreCalculations")
        Me.pnlScoreCalculations.Controls.Add(Me.cboScoreCalculations)
        Me.pnlScoreCalculations.Controls.Add(Me.lblScoreCalculations)
        Me.pnlScoreCalculations.Name = "pnlScoreCalculations"
        '
        'cboScoreCalculations
        '
        Me.cboScoreCalculations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScoreCalculations.FormattingEnabled = True
        Me.cboScoreCalculations.Items.AddRange(New Object() {resources.GetString("cboScoreCalculations.Items"), resources.GetString("cboScoreCalculations.Items1")})
        resources.ApplyResources(Me.cboScoreCalculations, "cboScoreCalculations")
        Me.cboScoreCalculations.Name = "cboScoreCalculations"
        '
        'lblScoreCalculations
        '
        resources.ApplyResources(Me.lblScoreCalculations, "lblScoreCalculations")
        Me.lblScoreCalculations.Name = "lblScoreCalculations"
        '
        'pnlNumberToDisplay
        '
        resources.ApplyResources(Me.pnlNumberToDisplay, "pnlNumberToDisplay")
        Me.pnlNumberToDisplay.Controls.Add(Me.cboNumberToDisplay)
        Me.pnlNumberToDisplay.Controls.Add(Me.lblNumberToDisplay)
        Me.pnlNumberToDisplay.Name = "pnlNumberToDisplay"
        '
        'cboNumberToDisplay
        '
        Me.cboNumberToDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNumberToDisplay.FormattingEnabled = True
        Me.cboNumberToDisplay.Items.AddRange(New Object() {resources.GetString("cboNumberToDisplay.Items"), resources.GetString("cboNumberToDisplay.Items1"), resources.GetString("cboNumberToDisplay.Items2"), resources.GetString("cboNumberToDisplay.Items3"), resources.GetString("cboNumberToDisplay.Items4"), resources.GetString("cboNumberToDisplay.Items5"), resources.GetString("cboNumberToDisplay.Items6"), resources.GetString("cboNumberToDisplay.Items7"), resources.GetString("cboNumberToDisplay.Items8"), resources.GetString("cboNumberToDisplay.Items9"), resources.GetString("cboNumberToDisplay.Items10"), resources.GetString("cboNumberToDisplay.Items11"), resources.GetString("cboNumberToDisplay.Items12"), resources.GetString("cboNumberToDisplay.Items13"), resources.GetString("cboNumberToDisplay.Items14"), resources.GetString("cboNumberToDisplay.Items15"), resources.GetString("cboNumberToDisplay.Items16"), resources.GetString("cboNumberToDisplay.Items17"), resources.GetString("cboNumberToDisplay.Items18"), resources.GetString("cboNumberToDisplay.Items19")})
        resources.ApplyResources(Me.cboNumberToDisplay, "cboNumberToDisplay")
        Me.cboNumberToDisplay.Name = "cboNumberToDisplay"
        '
        'lblNumberToDisplay
        '
        resources.ApplyResources(Me.lblNumberToDisplay, "lblNumberToDisplay")
        Me.lblNumberToDisplay.Name = "lblNumberToDisplay"
        '
        'TTCompetitionSlideSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMain)
        Me.Name = "TTCompetitionSlideSettings"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlRacingOptions.ResumeLayout(False)
        Me.pnlRacingOptions.PerformLayout()
        Me.pnlWagerSettings.ResumeLayout(False)
        Me.pnlWagerSettings.PerformLayout()
        Me.pnlDisplayParticipant.ResumeLayout(False)
        Me.pnlScoreCalculations.ResumeLayout(False)
        Me.pnlNumberToDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pnlMain As Panel
    Friend WithEvents pnlRacingOptions As CYVIRO.TTExpandingPanel
    Friend WithEvents lblAnimatedImage As Label
    Friend WithEvents txtAnimatedImage As TextBox
    Friend WithEvents lblAnimationSpeed As Label
    Friend WithEvents btnAnimatedImage As CYVIRO.TTButton
    Friend WithEvents cboAnimationSpeed As ComboBox
    Friend WithEvents lblAnimation As Label
    Friend WithEvents cboAnimation As ComboBox
    Friend WithEvents pnlWagerSettings As Panel
    Friend WithEvents chkAutomaticallyOpenPolling As CheckBox
    Friend WithEvents lblBulletStyle As Label
    Friend WithEvents cboBulletStyle As ComboBox
    Friend WithEvents pnlDisplayParticipant As Panel
    Friend WithEvents cboDisplayParticipant As ComboBox
    Friend WithEvents lblDisplayParticipant As Label
    Friend WithEvents chkDisplayCorrectRespondersOnly As CheckBox
    Friend WithEvents chkIncludeTeamsLessThanOne As CheckBox
    Friend WithEvents pnlScoreCalculations As Panel
    Friend WithEvents cboScoreCalculations As ComboBox
    Friend WithEvents lblScoreCalculations As Label
    Friend WithEvents pnlNumberToDisplay As Panel
    Friend WithEvents cboNumberToDisplay As ComboBox
    Friend WithEvents lblNumberToDisplay As Label
End Class
