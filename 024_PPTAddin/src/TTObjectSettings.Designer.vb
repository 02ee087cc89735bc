<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTObjectSettings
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTObjectSettings))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlCountdown = New CYVIRO.TTTaskPanePanel()
        Me.chkAutoAdvanceSlide = New System.Windows.Forms.CheckBox()
        Me.btnClearSound = New CYVIRO.TTButton()
        Me.btnBrowseSound = New CYVIRO.TTButton()
        Me.txtCountdownSound = New System.Windows.Forms.TextBox()
        Me.lblCountdownSound = New System.Windows.Forms.Label()
        Me.tbCountdownSeconds = New CYVIRO.TTNumericBox()
        Me.lblCountdownTime = New System.Windows.Forms.Label()
        Me.btnCountdown = New CYVIRO.TTExpandButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlColors = New CYVIRO.TTTaskPanePanel()
        Me.cpDefinedLabelColor = New CYVIRO.TTColorPicker()
        Me.lblDefinedLabelColors = New System.Windows.Forms.Label()
        Me.cpChartColor10 = New CYVIRO.TTColorPicker()
        Me.lblChartColor10 = New System.Windows.Forms.Label()
        Me.cpChartColor9 = New CYVIRO.TTColorPicker()
        Me.lblChartColor9 = New System.Windows.Forms.Label()
        Me.cpChartColor8 = New CYVIRO.TTColorPicker()
        Me.lblChartColor8 = New System.Windows.Forms.Label()
        Me.cpChartColor7 = New CYVIRO.TTColorPicker()
        Me.lblChartColor7 = New System.Windows.Forms.Label()
        Me.cpChartColor6 = New CYVIRO.TTColorPicker()
        Me.lblChartColor6 = New System.Windows.Forms.Label()
        Me.cpChartColor5 = New CYVIRO.TTColorPicker()
        Me.lblChartColor5 = New System.Windows.Forms.Label()
        Me.cpChartColor4 = New CYVIRO.TTColorPicker()
        Me.lblChartColor4 = New System.Windows.Forms.Label()
        Me.cpChartColor3 = New CYVIRO.TTColorPicker()
        Me.lblChartColor3 = New System.Windows.Forms.Label()
        Me.cpChartColor2 = New CYVIRO.TTColorPicker()
        Me.lblChartColor2 = New System.Windows.Forms.Label()
        Me.cpChartColor1 = New CYVIRO.TTColorPicker()
        Me.lblChartColor1 = New System.Windows.Forms.Label()
        Me.btnColors = New CYVIRO.TTExpandButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlChart = New CYVIRO.TTTaskPanePanel()
        Me.pnlResponsesOnlyColor = New System.Windows.Forms.Panel()
        Me.chkResponseOnlyColor = New System.Windows.Forms.CheckBox()
        Me.cpResponseOnlyColor = New CYVIRO.TTColorPicker()
        Me.pnlChartFooter = New System.Windows.Forms.Panel()
        Me.chkAutoFormatChart = New System.Windows.Forms.CheckBox()
        Me.cboChartLabels = New System.Windows.Forms.ComboBox()
        Me.lblChartLabels = New System.Windows.Forms.Label()
        Me.cboChartValue = New System.Windows.Forms.ComboBox()
        Me.lblChartValue = New System.Windows.Forms.Label()
        Me.pnlChartHeader = New System.Windows.Forms.Panel()
        Me.cboChartColors = New System.Windows.Forms.ComboBox()
        Me.lblChartColors = New System.Windows.Forms.Label()
        Me.pnlRefresh = New System.Windows.Forms.Panel()
        Me.btnRefresh = New CYVIRO.TTButton()
        Me.btnChart = New CYVIRO.TTExpandButton()
        Me.lblNoSlideSelected = New System.Windows.Forms.Label()
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMain.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlCountdown.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlColors.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlChart.SuspendLayout()
        Me.pnlResponsesOnlyColor.SuspendLayout()
        Me.pnlChartFooter.SuspendLayout()
        Me.pnlChartHeader.SuspendLayout()
        Me.pnlRefresh.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.Controls.Add(Me.Panel1)
        Me.pnlMain.Controls.Add(Me.Panel2)
        Me.pnlMain.Controls.Add(Me.Panel3)
        Me.pnlMain.Controls.Add(Me.lblNoSlideSelected)
        Me.pnlMain.Name = "pnlMain"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.pnlCountdown)
        Me.Panel1.Controls.Add(Me.btnCountdown)
        Me.Panel1.Name = "Panel1"
        '
        'pnlCountdown
        '
        resources.ApplyResources(Me.pnlCountdown, "pnlCountdown")
        Me.pnlCountdown.Controls.Add(Me.chkAutoAdvanceSlide)
        Me.pnlCountdown.Controls.Add(Me.btnClearSound)
        Me.pnlCountdown.Controls.Add(Me.btnBrowseSound)
        Me.pnlCountdown.Controls.Add(Me.txtCountdownSound)
        Me.pnlCountdown.Controls.Add(Me.lblCountdownSound)
        Me.pnlCountdown.Controls.Add(Me.tbCountdownSeconds)
        Me.pnlCountdown.Controls.Add(Me.lblCountdownTime)
        Me.pnlCountdown.Name = "pnlCountdown"
        Me.pnlCountdown.TabStop = True
        '
        'chkAutoAdvanceSlide
        '
        resources.ApplyResources(Me.chkAutoAdvanceSlide, "chkAutoAdvanceSlide")
        Me.chkAutoAdvanceSlide.Name = "chkAutoAdvanceSlide"
        Me.chkAutoAdvanceSlide.UseVisualStyleBackColor = True
        '
        'btnClearSound
        '
        resources.ApplyResources(Me.btnClearSound, "btnClearSound")
        Me.btnClearSound.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnClearSound.AntiAlias = False
        Me.btnClearSound.AsHyperlink = False
        Me.btnClearSound.AutoAdjustImageColor = True
        Me.btnClearSound.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnClearSound.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClearSound.ButtonAlpha = 255
        Me.btnClearSound.CornerRadius = 7
        Me.btnClearSound.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Arrow
        Me.btnClearSound.DrawBGColor = False
        Me.btnClearSound.DropDownContextMenuStrip = Nothing
        Me.btnClearSound.Highlight = True
        Me.btnClearSound.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnClearSound.Image = Nothing
        Me.btnClearSound.Name = "btnClearSound"
        Me.btnClearSound.Selected = False
        Me.btnClearSound.ShowFocus = True
        Me.btnClearSound.Toggleable = False
        Me.btnClearSound.UseDarkStyle = False
        Me.btnClearSound.UseTPStyle = True
        '
        'btnBrowseSound
        '
        resources.ApplyResources(Me.btnBrowseSound, "btnBrowseSound")
        Me.btnBrowseSound.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBrowseSound.AntiAlias = False
        Me.btnBrowseSound.AsHyperlink = False
        Me.btnBrowseSound.AutoAdjustImageColor = True
        Me.btnBrowseSound.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnBrowseSound.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnBrowseSound.ButtonAlpha = 255
        Me.btnBrowseSound.CornerRadius = 7
        Me.btnBrowseSound.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Arrow
        Me.btnBrowseSound.DrawBGColor = False
        Me.btnBrowseSound.DropDownContextMenuStrip = Nothing
        Me.btnBrowseSound.Highlight = True
        Me.btnBrowseSound.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnBrowseSound.Image = Nothing
        Me.btnBrowseSound.Name = "btnBrowseSound"
        Me.btnBrowseSound.Selected = False
        Me.btnBrowseSound.ShowFocus = True
        Me.btnBrowseSound.Toggleable = False
        Me.btnBrowseSound.UseDarkStyle = False
        Me.btnBrowseSound.UseTPStyle = True
        '
        'txtCountdownSound
        '
        resources.ApplyResources(Me.txtCountdownSound, "txtCountdownSound")
        Me.txtCountdownSound.Name = "txtCountdownSound"
        Me.txtCountdownSound.ReadOnly = True
        '
        'lblCountdownSound
        '
        resources.ApplyResources(Me.lblCountdownSound, "lblCountdownSound")
        Me.lblCountdownSound.Name = "lblCountdownSound"
        Me.lblCountdownSound.TabStop = True
        '
        'tbCountdownSeconds
        '
        Me.tbCountdownSeconds.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.tbCountdownSeconds, "tbCountdownSeconds")
        Me.tbCountdownSeconds.Maximum = 999.0R
        Me.tbCountdownSeconds.Minimum = 1.0R
        Me.tbCountdownSeconds.Name = "tbCountdownSeconds"
        Me.tbCountdownSeconds.RemoveLeadingZeroes = True
        Me.tbCountdownSeconds.UsePlaceHolder = True
        Me.tbCountdownSeconds.ValidateOnEnter = False
        '
        'lblCountdownTime
        '
        resources.ApplyResources(Me.lblCountdownTime, "lblCountdownTime")
        Me.lblCountdownTime.Name = "lblCountdownTime"
        Me.lblCountdownTime.TabStop = True
        '
        'btnCountdown
        '
        Me.btnCountdown.CollapsedImage = My.Resources.Resources.CollapsedArrow
        resources.ApplyResources(Me.btnCountdown, "btnCountdown")
        Me.btnCountdown.ExpandablePanel = Me.pnlCountdown
        Me.btnCountdown.Expanded = True
        Me.btnCountdown.ExpandedImage = My.Resources.Resources.ExpandedArrow
        Me.btnCountdown.FlatAppearance.BorderSize = 0
        Me.btnCountdown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnCountdown.Image = My.Resources.Resources.ExpandedArrow
        Me.btnCountdown.Name = "btnCountdown"
        Me.btnCountdown.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.pnlColors)
        Me.Panel2.Controls.Add(Me.btnColors)
        Me.Panel2.Name = "Panel2"
        '
        'pnlColors
        '
        resources.ApplyResources(Me.pnlColors, "pnlColors")
        Me.pnlColors.Controls.Add(Me.cpDefinedLabelColor)
        Me.pnlColors.Controls.Add(Me.lblDefinedLabelColors)
        Me.pnlColors.Controls.Add(Me.cpChartColor10)
        Me.pnlColors.Controls.Add(Me.lblChartColor10)
        Me.pnlColors.Controls.Add(Me.cpChartColor9)
        Me.pnlColors.Controls.Add(Me.lblChartColor9)
        Me.pnlColors.Controls.Add(Me.cpChartColor8)
        Me.pnlColors.Controls.Add(Me.lblChartColor8)
        Me.pnlColors.Controls.Add(Me.cpChartColor7)
        Me.pnlColors.Controls.Add(Me.lblChartColor7)
        Me.pnlColors.Controls.Add(Me.cpChartColor6)
        Me.pnlColors.Controls.Add(Me.lblChartColor6)
        Me.pnlColors.Controls.Add(Me.cpChartColor5)
        Me.pnlColors.Controls.Add(Me.lblChartColor5)
        Me.pnlColors.Controls.Add(Me.cpChartColor4)
        Me.pnlColors.Controls.Add(Me.lblChartColor4)
        Me.pnlColors.Controls.Add(Me.cpChartColor3)
        Me.pnlColors.Controls.Add(Me.lblChartColor3)
        Me.pnlColors.Controls.Add(Me.cpChartColor2)
        Me.pnlColors.Controls.Add(Me.lblChartColor2)
        Me.pnlColors.Controls.Add(Me.cpChartColor1)
        Me.pnlColors.Controls.Add(Me.lblChartColor1)
        Me.pnlColors.Name = "pnlColors"
        Me.pnlColors.TabStop = True
        '
        'cpDefinedLabelColor
        '
        resources.ApplyResources(Me.cpDefinedLabelColor, "cpDefinedLabelColor")
        Me.cpDefinedLabelColor.BackColor = System.Drawing.Color.Transparent
        Me.cpDefinedLabelColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpDefinedLabelColor.Color = System.Drawing.Color.Gray
        Me.cpDefinedLabelColor.ColorIndex = -1
        Me.cpDefinedLabelColor.ForeColor = System.Drawing.Color.Gray
        Me.cpDefinedLabelColor.Name = "cpDefinedLabelColor"
        Me.cpDefinedLabelColor.UseLimitedColors = False
        '
        'lblDefinedLabelColors
        '
        resources.ApplyResources(Me.lblDefinedLabelColors, "lblDefinedLabelColors")
        Me.lblDefinedLabelColors.Name = "lblDefinedLabelColors"
        Me.lblDefinedLabelColors.TabStop = True
        '
        'cpChartColor10
        '
        resources.ApplyResources(Me.cpChartColor10, "cpChartColor10")
        Me.cpChartColor10.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor10.Color = System.Drawing.Color.Gray
        Me.cpChartColor10.ColorIndex = -1
        Me.cpChartColor10.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor10.Name = "cpChartColor10"
        Me.cpChartColor10.UseLimitedColors = False
        '
        'lblChartColor10
        '
        resources.ApplyResources(Me.lblChartColor10, "lblChartColor10")
        Me.lblChartColor10.Name = "lblChartColor10"
        Me.lblChartColor10.TabStop = True
        '
        'cpChartColor9
        '
        resources.ApplyResources(Me.cpChartColor9, "cpChartColor9")
        Me.cpChartColor9.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor9.Color = System.Drawing.Color.Gray
        Me.cpChartColor9.ColorIndex = -1
        Me.cpChartColor9.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor9.Name = "cpChartColor9"
        Me.cpChartColor9.UseLimitedColors = False
        '
        'lblChartColor9
        '
        resources.ApplyResources(Me.lblChartColor9, "lblChartColor9")
        Me.lblChartColor9.Name = "lblChartColor9"
        Me.lblChartColor9.TabStop = True
        '
        'cpChartColor8
        '
        resources.ApplyResources(Me.cpChartColor8, "cpChartColor8")
        Me.cpChartColor8.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor8.Color = System.Drawing.Color.Gray
        Me.cpChartColor8.ColorIndex = -1
        Me.cpChartColor8.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor8.Name = "cpChartColor8"
        Me.cpChartColor8.UseLimitedColors = False
        '
        'lblChartColor8
        '
        resources.ApplyResources(Me.lblChartColor8, "lblChartColor8")
        Me.lblChartColor8.Name = "lblChartColor8"
        Me.lblChartColor8.TabStop = True
        '
        'cpChartColor7
        '
        resources.ApplyResources(Me.cpChartColor7, "cpChartColor7")
        Me.cpChartColor7.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor7.Color = System.Drawing.Color.Gray
        Me.cpChartColor7.ColorIndex = -1
        Me.cpChartColor7.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor7.Name = "cpChartColor7"
        Me.cpChartColor7.UseLimitedColors = False
        '
        'lblChartColor7
        '
        resources.ApplyResources(Me.lblChartColor7, "lblChartColor7")
        Me.lblChartColor7.Name = "lblChartColor7"
        Me.lblChartColor7.TabStop = True
        '
        'cpChartColor6
        '
        resources.ApplyResources(Me.cpChartColor6, "cpChartColor6")
        Me.cpChartColor6.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor6.Color = System.Drawing.Color.Gray
        Me.cpChartColor6.ColorIndex = -1
        Me.cpChartColor6.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor6.Name = "cpChartColor6"
        Me.cpChartColor6.UseLimitedColors = False
        '
        'lblChartColor6
        '
        resources.ApplyResources(Me.lblChartColor6, "lblChartColor6")
        Me.lblChartColor6.Name = "lblChartColor6"
        Me.lblChartColor6.TabStop = True
        '
        'cpChartColor5
        '
        resources.ApplyResources(Me.cpChartColor5, "cpChartColor5")
        Me.cpChartColor5.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor5.Color = System.Drawing.Color.Gray
        Me.cpChartColor5.ColorIndex = -1
        Me.cpChartColor5.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor5.Name = "cpChartColor5"
        Me.cpChartColor5.UseLimitedColors = False
        '
        'lblChartColor5
        '
        resources.ApplyResources(Me.lblChartColor5, "lblChartColor5")
        Me.lblChartColor5.Name = "lblChartColor5"
        Me.lblChartColor5.TabStop = True
        '
        'cpChartColor4
        '
        resources.ApplyResources(Me.cpChartColor4, "cpChartColor4")
        Me.cpChartColor4.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor4.Color = System.Drawing.Color.Gray
        Me.cpChartColor4.ColorIndex = -1
        Me.cpChartColor4.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor4.Name = "cpChartColor4"
        Me.cpChartColor4.UseLimitedColors = False
        '
        'lblChartColor4
        '
        resources.ApplyResources(Me.lblChartColor4, "lblChartColor4")
        Me.lblChartColor4.Name = "lblChartColor4"
        Me.lblChartColor4.TabStop = True
        '
        'cpChartColor3
        '
        resources.ApplyResources(Me.cpChartColor3, "cpChartColor3")
        Me.cpChartColor3.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor3.Color = System.Drawing.Color.Gray
        Me.cpChartColor3.ColorIndex = -1
        Me.cpChartColor3.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor3.Name = "cpChartColor3"
        Me.cpChartColor3.UseLimitedColors = False
        '
        'lblChartColor3
        '
        resources.ApplyResources(Me.lblChartColor3, "lblChartColor3")
        Me.lblChartColor3.Name = "lblChartColor3"
        Me.lblChartColor3.TabStop = True
        '
        'cpChartColor2
        '
        resources.ApplyResources(Me.cpChartColor2, "cpChartColor2")
        Me.cpChartColor2.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor2.Color = System.Drawing.Color.Gray
        Me.cpChartColor2.ColorIndex = -1
        Me.cpChartColor2.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor2.Name = "cpChartColor2"
        Me.cpChartColor2.UseLimitedColors = False
        '
        'lblChartColor2
        '
        resources.ApplyResources(Me.lblChartColor2, "lblChartColor2")
        Me.lblChartColor2.Name = "lblChartColor2"
        Me.lblChartColor2.TabStop = True
        '
        'cpChartColor1
        '
        resources.ApplyResources(Me.cpChartColor1, "cpChartColor1")
        Me.cpChartColor1.BackColor = System.Drawing.Color.Transparent
        Me.cpChartColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpChartColor1.Color = System.Drawing.Color.Gray
        Me.cpChartColor1.ColorIndex = -1
        Me.cpChartColor1.ForeColor = System.Drawing.Color.Gray
        Me.cpChartColor1.Name = "cpChartColor1"
        Me.cpChartColor1.UseLimitedColors = False
        '
        'lblChartColor1
        '
        resources.ApplyResources(Me.lblChartColor1, "lblChartColor1")
        Me.lblChartColor1.Name = "lblChartColor1"
        Me.lblChartColor1.TabStop = True
        '
        'btnColors
        '
        Me.btnColors.CollapsedImage = My.Resources.Resources.CollapsedArrow
        resources.ApplyResources(Me.btnColors, "btnColors")
        Me.btnColors.ExpandablePanel = Me.pnlColors
        Me.btnColors.Expanded = True
        Me.btnColors.ExpandedImage = My.Resources.Resources.ExpandedArrow
        Me.btnColors.FlatAppearance.BorderSize = 0
        Me.btnColors.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnColors.Image = My.Resources.Resources.ExpandedArrow
        Me.btnColors.Name = "btnColors"
        Me.btnColors.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Controls.Add(Me.pnlChart)
        Me.Panel3.Controls.Add(Me.btnChart)
        Me.Panel3.Name = "Panel3"
        '
        'pnlChart
        '
        Me.pnlChart.Controls.Add(Me.pnlResponsesOnlyColor)
        Me.pnlChart.Controls.Add(Me.pnlChartFooter)
        Me.pnlChart.Controls.Add(Me.pnlChartHeader)
        Me.pnlChart.Controls.Add(Me.pnlRefresh)
        resources.ApplyResources(Me.pnlChart, "pnlChart")
        Me.pnlChart.Name = "pnlChart"
        Me.pnlChart.TabStop = True
        '
        'pnlResponsesOnlyColor
        '
        Me.pnlResponsesOnlyColor.Controls.Add(Me.chkResponseOnlyColor)
        Me.pnlResponsesOnlyColor.Controls.Add(Me.cpResponseOnlyColor)
        resources.ApplyResources(Me.pnlResponsesOnlyColor, "pnlResponsesOnlyColor")
        Me.pnlResponsesOnlyColor.Name = "pnlResponsesOnlyColor"
        Me.pnlResponsesOnlyColor.TabStop = True
        '
        'chkResponseOnlyColor
        '
        resources.ApplyResources(Me.chkResponseOnlyColor, "chkResponseOnlyColor")
        Me.chkResponseOnlyColor.Name = "chkResponseOnlyColor"
        Me.chkResponseOnlyColor.UseVisualStyleBackColor = True
        '
        'cpResponseOnlyColor
        '
        resources.ApplyResources(Me.cpResponseOnlyColor, "cpResponseOnlyColor")
        Me.cpResponseOnlyColor.BackColor = System.Drawing.Color.Transparent
        Me.cpResponseOnlyColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpResponseOnlyColor.Color = System.Drawing.Color.Gray
        Me.cpResponseOnlyColor.ColorIndex = -1
        Me.cpResponseOnlyColor.ForeColor = System.Drawing.Color.Gray
        Me.cpResponseOnlyColor.Name = "cpResponseOnlyColor"
        Me.cpResponseOnlyColor.UseLimitedColors = False
        '
        'pnlChartFooter
        '
        Me.pnlChartFooter.Controls.Add(Me.chkAutoFormatChart)
        Me.pnlChartFooter.Controls.Add(Me.cboChartLabels)
        Me.pnlChartFooter.Controls.Add(Me.lblChartLabels)
        Me.pnlChartFooter.Controls.Add(Me.cboChartValue)
        Me.pnlChartFooter.Controls.Add(Me.lblChartValue)
        resources.ApplyResources(Me.pnlChartFooter, "pnlChartFooter")
        Me.pnlChartFooter.Name = "pnlChartFooter"
        Me.pnlChartFooter.TabStop = True
        '
        'chkAutoFormatChart
        '
        resources.ApplyResources(Me.chkAutoFormatChart, "chkAutoFormatChart")
        Me.chkAutoFormatChart.Name = "chkAutoFormatChart"
        Me.tips.SetToolTip(Me.chkAutoFormatChart, resources.GetString("chkAutoFormatChart.ToolTip"))
        Me.chkAutoFormatChart.UseVisualStyleBackColor = True
        '
        'cboChartLabels
        '
        Me.cboChartLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartLabels.FormattingEnabled = True
        Me.cboChartLabels.Items.AddRange(New Object() {resources.GetString("cboChartLabels.Items"), resources.GetString("cboChartLabels.Items1")})
        resources.ApplyResources(Me.cboChartLabels, "cboChartLabels")
        Me.cboChartLabels.Name = "cboChartLabels"
        Me.tips.SetToolTip(Me.cboChartLabels, resources.GetString("cboChartLabels.ToolTip"))
        '
        'lblChartLabels
        '
        resources.ApplyResources(Me.lblChartLabels, "lblChartLabels")
        Me.lblChartLabels.Name = "lblChartLabels"
        Me.lblChartLabels.TabStop = True
        Me.tips.SetToolTip(Me.lblChartLabels, resources.GetString("lblChartLabels.ToolTip"))
        '
        'cboChartValue
        '
        Me.cboChartValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartValue.FormattingEnabled = True
        Me.cboChartValue.Items.AddRange(New Object() {resources.GetString("cboChartValue.Items"), resources.GetString("cboChartValue.Items1"), resources.GetString("cboChartValue.Items2"), resources.GetString("cboChartValue.Items3")})
        resources.ApplyResources(Me.cboChartValue, "cboChartValue")
        Me.cboChartValue.Name = "cboChartValue"
        Me.tips.SetToolTip(Me.cboChartValue, resources.GetString("cboChartValue.ToolTip"))
        '
        'lblChartValue
        '
        resources.ApplyResources(Me.lblChartValue, "lblChartValue")
        Me.lblChartValue.Name = "lblChartValue"
        Me.lblChartValue.TabStop = True
        Me.tips.SetToolTip(Me.lblChartValue, resources.GetString("lblChartValue.ToolTip"))
        '
        'pnlChartHeader
        '
        Me.pnlChartHeader.Controls.Add(Me.cboChartColors)
        Me.pnlChartHeader.Controls.Add(Me.lblChartColors)
        resources.ApplyResources(Me.pnlChartHeader, "pnlChartHeader")
        Me.pnlChartHeader.Name = "pnlChartHeader"
        Me.pnlChartHeader.TabStop = True
        '
        'cboChartColors
        '
        Me.cboChartColors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartColors.FormattingEnabled = True
        resources.ApplyResources(Me.cboChartColors, "cboChartColors")
        Me.cboChartColors.Name = "cboChartColors"
        Me.tips.SetToolTip(Me.cboChartColors, resources.GetString("cboChartColors.ToolTip"))
        '
        'lblChartColors
        '
        resources.ApplyResources(Me.lblChartColors, "lblChartColors")
        Me.lblChartColors.Name = "lblChartColors"
        Me.lblChartColors.TabStop = True
        Me.tips.SetToolTip(Me.lblChartColors, resources.GetString("lblChartColors.ToolTip"))
        '
        'pnlRefresh
        '
        Me.pnlRefresh.Controls.Add(Me.btnRefresh)
        resources.ApplyResources(Me.pnlRefresh, "pnlRefresh")
        Me.pnlRefresh.Name = "pnlRefresh"
        Me.pnlRefresh.TabStop = True
        '
        'btnRefresh
        '
        Me.btnRefresh.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRefresh.AntiAlias = False
        Me.btnRefresh.AsHyperlink = False
        Me.btnRefresh.AutoAdjustImageColor = True
        Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnRefresh.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnRefresh.ButtonAlpha = 255
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.CornerRadius = 7
        Me.btnRefresh.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Arrow
        Me.btnRefresh.DrawBGColor = False
        Me.btnRefresh.DropDownContextMenuStrip = Nothing
        Me.btnRefresh.Highlight = True
        Me.btnRefresh.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnRefresh.Image = Nothing
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Selected = False
        Me.btnRefresh.ShowFocus = True
        Me.btnRefresh.Toggleable = False
        Me.btnRefresh.UseDarkStyle = False
        Me.btnRefresh.UseTPStyle = True
        '
        'btnChart
        '
        Me.btnChart.CollapsedImage = My.Resources.Resources.CollapsedArrow
        resources.ApplyResources(Me.btnChart, "btnChart")
        Me.btnChart.ExpandablePanel = Me.pnlChart
        Me.btnChart.Expanded = True
        Me.btnChart.ExpandedImage = My.Resources.Resources.ExpandedArrow
        Me.btnChart.FlatAppearance.BorderSize = 0
        Me.btnChart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnChart.Image = My.Resources.Resources.ExpandedArrow
        Me.btnChart.Name = "btnChart"
        Me.btnChart.UseVisualStyleBackColor = True
        '
        'lblNoSlideSelected
        '
        resources.ApplyResources(Me.lblNoSlideSelected, "lblNoSlideSelected")
        Me.lblNoSlideSelected.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblNoSlideSelected.Name = "lblNoSlideSelected"
        '
        'TTObjectSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlMain)
        Me.DoubleBuffered = True
        Me.Name = "TTObjectSettings"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlCountdown.ResumeLayout(False)
        Me.pnlCountdown.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlColors.ResumeLayout(False)
        Me.pnlColors.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.pnlChart.ResumeLayout(False)
        Me.pnlResponsesOnlyColor.ResumeLayout(False)
        Me.pnlResponsesOnlyColor.PerformLayout()
        Me.pnlChartFooter.ResumeLayout(False)
        Me.pnlChartFooter.PerformLayout()
        Me.pnlChartHeader.ResumeLayout(False)
        Me.pnlChartHeader.PerformLayout()
        Me.pnlRefresh.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblNoSlideSelected As System.Windows.Forms.Label
    Friend WithEvents pnlChart As CYVIRO.TTTaskPanePanel
    Friend WithEvents lblChartColors As Label
    Friend WithEvents cboChartColors As ComboBox
    Friend WithEvents lblChartColor1 As Label
    Friend WithEvents cpChartColor1 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor2 As Label
    Friend WithEvents pnlColors As CYVIRO.TTTaskPanePanel
    Friend WithEvents cpChartColor2 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor3 As Label
    Friend WithEvents cpChartColor3 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor4 As Label
    Friend WithEvents cpChartColor4 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor5 As Label
    Friend WithEvents cpChartColor5 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor6 As Label
    Friend WithEvents cpChartColor6 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor7 As Label
    Friend WithEvents cpChartColor7 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor8 As Label
    Friend WithEvents cpChartColor8 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor9 As Label
    Friend WithEvents cpChartColor9 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor10 As Label
    Friend WithEvents cpChartColor10 As CYVIRO.TTColorPicker
    Friend WithEvents lblDefinedLabelColors As Label
    Friend WithEvents cpDefinedLabelColor As CYVIRO.TTColorPicker
    Friend WithEvents lblChartLabels As Label
    Friend WithEvents cboChartLabels As ComboBox
    Friend WithEvents lblChartValue As Label
    Friend WithEvents cboChartValue As ComboBox
    Friend WithEvents pnlChartFooter As Panel
    Friend WithEvents pnlChartHeader As Panel
    Friend WithEvents pnlCountdown As CYVIRO.TTTaskPanePanel
    Friend WithEvents lblCountdownTime As Label
    Friend WithEvents lblCountdownSound As Label
    Friend WithEvents btnBrowseSound As CYVIRO.TTButton
    Friend WithEvents txtCountdownSound As TextBox
    Friend WithEvents chkAutoFormatChart As CheckBox
    Friend WithEvents tbCountdownSeconds As CYVIRO.TTNumericBox
    Friend WithEvents btnClearSound As CYVIRO.TTButton
    Friend WithEvents chkAutoAdvanceSlide As CheckBox
    Friend WithEvents pnlRefresh As Panel
    Friend WithEvents btnRefresh As CYVIRO.TTButton
    Friend WithEvents pnlResponsesOnlyColor As Panel
    Friend WithEvents cpResponseOnlyColor As CYVIRO.TTColorPicker
    Friend WithEvents chkResponseOnlyColor As CheckBox
    Friend WithEvents btnCountdown As CYVIRO.TTExpandButton
    Friend WithEvents btnColors As CYVIRO.TTExpandButton
    Friend WithEvents btnChart As CYVIRO.TTExpandButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents tips As ToolTip
End Class
