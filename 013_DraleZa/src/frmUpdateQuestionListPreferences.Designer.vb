<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateQuestionListPreferences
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateQuestionListPreferences))
        Me.gbContent = New CYVIRO.TTGroupBox()
        Me.btnApplyAllIncorrectPointVal = New CYVIRO.TTButton()
        Me.btnApplyAllCorrectPointVal = New CYVIRO.TTButton()
        Me.btnApplyAllBulletFormat = New CYVIRO.TTButton()
        Me.txtIncorrectPointVal = New CYVIRO.TTNumericBox()
        Me.txtCorrectPointVal = New CYVIRO.TTNumericBox()
        Me.cboAnswerFontSize = New System.Windows.Forms.ComboBox()
        Me.cboAnswerFont = New System.Windows.Forms.ComboBox()
        Me.cboQuestionFontSize = New System.Windows.Forms.ComboBox()
        Me.cboQuestionFont = New System.Windows.Forms.ComboBox()
        Me.cboBulletFormat = New System.Windows.Forms.ComboBox()
        Me.cboAnswers = New System.Windows.Forms.ComboBox()
        Me.cboQuestionType = New System.Windows.Forms.ComboBox()
        Me.lblAnswerFontSize = New System.Windows.Forms.Label()
        Me.lblQuestionFontSize = New System.Windows.Forms.Label()
        Me.lblCorrectPointVal = New System.Windows.Forms.Label()
        Me.lblIncorrectPointVal = New System.Windows.Forms.Label()
        Me.lblQuestionFont = New System.Windows.Forms.Label()
        Me.lblAnswerFont = New System.Windows.Forms.Label()
        Me.lblQuestionType = New System.Windows.Forms.Label()
        Me.lblBulletFormat = New System.Windows.Forms.Label()
        Me.lblAnswers = New System.Windows.Forms.Label()
        Me.gbPolling = New CYVIRO.TTGroupBox()
        Me.btnApplyAllCountdownSeconds = New CYVIRO.TTButton()
        Me.btnApplyAllResponseGrid = New CYVIRO.TTButton()
        Me.btnApplyAllCorrectAnswerIndicator = New CYVIRO.TTButton()
        Me.btnApplyAllCountdownTimer = New CYVIRO.TTButton()
        Me.btnApplyAllShowResults = New CYVIRO.TTButton()
        Me.txtCountdownSeconds = New CYVIRO.TTNumericBox()
        Me.chkUseCorrectAnswerIndicators = New System.Windows.Forms.CheckBox()
        Me.cboResponseGrid = New System.Windows.Forms.ComboBox()
        Me.chkShowResults = New System.Windows.Forms.CheckBox()
        Me.chkShowResponseGrid = New System.Windows.Forms.CheckBox()
        Me.chkUseCountdownTimers = New System.Windows.Forms.CheckBox()
        Me.lblCountdownSeconds = New System.Windows.Forms.Label()
        Me.btnSave = New CYVIRO.TTButton()
        Me.btnCancel = New CYVIRO.TTButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbContent.SuspendLayout()
        Me.gbPolling.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbContent
        '
        resources.ApplyResources(Me.gbContent, "gbContent")
        Me.gbContent.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbContent.BorderThickness = 1
        Me.gbContent.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbContent.Controls.Add(Me.btnApplyAllIncorrectPointVal)
        Me.gbContent.Controls.Add(Me.btnApplyAllCorrectPointVal)
        Me.gbContent.Controls.Add(Me.btnApplyAllBulletFormat)
        Me.gbContent.Controls.Add(Me.txtIncorrectPointVal)
        Me.gbContent.Controls.Add(Me.txtCorrectPointVal)
        Me.gbContent.Controls.Add(Me.cboAnswerFontSize)
        Me.gbContent.Controls.Add(Me.cboAnswerFont)
        Me.gbContent.Controls.Add(Me.cboQuestionFontSize)
        Me.gbContent.Controls.Add(Me.cboQuestionFont)
        Me.gbContent.Controls.Add(Me.cboBulletFormat)
        Me.gbContent.Controls.Add(Me.cboAnswers)
        Me.gbContent.Controls.Add(Me.cboQuestionType)
        Me.gbContent.Controls.Add(Me.lblAnswerFontSize)
        Me.gbContent.Controls.Add(Me.lblQuestionFontSize)
        Me.gbContent.Controls.Add(Me.lblCorrectPointVal)
        Me.gbContent.Controls.Add(Me.lblIncorrectPointVal)
        Me.gbContent.Controls.Add(Me.lblQuestionFont)
        Me.gbContent.Controls.Add(Me.lblAnswerFont)
        Me.gbContent.Controls.Add(Me.lblQuestionType)
        Me.gbContent.Controls.Add(Me.lblBulletFormat)
        Me.gbContent.Controls.Add(Me.lblAnswers)
        Me.gbContent.CornerRadius = 12
        Me.gbContent.DrawGradientBox = False
        Me.gbContent.GradientColor1 = System.Drawing.Color.Empty
        Me.gbContent.GradientColor2 = System.Drawing.Color.Empty
        Me.gbContent.Name = "gbContent"
        Me.gbContent.TabStop = False
        Me.gbContent.TextBackColor = System.Drawing.Color.White
        Me.gbContent.TitleInBorder = False
        '
        'btnApplyAllIncorrectPointVal
        '
        resources.ApplyResources(Me.btnApplyAllIncorrectPointVal, "btnApplyAllIncorrectPointVal")
        Me.btnApplyAllIncorrectPointVal.AntiAlias = False
        Me.btnApplyAllIncorrectPointVal.AsHyperlink = False
        Me.btnApplyAllIncorrectPointVal.AutoAdjustImageColor = True
        Me.btnApplyAllIncorrectPointVal.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAllIncorrectPointVal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAllIncorrectPointVal.ButtonAlpha = 255
        Me.btnApplyAllIncorrectPointVal.CornerRadius = 7
        Me.btnApplyAllIncorrectPointVal.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnApplyAllIncorrectPointVal.DrawBGColor = False
        Me.btnApplyAllIncorrectPointVal.DropDownContextMenuStrip = Nothing
        Me.btnApplyAllIncorrectPointVal.Highlight = True
        Me.btnApplyAllIncorrectPointVal.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAllIncorrectPointVal.Image = Nothing
        Me.btnApplyAllIncorrectPointVal.Name = "btnApplyAllIncorrectPointVal"
        Me.btnApplyAllIncorrectPointVal.Selected = False
        Me.btnApplyAllIncorrectPointVal.ShowFocus = True
        Me.btnApplyAllIncorrectPointVal.Toggleable = False
        Me.btnApplyAllIncorrectPointVal.UseDarkStyle = False
        Me.btnApplyAllIncorrectPointVal.UseTPStyle = True
        '
        'btnApplyAllCorrectPointVal
        '
        resources.ApplyResources(Me.btnApplyAllCorrectPointVal, "btnApplyAllCorrectPointVal")
        Me.btnApplyAllCorrectPointVal.AntiAlias = False
        Me.btnApplyAllCorrectPointVal.AsHyperlink = False
        Me.btnApplyAllCorrectPointVal.AutoAdjustImageColor = True
        Me.btnApplyAllCorrectPointVal.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAllCorrectPointVal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAllCorrectPointVal.ButtonAlpha = 255
        Me.btnApplyAllCorrectPointVal.CornerRadius = 7
        Me.btnApplyAllCorrectPointVal.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnApplyAllCorrectPointVal.DrawBGColor = False
        Me.btnApplyAllCorrectPointVal.DropDownContextMenuStrip = Nothing
        Me.btnApplyAllCorrectPointVal.Highlight = True
        Me.btnApplyAllCorrectPointVal.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAllCorrectPointVal.Image = Nothing
        Me.btnApplyAllCorrectPointVal.Name = "btnApplyAllCorrectPointVal"
        Me.btnApplyAllCorrectPointVal.Selected = False
        Me.btnApplyAllCorrectPointVal.ShowFocus = True
        Me.btnApplyAllCorrectPointVal.Toggleable = False
        Me.btnApplyAllCorrectPointVal.UseDarkStyle = False
        Me.btnApplyAllCorrectPointVal.UseTPStyle = True
        '
        'btnApplyAllBulletFormat
        '
        resources.ApplyResources(Me.btnApplyAllBulletFormat, "btnApplyAllBulletFormat")
        Me.btnApplyAllBulletFormat.AntiAlias = False
        Me.btnApplyAllBulletFormat.AsHyperlink = False
        Me.btnApplyAllBulletFormat.AutoAdjustImageColor = True
        Me.btnApplyAllBulletFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAllBulletFormat.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAllBulletFormat.ButtonAlpha = 255
        Me.btnApplyAllBulletFormat.CornerRadius = 7
        Me.btnApplyAllBulletFormat.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnApplyAllBulletFormat.DrawBGColor = False
        Me.btnApplyAllBulletFormat.DropDownContextMenuStrip = Nothing
        Me.btnApplyAllBulletFormat.Highlight = True
        Me.btnApplyAllBulletFormat.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAllBulletFormat.Image = Nothing
        Me.btnApplyAllBulletFormat.Name = "btnApplyAllBulletFormat"
        Me.btnApplyAllBulletFormat.Selected = False
        Me.btnApplyAllBulletFormat.ShowFocus = True
        Me.btnApplyAllBulletFormat.Toggleable = False
        Me.btnApplyAllBulletFormat.UseDarkStyle = False
        Me.btnApplyAllBulletFormat.UseTPStyle = True
        '
        'txtIncorrectPointVal
        '
        Me.txtIncorrectPointVal.AllowDecimal = True
        resources.ApplyResources(Me.txtIncorrectPointVal, "txtIncorrectPointVal")
        Me.txtIncorrectPointVal.ForeColor = System.Drawing.Color.Black
        Me.txtIncorrectPointVal.Maximum = 10000.0R
        Me.txtIncorrectPointVal.Minimum = -10000.0R
        Me.txtIncorrectPointVal.Name = "txtIncorrectPointVal"
        Me.txtIncorrectPointVal.RemoveLeadingZeroes = True
        Me.ToolTip1.SetToolTip(Me.txtIncorrectPointVal, resources.GetString("txtIncorrectPointVal.ToolTip"))
        Me.txtIncorrectPointVal.UsePlaceHolder = True
        Me.txtIncorrectPointVal.ValidateOnEnter = False
        '
        'txtCorrectPointVal
        '
        Me.txtCorrectPointVal.AllowDecimal = True
        resources.ApplyResources(Me.txtCorrectPointVal, "txtCorrectPointVal")
        Me.txtCorrectPointVal.ForeColor = System.Drawing.Color.Black
        Me.txtCorrectPointVal.Maximum = 10000.0R
        Me.txtCorrectPointVal.Minimum = -10000.0R
        Me.txtCorrectPointVal.Name = "txtCorrectPointVal"
        Me.txtCorrectPointVal.RemoveLeadingZeroes = True
        Me.ToolTip1.SetToolTip(Me.txtCorrectPointVal, resources.GetString("txtCorrectPointVal.ToolTip"))
        Me.txtCorrectPointVal.UsePlaceHolder = True
        Me.txtCorrectPointVal.ValidateOnEnter = False
        '
        'cboAnswerFontSize
        '
        resources.ApplyResources(Me.cboAnswerFontSize, "cboAnswerFontSize")
        Me.cboAnswerFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnswerFontSize.FormattingEnabled = True
        Me.cboAnswerFontSize.Name = "cboAnswerFontSize"
        Me.ToolTip1.SetToolTip(Me.cboAnswerFontSize, resources.GetString("cboAnswerFontSize.ToolTip"))
        '
        'cboAnswerFont
        '
        resources.ApplyResources(Me.cboAnswerFont, "cboAnswerFont")
        Me.cboAnswerFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnswerFont.FormattingEnabled = True
        Me.cboAnswerFont.Name = "cboAnswerFont"
        Me.ToolTip1.SetToolTip(Me.cboAnswerFont, resources.GetString("cboAnswerFont.ToolTip"))
        '
        'cboQuestionFontSize
        '
        resources.ApplyResources(Me.cboQuestionFontSize, "cboQuestionFontSize")
        Me.cboQuestionFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuestionFontSize.FormattingEnabled = True
        Me.cboQuestionFontSize.Name = "cboQuestionFontSize"
        Me.ToolTip1.SetToolTip(Me.cboQuestionFontSize, resources.GetString("cboQuestionFontSize.ToolTip"))
        '
        'cboQuestionFont
        '
        resources.ApplyResources(Me.cboQuestionFont, "cboQuestionFont")
        Me.cboQuestionFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuestionFont.FormattingEnabled = True
        Me.cboQuestionFont.Name = "cboQuestionFont"
        Me.ToolTip1.SetToolTip(Me.cboQuestionFont, resources.GetString("cboQuestionFont.ToolTip"))
        '
        'cboBulletFormat
        '
        resources.ApplyResources(Me.cboBulletFormat, "cboBulletFormat")
        Me.cboBulletFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBulletFormat.FormattingEnabled = True
        Me.cboBulletFormat.Items.AddRange(New Object() {resources.GetString("cboBulletFormat.Items"), resources.GetString("cboBulletFormat.Items1"), resources.GetString("cboBulletFormat.Items2"), resources.GetString("cboBulletFormat.Items3")})
        Me.cboBulletFormat.Name = "cboBulletFormat"
        Me.ToolTip1.SetToolTip(Me.cboBulletFormat, resources.GetString("cboBulletFormat.ToolTip"))
        '
        'cboAnswers
        '
        resources.ApplyResources(Me.cboAnswers, "cboAnswers")
        Me.cboAnswers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnswers.FormattingEnabled = True
        Me.cboAnswers.Items.AddRange(New Object() {resources.GetString("cboAnswers.Items"), resources.GetString("cboAnswers.Items1"), resources.GetString("cboAnswers.Items2"), resources.GetString("cboAnswers.Items3"), resources.GetString("cboAnswers.Items4"), resources.GetString("cboAnswers.Items5"), resources.GetString("cboAnswers.Items6"), resources.GetString("cboAnswers.Items7"), resources.GetString("cboAnswers.Items8"), resources.GetString("cboAnswers.Items9")})
        Me.cboAnswers.Name = "cboAnswers"
        Me.ToolTip1.SetToolTip(Me.cboAnswers, resources.GetString("cboAnswers.ToolTip"))
        '
        'cboQuestionType
        '
        resources.ApplyResources(Me.cboQuestionType, "cboQuestionType")
        Me.cboQuestionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuestionType.FormattingEnabled = True
        Me.cboQuestionType.Items.AddRange(New Object() {resources.GetString("cboQuestionType.Items"), resources.GetString("cboQuestionType.Items1"), resources.GetString("cboQuestionType.Items2"), resources.GetString("cboQuestionType.Items3"), resources.GetString("cboQuestionType.Items4"), resources.GetString("cboQuestionType.Items5"), resources.GetString("cboQuestionType.Items6"), resources.GetString("cboQuestionType.Items7")})
        Me.cboQuestionType.Name = "cboQuestionType"
        Me.ToolTip1.SetToolTip(Me.cboQuestionType, resources.GetString("cboQuestionType.ToolTip"))
        '
        'lblAnswerFontSize
        '
        Me.lblAnswerFontSize.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblAnswerFontSize, "lblAnswerFontSize")
        Me.lblAnswerFontSize.Name = "lblAnswerFontSize"
        Me.ToolTip1.SetToolTip(Me.lblAnswerFontSize, resources.GetString("lblAnswerFontSize.ToolTip"))
        '
        'lblQuestionFontSize
        '
        Me.lblQuestionFontSize.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblQuestionFontSize, "lblQuestionFontSize")
        Me.lblQuestionFontSize.Name = "lblQuestionFontSize"
        Me.ToolTip1.SetToolTip(Me.lblQuestionFontSize, resources.GetString("lblQuestionFontSize.ToolTip"))
        '
        'lblCorrectPointVal
        '
        Me.lblCorrectPointVal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblCorrectPointVal, "lblCorrectPointVal")
        Me.lblCorrectPointVal.Name = "lblCorrectPointVal"
        Me.ToolTip1.SetToolTip(Me.lblCorrectPointVal, resources.GetString("lblCorrectPointVal.ToolTip"))
        '
        'lblIncorrectPointVal
        '
        Me.lblIncorrectPointVal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblIncorrectPointVal, "lblIncorrectPointVal")
        Me.lblIncorrectPointVal.Name = "lblIncorrectPointVal"
        Me.ToolTip1.SetToolTip(Me.lblIncorrectPointVal, resources.GetString("lblIncorrectPointVal.ToolTip"))
        '
        'lblQuestionFont
        '
        Me.lblQuestionFont.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblQuestionFont, "lblQuestionFont")
        Me.lblQuestionFont.Name = "lblQuestionFont"
        Me.ToolTip1.SetToolTip(Me.lblQuestionFont, resources.GetString("lblQuestionFont.ToolTip"))
        '
        'lblAnswerFont
        '
        Me.lblAnswerFont.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblAnswerFont, "lblAnswerFont")
        Me.lblAnswerFont.Name = "lblAnswerFont"
        Me.ToolTip1.SetToolTip(Me.lblAnswerFont, resources.GetString("lblAnswerFont.ToolTip"))
        '
        'lblQuestionType
        '
        Me.lblQuestionType.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblQuestionType, "lblQuestionType")
        Me.lblQuestionType.Name = "lblQuestionType"
        Me.ToolTip1.SetToolTip(Me.lblQuestionType, resources.GetString("lblQuestionType.ToolTip"))
        '
        'lblBulletFormat
        '
        Me.lblBulletFormat.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblBulletFormat, "lblBulletFormat")
        Me.lblBulletFormat.Name = "lblBulletFormat"
        Me.ToolTip1.SetToolTip(Me.lblBulletFormat, resources.GetString("lblBulletFormat.ToolTip"))
        '
        'lblAnswers
        '
        Me.lblAnswers.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblAnswers, "lblAnswers")
        Me.lblAnswers.Name = "lblAnswers"
        Me.ToolTip1.SetToolTip(Me.lblAnswers, resources.GetString("lblAnswers.ToolTip"))
        '
        'gbPolling
        '
        resources.ApplyResources(Me.gbPolling, "gbPolling")
        Me.gbPolling.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbPolling.BorderThickness = 1
        Me.gbPolling.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbPolling.Controls.Add(Me.btnApplyAllCountdownSeconds)
        Me.gbPolling.Controls.Add(Me.btnApplyAllResponseGrid)
        Me.gbPolling.Controls.Add(Me.btnApplyAllCorrectAnswerIndicator)
        Me.gbPolling.Controls.Add(Me.btnApplyAllCountdownTimer)
        Me.gbPolling.Controls.Add(Me.btnApplyAllShowResults)
        Me.gbPolling.Controls.Add(Me.txtCountdownSeconds)
        Me.gbPolling.Controls.Add(Me.chkUseCorrectAnswerIndicators)
        Me.gbPolling.Controls.Add(Me.cboResponseGrid)
        Me.gbPolling.Controls.Add(Me.chkShowResults)
        Me.gbPolling.Controls.Add(Me.chkShowResponseGrid)
        Me.gbPolling.Controls.Add(Me.chkUseCountdownTimers)
        Me.gbPolling.Controls.Add(Me.lblCountdownSeconds)
        Me.gbPolling.CornerRadius = 12
        Me.gbPolling.DrawGradientBox = False
        Me.gbPolling.GradientColor1 = System.Drawing.Color.Empty
        Me.gbPolling.GradientColor2 = System.Drawing.Color.Empty
        Me.gbPolling.Name = "gbPolling"
        Me.gbPolling.TabStop = False
        Me.gbPolling.TextBackColor = System.Drawing.Color.White
        Me.gbPolling.TitleInBorder = False
        '
        'btnApplyAllCountdownSeconds
        '
        resources.ApplyResources(Me.btnApplyAllCountdownSeconds, "btnApplyAllCountdownSeconds")
        Me.btnApplyAllCountdownSeconds.AntiAlias = False
        Me.btnApplyAllCountdownSeconds.AsHyperlink = False
        Me.btnApplyAllCountdownSeconds.AutoAdjustImageColor = True
        Me.btnApplyAllCountdownSeconds.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAllCountdownSeconds.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAllCountdownSeconds.ButtonAlpha = 255
        Me.btnApplyAllCountdownSeconds.CornerRadius = 7
        Me.btnApplyAllCountdownSeconds.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnApplyAllCountdownSeconds.DrawBGColor = False
        Me.btnApplyAllCountdownSeconds.DropDownContextMenuStrip = Nothing
        Me.btnApplyAllCountdownSeconds.Highlight = True
        Me.btnApplyAllCountdownSeconds.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAllCountdownSeconds.Image = Nothing
        Me.btnApplyAllCountdownSeconds.Name = "btnApplyAllCountdownSeconds"
        Me.btnApplyAllCountdownSeconds.Selected = False
        Me.btnApplyAllCountdownSeconds.ShowFocus = True
        Me.btnApplyAllCountdownSeconds.Toggleable = False
        Me.btnApplyAllCountdownSeconds.UseDarkStyle = False
        Me.btnApplyAllCountdownSeconds.UseTPStyle = True
        '
        'btnApplyAllResponseGrid
        '
        resources.ApplyResources(Me.btnApplyAllResponseGrid, "btnApplyAllResponseGrid")
        Me.btnApplyAllResponseGrid.AntiAlias = False
        Me.btnApplyAllResponseGrid.AsHyperlink = False
        Me.btnApplyAllResponseGrid.AutoAdjustImageColor = True
        Me.btnApplyAllResponseGrid.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAllResponseGrid.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAllResponseGrid.ButtonAlpha = 255
        Me.btnApplyAllResponseGrid.CornerRadius = 7
        Me.btnApplyAllResponseGrid.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnApplyAllResponseGrid.DrawBGColor = False
        Me.btnApplyAllResponseGrid.DropDownContextMenuStrip = Nothing
        Me.btnApplyAllResponseGrid.Highlight = True
        Me.btnApplyAllResponseGrid.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAllResponseGrid.Image = Nothing
        Me.btnApplyAllResponseGrid.Name = "btnApplyAllResponseGrid"
        Me.btnApplyAllResponseGrid.Selected = False
        Me.btnApplyAllResponseGrid.ShowFocus = True
        Me.btnApplyAllResponseGrid.Toggleable = False
        Me.btnApplyAllResponseGrid.UseDarkStyle = False
        Me.btnApplyAllResponseGrid.UseTPStyle = True
        '
        'btnApplyAllCorrectAnswerIndicator
        '
        resources.ApplyResources(Me.btnApplyAllCorrectAnswerIndicator, "btnApplyAllCorrectAnswerIndicator")
        Me.btnApplyAllCorrectAnswerIndicator.AntiAlias = False
        Me.btnApplyAllCorrectAnswerIndicator.AsHyperlink = False
        Me.btnApplyAllCorrectAnswerIndicator.AutoAdjustImageColor = True
        Me.btnApplyAllCorrectAnswerIndicator.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAllCorrectAnswerIndicator.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAllCorrectAnswerIndicator.ButtonAlpha = 255
        Me.btnApplyAllCorrectAnswerIndicator.CornerRadius = 7
        Me.btnApplyAllCorrectAnswerIndicator.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnApplyAllCorrectAnswerIndicator.DrawBGColor = False
        Me.btnApplyAllCorrectAnswerIndicator.DropDownContextMenuStrip = Nothing
        Me.btnApplyAllCorrectAnswerIndicator.Highlight = True
        Me.btnApplyAllCorrectAnswerIndicator.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAllCorrectAnswerIndicator.Image = Nothing
        Me.btnApplyAllCorrectAnswerIndicator.Name = "btnApplyAllCorrectAnswerIndicator"
        Me.btnApplyAllCorrectAnswerIndicator.Selected = False
        Me.btnApplyAllCorrectAnswerIndicator.ShowFocus = True
        Me.btnApplyAllCorrectAnswerIndicator.Toggleable = False
        Me.btnApplyAllCorrectAnswerIndicator.UseDarkStyle = False
        Me.btnApplyAllCorrectAnswerIndicator.UseTPStyle = True
        '
        'btnApplyAllCountdownTimer
        '
        resources.ApplyResources(Me.btnApplyAllCountdownTimer, "btnApplyAllCountdownTimer")
        Me.btnApplyAllCountdownTimer.AntiAlias = False
        Me.btnApplyAllCountdownTimer.AsHyperlink = False
        Me.btnApplyAllCountdownTimer.AutoAdjustImageColor = True
        Me.btnApplyAllCountdownTimer.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAllCountdownTimer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAllCountdownTimer.ButtonAlpha = 255
        Me.btnApplyAllCountdownTimer.CornerRadius = 7
        Me.btnApplyAllCountdownTimer.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnApplyAllCountdownTimer.DrawBGColor = False
        Me.btnApplyAllCountdownTimer.DropDownContextMenuStrip = Nothing
        Me.btnApplyAllCountdownTimer.Highlight = True
        Me.btnApplyAllCountdownTimer.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAllCountdownTimer.Image = Nothing
        Me.btnApplyAllCountdownTimer.Name = "btnApplyAllCountdownTimer"
        Me.btnApplyAllCountdownTimer.Selected = False
        Me.btnApplyAllCountdownTimer.ShowFocus = True
        Me.btnApplyAllCountdownTimer.Toggleable = False
        Me.btnApplyAllCountdownTimer.UseDarkStyle = False
        Me.btnApplyAllCountdownTimer.UseTPStyle = True
        '
        'btnApplyAllShowResults
        '
        resources.ApplyResources(Me.btnApplyAllShowResults, "btnApplyAllShowResults")
        Me.btnApplyAllShowResults.AntiAlias = False
        Me.btnApplyAllShowResults.AsHyperlink = False
        Me.btnApplyAllShowResults.AutoAdjustImageColor = True
        Me.btnApplyAllShowResults.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApplyAllShowResults.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApplyAllShowResults.ButtonAlpha = 255
        Me.btnApplyAllShowResults.CornerRadius = 7
        Me.btnApplyAllShowResults.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnApplyAllShowResults.DrawBGColor = False
        Me.btnApplyAllShowResults.DropDownContextMenuStrip = Nothing
        Me.btnApplyAllShowResults.Highlight = True
        Me.btnApplyAllShowResults.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApplyAllShowResults.Image = Nothing
        Me.btnApplyAllShowResults.Name = "btnApplyAllShowResults"
        Me.btnApplyAllShowResults.Selected = False
        Me.btnApplyAllShowResults.ShowFocus = True
        Me.btnApplyAllShowResults.Toggleable = False
        Me.btnApplyAllShowResults.UseDarkStyle = False
        Me.btnApplyAllShowResults.UseTPStyle = True
        '
        'txtCountdownSeconds
        '
        Me.txtCountdownSeconds.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.txtCountdownSeconds, "txtCountdownSeconds")
        Me.txtCountdownSeconds.Maximum = 999.0R
        Me.txtCountdownSeconds.Minimum = 1.0R
        Me.txtCountdownSeconds.Name = "txtCountdownSeconds"
        Me.txtCountdownSeconds.RemoveLeadingZeroes = True
        Me.ToolTip1.SetToolTip(Me.txtCountdownSeconds, resources.GetString("txtCountdownSeconds.ToolTip"))
        Me.txtCountdownSeconds.UsePlaceHolder = True
        Me.txtCountdownSeconds.ValidateOnEnter = False
        '
        'chkUseCorrectAnswerIndicators
        '
        resources.ApplyResources(Me.chkUseCorrectAnswerIndicators, "chkUseCorrectAnswerIndicators")
        Me.chkUseCorrectAnswerIndicators.BackColor = System.Drawing.Color.Transparent
        Me.chkUseCorrectAnswerIndicators.Name = "chkUseCorrectAnswerIndicators"
        Me.ToolTip1.SetToolTip(Me.chkUseCorrectAnswerIndicators, resources.GetString("chkUseCorrectAnswerIndicators.ToolTip"))
        Me.chkUseCorrectAnswerIndicators.UseVisualStyleBackColor = False
        '
        'cboResponseGrid
        '
        Me.cboResponseGrid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboResponseGrid, "cboResponseGrid")
        Me.cboResponseGrid.FormattingEnabled = True
        Me.cboResponseGrid.Items.AddRange(New Object() {resources.GetString("cboResponseGrid.Items"), resources.GetString("cboResponseGrid.Items1"), resources.GetString("cboResponseGrid.Items2")})
        Me.cboResponseGrid.Name = "cboResponseGrid"
        Me.ToolTip1.SetToolTip(Me.cboResponseGrid, resources.GetString("cboResponseGrid.ToolTip"))
        '
        'chkShowResults
        '
        resources.ApplyResources(Me.chkShowResults, "chkShowResults")
        Me.chkShowResults.BackColor = System.Drawing.Color.Transparent
        Me.chkShowResults.Name = "chkShowResults"
        Me.ToolTip1.SetToolTip(Me.chkShowResults, resources.GetString("chkShowResults.ToolTip"))
        Me.chkShowResults.UseVisualStyleBackColor = False
        '
        'chkShowResponseGrid
        '
        resources.ApplyResources(Me.chkShowResponseGrid, "chkShowResponseGrid")
        Me.chkShowResponseGrid.BackColor = System.Drawing.Color.Transparent
        Me.chkShowResponseGrid.Name = "chkShowResponseGrid"
        Me.ToolTip1.SetToolTip(Me.chkShowResponseGrid, resources.GetString("chkShowResponseGrid.ToolTip"))
        Me.chkShowResponseGrid.UseVisualStyleBackColor = False
        '
        'chkUseCountdownTimers
        '
        resources.ApplyResources(Me.chkUseCountdownTimers, "chkUseCountdownTimers")
        Me.chkUseCountdownTimers.BackColor = System.Drawing.Color.Transparent
        Me.chkUseCountdownTimers.Name = "chkUseCountdownTimers"
        Me.ToolTip1.SetToolTip(Me.chkUseCountdownTimers, resources.GetString("chkUseCountdownTimers.ToolTip"))
        Me.chkUseCountdownTimers.UseVisualStyleBackColor = False
        '
        'lblCountdownSeconds
        '
        resources.ApplyResources(Me.lblCountdownSeconds, "lblCountdownSeconds")
        Me.lblCountdownSeconds.BackColor = System.Drawing.Color.Transparent
        Me.lblCountdownSeconds.Name = "lblCountdownSeconds"
        Me.ToolTip1.SetToolTip(Me.lblCountdownSeconds, resources.GetString("lblCountdownSeconds.ToolTip"))
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.AntiAlias = False
        Me.btnSave.AsHyperlink = False
        Me.btnSave.AutoAdjustImageColor = True
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnSave.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSave.ButtonAlpha = 255
        Me.btnSave.CornerRadius = 7
        Me.btnSave.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnSave.DrawBGColor = False
        Me.btnSave.DropDownContextMenuStrip = Nothing
        Me.btnSave.Highlight = True
        Me.btnSave.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSave.Image = Nothing
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Selected = False
        Me.btnSave.ShowFocus = True
        Me.btnSave.Toggleable = False
        Me.btnSave.UseDarkStyle = False
        Me.btnSave.UseTPStyle = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnCancel.DrawBGColor = False
        Me.btnCancel.DropDownContextMenuStrip = Nothing
        Me.btnCancel.Highlight = True
        Me.btnCancel.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCancel.Image = Nothing
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Selected = False
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Toggleable = False
        Me.btnCancel.UseDarkStyle = False
        Me.btnCancel.UseTPStyle = True
        '
        'frmUpdateQuestionListPreferences
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gbPolling)
        Me.Controls.Add(Me.gbContent)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdateQuestionListPreferences"
        Me.ShowIcon = False
        Me.gbContent.ResumeLayout(False)
        Me.gbContent.PerformLayout()
        Me.gbPolling.ResumeLayout(False)
        Me.gbPolling.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbContent As CYVIRO.TTGroupBox
    Friend WithEvents gbPolling As CYVIRO.TTGroupBox
    Friend WithEvents btnSave As CYVIRO.TTButton
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents lblAnswerFontSize As System.Windows.Forms.Label
    Friend WithEvents lblQuestionFontSize As System.Windows.Forms.Label
    Friend WithEvents lblCorrectPointVal As System.Windows.Forms.Label
    Friend WithEvents lblIncorrectPointVal As System.Windows.Forms.Label
    Friend WithEvents lblQuestionFont As System.Windows.Forms.Label
    Friend WithEvents lblAnswerFont As System.Windows.Forms.Label
    Friend WithEvents lblQuestionType As System.Windows.Forms.Label
    Friend WithEvents lblBulletFormat As System.Windows.Forms.Label
    Friend WithEvents lblAnswers As System.Windows.Forms.Label
    Friend WithEvents cboQuestionType As System.Windows.Forms.ComboBox
    Friend WithEvents cboAnswerFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboAnswerFont As System.Windows.Forms.ComboBox
    Friend WithEvents cboQuestionFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboQuestionFont As System.Windows.Forms.ComboBox
    Friend WithEvents cboBulletFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cboAnswers As System.Windows.Forms.ComboBox
    Friend WithEvents txtIncorrectPointVal As CYVIRO.TTNumericBox
    Friend WithEvents txtCorrectPointVal As CYVIRO.TTNumericBox
    Friend WithEvents btnApplyAllIncorrectPointVal As CYVIRO.TTButton
    Friend WithEvents btnApplyAllCorrectPointVal As CYVIRO.TTButton
    Friend WithEvents btnApplyAllBulletFormat As CYVIRO.TTButton
    Friend WithEvents txtCountdownSeconds As CYVIRO.TTNumericBox
    Friend WithEvents chkUseCorrectAnswerIndicators As System.Windows.Forms.CheckBox
    Friend WithEvents cboResponseGrid As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowResults As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowResponseGrid As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseCountdownTimers As System.Windows.Forms.CheckBox
    Friend WithEvents lblCountdownSeconds As System.Windows.Forms.Label
    Friend WithEvents btnApplyAllResponseGrid As CYVIRO.TTButton
    Friend WithEvents btnApplyAllCorrectAnswerIndicator As CYVIRO.TTButton
    Friend WithEvents btnApplyAllCountdownTimer As CYVIRO.TTButton
    Friend WithEvents btnApplyAllShowResults As CYVIRO.TTButton
    Friend WithEvents btnApplyAllCountdownSeconds As CYVIRO.TTButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
