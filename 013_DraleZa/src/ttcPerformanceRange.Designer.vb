<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ttcPerformanceRange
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ttcPerformanceRange))
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.lblEquals = New System.Windows.Forms.Label()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.txtRange = New CYVIRO.TTNumericBox()
        Me.lblRange1 = New System.Windows.Forms.Label()
        Me.lblPercent = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtText
        '
        resources.ApplyResources(Me.txtText, "txtText")
        Me.txtText.Name = "txtText"
        '
        'lblEquals
        '
        resources.ApplyResources(Me.lblEquals, "lblEquals")
        Me.lblEquals.Name = "lblEquals"
        '
        'lblTo
        '
        resources.ApplyResources(Me.lblTo, "lblTo")
        Me.lblTo.Name = "lblTo"
        '
        'txtRange
        '
        Me.txtRange.AllowDecimal = True
        Me.txtRange.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.txtRange, "txtRange")
        Me.txtRange.Maximum = 120.0R
        Me.txtRange.Minimum = 0R
        Me.txtRange.Name = "txtRange"
        Me.txtRange.RemoveLeadingZeroes = True
        Me.txtRange.UsePlaceHolder = True
        Me.txtRange.ValidateOnEnter = False
        '
        'lblRange1
        '
        resources.ApplyResources(Me.lblRange1, "lblRange1")
        Me.lblRange1.Name = "lblRange1"
        '
        'lblPercent
        '
        resources.ApplyResources(Me.lblPercent, "lblPercent")
        Me.lblPercent.Name = "lblPercent"
        '
        'ttcPerformanceRange
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.lblEquals)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.txtRange)
        Me.Controls.Add(Me.lblRange1)
        Me.Controls.Add(Me.lblPercent)
        Me.Name = "ttcPerformanceRange"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents lblEquals As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents txtRange As CYVIRO.TTNumericBox
    Friend WithEvents lblRange1 As System.Windows.Forms.Label
    Friend WithEvents lblPercent As System.Windows.Forms.Label

End Class
