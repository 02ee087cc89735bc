Imports TTReports
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTHTMLEditor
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
        Me.oBrowser = New CYVIRO.TTBrowser()
        Me.timerEventChecker = New System.Windows.Forms.Timer(Me.components)
        Me.tmrRefreshCatch = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'oBrowser
        '
        Me.oBrowser.AllowWebBrowserDrop = False
        Me.oBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oBrowser.IsWebBrowserContextMenuEnabled = False
        Me.oBrowser.Location = New System.Drawing.Point(0, 0)
        Me.oBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.oBrowser.Name = "oBrowser"
        Me.oBrowser.ScrollBarsEnabled = False
        Me.oBrowser.Size = New System.Drawing.Size(764, 642)
        Me.oBrowser.TabIndex = 2
        Me.oBrowser.Url = New System.Uri("", System.UriKind.Relative)
        '
        'tmrRefreshCatch
        '
        Me.tmrRefreshCatch.Interval = 500
        '
        'TTHTMLEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.oBrowser)
        Me.Name = "TTHTMLEditor"
        Me.Size = New System.Drawing.Size(764, 642)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents oBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents timerEventChecker As System.Windows.Forms.Timer
    Friend WithEvents tmrRefreshCatch As System.Windows.Forms.Timer
End Class
