<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResponseWareWeb
    Inherits CYVIRO.TTForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResponseWareWeb))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlLogin = New System.Windows.Forms.Panel()
        Me.gbReservedSessionID = New CYVIRO.TTGroupBox()
        Me.txtEventCode = New System.Windows.Forms.TextBox()
        Me.lblOptional = New System.Windows.Forms.Label()
        Me.lblEventCode = New System.Windows.Forms.Label()
        Me.lblEventWhat = New System.Windows.Forms.Label()
        Me.grpLogin = New CYVIRO.TTGroupBox()
        Me.chkProxy = New System.Windows.Forms.CheckBox()
        Me.btnProxy = New System.Windows.Forms.Button()
        Me.chkRememberMe = New System.Windows.Forms.CheckBox()
        Me.lblURLData = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.btnChangeURL = New System.Windows.Forms.Button()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.grpOptions = New CYVIRO.TTGroupBox()
        Me.chkSkipUserinfo = New System.Windows.Forms.CheckBox()
        Me.lblRequireLoginDescr = New System.Windows.Forms.Label()
        Me.lblAllowGuestsDescr = New System.Windows.Forms.Label()
        Me.optAllowGuests = New System.Windows.Forms.RadioButton()
        Me.optForceLogin = New System.Windows.Forms.RadioButton()
        Me.lblError = New System.Windows.Forms.Label()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.pnlWelcome = New System.Windows.Forms.Panel()
        Me.btnLogout = New System.Windows.Forms.Button()
        Me.lblSessionID = New System.Windows.Forms.Label()
        Me.lblSessionIDData = New System.Windows.Forms.Label()
        Me.btnGenerateID = New System.Windows.Forms.Button()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.gbSessionData = New CYVIRO.TTGroupBox()
        Me.lblBasicMode = New System.Windows.Forms.Label()
        Me.lblBasic = New System.Windows.Forms.Label()
        Me.lblErrorRate = New System.Windows.Forms.Label()
        Me.lblAvgRespTime = New System.Windows.Forms.Label()
        Me.lblErrorRateData = New System.Windows.Forms.Label()
        Me.lblCurConnectData = New System.Windows.Forms.Label()
        Me.lblCurConnect = New System.Windows.Forms.Label()
        Me.lblAvgRespTimeData = New System.Windows.Forms.Label()
        Me.ssRWSite = New ucSignalStrength()
        Me.tmrUpdateSignalStrength = New System.Windows.Forms.Timer(Me.components)
        Me.toolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlLogin.SuspendLayout()
        Me.gbReservedSessionID.SuspendLayout()
        Me.grpLogin.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.pnlWelcome.SuspendLayout()
        Me.gbSessionData.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'pnlLogin
        '
        resources.ApplyResources(Me.pnlLogin, "pnlLogin")
        Me.pnlLogin.BackColor = System.Drawing.Color.Transparent
        Me.pnlLogin.Controls.Add(Me.gbReservedSessionID)
        Me.pnlLogin.Controls.Add(Me.grpLogin)
        Me.pnlLogin.Controls.Add(Me.grpOptions)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.TabStop = True
        '
        'gbReservedSessionID
        '
        resources.ApplyResources(Me.gbReservedSessionID, "gbReservedSessionID")
        Me.gbReservedSessionID.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbReservedSessionID.BorderThickness = 1
        Me.gbReservedSessionID.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbReservedSessionID.Controls.Add(Me.txtEventCode)
        Me.gbReservedSessionID.Controls.Add(Me.lblOptional)
        Me.gbReservedSessionID.Controls.Add(Me.lblEventCode)
        Me.gbReservedSessionID.Controls.Add(Me.lblEventWhat)
        Me.gbReservedSessionID.CornerRadius = 12
        Me.gbReservedSessionID.DrawGradientBox = False
        Me.gbReservedSessionID.GradientColor1 = System.Drawing.Color.Empty
        Me.gbReservedSessionID.GradientColor2 = System.Drawing.Color.Empty
        Me.gbReservedSessionID.Name = "gbReservedSessionID"
        Me.gbReservedSessionID.TabStop = False
        Me.gbReservedSessionID.TextBackColor = System.Drawing.Color.White
        Me.gbReservedSessionID.TitleInBorder = False
        '
        'txtEventCode
        '
        resources.ApplyResources(Me.txtEventCode, "txtEventCode")
        Me.txtEventCode.Name = "txtEventCode"
        '
        'lblOptional
        '
        resources.ApplyResources(Me.lblOptional, "lblOptional")
        Me.lblOptional.Name = "lblOptional"
        '
        'lblEventCode
        '
        resources.ApplyResources(Me.lblEventCode, "lblEventCode")
        Me.lblEventCode.Name = "lblEventCode"
        '
        'lblEventWhat
        '
        resources.ApplyResources(Me.lblEventWhat, "lblEventWhat")
        Me.lblEventWhat.Cursor = System.Windows.Forms.Cursors.Help
        Me.lblEventWhat.ForeColor = System.Drawing.Color.Blue
        Me.lblEventWhat.Name = "lblEventWhat"
        '
        'grpLogin
        '
        resources.ApplyResources(Me.grpLogin, "grpLogin")
        Me.grpLogin.BackColor = System.Drawing.Color.Transparent
        Me.grpLogin.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpLogin.BorderThickness = 1
        Me.grpLogin.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.grpLogin.Controls.Add(Me.chkProxy)
        Me.grpLogin.Controls.Add(Me.btnProxy)
        Me.grpLogin.Controls.Add(Me.chkRememberMe)
        Me.grpLogin.Controls.Add(Me.lblURLData)
        Me.grpLogin.Controls.Add(Me.lblUserName)
        Me.grpLogin.Controls.Add(Me.btnChangeURL)
        Me.grpLogin.Controls.Add(Me.lblPassword)
        Me.grpLogin.Controls.Add(Me.txtPassword)
        Me.grpLogin.Controls.Add(Me.txtUserName)
        Me.grpLogin.Controls.Add(Me.lblURL)
        Me.grpLogin.Controls.Add(Me.txtURL)
        Me.grpLogin.CornerRadius = 12
        Me.grpLogin.DrawGradientBox = False
        Me.grpLogin.GradientColor1 = System.Drawing.Color.Empty
        Me.grpLogin.GradientColor2 = System.Drawing.Color.Empty
        Me.grpLogin.Name = "grpLogin"
        Me.grpLogin.TabStop = False
        Me.grpLogin.TextBackColor = System.Drawing.Color.White
        Me.grpLogin.TitleInBorder = False
        '
        'chkProxy
        '
        resources.ApplyResources(Me.chkProxy, "chkProxy")
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.UseVisualStyleBackColor = True
        '
        'btnProxy
        '
        resources.ApplyResources(Me.btnProxy, "btnProxy")
        Me.btnProxy.Name = "btnProxy"
        '
        'chkRememberMe
        '
        resources.ApplyResources(Me.chkRememberMe, "chkRememberMe")
        Me.chkRememberMe.Name = "chkRememberMe"
        Me.chkRememberMe.UseVisualStyleBackColor = True
        '
        'lblURLData
        '
        resources.ApplyResources(Me.lblURLData, "lblURLData")
        Me.lblURLData.Name = "lblURLData"
        '
        'lblUserName
        '
        resources.ApplyResources(Me.lblUserName, "lblUserName")
        Me.lblUserName.Name = "lblUserName"
        '
        'btnChangeURL
        '
        resources.ApplyResources(Me.btnChangeURL, "btnChangeURL")
        Me.btnChangeURL.BackColor = System.Drawing.SystemColors.Control
        Me.btnChangeURL.Name = "btnChangeURL"
        Me.btnChangeURL.UseVisualStyleBackColor = False
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'txtUserName
        '
        resources.ApplyResources(Me.txtUserName, "txtUserName")
        Me.txtUserName.Name = "txtUserName"
        '
        'lblURL
        '
        Me.lblURL.AutoEllipsis = True
        Me.lblURL.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblURL, "lblURL")
        Me.lblURL.Name = "lblURL"
        '
        'txtURL
        '
        resources.ApplyResources(Me.txtURL, "txtURL")
        Me.txtURL.Name = "txtURL"
        '
        'grpOptions
        '
        resources.ApplyResources(Me.grpOptions, "grpOptions")
        Me.grpOptions.BackColor = System.Drawing.Color.Transparent
        Me.grpOptions.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpOptions.BorderThickness = 1
        Me.grpOptions.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.grpOptions.Controls.Add(Me.chkSkipUserinfo)
        Me.grpOptions.Controls.Add(Me.lblRequireLoginDescr)
        Me.grpOptions.Controls.Add(Me.lblAllowGuestsDescr)
        Me.grpOptions.Controls.Add(Me.optAllowGuests)
        Me.grpOptions.Controls.Add(Me.optForceLogin)
        Me.grpOptions.Controls.Add(Me.lblError)
        Me.grpOptions.CornerRadius = 12
        Me.grpOptions.DrawGradientBox = False
        Me.grpOptions.GradientColor1 = System.Drawing.Color.Empty
        Me.grpOptions.GradientColor2 = System.Drawing.Color.Empty
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.TabStop = False
        Me.grpOptions.TextBackColor = System.Drawing.Color.White
        Me.grpOptions.TitleInBorder = False
        '
        'chkSkipUserinfo
        '
        resources.ApplyResources(Me.chkSkipUserinfo, "chkSkipUserinfo")
        Me.chkSkipUserinfo.Name = "chkSkipUserinfo"
        Me.chkSkipUserinfo.UseVisualStyleBackColor = True
        '
        'lblRequireLoginDescr
        '
        resources.ApplyResources(Me.lblRequireLoginDescr, "lblRequireLoginDescr")
        Me.lblRequireLoginDescr.Name = "lblRequireLoginDescr"
        '
        'lblAllowGuestsDescr
        '
        resources.ApplyResources(Me.lblAllowGuestsDescr, "lblAllowGuestsDescr")
        Me.lblAllowGuestsDescr.Name = "lblAllowGuestsDescr"
        '
        'optAllowGuests
        '
        resources.ApplyResources(Me.optAllowGuests, "optAllowGuests")
        Me.optAllowGuests.Name = "optAllowGuests"
        Me.optAllowGuests.TabStop = True
        Me.optAllowGuests.UseVisualStyleBackColor = True
        '
        'optForceLogin
        '
        resources.ApplyResources(Me.optForceLogin, "optForceLogin")
        Me.optForceLogin.Name = "optForceLogin"
        Me.optForceLogin.TabStop = True
        Me.optForceLogin.UseVisualStyleBackColor = True
        '
        'lblError
        '
        resources.ApplyResources(Me.lblError, "lblError")
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Name = "lblError"
        '
        'btnLogin
        '
        resources.ApplyResources(Me.btnLogin, "btnLogin")
        Me.btnLogin.BackColor = System.Drawing.SystemColors.Control
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.UseVisualStyleBackColor = False
        '
        'pnlWelcome
        '
        resources.ApplyResources(Me.pnlWelcome, "pnlWelcome")
        Me.pnlWelcome.BackColor = System.Drawing.Color.Transparent
        Me.pnlWelcome.Controls.Add(Me.btnLogout)
        Me.pnlWelcome.Controls.Add(Me.lblSessionID)
        Me.pnlWelcome.Controls.Add(Me.lblSessionIDData)
        Me.pnlWelcome.Controls.Add(Me.btnGenerateID)
        Me.pnlWelcome.Controls.Add(Me.lblName)
        Me.pnlWelcome.Controls.Add(Me.lblWelcome)
        Me.pnlWelcome.Controls.Add(Me.gbSessionData)
        Me.pnlWelcome.Name = "pnlWelcome"
        Me.pnlWelcome.TabStop = True
        '
        'btnLogout
        '
        Me.btnLogout.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.btnLogout, "btnLogout")
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.UseVisualStyleBackColor = False
        '
        'lblSessionID
        '
        Me.lblSessionID.AutoEllipsis = True
        resources.ApplyResources(Me.lblSessionID, "lblSessionID")
        Me.lblSessionID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblSessionID.Name = "lblSessionID"
        '
        'lblSessionIDData
        '
        resources.ApplyResources(Me.lblSessionIDData, "lblSessionIDData")
        Me.lblSessionIDData.Name = "lblSessionIDData"
        '
        'btnGenerateID
        '
        Me.btnGenerateID.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.btnGenerateID, "btnGenerateID")
        Me.btnGenerateID.Name = "btnGenerateID"
        Me.btnGenerateID.UseVisualStyleBackColor = False
        '
        'lblName
        '
        Me.lblName.AutoEllipsis = True
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblName.Name = "lblName"
        '
        'lblWelcome
        '
        resources.ApplyResources(Me.lblWelcome, "lblWelcome")
        Me.lblWelcome.Name = "lblWelcome"
        '
        'gbSessionData
        '
        resources.ApplyResources(Me.gbSessionData, "gbSessionData")
        Me.gbSessionData.BackColor = System.Drawing.Color.Transparent
        Me.gbSessionData.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbSessionData.BorderThickness = 1
        Me.gbSessionData.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.gbSessionData.Controls.Add(Me.lblBasicMode)
        Me.gbSessionData.Controls.Add(Me.lblBasic)
        Me.gbSessionData.Controls.Add(Me.lblErrorRate)
        Me.gbSessionData.Controls.Add(Me.lblAvgRespTime)
        Me.gbSessionData.Controls.Add(Me.lblErrorRateData)
        Me.gbSessionData.Controls.Add(Me.lblCurConnectData)
        Me.gbSessionData.Controls.Add(Me.lblCurConnect)
        Me.gbSessionData.Controls.Add(Me.lblAvgRespTimeData)
        Me.gbSessionData.Controls.Add(Me.ssRWSite)
        Me.gbSessionData.CornerRadius = 12
        Me.gbSessionData.DrawGradientBox = False
        Me.gbSessionData.GradientColor1 = System.Drawing.Color.Empty
        Me.gbSessionData.GradientColor2 = System.Drawing.Color.Empty
        Me.gbSessionData.Name = "gbSessionData"
        Me.gbSessionData.TabStop = False
        Me.gbSessionData.TextBackColor = System.Drawing.Color.White
        Me.gbSessionData.TitleInBorder = False
        '
        'lblBasicMode
        '
        resources.ApplyResources(Me.lblBasicMode, "lblBasicMode")
        Me.lblBasicMode.Name = "lblBasicMode"
        '
        'lblBasic
        '
        resources.ApplyResources(Me.lblBasic, "lblBasic")
        Me.lblBasic.ForeColor = System.Drawing.Color.Black
        Me.lblBasic.Name = "lblBasic"
        '
        'lblErrorRate
        '
        resources.ApplyResources(Me.lblErrorRate, "lblErrorRate")
        Me.lblErrorRate.ForeColor = System.Drawing.Color.Black
        Me.lblErrorRate.Name = "lblErrorRate"
        '
        'lblAvgRespTime
        '
        resources.ApplyResources(Me.lblAvgRespTime, "lblAvgRespTime")
        Me.lblAvgRespTime.ForeColor = System.Drawing.Color.Black
        Me.lblAvgRespTime.Name = "lblAvgRespTime"
        '
        'lblErrorRateData
        '
        resources.ApplyResources(Me.lblErrorRateData, "lblErrorRateData")
        Me.lblErrorRateData.Name = "lblErrorRateData"
        '
        'lblCurConnectData
        '
        resources.ApplyResources(Me.lblCurConnectData, "lblCurConnectData")
        Me.lblCurConnectData.Name = "lblCurConnectData"
        '
        'lblCurConnect
        '
        resources.ApplyResources(Me.lblCurConnect, "lblCurConnect")
        Me.lblCurConnect.ForeColor = System.Drawing.Color.Black
        Me.lblCurConnect.Name = "lblCurConnect"
        '
        'lblAvgRespTimeData
        '
        resources.ApplyResources(Me.lblAvgRespTimeData, "lblAvgRespTimeData")
        Me.lblAvgRespTimeData.Name = "lblAvgRespTimeData"
        '
        'ssRWSite
        '
        resources.ApplyResources(Me.ssRWSite, "ssRWSite")
        Me.ssRWSite.BackColor = System.Drawing.Color.Transparent
        Me.ssRWSite.Name = "ssRWSite"
        Me.ssRWSite.TabStop = False
        Me.ssRWSite.TestSignal = 0.0R
        '
        'tmrUpdateSignalStrength
        '
        Me.tmrUpdateSignalStrength.Enabled = True
        Me.tmrUpdateSignalStrength.Interval = 1000
        '
        'pnlMain
        '
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.BackColor = System.Drawing.Color.Transparent
        Me.pnlMain.Controls.Add(Me.btnClose)
        Me.pnlMain.Controls.Add(Me.btnLogin)
        Me.pnlMain.Controls.Add(Me.pnlLogin)
        Me.pnlMain.Controls.Add(Me.pnlWelcome)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.TabStop = True
        '
        'frmResponseWareWeb
        '
        Me.AcceptButton = Me.btnLogin
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.CancelButton = Me.btnClose
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlMain)
        Me.DrawGlossGradient = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.InvertDrawGradientFill = True
        Me.Name = "frmResponseWareWeb"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.pnlLogin.ResumeLayout(False)
        Me.gbReservedSessionID.ResumeLayout(False)
        Me.gbReservedSessionID.PerformLayout()
        Me.grpLogin.ResumeLayout(False)
        Me.grpLogin.PerformLayout()
        Me.grpOptions.ResumeLayout(False)
        Me.pnlWelcome.ResumeLayout(False)
        Me.gbSessionData.ResumeLayout(False)
        Me.gbSessionData.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents pnlWelcome As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblURLData As System.Windows.Forms.Label
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents btnChangeURL As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents btnLogout As System.Windows.Forms.Button
    Friend WithEvents lblCurConnectData As System.Windows.Forms.Label
    Friend WithEvents lblSessionIDData As System.Windows.Forms.Label
    Friend WithEvents lblCurConnect As System.Windows.Forms.Label
    Friend WithEvents lblSessionID As System.Windows.Forms.Label
    Friend WithEvents btnGenerateID As System.Windows.Forms.Button
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents chkRememberMe As System.Windows.Forms.CheckBox
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents ssRWSite As ucSignalStrength
    Friend WithEvents tmrUpdateSignalStrength As System.Windows.Forms.Timer
    Friend WithEvents lblErrorRate As System.Windows.Forms.Label
    Friend WithEvents lblErrorRateData As System.Windows.Forms.Label
    Friend WithEvents lblAvgRespTime As System.Windows.Forms.Label
    Friend WithEvents lblAvgRespTimeData As System.Windows.Forms.Label
    Friend WithEvents gbSessionData As CYVIRO.TTGroupBox
    Friend WithEvents txtEventCode As System.Windows.Forms.TextBox
    Friend WithEvents lblEventCode As System.Windows.Forms.Label
    Friend WithEvents toolTips As System.Windows.Forms.ToolTip
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblBasicMode As System.Windows.Forms.Label
    Friend WithEvents lblBasic As System.Windows.Forms.Label
    Friend WithEvents grpLogin As CYVIRO.TTGroupBox
    Friend WithEvents grpOptions As CYVIRO.TTGroupBox
    Friend WithEvents lblEventWhat As System.Windows.Forms.Label
    Friend WithEvents lblOptional As System.Windows.Forms.Label
    Friend WithEvents optForceLogin As System.Windows.Forms.RadioButton
    Friend WithEvents optAllowGuests As System.Windows.Forms.RadioButton
    Friend WithEvents gbReservedSessionID As CYVIRO.TTGroupBox
    Friend WithEvents lblRequireLoginDescr As System.Windows.Forms.Label
    Friend WithEvents lblAllowGuestsDescr As System.Windows.Forms.Label
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents btnProxy As System.Windows.Forms.Button
    Friend WithEvents chkSkipUserinfo As System.Windows.Forms.CheckBox
End Class
