<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRWWLicense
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRWWLicense))
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnDecline = New System.Windows.Forms.Button
        Me.pnlBrowser = New System.Windows.Forms.Panel
        Me.webBrowser = New System.Windows.Forms.WebBrowser
        Me.chkAgree = New System.Windows.Forms.CheckBox
        Me.chkTerms = New System.Windows.Forms.CheckBox
        Me.chkPrivacy = New System.Windows.Forms.CheckBox
        Me.lblHeader = New System.Windows.Forms.Label
        Me.pnlBrowser.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAccept
        '
        resources.ApplyResources(Me.btnAccept, "btnAccept")
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnDecline
        '
        resources.ApplyResources(Me.btnDecline, "btnDecline")
        Me.btnDecline.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDecline.Name = "btnDecline"
        Me.btnDecline.UseVisualStyleBackColor = True
        '
        'pnlBrowser
        '
        resources.ApplyResources(Me.pnlBrowser, "pnlBrowser")
        Me.pnlBrowser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBrowser.Controls.Add(Me.webBrowser)
        Me.pnlBrowser.Name = "pnlBrowser"
        '
        'webBrowser
        '
        resources.ApplyResources(Me.webBrowser, "webBrowser")
        Me.webBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webBrowser.Name = "webBrowser"
        '
        'chkAgree
        '
        resources.ApplyResources(Me.chkAgree, "chkAgree")
        Me.chkAgree.Name = "chkAgree"
        Me.chkAgree.UseVisualStyleBackColor = True
        '
        'chkTerms
        '
        resources.ApplyResources(Me.chkTerms, "chkTerms")
        Me.chkTerms.Name = "chkTerms"
        Me.chkTerms.UseVisualStyleBackColor = True
        '
        'chkPrivacy
        '
        resources.ApplyResources(Me.chkPrivacy, "chkPrivacy")
        Me.chkPrivacy.Name = "chkPrivacy"
        Me.chkPrivacy.UseVisualStyleBackColor = True
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.lblHeader.Name = "lblHeader"
        '
        'frmRWWLicense
        '
        Me.AcceptButton = Me.btnAccept
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.CancelButton = Me.btnDecline
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnDecline)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.pnlBrowser)
        Me.Controls.Add(Me.chkPrivacy)
        Me.Controls.Add(Me.chkAgree)
        Me.Controls.Add(Me.chkTerms)
        Me.Name = "frmRWWLicense"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.pnlBrowser.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnDecline As System.Windows.Forms.Button
    Friend WithEvents chkAgree As System.Windows.Forms.CheckBox
    Friend WithEvents webBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents chkTerms As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrivacy As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBrowser As System.Windows.Forms.Panel
End Class
