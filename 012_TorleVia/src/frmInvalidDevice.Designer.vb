<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmInvalidDevice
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInvalidDevice))
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lstvUsers = New System.Windows.Forms.ListView()
        Me.colDeviceID = New System.Windows.Forms.ColumnHeader()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.btnOK = New TurningControls.StandardButton()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        '
        'lstvUsers
        '
        resources.ApplyResources(Me.lstvUsers, "lstvUsers")
        Me.lstvUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDeviceID, Me.colName})
        Me.lstvUsers.Name = "lstvUsers"
        Me.lstvUsers.UseCompatibleStateImageBehavior = False
        Me.lstvUsers.View = System.Windows.Forms.View.Details
        '
        'colDeviceID
        '
        resources.ApplyResources(Me.colDeviceID, "colDeviceID")
        '
        'colName
        '
        resources.ApplyResources(Me.colName, "colName")
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.ButtonStyle = TurningControls.TurningButtonStyle.Simple
        Me.btnOK.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnOK.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmInvalidDevice
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lstvUsers)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInvalidDevice"
        Me.ShowIcon = False
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblMessage As Label
    Friend WithEvents lstvUsers As ListView
    Friend WithEvents colDeviceID As ColumnHeader
    Friend WithEvents colName As ColumnHeader
    Friend WithEvents btnOK As TurningControls.StandardButton
End Class
