<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuestionPreview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuestionPreview))
        Me.brwPreview = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'brwPreview
        '
        resources.ApplyResources(Me.brwPreview, "brwPreview")
        Me.brwPreview.AllowWebBrowserDrop = False
        Me.brwPreview.IsWebBrowserContextMenuEnabled = False
        Me.brwPreview.MinimumSize = New System.Drawing.Size(400, 400)
        Me.brwPreview.Name = "brwPreview"
        '
        'frmQuestionPreview
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.brwPreview)
        Me.Name = "frmQuestionPreview"
        Me.ShowIcon = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents brwPreview As System.Windows.Forms.WebBrowser
End Class
