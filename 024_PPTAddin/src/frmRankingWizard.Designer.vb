<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRankingWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRankingWizard))
        Me.lstItems = New System.Windows.Forms.ListBox()
        Me.lblItems = New System.Windows.Forms.Label()
        Me.txtXAxis = New System.Windows.Forms.TextBox()
        Me.lblXAxis = New System.Windows.Forms.Label()
        Me.lblYAxis = New System.Windows.Forms.Label()
        Me.txtYAxis = New System.Windows.Forms.TextBox()
        Me.lblZAxis = New System.Windows.Forms.Label()
        Me.txtZAxis = New System.Windows.Forms.TextBox()
        Me.optPairedComparison = New System.Windows.Forms.RadioButton()
        Me.optStandardComparison = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkNoPreference = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optGroupItem = New System.Windows.Forms.RadioButton()
        Me.optGroupCriteria = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkFirstResponse = New System.Windows.Forms.CheckBox()
        Me.chkAutoAdvance = New System.Windows.Forms.CheckBox()
        Me.chkShowChart = New System.Windows.Forms.CheckBox()
        Me.chkAutoPoll = New System.Windows.Forms.CheckBox()
        Me.pnlPage1 = New System.Windows.Forms.Panel()
        Me.btnAddItem = New TurningControls.StandardButton()
        Me.btnItemsSave = New CYVIRO.TTButton()
        Me.btnItemsImport = New CYVIRO.TTButton()
        Me.btnSaveScale = New CYVIRO.TTButton()
        Me.btnImportScale = New CYVIRO.TTButton()
        Me.btnResetScale = New TurningControls.StandardButton()
        Me.lstvScale = New frmRankingWizard.FauxListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtNewItem = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlPageTwo = New System.Windows.Forms.Panel()
        Me.prgProgress = New System.Windows.Forms.ProgressBar()
        Me.picSlide = New System.Windows.Forms.PictureBox()
        Me.picCriteria = New System.Windows.Forms.PictureBox()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.lstCriteriaImage = New System.Windows.Forms.Label()
        Me.lblSlideImage = New System.Windows.Forms.Label()
        Me.btnCancel = New TurningControls.StandardButton()
        Me.btnContinue = New TurningControls.StandardButton()
        Me.btnBack = New TurningControls.StandardButton()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.pnlPage1.SuspendLayout()
        Me.pnlPageTwo.SuspendLayout()
        CType(Me.picSlide, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCriteria, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstItems
        '
        Me.lstItems.FormattingEnabled = True
        resources.ApplyResources(Me.lstItems, "lstItems")
        Me.lstItems.Name = "lstItems"
        Me.lstItems.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'lblItems
        '
        resources.ApplyResources(Me.lblItems, "lblItems")
        Me.lblItems.Name = "lblItems"
        '
        'txtXAxis
        '
        resources.ApplyResources(Me.txtXAxis, "txtXAxis")
        Me.txtXAxis.Name = "txtXAxis"
        '
        'lblXAxis
        '
        resources.ApplyResources(Me.lblXAxis, "lblXAxis")
        Me.lblXAxis.Name = "lblXAxis"
        '
        'lblYAxis
        '
        resources.ApplyResources(Me.lblYAxis, "lblYAxis")
        Me.lblYAxis.Name = "lblYAxis"
        '
        'txtYAxis
        '
        resources.ApplyResources(Me.txtYAxis, "txtYAxis")
        Me.txtYAxis.Name = "txtYAxis"
        '
        'lblZAxis
        '
        resources.ApplyResources(Me.lblZAxis, "lblZAxis")
        Me.lblZAxis.Name = "lblZAxis"
        '
        'txtZAxis
        '
        resources.ApplyResources(Me.txtZAxis, "txtZAxis")
        Me.txtZAxis.Name = "txtZAxis"
        '
        'optPairedComparison
        '
        resources.ApplyResources(Me.optPairedComparison, "optPairedComparison")
        Me.optPairedComparison.Name = "optPairedComparison"
        Me.optPairedComparison.TabStop = True
        '
        'optStandardComparison
        '
        Me.optStandardComparison.Checked = True
        resources.ApplyResources(Me.optStandardComparison, "optStandardComparison")
        Me.optStandardComparison.Name = "optStandardComparison"
        Me.optStandardComparison.TabStop = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNoPreference)
        Me.GroupBox1.Controls.Add(Me.optPairedComparison)
        Me.GroupBox1.Controls.Add(Me.optStandardComparison)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'chkNoPreference
        '
        resources.ApplyResources(Me.chkNoPreference, "chkNoPreference")
        Me.chkNoPreference.Name = "chkNoPreference"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optGroupItem)
        Me.GroupBox2.Controls.Add(Me.optGroupCriteria)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'optGroupItem
        '
        resources.ApplyResources(Me.optGroupItem, "optGroupItem")
        Me.optGroupItem.Name = "optGroupItem"
        Me.optGroupItem.TabStop = True
        '
        'optGroupCriteria
        '
        Me.optGroupCriteria.Checked = True
        resources.ApplyResources(Me.optGroupCriteria, "optGroupCriteria")
        Me.optGroupCriteria.Name = "optGroupCriteria"
        Me.optGroupCriteria.TabStop = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkFirstResponse)
        Me.GroupBox3.Controls.Add(Me.chkAutoAdvance)
        Me.GroupBox3.Controls.Add(Me.chkShowChart)
        Me.GroupBox3.Controls.Add(Me.chkAutoPoll)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'chkFirstResponse
        '
        resources.ApplyResources(Me.chkFirstResponse, "chkFirstResponse")
        Me.chkFirstResponse.Name = "chkFirstResponse"
        '
        'chkAutoAdvance
        '
        Me.chkAutoAdvance.Checked = True
        Me.chkAutoAdvance.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.chkAutoAdvance, "chkAutoAdvance")
        Me.chkAutoAdvance.Name = "chkAutoAdvance"
        '
        'chkShowChart
        '
        resources.ApplyResources(Me.chkShowChart, "chkShowChart")
        Me.chkShowChart.Name = "chkShowChart"
        '
        'chkAutoPoll
        '
        Me.chkAutoPoll.Checked = True
        Me.chkAutoPoll.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.chkAutoPoll, "chkAutoPoll")
        Me.chkAutoPoll.Name = "chkAutoPoll"
        '
        'pnlPage1
        '
        Me.pnlPage1.Controls.Add(Me.btnAddItem)
        Me.pnlPage1.Controls.Add(Me.btnItemsSave)
        Me.pnlPage1.Controls.Add(Me.btnItemsImport)
        Me.pnlPage1.Controls.Add(Me.btnSaveScale)
        Me.pnlPage1.Controls.Add(Me.btnImportScale)
        Me.pnlPage1.Controls.Add(Me.btnResetScale)
        Me.pnlPage1.Controls.Add(Me.lstvScale)
        Me.pnlPage1.Controls.Add(Me.txtNewItem)
        Me.pnlPage1.Controls.Add(Me.lstItems)
        Me.pnlPage1.Controls.Add(Me.txtXAxis)
        Me.pnlPage1.Controls.Add(Me.txtYAxis)
        Me.pnlPage1.Controls.Add(Me.txtZAxis)
        Me.pnlPage1.Controls.Add(Me.lblZAxis)
        Me.pnlPage1.Controls.Add(Me.lblYAxis)
        Me.pnlPage1.Controls.Add(Me.lblXAxis)
        Me.pnlPage1.Controls.Add(Me.Label1)
        Me.pnlPage1.Controls.Add(Me.lblItems)
        resources.ApplyResources(Me.pnlPage1, "pnlPage1")
        Me.pnlPage1.Name = "pnlPage1"
        '
        'btnAddItem
        '
        Me.btnAddItem.ButtonStyle = TurningControls.TurningButtonStyle.OkayButton
        resources.ApplyResources(Me.btnAddItem, "btnAddItem")
        Me.btnAddItem.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnAddItem.Icon = TurningControls.TurningIcon.TurningIconEnum.Okay
        Me.btnAddItem.Name = "btnAddItem"
        Me.btnAddItem.UseVisualStyleBackColor = True
        '
        'btnItemsSave
        '
        Me.btnItemsSave.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnItemsSave.AntiAlias = False
        Me.btnItemsSave.AsHyperlink = False
        Me.btnItemsSave.AutoAdjustImageColor = True
        Me.btnItemsSave.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnItemsSave, "btnItemsSave")
        Me.btnItemsSave.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnItemsSave.ButtonAlpha = 0
        Me.btnItemsSave.CornerRadius = 7
        Me.btnItemsSave.DefaultImageColor = Global.CYVIRO.Common.DefaultImageColor.Gray
        Me.btnItemsSave.DrawBGColor = False
        Me.btnItemsSave.DropDownContextMenuStrip = Nothing
        Me.btnItemsSave.Highlight = True
        Me.btnItemsSave.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnItemsSave.Image = My.Resources.save_session
        Me.btnItemsSave.Name = "btnItemsSave"
        Me.btnItemsSave.RoundCorners = Global.CYVIRO.Common.Corners.None
        Me.btnItemsSave.Selected = False
        Me.btnItemsSave.ShowBorder = False
        Me.btnItemsSave.ShowFocus = True
        Me.btnItemsSave.Toggleable = False
        Me.btnItemsSave.UseDarkStyle = False
        Me.btnItemsSave.UseTPStyle = False
        '
        'btnItemsImport
        '
        Me.btnItemsImport.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnItemsImport.AntiAlias = False
        Me.btnItemsImport.AsHyperlink = False
        Me.btnItemsImport.AutoAdjustImageColor = True
        Me.btnItemsImport.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnItemsImport, "btnItemsImport")
        Me.btnItemsImport.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnItemsImport.ButtonAlpha = 0
        Me.btnItemsImport.CornerRadius = 7
        Me.btnItemsImport.DefaultImageColor = Global.CYVIRO.Common.DefaultImageColor.Gray
        Me.btnItemsImport.DrawBGColor = False
        Me.btnItemsImport.DropDownContextMenuStrip = Nothing
        Me.btnItemsImport.Highlight = True
        Me.btnItemsImport.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnItemsImport.Image = My.Resources.folder_open16
        Me.btnItemsImport.Name = "btnItemsImport"
        Me.btnItemsImport.RoundCorners = Global.CYVIRO.Common.Corners.None
        Me.btnItemsImport.Selected = False
        Me.btnItemsImport.ShowBorder = False
        Me.btnItemsImport.ShowFocus = True
        Me.btnItemsImport.Toggleable = False
        Me.btnItemsImport.UseDarkStyle = False
        Me.btnItemsImport.UseTPStyle = False
        '
        'btnSaveScale
        '
        Me.btnSaveScale.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnSaveScale.AntiAlias = False
        Me.btnSaveScale.AsHyperlink = False
        Me.btnSaveScale.AutoAdjustImageColor = True
        Me.btnSaveScale.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnSaveScale, "btnSaveScale")
        Me.btnSaveScale.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSaveScale.ButtonAlpha = 0
        Me.btnSaveScale.CornerRadius = 7
        Me.btnSaveScale.DefaultImageColor = Global.CYVIRO.Common.DefaultImageColor.Gray
        Me.btnSaveScale.DrawBGColor = False
        Me.btnSaveScale.DropDownContextMenuStrip = Nothing
        Me.btnSaveScale.Highlight = True
        Me.btnSaveScale.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSaveScale.Image = My.Resources.save_session
        Me.btnSaveScale.Name = "btnSaveScale"
        Me.btnSaveScale.RoundCorners = Global.CYVIRO.Common.Corners.None
        Me.btnSaveScale.Selected = False
        Me.btnSaveScale.ShowBorder = False
        Me.btnSaveScale.ShowFocus = True
        Me.btnSaveScale.Toggleable = False
        Me.btnSaveScale.UseDarkStyle = False
        Me.btnSaveScale.UseTPStyle = False
        '
        'btnImportScale
        '
        Me.btnImportScale.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnImportScale.AntiAlias = False
        Me.btnImportScale.AsHyperlink = False
        Me.btnImportScale.AutoAdjustImageColor = True
        Me.btnImportScale.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnImportScale, "btnImportScale")
        Me.btnImportScale.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnImportScale.ButtonAlpha = 0
        Me.btnImportScale.CornerRadius = 7
        Me.btnImportScale.DefaultImageColor = Global.CYVIRO.Common.DefaultImageColor.Gray
        Me.btnImportScale.DrawBGColor = False
        Me.btnImportScale.DropDownContextMenuStrip = Nothing
        Me.btnImportScale.Highlight = True
        Me.btnImportScale.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnImportScale.Image = My.Resources.folder_open16
        Me.btnImportScale.Name = "btnImportScale"
        Me.btnImportScale.RoundCorners = Global.CYVIRO.Common.Corners.None
        Me.btnImportScale.Selected = False
        Me.btnImportScale.ShowBorder = False
        Me.btnImportScale.ShowFocus = True
        Me.btnImportScale.Toggleable = False
        Me.btnImportScale.UseDarkStyle = False
        Me.btnImportScale.UseTPStyle = False
        '
        'btnResetScale
        '
        Me.btnResetScale.ButtonStyle = TurningControls.TurningButtonStyle.OkayButton
        resources.ApplyResources(Me.btnResetScale, "btnResetScale")
        Me.btnResetScale.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnResetScale.Icon = TurningControls.TurningIcon.TurningIconEnum.Okay
        Me.btnResetScale.Name = "btnResetScale"
        Me.btnResetScale.UseVisualStyleBackColor = True
        '
        'lstvScale
        '
        Me.lstvScale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstvScale.CheckBoxes = True
        Me.lstvScale.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstvScale.FullRowSelect = True
        Me.lstvScale.GridLines = True
        Me.lstvScale.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstvScale.HideSelection = False
        Me.lstvScale.LabelEdit = True
        resources.ApplyResources(Me.lstvScale, "lstvScale")
        Me.lstvScale.Name = "lstvScale"
        Me.lstvScale.UseCompatibleStateImageBehavior = False
        Me.lstvScale.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'txtNewItem
        '
        resources.ApplyResources(Me.txtNewItem, "txtNewItem")
        Me.txtNewItem.Name = "txtNewItem"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'pnlPageTwo
        '
        Me.pnlPageTwo.Controls.Add(Me.prgProgress)
        Me.pnlPageTwo.Controls.Add(Me.picSlide)
        Me.pnlPageTwo.Controls.Add(Me.picCriteria)
        Me.pnlPageTwo.Controls.Add(Me.lblProgress)
        Me.pnlPageTwo.Controls.Add(Me.GroupBox1)
        Me.pnlPageTwo.Controls.Add(Me.GroupBox2)
        Me.pnlPageTwo.Controls.Add(Me.GroupBox3)
        Me.pnlPageTwo.Controls.Add(Me.lstCriteriaImage)
        Me.pnlPageTwo.Controls.Add(Me.lblSlideImage)
        resources.ApplyResources(Me.pnlPageTwo, "pnlPageTwo")
        Me.pnlPageTwo.Name = "pnlPageTwo"
        '
        'prgProgress
        '
        resources.ApplyResources(Me.prgProgress, "prgProgress")
        Me.prgProgress.Name = "prgProgress"
        '
        'picSlide
        '
        Me.picSlide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picSlide.Image = My.Resources.individual
        Me.picSlide.InitialImage = My.Resources.Criteria_1
        resources.ApplyResources(Me.picSlide, "picSlide")
        Me.picSlide.Name = "picSlide"
        Me.picSlide.TabStop = False
        '
        'picCriteria
        '
        Me.picCriteria.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCriteria.Image = My.Resources.Criteria_1
        Me.picCriteria.InitialImage = My.Resources.Criteria_1
        resources.ApplyResources(Me.picCriteria, "picCriteria")
        Me.picCriteria.Name = "picCriteria"
        Me.picCriteria.TabStop = False
        '
        'lblProgress
        '
        resources.ApplyResources(Me.lblProgress, "lblProgress")
        Me.lblProgress.Name = "lblProgress"
        '
        'lstCriteriaImage
        '
        resources.ApplyResources(Me.lstCriteriaImage, "lstCriteriaImage")
        Me.lstCriteriaImage.Name = "lstCriteriaImage"
        '
        'lblSlideImage
        '
        resources.ApplyResources(Me.lblSlideImage, "lblSlideImage")
        Me.lblSlideImage.Name = "lblSlideImage"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ButtonStyle = TurningControls.TurningButtonStyle.OkayButton
        Me.btnCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.Okay
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnContinue
        '
        resources.ApplyResources(Me.btnContinue, "btnContinue")
        Me.btnContinue.ButtonStyle = TurningControls.TurningButtonStyle.OkayButton
        Me.btnContinue.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnContinue.Icon = TurningControls.TurningIcon.TurningIconEnum.Okay
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.ButtonStyle = TurningControls.TurningButtonStyle.OkayButton
        Me.btnBack.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnBack.Icon = TurningControls.TurningIcon.TurningIconEnum.Okay
        Me.btnBack.Name = "btnBack"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'pnlBottom
        '
        resources.ApplyResources(Me.pnlBottom, "pnlBottom")
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnContinue)
        Me.pnlBottom.Controls.Add(Me.btnBack)
        Me.pnlBottom.Name = "pnlBottom"
        '
        'frmRankingWizard
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.pnlPageTwo)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlPage1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRankingWizard"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.pnlPage1.ResumeLayout(False)
        Me.pnlPage1.PerformLayout()
        Me.pnlPageTwo.ResumeLayout(False)
        Me.pnlPageTwo.PerformLayout()
        CType(Me.picSlide, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCriteria, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents lblItems As System.Windows.Forms.Label
    Friend WithEvents txtXAxis As System.Windows.Forms.TextBox
    Friend WithEvents lblXAxis As System.Windows.Forms.Label
    Friend WithEvents lblYAxis As System.Windows.Forms.Label
    Friend WithEvents txtYAxis As System.Windows.Forms.TextBox
    Friend WithEvents lblZAxis As System.Windows.Forms.Label
    Friend WithEvents txtZAxis As System.Windows.Forms.TextBox
    Friend WithEvents optPairedComparison As System.Windows.Forms.RadioButton
    Friend WithEvents optStandardComparison As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optGroupItem As System.Windows.Forms.RadioButton
    Friend WithEvents optGroupCriteria As System.Windows.Forms.RadioButton
    Friend WithEvents chkNoPreference As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowChart As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoPoll As System.Windows.Forms.CheckBox
    Friend WithEvents pnlPage1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlPageTwo As System.Windows.Forms.Panel
    Friend WithEvents btnImportScale As CYVIRO.TTButton
    Friend WithEvents btnResetScale As TurningControls.StandardButton
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtNewItem As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveScale As CYVIRO.TTButton
    Friend WithEvents btnItemsSave As CYVIRO.TTButton
    Friend WithEvents btnItemsImport As CYVIRO.TTButton
    Friend WithEvents chkFirstResponse As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoAdvance As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As TurningControls.StandardButton
    Friend WithEvents btnContinue As TurningControls.StandardButton
    Friend WithEvents btnBack As TurningControls.StandardButton
    Friend WithEvents btnAddItem As TurningControls.StandardButton
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents prgProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblSlideImage As System.Windows.Forms.Label
    Friend WithEvents lstCriteriaImage As System.Windows.Forms.Label
    Friend WithEvents picSlide As System.Windows.Forms.PictureBox
    Friend WithEvents picCriteria As System.Windows.Forms.PictureBox
    Friend WithEvents lstvScale As frmRankingWizard.FauxListView
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel

End Class
