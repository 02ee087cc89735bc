<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.btnLoadRTF = New System.Windows.Forms.Button()
        Me.ofdRTF = New System.Windows.Forms.OpenFileDialog()
        Me.cboQuestions = New System.Windows.Forms.ComboBox()
        Me.oBrowser = New System.Windows.Forms.WebBrowser()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtProperties = New System.Windows.Forms.TextBox()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.oWorker = New System.ComponentModel.BackgroundWorker()
        Me.pnlTop.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnLoadRTF
        '
        Me.btnLoadRTF.Location = New System.Drawing.Point(12, 12)
        Me.btnLoadRTF.Name = "btnLoadRTF"
        Me.btnLoadRTF.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadRTF.TabIndex = 0
        Me.btnLoadRTF.Text = "Load RTF"
        Me.btnLoadRTF.UseVisualStyleBackColor = True
        '
        'ofdRTF
        '
        Me.ofdRTF.Filter = "RTF Files|*.rtf"
        '
        'cboQuestions
        '
        Me.cboQuestions.FormattingEnabled = True
        Me.cboQuestions.Location = New System.Drawing.Point(93, 14)
        Me.cboQuestions.Name = "cboQuestions"
        Me.cboQuestions.Size = New System.Drawing.Size(454, 21)
        Me.cboQuestions.TabIndex = 1
        '
        'oBrowser
        '
        Me.oBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oBrowser.Location = New System.Drawing.Point(0, 57)
        Me.oBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.oBrowser.Name = "oBrowser"
        Me.oBrowser.Size = New System.Drawing.Size(551, 514)
        Me.oBrowser.TabIndex = 2
        '
        'pnlTop
        '
        Me.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTop.Controls.Add(Me.btnSave)
        Me.pnlTop.Controls.Add(Me.btnLoadRTF)
        Me.pnlTop.Controls.Add(Me.cboQuestions)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(751, 57)
        Me.pnlTop.TabIndex = 3
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(663, 14)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save TQZ"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'txtProperties
        '
        Me.txtProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProperties.Location = New System.Drawing.Point(13, 0)
        Me.txtProperties.Multiline = True
        Me.txtProperties.Name = "txtProperties"
        Me.txtProperties.Size = New System.Drawing.Size(182, 512)
        Me.txtProperties.TabIndex = 4
        '
        'pnlRight
        '
        Me.pnlRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRight.Controls.Add(Me.txtProperties)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(551, 57)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(200, 514)
        Me.pnlRight.TabIndex = 7
        '
        'oWorker
        '
        Me.oWorker.WorkerReportsProgress = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(751, 571)
        Me.Controls.Add(Me.oBrowser)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlTop)
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "frmMain"
        Me.Text = "Form1"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlRight.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnLoadRTF As System.Windows.Forms.Button
    Friend WithEvents ofdRTF As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cboQuestions As System.Windows.Forms.ComboBox
    Friend WithEvents oBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents txtProperties As System.Windows.Forms.TextBox
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents oWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnSave As System.Windows.Forms.Button

End Class
