<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuestionListView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuestionListView))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.oTTDirectoryListing = New DraleZa.TTDirectoryListing()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.btnFolder = New CYVIRO.TTButton()
        Me.cmnuFolder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuestionList = New CYVIRO.TTButton()
        Me.cmnuQuestionList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewQList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewPPT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportQList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportQList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteQList = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlTips = New CYVIRO.TTPanel()
        Me.gbxTips = New CYVIRO.TTGroupBox()
        Me.browserTips = New CYVIRO.TTBrowser()
        Me.btnViewPrevTip = New CYVIRO.TTButton()
        Me.btnViewNextTip = New CYVIRO.TTButton()
        Me.pnlQListOverview = New CYVIRO.TTPanel()
        Me.gbxQuestionListOverview = New CYVIRO.TTGroupBox()
        Me.lblPreview = New CYVIRO.TTLabel()
        Me.lblEditQListDisabled = New System.Windows.Forms.Label()
        Me.btnEditContent = New CYVIRO.TTButton()
        Me.lblQuestionNumber = New System.Windows.Forms.Label()
        Me.pnlPreview = New CYVIRO.TTDoubleBufferedPanel()
        Me.Panel2 = New CYVIRO.TTDoubleBufferedPanel()
        Me.btnForward = New CYVIRO.TTButton()
        Me.Panel1 = New CYVIRO.TTDoubleBufferedPanel()
        Me.btnBack = New CYVIRO.TTButton()
        Me.brwQuestionPreview = New CYVIRO.TTBrowser()
        Me.lblDescription = New CYVIRO.TTLabel()
        Me.lblQListNameHeader = New CYVIRO.TTLabel()
        Me.lblQListName = New CYVIRO.TTLabel()
        Me.lblNumQuestions = New CYVIRO.TTLabel()
        Me.lblCreateDateHeader = New CYVIRO.TTLabel()
        Me.lblNumQuestionsHeader = New CYVIRO.TTLabel()
        Me.lblCreateDate = New CYVIRO.TTLabel()
        Me.lblNumVersionsHeader = New CYVIRO.TTLabel()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.lblLastUpdateHeader = New CYVIRO.TTLabel()
        Me.lblNumVersions = New CYVIRO.TTLabel()
        Me.lblLastUpdate = New CYVIRO.TTLabel()
        Me.pnlFileNotFound = New System.Windows.Forms.Panel()
        Me.btnRefresh = New CYVIRO.TTButton()
        Me.lblFileNotFound = New System.Windows.Forms.Label()
        Me.dlgOpenQuestionList = New System.Windows.Forms.OpenFileDialog()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.cmnuFolder.SuspendLayout()
        Me.cmnuQuestionList.SuspendLayout()
        Me.pnlTips.SuspendLayout()
        Me.gbxTips.SuspendLayout()
        Me.pnlQListOverview.SuspendLayout()
        Me.gbxQuestionListOverview.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlFileNotFound.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlLeft)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlQListOverview)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlTips)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlFileNotFound)
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.ElementHost1)
        Me.pnlLeft.Controls.Add(Me.pnlTop)
        resources.ApplyResources(Me.pnlLeft, "pnlLeft")
        Me.pnlLeft.Name = "pnlLeft"
        '
        'ElementHost1
        '
        resources.ApplyResources(Me.ElementHost1, "ElementHost1")
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Child = Me.oTTDirectoryListing
        '
        'pnlTop
        '
        resources.ApplyResources(Me.pnlTop, "pnlTop")
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTop.Controls.Add(Me.btnFolder)
        Me.pnlTop.Controls.Add(Me.btnQuestionList)
        Me.pnlTop.Name = "pnlTop"
        '
        'btnFolder
        '
        Me.btnFolder.AntiAlias = False
        Me.btnFolder.AsHyperlink = False
        Me.btnFolder.AutoAdjustImageColor = True
        Me.btnFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnFolder.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFolder.ButtonAlpha = 255
        resources.ApplyResources(Me.btnFolder, "btnFolder")
        Me.btnFolder.CornerRadius = 7
        Me.btnFolder.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Midnight
        Me.btnFolder.DisplayMenuArrow = CYVIRO.Common.MenuArrow.Large
        Me.btnFolder.DrawBGColor = False
        Me.btnFolder.DropDownContextMenuStrip = Me.cmnuFolder
        Me.btnFolder.ForeColor = System.Drawing.Color.Black
        Me.btnFolder.Highlight = True
        Me.btnFolder.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnFolder.Image = Nothing
        Me.btnFolder.Name = "btnFolder"
        Me.btnFolder.Selected = False
        Me.btnFolder.ShowFocus = True
        Me.btnFolder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFolder.Toggleable = False
        Me.btnFolder.UseDarkStyle = False
        Me.btnFolder.UseTPStyle = True
        '
        'cmnuFolder
        '
        Me.cmnuFolder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewFolder, Me.mnuDeleteFolder, Me.mnuRefresh})
        Me.cmnuFolder.Name = "cmnuFolder"
        resources.ApplyResources(Me.cmnuFolder, "cmnuFolder")
        '
        'mnuNewFolder
        '
        Me.mnuNewFolder.Name = "mnuNewFolder"
        resources.ApplyResources(Me.mnuNewFolder, "mnuNewFolder")
        '
        'mnuDeleteFolder
        '
        Me.mnuDeleteFolder.Name = "mnuDeleteFolder"
        resources.ApplyResources(Me.mnuDeleteFolder, "mnuDeleteFolder")
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        resources.ApplyResources(Me.mnuRefresh, "mnuRefresh")
        '
        'btnQuestionList
        '
        Me.btnQuestionList.AntiAlias = False
        Me.btnQuestionList.AsHyperlink = False
        Me.btnQuestionList.AutoAdjustImageColor = True
        Me.btnQuestionList.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnQuestionList.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnQuestionList.ButtonAlpha = 255
        resources.ApplyResources(Me.btnQuestionList, "btnQuestionList")
        Me.btnQuestionList.CornerRadius = 7
        Me.btnQuestionList.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Midnight
        Me.btnQuestionList.DisplayMenuArrow = CYVIRO.Common.MenuArrow.Large
        Me.btnQuestionList.DrawBGColor = False
        Me.btnQuestionList.DropDownContextMenuStrip = Me.cmnuQuestionList
        Me.btnQuestionList.ForeColor = System.Drawing.Color.Black
        Me.btnQuestionList.Highlight = True
        Me.btnQuestionList.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnQuestionList.Image = Nothing
        Me.btnQuestionList.Name = "btnQuestionList"
        Me.btnQuestionList.Selected = False
        Me.btnQuestionList.ShowFocus = True
        Me.btnQuestionList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnQuestionList.Toggleable = False
        Me.btnQuestionList.UseDarkStyle = False
        Me.btnQuestionList.UseTPStyle = True
        '
        'cmnuQuestionList
        '
        Me.cmnuQuestionList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuEdit, Me.mnuImportQList, Me.mnuExportQList, Me.mnuDeleteQList})
        Me.cmnuQuestionList.Name = "cmnuQuestionList"
        resources.ApplyResources(Me.cmnuQuestionList, "cmnuQuestionList")
        '
        'mnuNew
        '
        Me.mnuNew.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewQList, Me.mnuNewPPT})
        Me.mnuNew.Name = "mnuNew"
        resources.ApplyResources(Me.mnuNew, "mnuNew")
        '
        'mnuNewQList
        '
        Me.mnuNewQList.Name = "mnuNewQList"
        resources.ApplyResources(Me.mnuNewQList, "mnuNewQList")
        '
        'mnuNewPPT
        '
        Me.mnuNewPPT.Name = "mnuNewPPT"
        resources.ApplyResources(Me.mnuNewPPT, "mnuNewPPT")
        '
        'mnuEdit
        '
        Me.mnuEdit.Name = "mnuEdit"
        resources.ApplyResources(Me.mnuEdit, "mnuEdit")
        '
        'mnuImportQList
        '
        Me.mnuImportQList.Name = "mnuImportQList"
        resources.ApplyResources(Me.mnuImportQList, "mnuImportQList")
        '
        'mnuExportQList
        '
        Me.mnuExportQList.Name = "mnuExportQList"
        resources.ApplyResources(Me.mnuExportQList, "mnuExportQList")
        '
        'mnuDeleteQList
        '
        Me.mnuDeleteQList.Name = "mnuDeleteQList"
        resources.ApplyResources(Me.mnuDeleteQList, "mnuDeleteQList")
        '
        'pnlTips
        '
        Me.pnlTips.BackColor = System.Drawing.Color.Transparent
        Me.pnlTips.BorderColor = System.Drawing.Color.Gray
        Me.pnlTips.Controls.Add(Me.gbxTips)
        resources.ApplyResources(Me.pnlTips, "pnlTips")
        Me.pnlTips.DrawCustomBorder = False
        Me.pnlTips.DrawPill = False
        Me.pnlTips.FillArea = False
        Me.pnlTips.Name = "pnlTips"
        Me.pnlTips.PillFillColor = System.Drawing.Color.White
        Me.pnlTips.PillHeight = 8
        Me.pnlTips.PillText = Nothing
        Me.pnlTips.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbxTips
        '
        resources.ApplyResources(Me.gbxTips, "gbxTips")
        Me.gbxTips.BackColor = System.Drawing.Color.Transparent
        Me.gbxTips.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxTips.BorderThickness = 1
        Me.gbxTips.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxTips.Controls.Add(Me.browserTips)
        Me.gbxTips.Controls.Add(Me.btnViewPrevTip)
        Me.gbxTips.Controls.Add(Me.btnViewNextTip)
        Me.gbxTips.CornerRadius = 12
        Me.gbxTips.DrawGradientBox = False
        Me.gbxTips.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxTips.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxTips.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxTips.Name = "gbxTips"
        Me.gbxTips.TabStop = False
        Me.gbxTips.TextBackColor = System.Drawing.Color.White
        Me.gbxTips.TitleInBorder = False
        '
        'browserTips
        '
        Me.browserTips.AllowWebBrowserDrop = False
        resources.ApplyResources(Me.browserTips, "browserTips")
        Me.browserTips.IsWebBrowserContextMenuEnabled = False
        Me.browserTips.Name = "browserTips"
        Me.browserTips.WebBrowserShortcutsEnabled = False
        '
        'btnViewPrevTip
        '
        resources.ApplyResources(Me.btnViewPrevTip, "btnViewPrevTip")
        Me.btnViewPrevTip.AntiAlias = False
        Me.btnViewPrevTip.AsHyperlink = False
        Me.btnViewPrevTip.AutoAdjustImageColor = True
        Me.btnViewPrevTip.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnViewPrevTip.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnViewPrevTip.ButtonAlpha = 255
        Me.btnViewPrevTip.CornerRadius = 7
        Me.btnViewPrevTip.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Midnight
        Me.btnViewPrevTip.DrawBGColor = False
        Me.btnViewPrevTip.DropDownContextMenuStrip = Nothing
        Me.btnViewPrevTip.Highlight = True
        Me.btnViewPrevTip.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnViewPrevTip.Image = Nothing
        Me.btnViewPrevTip.Name = "btnViewPrevTip"
        Me.btnViewPrevTip.Selected = False
        Me.btnViewPrevTip.ShowFocus = True
        Me.btnViewPrevTip.Toggleable = False
        Me.btnViewPrevTip.UseDarkStyle = False
        Me.btnViewPrevTip.UseTPStyle = True
        '
        'btnViewNextTip
        '
        resources.ApplyResources(Me.btnViewNextTip, "btnViewNextTip")
        Me.btnViewNextTip.AntiAlias = False
        Me.btnViewNextTip.AsHyperlink = False
        Me.btnViewNextTip.AutoAdjustImageColor = True
        Me.btnViewNextTip.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnViewNextTip.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnViewNextTip.ButtonAlpha = 255
        Me.btnViewNextTip.CornerRadius = 7
        Me.btnViewNextTip.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Midnight
        Me.btnViewNextTip.DrawBGColor = False
        Me.btnViewNextTip.DropDownContextMenuStrip = Nothing
        Me.btnViewNextTip.Highlight = True
        Me.btnViewNextTip.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnViewNextTip.Image = Nothing
        Me.btnViewNextTip.Name = "btnViewNextTip"
        Me.btnViewNextTip.Selected = False
        Me.btnViewNextTip.ShowFocus = True
        Me.btnViewNextTip.Toggleable = False
        Me.btnViewNextTip.UseDarkStyle = False
        Me.btnViewNextTip.UseTPStyle = True
        '
        'pnlQListOverview
        '
        Me.pnlQListOverview.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pnlQListOverview.BorderColor = System.Drawing.Color.Gray
        Me.pnlQListOverview.Controls.Add(Me.gbxQuestionListOverview)
        resources.ApplyResources(Me.pnlQListOverview, "pnlQListOverview")
        Me.pnlQListOverview.DrawCustomBorder = False
        Me.pnlQListOverview.DrawPill = False
        Me.pnlQListOverview.FillArea = False
        Me.pnlQListOverview.Name = "pnlQListOverview"
        Me.pnlQListOverview.PillFillColor = System.Drawing.Color.White
        Me.pnlQListOverview.PillHeight = 8
        Me.pnlQListOverview.PillText = Nothing
        Me.pnlQListOverview.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbxQuestionListOverview
        '
        resources.ApplyResources(Me.gbxQuestionListOverview, "gbxQuestionListOverview")
        Me.gbxQuestionListOverview.BackColor = System.Drawing.Color.Transparent
        Me.gbxQuestionListOverview.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxQuestionListOverview.BorderThickness = 1
        Me.gbxQuestionListOverview.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxQuestionListOverview.Controls.Add(Me.lblPreview)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblEditQListDisabled)
        Me.gbxQuestionListOverview.Controls.Add(Me.btnEditContent)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblQuestionNumber)
        Me.gbxQuestionListOverview.Controls.Add(Me.pnlPreview)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblDescription)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblQListNameHeader)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblQListName)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblNumQuestions)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblCreateDateHeader)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblNumQuestionsHeader)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblCreateDate)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblNumVersionsHeader)
        Me.gbxQuestionListOverview.Controls.Add(Me.txtDescription)
        Me.gbxQuestionListOverview.Controls.Add(Me.btnEdit)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblLastUpdateHeader)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblNumVersions)
        Me.gbxQuestionListOverview.Controls.Add(Me.lblLastUpdate)
        Me.gbxQuestionListOverview.CornerRadius = 12
        Me.gbxQuestionListOverview.DrawGradientBox = False
        Me.gbxQuestionListOverview.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxQuestionListOverview.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxQuestionListOverview.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxQuestionListOverview.Name = "gbxQuestionListOverview"
        Me.gbxQuestionListOverview.TabStop = False
        Me.gbxQuestionListOverview.TextBackColor = System.Drawing.Color.White
        Me.gbxQuestionListOverview.TitleInBorder = False
        '
        'lblPreview
        '
        Me.lblPreview.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblPreview, "lblPreview")
        Me.lblPreview.ForeColor = System.Drawing.Color.Black
        Me.lblPreview.Name = "lblPreview"
        '
        'lblEditQListDisabled
        '
        resources.ApplyResources(Me.lblEditQListDisabled, "lblEditQListDisabled")
        Me.lblEditQListDisabled.AutoEllipsis = True
        Me.lblEditQListDisabled.Name = "lblEditQListDisabled"
        '
        'btnEditContent
        '
        resources.ApplyResources(Me.btnEditContent, "btnEditContent")
        Me.btnEditContent.AntiAlias = False
        Me.btnEditContent.AsHyperlink = False
        Me.btnEditContent.AutoAdjustImageColor = True
        Me.btnEditContent.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditContent.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditContent.ButtonAlpha = 255
        Me.btnEditContent.CornerRadius = 7
        Me.btnEditContent.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Midnight
        Me.btnEditContent.DrawBGColor = False
        Me.btnEditContent.DropDownContextMenuStrip = Nothing
        Me.btnEditContent.ForeColor = System.Drawing.Color.Black
        Me.btnEditContent.Highlight = True
        Me.btnEditContent.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditContent.Image = Nothing
        Me.btnEditContent.Name = "btnEditContent"
        Me.btnEditContent.Selected = False
        Me.btnEditContent.ShowFocus = True
        Me.btnEditContent.Toggleable = False
        Me.btnEditContent.UseDarkStyle = False
        Me.btnEditContent.UseTPStyle = True
        '
        'lblQuestionNumber
        '
        resources.ApplyResources(Me.lblQuestionNumber, "lblQuestionNumber")
        Me.lblQuestionNumber.Name = "lblQuestionNumber"
        '
        'pnlPreview
        '
        resources.ApplyResources(Me.pnlPreview, "pnlPreview")
        Me.pnlPreview.Controls.Add(Me.Panel2)
        Me.pnlPreview.Controls.Add(Me.Panel1)
        Me.pnlPreview.Controls.Add(Me.brwQuestionPreview)
        Me.pnlPreview.Name = "pnlPreview"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.btnForward)
        Me.Panel2.Name = "Panel2"
        '
        'btnForward
        '
        resources.ApplyResources(Me.btnForward, "btnForward")
        Me.btnForward.AntiAlias = False
        Me.btnForward.AsHyperlink = False
        Me.btnForward.AutoAdjustImageColor = True
        Me.btnForward.BackColor = System.Drawing.Color.Transparent
        Me.btnForward.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnForward.ButtonAlpha = 0
        Me.btnForward.CornerRadius = 7
        Me.btnForward.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Midnight
        Me.btnForward.DrawBGColor = False
        Me.btnForward.DropDownContextMenuStrip = Nothing
        Me.btnForward.Highlight = True
        Me.btnForward.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnForward.Image = My.Resources.Resources.arrowright
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Selected = False
        Me.btnForward.ShowBorder = False
        Me.btnForward.ShowFocus = False
        Me.btnForward.Toggleable = False
        Me.btnForward.UseDarkStyle = False
        Me.btnForward.UseTPStyle = False
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.btnBack)
        Me.Panel1.Name = "Panel1"
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.AntiAlias = False
        Me.btnBack.AsHyperlink = False
        Me.btnBack.AutoAdjustImageColor = True
        Me.btnBack.BackColor = System.Drawing.Color.Transparent
        Me.btnBack.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnBack.ButtonAlpha = 0
        Me.btnBack.CornerRadius = 7
        Me.btnBack.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Midnight
        Me.btnBack.DrawBGColor = False
        Me.btnBack.DropDownContextMenuStrip = Nothing
        Me.btnBack.Highlight = True
        Me.btnBack.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnBack.Image = My.Resources.Resources.arrowleft
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Selected = False
        Me.btnBack.ShowBorder = False
        Me.btnBack.ShowFocus = False
        Me.btnBack.Toggleable = False
        Me.btnBack.UseDarkStyle = False
        Me.btnBack.UseTPStyle = False
        '
        'brwQuestionPreview
        '
        Me.brwQuestionPreview.AllowWebBrowserDrop = False
        resources.ApplyResources(Me.brwQuestionPreview, "brwQuestionPreview")
        Me.brwQuestionPreview.IsWebBrowserContextMenuEnabled = False
        Me.brwQuestionPreview.Name = "brwQuestionPreview"
        Me.brwQuestionPreview.WebBrowserShortcutsEnabled = False
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.ForeColor = System.Drawing.Color.Black
        Me.lblDescription.Name = "lblDescription"
        '
        'lblQListNameHeader
        '
        Me.lblQListNameHeader.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblQListNameHeader, "lblQListNameHeader")
        Me.lblQListNameHeader.ForeColor = System.Drawing.Color.Black
        Me.lblQListNameHeader.Name = "lblQListNameHeader"
        '
        'lblQListName
        '
        resources.ApplyResources(Me.lblQListName, "lblQListName")
        Me.lblQListName.AutoEllipsis = True
        Me.lblQListName.BackColor = System.Drawing.Color.Transparent
        Me.lblQListName.ForeColor = System.Drawing.Color.Black
        Me.lblQListName.Name = "lblQListName"
        Me.lblQListName.UseMnemonic = False
        '
        'lblNumQuestions
        '
        resources.ApplyResources(Me.lblNumQuestions, "lblNumQuestions")
        Me.lblNumQuestions.BackColor = System.Drawing.Color.Transparent
        Me.lblNumQuestions.ForeColor = System.Drawing.Color.Black
        Me.lblNumQuestions.Name = "lblNumQuestions"
        '
        'lblCreateDateHeader
        '
        Me.lblCreateDateHeader.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblCreateDateHeader, "lblCreateDateHeader")
        Me.lblCreateDateHeader.ForeColor = System.Drawing.Color.Black
        Me.lblCreateDateHeader.Name = "lblCreateDateHeader"
        '
        'lblNumQuestionsHeader
        '
        Me.lblNumQuestionsHeader.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblNumQuestionsHeader, "lblNumQuestionsHeader")
        Me.lblNumQuestionsHeader.ForeColor = System.Drawing.Color.Black
        Me.lblNumQuestionsHeader.Name = "lblNumQuestionsHeader"
        '
        'lblCreateDate
        '
        resources.ApplyResources(Me.lblCreateDate, "lblCreateDate")
        Me.lblCreateDate.BackColor = System.Drawing.Color.Transparent
        Me.lblCreateDate.ForeColor = System.Drawing.Color.Black
        Me.lblCreateDate.Name = "lblCreateDate"
        '
        'lblNumVersionsHeader
        '
        Me.lblNumVersionsHeader.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblNumVersionsHeader, "lblNumVersionsHeader")
        Me.lblNumVersionsHeader.ForeColor = System.Drawing.Color.Black
        Me.lblNumVersionsHeader.Name = "lblNumVersionsHeader"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = True
        '
        'btnEdit
        '
        Me.btnEdit.BackColor = System.Drawing.Color.Transparent
        Me.btnEdit.BackgroundImage = My.Resources.Resources.Edit_Pencil_24
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.ForeColor = System.Drawing.Color.Black
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = False
        '
        'lblLastUpdateHeader
        '
        Me.lblLastUpdateHeader.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblLastUpdateHeader, "lblLastUpdateHeader")
        Me.lblLastUpdateHeader.ForeColor = System.Drawing.Color.Black
        Me.lblLastUpdateHeader.Name = "lblLastUpdateHeader"
        '
        'lblNumVersions
        '
        resources.ApplyResources(Me.lblNumVersions, "lblNumVersions")
        Me.lblNumVersions.BackColor = System.Drawing.Color.Transparent
        Me.lblNumVersions.ForeColor = System.Drawing.Color.Black
        Me.lblNumVersions.Name = "lblNumVersions"
        '
        'lblLastUpdate
        '
        resources.ApplyResources(Me.lblLastUpdate, "lblLastUpdate")
        Me.lblLastUpdate.BackColor = System.Drawing.Color.Transparent
        Me.lblLastUpdate.ForeColor = System.Drawing.Color.Black
        Me.lblLastUpdate.Name = "lblLastUpdate"
        '
        'pnlFileNotFound
        '
        resources.ApplyResources(Me.pnlFileNotFound, "pnlFileNotFound")
        Me.pnlFileNotFound.BackColor = System.Drawing.Color.Transparent
        Me.pnlFileNotFound.Controls.Add(Me.btnRefresh)
        Me.pnlFileNotFound.Controls.Add(Me.lblFileNotFound)
        Me.pnlFileNotFound.Name = "pnlFileNotFound"
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.AntiAlias = False
        Me.btnRefresh.AsHyperlink = False
        Me.btnRefresh.AutoAdjustImageColor = True
        Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnRefresh.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnRefresh.ButtonAlpha = 255
        Me.btnRefresh.CornerRadius = 7
        Me.btnRefresh.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Midnight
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
        'lblFileNotFound
        '
        resources.ApplyResources(Me.lblFileNotFound, "lblFileNotFound")
        Me.lblFileNotFound.Name = "lblFileNotFound"
        '
        'dlgOpenQuestionList
        '
        Me.dlgOpenQuestionList.Multiselect = True
        '
        'frmQuestionListView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.Controls.Add(Me.SplitContainer1)
        Me.DoubleBuffered = True
        Me.Name = "frmQuestionListView"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.cmnuFolder.ResumeLayout(False)
        Me.cmnuQuestionList.ResumeLayout(False)
        Me.pnlTips.ResumeLayout(False)
        Me.gbxTips.ResumeLayout(False)
        Me.pnlQListOverview.ResumeLayout(False)
        Me.gbxQuestionListOverview.ResumeLayout(False)
        Me.gbxQuestionListOverview.PerformLayout()
        Me.pnlPreview.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlFileNotFound.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlQListOverview As CYVIRO.TTPanel
    Friend WithEvents pnlTips As CYVIRO.TTPanel
    Friend WithEvents btnViewNextTip As CYVIRO.TTButton
    Friend WithEvents btnViewPrevTip As CYVIRO.TTButton
    Friend WithEvents dlgOpenQuestionList As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlFileNotFound As System.Windows.Forms.Panel
    Friend WithEvents gbxTips As CYVIRO.TTGroupBox
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend oTTDirectoryListing As TTDirectoryListing
    Friend WithEvents btnFolder As CYVIRO.TTButton
    Friend WithEvents btnQuestionList As CYVIRO.TTButton
    Friend WithEvents cmnuQuestionList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportQList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportQList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteQList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuFolder As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNewFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents gbxQuestionListOverview As CYVIRO.TTGroupBox
    Friend WithEvents lblPreview As CYVIRO.TTLabel
    Friend WithEvents btnEditContent As CYVIRO.TTButton
    Friend WithEvents lblQuestionNumber As System.Windows.Forms.Label
    Friend WithEvents pnlPreview As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents Panel2 As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents btnForward As CYVIRO.TTButton
    Friend WithEvents Panel1 As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents btnBack As CYVIRO.TTButton
    Friend WithEvents lblDescription As CYVIRO.TTLabel
    Friend WithEvents lblQListNameHeader As CYVIRO.TTLabel
    Friend WithEvents lblQListName As CYVIRO.TTLabel
    Friend WithEvents lblNumQuestions As CYVIRO.TTLabel
    Friend WithEvents lblCreateDateHeader As CYVIRO.TTLabel
    Friend WithEvents lblNumQuestionsHeader As CYVIRO.TTLabel
    Friend WithEvents lblCreateDate As CYVIRO.TTLabel
    Friend WithEvents lblNumVersionsHeader As CYVIRO.TTLabel
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents lblLastUpdateHeader As CYVIRO.TTLabel
    Friend WithEvents lblNumVersions As CYVIRO.TTLabel
    Friend WithEvents lblLastUpdate As CYVIRO.TTLabel
    Friend WithEvents lblEditQListDisabled As System.Windows.Forms.Label
    Friend WithEvents mnuNewQList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewPPT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblFileNotFound As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As CYVIRO.TTButton
    Friend WithEvents brwQuestionPreview As CYVIRO.TTBrowser
    Friend WithEvents browserTips As CYVIRO.TTBrowser
End Class
