<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiColumnListBox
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
        Me.components = New System.ComponentModel.Container()
        Me.verticalScrollbar = New System.Windows.Forms.VScrollBar()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'verticalScrollbar
        '
        Me.verticalScrollbar.Dock = System.Windows.Forms.DockStyle.Right
        Me.verticalScrollbar.Location = New System.Drawing.Point(133, 0)
        Me.verticalScrollbar.Name = "verticalScrollbar"
        Me.verticalScrollbar.Size = New System.Drawing.Size(17, 127)
        Me.verticalScrollbar.TabIndex = 0
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        '
        'MultiColumnListBox
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.List
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.verticalScrollbar)
        Me.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "MultiColumnListBox"
        Me.Size = New System.Drawing.Size(150, 127)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents verticalScrollbar As System.Windows.Forms.VScrollBar
    Friend WithEvents tmrRefresh As Timer
End Class
