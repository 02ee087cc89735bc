<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTConnectionSettings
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTConnectionSettings))
        Me.pnlResponseDevices = New System.Windows.Forms.Panel
        Me.chkInvalidResponseNotifications = New System.Windows.Forms.CheckBox
        Me.chkEnforcePList = New System.Windows.Forms.CheckBox
        Me.chkForceChannelChange = New System.Windows.Forms.CheckBox
        Me.lblPollingConnections = New System.Windows.Forms.Label
        Me.btnTestPolling = New CYVIRO.TTButton
        Me.pnlResponseCardChannels = New CYVIRO.TTDoubleBufferedPanel
        Me.pnlChannels = New CYVIRO.TTDoubleBufferedPanel
        Me.cboChannel1 = New System.Windows.Forms.ComboBox
        Me.cboChannel2 = New System.Windows.Forms.ComboBox
        Me.cboChannel3 = New System.Windows.Forms.ComboBox
        Me.cboChannel4 = New System.Windows.Forms.ComboBox
        Me.cboChannel5 = New System.Windows.Forms.ComboBox
        Me.cboChannel6 = New System.Windows.Forms.ComboBox
        Me.cboChannel7 = New System.Windows.Forms.ComboBox
        Me.cboChannel8 = New System.Windows.Forms.ComboBox
        Me.cboChannel9 = New System.Windows.Forms.ComboBox
        Me.cboChannel10 = New System.Windows.Forms.ComboBox
        Me.pnlReceivers = New CYVIRO.TTDoubleBufferedPanel
        Me.lblCard1 = New System.Windows.Forms.Label
        Me.lblCard2 = New System.Windows.Forms.Label
        Me.lblCard3 = New System.Windows.Forms.Label
        Me.lblCard4 = New System.Windows.Forms.Label
        Me.lblCard5 = New System.Windows.Forms.Label
        Me.lblCard6 = New System.Windows.Forms.Label
        Me.lblCard7 = New System.Windows.Forms.Label
        Me.lblCard8 = New System.Windows.Forms.Label
        Me.lblCard9 = New System.Windows.Forms.Label
        Me.lblCard10 = New System.Windows.Forms.Label
        Me.lblChannels = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkEnableRemotePollSupport = New System.Windows.Forms.CheckBox
        Me.lblRemotePollPort = New System.Windows.Forms.Label
        Me.lblRemotePollIP = New System.Windows.Forms.Label
        Me.txtRemotePollIP = New System.Windows.Forms.TextBox
        Me.lblPresenterWareConnection = New System.Windows.Forms.Label
        Me.txtBonjourName = New System.Windows.Forms.TextBox
        Me.lblBonjourName = New System.Windows.Forms.Label
        Me.lblPresenterWarePort = New System.Windows.Forms.Label
        Me.lblPresenterWareIP = New System.Windows.Forms.Label
        Me.txtPresenterWareIP = New System.Windows.Forms.TextBox
        Me.chkEnablePresenterWareSupport = New System.Windows.Forms.CheckBox
        Me.lblPresenterCardDeviceId = New System.Windows.Forms.Label
        Me.cboPPButton1 = New System.Windows.Forms.ComboBox
        Me.cboPPButton2 = New System.Windows.Forms.ComboBox
        Me.lblDeviceId = New System.Windows.Forms.Label
        Me.cboPPButton3 = New System.Windows.Forms.ComboBox
        Me.lblProgrammableButton1 = New System.Windows.Forms.Label
        Me.lblProgrammableButton3 = New System.Windows.Forms.Label
        Me.lblProgrammableButton2 = New System.Windows.Forms.Label
        Me.chkEnableRemotePollMonitorSupport = New System.Windows.Forms.CheckBox
        Me.lblRemotePollMonitorPort = New System.Windows.Forms.Label
        Me.lblRemotePollMonitorIP = New System.Windows.Forms.Label
        Me.txtRemotePollMonitorIP = New System.Windows.Forms.TextBox
        Me.gbxRemotePoll = New CYVIRO.TTGroupBox
        Me.txtRemotePollPort = New CYVIRO.TTNumericBox
        Me.gbxPresenterWare = New CYVIRO.TTGroupBox
        Me.txtPresenterWarePort = New CYVIRO.TTNumericBox
        Me.btnConfirmPresenterWareConnection = New CYVIRO.TTButton
        Me.gbxPresenterCard = New CYVIRO.TTGroupBox
        Me.btnEditDeviceId = New CYVIRO.TTButton
        Me.gbxResponseDevices = New CYVIRO.TTGroupBox
        Me.pnlAdminLock = New System.Windows.Forms.Panel
        Me.btnAdminLock = New CYVIRO.TTButton
        Me.lblLocked = New System.Windows.Forms.Label
        Me.gbxRemotePollMonitor = New CYVIRO.TTGroupBox
        Me.txtRemotePollMonitorPort = New CYVIRO.TTNumericBox
        Me.pnlResponseDevices.SuspendLayout()
        Me.pnlResponseCardChannels.SuspendLayout()
        Me.pnlChannels.SuspendLayout()
        Me.pnlReceivers.SuspendLayout()
        Me.gbxRemotePoll.SuspendLayout()
        Me.gbxPresenterWare.SuspendLayout()
        Me.gbxPresenterCard.SuspendLayout()
        Me.gbxResponseDevices.SuspendLayout()
        Me.pnlAdminLock.SuspendLayout()
        Me.gbxRemotePollMonitor.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlResponseDevices
        '
        resources.ApplyResources(Me.pnlResponseDevices, "pnlResponseDevices")
        Me.pnlResponseDevices.Controls.Add(Me.chkInvalidResponseNotifications)
        Me.pnlResponseDevices.Controls.Add(Me.chkEnforcePList)
        Me.pnlResponseDevices.Controls.Add(Me.chkForceChannelChange)
        Me.pnlResponseDevices.Controls.Add(Me.lblPollingConnections)
        Me.pnlResponseDevices.Controls.Add(Me.btnTestPolling)
        Me.pnlResponseDevices.Controls.Add(Me.pnlResponseCardChannels)
        Me.pnlResponseDevices.Name = "pnlResponseDevices"
        '
        'chkInvalidResponseNotifications
        '
        resources.ApplyResources(Me.chkInvalidResponseNotifications, "chkInvalidResponseNotifications")
        Me.chkInvalidResponseNotifications.Name = "chkInvalidResponseNotifications"
        Me.ToolTip1.SetToolTip(Me.chkInvalidResponseNotifications, resources.GetString("chkInvalidResponseNotifications.ToolTip"))
        Me.chkInvalidResponseNotifications.UseVisualStyleBackColor = True
        '
        'chkEnforcePList
        '
        resources.ApplyResources(Me.chkEnforcePList, "chkEnforcePList")
        Me.chkEnforcePList.Name = "chkEnforcePList"
        Me.ToolTip1.SetToolTip(Me.chkEnforcePList, resources.GetString("chkEnforcePList.ToolTip"))
        Me.chkEnforcePList.UseVisualStyleBackColor = True
        '
        'chkForceChannelChange
        '
        resources.ApplyResources(Me.chkForceChannelChange, "chkForceChannelChange")
        Me.chkForceChannelChange.Name = "chkForceChannelChange"
        Me.ToolTip1.SetToolTip(Me.chkForceChannelChange, resources.GetString("chkForceChannelChange.ToolTip"))
        Me.chkForceChannelChange.UseVisualStyleBackColor = True
        '
        'lblPollingConnections
        '
        resources.ApplyResources(Me.lblPollingConnections, "lblPollingConnections")
        Me.lblPollingConnections.Name = "lblPollingConnections"
        Me.ToolTip1.SetToolTip(Me.lblPollingConnections, resources.GetString("lblPollingConnections.ToolTip"))
        '
        'btnTestPolling
        '
        resources.ApplyResources(Me.btnTestPolling, "btnTestPolling")
        Me.btnTestPolling.AntiAlias = False
        Me.btnTestPolling.AsHyperlink = False
        Me.btnTestPolling.AutoAdjustImageColor = True
        Me.btnTestPolling.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnTestPolling.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnTestPolling.ButtonAlpha = 255
        Me.btnTestPolling.CornerRadius = 7
        Me.btnTestPolling.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnTestPolling.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnTestPolling.DrawBGColor = False
        Me.btnTestPolling.DropDownContextMenuStrip = Nothing
        Me.btnTestPolling.Highlight = True
        Me.btnTestPolling.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnTestPolling.Image = Nothing
        Me.btnTestPolling.Name = "btnTestPolling"
        Me.btnTestPolling.Selected = False
        Me.btnTestPolling.ShowFocus = True
        Me.btnTestPolling.Toggleable = False
        Me.btnTestPolling.UseDarkStyle = False
        Me.btnTestPolling.UseTPStyle = True
        '
        'pnlResponseCardChannels
        '
        resources.ApplyResources(Me.pnlResponseCardChannels, "pnlResponseCardChannels")
        Me.pnlResponseCardChannels.BackColor = System.Drawing.Color.Transparent
        Me.pnlResponseCardChannels.Controls.Add(Me.pnlChannels)
        Me.pnlResponseCardChannels.Controls.Add(Me.pnlReceivers)
        Me.pnlResponseCardChannels.Controls.Add(Me.lblChannels)
        Me.pnlResponseCardChannels.Name = "pnlResponseCardChannels"
        '
        'pnlChannels
        '
        resources.ApplyResources(Me.pnlChannels, "pnlChannels")
        Me.pnlChannels.Controls.Add(Me.cboChannel1)
        Me.pnlChannels.Controls.Add(Me.cboChannel2)
        Me.pnlChannels.Controls.Add(Me.cboChannel3)
        Me.pnlChannels.Controls.Add(Me.cboChannel4)
        Me.pnlChannels.Controls.Add(Me.cboChannel5)
        Me.pnlChannels.Controls.Add(Me.cboChannel6)
        Me.pnlChannels.Controls.Add(Me.cboChannel7)
        Me.pnlChannels.Controls.Add(Me.cboChannel8)
        Me.pnlChannels.Controls.Add(Me.cboChannel9)
        Me.pnlChannels.Controls.Add(Me.cboChannel10)
        Me.pnlChannels.Name = "pnlChannels"
        '
        'cboChannel1
        '
        Me.cboChannel1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel1.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel1, "cboChannel1")
        Me.cboChannel1.Name = "cboChannel1"
        '
        'cboChannel2
        '
        Me.cboChannel2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel2.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel2, "cboChannel2")
        Me.cboChannel2.Name = "cboChannel2"
        '
        'cboChannel3
        '
        Me.cboChannel3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel3.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel3, "cboChannel3")
        Me.cboChannel3.Name = "cboChannel3"
        '
        'cboChannel4
        '
        Me.cboChannel4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel4.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel4, "cboChannel4")
        Me.cboChannel4.Name = "cboChannel4"
        '
        'cboChannel5
        '
        Me.cboChannel5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel5.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel5, "cboChannel5")
        Me.cboChannel5.Name = "cboChannel5"
        '
        'cboChannel6
        '
        Me.cboChannel6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel6.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel6, "cboChannel6")
        Me.cboChannel6.Name = "cboChannel6"
        '
        'cboChannel7
        '
        Me.cboChannel7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel7.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel7, "cboChannel7")
        Me.cboChannel7.Name = "cboChannel7"
        '
        'cboChannel8
        '
        Me.cboChannel8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel8.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel8, "cboChannel8")
        Me.cboChannel8.Name = "cboChannel8"
        '
        'cboChannel9
        '
        Me.cboChannel9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel9.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel9, "cboChannel9")
        Me.cboChannel9.Name = "cboChannel9"
        '
        'cboChannel10
        '
        Me.cboChannel10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel10.FormattingEnabled = True
        resources.ApplyResources(Me.cboChannel10, "cboChannel10")
        Me.cboChannel10.Name = "cboChannel10"
        '
        'pnlReceivers
        '
        resources.ApplyResources(Me.pnlReceivers, "pnlReceivers")
        Me.pnlReceivers.Controls.Add(Me.lblCard1)
        Me.pnlReceivers.Controls.Add(Me.lblCard2)
        Me.pnlReceivers.Controls.Add(Me.lblCard3)
        Me.pnlReceivers.Controls.Add(Me.lblCard4)
        Me.pnlReceivers.Controls.Add(Me.lblCard5)
        Me.pnlReceivers.Controls.Add(Me.lblCard6)
        Me.pnlReceivers.Controls.Add(Me.lblCard7)
        Me.pnlReceivers.Controls.Add(Me.lblCard8)
        Me.pnlReceivers.Controls.Add(Me.lblCard9)
        Me.pnlReceivers.Controls.Add(Me.lblCard10)
        Me.pnlReceivers.Name = "pnlReceivers"
        '
        'lblCard1
        '
        resources.ApplyResources(Me.lblCard1, "lblCard1")
        Me.lblCard1.Name = "lblCard1"
        '
        'lblCard2
        '
        resources.ApplyResources(Me.lblCard2, "lblCard2")
        Me.lblCard2.Name = "lblCard2"
        '
        'lblCard3
        '
        resources.ApplyResources(Me.lblCard3, "lblCard3")
        Me.lblCard3.Name = "lblCard3"
        '
        'lblCard4
        '
        resources.ApplyResources(Me.lblCard4, "lblCard4")
        Me.lblCard4.Name = "lblCard4"
        '
        'lblCard5
        '
        resources.ApplyResources(Me.lblCard5, "lblCard5")
        Me.lblCard5.Name = "lblCard5"
        '
        'lblCard6
        '
        resources.ApplyResources(Me.lblCard6, "lblCard6")
        Me.lblCard6.Name = "lblCard6"
        '
        'lblCard7
        '
        resources.ApplyResources(Me.lblCard7, "lblCard7")
        Me.lblCard7.Name = "lblCard7"
        '
        'lblCard8
        '
        resources.ApplyResources(Me.lblCard8, "lblCard8")
        Me.lblCard8.Name = "lblCard8"
        '
        'lblCard9
        '
        resources.ApplyResources(Me.lblCard9, "lblCard9")
        Me.lblCard9.Name = "lblCard9"
        '
        'lblCard10
        '
        resources.ApplyResources(Me.lblCard10, "lblCard10")
        Me.lblCard10.Name = "lblCard10"
        '
        'lblChannels
        '
        resources.ApplyResources(Me.lblChannels, "lblChannels")
        Me.lblChannels.Name = "lblChannels"
        Me.ToolTip1.SetToolTip(Me.lblChannels, resources.GetString("lblChannels.ToolTip"))
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 1000
        Me.ToolTip1.ReshowDelay = 1000
        '
        'chkEnableRemotePollSupport
        '
        resources.ApplyResources(Me.chkEnableRemotePollSupport, "chkEnableRemotePollSupport")
        Me.chkEnableRemotePollSupport.Name = "chkEnableRemotePollSupport"
        Me.ToolTip1.SetToolTip(Me.chkEnableRemotePollSupport, resources.GetString("chkEnableRemotePollSupport.ToolTip"))
        Me.chkEnableRemotePollSupport.UseVisualStyleBackColor = True
        '
        'lblRemotePollPort
        '
        resources.ApplyResources(Me.lblRemotePollPort, "lblRemotePollPort")
        Me.lblRemotePollPort.Name = "lblRemotePollPort"
        Me.ToolTip1.SetToolTip(Me.lblRemotePollPort, resources.GetString("lblRemotePollPort.ToolTip"))
        '
        'lblRemotePollIP
        '
        resources.ApplyResources(Me.lblRemotePollIP, "lblRemotePollIP")
        Me.lblRemotePollIP.Name = "lblRemotePollIP"
        Me.ToolTip1.SetToolTip(Me.lblRemotePollIP, resources.GetString("lblRemotePollIP.ToolTip"))
        '
        'txtRemotePollIP
        '
        resources.ApplyResources(Me.txtRemotePollIP, "txtRemotePollIP")
        Me.txtRemotePollIP.Name = "txtRemotePollIP"
        Me.ToolTip1.SetToolTip(Me.txtRemotePollIP, resources.GetString("txtRemotePollIP.ToolTip"))
        '
        'lblPresenterWareConnection
        '
        resources.ApplyResources(Me.lblPresenterWareConnection, "lblPresenterWareConnection")
        Me.lblPresenterWareConnection.Name = "lblPresenterWareConnection"
        Me.ToolTip1.SetToolTip(Me.lblPresenterWareConnection, resources.GetString("lblPresenterWareConnection.ToolTip"))
        '
        'txtBonjourName
        '
        resources.ApplyResources(Me.txtBonjourName, "txtBonjourName")
        Me.txtBonjourName.Name = "txtBonjourName"
        Me.ToolTip1.SetToolTip(Me.txtBonjourName, resources.GetString("txtBonjourName.ToolTip"))
        '
        'lblBonjourName
        '
        resources.ApplyResources(Me.lblBonjourName, "lblBonjourName")
        Me.lblBonjourName.Name = "lblBonjourName"
        Me.ToolTip1.SetToolTip(Me.lblBonjourName, resources.GetString("lblBonjourName.ToolTip"))
        '
        'lblPresenterWarePort
        '
        resources.ApplyResources(Me.lblPresenterWarePort, "lblPresenterWarePort")
        Me.lblPresenterWarePort.Name = "lblPresenterWarePort"
        Me.ToolTip1.SetToolTip(Me.lblPresenterWarePort, resources.GetString("lblPresenterWarePort.ToolTip"))
        '
        'lblPresenterWareIP
        '
        resources.ApplyResources(Me.lblPresenterWareIP, "lblPresenterWareIP")
        Me.lblPresenterWareIP.Name = "lblPresenterWareIP"
        Me.ToolTip1.SetToolTip(Me.lblPresenterWareIP, resources.GetString("lblPresenterWareIP.ToolTip"))
        '
        'txtPresenterWareIP
        '
        resources.ApplyResources(Me.txtPresenterWareIP, "txtPresenterWareIP")
        Me.txtPresenterWareIP.Name = "txtPresenterWareIP"
        Me.ToolTip1.SetToolTip(Me.txtPresenterWareIP, resources.GetString("txtPresenterWareIP.ToolTip"))
        '
        'chkEnablePresenterWareSupport
        '
        resources.ApplyResources(Me.chkEnablePresenterWareSupport, "chkEnablePresenterWareSupport")
        Me.chkEnablePresenterWareSupport.Name = "chkEnablePresenterWareSupport"
        Me.ToolTip1.SetToolTip(Me.chkEnablePresenterWareSupport, resources.GetString("chkEnablePresenterWareSupport.ToolTip"))
        Me.chkEnablePresenterWareSupport.UseVisualStyleBackColor = True
        '
        'lblPresenterCardDeviceId
        '
        resources.ApplyResources(Me.lblPresenterCardDeviceId, "lblPresenterCardDeviceId")
        Me.lblPresenterCardDeviceId.Name = "lblPresenterCardDeviceId"
        Me.ToolTip1.SetToolTip(Me.lblPresenterCardDeviceId, resources.GetString("lblPresenterCardDeviceId.ToolTip"))
        '
        'cboPPButton1
        '
        resources.ApplyResources(Me.cboPPButton1, "cboPPButton1")
        Me.cboPPButton1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPPButton1.DropDownWidth = 330
        Me.cboPPButton1.FormattingEnabled = True
        Me.cboPPButton1.Name = "cboPPButton1"
        Me.ToolTip1.SetToolTip(Me.cboPPButton1, resources.GetString("cboPPButton1.ToolTip"))
        '
        'cboPPButton2
        '
        resources.ApplyResources(Me.cboPPButton2, "cboPPButton2")
        Me.cboPPButton2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPPButton2.DropDownWidth = 330
        Me.cboPPButton2.FormattingEnabled = True
        Me.cboPPButton2.Name = "cboPPButton2"
        Me.ToolTip1.SetToolTip(Me.cboPPButton2, resources.GetString("cboPPButton2.ToolTip"))
        '
        'lblDeviceId
        '
        resources.ApplyResources(Me.lblDeviceId, "lblDeviceId")
        Me.lblDeviceId.Name = "lblDeviceId"
        Me.ToolTip1.SetToolTip(Me.lblDeviceId, resources.GetString("lblDeviceId.ToolTip"))
        '
        'cboPPButton3
        '
        resources.ApplyResources(Me.cboPPButton3, "cboPPButton3")
        Me.cboPPButton3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPPButton3.DropDownWidth = 330
        Me.cboPPButton3.FormattingEnabled = True
        Me.cboPPButton3.Name = "cboPPButton3"
        Me.ToolTip1.SetToolTip(Me.cboPPButton3, resources.GetString("cboPPButton3.ToolTip"))
        '
        'lblProgrammableButton1
        '
        resources.ApplyResources(Me.lblProgrammableButton1, "lblProgrammableButton1")
        Me.lblProgrammableButton1.Name = "lblProgrammableButton1"
        Me.ToolTip1.SetToolTip(Me.lblProgrammableButton1, resources.GetString("lblProgrammableButton1.ToolTip"))
        '
        'lblProgrammableButton3
        '
        resources.ApplyResources(Me.lblProgrammableButton3, "lblProgrammableButton3")
        Me.lblProgrammableButton3.Name = "lblProgrammableButton3"
        Me.ToolTip1.SetToolTip(Me.lblProgrammableButton3, resources.GetString("lblProgrammableButton3.ToolTip"))
        '
        'lblProgrammableButton2
        '
        resources.ApplyResources(Me.lblProgrammableButton2, "lblProgrammableButton2")
        Me.lblProgrammableButton2.Name = "lblProgrammableButton2"
        Me.ToolTip1.SetToolTip(Me.lblProgrammableButton2, resources.GetString("lblProgrammableButton2.ToolTip"))
        '
        'chkEnableRemotePollMonitorSupport
        '
        resources.ApplyResources(Me.chkEnableRemotePollMonitorSupport, "chkEnableRemotePollMonitorSupport")
        Me.chkEnableRemotePollMonitorSupport.Name = "chkEnableRemotePollMonitorSupport"
        Me.ToolTip1.SetToolTip(Me.chkEnableRemotePollMonitorSupport, resources.GetString("chkEnableRemotePollMonitorSupport.ToolTip"))
        Me.chkEnableRemotePollMonitorSupport.UseVisualStyleBackColor = True
        '
        'lblRemotePollMonitorPort
        '
        resources.ApplyResources(Me.lblRemotePollMonitorPort, "lblRemotePollMonitorPort")
        Me.lblRemotePollMonitorPort.Name = "lblRemotePollMonitorPort"
        Me.ToolTip1.SetToolTip(Me.lblRemotePollMonitorPort, resources.GetString("lblRemotePollMonitorPort.ToolTip"))
        '
        'lblRemotePollMonitorIP
        '
        resources.ApplyResources(Me.lblRemotePollMonitorIP, "lblRemotePollMonitorIP")
        Me.lblRemotePollMonitorIP.Name = "lblRemotePollMonitorIP"
        Me.ToolTip1.SetToolTip(Me.lblRemotePollMonitorIP, resources.GetString("lblRemotePollMonitorIP.ToolTip"))
        '
        'txtRemotePollMonitorIP
        '
        resources.ApplyResources(Me.txtRemotePollMonitorIP, "txtRemotePollMonitorIP")
        Me.txtRemotePollMonitorIP.Name = "txtRemotePollMonitorIP"
        Me.ToolTip1.SetToolTip(Me.txtRemotePollMonitorIP, resources.GetString("txtRemotePollMonitorIP.ToolTip"))
        '
        'gbxRemotePoll
        '
        resources.ApplyResources(Me.gbxRemotePoll, "gbxRemotePoll")
        Me.gbxRemotePoll.BackColor = System.Drawing.Color.Transparent
        Me.gbxRemotePoll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxRemotePoll.BorderThickness = 1
        Me.gbxRemotePoll.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxRemotePoll.Controls.Add(Me.chkEnableRemotePollSupport)
        Me.gbxRemotePoll.Controls.Add(Me.txtRemotePollPort)
        Me.gbxRemotePoll.Controls.Add(Me.lblRemotePollPort)
        Me.gbxRemotePoll.Controls.Add(Me.lblRemotePollIP)
        Me.gbxRemotePoll.Controls.Add(Me.txtRemotePollIP)
        Me.gbxRemotePoll.CornerRadius = 12
        Me.gbxRemotePoll.DrawGradientBox = False
        Me.gbxRemotePoll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxRemotePoll.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxRemotePoll.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxRemotePoll.Name = "gbxRemotePoll"
        Me.gbxRemotePoll.TabStop = False
        Me.gbxRemotePoll.TextBackColor = System.Drawing.Color.White
        Me.gbxRemotePoll.TitleInBorder = False
        '
        'txtRemotePollPort
        '
        resources.ApplyResources(Me.txtRemotePollPort, "txtRemotePollPort")
        Me.txtRemotePollPort.BlankAction = CYVIRO.TTNumericBox.RevertType.LastValidValue
        Me.txtRemotePollPort.ForeColor = System.Drawing.Color.Black
        Me.txtRemotePollPort.Maximum = 65535
        Me.txtRemotePollPort.Minimum = 1025
        Me.txtRemotePollPort.Name = "txtRemotePollPort"
        Me.txtRemotePollPort.RemoveLeadingZeroes = True
        Me.txtRemotePollPort.RevertOnBlank = True
        Me.txtRemotePollPort.UsePlaceHolder = True
        Me.txtRemotePollPort.ValidateOnEnter = False
        '
        'gbxPresenterWare
        '
        resources.ApplyResources(Me.gbxPresenterWare, "gbxPresenterWare")
        Me.gbxPresenterWare.BackColor = System.Drawing.Color.Transparent
        Me.gbxPresenterWare.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxPresenterWare.BorderThickness = 1
        Me.gbxPresenterWare.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxPresenterWare.Controls.Add(Me.txtPresenterWarePort)
        Me.gbxPresenterWare.Controls.Add(Me.lblPresenterWareConnection)
        Me.gbxPresenterWare.Controls.Add(Me.btnConfirmPresenterWareConnection)
        Me.gbxPresenterWare.Controls.Add(Me.txtBonjourName)
        Me.gbxPresenterWare.Controls.Add(Me.lblBonjourName)
        Me.gbxPresenterWare.Controls.Add(Me.lblPresenterWarePort)
        Me.gbxPresenterWare.Controls.Add(Me.lblPresenterWareIP)
        Me.gbxPresenterWare.Controls.Add(Me.txtPresenterWareIP)
        Me.gbxPresenterWare.Controls.Add(Me.chkEnablePresenterWareSupport)
        Me.gbxPresenterWare.CornerRadius = 12
        Me.gbxPresenterWare.DrawGradientBox = False
        Me.gbxPresenterWare.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxPresenterWare.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxPresenterWare.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxPresenterWare.Name = "gbxPresenterWare"
        Me.gbxPresenterWare.TabStop = False
        Me.gbxPresenterWare.TextBackColor = System.Drawing.Color.White
        Me.gbxPresenterWare.TitleInBorder = False
        '
        'txtPresenterWarePort
        '
        resources.ApplyResources(Me.txtPresenterWarePort, "txtPresenterWarePort")
        Me.txtPresenterWarePort.BlankAction = CYVIRO.TTNumericBox.RevertType.LastValidValue
        Me.txtPresenterWarePort.ForeColor = System.Drawing.Color.Black
        Me.txtPresenterWarePort.Maximum = 65535
        Me.txtPresenterWarePort.Minimum = 1025
        Me.txtPresenterWarePort.Name = "txtPresenterWarePort"
        Me.txtPresenterWarePort.RemoveLeadingZeroes = True
        Me.txtPresenterWarePort.RevertOnBlank = True
        Me.txtPresenterWarePort.UsePlaceHolder = True
        Me.txtPresenterWarePort.ValidateOnEnter = False
        '
        'btnConfirmPresenterWareConnection
        '
        resources.ApplyResources(Me.btnConfirmPresenterWareConnection, "btnConfirmPresenterWareConnection")
        Me.btnConfirmPresenterWareConnection.AntiAlias = False
        Me.btnConfirmPresenterWareConnection.AsHyperlink = False
        Me.btnConfirmPresenterWareConnection.AutoAdjustImageColor = True
        Me.btnConfirmPresenterWareConnection.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnConfirmPresenterWareConnection.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnConfirmPresenterWareConnection.ButtonAlpha = 255
        Me.btnConfirmPresenterWareConnection.CornerRadius = 7
        Me.btnConfirmPresenterWareConnection.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnConfirmPresenterWareConnection.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnConfirmPresenterWareConnection.DrawBGColor = False
        Me.btnConfirmPresenterWareConnection.DropDownContextMenuStrip = Nothing
        Me.btnConfirmPresenterWareConnection.Highlight = True
        Me.btnConfirmPresenterWareConnection.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnConfirmPresenterWareConnection.Image = Nothing
        Me.btnConfirmPresenterWareConnection.Name = "btnConfirmPresenterWareConnection"
        Me.btnConfirmPresenterWareConnection.Selected = False
        Me.btnConfirmPresenterWareConnection.ShowFocus = True
        Me.btnConfirmPresenterWareConnection.Toggleable = False
        Me.btnConfirmPresenterWareConnection.UseDarkStyle = False
        Me.btnConfirmPresenterWareConnection.UseTPStyle = True
        '
        'gbxPresenterCard
        '
        resources.ApplyResources(Me.gbxPresenterCard, "gbxPresenterCard")
        Me.gbxPresenterCard.BackColor = System.Drawing.Color.Transparent
        Me.gbxPresenterCard.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxPresenterCard.BorderThickness = 1
        Me.gbxPresenterCard.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxPresenterCard.Controls.Add(Me.lblPresenterCardDeviceId)
        Me.gbxPresenterCard.Controls.Add(Me.cboPPButton1)
        Me.gbxPresenterCard.Controls.Add(Me.btnEditDeviceId)
        Me.gbxPresenterCard.Controls.Add(Me.cboPPButton2)
        Me.gbxPresenterCard.Controls.Add(Me.lblDeviceId)
        Me.gbxPresenterCard.Controls.Add(Me.cboPPButton3)
        Me.gbxPresenterCard.Controls.Add(Me.lblProgrammableButton1)
        Me.gbxPresenterCard.Controls.Add(Me.lblProgrammableButton3)
        Me.gbxPresenterCard.Controls.Add(Me.lblProgrammableButton2)
        Me.gbxPresenterCard.CornerRadius = 12
        Me.gbxPresenterCard.DrawGradientBox = False
        Me.gbxPresenterCard.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxPresenterCard.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxPresenterCard.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxPresenterCard.Name = "gbxPresenterCard"
        Me.gbxPresenterCard.TabStop = False
        Me.gbxPresenterCard.TextBackColor = System.Drawing.Color.White
        Me.gbxPresenterCard.TitleInBorder = False
        '
        'btnEditDeviceId
        '
        resources.ApplyResources(Me.btnEditDeviceId, "btnEditDeviceId")
        Me.btnEditDeviceId.AntiAlias = False
        Me.btnEditDeviceId.AsHyperlink = False
        Me.btnEditDeviceId.AutoAdjustImageColor = True
        Me.btnEditDeviceId.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnEditDeviceId.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditDeviceId.ButtonAlpha = 255
        Me.btnEditDeviceId.CornerRadius = 7
        Me.btnEditDeviceId.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnEditDeviceId.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnEditDeviceId.DrawBGColor = False
        Me.btnEditDeviceId.DropDownContextMenuStrip = Nothing
        Me.btnEditDeviceId.Highlight = True
        Me.btnEditDeviceId.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnEditDeviceId.Image = Nothing
        Me.btnEditDeviceId.Name = "btnEditDeviceId"
        Me.btnEditDeviceId.Selected = False
        Me.btnEditDeviceId.ShowFocus = True
        Me.btnEditDeviceId.Toggleable = False
        Me.btnEditDeviceId.UseDarkStyle = False
        Me.btnEditDeviceId.UseTPStyle = True
        '
        'gbxResponseDevices
        '
        resources.ApplyResources(Me.gbxResponseDevices, "gbxResponseDevices")
        Me.gbxResponseDevices.BackColor = System.Drawing.Color.Transparent
        Me.gbxResponseDevices.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxResponseDevices.BorderThickness = 1
        Me.gbxResponseDevices.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxResponseDevices.Controls.Add(Me.pnlAdminLock)
        Me.gbxResponseDevices.Controls.Add(Me.pnlResponseDevices)
        Me.gbxResponseDevices.CornerRadius = 12
        Me.gbxResponseDevices.DrawGradientBox = False
        Me.gbxResponseDevices.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxResponseDevices.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxResponseDevices.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxResponseDevices.Name = "gbxResponseDevices"
        Me.gbxResponseDevices.TabStop = False
        Me.gbxResponseDevices.TextBackColor = System.Drawing.Color.White
        Me.gbxResponseDevices.TitleInBorder = False
        '
        'pnlAdminLock
        '
        Me.pnlAdminLock.Controls.Add(Me.btnAdminLock)
        Me.pnlAdminLock.Controls.Add(Me.lblLocked)
        resources.ApplyResources(Me.pnlAdminLock, "pnlAdminLock")
        Me.pnlAdminLock.Name = "pnlAdminLock"
        '
        'btnAdminLock
        '
        Me.btnAdminLock.AntiAlias = False
        Me.btnAdminLock.AsHyperlink = False
        Me.btnAdminLock.AutoAdjustImageColor = True
        Me.btnAdminLock.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAdminLock.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAdminLock.ButtonAlpha = 255
        resources.ApplyResources(Me.btnAdminLock, "btnAdminLock")
        Me.btnAdminLock.CornerRadius = 7
        Me.btnAdminLock.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnAdminLock.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnAdminLock.DrawBGColor = False
        Me.btnAdminLock.DropDownContextMenuStrip = Nothing
        Me.btnAdminLock.Highlight = True
        Me.btnAdminLock.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnAdminLock.Image = Nothing
        Me.btnAdminLock.Name = "btnAdminLock"
        Me.btnAdminLock.Selected = False
        Me.btnAdminLock.ShowFocus = True
        Me.btnAdminLock.Toggleable = False
        Me.btnAdminLock.UseDarkStyle = False
        Me.btnAdminLock.UseTPStyle = True
        '
        'lblLocked
        '
        resources.ApplyResources(Me.lblLocked, "lblLocked")
        Me.lblLocked.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblLocked.Name = "lblLocked"
        '
        'gbxRemotePollMonitor
        '
        resources.ApplyResources(Me.gbxRemotePollMonitor, "gbxRemotePollMonitor")
        Me.gbxRemotePollMonitor.BackColor = System.Drawing.Color.Transparent
        Me.gbxRemotePollMonitor.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxRemotePollMonitor.BorderThickness = 1
        Me.gbxRemotePollMonitor.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbxRemotePollMonitor.Controls.Add(Me.chkEnableRemotePollMonitorSupport)
        Me.gbxRemotePollMonitor.Controls.Add(Me.txtRemotePollMonitorPort)
        Me.gbxRemotePollMonitor.Controls.Add(Me.lblRemotePollMonitorPort)
        Me.gbxRemotePollMonitor.Controls.Add(Me.lblRemotePollMonitorIP)
        Me.gbxRemotePollMonitor.Controls.Add(Me.txtRemotePollMonitorIP)
        Me.gbxRemotePollMonitor.CornerRadius = 12
        Me.gbxRemotePollMonitor.DrawGradientBox = False
        Me.gbxRemotePollMonitor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxRemotePollMonitor.GradientColor1 = System.Drawing.Color.Empty
        Me.gbxRemotePollMonitor.GradientColor2 = System.Drawing.Color.Empty
        Me.gbxRemotePollMonitor.Name = "gbxRemotePollMonitor"
        Me.gbxRemotePollMonitor.TabStop = False
        Me.gbxRemotePollMonitor.TextBackColor = System.Drawing.Color.White
        Me.gbxRemotePollMonitor.TitleInBorder = False
        '
        'txtRemotePollMonitorPort
        '
        resources.ApplyResources(Me.txtRemotePollMonitorPort, "txtRemotePollMonitorPort")
        Me.txtRemotePollMonitorPort.BlankAction = CYVIRO.TTNumericBox.RevertType.LastValidValue
        Me.txtRemotePollMonitorPort.ForeColor = System.Drawing.Color.Black
        Me.txtRemotePollMonitorPort.Maximum = 65535
        Me.txtRemotePollMonitorPort.Minimum = 1025
        Me.txtRemotePollMonitorPort.Name = "txtRemotePollMonitorPort"
        Me.txtRemotePollMonitorPort.RemoveLeadingZeroes = True
        Me.txtRemotePollMonitorPort.RevertOnBlank = True
        Me.txtRemotePollMonitorPort.UsePlaceHolder = True
        Me.txtRemotePollMonitorPort.ValidateOnEnter = False
        '
        'TTConnectionSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.gbxRemotePollMonitor)
        Me.Controls.Add(Me.gbxRemotePoll)
        Me.Controls.Add(Me.gbxPresenterWare)
        Me.Controls.Add(Me.gbxPresenterCard)
        Me.Controls.Add(Me.gbxResponseDevices)
        Me.Name = "TTConnectionSettings"
        Me.pnlResponseDevices.ResumeLayout(False)
        Me.pnlResponseDevices.PerformLayout()
        Me.pnlResponseCardChannels.ResumeLayout(False)
        Me.pnlResponseCardChannels.PerformLayout()
        Me.pnlChannels.ResumeLayout(False)
        Me.pnlReceivers.ResumeLayout(False)
        Me.pnlReceivers.PerformLayout()
        Me.gbxRemotePoll.ResumeLayout(False)
        Me.gbxRemotePoll.PerformLayout()
        Me.gbxPresenterWare.ResumeLayout(False)
        Me.gbxPresenterWare.PerformLayout()
        Me.gbxPresenterCard.ResumeLayout(False)
        Me.gbxPresenterCard.PerformLayout()
        Me.gbxResponseDevices.ResumeLayout(False)
        Me.pnlAdminLock.ResumeLayout(False)
        Me.pnlAdminLock.PerformLayout()
        Me.gbxRemotePollMonitor.ResumeLayout(False)
        Me.gbxRemotePollMonitor.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkForceChannelChange As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnforcePList As System.Windows.Forms.CheckBox
    Friend WithEvents chkInvalidResponseNotifications As System.Windows.Forms.CheckBox
    Friend WithEvents lblChannels As System.Windows.Forms.Label
    Friend WithEvents cboChannel7 As System.Windows.Forms.ComboBox
    Friend WithEvents cboPPButton1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboPPButton2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboPPButton3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblProgrammableButton1 As System.Windows.Forms.Label
    Friend WithEvents lblProgrammableButton2 As System.Windows.Forms.Label
    Friend WithEvents lblProgrammableButton3 As System.Windows.Forms.Label
    Friend WithEvents cboChannel5 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCard7 As System.Windows.Forms.Label
    Friend WithEvents lblCard1 As System.Windows.Forms.Label
    Friend WithEvents lblCard8 As System.Windows.Forms.Label
    Friend WithEvents cboChannel10 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCard5 As System.Windows.Forms.Label
    Friend WithEvents cboChannel4 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCard2 As System.Windows.Forms.Label
    Friend WithEvents cboChannel3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCard3 As System.Windows.Forms.Label
    Friend WithEvents cboChannel6 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCard9 As System.Windows.Forms.Label
    Friend WithEvents cboChannel1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCard10 As System.Windows.Forms.Label
    Friend WithEvents cboChannel9 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCard6 As System.Windows.Forms.Label
    Friend WithEvents cboChannel8 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCard4 As System.Windows.Forms.Label
    Friend WithEvents cboChannel2 As System.Windows.Forms.ComboBox
    Friend WithEvents pnlResponseCardChannels As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents lblPresenterCardDeviceId As System.Windows.Forms.Label
    Friend WithEvents lblDeviceId As System.Windows.Forms.Label
    Friend WithEvents btnEditDeviceId As CYVIRO.TTButton
    Friend WithEvents pnlChannels As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents pnlReceivers As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents gbxResponseDevices As CYVIRO.TTGroupBox
    Friend WithEvents gbxPresenterCard As CYVIRO.TTGroupBox
    Friend WithEvents btnTestPolling As CYVIRO.TTButton
    Friend WithEvents lblPollingConnections As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gbxPresenterWare As CYVIRO.TTGroupBox
    Friend WithEvents chkEnablePresenterWareSupport As System.Windows.Forms.CheckBox
    Friend WithEvents txtPresenterWareIP As System.Windows.Forms.TextBox
    Friend WithEvents lblPresenterWareIP As System.Windows.Forms.Label
    Friend WithEvents lblPresenterWarePort As System.Windows.Forms.Label
    Friend WithEvents txtBonjourName As System.Windows.Forms.TextBox
    Friend WithEvents lblBonjourName As System.Windows.Forms.Label
    Friend WithEvents lblPresenterWareConnection As System.Windows.Forms.Label
    Friend WithEvents btnConfirmPresenterWareConnection As CYVIRO.TTButton
    Friend WithEvents txtPresenterWarePort As CYVIRO.TTNumericBox
    Friend WithEvents gbxRemotePoll As CYVIRO.TTGroupBox
    Friend WithEvents chkEnableRemotePollSupport As System.Windows.Forms.CheckBox
    Friend WithEvents txtRemotePollPort As CYVIRO.TTNumericBox
    Friend WithEvents lblRemotePollPort As System.Windows.Forms.Label
    Friend WithEvents lblRemotePollIP As System.Windows.Forms.Label
    Friend WithEvents txtRemotePollIP As System.Windows.Forms.TextBox
    Friend WithEvents gbxRemotePollMonitor As CYVIRO.TTGroupBox
    Friend WithEvents chkEnableRemotePollMonitorSupport As System.Windows.Forms.CheckBox
    Friend WithEvents txtRemotePollMonitorPort As CYVIRO.TTNumericBox
    Friend WithEvents lblRemotePollMonitorPort As System.Windows.Forms.Label
    Friend WithEvents lblRemotePollMonitorIP As System.Windows.Forms.Label
    Friend WithEvents txtRemotePollMonitorIP As System.Windows.Forms.TextBox
    Friend WithEvents pnlAdminLock As System.Windows.Forms.Panel
    Friend WithEvents lblLocked As System.Windows.Forms.Label
    Friend WithEvents btnAdminLock As CYVIRO.TTButton
    Friend WithEvents pnlResponseDevices As System.Windows.Forms.Panel
End Class
