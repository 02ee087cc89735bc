<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReserveSession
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReserveSession))
        Me.lblSessionID = New System.Windows.Forms.Label()
        Me.txtSessionId = New System.Windows.Forms.TextBox()
        Me.btnReserveOk = New TurningControls.StandardButton()
        Me.btnReserveCancel = New TurningControls.StandardButton()
        Me.SuspendLayout()
        '
        'lblSessionID
        '
        resources.ApplyResources(Me.lblSessionID, "lblSessionID")
        Me.lblSessionID.Name = "lblSessionID"
        '
        'txtSessionId
        '
        resources.ApplyResources(Me.txtSessionId, "txtSessionId")
        Me.txtSessionId.Name = "txtSessionId"
        '
        'btnReserveOk
        '
        resources.ApplyResources(Me.btnReserveOk, "btnReserveOk")
        Me.btnReserveOk.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryDialogButton
        Me.btnReserveOk.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnReserveOk.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnReserveOk.Name = "btnReserveOk"
        Me.btnReserveOk.UseVisualStyleBackColor = True
        '
        'btnReserveCancel
        '
        resources.ApplyResources(Me.btnReserveCancel, "btnReserveCancel")
        Me.btnReserveCancel.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryDialogButton
        Me.btnReserveCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnReserveCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnReserveCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnReserveCancel.Name = "btnReserveCancel"
        Me.btnReserveCancel.UseVisualStyleBackColor = True
        '
        'frmReserveSession
        '
        Me.AcceptButton = Me.btnReserveOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnReserveCancel
        Me.Controls.Add(Me.btnReserveCancel)
        Me.Controls.Add(Me.btnReserveOk)
        Me.Controls.Add(Me.txtSessionId)
        Me.Controls.Add(Me.lblSessionID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReserveSession"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSessionID As System.Windows.Forms.Label
    Friend WithEvents txtSessionId As System.Windows.Forms.TextBox
    Friend WithEvents btnReserveOk As TurningControls.StandardButton
    Friend WithEvents btnReserveCancel As TurningControls.StandardButton
End Class
