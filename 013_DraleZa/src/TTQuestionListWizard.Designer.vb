<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTQuestionListWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTQuestionListWizard))
        Me.cboFavorites = New System.Windows.Forms.ComboBox()
        Me.lblFavorites = New System.Windows.Forms.Label()
        Me.tbDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblDateField = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.tbCountdownSeconds = New CYVIRO.TTNumericBox()
        Me.cboResponseGrid = New System.Windows.Forms.ComboBox()
        Me.chkShowResponseGrid = New System.Windows.Forms.CheckBox()
        Me.lblCountdownSeconds = New System.Windows.Forms.Label()
        Me.chkUseCountdownTimers = New System.Windows.Forms.CheckBox()
        Me.chkUseCorrectAnswerIndicators = New System.Windows.Forms.CheckBox()
        Me.chkShowResults = New System.Windows.Forms.CheckBox()
        Me.btnSaveAsFavorite = New CYVIRO.TTButton()
        Me.tbNumQuestions = New CYVIRO.TTNumericBox()
        Me.tbIncorrectPtVal = New CYVIRO.TTNumericBox()
        Me.tbCorrectPtVal = New CYVIRO.TTNumericBox()
        Me.cboNumAnswers = New System.Windows.Forms.ComboBox()
        Me.cboBulletFormat = New System.Windows.Forms.ComboBox()
        Me.lblBulletFormat = New System.Windows.Forms.Label()
        Me.lblNumAnswers = New System.Windows.Forms.Label()
        Me.lblNumQuestions = New System.Windows.Forms.Label()
        Me.cboAnswerFontSize = New System.Windows.Forms.ComboBox()
        Me.cboAnswerFont = New System.Windows.Forms.ComboBox()
        Me.cboQuestionFontSize = New System.Windows.Forms.ComboBox()
        Me.cboQuestionFont = New System.Windows.Forms.ComboBox()
        Me.cboQuestionType = New System.Windows.Forms.ComboBox()
        Me.lblQuestionType = New System.Windows.Forms.Label()
        Me.lblAnswerFontFamily = New System.Windows.Forms.Label()
        Me.lblQuestionFontFamily = New System.Windows.Forms.Label()
        Me.lblIncorrectPtVal = New System.Windows.Forms.Label()
        Me.lblCorrectPtVal = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblTemplateSettings = New System.Windows.Forms.Label()
        Me.btnCancel = New CYVIRO.TTButton()
        Me.btnCreateList = New CYVIRO.TTButton()
        Me.pbToggleSettings = New System.Windows.Forms.PictureBox()
        Me.gbGeneral = New CYVIRO.TTGroupBox()
        Me.lblQuestionFontSize = New System.Windows.Forms.Label()
        Me.lblAnswerFontSize = New System.Windows.Forms.Label()
        Me.gbContent = New CYVIRO.TTGroupBox()
        Me.pnlTemplateSettings = New System.Windows.Forms.Panel()
        Me.gbPolling = New CYVIRO.TTGroupBox()
        CType(Me.pbToggleSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbGeneral.SuspendLayout()
        Me.gbContent.SuspendLayout()
        Me.pnlTemplateSettings.SuspendLayout()
        Me.gbPolling.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboFavorites
        '
        Me.cboFavorites.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFavorites.DropDownWidth = 170
        resources.ApplyResources(Me.cboFavorites, "cboFavorites")
        Me.cboFavorites.FormattingEnabled = True
        Me.cboFavorites.Name = "cboFavorites"
        '
        'lblFavorites
        '
        resources.ApplyResources(Me.lblFavorites, "lblFavorites")
        Me.lblFavorites.BackColor = System.Drawing.Color.Transparent
        Me.lblFavorites.Name = "lblFavorites"
        '
        'tbDescription
        '
        resources.ApplyResources(Me.tbDescription, "tbDescription")
        Me.tbDescription.Name = "tbDescription"
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'lblDateField
        '
        resources.ApplyResources(Me.lblDateField, "lblDateField")
        Me.lblDateField.BackColor = System.Drawing.Color.Transparent
        Me.lblDateField.Name = "lblDateField"
        '
        'lblDate
        '
        resources.ApplyResources(Me.lblDate, "lblDate")
        Me.lblDate.BackColor = System.Drawing.Color.Transparent
        Me.lblDate.Name = "lblDate"
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'tbName
        '
        resources.ApplyResources(Me.tbName, "tbName")
        Me.tbName.Name = "tbName"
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
        'cboResponseGrid
        '
        Me.cboResponseGrid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboResponseGrid, "cboResponseGrid")
        Me.cboResponseGrid.FormattingEnabled = True
        Me.cboResponseGrid.Name = "cboResponseGrid"
        '
        'chkShowResponseGrid
        '
        resources.ApplyResources(Me.chkShowResponseGrid, "chkShowResponseGrid")
        Me.chkShowResponseGrid.BackColor = System.Drawing.Color.Transparent
        Me.chkShowResponseGrid.Name = "chkShowResponseGrid"
        Me.chkShowResponseGrid.UseVisualStyleBackColor = False
        '
        'lblCountdownSeconds
        '
        resources.ApplyResources(Me.lblCountdownSeconds, "lblCountdownSeconds")
        Me.lblCountdownSeconds.BackColor = System.Drawing.Color.Transparent
        Me.lblCountdownSeconds.Name = "lblCountdownSeconds"
        '
        'chkUseCountdownTimers
        '
        resources.ApplyResources(Me.chkUseCountdownTimers, "chkUseCountdownTimers")
        Me.chkUseCountdownTimers.BackColor = System.Drawing.Color.Transparent
        Me.chkUseCountdownTimers.Name = "chkUseCountdownTimers"
        Me.chkUseCountdownTimers.UseVisualStyleBackColor = False
        '
        'chkUseCorrectAnswerIndicators
        '
        resources.ApplyResources(Me.chkUseCorrectAnswerIndicators, "chkUseCorrectAnswerIndicators")
        Me.chkUseCorrectAnswerIndicators.BackColor = System.Drawing.Color.Transparent
        Me.chkUseCorrectAnswerIndicators.Name = "chkUseCorrectAnswerIndicators"
        Me.chkUseCorrectAnswerIndicators.UseVisualStyleBackColor = False
        '
        'chkShowResults
        '
        resources.ApplyResources(Me.chkShowResults, "chkShowResults")
        Me.chkShowResults.BackColor = System.Drawing.Color.Transparent
        Me.chkShowResults.Checked = True
        Me.chkShowResults.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowResults.Name = "chkShowResults"
        Me.chkShowResults.UseVisualStyleBackColor = False
        '
        'btnSaveAsFavorite
        '
        resources.ApplyResources(Me.btnSaveAsFavorite, "btnSaveAsFavorite")
        Me.btnSaveAsFavorite.AntiAlias = False
        Me.btnSaveAsFavorite.AsHyperlink = False
        Me.btnSaveAsFavorite.AutoAdjustImageColor = True
        Me.btnSaveAsFavorite.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnSaveAsFavorite.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSaveAsFavorite.ButtonAlpha = 255
        Me.btnSaveAsFavorite.CornerRadius = 7
        Me.btnSaveAsFavorite.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Plus
        Me.btnSaveAsFavorite.DrawBGColor = False
        Me.btnSaveAsFavorite.DropDownContextMenuStrip = Nothing
        Me.btnSaveAsFavorite.ForeColor = System.Drawing.Color.Black
        Me.btnSaveAsFavorite.Highlight = True
        Me.btnSaveAsFavorite.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSaveAsFavorite.Image = Nothing
        Me.btnSaveAsFavorite.Name = "btnSaveAsFavorite"
        Me.btnSaveAsFavorite.Selected = False
        Me.btnSaveAsFavorite.ShowFocus = True
        Me.btnSaveAsFavorite.Toggleable = False
        Me.btnSaveAsFavorite.UseDarkStyle = False
        Me.btnSaveAsFavorite.UseTPStyle = True
        '
        'tbNumQuestions
        '
        Me.tbNumQuestions.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.tbNumQuestions, "tbNumQuestions")
        Me.tbNumQuestions.Maximum = 999.0R
        Me.tbNumQuestions.Minimum = 1.0R
        Me.tbNumQuestions.Name = "tbNumQuestions"
        Me.tbNumQuestions.RemoveLeadingZeroes = True
        Me.tbNumQuestions.UsePlaceHolder = True
        Me.tbNumQuestions.ValidateOnEnter = False
        '
        'tbIncorrectPtVal
        '
        Me.tbIncorrectPtVal.AllowDecimal = True
        Me.tbIncorrectPtVal.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.tbIncorrectPtVal, "tbIncorrectPtVal")
        Me.tbIncorrectPtVal.Maximum = 10000.0R
        Me.tbIncorrectPtVal.Minimum = -10000.0R
        Me.tbIncorrectPtVal.Name = "tbIncorrectPtVal"
        Me.tbIncorrectPtVal.RemoveLeadingZeroes = True
        Me.tbIncorrectPtVal.UsePlaceHolder = True
        Me.tbIncorrectPtVal.ValidateOnEnter = False
        '
        'tbCorrectPtVal
        '
        Me.tbCorrectPtVal.AllowDecimal = True
        Me.tbCorrectPtVal.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.tbCorrectPtVal, "tbCorrectPtVal")
        Me.tbCorrectPtVal.Maximum = 10000.0R
        Me.tbCorrectPtVal.Minimum = -10000.0R
        Me.tbCorrectPtVal.Name = "tbCorrectPtVal"
        Me.tbCorrectPtVal.RemoveLeadingZeroes = True
        Me.tbCorrectPtVal.UsePlaceHolder = True
        Me.tbCorrectPtVal.ValidateOnEnter = False
        '
        'cboNumAnswers
        '
        Me.cboNumAnswers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNumAnswers.FormattingEnabled = True
        resources.ApplyResources(Me.cboNumAnswers, "cboNumAnswers")
        Me.cboNumAnswers.Name = "cboNumAnswers"
        '
        'cboBulletFormat
        '
        Me.cboBulletFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBulletFormat.FormattingEnabled = True
        resources.ApplyResources(Me.cboBulletFormat, "cboBulletFormat")
        Me.cboBulletFormat.Name = "cboBulletFormat"
        '
        'lblBulletFormat
        '
        resources.ApplyResources(Me.lblBulletFormat, "lblBulletFormat")
        Me.lblBulletFormat.BackColor = System.Drawing.Color.Transparent
        Me.lblBulletFormat.Name = "lblBulletFormat"
        '
        'lblNumAnswers
        '
        resources.ApplyResources(Me.lblNumAnswers, "lblNumAnswers")
        Me.lblNumAnswers.BackColor = System.Drawing.Color.Transparent
        Me.lblNumAnswers.Name = "lblNumAnswers"
        '
        'lblNumQuestions
        '
        resources.ApplyResources(Me.lblNumQuestions, "lblNumQuestions")
        Me.lblNumQuestions.BackColor = System.Drawing.Color.Transparent
        Me.lblNumQuestions.Name = "lblNumQuestions"
        '
        'cboAnswerFontSize
        '
        Me.cboAnswerFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnswerFontSize.FormattingEnabled = True
        resources.ApplyResources(Me.cboAnswerFontSize, "cboAnswerFontSize")
        Me.cboAnswerFontSize.Name = "cboAnswerFontSize"
        '
        'cboAnswerFont
        '
        Me.cboAnswerFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnswerFont.FormattingEnabled = True
        resources.ApplyResources(Me.cboAnswerFont, "cboAnswerFont")
        Me.cboAnswerFont.Name = "cboAnswerFont"
        '
        'cboQuestionFontSize
        '
        Me.cboQuestionFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuestionFontSize.FormattingEnabled = True
        resources.ApplyResources(Me.cboQuestionFontSize, "cboQuestionFontSize")
        Me.cboQuestionFontSize.Name = "cboQuestionFontSize"
        '
        'cboQuestionFont
        '
        Me.cboQuestionFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuestionFont.FormattingEnabled = True
        resources.ApplyResources(Me.cboQuestionFont, "cboQuestionFont")
        Me.cboQuestionFont.Name = "cboQuestionFont"
        '
        'cboQuestionType
        '
        Me.cboQuestionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuestionType.FormattingEnabled = True
        Me.cboQuestionType.Items.AddRange(New Object() {resources.GetString("cboQuestionType.Items"), resources.GetString("cboQuestionType.Items1"), resources.GetString("cboQuestionType.Items2"), resources.GetString("cboQuestionType.Items3"), resources.GetString("cboQuestionType.Items4"), resources.GetString("cboQuestionType.Items5"), resources.GetString("cboQuestionType.Items6"), resources.GetString("cboQuestionType.Items7")})
        resources.ApplyResources(Me.cboQuestionType, "cboQuestionType")
        Me.cboQuestionType.Name = "cboQuestionType"
        '
        'lblQuestionType
        '
        resources.ApplyResources(Me.lblQuestionType, "lblQuestionType")
        Me.lblQuestionType.BackColor = System.Drawing.Color.Transparent
        Me.lblQuestionType.Name = "lblQuestionType"
        '
        'lblAnswerFontFamily
        '
        resources.ApplyResources(Me.lblAnswerFontFamily, "lblAnswerFontFamily")
        Me.lblAnswerFontFamily.BackColor = System.Drawing.Color.Transparent
        Me.lblAnswerFontFamily.Name = "lblAnswerFontFamily"
        '
        'lblQuestionFontFamily
        '
        resources.ApplyResources(Me.lblQuestionFontFamily, "lblQuestionFontFamily")
        Me.lblQuestionFontFamily.BackColor = System.Drawing.Color.Transparent
        Me.lblQuestionFontFamily.Name = "lblQuestionFontFamily"
        '
        'lblIncorrectPtVal
        '
        resources.ApplyResources(Me.lblIncorrectPtVal, "lblIncorrectPtVal")
        Me.lblIncorrectPtVal.BackColor = System.Drawing.Color.Transparent
        Me.lblIncorrectPtVal.Name = "lblIncorrectPtVal"
        '
        'lblCorrectPtVal
        '
        resources.ApplyResources(Me.lblCorrectPtVal, "lblCorrectPtVal")
        Me.lblCorrectPtVal.BackColor = System.Drawing.Color.Transparent
        Me.lblCorrectPtVal.Name = "lblCorrectPtVal"
        '
        'lblInfo
        '
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.ForeColor = System.Drawing.Color.Black
        Me.lblInfo.Name = "lblInfo"
        '
        'lblTemplateSettings
        '
        resources.ApplyResources(Me.lblTemplateSettings, "lblTemplateSettings")
        Me.lblTemplateSettings.ForeColor = System.Drawing.Color.Black
        Me.lblTemplateSettings.Name = "lblTemplateSettings"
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
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Plus
        Me.btnCancel.DrawBGColor = False
        Me.btnCancel.DropDownContextMenuStrip = Nothing
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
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
        'btnCreateList
        '
        resources.ApplyResources(Me.btnCreateList, "btnCreateList")
        Me.btnCreateList.AntiAlias = False
        Me.btnCreateList.AsHyperlink = False
        Me.btnCreateList.AutoAdjustImageColor = True
        Me.btnCreateList.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCreateList.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCreateList.ButtonAlpha = 255
        Me.btnCreateList.CornerRadius = 7
        Me.btnCreateList.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Plus
        Me.btnCreateList.DrawBGColor = False
        Me.btnCreateList.DropDownContextMenuStrip = Nothing
        Me.btnCreateList.ForeColor = System.Drawing.Color.Black
        Me.btnCreateList.Highlight = True
        Me.btnCreateList.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCreateList.Image = Nothing
        Me.btnCreateList.Name = "btnCreateList"
        Me.btnCreateList.Selected = False
        Me.btnCreateList.ShowFocus = True
        Me.btnCreateList.Toggleable = False
        Me.btnCreateList.UseDarkStyle = False
        Me.btnCreateList.UseTPStyle = True
        '
        'pbToggleSettings
        '
        Me.pbToggleSettings.Image = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        resources.ApplyResources(Me.pbToggleSettings, "pbToggleSettings")
        Me.pbToggleSettings.Name = "pbToggleSettings"
        Me.pbToggleSettings.TabStop = False
        '
        'gbGeneral
        '
        Me.gbGeneral.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbGeneral.BorderThickness = 1
        Me.gbGeneral.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbGeneral.Controls.Add(Me.tbName)
        Me.gbGeneral.Controls.Add(Me.cboFavorites)
        Me.gbGeneral.Controls.Add(Me.lblName)
        Me.gbGeneral.Controls.Add(Me.lblDate)
        Me.gbGeneral.Controls.Add(Me.lblFavorites)
        Me.gbGeneral.Controls.Add(Me.lblDateField)
        Me.gbGeneral.Controls.Add(Me.lblDescription)
        Me.gbGeneral.Controls.Add(Me.tbDescription)
        Me.gbGeneral.CornerRadius = 12
        Me.gbGeneral.DrawGradientBox = False
        resources.ApplyResources(Me.gbGeneral, "gbGeneral")
        Me.gbGeneral.GradientColor1 = System.Drawing.Color.Empty
        Me.gbGeneral.GradientColor2 = System.Drawing.Color.Empty
        Me.gbGeneral.Name = "gbGeneral"
        Me.gbGeneral.TabStop = False
        Me.gbGeneral.TextBackColor = System.Drawing.Color.White
        Me.gbGeneral.TitleInBorder = False
        '
        'lblQuestionFontSize
        '
        resources.ApplyResources(Me.lblQuestionFontSize, "lblQuestionFontSize")
        Me.lblQuestionFontSize.BackColor = System.Drawing.Color.Transparent
        Me.lblQuestionFontSize.Name = "lblQuestionFontSize"
        '
        'lblAnswerFontSize
        '
        resources.ApplyResources(Me.lblAnswerFontSize, "lblAnswerFontSize")
        Me.lblAnswerFontSize.BackColor = System.Drawing.Color.Transparent
        Me.lblAnswerFontSize.Name = "lblAnswerFontSize"
        '
        'gbContent
        '
        Me.gbContent.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbContent.BorderThickness = 1
        Me.gbContent.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbContent.Controls.Add(Me.lblAnswerFontSize)
        Me.gbContent.Controls.Add(Me.lblQuestionFontSize)
        Me.gbContent.Controls.Add(Me.lblCorrectPtVal)
        Me.gbContent.Controls.Add(Me.tbNumQuestions)
        Me.gbContent.Controls.Add(Me.lblIncorrectPtVal)
        Me.gbContent.Controls.Add(Me.tbIncorrectPtVal)
        Me.gbContent.Controls.Add(Me.lblQuestionFontFamily)
        Me.gbContent.Controls.Add(Me.tbCorrectPtVal)
        Me.gbContent.Controls.Add(Me.lblAnswerFontFamily)
        Me.gbContent.Controls.Add(Me.cboNumAnswers)
        Me.gbContent.Controls.Add(Me.lblQuestionType)
        Me.gbContent.Controls.Add(Me.cboBulletFormat)
        Me.gbContent.Controls.Add(Me.cboQuestionType)
        Me.gbContent.Controls.Add(Me.lblBulletFormat)
        Me.gbContent.Controls.Add(Me.cboQuestionFont)
        Me.gbContent.Controls.Add(Me.lblNumAnswers)
        Me.gbContent.Controls.Add(Me.cboQuestionFontSize)
        Me.gbContent.Controls.Add(Me.lblNumQuestions)
        Me.gbContent.Controls.Add(Me.cboAnswerFont)
        Me.gbContent.Controls.Add(Me.cboAnswerFontSize)
        Me.gbContent.CornerRadius = 12
        Me.gbContent.DrawGradientBox = False
        resources.ApplyResources(Me.gbContent, "gbContent")
        Me.gbContent.GradientColor1 = System.Drawing.Color.Empty
        Me.gbContent.GradientColor2 = System.Drawing.Color.Empty
        Me.gbContent.Name = "gbContent"
        Me.gbContent.TabStop = False
        Me.gbContent.TextBackColor = System.Drawing.Color.White
        Me.gbContent.TitleInBorder = False
        '
        'pnlTemplateSettings
        '
        resources.ApplyResources(Me.pnlTemplateSettings, "pnlTemplateSettings")
        Me.pnlTemplateSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pnlTemplateSettings.Controls.Add(Me.gbPolling)
        Me.pnlTemplateSettings.Controls.Add(Me.gbContent)
        Me.pnlTemplateSettings.Name = "pnlTemplateSettings"
        '
        'gbPolling
        '
        Me.gbPolling.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbPolling.BorderThickness = 1
        Me.gbPolling.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbPolling.Controls.Add(Me.tbCountdownSeconds)
        Me.gbPolling.Controls.Add(Me.chkUseCorrectAnswerIndicators)
        Me.gbPolling.Controls.Add(Me.cboResponseGrid)
        Me.gbPolling.Controls.Add(Me.chkShowResults)
        Me.gbPolling.Controls.Add(Me.chkShowResponseGrid)
        Me.gbPolling.Controls.Add(Me.chkUseCountdownTimers)
        Me.gbPolling.Controls.Add(Me.lblCountdownSeconds)
        Me.gbPolling.CornerRadius = 12
        Me.gbPolling.DrawGradientBox = False
        resources.ApplyResources(Me.gbPolling, "gbPolling")
        Me.gbPolling.GradientColor1 = System.Drawing.Color.Empty
        Me.gbPolling.GradientColor2 = System.Drawing.Color.Empty
        Me.gbPolling.Name = "gbPolling"
        Me.gbPolling.TabStop = False
        Me.gbPolling.TextBackColor = System.Drawing.Color.White
        Me.gbPolling.TitleInBorder = False
        '
        'TTQuestionListWizard
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.Controls.Add(Me.btnSaveAsFavorite)
        Me.Controls.Add(Me.pnlTemplateSettings)
        Me.Controls.Add(Me.gbGeneral)
        Me.Controls.Add(Me.pbToggleSettings)
        Me.Controls.Add(Me.btnCreateList)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblTemplateSettings)
        Me.Controls.Add(Me.lblInfo)
        Me.Name = "TTQuestionListWizard"
        CType(Me.pbToggleSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbGeneral.ResumeLayout(False)
        Me.gbGeneral.PerformLayout()
        Me.gbContent.ResumeLayout(False)
        Me.gbContent.PerformLayout()
        Me.pnlTemplateSettings.ResumeLayout(False)
        Me.gbPolling.ResumeLayout(False)
        Me.gbPolling.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDateField As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents lblFavorites As System.Windows.Forms.Label
    Friend WithEvents tbDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cboFavorites As System.Windows.Forms.ComboBox
    Friend WithEvents lblIncorrectPtVal As System.Windows.Forms.Label
    Friend WithEvents lblCorrectPtVal As System.Windows.Forms.Label
    Friend WithEvents lblAnswerFontFamily As System.Windows.Forms.Label
    Friend WithEvents lblQuestionFontFamily As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblTemplateSettings As System.Windows.Forms.Label
    Friend WithEvents cboQuestionType As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuestionType As System.Windows.Forms.Label
    Friend WithEvents cboAnswerFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboAnswerFont As System.Windows.Forms.ComboBox
    Friend WithEvents cboQuestionFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboQuestionFont As System.Windows.Forms.ComboBox
    Friend WithEvents lblNumQuestions As System.Windows.Forms.Label
    Friend WithEvents lblNumAnswers As System.Windows.Forms.Label
    Friend WithEvents cboBulletFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblBulletFormat As System.Windows.Forms.Label
    Friend WithEvents chkUseCountdownTimers As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseCorrectAnswerIndicators As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowResults As System.Windows.Forms.CheckBox
    Friend WithEvents lblCountdownSeconds As System.Windows.Forms.Label
    Friend WithEvents chkShowResponseGrid As System.Windows.Forms.CheckBox
    Friend WithEvents cboNumAnswers As System.Windows.Forms.ComboBox
    Friend WithEvents cboResponseGrid As System.Windows.Forms.ComboBox
    Friend WithEvents tbIncorrectPtVal As CYVIRO.TTNumericBox
    Friend WithEvents tbCorrectPtVal As CYVIRO.TTNumericBox
    Friend WithEvents tbCountdownSeconds As CYVIRO.TTNumericBox
    Friend WithEvents tbNumQuestions As CYVIRO.TTNumericBox
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnCreateList As CYVIRO.TTButton
    Friend WithEvents btnSaveAsFavorite As CYVIRO.TTButton
    Friend WithEvents pbToggleSettings As System.Windows.Forms.PictureBox
    Friend WithEvents gbGeneral As CYVIRO.TTGroupBox
    Friend WithEvents lblQuestionFontSize As System.Windows.Forms.Label
    Friend WithEvents lblAnswerFontSize As System.Windows.Forms.Label
    Friend WithEvents gbContent As CYVIRO.TTGroupBox
    Friend WithEvents pnlTemplateSettings As System.Windows.Forms.Panel
    Friend WithEvents gbPolling As CYVIRO.TTGroupBox
End Class
