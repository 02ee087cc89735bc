<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCountdownTimer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCountdownTimer))
        Me.btnSubtract = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnStartStop = New System.Windows.Forms.Button()
        Me.pnlSeconds = New CYVIRO.SelectablePanel()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnSubtract
        '
        resources.ApplyResources(Me.btnSubtract, "btnSubtract")
        Me.btnSubtract.Name = "btnSubtract"
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        '
        'btnStartStop
        '
        resources.ApplyResources(Me.btnStartStop, "btnStartStop")
        Me.btnStartStop.Name = "btnStartStop"
        '
        'pnlSeconds
        '
        resources.ApplyResources(Me.pnlSeconds, "pnlSeconds")
        Me.pnlSeconds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSeconds.Name = "pnlSeconds"
        '
        'lblTime
        '
        resources.ApplyResources(Me.lblTime, "lblTime")
        Me.lblTime.BackColor = System.Drawing.Color.Transparent
        Me.lblTime.Name = "lblTime"
        '
        'frmCountdownTimer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.pnlSeconds)
        Me.Controls.Add(Me.btnSubtract)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnStartStop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCountdownTimer"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnStartStop As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnSubtract As System.Windows.Forms.Button
    Friend WithEvents pnlSeconds As CYVIRO.SelectablePanel
    Friend WithEvents lblTime As System.Windows.Forms.Label
End Class
