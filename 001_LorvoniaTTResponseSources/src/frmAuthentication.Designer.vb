<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAuthentication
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAuthentication))
        Me.lblDirections = New System.Windows.Forms.Label()
        Me.cmbCode3 = New System.Windows.Forms.ComboBox()
        Me.cmbCode4 = New System.Windows.Forms.ComboBox()
        Me.cmbCode1 = New System.Windows.Forms.ComboBox()
        Me.cmbCode2 = New System.Windows.Forms.ComboBox()
        Me.btnAccept = New TurningControls.StandardButton()
        Me.btnDeny = New TurningControls.StandardButton()
        Me.SuspendLayout()
        '
        'lblDirections
        '
        resources.ApplyResources(Me.lblDirections, "lblDirections")
        Me.lblDirections.ForeColor = System.Drawing.Color.Black
        Me.lblDirections.Name = "lblDirections"
        '
        'cmbCode3
        '
        resources.ApplyResources(Me.cmbCode3, "cmbCode3")
        Me.cmbCode3.FormatString = "N0"
        Me.cmbCode3.FormattingEnabled = True
        Me.cmbCode3.Name = "cmbCode3"
        '
        'cmbCode4
        '
        resources.ApplyResources(Me.cmbCode4, "cmbCode4")
        Me.cmbCode4.FormatString = "N0"
        Me.cmbCode4.FormattingEnabled = True
        Me.cmbCode4.Name = "cmbCode4"
        '
        'cmbCode1
        '
        resources.ApplyResources(Me.cmbCode1, "cmbCode1")
        Me.cmbCode1.FormatString = "N0"
        Me.cmbCode1.FormattingEnabled = True
        Me.cmbCode1.Name = "cmbCode1"
        '
        'cmbCode2
        '
        resources.ApplyResources(Me.cmbCode2, "cmbCode2")
        Me.cmbCode2.FormatString = "N0"
        Me.cmbCode2.FormattingEnabled = True
        Me.cmbCode2.Name = "cmbCode2"
        '
        'btnAccept
        '
        Me.btnAccept.ButtonStyle = TurningControls.TurningButtonStyle.UseHover
        resources.ApplyResources(Me.btnAccept, "btnAccept")
        Me.btnAccept.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnAccept.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.TabStop = False
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnDeny
        '
        Me.btnDeny.ButtonStyle = TurningControls.TurningButtonStyle.UseHover
        Me.btnDeny.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnDeny.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        resources.ApplyResources(Me.btnDeny, "btnDeny")
        Me.btnDeny.Name = "btnDeny"
        Me.btnDeny.UseVisualStyleBackColor = True
        '
        'frmAuthentication
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ControlBox = False
        Me.Controls.Add(Me.btnDeny)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.cmbCode3)
        Me.Controls.Add(Me.cmbCode4)
        Me.Controls.Add(Me.cmbCode1)
        Me.Controls.Add(Me.cmbCode2)
        Me.Controls.Add(Me.lblDirections)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAuthentication"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDirections As System.Windows.Forms.Label
    Friend WithEvents cmbCode3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCode4 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCode1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCode2 As System.Windows.Forms.ComboBox
    Friend WithEvents btnAccept As TurningControls.StandardButton
    Friend WithEvents btnDeny As TurningControls.StandardButton
End Class
