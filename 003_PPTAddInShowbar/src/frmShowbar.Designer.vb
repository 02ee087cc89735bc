<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowbar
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
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlPollingStatus As System.Windows.Forms.Panel
    Friend WithEvents pnlCenter As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowbar))
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.pnlDivider2 = New System.Windows.Forms.Panel()
        Me.pnlResponseCount = New System.Windows.Forms.Panel()
        Me.pnlSeatWarning = New System.Windows.Forms.Panel()
        Me.lblResponsesHeader = New System.Windows.Forms.Label()
        Me.lblResponses = New System.Windows.Forms.Label()
        Me.pnlDivider1 = New System.Windows.Forms.Panel()
        Me.pnlPollingStatus = New System.Windows.Forms.Panel()
        Me.spnWorking = New System.Windows.Forms.PictureBox()
        Me.lblPollingStatus = New System.Windows.Forms.Label()
        Me.pnlCenter = New System.Windows.Forms.Panel()
        Me.tspToolStripMain = New System.Windows.Forms.ToolStrip()
        Me.tsbExpandCollapse = New System.Windows.Forms.ToolStripButton()
        Me.tsbToggleResponse = New System.Windows.Forms.ToolStripButton()
        Me.tsbRepoll = New System.Windows.Forms.ToolStripButton()
        Me.tsbResponseDisplay = New System.Windows.Forms.ToolStripButton()
        Me.tsbResponseGrid = New System.Windows.Forms.ToolStripButton()
        Me.tsbCountdownTimer = New System.Windows.Forms.ToolStripButton()
        Me.tsbInsertSlideOnFly = New System.Windows.Forms.ToolStripDropDownButton()
        Me.cmsOnTheFly = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCustom = New System.Windows.Forms.ToolStripMenuItem()
        Me.MultipleChoiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu2Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu3Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu4Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu5Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu6Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu7Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu8Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu9Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu10Answers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShortAnswer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNumericResponse = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompetitionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuParticipantLeaderBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeamLeaderBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeamMVPBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFastestResponders = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbAttendance = New System.Windows.Forms.ToolStripButton()
        Me.tsbAnonymous = New System.Windows.Forms.ToolStripButton()
        Me.tsbDeleteLastQuestion = New System.Windows.Forms.ToolStripButton()
        Me.tsbDataSlicing = New System.Windows.Forms.ToolStripButton()
        Me.tsbShowChart = New System.Windows.Forms.ToolStripButton()
        Me.tsbParticipantMonitor = New System.Windows.Forms.ToolStripButton()
        Me.tsbConnectionInformation = New System.Windows.Forms.ToolStripButton()
        Me.tsbMessageWindow = New System.Windows.Forms.ToolStripButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrTopMost = New System.Windows.Forms.Timer(Me.components)
        Me.pnlResultPaging = New System.Windows.Forms.Panel()
        Me.lblPage = New System.Windows.Forms.Label()
        Me.btnNextPage = New TurningControls.StandardButton()
        Me.btnPreviousPage = New TurningControls.StandardButton()
        Me.pnlShowbar = New System.Windows.Forms.Panel()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.pnlRight.SuspendLayout()
        Me.pnlResponseCount.SuspendLayout()
        Me.pnlPollingStatus.SuspendLayout()
        CType(Me.spnWorking, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCenter.SuspendLayout()
        Me.tspToolStripMain.SuspendLayout()
        Me.cmsOnTheFly.SuspendLayout()
        Me.pnlResultPaging.SuspendLayout()
        Me.pnlShowbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.Color.Transparent
        Me.pnlRight.Controls.Add(Me.pnlDivider2)
        Me.pnlRight.Controls.Add(Me.pnlResponseCount)
        Me.pnlRight.Controls.Add(Me.pnlDivider1)
        Me.pnlRight.Controls.Add(Me.pnlPollingStatus)
        resources.ApplyResources(Me.pnlRight, "pnlRight")
        Me.pnlRight.Name = "pnlRight"
        '
        'pnlDivider2
        '
        Me.pnlDivider2.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlDivider2, "pnlDivider2")
        Me.pnlDivider2.Name = "pnlDivider2"
        '
        'pnlResponseCount
        '
        Me.pnlResponseCount.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlResponseCount, "pnlResponseCount")
        Me.pnlResponseCount.Controls.Add(Me.pnlSeatWarning)
        Me.pnlResponseCount.Controls.Add(Me.lblResponsesHeader)
        Me.pnlResponseCount.Controls.Add(Me.lblResponses)
        Me.pnlResponseCount.Name = "pnlResponseCount"
        '
        'pnlSeatWarning
        '
        Me.pnlSeatWarning.BackgroundImage = My.Resources.Resources.rosterfull_icon_16px
        resources.ApplyResources(Me.pnlSeatWarning, "pnlSeatWarning")
        Me.pnlSeatWarning.Name = "pnlSeatWarning"
        Me.ToolTip1.SetToolTip(Me.pnlSeatWarning, resources.GetString("pnlSeatWarning.ToolTip"))
        '
        'lblResponsesHeader
        '
        resources.ApplyResources(Me.lblResponsesHeader, "lblResponsesHeader")
        Me.lblResponsesHeader.Name = "lblResponsesHeader"
        '
        'lblResponses
        '
        resources.ApplyResources(Me.lblResponses, "lblResponses")
        Me.lblResponses.Name = "lblResponses"
        '
        'pnlDivider1
        '
        Me.pnlDivider1.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlDivider1, "pnlDivider1")
        Me.pnlDivider1.Name = "pnlDivider1"
        '
        'pnlPollingStatus
        '
        Me.pnlPollingStatus.BackColor = System.Drawing.Color.Chartreuse
        Me.pnlPollingStatus.Controls.Add(Me.spnWorking)
        Me.pnlPollingStatus.Controls.Add(Me.lblPollingStatus)
        resources.ApplyResources(Me.pnlPollingStatus, "pnlPollingStatus")
        Me.pnlPollingStatus.Name = "pnlPollingStatus"
        '
        'spnWorking
        '
        resources.ApplyResources(Me.spnWorking, "spnWorking")
        Me.spnWorking.BackColor = System.Drawing.Color.Transparent
        Me.spnWorking.Name = "spnWorking"
        Me.spnWorking.TabStop = False
        '
        'lblPollingStatus
        '
        resources.ApplyResources(Me.lblPollingStatus, "lblPollingStatus")
        Me.lblPollingStatus.Name = "lblPollingStatus"
        '
        'pnlCenter
        '
        resources.ApplyResources(Me.pnlCenter, "pnlCenter")
        Me.pnlCenter.Controls.Add(Me.tspToolStripMain)
        Me.pnlCenter.Name = "pnlCenter"
        '
        'tspToolStripMain
        '
        Me.tspToolStripMain.CanOverflow = False
        resources.ApplyResources(Me.tspToolStripMain, "tspToolStripMain")
        Me.tspToolStripMain.GripMargin = New System.Windows.Forms.Padding(0)
        Me.tspToolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tspToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbExpandCollapse, Me.tsbToggleResponse, Me.tsbRepoll, Me.tsbResponseDisplay, Me.tsbResponseGrid, Me.tsbCountdownTimer, Me.tsbInsertSlideOnFly, Me.tsbAttendance, Me.tsbAnonymous, Me.tsbDeleteLastQuestion, Me.tsbDataSlicing, Me.tsbShowChart, Me.tsbParticipantMonitor, Me.tsbConnectionInformation, Me.tsbMessageWindow})
        Me.tspToolStripMain.Name = "tspToolStripMain"
        Me.tspToolStripMain.TabStop = True
        '
        'tsbExpandCollapse
        '
        resources.ApplyResources(Me.tsbExpandCollapse, "tsbExpandCollapse")
        Me.tsbExpandCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbExpandCollapse.Name = "tsbExpandCollapse"
        '
        'tsbToggleResponse
        '
        resources.ApplyResources(Me.tsbToggleResponse, "tsbToggleResponse")
        Me.tsbToggleResponse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbToggleResponse.Name = "tsbToggleResponse"
        '
        'tsbRepoll
        '
        resources.ApplyResources(Me.tsbRepoll, "tsbRepoll")
        Me.tsbRepoll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRepoll.Name = "tsbRepoll"
        '
        'tsbResponseDisplay
        '
        resources.ApplyResources(Me.tsbResponseDisplay, "tsbResponseDisplay")
        Me.tsbResponseDisplay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbResponseDisplay.Name = "tsbResponseDisplay"
        '
        'tsbResponseGrid
        '
        resources.ApplyResources(Me.tsbResponseGrid, "tsbResponseGrid")
        Me.tsbResponseGrid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbResponseGrid.Name = "tsbResponseGrid"
        '
        'tsbCountdownTimer
        '
        resources.ApplyResources(Me.tsbCountdownTimer, "tsbCountdownTimer")
        Me.tsbCountdownTimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCountdownTimer.Name = "tsbCountdownTimer"
        '
        'tsbInsertSlideOnFly
        '
        resources.ApplyResources(Me.tsbInsertSlideOnFly, "tsbInsertSlideOnFly")
        Me.tsbInsertSlideOnFly.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbInsertSlideOnFly.DropDown = Me.cmsOnTheFly
        Me.tsbInsertSlideOnFly.Name = "tsbInsertSlideOnFly"
        '
        'cmsOnTheFly
        '
        Me.cmsOnTheFly.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCustom, Me.MultipleChoiceToolStripMenuItem, Me.mnuShortAnswer, Me.mnuNumericResponse, Me.CompetitionsToolStripMenuItem})
        Me.cmsOnTheFly.Name = "cmsOnTheFly"
        Me.cmsOnTheFly.OwnerItem = Me.tsbInsertSlideOnFly
        resources.ApplyResources(Me.cmsOnTheFly, "cmsOnTheFly")
        '
        'mnuCustom
        '
        Me.mnuCustom.Name = "mnuCustom"
        resources.ApplyResources(Me.mnuCustom, "mnuCustom")
        '
        'MultipleChoiceToolStripMenuItem
        '
        Me.MultipleChoiceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu2Answers, Me.mnu3Answers, Me.mnu4Answers, Me.mnu5Answers, Me.mnu6Answers, Me.mnu7Answers, Me.mnu8Answers, Me.mnu9Answers, Me.mnu10Answers})
        Me.MultipleChoiceToolStripMenuItem.Name = "MultipleChoiceToolStripMenuItem"
        resources.ApplyResources(Me.MultipleChoiceToolStripMenuItem, "MultipleChoiceToolStripMenuItem")
        '
        'mnu2Answers
        '
        Me.mnu2Answers.Name = "mnu2Answers"
        resources.ApplyResources(Me.mnu2Answers, "mnu2Answers")
        '
        'mnu3Answers
        '
        Me.mnu3Answers.Name = "mnu3Answers"
        resources.ApplyResources(Me.mnu3Answers, "mnu3Answers")
        '
        'mnu4Answers
        '
        Me.mnu4Answers.Name = "mnu4Answers"
        resources.ApplyResources(Me.mnu4Answers, "mnu4Answers")
        '
        'mnu5Answers
        '
        Me.mnu5Answers.Name = "mnu5Answers"
        resources.ApplyResources(Me.mnu5Answers, "mnu5Answers")
        '
        'mnu6Answers
        '
        Me.mnu6Answers.Name = "mnu6Answers"
        resources.ApplyResources(Me.mnu6Answers, "mnu6Answers")
        '
        'mnu7Answers
        '
        Me.mnu7Answers.Name = "mnu7Answers"
        resources.ApplyResources(Me.mnu7Answers, "mnu7Answers")
        '
        'mnu8Answers
        '
        Me.mnu8Answers.Name = "mnu8Answers"
        resources.ApplyResources(Me.mnu8Answers, "mnu8Answers")
        '
        'mnu9Answers
        '
        Me.mnu9Answers.Name = "mnu9Answers"
        resources.ApplyResources(Me.mnu9Answers, "mnu9Answers")
        '
        'mnu10Answers
        '
        Me.mnu10Answers.Name = "mnu10Answers"
        resources.ApplyResources(Me.mnu10Answers, "mnu10Answers")
        '
        'mnuShortAnswer
        '
        Me.mnuShortAnswer.Name = "mnuShortAnswer"
        resources.ApplyResources(Me.mnuShortAnswer, "mnuShortAnswer")
        '
        'mnuNumericResponse
        '
        Me.mnuNumericResponse.Name = "mnuNumericResponse"
        resources.ApplyResources(Me.mnuNumericResponse, "mnuNumericResponse")
        '
        'CompetitionsToolStripMenuItem
        '
        Me.CompetitionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuParticipantLeaderBoard, Me.mnuTeamLeaderBoard, Me.mnuTeamMVPBoard, Me.mnuFastestResponders})
        Me.CompetitionsToolStripMenuItem.Name = "CompetitionsToolStripMenuItem"
        resources.ApplyResources(Me.CompetitionsToolStripMenuItem, "CompetitionsToolStripMenuItem")
        '
        'mnuParticipantLeaderBoard
        '
        Me.mnuParticipantLeaderBoard.Name = "mnuParticipantLeaderBoard"
        resources.ApplyResources(Me.mnuParticipantLeaderBoard, "mnuParticipantLeaderBoard")
        '
        'mnuTeamLeaderBoard
        '
        Me.mnuTeamLeaderBoard.Name = "mnuTeamLeaderBoard"
        resources.ApplyResources(Me.mnuTeamLeaderBoard, "mnuTeamLeaderBoard")
        '
        'mnuTeamMVPBoard
        '
        Me.mnuTeamMVPBoard.Name = "mnuTeamMVPBoard"
        resources.ApplyResources(Me.mnuTeamMVPBoard, "mnuTeamMVPBoard")
        '
        'mnuFastestResponders
        '
        Me.mnuFastestResponders.Name = "mnuFastestResponders"
        resources.ApplyResources(Me.mnuFastestResponders, "mnuFastestResponders")
        '
        'tsbAttendance
        '
        resources.ApplyResources(Me.tsbAttendance, "tsbAttendance")
        Me.tsbAttendance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAttendance.Name = "tsbAttendance"
        '
        'tsbAnonymous
        '
        resources.ApplyResources(Me.tsbAnonymous, "tsbAnonymous")
        Me.tsbAnonymous.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAnonymous.Name = "tsbAnonymous"
        '
        'tsbDeleteLastQuestion
        '
        resources.ApplyResources(Me.tsbDeleteLastQuestion, "tsbDeleteLastQuestion")
        Me.tsbDeleteLastQuestion.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDeleteLastQuestion.Name = "tsbDeleteLastQuestion"
        '
        'tsbDataSlicing
        '
        resources.ApplyResources(Me.tsbDataSlicing, "tsbDataSlicing")
        Me.tsbDataSlicing.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDataSlicing.Name = "tsbDataSlicing"
        '
        'tsbShowChart
        '
        resources.ApplyResources(Me.tsbShowChart, "tsbShowChart")
        Me.tsbShowChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbShowChart.Name = "tsbShowChart"
        '
        'tsbParticipantMonitor
        '
        resources.ApplyResources(Me.tsbParticipantMonitor, "tsbParticipantMonitor")
        Me.tsbParticipantMonitor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbParticipantMonitor.Name = "tsbParticipantMonitor"
        '
        'tsbConnectionInformation
        '
        resources.ApplyResources(Me.tsbConnectionInformation, "tsbConnectionInformation")
        Me.tsbConnectionInformation.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbConnectionInformation.Name = "tsbConnectionInformation"
        '
        'tsbMessageWindow
        '
        resources.ApplyResources(Me.tsbMessageWindow, "tsbMessageWindow")
        Me.tsbMessageWindow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMessageWindow.Name = "tsbMessageWindow"
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'tmrTopMost
        '
        Me.tmrTopMost.Interval = 200
        '
        'pnlResultPaging
        '
        Me.pnlResultPaging.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlResultPaging.Controls.Add(Me.lblPage)
        Me.pnlResultPaging.Controls.Add(Me.btnNextPage)
        Me.pnlResultPaging.Controls.Add(Me.btnPreviousPage)
        resources.ApplyResources(Me.pnlResultPaging, "pnlResultPaging")
        Me.pnlResultPaging.Name = "pnlResultPaging"
        '
        'lblPage
        '
        resources.ApplyResources(Me.lblPage, "lblPage")
        Me.lblPage.Name = "lblPage"
        '
        'btnNextPage
        '
        Me.btnNextPage.ButtonStyle = TurningControls.TurningButtonStyle.Neutral
        resources.ApplyResources(Me.btnNextPage, "btnNextPage")
        Me.btnNextPage.ForceCustomDrawing = True
        Me.btnNextPage.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnNextPage.Icon = TurningControls.TurningIcon.TurningIconEnum.Arrow_Right_Outline_50
        Me.btnNextPage.Name = "btnNextPage"
        Me.btnNextPage.UseVisualStyleBackColor = True
        '
        'btnPreviousPage
        '
        Me.btnPreviousPage.ButtonStyle = TurningControls.TurningButtonStyle.Neutral
        resources.ApplyResources(Me.btnPreviousPage, "btnPreviousPage")
        Me.btnPreviousPage.ForceCustomDrawing = True
        Me.btnPreviousPage.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnPreviousPage.Icon = TurningControls.TurningIcon.TurningIconEnum.Arrow_Left_Outline_50
        Me.btnPreviousPage.Name = "btnPreviousPage"
        Me.btnPreviousPage.UseVisualStyleBackColor = True
        '
        'pnlShowbar
        '
        Me.pnlShowbar.Controls.Add(Me.pnlRight)
        Me.pnlShowbar.Controls.Add(Me.pnlCenter)
        Me.pnlShowbar.Controls.Add(Me.pnlLeft)
        resources.ApplyResources(Me.pnlShowbar, "pnlShowbar")
        Me.pnlShowbar.Name = "pnlShowbar"
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.Color.Transparent
        Me.pnlLeft.BackgroundImage = My.Resources.Resources.Grip
        resources.ApplyResources(Me.pnlLeft, "pnlLeft")
        Me.pnlLeft.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.pnlLeft.Name = "pnlLeft"
        '
        'frmShowbar
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlResultPaging)
        Me.Controls.Add(Me.pnlShowbar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmShowbar"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.pnlRight.ResumeLayout(False)
        Me.pnlResponseCount.ResumeLayout(False)
        Me.pnlPollingStatus.ResumeLayout(False)
        CType(Me.spnWorking, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCenter.ResumeLayout(False)
        Me.pnlCenter.PerformLayout()
        Me.tspToolStripMain.ResumeLayout(False)
        Me.tspToolStripMain.PerformLayout()
        Me.cmsOnTheFly.ResumeLayout(False)
        Me.pnlResultPaging.ResumeLayout(False)
        Me.pnlShowbar.ResumeLayout(False)
        Me.pnlShowbar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tspToolStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbDataSlicing As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbToggleResponse As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbParticipantMonitor As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbResponseGrid As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMessageWindow As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbConnectionInformation As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRepoll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbShowChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAnonymous As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbExpandCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlDivider1 As System.Windows.Forms.Panel
    Friend WithEvents pnlResponseCount As System.Windows.Forms.Panel
    Friend WithEvents lblPollingStatus As System.Windows.Forms.Label
    Friend WithEvents lblResponses As System.Windows.Forms.Label
    Friend WithEvents pnlDivider2 As System.Windows.Forms.Panel
    Friend WithEvents lblResponsesHeader As System.Windows.Forms.Label
    Friend WithEvents cmsOnTheFly As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCustom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MultipleChoiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu2Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu3Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu4Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu5Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu6Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu7Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu8Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu9Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu10Answers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShortAnswer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNumericResponse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompetitionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeamLeaderBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuParticipantLeaderBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFastestResponders As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeamMVPBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbInsertSlideOnFly As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tmrTopMost As System.Windows.Forms.Timer
    Friend WithEvents tsbDeleteLastQuestion As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAttendance As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbResponseDisplay As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCountdownTimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlSeatWarning As System.Windows.Forms.Panel
    Friend WithEvents pnlResultPaging As System.Windows.Forms.Panel
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents btnNextPage As TurningControls.StandardButton
    Friend WithEvents btnPreviousPage As TurningControls.StandardButton
    Friend WithEvents pnlShowbar As System.Windows.Forms.Panel
    Friend WithEvents spnWorking As System.Windows.Forms.PictureBox

End Class
