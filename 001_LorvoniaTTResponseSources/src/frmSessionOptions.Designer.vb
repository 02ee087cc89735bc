<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSessionOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSessionOptions))
        Me.chkRequireParticipants = New System.Windows.Forms.CheckBox()
        Me.lblLoginInfo = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.lblUserId = New System.Windows.Forms.Label()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.lblParticipantMessaging = New System.Windows.Forms.Label()
        Me.rdoMessageAll = New System.Windows.Forms.RadioButton()
        Me.rdoMessagePresenter = New System.Windows.Forms.RadioButton()
        Me.rdoMessageDisabled = New System.Windows.Forms.RadioButton()
        Me.pnlLoginInfo = New System.Windows.Forms.Panel()
        Me.pnlEmail = New System.Windows.Forms.Panel()
        Me.cboEmail = New System.Windows.Forms.ComboBox()
        Me.pnlUserId = New System.Windows.Forms.Panel()
        Me.cboUserId = New System.Windows.Forms.ComboBox()
        Me.pnlLastName = New System.Windows.Forms.Panel()
        Me.cboLastName = New System.Windows.Forms.ComboBox()
        Me.pnlFirstName = New System.Windows.Forms.Panel()
        Me.cboFirstName = New System.Windows.Forms.ComboBox()
        Me.pnlLoginTitle = New System.Windows.Forms.Panel()
        Me.pnlMessaging = New System.Windows.Forms.Panel()
        Me.pnlQuestionDisplay = New System.Windows.Forms.Panel()
        Me.rdoButtonsOnly = New System.Windows.Forms.RadioButton()
        Me.rdoFullQuestion = New System.Windows.Forms.RadioButton()
        Me.lblQuestionDisplay = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New TurningControls.StandardButton()
        Me.btnSave = New TurningControls.StandardButton()
        Me.btnRestoreDefaults = New TurningControls.StandardButton()
        Me.pnlTopOptions = New System.Windows.Forms.Panel()
        Me.grpMainContainer = New CYVIRO.TTGroupBox()
        Me.rdoTextOnly = New System.Windows.Forms.RadioButton()
        Me.pnlLoginInfo.SuspendLayout()
        Me.pnlEmail.SuspendLayout()
        Me.pnlUserId.SuspendLayout()
        Me.pnlLastName.SuspendLayout()
        Me.pnlFirstName.SuspendLayout()
        Me.pnlLoginTitle.SuspendLayout()
        Me.pnlMessaging.SuspendLayout()
        Me.pnlQuestionDisplay.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlTopOptions.SuspendLayout()
        Me.grpMainContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkRequireParticipants
        '
        resources.ApplyResources(Me.chkRequireParticipants, "chkRequireParticipants")
        Me.chkRequireParticipants.Name = "chkRequireParticipants"
        Me.chkRequireParticipants.UseVisualStyleBackColor = True
        '
        'lblLoginInfo
        '
        resources.ApplyResources(Me.lblLoginInfo, "lblLoginInfo")
        Me.lblLoginInfo.Name = "lblLoginInfo"
        '
        'lblFirstName
        '
        resources.ApplyResources(Me.lblFirstName, "lblFirstName")
        Me.lblFirstName.Name = "lblFirstName"
        '
        'lblLastName
        '
        resources.ApplyResources(Me.lblLastName, "lblLastName")
        Me.lblLastName.Name = "lblLastName"
        '
        'lblUserId
        '
        resources.ApplyResources(Me.lblUserId, "lblUserId")
        Me.lblUserId.Name = "lblUserId"
        '
        'lblEmail
        '
        resources.ApplyResources(Me.lblEmail, "lblEmail")
        Me.lblEmail.Name = "lblEmail"
        '
        'lblParticipantMessaging
        '
        resources.ApplyResources(Me.lblParticipantMessaging, "lblParticipantMessaging")
        Me.lblParticipantMessaging.Name = "lblParticipantMessaging"
        '
        'rdoMessageAll
        '
        resources.ApplyResources(Me.rdoMessageAll, "rdoMessageAll")
        Me.rdoMessageAll.Name = "rdoMessageAll"
        Me.rdoMessageAll.UseVisualStyleBackColor = True
        '
        'rdoMessagePresenter
        '
        Me.rdoMessagePresenter.Checked = True
        resources.ApplyResources(Me.rdoMessagePresenter, "rdoMessagePresenter")
        Me.rdoMessagePresenter.Name = "rdoMessagePresenter"
        Me.rdoMessagePresenter.TabStop = True
        Me.rdoMessagePresenter.UseVisualStyleBackColor = True
        '
        'rdoMessageDisabled
        '
        resources.ApplyResources(Me.rdoMessageDisabled, "rdoMessageDisabled")
        Me.rdoMessageDisabled.Name = "rdoMessageDisabled"
        Me.rdoMessageDisabled.UseVisualStyleBackColor = True
        '
        'pnlLoginInfo
        '
        resources.ApplyResources(Me.pnlLoginInfo, "pnlLoginInfo")
        Me.pnlLoginInfo.BackColor = System.Drawing.Color.Transparent
        Me.pnlLoginInfo.Controls.Add(Me.pnlEmail)
        Me.pnlLoginInfo.Controls.Add(Me.pnlUserId)
        Me.pnlLoginInfo.Controls.Add(Me.pnlLastName)
        Me.pnlLoginInfo.Controls.Add(Me.pnlFirstName)
        Me.pnlLoginInfo.Controls.Add(Me.pnlLoginTitle)
        Me.pnlLoginInfo.Name = "pnlLoginInfo"
        '
        'pnlEmail
        '
        Me.pnlEmail.Controls.Add(Me.cboEmail)
        Me.pnlEmail.Controls.Add(Me.lblEmail)
        resources.ApplyResources(Me.pnlEmail, "pnlEmail")
        Me.pnlEmail.Name = "pnlEmail"
        '
        'cboEmail
        '
        Me.cboEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEmail.FormattingEnabled = True
        Me.cboEmail.Items.AddRange(New Object() {resources.GetString("cboEmail.Items"), resources.GetString("cboEmail.Items1"), resources.GetString("cboEmail.Items2")})
        resources.ApplyResources(Me.cboEmail, "cboEmail")
        Me.cboEmail.Name = "cboEmail"
        '
        'pnlUserId
        '
        Me.pnlUserId.Controls.Add(Me.cboUserId)
        Me.pnlUserId.Controls.Add(Me.lblUserId)
        resources.ApplyResources(Me.pnlUserId, "pnlUserId")
        Me.pnlUserId.Name = "pnlUserId"
        '
        'cboUserId
        '
        Me.cboUserId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserId.FormattingEnabled = True
        Me.cboUserId.Items.AddRange(New Object() {resources.GetString("cboUserId.Items"), resources.GetString("cboUserId.Items1"), resources.GetString("cboUserId.Items2")})
        resources.ApplyResources(Me.cboUserId, "cboUserId")
        Me.cboUserId.Name = "cboUserId"
        '
        'pnlLastName
        '
        Me.pnlLastName.Controls.Add(Me.cboLastName)
        Me.pnlLastName.Controls.Add(Me.lblLastName)
        resources.ApplyResources(Me.pnlLastName, "pnlLastName")
        Me.pnlLastName.Name = "pnlLastName"
        '
        'cboLastName
        '
        Me.cboLastName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLastName.FormattingEnabled = True
        Me.cboLastName.Items.AddRange(New Object() {resources.GetString("cboLastName.Items"), resources.GetString("cboLastName.Items1"), resources.GetString("cboLastName.Items2")})
        resources.ApplyResources(Me.cboLastName, "cboLastName")
        Me.cboLastName.Name = "cboLastName"
        '
        'pnlFirstName
        '
        Me.pnlFirstName.Controls.Add(Me.cboFirstName)
        Me.pnlFirstName.Controls.Add(Me.lblFirstName)
        resources.ApplyResources(Me.pnlFirstName, "pnlFirstName")
        Me.pnlFirstName.Name = "pnlFirstName"
        '
        'cboFirstName
        '
        Me.cboFirstName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFirstName.FormattingEnabled = True
        Me.cboFirstName.Items.AddRange(New Object() {resources.GetString("cboFirstName.Items"), resources.GetString("cboFirstName.Items1"), resources.GetString("cboFirstName.Items2")})
        resources.ApplyResources(Me.cboFirstName, "cboFirstName")
        Me.cboFirstName.Name = "cboFirstName"
        '
        'pnlLoginTitle
        '
        Me.pnlLoginTitle.Controls.Add(Me.lblLoginInfo)
        resources.ApplyResources(Me.pnlLoginTitle, "pnlLoginTitle")
        Me.pnlLoginTitle.Name = "pnlLoginTitle"
        '
        'pnlMessaging
        '
        Me.pnlMessaging.BackColor = System.Drawing.Color.Transparent
        Me.pnlMessaging.Controls.Add(Me.rdoMessageDisabled)
        Me.pnlMessaging.Controls.Add(Me.rdoMessagePresenter)
        Me.pnlMessaging.Controls.Add(Me.rdoMessageAll)
        Me.pnlMessaging.Controls.Add(Me.lblParticipantMessaging)
        resources.ApplyResources(Me.pnlMessaging, "pnlMessaging")
        Me.pnlMessaging.Name = "pnlMessaging"
        '
        'pnlQuestionDisplay
        '
        Me.pnlQuestionDisplay.BackColor = System.Drawing.Color.Transparent
        Me.pnlQuestionDisplay.Controls.Add(Me.rdoTextOnly)
        Me.pnlQuestionDisplay.Controls.Add(Me.rdoButtonsOnly)
        Me.pnlQuestionDisplay.Controls.Add(Me.rdoFullQuestion)
        Me.pnlQuestionDisplay.Controls.Add(Me.lblQuestionDisplay)
        resources.ApplyResources(Me.pnlQuestionDisplay, "pnlQuestionDisplay")
        Me.pnlQuestionDisplay.Name = "pnlQuestionDisplay"
        '
        'rdoButtonsOnly
        '
        resources.ApplyResources(Me.rdoButtonsOnly, "rdoButtonsOnly")
        Me.rdoButtonsOnly.Name = "rdoButtonsOnly"
        Me.rdoButtonsOnly.TabStop = True
        Me.rdoButtonsOnly.UseVisualStyleBackColor = True
        '
        'rdoFullQuestion
        '
        Me.rdoFullQuestion.Checked = True
        resources.ApplyResources(Me.rdoFullQuestion, "rdoFullQuestion")
        Me.rdoFullQuestion.Name = "rdoFullQuestion"
        Me.rdoFullQuestion.TabStop = True
        Me.rdoFullQuestion.UseVisualStyleBackColor = True
        '
        'lblQuestionDisplay
        '
        resources.ApplyResources(Me.lblQuestionDisplay, "lblQuestionDisplay")
        Me.lblQuestionDisplay.Name = "lblQuestionDisplay"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnSave)
        Me.pnlButtons.Controls.Add(Me.btnRestoreDefaults)
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.pnlButtons.Name = "pnlButtons"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ButtonStyle = TurningControls.TurningButtonStyle.NoBorder
        Me.btnCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnCancel.Icon = CType(0, TurningControls.TurningIcon.TurningIconEnum)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.ButtonStyle = TurningControls.TurningButtonStyle.NoBorder
        Me.btnSave.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnSave.Icon = CType(0, TurningControls.TurningIcon.TurningIconEnum)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnRestoreDefaults
        '
        resources.ApplyResources(Me.btnRestoreDefaults, "btnRestoreDefaults")
        Me.btnRestoreDefaults.ButtonStyle = TurningControls.TurningButtonStyle.NoBorder
        Me.btnRestoreDefaults.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnRestoreDefaults.Icon = CType(0, TurningControls.TurningIcon.TurningIconEnum)
        Me.btnRestoreDefaults.Name = "btnRestoreDefaults"
        Me.btnRestoreDefaults.UseVisualStyleBackColor = True
        '
        'pnlTopOptions
        '
        Me.pnlTopOptions.BackColor = System.Drawing.Color.Transparent
        Me.pnlTopOptions.Controls.Add(Me.chkRequireParticipants)
        resources.ApplyResources(Me.pnlTopOptions, "pnlTopOptions")
        Me.pnlTopOptions.Name = "pnlTopOptions"
        '
        'grpMainContainer
        '
        resources.ApplyResources(Me.grpMainContainer, "grpMainContainer")
        Me.grpMainContainer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpMainContainer.BorderThickness = 1
        Me.grpMainContainer.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.grpMainContainer.Controls.Add(Me.pnlQuestionDisplay)
        Me.grpMainContainer.Controls.Add(Me.pnlMessaging)
        Me.grpMainContainer.Controls.Add(Me.pnlLoginInfo)
        Me.grpMainContainer.Controls.Add(Me.pnlTopOptions)
        Me.grpMainContainer.CornerRadius = 12
        Me.grpMainContainer.DrawGradientBox = False
        Me.grpMainContainer.GradientColor1 = System.Drawing.Color.Empty
        Me.grpMainContainer.GradientColor2 = System.Drawing.Color.Empty
        Me.grpMainContainer.Name = "grpMainContainer"
        Me.grpMainContainer.TabStop = False
        Me.grpMainContainer.TextBackColor = System.Drawing.Color.White
        Me.grpMainContainer.TitleInBorder = False
        '
        'rdoTextOnly
        '
        resources.ApplyResources(Me.rdoTextOnly, "rdoTextOnly")
        Me.rdoTextOnly.Name = "rdoTextOnly"
        Me.rdoTextOnly.TabStop = True
        Me.rdoTextOnly.UseVisualStyleBackColor = True
        '
        'frmSessionOptions
        '
        Me.AcceptButton = Me.btnSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.grpMainContainer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSessionOptions"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.pnlLoginInfo.ResumeLayout(False)
        Me.pnlEmail.ResumeLayout(False)
        Me.pnlUserId.ResumeLayout(False)
        Me.pnlLastName.ResumeLayout(False)
        Me.pnlFirstName.ResumeLayout(False)
        Me.pnlLoginTitle.ResumeLayout(False)
        Me.pnlMessaging.ResumeLayout(False)
        Me.pnlQuestionDisplay.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlTopOptions.ResumeLayout(False)
        Me.grpMainContainer.ResumeLayout(False)
        Me.grpMainContainer.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkRequireParticipants As System.Windows.Forms.CheckBox
    Friend WithEvents lblLoginInfo As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblUserId As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblParticipantMessaging As System.Windows.Forms.Label
    Friend WithEvents rdoMessageAll As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMessagePresenter As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMessageDisabled As System.Windows.Forms.RadioButton
    Friend WithEvents pnlLoginInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlLastName As System.Windows.Forms.Panel
    Friend WithEvents pnlFirstName As System.Windows.Forms.Panel
    Friend WithEvents pnlLoginTitle As System.Windows.Forms.Panel
    Friend WithEvents pnlEmail As System.Windows.Forms.Panel
    Friend WithEvents pnlUserId As System.Windows.Forms.Panel
    Friend WithEvents pnlMessaging As System.Windows.Forms.Panel
    Friend WithEvents pnlQuestionDisplay As System.Windows.Forms.Panel
    Friend WithEvents rdoButtonsOnly As System.Windows.Forms.RadioButton
    Friend WithEvents rdoFullQuestion As System.Windows.Forms.RadioButton
    Friend WithEvents lblQuestionDisplay As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As TurningControls.StandardButton
    Friend WithEvents btnSave As TurningControls.StandardButton
    Friend WithEvents btnRestoreDefaults As TurningControls.StandardButton
    Friend WithEvents pnlTopOptions As System.Windows.Forms.Panel
    Friend WithEvents grpMainContainer As CYVIRO.TTGroupBox
    Friend WithEvents cboEmail As System.Windows.Forms.ComboBox
    Friend WithEvents cboUserId As System.Windows.Forms.ComboBox
    Friend WithEvents cboLastName As System.Windows.Forms.ComboBox
    Friend WithEvents cboFirstName As System.Windows.Forms.ComboBox
    Friend WithEvents rdoTextOnly As RadioButton
End Class
