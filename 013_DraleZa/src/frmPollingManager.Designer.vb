Imports System.Windows.Forms.Integration
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPollingManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPollingManager))
        Me.mainVerticalSplitter = New System.Windows.Forms.SplitContainer()
        Me.leftHorizontalSplitter = New System.Windows.Forms.SplitContainer()
        Me.pnlPList = New System.Windows.Forms.Panel()
        Me.lbxCourses = New System.Windows.Forms.ListBox()
        Me.pnlPListsBar = New System.Windows.Forms.Panel()
        Me.chkAnonymous = New System.Windows.Forms.CheckBox()
        Me.lblPLists = New System.Windows.Forms.Label()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.ElementHost2 = New System.Windows.Forms.Integration.ElementHost()
        Me.oTtDirectoryListing = New DraleZa.TTDirectoryListing()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.pnlContentBar = New System.Windows.Forms.Panel()
        Me.btnNewContent = New CYVIRO.TTButton()
        Me.lblContent = New System.Windows.Forms.Label()
        Me.pnlLaunchPad = New System.Windows.Forms.Panel()
        Me.pnlReceivers = New CYVIRO.TTGradientPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblSessionId = New System.Windows.Forms.Label()
        Me.pbResponseWare = New System.Windows.Forms.PictureBox()
        Me.lblReceiver = New System.Windows.Forms.Label()
        Me.pbReceiver = New System.Windows.Forms.PictureBox()
        Me.pnlChannels = New CYVIRO.TTDoubleBufferedPanel()
        Me.lblResponseWare = New System.Windows.Forms.Label()
        Me.pbDisabledHelpButton = New System.Windows.Forms.PictureBox()
        Me.lblDisabledHelp = New System.Windows.Forms.Label()
        Me.pnlTPIcon = New CYVIRO.TTDoubleBufferedPanel()
        Me.pnlTPAWIcon = New CYVIRO.TTDoubleBufferedPanel()
        Me.pnlTKIcon = New CYVIRO.TTDoubleBufferedPanel()
        Me.cmnuImportQList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuImportQuestionList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportQuestionPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.dlgOpenQuestionList = New System.Windows.Forms.OpenFileDialog()
        Me.cmnuImportPList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.dlgOpenPList = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mainVerticalSplitter.Panel1.SuspendLayout()
        Me.mainVerticalSplitter.Panel2.SuspendLayout()
        Me.mainVerticalSplitter.SuspendLayout()
        Me.leftHorizontalSplitter.Panel1.SuspendLayout()
        Me.leftHorizontalSplitter.Panel2.SuspendLayout()
        Me.leftHorizontalSplitter.SuspendLayout()
        Me.pnlPList.SuspendLayout()
        Me.pnlPListsBar.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.pnlContentBar.SuspendLayout()
        Me.pnlLaunchPad.SuspendLayout()
        Me.pnlReceivers.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pbResponseWare, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbReceiver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbDisabledHelpButton, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuImportQList.SuspendLayout()
        Me.cmnuImportPList.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainVerticalSplitter
        '
        Me.mainVerticalSplitter.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.mainVerticalSplitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.mainVerticalSplitter, "mainVerticalSplitter")
        Me.mainVerticalSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.mainVerticalSplitter.Name = "mainVerticalSplitter"
        '
        'mainVerticalSplitter.Panel1
        '
        Me.mainVerticalSplitter.Panel1.Controls.Add(Me.leftHorizontalSplitter)
        '
        'mainVerticalSplitter.Panel2
        '
        Me.mainVerticalSplitter.Panel2.Controls.Add(Me.pnlLaunchPad)
        '
        'leftHorizontalSplitter
        '
        Me.leftHorizontalSplitter.BackColor = System.Drawing.Color.Transparent
        Me.leftHorizontalSplitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.leftHorizontalSplitter, "leftHorizontalSplitter")
        Me.leftHorizontalSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.leftHorizontalSplitter.Name = "leftHorizontalSplitter"
        '
        'leftHorizontalSplitter.Panel1
        '
        Me.leftHorizontalSplitter.Panel1.Controls.Add(Me.pnlPList)
        '
        'leftHorizontalSplitter.Panel2
        '
        Me.leftHorizontalSplitter.Panel2.Controls.Add(Me.pnlContent)
        '
        'pnlPList
        '
        Me.pnlPList.BackColor = System.Drawing.Color.White
        Me.pnlPList.Controls.Add(Me.lbxCourses)
        Me.pnlPList.Controls.Add(Me.pnlPListsBar)
        resources.ApplyResources(Me.pnlPList, "pnlPList")
        Me.pnlPList.Name = "pnlPList"
        '
        'lbxCourses
        '
        resources.ApplyResources(Me.lbxCourses, "lbxCourses")
        Me.lbxCourses.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lbxCourses.ForeColor = System.Drawing.Color.FromArgb(CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbxCourses.FormattingEnabled = True
        Me.lbxCourses.Name = "lbxCourses"
        '
        'pnlPListsBar
        '
        Me.pnlPListsBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.pnlPListsBar.Controls.Add(Me.chkAnonymous)
        Me.pnlPListsBar.Controls.Add(Me.lblPLists)
        resources.ApplyResources(Me.pnlPListsBar, "pnlPListsBar")
        Me.pnlPListsBar.Name = "pnlPListsBar"
        '
        'chkAnonymous
        '
        resources.ApplyResources(Me.chkAnonymous, "chkAnonymous")
        Me.chkAnonymous.BackColor = System.Drawing.Color.Transparent
        Me.chkAnonymous.ForeColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.chkAnonymous.Name = "chkAnonymous"
        Me.chkAnonymous.UseVisualStyleBackColor = False
        '
        'lblPLists
        '
        resources.ApplyResources(Me.lblPLists, "lblPLists")
        Me.lblPLists.BackColor = System.Drawing.Color.Transparent
        Me.lblPLists.ForeColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.lblPLists.Name = "lblPLists"
        '
        'pnlContent
        '
        Me.pnlContent.BackColor = System.Drawing.Color.White
        Me.pnlContent.Controls.Add(Me.ElementHost2)
        Me.pnlContent.Controls.Add(Me.ElementHost1)
        Me.pnlContent.Controls.Add(Me.pnlContentBar)
        resources.ApplyResources(Me.pnlContent, "pnlContent")
        Me.pnlContent.Name = "pnlContent"
        '
        'ElementHost2
        '
        resources.ApplyResources(Me.ElementHost2, "ElementHost2")
        Me.ElementHost2.ForeColor = System.Drawing.Color.Black
        Me.ElementHost2.Name = "ElementHost2"
        Me.ElementHost2.Child = Me.oTtDirectoryListing
        '
        'ElementHost1
        '
        resources.ApplyResources(Me.ElementHost1, "ElementHost1")
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Child = Nothing
        '
        'pnlContentBar
        '
        Me.pnlContentBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.pnlContentBar.Controls.Add(Me.btnNewContent)
        Me.pnlContentBar.Controls.Add(Me.lblContent)
        resources.ApplyResources(Me.pnlContentBar, "pnlContentBar")
        Me.pnlContentBar.Name = "pnlContentBar"
        '
        'btnNewContent
        '
        Me.btnNewContent.AntiAlias = False
        Me.btnNewContent.AsHyperlink = False
        Me.btnNewContent.AutoAdjustImageColor = True
        Me.btnNewContent.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnNewContent.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnNewContent.ButtonAlpha = 255
        resources.ApplyResources(Me.btnNewContent, "btnNewContent")
        Me.btnNewContent.CornerRadius = 7
        Me.btnNewContent.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Color
        Me.btnNewContent.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnNewContent.DrawBGColor = False
        Me.btnNewContent.DropDownContextMenuStrip = Nothing
        Me.btnNewContent.Highlight = True
        Me.btnNewContent.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnNewContent.Image = Nothing
        Me.btnNewContent.Name = "btnNewContent"
        Me.btnNewContent.Selected = False
        Me.btnNewContent.ShowFocus = True
        Me.btnNewContent.Toggleable = False
        Me.btnNewContent.UseDarkStyle = False
        Me.btnNewContent.UseTPStyle = True
        '
        'lblContent
        '
        resources.ApplyResources(Me.lblContent, "lblContent")
        Me.lblContent.BackColor = System.Drawing.Color.Transparent
        Me.lblContent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.lblContent.Name = "lblContent"
        '
        'pnlLaunchPad
        '
        resources.ApplyResources(Me.pnlLaunchPad, "pnlLaunchPad")
        Me.pnlLaunchPad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLaunchPad.Controls.Add(Me.pnlReceivers)
        Me.pnlLaunchPad.Controls.Add(Me.pbDisabledHelpButton)
        Me.pnlLaunchPad.Controls.Add(Me.lblDisabledHelp)
        Me.pnlLaunchPad.Controls.Add(Me.pnlTPIcon)
        Me.pnlLaunchPad.Controls.Add(Me.pnlTPAWIcon)
        Me.pnlLaunchPad.Controls.Add(Me.pnlTKIcon)
        Me.pnlLaunchPad.Name = "pnlLaunchPad"
        '
        'pnlReceivers
        '
        resources.ApplyResources(Me.pnlReceivers, "pnlReceivers")
        Me.pnlReceivers.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.pnlReceivers.Blend = False
        Me.pnlReceivers.BlendFactors = New Single() {0.0!, 0.99!, 1.0!, 1.0!}
        Me.pnlReceivers.BlendPositions = New Single() {0.0!, 0.09!, 1.0!, 1.0!}
        Me.pnlReceivers.Border = True
        Me.pnlReceivers.BorderColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.pnlReceivers.BorderEdges = New Boolean() {False, False, False, True}
        Me.pnlReceivers.BorderThickness = 1
        Me.pnlReceivers.Color1 = System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(162, Byte), Integer))
        Me.pnlReceivers.Color2 = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.pnlReceivers.Controls.Add(Me.Panel1)
        Me.pnlReceivers.Controls.Add(Me.pbResponseWare)
        Me.pnlReceivers.Controls.Add(Me.lblReceiver)
        Me.pnlReceivers.Controls.Add(Me.pbReceiver)
        Me.pnlReceivers.Controls.Add(Me.pnlChannels)
        Me.pnlReceivers.Controls.Add(Me.lblResponseWare)
        Me.pnlReceivers.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.pnlReceivers.Name = "pnlReceivers"
        Me.pnlReceivers.Radius = 0
        Me.pnlReceivers.UseGradient = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.lblSessionId)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'lblSessionId
        '
        resources.ApplyResources(Me.lblSessionId, "lblSessionId")
        Me.lblSessionId.BackColor = System.Drawing.Color.Transparent
        Me.lblSessionId.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSessionId.ForeColor = System.Drawing.Color.White
        Me.lblSessionId.Name = "lblSessionId"
        '
        'pbResponseWare
        '
        Me.pbResponseWare.BackColor = System.Drawing.Color.Transparent
        Me.pbResponseWare.Image = My.Resources.Resources.ResponseWareDisconnected
        resources.ApplyResources(Me.pbResponseWare, "pbResponseWare")
        Me.pbResponseWare.Name = "pbResponseWare"
        Me.pbResponseWare.TabStop = False
        '
        'lblReceiver
        '
        resources.ApplyResources(Me.lblReceiver, "lblReceiver")
        Me.lblReceiver.BackColor = System.Drawing.Color.Transparent
        Me.lblReceiver.ForeColor = System.Drawing.Color.White
        Me.lblReceiver.Name = "lblReceiver"
        '
        'pbReceiver
        '
        Me.pbReceiver.BackColor = System.Drawing.Color.Transparent
        Me.pbReceiver.Image = My.Resources.Resources.ReceiverDisconnected
        resources.ApplyResources(Me.pbReceiver, "pbReceiver")
        Me.pbReceiver.Name = "pbReceiver"
        Me.pbReceiver.TabStop = False
        '
        'pnlChannels
        '
        Me.pnlChannels.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlChannels, "pnlChannels")
        Me.pnlChannels.Name = "pnlChannels"
        '
        'lblResponseWare
        '
        resources.ApplyResources(Me.lblResponseWare, "lblResponseWare")
        Me.lblResponseWare.BackColor = System.Drawing.Color.Transparent
        Me.lblResponseWare.ForeColor = System.Drawing.Color.White
        Me.lblResponseWare.Name = "lblResponseWare"
        '
        'pbDisabledHelpButton
        '
        resources.ApplyResources(Me.pbDisabledHelpButton, "pbDisabledHelpButton")
        Me.pbDisabledHelpButton.BackColor = System.Drawing.Color.White
        Me.pbDisabledHelpButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.pbDisabledHelpButton.Name = "pbDisabledHelpButton"
        Me.pbDisabledHelpButton.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbDisabledHelpButton, resources.GetString("pbDisabledHelpButton.ToolTip"))
        '
        'lblDisabledHelp
        '
        resources.ApplyResources(Me.lblDisabledHelp, "lblDisabledHelp")
        Me.lblDisabledHelp.BackColor = System.Drawing.Color.White
        Me.lblDisabledHelp.Name = "lblDisabledHelp"
        Me.ToolTip1.SetToolTip(Me.lblDisabledHelp, resources.GetString("lblDisabledHelp.ToolTip"))
        '
        'pnlTPIcon
        '
        Me.pnlTPIcon.BackgroundImage = My.Resources.Resources.TP_upstate
        resources.ApplyResources(Me.pnlTPIcon, "pnlTPIcon")
        Me.pnlTPIcon.Name = "pnlTPIcon"
        '
        'pnlTPAWIcon
        '
        Me.pnlTPAWIcon.BackgroundImage = My.Resources.Resources.TPAW_upstate
        resources.ApplyResources(Me.pnlTPAWIcon, "pnlTPAWIcon")
        Me.pnlTPAWIcon.Name = "pnlTPAWIcon"
        '
        'pnlTKIcon
        '
        Me.pnlTKIcon.BackgroundImage = My.Resources.Resources.Selfpaced_upstate
        resources.ApplyResources(Me.pnlTKIcon, "pnlTKIcon")
        Me.pnlTKIcon.Name = "pnlTKIcon"
        '
        'cmnuImportQList
        '
        Me.cmnuImportQList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportQuestionList, Me.mnuImportQuestionPoint})
        Me.cmnuImportQList.Name = "cmnuImport"
        resources.ApplyResources(Me.cmnuImportQList, "cmnuImportQList")
        '
        'mnuImportQuestionList
        '
        Me.mnuImportQuestionList.Name = "mnuImportQuestionList"
        resources.ApplyResources(Me.mnuImportQuestionList, "mnuImportQuestionList")
        '
        'mnuImportQuestionPoint
        '
        Me.mnuImportQuestionPoint.Name = "mnuImportQuestionPoint"
        resources.ApplyResources(Me.mnuImportQuestionPoint, "mnuImportQuestionPoint")
        '
        'cmnuImportPList
        '
        Me.cmnuImportPList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPList, Me.mnuSession})
        Me.cmnuImportPList.Name = "cmnuImport"
        resources.ApplyResources(Me.cmnuImportPList, "cmnuImportPList")
        '
        'mnuPList
        '
        Me.mnuPList.Name = "mnuPList"
        resources.ApplyResources(Me.mnuPList, "mnuPList")
        '
        'mnuSession
        '
        Me.mnuSession.Name = "mnuSession"
        resources.ApplyResources(Me.mnuSession, "mnuSession")
        '
        'dlgOpenPList
        '
        resources.ApplyResources(Me.dlgOpenPList, "dlgOpenPList")
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 1000
        Me.ToolTip1.ReshowDelay = 1000
        '
        'frmPollingManager
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.mainVerticalSplitter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmPollingManager"
        Me.mainVerticalSplitter.Panel1.ResumeLayout(False)
        Me.mainVerticalSplitter.Panel2.ResumeLayout(False)
        Me.mainVerticalSplitter.ResumeLayout(False)
        Me.leftHorizontalSplitter.Panel1.ResumeLayout(False)
        Me.leftHorizontalSplitter.Panel2.ResumeLayout(False)
        Me.leftHorizontalSplitter.ResumeLayout(False)
        Me.pnlPList.ResumeLayout(False)
        Me.pnlPListsBar.ResumeLayout(False)
        Me.pnlPListsBar.PerformLayout()
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContentBar.ResumeLayout(False)
        Me.pnlContentBar.PerformLayout()
        Me.pnlLaunchPad.ResumeLayout(False)
        Me.pnlLaunchPad.PerformLayout()
        Me.pnlReceivers.ResumeLayout(False)
        Me.pnlReceivers.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.pbResponseWare, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbReceiver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbDisabledHelpButton, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuImportQList.ResumeLayout(False)
        Me.cmnuImportPList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mainVerticalSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents pnlPList As System.Windows.Forms.Panel
    Friend WithEvents pnlLaunchPad As System.Windows.Forms.Panel
    Friend WithEvents pnlReceivers As CYVIRO.TTGradientPanel
    Friend WithEvents leftHorizontalSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents chkAnonymous As System.Windows.Forms.CheckBox
    Friend WithEvents lblPLists As System.Windows.Forms.Label
    Friend WithEvents pnlPListsBar As System.Windows.Forms.Panel
    Friend WithEvents pnlContentBar As System.Windows.Forms.Panel
    Friend WithEvents lblContent As System.Windows.Forms.Label
    Friend WithEvents pnlTPIcon As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents pnlTKIcon As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents pnlTPAWIcon As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents pbDisabledHelpButton As PictureBox
    Friend WithEvents ElementHost2 As ElementHost
    Friend oTtDirectoryListing As TTDirectoryListing
    Friend WithEvents ElementHost1 As ElementHost
    Friend WithEvents cmnuImportQList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuImportQuestionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportQuestionPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgOpenQuestionList As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmnuImportPList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSession As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgOpenPList As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lbxCourses As System.Windows.Forms.ListBox
    Friend WithEvents lblResponseWare As System.Windows.Forms.Label
    Friend WithEvents lblSessionId As System.Windows.Forms.Label
    Friend WithEvents lblReceiver As System.Windows.Forms.Label
    Friend WithEvents pnlChannels As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents btnNewContent As CYVIRO.TTButton
    Friend WithEvents lblDisabledHelp As System.Windows.Forms.Label
    Friend WithEvents pbReceiver As System.Windows.Forms.PictureBox
    Friend WithEvents pbResponseWare As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
