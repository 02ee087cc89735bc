<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResponseWareLogin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResponseWareLogin))
        Me.pnlStartSession = New System.Windows.Forms.Panel()
        Me.grpSession = New CYVIRO.TTGroupBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblSelectSession = New System.Windows.Forms.Label()
        Me.cboSessionIDs = New System.Windows.Forms.ComboBox()
        Me.btnReserve = New TurningControls.StandardButton()
        Me.btnRemove = New TurningControls.StandardButton()
        Me.btnClose = New TurningControls.StandardButton()
        Me.btnStart = New TurningControls.StandardButton()
        Me.btnOptions = New TurningControls.StandardButton()
        Me.pnlStatus = New System.Windows.Forms.Panel()
        Me.btnCloseStatus = New TurningControls.StandardButton()
        Me.btnEndSession = New TurningControls.StandardButton()
        Me.grpStatus = New CYVIRO.TTGroupBox()
        Me.lblSignalValue = New System.Windows.Forms.Label()
        Me.lblSignal = New System.Windows.Forms.Label()
        Me.lblConnectionsValue = New System.Windows.Forms.Label()
        Me.lblConnections = New System.Windows.Forms.Label()
        Me.lblDurationValue = New System.Windows.Forms.Label()
        Me.lblDuration = New System.Windows.Forms.Label()
        Me.lblUserIdValue = New System.Windows.Forms.Label()
        Me.lblUserId = New System.Windows.Forms.Label()
        Me.lblActiveSessionIDValue = New System.Windows.Forms.Label()
        Me.lblActiveSessionId = New System.Windows.Forms.Label()
        Me.tmrSessionDuration = New System.Windows.Forms.Timer(Me.components)
        Me.pnlConnecting = New System.Windows.Forms.Panel()
        Me.lblConnecting = New System.Windows.Forms.Label()
        Me.pnlStatus2 = New System.Windows.Forms.Panel()
        Me.cboResponder = New System.Windows.Forms.ComboBox()
        Me.btnSendToAll = New System.Windows.Forms.Button()
        Me.btnSendToResponder = New System.Windows.Forms.Button()
        Me.txtAlert = New System.Windows.Forms.TextBox()
        Me.chkAlwaysReconnectOnAddressChange = New System.Windows.Forms.CheckBox()
        Me.chkPreferOriginalWebsockets = New System.Windows.Forms.CheckBox()
        Me.nudReconnectFactor = New System.Windows.Forms.NumericUpDown()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCriticalCount = New System.Windows.Forms.Label()
        Me.lblAtmosphere = New System.Windows.Forms.Label()
        Me.txtOldMessages = New System.Windows.Forms.TextBox()
        Me.lblMessages = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblBundleCounts = New System.Windows.Forms.Label()
        Me.pnlStartSession.SuspendLayout()
        Me.grpSession.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.pnlStatus.SuspendLayout()
        Me.grpStatus.SuspendLayout()
        Me.pnlConnecting.SuspendLayout()
        Me.pnlStatus2.SuspendLayout()
        CType(Me.nudReconnectFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlStartSession
        '
        Me.pnlStartSession.Controls.Add(Me.grpSession)
        Me.pnlStartSession.Controls.Add(Me.btnClose)
        Me.pnlStartSession.Controls.Add(Me.btnStart)
        Me.pnlStartSession.Controls.Add(Me.btnOptions)
        resources.ApplyResources(Me.pnlStartSession, "pnlStartSession")
        Me.pnlStartSession.Name = "pnlStartSession"
        '
        'grpSession
        '
        resources.ApplyResources(Me.grpSession, "grpSession")
        Me.grpSession.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpSession.BorderThickness = 1
        Me.grpSession.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.grpSession.Controls.Add(Me.FlowLayoutPanel1)
        Me.grpSession.Controls.Add(Me.btnReserve)
        Me.grpSession.Controls.Add(Me.btnRemove)
        Me.grpSession.CornerRadius = 12
        Me.grpSession.DrawGradientBox = False
        Me.grpSession.GradientColor1 = System.Drawing.Color.Empty
        Me.grpSession.GradientColor2 = System.Drawing.Color.Empty
        Me.grpSession.Name = "grpSession"
        Me.grpSession.TabStop = False
        Me.grpSession.TextBackColor = System.Drawing.Color.White
        Me.grpSession.TitleInBorder = False
        '
        'FlowLayoutPanel1
        '
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.FlowLayoutPanel1.Controls.Add(Me.lblSelectSession)
        Me.FlowLayoutPanel1.Controls.Add(Me.cboSessionIDs)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'lblSelectSession
        '
        resources.ApplyResources(Me.lblSelectSession, "lblSelectSession")
        Me.lblSelectSession.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectSession.Name = "lblSelectSession"
        '
        'cboSessionIDs
        '
        resources.ApplyResources(Me.cboSessionIDs, "cboSessionIDs")
        Me.cboSessionIDs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSessionIDs.FormattingEnabled = True
        Me.cboSessionIDs.Name = "cboSessionIDs"
        '
        'btnReserve
        '
        resources.ApplyResources(Me.btnReserve, "btnReserve")
        Me.btnReserve.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryButton
        Me.btnReserve.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnReserve.Icon = TurningControls.TurningIcon.TurningIconEnum.NoIcon
        Me.btnReserve.Name = "btnReserve"
        Me.btnReserve.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        resources.ApplyResources(Me.btnRemove, "btnRemove")
        Me.btnRemove.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryButton
        Me.btnRemove.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnRemove.Icon = TurningControls.TurningIcon.TurningIconEnum.NoIcon
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryButton
        Me.btnClose.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnClose.Icon = TurningControls.TurningIcon.TurningIconEnum.NoIcon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        resources.ApplyResources(Me.btnStart, "btnStart")
        Me.btnStart.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryButton
        Me.btnStart.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnStart.Icon = TurningControls.TurningIcon.TurningIconEnum.NoIcon
        Me.btnStart.Name = "btnStart"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnOptions
        '
        Me.btnOptions.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryButton
        resources.ApplyResources(Me.btnOptions, "btnOptions")
        Me.btnOptions.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnOptions.Icon = TurningControls.TurningIcon.TurningIconEnum.NoIcon
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'pnlStatus
        '
        Me.pnlStatus.Controls.Add(Me.btnCloseStatus)
        Me.pnlStatus.Controls.Add(Me.btnEndSession)
        Me.pnlStatus.Controls.Add(Me.grpStatus)
        resources.ApplyResources(Me.pnlStatus, "pnlStatus")
        Me.pnlStatus.Name = "pnlStatus"
        '
        'btnCloseStatus
        '
        resources.ApplyResources(Me.btnCloseStatus, "btnCloseStatus")
        Me.btnCloseStatus.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryButton
        Me.btnCloseStatus.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnCloseStatus.Icon = TurningControls.TurningIcon.TurningIconEnum.NoIcon
        Me.btnCloseStatus.Name = "btnCloseStatus"
        Me.btnCloseStatus.UseVisualStyleBackColor = True
        '
        'btnEndSession
        '
        resources.ApplyResources(Me.btnEndSession, "btnEndSession")
        Me.btnEndSession.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryButton
        Me.btnEndSession.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnEndSession.Icon = TurningControls.TurningIcon.TurningIconEnum.NoIcon
        Me.btnEndSession.Name = "btnEndSession"
        Me.btnEndSession.UseVisualStyleBackColor = True
        '
        'grpStatus
        '
        resources.ApplyResources(Me.grpStatus, "grpStatus")
        Me.grpStatus.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpStatus.BorderThickness = 1
        Me.grpStatus.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.grpStatus.Controls.Add(Me.lblSignalValue)
        Me.grpStatus.Controls.Add(Me.lblSignal)
        Me.grpStatus.Controls.Add(Me.lblConnectionsValue)
        Me.grpStatus.Controls.Add(Me.lblConnections)
        Me.grpStatus.Controls.Add(Me.lblDurationValue)
        Me.grpStatus.Controls.Add(Me.lblDuration)
        Me.grpStatus.Controls.Add(Me.lblUserIdValue)
        Me.grpStatus.Controls.Add(Me.lblUserId)
        Me.grpStatus.Controls.Add(Me.lblActiveSessionIDValue)
        Me.grpStatus.Controls.Add(Me.lblActiveSessionId)
        Me.grpStatus.CornerRadius = 12
        Me.grpStatus.DrawGradientBox = False
        Me.grpStatus.GradientColor1 = System.Drawing.Color.Empty
        Me.grpStatus.GradientColor2 = System.Drawing.Color.Empty
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.TabStop = False
        Me.grpStatus.TextBackColor = System.Drawing.Color.White
        Me.grpStatus.TitleInBorder = False
        '
        'lblSignalValue
        '
        Me.lblSignalValue.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblSignalValue, "lblSignalValue")
        Me.lblSignalValue.Name = "lblSignalValue"
        '
        'lblSignal
        '
        Me.lblSignal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblSignal, "lblSignal")
        Me.lblSignal.Name = "lblSignal"
        '
        'lblConnectionsValue
        '
        Me.lblConnectionsValue.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblConnectionsValue, "lblConnectionsValue")
        Me.lblConnectionsValue.Name = "lblConnectionsValue"
        '
        'lblConnections
        '
        Me.lblConnections.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblConnections, "lblConnections")
        Me.lblConnections.Name = "lblConnections"
        '
        'lblDurationValue
        '
        Me.lblDurationValue.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDurationValue, "lblDurationValue")
        Me.lblDurationValue.Name = "lblDurationValue"
        '
        'lblDuration
        '
        Me.lblDuration.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDuration, "lblDuration")
        Me.lblDuration.Name = "lblDuration"
        '
        'lblUserIdValue
        '
        Me.lblUserIdValue.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblUserIdValue, "lblUserIdValue")
        Me.lblUserIdValue.Name = "lblUserIdValue"
        '
        'lblUserId
        '
        Me.lblUserId.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblUserId, "lblUserId")
        Me.lblUserId.Name = "lblUserId"
        '
        'lblActiveSessionIDValue
        '
        Me.lblActiveSessionIDValue.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblActiveSessionIDValue, "lblActiveSessionIDValue")
        Me.lblActiveSessionIDValue.Name = "lblActiveSessionIDValue"
        '
        'lblActiveSessionId
        '
        Me.lblActiveSessionId.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblActiveSessionId, "lblActiveSessionId")
        Me.lblActiveSessionId.Name = "lblActiveSessionId"
        '
        'tmrSessionDuration
        '
        Me.tmrSessionDuration.Interval = 1000
        '
        'pnlConnecting
        '
        Me.pnlConnecting.Controls.Add(Me.lblConnecting)
        resources.ApplyResources(Me.pnlConnecting, "pnlConnecting")
        Me.pnlConnecting.Name = "pnlConnecting"
        '
        'lblConnecting
        '
        resources.ApplyResources(Me.lblConnecting, "lblConnecting")
        Me.lblConnecting.Name = "lblConnecting"
        '
        'pnlStatus2
        '
        Me.pnlStatus2.Controls.Add(Me.lblBundleCounts)
        Me.pnlStatus2.Controls.Add(Me.cboResponder)
        Me.pnlStatus2.Controls.Add(Me.btnSendToAll)
        Me.pnlStatus2.Controls.Add(Me.btnSendToResponder)
        Me.pnlStatus2.Controls.Add(Me.txtAlert)
        Me.pnlStatus2.Controls.Add(Me.chkAlwaysReconnectOnAddressChange)
        Me.pnlStatus2.Controls.Add(Me.chkPreferOriginalWebsockets)
        Me.pnlStatus2.Controls.Add(Me.nudReconnectFactor)
        Me.pnlStatus2.Controls.Add(Me.Button1)
        Me.pnlStatus2.Controls.Add(Me.Label2)
        Me.pnlStatus2.Controls.Add(Me.Label1)
        Me.pnlStatus2.Controls.Add(Me.lblCriticalCount)
        Me.pnlStatus2.Controls.Add(Me.lblAtmosphere)
        Me.pnlStatus2.Controls.Add(Me.txtOldMessages)
        Me.pnlStatus2.Controls.Add(Me.lblMessages)
        Me.pnlStatus2.Controls.Add(Me.lblStatus)
        resources.ApplyResources(Me.pnlStatus2, "pnlStatus2")
        Me.pnlStatus2.Name = "pnlStatus2"
        '
        'cboResponder
        '
        Me.cboResponder.FormattingEnabled = True
        resources.ApplyResources(Me.cboResponder, "cboResponder")
        Me.cboResponder.Name = "cboResponder"
        '
        'btnSendToAll
        '
        resources.ApplyResources(Me.btnSendToAll, "btnSendToAll")
        Me.btnSendToAll.Name = "btnSendToAll"
        Me.btnSendToAll.UseVisualStyleBackColor = True
        '
        'btnSendToResponder
        '
        resources.ApplyResources(Me.btnSendToResponder, "btnSendToResponder")
        Me.btnSendToResponder.Name = "btnSendToResponder"
        Me.btnSendToResponder.UseVisualStyleBackColor = True
        '
        'txtAlert
        '
        resources.ApplyResources(Me.txtAlert, "txtAlert")
        Me.txtAlert.Name = "txtAlert"
        '
        'chkAlwaysReconnectOnAddressChange
        '
        resources.ApplyResources(Me.chkAlwaysReconnectOnAddressChange, "chkAlwaysReconnectOnAddressChange")
        Me.chkAlwaysReconnectOnAddressChange.Name = "chkAlwaysReconnectOnAddressChange"
        Me.chkAlwaysReconnectOnAddressChange.UseVisualStyleBackColor = True
        '
        'chkPreferOriginalWebsockets
        '
        resources.ApplyResources(Me.chkPreferOriginalWebsockets, "chkPreferOriginalWebsockets")
        Me.chkPreferOriginalWebsockets.Name = "chkPreferOriginalWebsockets"
        Me.chkPreferOriginalWebsockets.UseVisualStyleBackColor = True
        '
        'nudReconnectFactor
        '
        Me.nudReconnectFactor.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.nudReconnectFactor, "nudReconnectFactor")
        Me.nudReconnectFactor.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudReconnectFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudReconnectFactor.Name = "nudReconnectFactor"
        Me.nudReconnectFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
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
        'lblCriticalCount
        '
        resources.ApplyResources(Me.lblCriticalCount, "lblCriticalCount")
        Me.lblCriticalCount.Name = "lblCriticalCount"
        '
        'lblAtmosphere
        '
        resources.ApplyResources(Me.lblAtmosphere, "lblAtmosphere")
        Me.lblAtmosphere.Name = "lblAtmosphere"
        '
        'txtOldMessages
        '
        resources.ApplyResources(Me.txtOldMessages, "txtOldMessages")
        Me.txtOldMessages.BackColor = System.Drawing.Color.LightGray
        Me.txtOldMessages.Name = "txtOldMessages"
        Me.txtOldMessages.ReadOnly = True
        '
        'lblMessages
        '
        resources.ApplyResources(Me.lblMessages, "lblMessages")
        Me.lblMessages.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblMessages.Name = "lblMessages"
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'lblBundleCounts
        '
        resources.ApplyResources(Me.lblBundleCounts, "lblBundleCounts")
        Me.lblBundleCounts.Name = "lblBundleCounts"
        '
        'frmResponseWareLogin
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.pnlStatus2)
        Me.Controls.Add(Me.pnlConnecting)
        Me.Controls.Add(Me.pnlStatus)
        Me.Controls.Add(Me.pnlStartSession)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmResponseWareLogin"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.pnlStartSession.ResumeLayout(False)
        Me.grpSession.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.pnlStatus.ResumeLayout(False)
        Me.grpStatus.ResumeLayout(False)
        Me.pnlConnecting.ResumeLayout(False)
        Me.pnlStatus2.ResumeLayout(False)
        Me.pnlStatus2.PerformLayout()
        CType(Me.nudReconnectFactor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlStartSession As System.Windows.Forms.Panel
    Friend WithEvents btnClose As TurningControls.StandardButton
    Friend WithEvents btnStart As TurningControls.StandardButton
    Friend WithEvents btnOptions As TurningControls.StandardButton
    Friend WithEvents btnRemove As TurningControls.StandardButton
    Friend WithEvents btnReserve As TurningControls.StandardButton
    Friend WithEvents cboSessionIDs As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelectSession As System.Windows.Forms.Label
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents lblActiveSessionId As System.Windows.Forms.Label
    Friend WithEvents btnEndSession As TurningControls.StandardButton
    Friend WithEvents grpSession As CYVIRO.TTGroupBox
    Friend WithEvents grpStatus As CYVIRO.TTGroupBox
    Friend WithEvents lblActiveSessionIDValue As System.Windows.Forms.Label
    Friend WithEvents lblUserId As System.Windows.Forms.Label
    Friend WithEvents btnCloseStatus As TurningControls.StandardButton
    Friend WithEvents lblSignalValue As System.Windows.Forms.Label
    Friend WithEvents lblSignal As System.Windows.Forms.Label
    Friend WithEvents lblConnectionsValue As System.Windows.Forms.Label
    Friend WithEvents lblConnections As System.Windows.Forms.Label
    Friend WithEvents lblDurationValue As System.Windows.Forms.Label
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents lblUserIdValue As System.Windows.Forms.Label
    Friend WithEvents tmrSessionDuration As System.Windows.Forms.Timer
    Friend WithEvents pnlConnecting As System.Windows.Forms.Panel
    Friend WithEvents lblConnecting As System.Windows.Forms.Label
    Friend WithEvents pnlStatus2 As System.Windows.Forms.Panel
    Friend WithEvents txtOldMessages As System.Windows.Forms.TextBox
    Friend WithEvents lblMessages As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblAtmosphere As System.Windows.Forms.Label
    Friend WithEvents lblCriticalCount As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents nudReconnectFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAlwaysReconnectOnAddressChange As System.Windows.Forms.CheckBox
    Friend WithEvents chkPreferOriginalWebsockets As System.Windows.Forms.CheckBox
    Friend WithEvents cboResponder As System.Windows.Forms.ComboBox
    Friend WithEvents btnSendToAll As System.Windows.Forms.Button
    Friend WithEvents btnSendToResponder As System.Windows.Forms.Button
    Friend WithEvents txtAlert As System.Windows.Forms.TextBox
    Friend WithEvents lblBundleCounts As System.Windows.Forms.Label
End Class
