<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPresentation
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPresentation))
        Me.wbPresentation = New System.Windows.Forms.WebBrowser()
        Me.cmsRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZoomInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsRightClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'wbPresentation
        '
        Me.wbPresentation.AllowWebBrowserDrop = False
        Me.wbPresentation.ContextMenuStrip = Me.cmsRightClick
        resources.ApplyResources(Me.wbPresentation, "wbPresentation")
        Me.wbPresentation.IsWebBrowserContextMenuEnabled = False
        Me.wbPresentation.Name = "wbPresentation"
        Me.wbPresentation.ScriptErrorsSuppressed = True
        Me.wbPresentation.TabStop = False
        Me.wbPresentation.WebBrowserShortcutsEnabled = False
        '
        'cmsRightClick
        '
        resources.ApplyResources(Me.cmsRightClick, "cmsRightClick")
        Me.cmsRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomInToolStripMenuItem, Me.ZoomOutToolStripMenuItem})
        Me.cmsRightClick.Name = "cmsRightClick"
        '
        'ZoomInToolStripMenuItem
        '
        Me.ZoomInToolStripMenuItem.Name = "ZoomInToolStripMenuItem"
        resources.ApplyResources(Me.ZoomInToolStripMenuItem, "ZoomInToolStripMenuItem")
        '
        'ZoomOutToolStripMenuItem
        '
        Me.ZoomOutToolStripMenuItem.Name = "ZoomOutToolStripMenuItem"
        resources.ApplyResources(Me.ZoomOutToolStripMenuItem, "ZoomOutToolStripMenuItem")
        '
        'frmPresentation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.wbPresentation)
        Me.MinimizeBox = False
        Me.Name = "frmPresentation"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.cmsRightClick.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wbPresentation As System.Windows.Forms.WebBrowser
    Friend WithEvents cmsRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ZoomInToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
