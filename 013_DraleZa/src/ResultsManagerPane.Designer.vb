<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultsManagerPane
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResultsManagerPane))
        Me.lblViewOptions = New System.Windows.Forms.Label()
        Me.pnlCourse = New System.Windows.Forms.Panel()
        Me.pnlBenchmark = New CYVIRO.TTExpandingPanel()
        Me.btnPerformanceScale = New System.Windows.Forms.Button()
        Me.lblBenchmark = New System.Windows.Forms.Label()
        Me.txtBenchmark = New CYVIRO.TTNumericBox()
        Me.pnlAttendance = New CYVIRO.TTExpandingPanel()
        Me.lblAttendanceThreshholdPercent = New System.Windows.Forms.Label()
        Me.lblAttendance = New System.Windows.Forms.Label()
        Me.txtAttendancePoints = New CYVIRO.TTNumericBox()
        Me.lblThreshold = New System.Windows.Forms.Label()
        Me.txtThreshold = New CYVIRO.TTNumericBox()
        Me.pnlViewOptions = New CYVIRO.TTExpandingPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkPerformancePossible = New System.Windows.Forms.CheckBox()
        Me.chkAttendancePossible = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnShowAll = New System.Windows.Forms.Button()
        Me.chkPerformanceIndex = New System.Windows.Forms.CheckBox()
        Me.chkPerformancePerSession = New System.Windows.Forms.CheckBox()
        Me.chkPerformance = New System.Windows.Forms.CheckBox()
        Me.chkPossible = New System.Windows.Forms.CheckBox()
        Me.chkBenchmark = New System.Windows.Forms.CheckBox()
        Me.chkAttendancePerSession = New System.Windows.Forms.CheckBox()
        Me.chkAttendance = New System.Windows.Forms.CheckBox()
        Me.pnlSession = New System.Windows.Forms.Panel()
        Me.pnlMakePermanent = New System.Windows.Forms.Panel()
        Me.btnMakePermanent = New System.Windows.Forms.Button()
        Me.pnlManualSessionButtons = New System.Windows.Forms.Panel()
        Me.btnEditManual = New System.Windows.Forms.Button()
        Me.btnDeleteManual = New System.Windows.Forms.Button()
        Me.pnlSessionAttendance = New CYVIRO.TTExpandingPanel()
        Me.txtSessionThreshold = New CYVIRO.TTNumericBox()
        Me.lblSessionThreshold = New System.Windows.Forms.Label()
        Me.lblSessionAttendance = New System.Windows.Forms.Label()
        Me.txtSessionAttendance = New CYVIRO.TTNumericBox()
        Me.lblSessionAttendanceThreshholdPercent = New System.Windows.Forms.Label()
        Me.pnlSessionPerformance = New CYVIRO.TTExpandingPanel()
        Me.lblMaxPoints = New System.Windows.Forms.Label()
        Me.txtMaxPoints = New CYVIRO.TTNumericBox()
        Me.pnlExclude = New System.Windows.Forms.Panel()
        Me.chkExcluded = New System.Windows.Forms.CheckBox()
        Me.pnlParticipant = New System.Windows.Forms.Panel()
        Me.pnlRemoveParticipant = New System.Windows.Forms.Panel()
        Me.btnRemoveParticipant = New System.Windows.Forms.Button()
        Me.pnlPartOverview = New CYVIRO.TTExpandingPanel()
        Me.lblSessionCount = New CYVIRO.TTSplitLabel()
        Me.lblSessionCountLabel = New System.Windows.Forms.Label()
        Me.lblTotalPercentage = New System.Windows.Forms.Label()
        Me.lblAttendancePoints = New CYVIRO.TTSplitLabel()
        Me.lblTotalPoints = New CYVIRO.TTSplitLabel()
        Me.lblAttendancePointsLabel = New System.Windows.Forms.Label()
        Me.lblPerformancePoints = New CYVIRO.TTSplitLabel()
        Me.lblTotalPercentageLabel = New System.Windows.Forms.Label()
        Me.lblTotalPointsLabel = New System.Windows.Forms.Label()
        Me.lblPerformancePointsLabel = New System.Windows.Forms.Label()
        Me.pnlGroups = New CYVIRO.TTExpandingPanel()
        Me.lstGroups = New System.Windows.Forms.ListBox()
        Me.pnlParticipantDevices = New CYVIRO.TTExpandingPanel()
        Me.lstDevices = New System.Windows.Forms.ListBox()
        Me.btnRemoveDevice = New System.Windows.Forms.Button()
        Me.btnAddDevice = New System.Windows.Forms.Button()
        Me.pnlPartInfo = New CYVIRO.TTExpandingPanel()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.pnlNoDevice = New CYVIRO.TTExpandingPanel()
        Me.lblNoDevice = New System.Windows.Forms.Label()
        Me.pnlAssignDevice = New CYVIRO.TTExpandingPanel()
        Me.lblDeviceID = New System.Windows.Forms.Label()
        Me.btnCreateParticipant = New CYVIRO.TTButton()
        Me.cboAssignableParticipants = New System.Windows.Forms.ComboBox()
        Me.btnAssignParticipant = New CYVIRO.TTButton()
        Me.pnlUnremove = New System.Windows.Forms.Panel()
        Me.btnDeleteRemoved = New System.Windows.Forms.Button()
        Me.btnUnremove = New System.Windows.Forms.Button()
        Me.pnlGradeEntry = New System.Windows.Forms.Panel()
        Me.pnlSubmittedInfo = New CYVIRO.TTExpandingPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtDeviceFirstName = New System.Windows.Forms.TextBox()
        Me.txtDeviceLastName = New System.Windows.Forms.TextBox()
        Me.txtDeviceUserId = New System.Windows.Forms.TextBox()
        Me.pnlGESessionUnassigned = New CYVIRO.TTExpandingPanel()
        Me.cboAssignableParticipants2 = New System.Windows.Forms.ComboBox()
        Me.lblUnassignedDevice = New System.Windows.Forms.Label()
        Me.btnAssignEntry = New CYVIRO.TTButton()
        Me.pnlGEOverview = New CYVIRO.TTExpandingPanel()
        Me.lblPercentageValue = New System.Windows.Forms.Label()
        Me.lblGradeQuestionValue = New System.Windows.Forms.Label()
        Me.lblGradeQuestion = New System.Windows.Forms.Label()
        Me.lblPercentage = New System.Windows.Forms.Label()
        Me.pnlGESession = New CYVIRO.TTExpandingPanel()
        Me.btnRemoveEntry = New CYVIRO.TTButton()
        Me.lblSessionDevice = New System.Windows.Forms.Label()
        Me.pnlGEPartInfo = New CYVIRO.TTExpandingPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtGEFirstName = New System.Windows.Forms.TextBox()
        Me.txtGELastName = New System.Windows.Forms.TextBox()
        Me.txtGEUserID = New System.Windows.Forms.TextBox()
        Me.lblNoInformation = New System.Windows.Forms.Label()
        Me.pnlNoEntry = New System.Windows.Forms.Panel()
        Me.pnlCourse.SuspendLayout()
        Me.pnlBenchmark.SuspendLayout()
        Me.pnlAttendance.SuspendLayout()
        Me.pnlViewOptions.SuspendLayout()
        Me.pnlSession.SuspendLayout()
        Me.pnlMakePermanent.SuspendLayout()
        Me.pnlManualSessionButtons.SuspendLayout()
        Me.pnlSessionAttendance.SuspendLayout()
        Me.pnlSessionPerformance.SuspendLayout()
        Me.pnlExclude.SuspendLayout()
        Me.pnlParticipant.SuspendLayout()
        Me.pnlRemoveParticipant.SuspendLayout()
        Me.pnlPartOverview.SuspendLayout()
        Me.pnlGroups.SuspendLayout()
        Me.pnlParticipantDevices.SuspendLayout()
        Me.pnlPartInfo.SuspendLayout()
        Me.pnlNoDevice.SuspendLayout()
        Me.pnlAssignDevice.SuspendLayout()
        Me.pnlUnremove.SuspendLayout()
        Me.pnlGradeEntry.SuspendLayout()
        Me.pnlSubmittedInfo.SuspendLayout()
        Me.pnlGESessionUnassigned.SuspendLayout()
        Me.pnlGEOverview.SuspendLayout()
        Me.pnlGESession.SuspendLayout()
        Me.pnlGEPartInfo.SuspendLayout()
        Me.pnlNoEntry.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblViewOptions
        '
        resources.ApplyResources(Me.lblViewOptions, "lblViewOptions")
        Me.lblViewOptions.Name = "lblViewOptions"
        '
        'pnlCourse
        '
        resources.ApplyResources(Me.pnlCourse, "pnlCourse")
        Me.pnlCourse.Controls.Add(Me.pnlBenchmark)
        Me.pnlCourse.Controls.Add(Me.pnlAttendance)
        Me.pnlCourse.Controls.Add(Me.pnlViewOptions)
        Me.pnlCourse.Name = "pnlCourse"
        '
        'pnlBenchmark
        '
        Me.pnlBenchmark.CollapsedImage = CType(resources.GetObject("pnlBenchmark.CollapsedImage"), System.Drawing.Image)
        Me.pnlBenchmark.Controls.Add(Me.btnPerformanceScale)
        Me.pnlBenchmark.Controls.Add(Me.lblBenchmark)
        Me.pnlBenchmark.Controls.Add(Me.txtBenchmark)
        resources.ApplyResources(Me.pnlBenchmark, "pnlBenchmark")
        Me.pnlBenchmark.ExpandedHeight = 111.0R
        Me.pnlBenchmark.ExpandedImage = CType(resources.GetObject("pnlBenchmark.ExpandedImage"), System.Drawing.Image)
        Me.pnlBenchmark.Name = "pnlBenchmark"
        Me.pnlBenchmark.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'btnPerformanceScale
        '
        resources.ApplyResources(Me.btnPerformanceScale, "btnPerformanceScale")
        Me.btnPerformanceScale.Name = "btnPerformanceScale"
        Me.btnPerformanceScale.UseVisualStyleBackColor = True
        '
        'lblBenchmark
        '
        resources.ApplyResources(Me.lblBenchmark, "lblBenchmark")
        Me.lblBenchmark.Name = "lblBenchmark"
        '
        'txtBenchmark
        '
        resources.ApplyResources(Me.txtBenchmark, "txtBenchmark")
        Me.txtBenchmark.ForeColor = System.Drawing.Color.Black
        Me.txtBenchmark.Maximum = 120.0R
        Me.txtBenchmark.Minimum = 0.0R
        Me.txtBenchmark.Name = "txtBenchmark"
        Me.txtBenchmark.RemoveLeadingZeroes = True
        Me.txtBenchmark.UsePlaceHolder = True
        Me.txtBenchmark.ValidateOnEnter = False
        '
        'pnlAttendance
        '
        Me.pnlAttendance.CollapsedImage = CType(resources.GetObject("pnlAttendance.CollapsedImage"), System.Drawing.Image)
        Me.pnlAttendance.Controls.Add(Me.lblAttendanceThreshholdPercent)
        Me.pnlAttendance.Controls.Add(Me.lblAttendance)
        Me.pnlAttendance.Controls.Add(Me.txtAttendancePoints)
        Me.pnlAttendance.Controls.Add(Me.lblThreshold)
        Me.pnlAttendance.Controls.Add(Me.txtThreshold)
        resources.ApplyResources(Me.pnlAttendance, "pnlAttendance")
        Me.pnlAttendance.ExpandedHeight = 126.0R
        Me.pnlAttendance.ExpandedImage = CType(resources.GetObject("pnlAttendance.ExpandedImage"), System.Drawing.Image)
        Me.pnlAttendance.Name = "pnlAttendance"
        Me.pnlAttendance.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblAttendanceThreshholdPercent
        '
        resources.ApplyResources(Me.lblAttendanceThreshholdPercent, "lblAttendanceThreshholdPercent")
        Me.lblAttendanceThreshholdPercent.Name = "lblAttendanceThreshholdPercent"
        '
        'lblAttendance
        '
        resources.ApplyResources(Me.lblAttendance, "lblAttendance")
        Me.lblAttendance.Name = "lblAttendance"
        '
        'txtAttendancePoints
        '
        Me.txtAttendancePoints.AllowDecimal = True
        resources.ApplyResources(Me.txtAttendancePoints, "txtAttendancePoints")
        Me.txtAttendancePoints.BlankAction = CYVIRO.TTNumericBox.RevertType.Zero
        Me.txtAttendancePoints.ForeColor = System.Drawing.Color.Black
        Me.txtAttendancePoints.Maximum = 2500000.0R
        Me.txtAttendancePoints.Minimum = -2500000.0R
        Me.txtAttendancePoints.Name = "txtAttendancePoints"
        Me.txtAttendancePoints.RemoveLeadingZeroes = True
        Me.txtAttendancePoints.RevertOnBlank = True
        Me.txtAttendancePoints.UsePlaceHolder = True
        Me.txtAttendancePoints.ValidateOnEnter = False
        '
        'lblThreshold
        '
        resources.ApplyResources(Me.lblThreshold, "lblThreshold")
        Me.lblThreshold.Name = "lblThreshold"
        '
        'txtThreshold
        '
        resources.ApplyResources(Me.txtThreshold, "txtThreshold")
        Me.txtThreshold.ForeColor = System.Drawing.Color.Black
        Me.txtThreshold.Maximum = 100.0R
        Me.txtThreshold.Minimum = 0.0R
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.RemoveLeadingZeroes = True
        Me.txtThreshold.UsePlaceHolder = True
        Me.txtThreshold.ValidateOnEnter = False
        '
        'pnlViewOptions
        '
        Me.pnlViewOptions.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlViewOptions.Controls.Add(Me.Label4)
        Me.pnlViewOptions.Controls.Add(Me.chkPerformancePossible)
        Me.pnlViewOptions.Controls.Add(Me.chkAttendancePossible)
        Me.pnlViewOptions.Controls.Add(Me.Label5)
        Me.pnlViewOptions.Controls.Add(Me.btnShowAll)
        Me.pnlViewOptions.Controls.Add(Me.chkPerformanceIndex)
        Me.pnlViewOptions.Controls.Add(Me.chkPerformancePerSession)
        Me.pnlViewOptions.Controls.Add(Me.chkPerformance)
        Me.pnlViewOptions.Controls.Add(Me.chkPossible)
        Me.pnlViewOptions.Controls.Add(Me.chkBenchmark)
        Me.pnlViewOptions.Controls.Add(Me.chkAttendancePerSession)
        Me.pnlViewOptions.Controls.Add(Me.chkAttendance)
        resources.ApplyResources(Me.pnlViewOptions, "pnlViewOptions")
        Me.pnlViewOptions.ExpandedHeight = 323.0R
        Me.pnlViewOptions.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlViewOptions.Name = "pnlViewOptions"
        Me.pnlViewOptions.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'chkPerformancePossible
        '
        resources.ApplyResources(Me.chkPerformancePossible, "chkPerformancePossible")
        Me.chkPerformancePossible.Name = "chkPerformancePossible"
        Me.chkPerformancePossible.UseVisualStyleBackColor = True
        '
        'chkAttendancePossible
        '
        resources.ApplyResources(Me.chkAttendancePossible, "chkAttendancePossible")
        Me.chkAttendancePossible.Name = "chkAttendancePossible"
        Me.chkAttendancePossible.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'btnShowAll
        '
        resources.ApplyResources(Me.btnShowAll, "btnShowAll")
        Me.btnShowAll.Name = "btnShowAll"
        Me.btnShowAll.UseVisualStyleBackColor = True
        '
        'chkPerformanceIndex
        '
        resources.ApplyResources(Me.chkPerformanceIndex, "chkPerformanceIndex")
        Me.chkPerformanceIndex.Name = "chkPerformanceIndex"
        Me.chkPerformanceIndex.UseVisualStyleBackColor = True
        '
        'chkPerformancePerSession
        '
        resources.ApplyResources(Me.chkPerformancePerSession, "chkPerformancePerSession")
        Me.chkPerformancePerSession.Name = "chkPerformancePerSession"
        Me.chkPerformancePerSession.UseVisualStyleBackColor = True
        '
        'chkPerformance
        '
        resources.ApplyResources(Me.chkPerformance, "chkPerformance")
        Me.chkPerformance.Name = "chkPerformance"
        Me.chkPerformance.UseVisualStyleBackColor = True
        '
        'chkPossible
        '
        resources.ApplyResources(Me.chkPossible, "chkPossible")
        Me.chkPossible.Name = "chkPossible"
        Me.chkPossible.UseVisualStyleBackColor = True
        '
        'chkBenchmark
        '
        resources.ApplyResources(Me.chkBenchmark, "chkBenchmark")
        Me.chkBenchmark.Name = "chkBenchmark"
        Me.chkBenchmark.UseVisualStyleBackColor = True
        '
        'chkAttendancePerSession
        '
        resources.ApplyResources(Me.chkAttendancePerSession, "chkAttendancePerSession")
        Me.chkAttendancePerSession.Name = "chkAttendancePerSession"
        Me.chkAttendancePerSession.UseVisualStyleBackColor = True
        '
        'chkAttendance
        '
        resources.ApplyResources(Me.chkAttendance, "chkAttendance")
        Me.chkAttendance.Name = "chkAttendance"
        Me.chkAttendance.UseVisualStyleBackColor = True
        '
        'pnlSession
        '
        resources.ApplyResources(Me.pnlSession, "pnlSession")
        Me.pnlSession.Controls.Add(Me.pnlMakePermanent)
        Me.pnlSession.Controls.Add(Me.pnlManualSessionButtons)
        Me.pnlSession.Controls.Add(Me.pnlSessionAttendance)
        Me.pnlSession.Controls.Add(Me.pnlSessionPerformance)
        Me.pnlSession.Controls.Add(Me.pnlExclude)
        Me.pnlSession.Name = "pnlSession"
        '
        'pnlMakePermanent
        '
        Me.pnlMakePermanent.Controls.Add(Me.btnMakePermanent)
        resources.ApplyResources(Me.pnlMakePermanent, "pnlMakePermanent")
        Me.pnlMakePermanent.Name = "pnlMakePermanent"
        '
        'btnMakePermanent
        '
        resources.ApplyResources(Me.btnMakePermanent, "btnMakePermanent")
        Me.btnMakePermanent.Name = "btnMakePermanent"
        Me.btnMakePermanent.UseVisualStyleBackColor = True
        '
        'pnlManualSessionButtons
        '
        Me.pnlManualSessionButtons.Controls.Add(Me.btnEditManual)
        Me.pnlManualSessionButtons.Controls.Add(Me.btnDeleteManual)
        resources.ApplyResources(Me.pnlManualSessionButtons, "pnlManualSessionButtons")
        Me.pnlManualSessionButtons.Name = "pnlManualSessionButtons"
        '
        'btnEditManual
        '
        resources.ApplyResources(Me.btnEditManual, "btnEditManual")
        Me.btnEditManual.Name = "btnEditManual"
        Me.btnEditManual.UseVisualStyleBackColor = True
        '
        'btnDeleteManual
        '
        resources.ApplyResources(Me.btnDeleteManual, "btnDeleteManual")
        Me.btnDeleteManual.Name = "btnDeleteManual"
        Me.btnDeleteManual.UseVisualStyleBackColor = True
        '
        'pnlSessionAttendance
        '
        Me.pnlSessionAttendance.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlSessionAttendance.Controls.Add(Me.txtSessionThreshold)
        Me.pnlSessionAttendance.Controls.Add(Me.lblSessionThreshold)
        Me.pnlSessionAttendance.Controls.Add(Me.lblSessionAttendance)
        Me.pnlSessionAttendance.Controls.Add(Me.txtSessionAttendance)
        Me.pnlSessionAttendance.Controls.Add(Me.lblSessionAttendanceThreshholdPercent)
        resources.ApplyResources(Me.pnlSessionAttendance, "pnlSessionAttendance")
        Me.pnlSessionAttendance.ExpandedHeight = 123.0R
        Me.pnlSessionAttendance.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlSessionAttendance.Name = "pnlSessionAttendance"
        Me.pnlSessionAttendance.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtSessionThreshold
        '
        resources.ApplyResources(Me.txtSessionThreshold, "txtSessionThreshold")
        Me.txtSessionThreshold.ForeColor = System.Drawing.Color.Black
        Me.txtSessionThreshold.Maximum = 100.0R
        Me.txtSessionThreshold.Minimum = 0.0R
        Me.txtSessionThreshold.Name = "txtSessionThreshold"
        Me.txtSessionThreshold.RemoveLeadingZeroes = True
        Me.txtSessionThreshold.UsePlaceHolder = True
        Me.txtSessionThreshold.ValidateOnEnter = False
        '
        'lblSessionThreshold
        '
        resources.ApplyResources(Me.lblSessionThreshold, "lblSessionThreshold")
        Me.lblSessionThreshold.Name = "lblSessionThreshold"
        '
        'lblSessionAttendance
        '
        resources.ApplyResources(Me.lblSessionAttendance, "lblSessionAttendance")
        Me.lblSessionAttendance.Name = "lblSessionAttendance"
        '
        'txtSessionAttendance
        '
        Me.txtSessionAttendance.AllowDecimal = True
        resources.ApplyResources(Me.txtSessionAttendance, "txtSessionAttendance")
        Me.txtSessionAttendance.BlankAction = CYVIRO.TTNumericBox.RevertType.OnFocusValue
        Me.txtSessionAttendance.ForeColor = System.Drawing.Color.Black
        Me.txtSessionAttendance.Maximum = 2500000.0R
        Me.txtSessionAttendance.Minimum = -2500000.0R
        Me.txtSessionAttendance.Name = "txtSessionAttendance"
        Me.txtSessionAttendance.RemoveLeadingZeroes = True
        Me.txtSessionAttendance.UsePlaceHolder = True
        Me.txtSessionAttendance.ValidateOnEnter = False
        '
        'lblSessionAttendanceThreshholdPercent
        '
        resources.ApplyResources(Me.lblSessionAttendanceThreshholdPercent, "lblSessionAttendanceThreshholdPercent")
        Me.lblSessionAttendanceThreshholdPercent.Name = "lblSessionAttendanceThreshholdPercent"
        '
        'pnlSessionPerformance
        '
        Me.pnlSessionPerformance.CollapsedImage = CType(resources.GetObject("pnlSessionPerformance.CollapsedImage"), System.Drawing.Image)
        Me.pnlSessionPerformance.Controls.Add(Me.lblMaxPoints)
        Me.pnlSessionPerformance.Controls.Add(Me.txtMaxPoints)
        resources.ApplyResources(Me.pnlSessionPerformance, "pnlSessionPerformance")
        Me.pnlSessionPerformance.ExpandedHeight = 82.0R
        Me.pnlSessionPerformance.ExpandedImage = CType(resources.GetObject("pnlSessionPerformance.ExpandedImage"), System.Drawing.Image)
        Me.pnlSessionPerformance.Name = "pnlSessionPerformance"
        Me.pnlSessionPerformance.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblMaxPoints
        '
        resources.ApplyResources(Me.lblMaxPoints, "lblMaxPoints")
        Me.lblMaxPoints.Name = "lblMaxPoints"
        '
        'txtMaxPoints
        '
        Me.txtMaxPoints.AllowDecimal = True
        Me.txtMaxPoints.AllowNoValue = True
        resources.ApplyResources(Me.txtMaxPoints, "txtMaxPoints")
        Me.txtMaxPoints.BlankAction = CYVIRO.TTNumericBox.RevertType.OnFocusValue
        Me.txtMaxPoints.ForeColor = System.Drawing.Color.Black
        Me.txtMaxPoints.Maximum = 1000000.0R
        Me.txtMaxPoints.Minimum = -1000000.0R
        Me.txtMaxPoints.Name = "txtMaxPoints"
        Me.txtMaxPoints.RemoveLeadingZeroes = True
        Me.txtMaxPoints.UsePlaceHolder = True
        Me.txtMaxPoints.ValidateOnEnter = False
        '
        'pnlExclude
        '
        Me.pnlExclude.Controls.Add(Me.chkExcluded)
        resources.ApplyResources(Me.pnlExclude, "pnlExclude")
        Me.pnlExclude.Name = "pnlExclude"
        '
        'chkExcluded
        '
        resources.ApplyResources(Me.chkExcluded, "chkExcluded")
        Me.chkExcluded.Name = "chkExcluded"
        Me.chkExcluded.UseVisualStyleBackColor = True
        '
        'pnlParticipant
        '
        resources.ApplyResources(Me.pnlParticipant, "pnlParticipant")
        Me.pnlParticipant.Controls.Add(Me.pnlRemoveParticipant)
        Me.pnlParticipant.Controls.Add(Me.pnlPartOverview)
        Me.pnlParticipant.Controls.Add(Me.pnlGroups)
        Me.pnlParticipant.Controls.Add(Me.pnlParticipantDevices)
        Me.pnlParticipant.Controls.Add(Me.pnlPartInfo)
        Me.pnlParticipant.Controls.Add(Me.pnlNoDevice)
        Me.pnlParticipant.Controls.Add(Me.pnlAssignDevice)
        Me.pnlParticipant.Controls.Add(Me.pnlUnremove)
        Me.pnlParticipant.Name = "pnlParticipant"
        '
        'pnlRemoveParticipant
        '
        Me.pnlRemoveParticipant.Controls.Add(Me.btnRemoveParticipant)
        resources.ApplyResources(Me.pnlRemoveParticipant, "pnlRemoveParticipant")
        Me.pnlRemoveParticipant.Name = "pnlRemoveParticipant"
        '
        'btnRemoveParticipant
        '
        resources.ApplyResources(Me.btnRemoveParticipant, "btnRemoveParticipant")
        Me.btnRemoveParticipant.Name = "btnRemoveParticipant"
        Me.btnRemoveParticipant.UseVisualStyleBackColor = True
        '
        'pnlPartOverview
        '
        Me.pnlPartOverview.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlPartOverview.Controls.Add(Me.lblSessionCount)
        Me.pnlPartOverview.Controls.Add(Me.lblSessionCountLabel)
        Me.pnlPartOverview.Controls.Add(Me.lblTotalPercentage)
        Me.pnlPartOverview.Controls.Add(Me.lblAttendancePoints)
        Me.pnlPartOverview.Controls.Add(Me.lblTotalPoints)
        Me.pnlPartOverview.Controls.Add(Me.lblAttendancePointsLabel)
        Me.pnlPartOverview.Controls.Add(Me.lblPerformancePoints)
        Me.pnlPartOverview.Controls.Add(Me.lblTotalPercentageLabel)
        Me.pnlPartOverview.Controls.Add(Me.lblTotalPointsLabel)
        Me.pnlPartOverview.Controls.Add(Me.lblPerformancePointsLabel)
        resources.ApplyResources(Me.pnlPartOverview, "pnlPartOverview")
        Me.pnlPartOverview.ExpandedHeight = 247.0R
        Me.pnlPartOverview.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlPartOverview.Name = "pnlPartOverview"
        Me.pnlPartOverview.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblSessionCount
        '
        resources.ApplyResources(Me.lblSessionCount, "lblSessionCount")
        Me.lblSessionCount.Name = "lblSessionCount"
        '
        'lblSessionCountLabel
        '
        resources.ApplyResources(Me.lblSessionCountLabel, "lblSessionCountLabel")
        Me.lblSessionCountLabel.Name = "lblSessionCountLabel"
        '
        'lblTotalPercentage
        '
        resources.ApplyResources(Me.lblTotalPercentage, "lblTotalPercentage")
        Me.lblTotalPercentage.Name = "lblTotalPercentage"
        '
        'lblAttendancePoints
        '
        resources.ApplyResources(Me.lblAttendancePoints, "lblAttendancePoints")
        Me.lblAttendancePoints.Name = "lblAttendancePoints"
        '
        'lblTotalPoints
        '
        resources.ApplyResources(Me.lblTotalPoints, "lblTotalPoints")
        Me.lblTotalPoints.Name = "lblTotalPoints"
        '
        'lblAttendancePointsLabel
        '
        resources.ApplyResources(Me.lblAttendancePointsLabel, "lblAttendancePointsLabel")
        Me.lblAttendancePointsLabel.Name = "lblAttendancePointsLabel"
        '
        'lblPerformancePoints
        '
        resources.ApplyResources(Me.lblPerformancePoints, "lblPerformancePoints")
        Me.lblPerformancePoints.Name = "lblPerformancePoints"
        '
        'lblTotalPercentageLabel
        '
        resources.ApplyResources(Me.lblTotalPercentageLabel, "lblTotalPercentageLabel")
        Me.lblTotalPercentageLabel.Name = "lblTotalPercentageLabel"
        '
        'lblTotalPointsLabel
        '
        resources.ApplyResources(Me.lblTotalPointsLabel, "lblTotalPointsLabel")
        Me.lblTotalPointsLabel.Name = "lblTotalPointsLabel"
        '
        'lblPerformancePointsLabel
        '
        resources.ApplyResources(Me.lblPerformancePointsLabel, "lblPerformancePointsLabel")
        Me.lblPerformancePointsLabel.Name = "lblPerformancePointsLabel"
        '
        'pnlGroups
        '
        Me.pnlGroups.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlGroups.Controls.Add(Me.lstGroups)
        resources.ApplyResources(Me.pnlGroups, "pnlGroups")
        Me.pnlGroups.ExpandedHeight = 134.0R
        Me.pnlGroups.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlGroups.Name = "pnlGroups"
        Me.pnlGroups.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lstGroups
        '
        resources.ApplyResources(Me.lstGroups, "lstGroups")
        Me.lstGroups.FormattingEnabled = True
        Me.lstGroups.Name = "lstGroups"
        '
        'pnlParticipantDevices
        '
        Me.pnlParticipantDevices.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlParticipantDevices.Controls.Add(Me.lstDevices)
        Me.pnlParticipantDevices.Controls.Add(Me.btnRemoveDevice)
        Me.pnlParticipantDevices.Controls.Add(Me.btnAddDevice)
        resources.ApplyResources(Me.pnlParticipantDevices, "pnlParticipantDevices")
        Me.pnlParticipantDevices.ExpandedHeight = 152.0R
        Me.pnlParticipantDevices.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlParticipantDevices.Name = "pnlParticipantDevices"
        Me.pnlParticipantDevices.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lstDevices
        '
        resources.ApplyResources(Me.lstDevices, "lstDevices")
        Me.lstDevices.FormattingEnabled = True
        Me.lstDevices.Name = "lstDevices"
        '
        'btnRemoveDevice
        '
        resources.ApplyResources(Me.btnRemoveDevice, "btnRemoveDevice")
        Me.btnRemoveDevice.Name = "btnRemoveDevice"
        Me.btnRemoveDevice.UseVisualStyleBackColor = True
        '
        'btnAddDevice
        '
        resources.ApplyResources(Me.btnAddDevice, "btnAddDevice")
        Me.btnAddDevice.Name = "btnAddDevice"
        Me.btnAddDevice.UseVisualStyleBackColor = True
        '
        'pnlPartInfo
        '
        Me.pnlPartInfo.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlPartInfo.Controls.Add(Me.lblUserID)
        Me.pnlPartInfo.Controls.Add(Me.txtUserID)
        Me.pnlPartInfo.Controls.Add(Me.txtLastName)
        Me.pnlPartInfo.Controls.Add(Me.txtFirstName)
        Me.pnlPartInfo.Controls.Add(Me.lblLastName)
        Me.pnlPartInfo.Controls.Add(Me.lblFirstName)
        resources.ApplyResources(Me.pnlPartInfo, "pnlPartInfo")
        Me.pnlPartInfo.ExpandedHeight = 162.0R
        Me.pnlPartInfo.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlPartInfo.Name = "pnlPartInfo"
        Me.pnlPartInfo.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblUserID
        '
        resources.ApplyResources(Me.lblUserID, "lblUserID")
        Me.lblUserID.Name = "lblUserID"
        '
        'txtUserID
        '
        resources.ApplyResources(Me.txtUserID, "txtUserID")
        Me.txtUserID.Name = "txtUserID"
        '
        'txtLastName
        '
        resources.ApplyResources(Me.txtLastName, "txtLastName")
        Me.txtLastName.Name = "txtLastName"
        '
        'txtFirstName
        '
        resources.ApplyResources(Me.txtFirstName, "txtFirstName")
        Me.txtFirstName.Name = "txtFirstName"
        '
        'lblLastName
        '
        resources.ApplyResources(Me.lblLastName, "lblLastName")
        Me.lblLastName.Name = "lblLastName"
        '
        'lblFirstName
        '
        resources.ApplyResources(Me.lblFirstName, "lblFirstName")
        Me.lblFirstName.Name = "lblFirstName"
        '
        'pnlNoDevice
        '
        Me.pnlNoDevice.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlNoDevice.Controls.Add(Me.lblNoDevice)
        resources.ApplyResources(Me.pnlNoDevice, "pnlNoDevice")
        Me.pnlNoDevice.ExpandedHeight = 113.0R
        Me.pnlNoDevice.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlNoDevice.Name = "pnlNoDevice"
        Me.pnlNoDevice.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblNoDevice
        '
        resources.ApplyResources(Me.lblNoDevice, "lblNoDevice")
        Me.lblNoDevice.Name = "lblNoDevice"
        '
        'pnlAssignDevice
        '
        Me.pnlAssignDevice.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlAssignDevice.Controls.Add(Me.lblDeviceID)
        Me.pnlAssignDevice.Controls.Add(Me.btnCreateParticipant)
        Me.pnlAssignDevice.Controls.Add(Me.cboAssignableParticipants)
        Me.pnlAssignDevice.Controls.Add(Me.btnAssignParticipant)
        resources.ApplyResources(Me.pnlAssignDevice, "pnlAssignDevice")
        Me.pnlAssignDevice.ExpandedHeight = 150.0R
        Me.pnlAssignDevice.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlAssignDevice.Name = "pnlAssignDevice"
        Me.pnlAssignDevice.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblDeviceID
        '
        resources.ApplyResources(Me.lblDeviceID, "lblDeviceID")
        Me.lblDeviceID.Name = "lblDeviceID"
        '
        'btnCreateParticipant
        '
        resources.ApplyResources(Me.btnCreateParticipant, "btnCreateParticipant")
        Me.btnCreateParticipant.AntiAlias = False
        Me.btnCreateParticipant.AsHyperlink = False
        Me.btnCreateParticipant.AutoAdjustImageColor = True
        Me.btnCreateParticipant.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCreateParticipant.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCreateParticipant.ButtonAlpha = 255
        Me.btnCreateParticipant.CornerRadius = 7
        Me.btnCreateParticipant.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Green
        Me.btnCreateParticipant.DrawBGColor = False
        Me.btnCreateParticipant.DropDownContextMenuStrip = Nothing
        Me.btnCreateParticipant.Highlight = True
        Me.btnCreateParticipant.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCreateParticipant.Image = Nothing
        Me.btnCreateParticipant.Name = "btnCreateParticipant"
        Me.btnCreateParticipant.Selected = False
        Me.btnCreateParticipant.ShowFocus = True
        Me.btnCreateParticipant.Toggleable = False
        Me.btnCreateParticipant.UseDarkStyle = False
        Me.btnCreateParticipant.UseTPStyle = True
        '
        'cboAssignableParticipants
        '
        resources.ApplyResources(Me.cboAssignableParticipants, "cboAssignableParticipants")
        Me.cboAssignableParticipants.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssignableParticipants.FormattingEnabled = True
        Me.cboAssignableParticipants.Name = "cboAssignableParticipants"
        '
        'btnAssignParticipant
        '
        resources.ApplyResources(Me.btnAssignParticipant, "btnAssignParticipant")
        Me.btnAssignParticipant.AntiAlias = False
        Me.btnAssignParticipant.AsHyperlink = False
        Me.btnAssignParticipant.AutoAdjustImageColor = True
        Me.btnAssignParticipant.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAssignParticipant.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAssignParticipant.ButtonAlpha = 255
        Me.btnAssignParticipant.CornerRadius = 7
        Me.btnAssignParticipant.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Green
        Me.btnAssignParticipant.DrawBGColor = False
        Me.btnAssignParticipant.DropDownContextMenuStrip = Nothing
        Me.btnAssignParticipant.Highlight = True
        Me.btnAssignParticipant.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAssignParticipant.Image = Nothing
        Me.btnAssignParticipant.Name = "btnAssignParticipant"
        Me.btnAssignParticipant.Selected = False
        Me.btnAssignParticipant.ShowFocus = True
        Me.btnAssignParticipant.Toggleable = False
        Me.btnAssignParticipant.UseDarkStyle = False
        Me.btnAssignParticipant.UseTPStyle = True
        '
        'pnlUnremove
        '
        Me.pnlUnremove.Controls.Add(Me.btnDeleteRemoved)
        Me.pnlUnremove.Controls.Add(Me.btnUnremove)
        resources.ApplyResources(Me.pnlUnremove, "pnlUnremove")
        Me.pnlUnremove.Name = "pnlUnremove"
        '
        'btnDeleteRemoved
        '
        resources.ApplyResources(Me.btnDeleteRemoved, "btnDeleteRemoved")
        Me.btnDeleteRemoved.Name = "btnDeleteRemoved"
        Me.btnDeleteRemoved.UseVisualStyleBackColor = True
        '
        'btnUnremove
        '
        resources.ApplyResources(Me.btnUnremove, "btnUnremove")
        Me.btnUnremove.Name = "btnUnremove"
        Me.btnUnremove.UseVisualStyleBackColor = True
        '
        'pnlGradeEntry
        '
        resources.ApplyResources(Me.pnlGradeEntry, "pnlGradeEntry")
        Me.pnlGradeEntry.Controls.Add(Me.pnlSubmittedInfo)
        Me.pnlGradeEntry.Controls.Add(Me.pnlGESessionUnassigned)
        Me.pnlGradeEntry.Controls.Add(Me.pnlGEOverview)
        Me.pnlGradeEntry.Controls.Add(Me.pnlGESession)
        Me.pnlGradeEntry.Controls.Add(Me.pnlGEPartInfo)
        Me.pnlGradeEntry.Name = "pnlGradeEntry"
        '
        'pnlSubmittedInfo
        '
        Me.pnlSubmittedInfo.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlSubmittedInfo.Controls.Add(Me.Label6)
        Me.pnlSubmittedInfo.Controls.Add(Me.Label7)
        Me.pnlSubmittedInfo.Controls.Add(Me.Label8)
        Me.pnlSubmittedInfo.Controls.Add(Me.txtDeviceFirstName)
        Me.pnlSubmittedInfo.Controls.Add(Me.txtDeviceLastName)
        Me.pnlSubmittedInfo.Controls.Add(Me.txtDeviceUserId)
        resources.ApplyResources(Me.pnlSubmittedInfo, "pnlSubmittedInfo")
        Me.pnlSubmittedInfo.ExpandedHeight = 166.0R
        Me.pnlSubmittedInfo.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlSubmittedInfo.Name = "pnlSubmittedInfo"
        Me.pnlSubmittedInfo.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'txtDeviceFirstName
        '
        resources.ApplyResources(Me.txtDeviceFirstName, "txtDeviceFirstName")
        Me.txtDeviceFirstName.Name = "txtDeviceFirstName"
        Me.txtDeviceFirstName.ReadOnly = True
        '
        'txtDeviceLastName
        '
        resources.ApplyResources(Me.txtDeviceLastName, "txtDeviceLastName")
        Me.txtDeviceLastName.Name = "txtDeviceLastName"
        Me.txtDeviceLastName.ReadOnly = True
        '
        'txtDeviceUserId
        '
        resources.ApplyResources(Me.txtDeviceUserId, "txtDeviceUserId")
        Me.txtDeviceUserId.Name = "txtDeviceUserId"
        Me.txtDeviceUserId.ReadOnly = True
        '
        'pnlGESessionUnassigned
        '
        Me.pnlGESessionUnassigned.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlGESessionUnassigned.Controls.Add(Me.cboAssignableParticipants2)
        Me.pnlGESessionUnassigned.Controls.Add(Me.lblUnassignedDevice)
        Me.pnlGESessionUnassigned.Controls.Add(Me.btnAssignEntry)
        resources.ApplyResources(Me.pnlGESessionUnassigned, "pnlGESessionUnassigned")
        Me.pnlGESessionUnassigned.ExpandedHeight = 110.0R
        Me.pnlGESessionUnassigned.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlGESessionUnassigned.Name = "pnlGESessionUnassigned"
        Me.pnlGESessionUnassigned.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cboAssignableParticipants2
        '
        resources.ApplyResources(Me.cboAssignableParticipants2, "cboAssignableParticipants2")
        Me.cboAssignableParticipants2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssignableParticipants2.FormattingEnabled = True
        Me.cboAssignableParticipants2.Name = "cboAssignableParticipants2"
        '
        'lblUnassignedDevice
        '
        resources.ApplyResources(Me.lblUnassignedDevice, "lblUnassignedDevice")
        Me.lblUnassignedDevice.Name = "lblUnassignedDevice"
        '
        'btnAssignEntry
        '
        resources.ApplyResources(Me.btnAssignEntry, "btnAssignEntry")
        Me.btnAssignEntry.AntiAlias = False
        Me.btnAssignEntry.AsHyperlink = False
        Me.btnAssignEntry.AutoAdjustImageColor = True
        Me.btnAssignEntry.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAssignEntry.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAssignEntry.ButtonAlpha = 255
        Me.btnAssignEntry.CornerRadius = 7
        Me.btnAssignEntry.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Green
        Me.btnAssignEntry.DrawBGColor = False
        Me.btnAssignEntry.DropDownContextMenuStrip = Nothing
        Me.btnAssignEntry.Highlight = True
        Me.btnAssignEntry.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAssignEntry.Image = Nothing
        Me.btnAssignEntry.Name = "btnAssignEntry"
        Me.btnAssignEntry.Selected = False
        Me.btnAssignEntry.ShowFocus = True
        Me.btnAssignEntry.Toggleable = False
        Me.btnAssignEntry.UseDarkStyle = False
        Me.btnAssignEntry.UseTPStyle = True
        '
        'pnlGEOverview
        '
        Me.pnlGEOverview.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlGEOverview.Controls.Add(Me.lblPercentageValue)
        Me.pnlGEOverview.Controls.Add(Me.lblGradeQuestionValue)
        Me.pnlGEOverview.Controls.Add(Me.lblGradeQuestion)
        Me.pnlGEOverview.Controls.Add(Me.lblPercentage)
        resources.ApplyResources(Me.pnlGEOverview, "pnlGEOverview")
        Me.pnlGEOverview.ExpandedHeight = 116.0R
        Me.pnlGEOverview.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlGEOverview.Name = "pnlGEOverview"
        Me.pnlGEOverview.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblPercentageValue
        '
        resources.ApplyResources(Me.lblPercentageValue, "lblPercentageValue")
        Me.lblPercentageValue.Name = "lblPercentageValue"
        '
        'lblGradeQuestionValue
        '
        resources.ApplyResources(Me.lblGradeQuestionValue, "lblGradeQuestionValue")
        Me.lblGradeQuestionValue.Name = "lblGradeQuestionValue"
        '
        'lblGradeQuestion
        '
        resources.ApplyResources(Me.lblGradeQuestion, "lblGradeQuestion")
        Me.lblGradeQuestion.Name = "lblGradeQuestion"
        '
        'lblPercentage
        '
        resources.ApplyResources(Me.lblPercentage, "lblPercentage")
        Me.lblPercentage.Name = "lblPercentage"
        '
        'pnlGESession
        '
        Me.pnlGESession.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlGESession.Controls.Add(Me.btnRemoveEntry)
        Me.pnlGESession.Controls.Add(Me.lblSessionDevice)
        resources.ApplyResources(Me.pnlGESession, "pnlGESession")
        Me.pnlGESession.ExpandedHeight = 85.0R
        Me.pnlGESession.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlGESession.Name = "pnlGESession"
        Me.pnlGESession.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'btnRemoveEntry
        '
        resources.ApplyResources(Me.btnRemoveEntry, "btnRemoveEntry")
        Me.btnRemoveEntry.AntiAlias = False
        Me.btnRemoveEntry.AsHyperlink = False
        Me.btnRemoveEntry.AutoAdjustImageColor = True
        Me.btnRemoveEntry.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnRemoveEntry.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnRemoveEntry.ButtonAlpha = 255
        Me.btnRemoveEntry.CornerRadius = 7
        Me.btnRemoveEntry.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Green
        Me.btnRemoveEntry.DrawBGColor = False
        Me.btnRemoveEntry.DropDownContextMenuStrip = Nothing
        Me.btnRemoveEntry.Highlight = True
        Me.btnRemoveEntry.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnRemoveEntry.Image = Nothing
        Me.btnRemoveEntry.Name = "btnRemoveEntry"
        Me.btnRemoveEntry.Selected = False
        Me.btnRemoveEntry.ShowFocus = True
        Me.btnRemoveEntry.Toggleable = False
        Me.btnRemoveEntry.UseDarkStyle = False
        Me.btnRemoveEntry.UseTPStyle = True
        '
        'lblSessionDevice
        '
        resources.ApplyResources(Me.lblSessionDevice, "lblSessionDevice")
        Me.lblSessionDevice.Name = "lblSessionDevice"
        '
        'pnlGEPartInfo
        '
        Me.pnlGEPartInfo.CollapsedImage = Global.DraleZa.My.Resources.Resources.CollapsedArrow
        Me.pnlGEPartInfo.Controls.Add(Me.Label2)
        Me.pnlGEPartInfo.Controls.Add(Me.Label1)
        Me.pnlGEPartInfo.Controls.Add(Me.Label3)
        Me.pnlGEPartInfo.Controls.Add(Me.txtGEFirstName)
        Me.pnlGEPartInfo.Controls.Add(Me.txtGELastName)
        Me.pnlGEPartInfo.Controls.Add(Me.txtGEUserID)
        resources.ApplyResources(Me.pnlGEPartInfo, "pnlGEPartInfo")
        Me.pnlGEPartInfo.ExpandedHeight = 172.0R
        Me.pnlGEPartInfo.ExpandedImage = Global.DraleZa.My.Resources.Resources.ExpandedArrow
        Me.pnlGEPartInfo.Name = "pnlGEPartInfo"
        Me.pnlGEPartInfo.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtGEFirstName
        '
        resources.ApplyResources(Me.txtGEFirstName, "txtGEFirstName")
        Me.txtGEFirstName.Name = "txtGEFirstName"
        Me.txtGEFirstName.ReadOnly = True
        '
        'txtGELastName
        '
        resources.ApplyResources(Me.txtGELastName, "txtGELastName")
        Me.txtGELastName.Name = "txtGELastName"
        Me.txtGELastName.ReadOnly = True
        '
        'txtGEUserID
        '
        resources.ApplyResources(Me.txtGEUserID, "txtGEUserID")
        Me.txtGEUserID.Name = "txtGEUserID"
        Me.txtGEUserID.ReadOnly = True
        '
        'lblNoInformation
        '
        resources.ApplyResources(Me.lblNoInformation, "lblNoInformation")
        Me.lblNoInformation.Name = "lblNoInformation"
        '
        'pnlNoEntry
        '
        Me.pnlNoEntry.Controls.Add(Me.lblNoInformation)
        resources.ApplyResources(Me.pnlNoEntry, "pnlNoEntry")
        Me.pnlNoEntry.Name = "pnlNoEntry"
        '
        'ResultsManagerPane
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlNoEntry)
        Me.Controls.Add(Me.pnlGradeEntry)
        Me.Controls.Add(Me.pnlParticipant)
        Me.Controls.Add(Me.pnlSession)
        Me.Controls.Add(Me.pnlCourse)
        Me.MinimumSize = New System.Drawing.Size(200, 0)
        Me.Name = "ResultsManagerPane"
        Me.pnlCourse.ResumeLayout(False)
        Me.pnlBenchmark.ResumeLayout(False)
        Me.pnlBenchmark.PerformLayout()
        Me.pnlAttendance.ResumeLayout(False)
        Me.pnlAttendance.PerformLayout()
        Me.pnlViewOptions.ResumeLayout(False)
        Me.pnlViewOptions.PerformLayout()
        Me.pnlSession.ResumeLayout(False)
        Me.pnlMakePermanent.ResumeLayout(False)
        Me.pnlManualSessionButtons.ResumeLayout(False)
        Me.pnlSessionAttendance.ResumeLayout(False)
        Me.pnlSessionAttendance.PerformLayout()
        Me.pnlSessionPerformance.ResumeLayout(False)
        Me.pnlSessionPerformance.PerformLayout()
        Me.pnlExclude.ResumeLayout(False)
        Me.pnlExclude.PerformLayout()
        Me.pnlParticipant.ResumeLayout(False)
        Me.pnlRemoveParticipant.ResumeLayout(False)
        Me.pnlPartOverview.ResumeLayout(False)
        Me.pnlPartOverview.PerformLayout()
        Me.pnlGroups.ResumeLayout(False)
        Me.pnlParticipantDevices.ResumeLayout(False)
        Me.pnlPartInfo.ResumeLayout(False)
        Me.pnlPartInfo.PerformLayout()
        Me.pnlNoDevice.ResumeLayout(False)
        Me.pnlAssignDevice.ResumeLayout(False)
        Me.pnlAssignDevice.PerformLayout()
        Me.pnlUnremove.ResumeLayout(False)
        Me.pnlGradeEntry.ResumeLayout(False)
        Me.pnlSubmittedInfo.ResumeLayout(False)
        Me.pnlSubmittedInfo.PerformLayout()
        Me.pnlGESessionUnassigned.ResumeLayout(False)
        Me.pnlGESessionUnassigned.PerformLayout()
        Me.pnlGEOverview.ResumeLayout(False)
        Me.pnlGEOverview.PerformLayout()
        Me.pnlGESession.ResumeLayout(False)
        Me.pnlGESession.PerformLayout()
        Me.pnlGEPartInfo.ResumeLayout(False)
        Me.pnlGEPartInfo.PerformLayout()
        Me.pnlNoEntry.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkBenchmark As System.Windows.Forms.CheckBox
    Friend WithEvents chkAttendancePerSession As System.Windows.Forms.CheckBox
    Friend WithEvents chkAttendance As System.Windows.Forms.CheckBox
    Friend WithEvents chkPerformancePerSession As System.Windows.Forms.CheckBox
    Friend WithEvents chkPerformance As System.Windows.Forms.CheckBox
    Friend WithEvents lblViewOptions As System.Windows.Forms.Label
    Friend WithEvents lblAttendance As System.Windows.Forms.Label
    Friend WithEvents lblThreshold As System.Windows.Forms.Label
    Friend WithEvents txtThreshold As CYVIRO.TTNumericBox
    Friend WithEvents lblBenchmark As System.Windows.Forms.Label
    Friend WithEvents txtBenchmark As CYVIRO.TTNumericBox
    Friend WithEvents pnlViewOptions As CYVIRO.TTExpandingPanel
    Friend WithEvents pnlAttendance As CYVIRO.TTExpandingPanel
    Friend WithEvents pnlBenchmark As CYVIRO.TTExpandingPanel
    Friend WithEvents pnlCourse As System.Windows.Forms.Panel
    Friend WithEvents btnShowAll As System.Windows.Forms.Button
    Friend WithEvents pnlSession As System.Windows.Forms.Panel
    Friend WithEvents pnlSessionAttendance As CYVIRO.TTExpandingPanel
    Friend WithEvents txtSessionThreshold As CYVIRO.TTNumericBox
    Friend WithEvents lblSessionThreshold As System.Windows.Forms.Label
    Friend WithEvents txtSessionAttendance As CYVIRO.TTNumericBox
    Friend WithEvents lblSessionAttendance As System.Windows.Forms.Label
    Friend WithEvents pnlSessionPerformance As CYVIRO.TTExpandingPanel
    Friend WithEvents txtMaxPoints As CYVIRO.TTNumericBox
    Friend WithEvents lblMaxPoints As System.Windows.Forms.Label
    Friend WithEvents chkExcluded As System.Windows.Forms.CheckBox
    Friend WithEvents pnlParticipant As System.Windows.Forms.Panel
    Friend WithEvents pnlPartOverview As CYVIRO.TTExpandingPanel
    Friend WithEvents lblTotalPercentageLabel As System.Windows.Forms.Label
    Friend WithEvents lblPerformancePointsLabel As System.Windows.Forms.Label
    Friend WithEvents lblAttendancePointsLabel As System.Windows.Forms.Label
    Friend WithEvents lblSessionCountLabel As System.Windows.Forms.Label
    Friend WithEvents pnlParticipantDevices As CYVIRO.TTExpandingPanel
    Friend WithEvents pnlPartInfo As CYVIRO.TTExpandingPanel
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lstGroups As System.Windows.Forms.ListBox
    Friend WithEvents pnlGroups As CYVIRO.TTExpandingPanel
    Friend WithEvents btnRemoveDevice As System.Windows.Forms.Button
    Friend WithEvents btnAddDevice As System.Windows.Forms.Button
    Friend WithEvents lstDevices As System.Windows.Forms.ListBox
    Friend WithEvents chkPerformanceIndex As System.Windows.Forms.CheckBox
    Friend WithEvents chkPossible As System.Windows.Forms.CheckBox
    Friend WithEvents btnPerformanceScale As System.Windows.Forms.Button
    Friend WithEvents txtAttendancePoints As CYVIRO.TTNumericBox
    Friend WithEvents pnlAssignDevice As CYVIRO.TTExpandingPanel
    Friend WithEvents btnAssignParticipant As CYVIRO.TTButton
    Friend WithEvents lblDeviceID As System.Windows.Forms.Label
    Friend WithEvents btnCreateParticipant As CYVIRO.TTButton
    Friend WithEvents cboAssignableParticipants As System.Windows.Forms.ComboBox
    Friend WithEvents pnlGradeEntry As System.Windows.Forms.Panel
    Friend WithEvents pnlGEPartInfo As CYVIRO.TTExpandingPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtGEFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtGELastName As System.Windows.Forms.TextBox
    Friend WithEvents txtGEUserID As System.Windows.Forms.TextBox
    Friend WithEvents pnlGEOverview As CYVIRO.TTExpandingPanel
    Friend WithEvents lblPercentage As System.Windows.Forms.Label
    Friend WithEvents lblGradeQuestion As System.Windows.Forms.Label
    Friend WithEvents pnlGESession As CYVIRO.TTExpandingPanel
    Friend WithEvents btnRemoveEntry As CYVIRO.TTButton
    Friend WithEvents lblSessionDevice As System.Windows.Forms.Label
    Friend WithEvents pnlGESessionUnassigned As CYVIRO.TTExpandingPanel
    Friend WithEvents cboAssignableParticipants2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblUnassignedDevice As System.Windows.Forms.Label
    Friend WithEvents btnAssignEntry As CYVIRO.TTButton
    Friend WithEvents lblNoInformation As System.Windows.Forms.Label
    Friend WithEvents pnlNoEntry As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlNoDevice As CYVIRO.TTExpandingPanel
    Friend WithEvents lblNoDevice As System.Windows.Forms.Label
    Friend WithEvents pnlExclude As System.Windows.Forms.Panel
    Friend WithEvents pnlUnremove As System.Windows.Forms.Panel
    Friend WithEvents btnUnremove As System.Windows.Forms.Button
    Friend WithEvents chkAttendancePossible As System.Windows.Forms.CheckBox
    Friend WithEvents chkPerformancePossible As System.Windows.Forms.CheckBox
    Friend WithEvents pnlRemoveParticipant As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveParticipant As System.Windows.Forms.Button
    Friend WithEvents lblSessionAttendanceThreshholdPercent As System.Windows.Forms.Label
    Friend WithEvents lblAttendanceThreshholdPercent As System.Windows.Forms.Label
    Friend WithEvents pnlManualSessionButtons As System.Windows.Forms.Panel
    Friend WithEvents btnEditManual As System.Windows.Forms.Button
    Friend WithEvents btnDeleteManual As System.Windows.Forms.Button
    Friend WithEvents pnlMakePermanent As System.Windows.Forms.Panel
    Friend WithEvents btnMakePermanent As System.Windows.Forms.Button
    Friend WithEvents pnlSubmittedInfo As CYVIRO.TTExpandingPanel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtDeviceFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtDeviceLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtDeviceUserId As System.Windows.Forms.TextBox
    Friend WithEvents btnDeleteRemoved As System.Windows.Forms.Button
    Friend WithEvents lblPercentageValue As System.Windows.Forms.Label
    Friend WithEvents lblGradeQuestionValue As System.Windows.Forms.Label
    Friend WithEvents lblSessionCount As CYVIRO.TTSplitLabel
    Friend WithEvents lblTotalPercentage As System.Windows.Forms.Label
    Friend WithEvents lblTotalPoints As CYVIRO.TTSplitLabel
    Friend WithEvents lblPerformancePoints As CYVIRO.TTSplitLabel
    Friend WithEvents lblAttendancePoints As CYVIRO.TTSplitLabel
    Friend WithEvents lblTotalPointsLabel As System.Windows.Forms.Label
End Class
