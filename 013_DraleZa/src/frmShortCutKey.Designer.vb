Partial Class frmShortCutKey
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShortCutKey))
        Me.SuspendLayout()
        '
        'frmShortCutKey
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmShortCutKey"
        Me.ResumeLayout(False)

    End Sub
End Class
