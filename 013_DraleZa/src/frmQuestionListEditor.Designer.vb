<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuestionListEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuestionListEditor))
        Me.lblName = New System.Windows.Forms.Label()
        Me.cboVersion = New System.Windows.Forms.ComboBox()
        Me.pnlEditor = New System.Windows.Forms.Panel()
        Me.pnlExpandedBlade = New CYVIRO.TTPanel()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnPin = New System.Windows.Forms.Button()
        Me.pbIsGrouped = New System.Windows.Forms.PictureBox()
        Me.lblQuestionNum = New System.Windows.Forms.Label()
        Me.pbHasStandards = New System.Windows.Forms.PictureBox()
        Me.cboQuestions = New System.Windows.Forms.ComboBox()
        Me.oEditor = New DraleZa.TTHTMLEditor()
        Me.mnuQuestion = New System.Windows.Forms.ContextMenuStrip()
        Me.mnuQuestionAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuQuestionDuplicate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuQuestionDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateQuestionListPreferences = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersions = New System.Windows.Forms.ContextMenuStrip()
        Me.mnuVersionsAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersionsEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersionsRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersionsDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.oQList = New DraleZa.QuestionListView()
        Me.pnlVersionWarning = New System.Windows.Forms.Panel()
        Me.pnlWarning = New CYVIRO.TTPanel()
        Me.pbCaution = New System.Windows.Forms.PictureBox()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnStandards = New CYVIRO.TTButton()
        Me.pnlQuestionToggle = New System.Windows.Forms.Panel()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.btnPreviousQuestion = New CYVIRO.TTButton()
        Me.btnNextQuestion = New CYVIRO.TTButton()
        Me.pnlCloseQuestion = New System.Windows.Forms.Panel()
        Me.btnCloseQuestion = New CYVIRO.TTButton()
        Me.pnlSaveDock = New System.Windows.Forms.Panel()
        Me.btnSaveClose = New CYVIRO.TTButton()
        Me.pnlCancelDock = New System.Windows.Forms.Panel()
        Me.btnCancel = New CYVIRO.TTButton()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.pnlNameContainer = New System.Windows.Forms.Panel()
        Me.pnlVerticalBar = New System.Windows.Forms.Panel()
        Me.btnScreenshot = New CYVIRO.TTButton()
        Me.btnChart = New CYVIRO.TTButton()
        Me.pnlVersionContainer = New System.Windows.Forms.Panel()
        Me.btnSave = New CYVIRO.TTButton()
        Me.btnPrint = New CYVIRO.TTButton()
        Me.btnVersions = New CYVIRO.TTButton()
        Me.btnEdit = New CYVIRO.TTButton()
        Me.pnlQuestionSettings = New CYVIRO.TTPanel()
        Me.ucQuestionSettings = New TTUserControls.TTQuestionSettings()
        Me.pnlEditor.SuspendLayout()
        Me.pnlExpandedBlade.SuspendLayout()
        CType(Me.pbIsGrouped, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbHasStandards, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuQuestion.SuspendLayout()
        Me.mnuVersions.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlVersionWarning.SuspendLayout()
        Me.pnlWarning.SuspendLayout()
        CType(Me.pbCaution, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.pnlQuestionToggle.SuspendLayout()
        Me.pnlCloseQuestion.SuspendLayout()
        Me.pnlSaveDock.SuspendLayout()
        Me.pnlCancelDock.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlNameContainer.SuspendLayout()
        Me.pnlVersionContainer.SuspendLayout()
        Me.pnlQuestionSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Name = "lblName"
        Me.lblName.UseMnemonic = False
        '
        'cboVersion
        '
        Me.cboVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboVersion, "cboVersion")
        Me.cboVersion.FormattingEnabled = True
        Me.cboVersion.Name = "cboVersion"
        '
        'pnlEditor
        '
        Me.pnlEditor.BackColor = System.Drawing.Color.White
        Me.pnlEditor.Controls.Add(Me.pnlExpandedBlade)
        Me.pnlEditor.Controls.Add(Me.oEditor)
        resources.ApplyResources(Me.pnlEditor, "pnlEditor")
        Me.pnlEditor.Name = "pnlEditor"
        '
        'pnlExpandedBlade
        '
        Me.pnlExpandedBlade.BackgroundImage = My.Resources.Resources.QuestionEditorBackground
        resources.ApplyResources(Me.pnlExpandedBlade, "pnlExpandedBlade")
        Me.pnlExpandedBlade.BorderColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.pnlExpandedBlade.Controls.Add(Me.btnPreview)
        Me.pnlExpandedBlade.Controls.Add(Me.btnPin)
        Me.pnlExpandedBlade.Controls.Add(Me.pbIsGrouped)
        Me.pnlExpandedBlade.Controls.Add(Me.lblQuestionNum)
        Me.pnlExpandedBlade.Controls.Add(Me.pbHasStandards)
        Me.pnlExpandedBlade.Controls.Add(Me.cboQuestions)
        Me.pnlExpandedBlade.DrawCustomBorder = True
        Me.pnlExpandedBlade.DrawPill = True
        Me.pnlExpandedBlade.FillArea = False
        Me.pnlExpandedBlade.Name = "pnlExpandedBlade"
        Me.pnlExpandedBlade.PillFillColor = System.Drawing.Color.White
        Me.pnlExpandedBlade.PillHeight = 8
        Me.pnlExpandedBlade.PillText = Nothing
        Me.pnlExpandedBlade.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPreview
        '
        resources.ApplyResources(Me.btnPreview, "btnPreview")
        Me.btnPreview.BackColor = System.Drawing.Color.Transparent
        Me.btnPreview.BackgroundImage = My.Resources.Resources.PreviewIcon
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.UseVisualStyleBackColor = False
        '
        'btnPin
        '
        resources.ApplyResources(Me.btnPin, "btnPin")
        Me.btnPin.Image = My.Resources.Resources.CloseEditQuestion
        Me.btnPin.Name = "btnPin"
        Me.btnPin.UseVisualStyleBackColor = True
        '
        'pbIsGrouped
        '
        resources.ApplyResources(Me.pbIsGrouped, "pbIsGrouped")
        Me.pbIsGrouped.BackColor = System.Drawing.Color.Transparent
        Me.pbIsGrouped.Image = My.Resources.Resources.passages_16
        Me.pbIsGrouped.Name = "pbIsGrouped"
        Me.pbIsGrouped.TabStop = False
        '
        'lblQuestionNum
        '
        resources.ApplyResources(Me.lblQuestionNum, "lblQuestionNum")
        Me.lblQuestionNum.BackColor = System.Drawing.Color.Transparent
        Me.lblQuestionNum.Name = "lblQuestionNum"
        '
        'pbHasStandards
        '
        resources.ApplyResources(Me.pbHasStandards, "pbHasStandards")
        Me.pbHasStandards.BackColor = System.Drawing.Color.Transparent
        Me.pbHasStandards.Image = My.Resources.Resources.standard_16
        Me.pbHasStandards.Name = "pbHasStandards"
        Me.pbHasStandards.TabStop = False
        '
        'cboQuestions
        '
        resources.ApplyResources(Me.cboQuestions, "cboQuestions")
        Me.cboQuestions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuestions.FormattingEnabled = True
        Me.cboQuestions.Name = "cboQuestions"
        '
        'oEditor
        '
        resources.ApplyResources(Me.oEditor, "oEditor")
        Me.oEditor.BackColor = System.Drawing.Color.Transparent
        Me.oEditor.IsSessionEditor = False
        Me.oEditor.Name = "oEditor"
        '
        'mnuQuestion
        '
        Me.mnuQuestion.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuQuestionAdd, Me.mnuQuestionDuplicate, Me.mnuQuestionDelete, Me.mnuImport, Me.mnuUpdateQuestionListPreferences})
        Me.mnuQuestion.Name = "mnuEdit"
        resources.ApplyResources(Me.mnuQuestion, "mnuQuestion")
        '
        'mnuQuestionAdd
        '
        Me.mnuQuestionAdd.Name = "mnuQuestionAdd"
        resources.ApplyResources(Me.mnuQuestionAdd, "mnuQuestionAdd")
        '
        'mnuQuestionDuplicate
        '
        Me.mnuQuestionDuplicate.Name = "mnuQuestionDuplicate"
        resources.ApplyResources(Me.mnuQuestionDuplicate, "mnuQuestionDuplicate")
        '
        'mnuQuestionDelete
        '
        Me.mnuQuestionDelete.Name = "mnuQuestionDelete"
        resources.ApplyResources(Me.mnuQuestionDelete, "mnuQuestionDelete")
        '
        'mnuImport
        '
        Me.mnuImport.Name = "mnuImport"
        resources.ApplyResources(Me.mnuImport, "mnuImport")
        '
        'mnuUpdateQuestionListPreferences
        '
        Me.mnuUpdateQuestionListPreferences.Name = "mnuUpdateQuestionListPreferences"
        resources.ApplyResources(Me.mnuUpdateQuestionListPreferences, "mnuUpdateQuestionListPreferences")
        '
        'mnuVersions
        '
        Me.mnuVersions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVersionsAdd, Me.mnuVersionsEdit, Me.mnuVersionsRename, Me.mnuVersionsDelete})
        Me.mnuVersions.Name = "mnuVersions"
        resources.ApplyResources(Me.mnuVersions, "mnuVersions")
        '
        'mnuVersionsAdd
        '
        Me.mnuVersionsAdd.Name = "mnuVersionsAdd"
        resources.ApplyResources(Me.mnuVersionsAdd, "mnuVersionsAdd")
        '
        'mnuVersionsEdit
        '
        Me.mnuVersionsEdit.Name = "mnuVersionsEdit"
        resources.ApplyResources(Me.mnuVersionsEdit, "mnuVersionsEdit")
        '
        'mnuVersionsRename
        '
        Me.mnuVersionsRename.Name = "mnuVersionsRename"
        resources.ApplyResources(Me.mnuVersionsRename, "mnuVersionsRename")
        '
        'mnuVersionsDelete
        '
        Me.mnuVersionsDelete.Name = "mnuVersionsDelete"
        resources.ApplyResources(Me.mnuVersionsDelete, "mnuVersionsDelete")
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.Transparent
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMain.Controls.Add(Me.pnlEditor)
        Me.pnlMain.Controls.Add(Me.ElementHost1)
        Me.pnlMain.Controls.Add(Me.pnlVersionWarning)
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.Name = "pnlMain"
        '
        'ElementHost1
        '
        resources.ApplyResources(Me.ElementHost1, "ElementHost1")
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Child = Me.oQList
        '
        'pnlVersionWarning
        '
        Me.pnlVersionWarning.BackColor = System.Drawing.Color.Transparent
        Me.pnlVersionWarning.Controls.Add(Me.pnlWarning)
        resources.ApplyResources(Me.pnlVersionWarning, "pnlVersionWarning")
        Me.pnlVersionWarning.Name = "pnlVersionWarning"
        '
        'pnlWarning
        '
        Me.pnlWarning.BorderColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(137, Byte), Integer), CType(CType(137, Byte), Integer))
        Me.pnlWarning.Controls.Add(Me.pbCaution)
        Me.pnlWarning.Controls.Add(Me.lblWarning)
        resources.ApplyResources(Me.pnlWarning, "pnlWarning")
        Me.pnlWarning.DrawCustomBorder = True
        Me.pnlWarning.DrawPill = True
        Me.pnlWarning.FillArea = False
        Me.pnlWarning.Name = "pnlWarning"
        Me.pnlWarning.PillFillColor = System.Drawing.Color.White
        Me.pnlWarning.PillHeight = 8
        Me.pnlWarning.PillText = Nothing
        Me.pnlWarning.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbCaution
        '
        Me.pbCaution.Image = My.Resources.Resources.Caution_icon32
        resources.ApplyResources(Me.pbCaution, "pbCaution")
        Me.pbCaution.Name = "pbCaution"
        Me.pbCaution.TabStop = False
        '
        'lblWarning
        '
        resources.ApplyResources(Me.lblWarning, "lblWarning")
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblWarning.Name = "lblWarning"
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.Transparent
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.btnStandards)
        Me.pnlBottom.Controls.Add(Me.pnlQuestionToggle)
        Me.pnlBottom.Controls.Add(Me.pnlCloseQuestion)
        Me.pnlBottom.Controls.Add(Me.pnlSaveDock)
        Me.pnlBottom.Controls.Add(Me.pnlCancelDock)
        resources.ApplyResources(Me.pnlBottom, "pnlBottom")
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.TabStop = True
        '
        'btnStandards
        '
        Me.btnStandards.AntiAlias = False
        Me.btnStandards.AsHyperlink = False
        Me.btnStandards.AutoAdjustImageColor = True
        Me.btnStandards.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnStandards.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnStandards.ButtonAlpha = 255
        resources.ApplyResources(Me.btnStandards, "btnStandards")
        Me.btnStandards.CornerRadius = 7
        Me.btnStandards.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnStandards.DrawBGColor = False
        Me.btnStandards.DropDownContextMenuStrip = Nothing
        Me.btnStandards.ForeColor = System.Drawing.Color.Black
        Me.btnStandards.Highlight = True
        Me.btnStandards.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnStandards.Image = Nothing
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Selected = False
        Me.btnStandards.ShowFocus = True
        Me.btnStandards.Toggleable = False
        Me.btnStandards.UseDarkStyle = False
        Me.btnStandards.UseTPStyle = True
        '
        'pnlQuestionToggle
        '
        Me.pnlQuestionToggle.Controls.Add(Me.lblQuestion)
        Me.pnlQuestionToggle.Controls.Add(Me.btnPreviousQuestion)
        Me.pnlQuestionToggle.Controls.Add(Me.btnNextQuestion)
        resources.ApplyResources(Me.pnlQuestionToggle, "pnlQuestionToggle")
        Me.pnlQuestionToggle.Name = "pnlQuestionToggle"
        '
        'lblQuestion
        '
        resources.ApplyResources(Me.lblQuestion, "lblQuestion")
        Me.lblQuestion.Name = "lblQuestion"
        '
        'btnPreviousQuestion
        '
        resources.ApplyResources(Me.btnPreviousQuestion, "btnPreviousQuestion")
        Me.btnPreviousQuestion.AntiAlias = False
        Me.btnPreviousQuestion.AsHyperlink = False
        Me.btnPreviousQuestion.AutoAdjustImageColor = True
        Me.btnPreviousQuestion.BackColor = System.Drawing.Color.Transparent
        Me.btnPreviousQuestion.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPreviousQuestion.ButtonAlpha = 0
        Me.btnPreviousQuestion.CornerRadius = 7
        Me.btnPreviousQuestion.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnPreviousQuestion.DrawBGColor = False
        Me.btnPreviousQuestion.DropDownContextMenuStrip = Nothing
        Me.btnPreviousQuestion.ForeColor = System.Drawing.Color.Black
        Me.btnPreviousQuestion.Highlight = True
        Me.btnPreviousQuestion.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnPreviousQuestion.Image = My.Resources.Resources.previousQuestion
        Me.btnPreviousQuestion.Name = "btnPreviousQuestion"
        Me.btnPreviousQuestion.Selected = False
        Me.btnPreviousQuestion.ShowBorder = False
        Me.btnPreviousQuestion.ShowFocus = True
        Me.btnPreviousQuestion.Toggleable = False
        Me.btnPreviousQuestion.UseDarkStyle = False
        Me.btnPreviousQuestion.UseTPStyle = False
        '
        'btnNextQuestion
        '
        resources.ApplyResources(Me.btnNextQuestion, "btnNextQuestion")
        Me.btnNextQuestion.AntiAlias = False
        Me.btnNextQuestion.AsHyperlink = False
        Me.btnNextQuestion.AutoAdjustImageColor = True
        Me.btnNextQuestion.BackColor = System.Drawing.Color.Transparent
        Me.btnNextQuestion.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnNextQuestion.ButtonAlpha = 0
        Me.btnNextQuestion.CornerRadius = 7
        Me.btnNextQuestion.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnNextQuestion.DrawBGColor = False
        Me.btnNextQuestion.DropDownContextMenuStrip = Nothing
        Me.btnNextQuestion.ForeColor = System.Drawing.Color.Black
        Me.btnNextQuestion.Highlight = True
        Me.btnNextQuestion.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnNextQuestion.Image = My.Resources.Resources.nextQuestion
        Me.btnNextQuestion.Name = "btnNextQuestion"
        Me.btnNextQuestion.Selected = False
        Me.btnNextQuestion.ShowBorder = False
        Me.btnNextQuestion.ShowFocus = True
        Me.btnNextQuestion.Toggleable = False
        Me.btnNextQuestion.UseDarkStyle = False
        Me.btnNextQuestion.UseTPStyle = False
        '
        'pnlCloseQuestion
        '
        Me.pnlCloseQuestion.Controls.Add(Me.btnCloseQuestion)
        resources.ApplyResources(Me.pnlCloseQuestion, "pnlCloseQuestion")
        Me.pnlCloseQuestion.Name = "pnlCloseQuestion"
        '
        'btnCloseQuestion
        '
        resources.ApplyResources(Me.btnCloseQuestion, "btnCloseQuestion")
        Me.btnCloseQuestion.AntiAlias = False
        Me.btnCloseQuestion.AsHyperlink = False
        Me.btnCloseQuestion.AutoAdjustImageColor = True
        Me.btnCloseQuestion.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCloseQuestion.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCloseQuestion.ButtonAlpha = 255
        Me.btnCloseQuestion.CornerRadius = 7
        Me.btnCloseQuestion.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnCloseQuestion.DrawBGColor = False
        Me.btnCloseQuestion.DropDownContextMenuStrip = Nothing
        Me.btnCloseQuestion.ForeColor = System.Drawing.Color.Black
        Me.btnCloseQuestion.Highlight = True
        Me.btnCloseQuestion.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCloseQuestion.Image = Nothing
        Me.btnCloseQuestion.Name = "btnCloseQuestion"
        Me.btnCloseQuestion.Selected = False
        Me.btnCloseQuestion.ShowFocus = True
        Me.btnCloseQuestion.Toggleable = False
        Me.btnCloseQuestion.UseDarkStyle = False
        Me.btnCloseQuestion.UseTPStyle = True
        '
        'pnlSaveDock
        '
        Me.pnlSaveDock.Controls.Add(Me.btnSaveClose)
        resources.ApplyResources(Me.pnlSaveDock, "pnlSaveDock")
        Me.pnlSaveDock.Name = "pnlSaveDock"
        '
        'btnSaveClose
        '
        Me.btnSaveClose.AntiAlias = False
        Me.btnSaveClose.AsHyperlink = False
        Me.btnSaveClose.AutoAdjustImageColor = True
        Me.btnSaveClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnSaveClose.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSaveClose.ButtonAlpha = 255
        resources.ApplyResources(Me.btnSaveClose, "btnSaveClose")
        Me.btnSaveClose.CornerRadius = 7
        Me.btnSaveClose.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnSaveClose.DrawBGColor = False
        Me.btnSaveClose.DropDownContextMenuStrip = Nothing
        Me.btnSaveClose.ForeColor = System.Drawing.Color.Black
        Me.btnSaveClose.Highlight = True
        Me.btnSaveClose.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSaveClose.Image = Nothing
        Me.btnSaveClose.Name = "btnSaveClose"
        Me.btnSaveClose.Selected = False
        Me.btnSaveClose.ShowFocus = True
        Me.btnSaveClose.Toggleable = False
        Me.btnSaveClose.UseDarkStyle = False
        Me.btnSaveClose.UseTPStyle = True
        '
        'pnlCancelDock
        '
        Me.pnlCancelDock.Controls.Add(Me.btnCancel)
        resources.ApplyResources(Me.pnlCancelDock, "pnlCancelDock")
        Me.pnlCancelDock.Name = "pnlCancelDock"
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
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.Transparent
        Me.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTop.Controls.Add(Me.pnlNameContainer)
        Me.pnlTop.Controls.Add(Me.btnScreenshot)
        Me.pnlTop.Controls.Add(Me.btnChart)
        Me.pnlTop.Controls.Add(Me.pnlVersionContainer)
        Me.pnlTop.Controls.Add(Me.btnSave)
        Me.pnlTop.Controls.Add(Me.btnPrint)
        Me.pnlTop.Controls.Add(Me.btnVersions)
        Me.pnlTop.Controls.Add(Me.btnEdit)
        resources.ApplyResources(Me.pnlTop, "pnlTop")
        Me.pnlTop.Name = "pnlTop"
        '
        'pnlNameContainer
        '
        Me.pnlNameContainer.BackColor = System.Drawing.Color.Transparent
        Me.pnlNameContainer.Controls.Add(Me.pnlVerticalBar)
        Me.pnlNameContainer.Controls.Add(Me.lblName)
        resources.ApplyResources(Me.pnlNameContainer, "pnlNameContainer")
        Me.pnlNameContainer.Name = "pnlNameContainer"
        '
        'pnlVerticalBar
        '
        Me.pnlVerticalBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(137, Byte), Integer), CType(CType(137, Byte), Integer))
        resources.ApplyResources(Me.pnlVerticalBar, "pnlVerticalBar")
        Me.pnlVerticalBar.Name = "pnlVerticalBar"
        '
        'btnScreenshot
        '
        Me.btnScreenshot.AntiAlias = False
        Me.btnScreenshot.AsHyperlink = False
        Me.btnScreenshot.AutoAdjustImageColor = True
        Me.btnScreenshot.BackColor = System.Drawing.Color.Transparent
        Me.btnScreenshot.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnScreenshot.ButtonAlpha = 0
        resources.ApplyResources(Me.btnScreenshot, "btnScreenshot")
        Me.btnScreenshot.CornerRadius = 5
        Me.btnScreenshot.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnScreenshot.DrawBGColor = False
        Me.btnScreenshot.DropDownContextMenuStrip = Nothing
        Me.btnScreenshot.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnScreenshot.Highlight = True
        Me.btnScreenshot.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnScreenshot.Image = My.Resources.Resources.Screenshot
        Me.btnScreenshot.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnScreenshot.Name = "btnScreenshot"
        Me.btnScreenshot.Selected = False
        Me.btnScreenshot.ShowBorder = False
        Me.btnScreenshot.ShowFocus = True
        Me.btnScreenshot.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnScreenshot.Toggleable = True
        Me.btnScreenshot.UseDarkStyle = False
        Me.btnScreenshot.UseTPStyle = False
        '
        'btnChart
        '
        Me.btnChart.AntiAlias = False
        Me.btnChart.AsHyperlink = False
        Me.btnChart.AutoAdjustImageColor = True
        Me.btnChart.BackColor = System.Drawing.Color.Transparent
        Me.btnChart.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnChart.ButtonAlpha = 0
        resources.ApplyResources(Me.btnChart, "btnChart")
        Me.btnChart.CornerRadius = 5
        Me.btnChart.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnChart.DrawBGColor = False
        Me.btnChart.DropDownContextMenuStrip = Nothing
        Me.btnChart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnChart.Highlight = True
        Me.btnChart.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnChart.Image = My.Resources.Resources.Chart
        Me.btnChart.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnChart.Name = "btnChart"
        Me.btnChart.Selected = False
        Me.btnChart.ShowBorder = False
        Me.btnChart.ShowFocus = True
        Me.btnChart.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnChart.Toggleable = True
        Me.btnChart.UseDarkStyle = False
        Me.btnChart.UseTPStyle = False
        '
        'pnlVersionContainer
        '
        Me.pnlVersionContainer.Controls.Add(Me.cboVersion)
        resources.ApplyResources(Me.pnlVersionContainer, "pnlVersionContainer")
        Me.pnlVersionContainer.Name = "pnlVersionContainer"
        '
        'btnSave
        '
        Me.btnSave.AntiAlias = False
        Me.btnSave.AsHyperlink = False
        Me.btnSave.AutoAdjustImageColor = True
        Me.btnSave.BackColor = System.Drawing.Color.Transparent
        Me.btnSave.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSave.ButtonAlpha = 0
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.CornerRadius = 5
        Me.btnSave.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnSave.DrawBGColor = False
        Me.btnSave.DropDownContextMenuStrip = Nothing
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnSave.Highlight = True
        Me.btnSave.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSave.Image = My.Resources.Resources.Save
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Selected = False
        Me.btnSave.ShowBorder = False
        Me.btnSave.ShowFocus = True
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSave.Toggleable = False
        Me.btnSave.UseDarkStyle = False
        Me.btnSave.UseTPStyle = False
        '
        'btnPrint
        '
        Me.btnPrint.AntiAlias = False
        Me.btnPrint.AsHyperlink = False
        Me.btnPrint.AutoAdjustImageColor = True
        Me.btnPrint.BackColor = System.Drawing.Color.Transparent
        Me.btnPrint.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPrint.ButtonAlpha = 0
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.CornerRadius = 5
        Me.btnPrint.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnPrint.DrawBGColor = False
        Me.btnPrint.DropDownContextMenuStrip = Nothing
        Me.btnPrint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnPrint.Highlight = True
        Me.btnPrint.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnPrint.Image = My.Resources.Resources.Print
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Selected = False
        Me.btnPrint.ShowBorder = False
        Me.btnPrint.ShowFocus = True
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnPrint.Toggleable = False
        Me.btnPrint.UseDarkStyle = False
        Me.btnPrint.UseTPStyle = False
        '
        'btnVersions
        '
        Me.btnVersions.AntiAlias = False
        Me.btnVersions.AsHyperlink = False
        Me.btnVersions.AutoAdjustImageColor = True
        Me.btnVersions.BackColor = System.Drawing.Color.Transparent
        Me.btnVersions.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnVersions.ButtonAlpha = 0
        resources.ApplyResources(Me.btnVersions, "btnVersions")
        Me.btnVersions.ContextMenuStrip = Me.mnuVersions
        Me.btnVersions.CornerRadius = 5
        Me.btnVersions.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnVersions.DisplayMenuArrow = CYVIRO.Common.MenuArrow.Always
        Me.btnVersions.DrawBGColor = False
        Me.btnVersions.DropDownContextMenuStrip = Me.mnuVersions
        Me.btnVersions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnVersions.Highlight = True
        Me.btnVersions.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnVersions.Image = My.Resources.Resources.Version
        Me.btnVersions.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVersions.Name = "btnVersions"
        Me.btnVersions.Selected = False
        Me.btnVersions.ShowBorder = False
        Me.btnVersions.ShowFocus = True
        Me.btnVersions.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVersions.Toggleable = False
        Me.btnVersions.UseDarkStyle = False
        Me.btnVersions.UseTPStyle = False
        '
        'btnEdit
        '
        Me.btnEdit.AntiAlias = False
        Me.btnEdit.AsHyperlink = False
        Me.btnEdit.AutoAdjustImageColor = True
        Me.btnEdit.BackColor = System.Drawing.Color.Transparent
        Me.btnEdit.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEdit.ButtonAlpha = 0
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.ContextMenuStrip = Me.mnuQuestion
        Me.btnEdit.CornerRadius = 5
        Me.btnEdit.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEdit.DisplayMenuArrow = CYVIRO.Common.MenuArrow.Always
        Me.btnEdit.DrawBGColor = False
        Me.btnEdit.DropDownContextMenuStrip = Me.mnuQuestion
        Me.btnEdit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnEdit.Highlight = True
        Me.btnEdit.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEdit.Image = My.Resources.Resources.Question
        Me.btnEdit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Selected = False
        Me.btnEdit.ShowBorder = False
        Me.btnEdit.ShowFocus = True
        Me.btnEdit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnEdit.Toggleable = False
        Me.btnEdit.UseDarkStyle = False
        Me.btnEdit.UseTPStyle = False
        '
        'pnlQuestionSettings
        '
        resources.ApplyResources(Me.pnlQuestionSettings, "pnlQuestionSettings")
        Me.pnlQuestionSettings.BackColor = System.Drawing.Color.Transparent
        Me.pnlQuestionSettings.BorderColor = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(142, Byte), Integer))
        Me.pnlQuestionSettings.Controls.Add(Me.ucQuestionSettings)
        Me.pnlQuestionSettings.DrawCustomBorder = False
        Me.pnlQuestionSettings.DrawPill = True
        Me.pnlQuestionSettings.FillArea = False
        Me.pnlQuestionSettings.Name = "pnlQuestionSettings"
        Me.pnlQuestionSettings.PillFillColor = System.Drawing.Color.White
        Me.pnlQuestionSettings.PillHeight = 8
        Me.pnlQuestionSettings.PillText = Nothing
        Me.pnlQuestionSettings.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ucQuestionSettings
        '
        resources.ApplyResources(Me.ucQuestionSettings, "ucQuestionSettings")
        Me.ucQuestionSettings.BackColor = System.Drawing.Color.Transparent
        Me.ucQuestionSettings.GroupingOptionsExpanded = True
        Me.ucQuestionSettings.InDraleZa = False
        Me.ucQuestionSettings.IsInSessionEditor = False
        Me.ucQuestionSettings.IsOffice2007 = False
        Me.ucQuestionSettings.Name = "ucQuestionSettings"
        Me.ucQuestionSettings.PollingOptionsExpanded = False
        Me.ucQuestionSettings.QuestionOptionsExpanded = True
        Me.ucQuestionSettings.ScoringOptionsExpanded = False
        '
        'frmQuestionListEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlQuestionSettings)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "frmQuestionListEditor"
        Me.pnlEditor.ResumeLayout(False)
        Me.pnlExpandedBlade.ResumeLayout(False)
        Me.pnlExpandedBlade.PerformLayout()
        CType(Me.pbIsGrouped, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbHasStandards, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuQuestion.ResumeLayout(False)
        Me.mnuVersions.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlVersionWarning.ResumeLayout(False)
        Me.pnlWarning.ResumeLayout(False)
        CType(Me.pbCaution, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlQuestionToggle.ResumeLayout(False)
        Me.pnlQuestionToggle.PerformLayout()
        Me.pnlCloseQuestion.ResumeLayout(False)
        Me.pnlSaveDock.ResumeLayout(False)
        Me.pnlCancelDock.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlNameContainer.ResumeLayout(False)
        Me.pnlVersionContainer.ResumeLayout(False)
        Me.pnlQuestionSettings.ResumeLayout(False)
        Me.pnlQuestionSettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents cboVersion As System.Windows.Forms.ComboBox
    Friend WithEvents pnlEditor As System.Windows.Forms.Panel
    Friend WithEvents btnPin As System.Windows.Forms.Button
    Friend WithEvents btnEdit As CYVIRO.TTButton
    Friend WithEvents mnuQuestion As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuQuestionAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuQuestionDuplicate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuQuestionDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ucQuestionSettings As TTUserControls.TTQuestionSettings
    Friend WithEvents btnVersions As CYVIRO.TTButton
    Friend WithEvents mnuVersions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuVersionsAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersionsRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersionsDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboQuestions As System.Windows.Forms.ComboBox
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents oEditor As DraleZa.TTHTMLEditor
    Friend WithEvents mnuVersionsEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbHasStandards As System.Windows.Forms.PictureBox
    Friend WithEvents pbIsGrouped As System.Windows.Forms.PictureBox
    Friend WithEvents lblQuestionNum As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents btnStandards As CYVIRO.TTButton
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnSaveClose As CYVIRO.TTButton
    Friend WithEvents pnlVerticalBar As System.Windows.Forms.Panel
    Friend WithEvents pnlQuestionSettings As CYVIRO.TTPanel
    Friend oQList As DraleZa.QuestionListView
    Friend WithEvents pnlVersionWarning As System.Windows.Forms.Panel
    Friend WithEvents pnlWarning As CYVIRO.TTPanel
    Friend WithEvents pbCaution As System.Windows.Forms.PictureBox
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents pnlExpandedBlade As CYVIRO.TTPanel
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents pnlNameContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlVersionContainer As System.Windows.Forms.Panel
    Friend WithEvents btnScreenshot As CYVIRO.TTButton
    Friend WithEvents btnChart As CYVIRO.TTButton
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnPrint As CYVIRO.TTButton
    Friend WithEvents btnSave As CYVIRO.TTButton
    Friend WithEvents btnPreviousQuestion As CYVIRO.TTButton
    Friend WithEvents btnNextQuestion As CYVIRO.TTButton
    Friend WithEvents pnlQuestionToggle As System.Windows.Forms.Panel
    Friend WithEvents pnlCancelDock As System.Windows.Forms.Panel
    Friend WithEvents pnlSaveDock As System.Windows.Forms.Panel
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents pnlCloseQuestion As System.Windows.Forms.Panel
    Friend WithEvents btnCloseQuestion As CYVIRO.TTButton
    Friend WithEvents mnuUpdateQuestionListPreferences As System.Windows.Forms.ToolStripMenuItem
End Class
