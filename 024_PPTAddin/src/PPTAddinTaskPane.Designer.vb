<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PPTAddinTaskPane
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PPTAddinTaskPane))
        Me.pnlSettings = New System.Windows.Forms.Panel()
        Me.picConditionalBranching = New System.Windows.Forms.PictureBox()
        Me.tabOptions = New System.Windows.Forms.TabControl()
        Me.tabQuestionOptions = New System.Windows.Forms.TabPage()
        Me.pnlSecureHorizontal = New System.Windows.Forms.Panel()
        Me.pnlSecureVertical = New System.Windows.Forms.Panel()
        Me.TtQuestionSettings = New TTUserControls.TTQuestionSettings()
        Me.pnlConvert = New System.Windows.Forms.Panel()
        Me.btnConvert = New CYVIRO.TTButton()
        Me.tabChartOptions = New System.Windows.Forms.TabPage()
        Me.lblNoSlideSelected = New System.Windows.Forms.Label()
        Me.pnlBlankFill = New System.Windows.Forms.Panel()
        Me.TtCompetitionSlideSettings = New TTCompetitionSlideSettings()
        Me.TTObjectSettings = New PPTAddin.TTObjectSettings()
        Me.pnlSettings.SuspendLayout()
        CType(Me.picConditionalBranching, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabOptions.SuspendLayout()
        Me.tabQuestionOptions.SuspendLayout()
        Me.pnlSecureHorizontal.SuspendLayout()
        Me.pnlSecureVertical.SuspendLayout()
        Me.pnlConvert.SuspendLayout()
        Me.tabChartOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSettings
        '
        Me.pnlSettings.BackColor = System.Drawing.Color.Transparent
        Me.pnlSettings.Controls.Add(Me.picConditionalBranching)
        Me.pnlSettings.Controls.Add(Me.tabOptions)
        Me.pnlSettings.Controls.Add(Me.lblNoSlideSelected)
        resources.ApplyResources(Me.pnlSettings, "pnlSettings")
        Me.pnlSettings.Name = "pnlSettings"
        '
        'picConditionalBranching
        '
        resources.ApplyResources(Me.picConditionalBranching, "picConditionalBranching")
        Me.picConditionalBranching.Image = My.Resources.Resources.Branching
        Me.picConditionalBranching.InitialImage = My.Resources.Resources.Branching
        Me.picConditionalBranching.Name = "picConditionalBranching"
        Me.picConditionalBranching.TabStop = False
        '
        'tabOptions
        '
        resources.ApplyResources(Me.tabOptions, "tabOptions")
        Me.tabOptions.Controls.Add(Me.tabQuestionOptions)
        Me.tabOptions.Controls.Add(Me.tabChartOptions)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.SelectedIndex = 0
        '
        'tabQuestionOptions
        '
        resources.ApplyResources(Me.tabQuestionOptions, "tabQuestionOptions")
        Me.tabQuestionOptions.Controls.Add(Me.pnlSecureHorizontal)
        Me.tabQuestionOptions.Name = "tabQuestionOptions"
        '
        'pnlSecureHorizontal
        '
        resources.ApplyResources(Me.pnlSecureHorizontal, "pnlSecureHorizontal")
        Me.pnlSecureHorizontal.Controls.Add(Me.pnlSecureVertical)
        Me.pnlSecureHorizontal.Name = "pnlSecureHorizontal"
        '
        'pnlSecureVertical
        '
        resources.ApplyResources(Me.pnlSecureVertical, "pnlSecureVertical")
        Me.pnlSecureVertical.Controls.Add(Me.TtQuestionSettings)
        Me.pnlSecureVertical.Controls.Add(Me.TtCompetitionSlideSettings)
        Me.pnlSecureVertical.Controls.Add(Me.pnlConvert)
        Me.pnlSecureVertical.Name = "pnlSecureVertical"
        '
        'TtQuestionSettings
        '
        resources.ApplyResources(Me.TtQuestionSettings, "TtQuestionSettings")
        Me.TtQuestionSettings.BackColor = System.Drawing.Color.Transparent
        Me.TtQuestionSettings.GroupingOptionsExpanded = True
        Me.TtQuestionSettings.HasTransition = True
        Me.TtQuestionSettings.InDraleZa = True
        Me.TtQuestionSettings.IsInSessionEditor = False
        Me.TtQuestionSettings.IsOffice2007 = False
        Me.TtQuestionSettings.Name = "TtQuestionSettings"
        Me.TtQuestionSettings.PollingOptionsExpanded = False
        Me.TtQuestionSettings.QuestionOptionsExpanded = True
        Me.TtQuestionSettings.ScoringOptionsExpanded = False
        '
        'pnlConvert
        '
        Me.pnlConvert.BackColor = System.Drawing.Color.Transparent
        Me.pnlConvert.Controls.Add(Me.btnConvert)
        resources.ApplyResources(Me.pnlConvert, "pnlConvert")
        Me.pnlConvert.Name = "pnlConvert"
        '
        'btnConvert
        '
        resources.ApplyResources(Me.btnConvert, "btnConvert")
        Me.btnConvert.AntiAlias = False
        Me.btnConvert.AsHyperlink = False
        Me.btnConvert.AutoAdjustImageColor = True
        Me.btnConvert.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnConvert.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnConvert.ButtonAlpha = 255
        Me.btnConvert.CornerRadius = 7
        Me.btnConvert.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnConvert.DrawBGColor = False
        Me.btnConvert.DropDownContextMenuStrip = Nothing
        Me.btnConvert.Highlight = True
        Me.btnConvert.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnConvert.Image = Nothing
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Selected = False
        Me.btnConvert.ShowFocus = True
        Me.btnConvert.Toggleable = False
        Me.btnConvert.UseDarkStyle = False
        Me.btnConvert.UseTPStyle = True
        '
        'tabChartOptions
        '
        resources.ApplyResources(Me.tabChartOptions, "tabChartOptions")
        Me.tabChartOptions.Controls.Add(Me.TTObjectSettings)
        Me.tabChartOptions.Name = "tabChartOptions"
        '
        'lblNoSlideSelected
        '
        resources.ApplyResources(Me.lblNoSlideSelected, "lblNoSlideSelected")
        Me.lblNoSlideSelected.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblNoSlideSelected.Name = "lblNoSlideSelected"
        '
        'pnlBlankFill
        '
        resources.ApplyResources(Me.pnlBlankFill, "pnlBlankFill")
        Me.pnlBlankFill.BackColor = System.Drawing.Color.Transparent
        Me.pnlBlankFill.Name = "pnlBlankFill"
        '
        'TtCompetitionSlideSettings
        '
        resources.ApplyResources(Me.TtCompetitionSlideSettings, "TtCompetitionSlideSettings")
        Me.TtCompetitionSlideSettings.Name = "TtCompetitionSlideSettings"
        '
        'TTObjectSettings
        '
        resources.ApplyResources(Me.TTObjectSettings, "TTObjectSettings")
        Me.TTObjectSettings.BackColor = System.Drawing.Color.Transparent
        Me.TTObjectSettings.InDraleZa = False
        Me.TTObjectSettings.Name = "TTObjectSettings"
        '
        'PPTAddinTaskPane
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pnlBlankFill)
        Me.Controls.Add(Me.pnlSettings)
        Me.Name = "PPTAddinTaskPane"
        Me.pnlSettings.ResumeLayout(False)
        CType(Me.picConditionalBranching, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabOptions.ResumeLayout(False)
        Me.tabQuestionOptions.ResumeLayout(False)
        Me.tabQuestionOptions.PerformLayout()
        Me.pnlSecureHorizontal.ResumeLayout(False)
        Me.pnlSecureHorizontal.PerformLayout()
        Me.pnlSecureVertical.ResumeLayout(False)
        Me.pnlSecureVertical.PerformLayout()
        Me.pnlConvert.ResumeLayout(False)
        Me.tabChartOptions.ResumeLayout(False)
        Me.tabChartOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents picConditionalBranching As PictureBox
    Friend WithEvents tabOptions As TabControl
    Friend WithEvents tabQuestionOptions As TabPage
    Private WithEvents pnlConvert As Panel
    Friend WithEvents btnConvert As CYVIRO.TTButton
    Private WithEvents TtQuestionSettings As TTUserControls.TTQuestionSettings
    Friend WithEvents tabChartOptions As TabPage
    Friend WithEvents pnlBlankFill As Panel
    Friend WithEvents pnlSecureHorizontal As Panel
    Friend WithEvents pnlSecureVertical As Panel
    Private WithEvents TTObjectSettings As TTObjectSettings
    Friend WithEvents lblNoSlideSelected As Label

    Friend WithEvents TtCompetitionSlideSettings As TTCompetitionSlideSettings

End Class
