<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultipleResponseQuestion
    Inherits TTForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMultipleResponseQuestion))
        Me.lblNumberAnswers = New System.Windows.Forms.Label()
        Me.cboNumberAnswers = New System.Windows.Forms.ComboBox()
        Me.lblResponseLimit = New System.Windows.Forms.Label()
        Me.cboResponseLimit = New System.Windows.Forms.ComboBox()
        Me.chkAllowDuplicates = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New TurningControls.StandardButton()
        Me.btnStartPolling = New TurningControls.StandardButton()
        Me.SuspendLayout()
        '
        'lblNumberAnswers
        '
        resources.ApplyResources(Me.lblNumberAnswers, "lblNumberAnswers")
        Me.lblNumberAnswers.Name = "lblNumberAnswers"
        '
        'cboNumberAnswers
        '
        Me.cboNumberAnswers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNumberAnswers.FormattingEnabled = True
        resources.ApplyResources(Me.cboNumberAnswers, "cboNumberAnswers")
        Me.cboNumberAnswers.Name = "cboNumberAnswers"
        '
        'lblResponseLimit
        '
        resources.ApplyResources(Me.lblResponseLimit, "lblResponseLimit")
        Me.lblResponseLimit.Name = "lblResponseLimit"
        '
        'cboResponseLimit
        '
        Me.cboResponseLimit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResponseLimit.FormattingEnabled = True
        resources.ApplyResources(Me.cboResponseLimit, "cboResponseLimit")
        Me.cboResponseLimit.Name = "cboResponseLimit"
        '
        'chkAllowDuplicates
        '
        resources.ApplyResources(Me.chkAllowDuplicates, "chkAllowDuplicates")
        Me.chkAllowDuplicates.Name = "chkAllowDuplicates"
        Me.chkAllowDuplicates.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ButtonStyle = TurningControls.TurningButtonStyle.Slider
        Me.btnCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnCancel.Name = "btnCancel"
        '
        'btnStartPolling
        '
        resources.ApplyResources(Me.btnStartPolling, "btnStartPolling")
        Me.btnStartPolling.ButtonStyle = TurningControls.TurningButtonStyle.Slider
        Me.btnStartPolling.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnStartPolling.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnStartPolling.Name = "btnStartPolling"
        '
        'frmMultipleResponseQuestion
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.btnStartPolling)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.chkAllowDuplicates)
        Me.Controls.Add(Me.cboResponseLimit)
        Me.Controls.Add(Me.lblResponseLimit)
        Me.Controls.Add(Me.cboNumberAnswers)
        Me.Controls.Add(Me.lblNumberAnswers)
        Me.Name = "frmMultipleResponseQuestion"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNumberAnswers As Label
    Friend WithEvents cboNumberAnswers As ComboBox
    Friend WithEvents lblResponseLimit As Label
    Friend WithEvents cboResponseLimit As ComboBox
    Friend WithEvents chkAllowDuplicates As CheckBox
    Friend WithEvents btnCancel As TurningControls.StandardButton
    Private WithEvents btnStartPolling As TurningControls.StandardButton
End Class
