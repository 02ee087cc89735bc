<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProxySettings
    Inherits CYVIRO.TTForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProxySettings))
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.btnDone = New System.Windows.Forms.Button
        Me.btnTest = New System.Windows.Forms.Button
        Me.grpSettings = New System.Windows.Forms.GroupBox
        Me.chkAuth = New System.Windows.Forms.CheckBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblAddress = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.grpAuth = New System.Windows.Forms.GroupBox
        Me.txtdomain = New System.Windows.Forms.TextBox
        Me.txtpass = New System.Windows.Forms.TextBox
        Me.txtuser = New System.Windows.Forms.TextBox
        Me.radManual = New System.Windows.Forms.RadioButton
        Me.radAuto = New System.Windows.Forms.RadioButton
        Me.grpSettings.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpAuth.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ImageKey = Nothing
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ImageKey = Nothing
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ImageKey = Nothing
        Me.Label1.Name = "Label1"
        '
        'txtAddress
        '
        resources.ApplyResources(Me.txtAddress, "txtAddress")
        Me.txtAddress.Name = "txtAddress"
        '
        'btnDone
        '
        resources.ApplyResources(Me.btnDone, "btnDone")
        Me.btnDone.ImageKey = Nothing
        Me.btnDone.Name = "btnDone"
        '
        'btnTest
        '
        resources.ApplyResources(Me.btnTest, "btnTest")
        Me.btnTest.ImageKey = Nothing
        Me.btnTest.Name = "btnTest"
        '
        'grpSettings
        '
        resources.ApplyResources(Me.grpSettings, "grpSettings")
        Me.grpSettings.Controls.Add(Me.txtAddress)
        Me.grpSettings.Controls.Add(Me.chkAuth)
        Me.grpSettings.Controls.Add(Me.lblPort)
        Me.grpSettings.Controls.Add(Me.txtPort)
        Me.grpSettings.Controls.Add(Me.lblAddress)
        Me.grpSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSettings.Name = "grpSettings"
        Me.grpSettings.TabStop = False
        '
        'chkAuth
        '
        resources.ApplyResources(Me.chkAuth, "chkAuth")
        Me.chkAuth.ImageKey = Nothing
        Me.chkAuth.Name = "chkAuth"
        '
        'lblPort
        '
        resources.ApplyResources(Me.lblPort, "lblPort")
        Me.lblPort.ImageKey = Nothing
        Me.lblPort.Name = "lblPort"
        '
        'txtPort
        '
        resources.ApplyResources(Me.txtPort, "txtPort")
        Me.txtPort.Name = "txtPort"
        '
        'lblAddress
        '
        resources.ApplyResources(Me.lblAddress, "lblAddress")
        Me.lblAddress.ImageKey = Nothing
        Me.lblAddress.Name = "lblAddress"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.btnDone)
        Me.Panel1.Controls.Add(Me.grpAuth)
        Me.Panel1.Controls.Add(Me.btnTest)
        Me.Panel1.Controls.Add(Me.radManual)
        Me.Panel1.Controls.Add(Me.radAuto)
        Me.Panel1.Controls.Add(Me.grpSettings)
        Me.Panel1.Name = "Panel1"
        '
        'grpAuth
        '
        resources.ApplyResources(Me.grpAuth, "grpAuth")
        Me.grpAuth.Controls.Add(Me.Label3)
        Me.grpAuth.Controls.Add(Me.Label2)
        Me.grpAuth.Controls.Add(Me.Label1)
        Me.grpAuth.Controls.Add(Me.txtdomain)
        Me.grpAuth.Controls.Add(Me.txtpass)
        Me.grpAuth.Controls.Add(Me.txtuser)
        Me.grpAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAuth.Name = "grpAuth"
        Me.grpAuth.TabStop = False
        '
        'txtdomain
        '
        resources.ApplyResources(Me.txtdomain, "txtdomain")
        Me.txtdomain.Name = "txtdomain"
        '
        'txtpass
        '
        resources.ApplyResources(Me.txtpass, "txtpass")
        Me.txtpass.Name = "txtpass"
        '
        'txtuser
        '
        resources.ApplyResources(Me.txtuser, "txtuser")
        Me.txtuser.Name = "txtuser"
        '
        'radManual
        '
        resources.ApplyResources(Me.radManual, "radManual")
        Me.radManual.ForeColor = System.Drawing.SystemColors.Highlight
        Me.radManual.ImageKey = Nothing
        Me.radManual.Name = "radManual"
        '
        'radAuto
        '
        resources.ApplyResources(Me.radAuto, "radAuto")
        Me.radAuto.Checked = True
        Me.radAuto.ForeColor = System.Drawing.SystemColors.Highlight
        Me.radAuto.ImageKey = Nothing
        Me.radAuto.Name = "radAuto"
        Me.radAuto.TabStop = True
        '
        'frmProxySettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmProxySettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.grpSettings.ResumeLayout(False)
        Me.grpSettings.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.grpAuth.ResumeLayout(False)
        Me.grpAuth.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents grpSettings As System.Windows.Forms.GroupBox
    Friend WithEvents chkAuth As System.Windows.Forms.CheckBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grpAuth As System.Windows.Forms.GroupBox
    Friend WithEvents txtdomain As System.Windows.Forms.TextBox
    Friend WithEvents txtpass As System.Windows.Forms.TextBox
    Friend WithEvents txtuser As System.Windows.Forms.TextBox
    Friend WithEvents radManual As System.Windows.Forms.RadioButton
    Friend WithEvents radAuto As System.Windows.Forms.RadioButton
End Class
