<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmReconnectSession
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReconnectSession))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnReconnect = New TurningControls.StandardButton()
        Me.lstvSessions = New System.Windows.Forms.ListView()
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnIgnore = New TurningControls.StandardButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnReconnect
        '
        resources.ApplyResources(Me.btnReconnect, "btnReconnect")
        Me.btnReconnect.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryDialogButton
        Me.btnReconnect.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnReconnect.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnReconnect.Name = "btnReconnect"
        Me.btnReconnect.UseVisualStyleBackColor = True
        '
        'lstvSessions
        '
        resources.ApplyResources(Me.lstvSessions, "lstvSessions")
        Me.lstvSessions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colTime})
        Me.lstvSessions.FullRowSelect = True
        Me.lstvSessions.MultiSelect = False
        Me.lstvSessions.Name = "lstvSessions"
        Me.lstvSessions.ShowGroups = False
        Me.lstvSessions.UseCompatibleStateImageBehavior = False
        Me.lstvSessions.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        resources.ApplyResources(Me.colName, "colName")
        '
        'colTime
        '
        resources.ApplyResources(Me.colTime, "colTime")
        '
        'btnIgnore
        '
        resources.ApplyResources(Me.btnIgnore, "btnIgnore")
        Me.btnIgnore.ButtonStyle = TurningControls.TurningButtonStyle.PrimaryDialogButton
        Me.btnIgnore.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnIgnore.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnIgnore.Name = "btnIgnore"
        Me.btnIgnore.UseVisualStyleBackColor = True
        '
        'frmReconnectSession
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstvSessions)
        Me.Controls.Add(Me.btnReconnect)
        Me.Controls.Add(Me.btnIgnore)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReconnectSession"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents btnReconnect As TurningControls.StandardButton
    Friend WithEvents lstvSessions As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnIgnore As TurningControls.StandardButton
End Class
