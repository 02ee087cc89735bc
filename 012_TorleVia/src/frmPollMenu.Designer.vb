<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPollMenu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPollMenu))
        Me.pnlMain = New TPPanel()
        Me.btnhelp = New CYVIRO.TTButton()
        Me.TtGroupBox1 = New CYVIRO.TTGroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlMessage = New System.Windows.Forms.Panel()
        Me.pnlPlaceHolder = New System.Windows.Forms.Panel()
        Me.lblTestMessage = New System.Windows.Forms.Label()
        Me.cboTestMessage = New System.Windows.Forms.ComboBox()
        Me.txtCustom = New TTRestrictedTextBox()
        Me.chkPrompt = New System.Windows.Forms.CheckBox()
        Me.pnlDuration = New System.Windows.Forms.Panel()
        Me.tbHours = New CYVIRO.TTNumericBox()
        Me.lblMinutes = New System.Windows.Forms.Label()
        Me.lblHours = New System.Windows.Forms.Label()
        Me.tbMinutes = New CYVIRO.TTNumericBox()
        Me.pnlEndTime = New System.Windows.Forms.Panel()
        Me.dtTime = New System.Windows.Forms.DateTimePicker()
        Me.cboTimeLimit = New System.Windows.Forms.ComboBox()
        Me.lblTimeLimit = New System.Windows.Forms.Label()
        Me.cboUserID = New System.Windows.Forms.ComboBox()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.btnCancel = New CYVIRO.TTButton()
        Me.btnOK = New CYVIRO.TTButton()
        Me.chkRememberSelections = New System.Windows.Forms.CheckBox()
        Me.lblTestName = New System.Windows.Forms.Label()
        Me.lblParticipantList = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        Me.TtGroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        Me.pnlDuration.SuspendLayout()
        Me.pnlEndTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.btnhelp)
        Me.pnlMain.Controls.Add(Me.TtGroupBox1)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.btnOK)
        Me.pnlMain.Controls.Add(Me.chkRememberSelections)
        Me.pnlMain.Controls.Add(Me.lblTestName)
        Me.pnlMain.Controls.Add(Me.lblParticipantList)
        Me.pnlMain.CornerRadius = 30
        Me.pnlMain.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.DrawGlossGradient = False
        Me.pnlMain.DrawPill = False
        Me.pnlMain.FillArea = False
        Me.pnlMain.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.PillFillColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.pnlMain.PillHeight = 300
        Me.pnlMain.PillInset_Top = 0
        Me.pnlMain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlMain.UseManualColorBounds = True
        '
        'btnhelp
        '
        Me.btnhelp.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnhelp, "btnhelp")
        Me.btnhelp.AntiAlias = False
        Me.btnhelp.AsHyperlink = False
        Me.btnhelp.AutoAdjustImageColor = True
        Me.btnhelp.BackColor = System.Drawing.Color.Transparent
        Me.btnhelp.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnhelp.ButtonAlpha = 0
        Me.btnhelp.CornerRadius = 7
        Me.btnhelp.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Auto
        Me.btnhelp.DrawBGColor = False
        Me.btnhelp.DropDownContextMenuStrip = Nothing
        Me.btnhelp.Highlight = False
        Me.btnhelp.HighlightColor = System.Drawing.Color.Silver
        Me.btnhelp.Image = My.Resources.Resources.HelpIcon
        Me.btnhelp.Name = "btnhelp"
        Me.btnhelp.Selected = False
        Me.btnhelp.ShowBorder = False
        Me.btnhelp.ShowFocus = False
        Me.btnhelp.Toggleable = False
        Me.btnhelp.UseDarkStyle = False
        Me.btnhelp.UseTPStyle = False
        '
        'TtGroupBox1
        '
        resources.ApplyResources(Me.TtGroupBox1, "TtGroupBox1")
        Me.TtGroupBox1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.TtGroupBox1.BorderThickness = 1
        Me.TtGroupBox1.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.TtGroupBox1.Controls.Add(Me.Panel1)
        Me.TtGroupBox1.Controls.Add(Me.cboTimeLimit)
        Me.TtGroupBox1.Controls.Add(Me.lblTimeLimit)
        Me.TtGroupBox1.Controls.Add(Me.cboUserID)
        Me.TtGroupBox1.Controls.Add(Me.lblUserID)
        Me.TtGroupBox1.CornerRadius = 12
        Me.TtGroupBox1.DrawGradientBox = False
        Me.TtGroupBox1.GradientColor1 = System.Drawing.Color.Empty
        Me.TtGroupBox1.GradientColor2 = System.Drawing.Color.Empty
        Me.TtGroupBox1.Name = "TtGroupBox1"
        Me.TtGroupBox1.TabStop = False
        Me.TtGroupBox1.TextBackColor = System.Drawing.Color.White
        Me.TtGroupBox1.TitleInBorder = False
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.pnlMessage)
        Me.Panel1.Controls.Add(Me.pnlDuration)
        Me.Panel1.Controls.Add(Me.pnlEndTime)
        Me.Panel1.Name = "Panel1"
        '
        'pnlMessage
        '
        resources.ApplyResources(Me.pnlMessage, "pnlMessage")
        Me.pnlMessage.BackColor = System.Drawing.Color.Transparent
        Me.pnlMessage.Controls.Add(Me.pnlPlaceHolder)
        Me.pnlMessage.Controls.Add(Me.lblTestMessage)
        Me.pnlMessage.Controls.Add(Me.cboTestMessage)
        Me.pnlMessage.Controls.Add(Me.txtCustom)
        Me.pnlMessage.Controls.Add(Me.chkPrompt)
        Me.pnlMessage.Name = "pnlMessage"
        '
        'pnlPlaceHolder
        '
        resources.ApplyResources(Me.pnlPlaceHolder, "pnlPlaceHolder")
        Me.pnlPlaceHolder.Name = "pnlPlaceHolder"
        '
        'lblTestMessage
        '
        resources.ApplyResources(Me.lblTestMessage, "lblTestMessage")
        Me.lblTestMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblTestMessage.Name = "lblTestMessage"
        '
        'cboTestMessage
        '
        Me.cboTestMessage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTestMessage.FormattingEnabled = True
        resources.ApplyResources(Me.cboTestMessage, "cboTestMessage")
        Me.cboTestMessage.Name = "cboTestMessage"
        '
        'txtCustom
        '
        resources.ApplyResources(Me.txtCustom, "txtCustom")
        Me.txtCustom.Name = "txtCustom"
        '
        'chkPrompt
        '
        resources.ApplyResources(Me.chkPrompt, "chkPrompt")
        Me.chkPrompt.BackColor = System.Drawing.Color.Transparent
        Me.chkPrompt.Name = "chkPrompt"
        Me.chkPrompt.UseVisualStyleBackColor = False
        '
        'pnlDuration
        '
        Me.pnlDuration.BackColor = System.Drawing.Color.Transparent
        Me.pnlDuration.Controls.Add(Me.tbHours)
        Me.pnlDuration.Controls.Add(Me.lblMinutes)
        Me.pnlDuration.Controls.Add(Me.lblHours)
        Me.pnlDuration.Controls.Add(Me.tbMinutes)
        resources.ApplyResources(Me.pnlDuration, "pnlDuration")
        Me.pnlDuration.Name = "pnlDuration"
        '
        'tbHours
        '
        Me.tbHours.ForeColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.tbHours, "tbHours")
        Me.tbHours.Maximum = 23.0R
        Me.tbHours.Minimum = 0.0R
        Me.tbHours.Name = "tbHours"
        Me.tbHours.RemoveLeadingZeroes = True
        Me.tbHours.UsePlaceHolder = True
        Me.tbHours.ValidateOnEnter = False
        '
        'lblMinutes
        '
        resources.ApplyResources(Me.lblMinutes, "lblMinutes")
        Me.lblMinutes.BackColor = System.Drawing.Color.Transparent
        Me.lblMinutes.Name = "lblMinutes"
        '
        'lblHours
        '
        resources.ApplyResources(Me.lblHours, "lblHours")
        Me.lblHours.BackColor = System.Drawing.Color.Transparent
        Me.lblHours.Name = "lblHours"
        '
        'tbMinutes
        '
        Me.tbMinutes.ForeColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.tbMinutes, "tbMinutes")
        Me.tbMinutes.Maximum = 59.0R
        Me.tbMinutes.Minimum = 0.0R
        Me.tbMinutes.Name = "tbMinutes"
        Me.tbMinutes.RemoveLeadingZeroes = True
        Me.tbMinutes.UsePlaceHolder = True
        Me.tbMinutes.ValidateOnEnter = False
        '
        'pnlEndTime
        '
        Me.pnlEndTime.BackColor = System.Drawing.Color.Transparent
        Me.pnlEndTime.Controls.Add(Me.dtTime)
        resources.ApplyResources(Me.pnlEndTime, "pnlEndTime")
        Me.pnlEndTime.Name = "pnlEndTime"
        '
        'dtTime
        '
        Me.dtTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        resources.ApplyResources(Me.dtTime, "dtTime")
        Me.dtTime.Name = "dtTime"
        Me.dtTime.ShowUpDown = True
        '
        'cboTimeLimit
        '
        Me.cboTimeLimit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeLimit.FormattingEnabled = True
        resources.ApplyResources(Me.cboTimeLimit, "cboTimeLimit")
        Me.cboTimeLimit.Name = "cboTimeLimit"
        '
        'lblTimeLimit
        '
        resources.ApplyResources(Me.lblTimeLimit, "lblTimeLimit")
        Me.lblTimeLimit.BackColor = System.Drawing.Color.Transparent
        Me.lblTimeLimit.Name = "lblTimeLimit"
        '
        'cboUserID
        '
        Me.cboUserID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserID.DropDownWidth = 325
        Me.cboUserID.FormattingEnabled = True
        resources.ApplyResources(Me.cboUserID, "cboUserID")
        Me.cboUserID.Name = "cboUserID"
        '
        'lblUserID
        '
        resources.ApplyResources(Me.lblUserID, "lblUserID")
        Me.lblUserID.BackColor = System.Drawing.Color.Transparent
        Me.lblUserID.Name = "lblUserID"
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Auto
        Me.btnCancel.DrawBGColor = False
        Me.btnCancel.DropDownContextMenuStrip = Nothing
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
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.AntiAlias = False
        Me.btnOK.AsHyperlink = False
        Me.btnOK.AutoAdjustImageColor = True
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnOK.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnOK.ButtonAlpha = 255
        Me.btnOK.CornerRadius = 7
        Me.btnOK.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Auto
        Me.btnOK.DrawBGColor = False
        Me.btnOK.DropDownContextMenuStrip = Nothing
        Me.btnOK.Highlight = True
        Me.btnOK.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnOK.Image = Nothing
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Selected = False
        Me.btnOK.ShowFocus = True
        Me.btnOK.Toggleable = False
        Me.btnOK.UseDarkStyle = False
        Me.btnOK.UseTPStyle = True
        '
        'chkRememberSelections
        '
        resources.ApplyResources(Me.chkRememberSelections, "chkRememberSelections")
        Me.chkRememberSelections.BackColor = System.Drawing.Color.Transparent
        Me.chkRememberSelections.Name = "chkRememberSelections"
        Me.chkRememberSelections.UseVisualStyleBackColor = False
        '
        'lblTestName
        '
        resources.ApplyResources(Me.lblTestName, "lblTestName")
        Me.lblTestName.BackColor = System.Drawing.Color.Transparent
        Me.lblTestName.Name = "lblTestName"
        Me.lblTestName.UseMnemonic = False
        '
        'lblParticipantList
        '
        resources.ApplyResources(Me.lblParticipantList, "lblParticipantList")
        Me.lblParticipantList.BackColor = System.Drawing.Color.Transparent
        Me.lblParticipantList.Name = "lblParticipantList"
        '
        'frmPollMenu
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPollMenu"
        Me.ShowInTaskbar = False
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.TtGroupBox1.ResumeLayout(False)
        Me.TtGroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlMessage.ResumeLayout(False)
        Me.pnlMessage.PerformLayout()
        Me.pnlDuration.ResumeLayout(False)
        Me.pnlDuration.PerformLayout()
        Me.pnlEndTime.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As TPPanel
    Friend WithEvents chkRememberSelections As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnOK As CYVIRO.TTButton
    Friend WithEvents TtGroupBox1 As CYVIRO.TTGroupBox
    Friend WithEvents pnlEndTime As System.Windows.Forms.Panel
    Friend WithEvents dtTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents pnlDuration As System.Windows.Forms.Panel
    Friend WithEvents tbHours As CYVIRO.TTNumericBox
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents lblHours As System.Windows.Forms.Label
    Friend WithEvents tbMinutes As CYVIRO.TTNumericBox
    Friend WithEvents cboTimeLimit As System.Windows.Forms.ComboBox
    Friend WithEvents lblTimeLimit As System.Windows.Forms.Label
    Friend WithEvents chkPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents txtCustom As TTRestrictedTextBox
    Friend WithEvents cboTestMessage As System.Windows.Forms.ComboBox
    Friend WithEvents cboUserID As System.Windows.Forms.ComboBox
    Friend WithEvents lblTestMessage As System.Windows.Forms.Label
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblParticipantList As System.Windows.Forms.Label
    Friend WithEvents lblTestName As System.Windows.Forms.Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents pnlMessage As System.Windows.Forms.Panel
    Friend WithEvents btnhelp As CYVIRO.TTButton
    Friend WithEvents pnlPlaceHolder As Panel
End Class
