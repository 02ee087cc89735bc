<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdates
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdates))
        Me.pnlHasUpdate = New System.Windows.Forms.Panel
        Me.chkAutomaticUpdates1 = New System.Windows.Forms.CheckBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnLater = New System.Windows.Forms.Button
        Me.btnSkip = New System.Windows.Forms.Button
        Me.pnlDetails = New System.Windows.Forms.Panel
        Me.oDetails = New System.Windows.Forms.WebBrowser
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblNewVersion = New System.Windows.Forms.Label
        Me.lblCurrentVersion = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlCheckingUpdate = New System.Windows.Forms.Panel
        Me.chkAutomaticUpdates2 = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.tmrClose = New System.Windows.Forms.Timer(Me.components)
        Me.UpdateController1 = New Kjs.AppLife.Update.Controller.UpdateController(Me.components)
        Me.pnlHasUpdate.SuspendLayout()
        Me.pnlDetails.SuspendLayout()
        Me.pnlCheckingUpdate.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHasUpdate
        '
        Me.pnlHasUpdate.Controls.Add(Me.chkAutomaticUpdates1)
        Me.pnlHasUpdate.Controls.Add(Me.btnUpdate)
        Me.pnlHasUpdate.Controls.Add(Me.btnLater)
        Me.pnlHasUpdate.Controls.Add(Me.btnSkip)
        Me.pnlHasUpdate.Controls.Add(Me.pnlDetails)
        Me.pnlHasUpdate.Controls.Add(Me.Label2)
        Me.pnlHasUpdate.Controls.Add(Me.lblNewVersion)
        Me.pnlHasUpdate.Controls.Add(Me.lblCurrentVersion)
        Me.pnlHasUpdate.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.pnlHasUpdate, "pnlHasUpdate")
        Me.pnlHasUpdate.Name = "pnlHasUpdate"
        '
        'chkAutomaticUpdates1
        '
        resources.ApplyResources(Me.chkAutomaticUpdates1, "chkAutomaticUpdates1")
        Me.chkAutomaticUpdates1.Name = "chkAutomaticUpdates1"
        Me.chkAutomaticUpdates1.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        resources.ApplyResources(Me.btnUpdate, "btnUpdate")
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnLater
        '
        resources.ApplyResources(Me.btnLater, "btnLater")
        Me.btnLater.Name = "btnLater"
        Me.btnLater.UseVisualStyleBackColor = True
        '
        'btnSkip
        '
        resources.ApplyResources(Me.btnSkip, "btnSkip")
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.UseVisualStyleBackColor = True
        '
        'pnlDetails
        '
        resources.ApplyResources(Me.pnlDetails, "pnlDetails")
        Me.pnlDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDetails.Controls.Add(Me.oDetails)
        Me.pnlDetails.Name = "pnlDetails"
        '
        'oDetails
        '
        resources.ApplyResources(Me.oDetails, "oDetails")
        Me.oDetails.Name = "oDetails"
        Me.oDetails.ScrollBarsEnabled = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblNewVersion
        '
        resources.ApplyResources(Me.lblNewVersion, "lblNewVersion")
        Me.lblNewVersion.Name = "lblNewVersion"
        '
        'lblCurrentVersion
        '
        resources.ApplyResources(Me.lblCurrentVersion, "lblCurrentVersion")
        Me.lblCurrentVersion.Name = "lblCurrentVersion"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'pnlCheckingUpdate
        '
        Me.pnlCheckingUpdate.Controls.Add(Me.chkAutomaticUpdates2)
        Me.pnlCheckingUpdate.Controls.Add(Me.btnCancel)
        Me.pnlCheckingUpdate.Controls.Add(Me.lblMessage)
        resources.ApplyResources(Me.pnlCheckingUpdate, "pnlCheckingUpdate")
        Me.pnlCheckingUpdate.Name = "pnlCheckingUpdate"
        '
        'chkAutomaticUpdates2
        '
        resources.ApplyResources(Me.chkAutomaticUpdates2, "chkAutomaticUpdates2")
        Me.chkAutomaticUpdates2.Name = "chkAutomaticUpdates2"
        Me.chkAutomaticUpdates2.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        '
        'tmrClose
        '
        Me.tmrClose.Interval = 1500
        '
        'UpdateController1
        '
        Me.UpdateController1.ApplicationId = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.UpdateController1.BypassProxyOnLocal = True
        Me.UpdateController1.PublicKeyToken = resources.GetString("UpdateController1.PublicKeyToken")
        Me.UpdateController1.UpdateLocation = "http://updates.example/updates/applife/"
        Me.UpdateController1.UseHostAssemblyVersion = True
        '
        'frmUpdates
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlCheckingUpdate)
        Me.Controls.Add(Me.pnlHasUpdate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdates"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.pnlHasUpdate.ResumeLayout(False)
        Me.pnlHasUpdate.PerformLayout()
        Me.pnlDetails.ResumeLayout(False)
        Me.pnlCheckingUpdate.ResumeLayout(False)
        Me.pnlCheckingUpdate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlCheckingUpdate As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents pnlHasUpdate As System.Windows.Forms.Panel
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnLater As System.Windows.Forms.Button
    Friend WithEvents btnSkip As System.Windows.Forms.Button
    Friend WithEvents pnlDetails As System.Windows.Forms.Panel
    Friend WithEvents oDetails As System.Windows.Forms.WebBrowser
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblNewVersion As System.Windows.Forms.Label
    Friend WithEvents lblCurrentVersion As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tmrClose As System.Windows.Forms.Timer
    Friend WithEvents chkAutomaticUpdates1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutomaticUpdates2 As System.Windows.Forms.CheckBox
    Friend WithEvents UpdateController1 As Kjs.AppLife.Update.Controller.UpdateController
End Class
