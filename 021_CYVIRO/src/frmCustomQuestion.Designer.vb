Partial Class frmCustomQuestion
    Inherits TTForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Public WithEvents btnStartPolling As TurningControls.StandardButton
    Friend WithEvents btnCancel As TurningControls.StandardButton
    Friend WithEvents lblAnswerInstructions As System.Windows.Forms.Label
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents lblAnswer As System.Windows.Forms.Label
    Friend WithEvents chkAnonymous As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomQuestion))
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtBody = New System.Windows.Forms.TextBox()
        Me.btnStartPolling = New TurningControls.StandardButton()
        Me.btnCancel = New TurningControls.StandardButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkAnonymous = New System.Windows.Forms.CheckBox()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.lblAnswer = New System.Windows.Forms.Label()
        Me.lblAnswerInstructions = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTitle.Name = "txtTitle"
        '
        'txtBody
        '
        resources.ApplyResources(Me.txtBody, "txtBody")
        Me.txtBody.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBody.Name = "txtBody"
        '
        'btnStartPolling
        '
        resources.ApplyResources(Me.btnStartPolling, "btnStartPolling")
        Me.btnStartPolling.ButtonStyle = TurningControls.TurningButtonStyle.MaterialWithBorder
        Me.btnStartPolling.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnStartPolling.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnStartPolling.Name = "btnStartPolling"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ButtonStyle = TurningControls.TurningButtonStyle.MaterialWithBorder
        Me.btnCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnCancel.Name = "btnCancel"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel1.Controls.Add(Me.chkAnonymous)
        Me.Panel1.Controls.Add(Me.lblQuestion)
        Me.Panel1.Controls.Add(Me.lblAnswer)
        Me.Panel1.Controls.Add(Me.lblAnswerInstructions)
        Me.Panel1.Controls.Add(Me.txtBody)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.txtTitle)
        Me.Panel1.Controls.Add(Me.btnStartPolling)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'chkAnonymous
        '
        resources.ApplyResources(Me.chkAnonymous, "chkAnonymous")
        Me.chkAnonymous.Name = "chkAnonymous"
        Me.chkAnonymous.UseVisualStyleBackColor = True
        '
        'lblQuestion
        '
        resources.ApplyResources(Me.lblQuestion, "lblQuestion")
        Me.lblQuestion.Name = "lblQuestion"
        '
        'lblAnswer
        '
        resources.ApplyResources(Me.lblAnswer, "lblAnswer")
        Me.lblAnswer.Name = "lblAnswer"
        '
        'lblAnswerInstructions
        '
        resources.ApplyResources(Me.lblAnswerInstructions, "lblAnswerInstructions")
        Me.lblAnswerInstructions.Name = "lblAnswerInstructions"
        '
        'frmCustomQuestion
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmCustomQuestion"
        Me.ShowIcon = False
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
