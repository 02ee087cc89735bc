<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParser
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlConverting = New System.Windows.Forms.Panel
        Me.lblDetails = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.prbarProgress = New System.Windows.Forms.ProgressBar
        Me.pnlError = New System.Windows.Forms.Panel
        Me.lblFailureDetails = New System.Windows.Forms.Label
        Me.lblFailure = New System.Windows.Forms.Label
        Me.pnlSuccess = New System.Windows.Forms.Panel
        Me.lblConversionDetails = New System.Windows.Forms.Label
        Me.lblSuccess = New System.Windows.Forms.Label
        Me.oWorker = New System.ComponentModel.BackgroundWorker
        Me.oBrowser = New System.Windows.Forms.WebBrowser
        Me.pnlConverting.SuspendLayout()
        Me.pnlError.SuspendLayout()
        Me.pnlSuccess.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.AutoSize = True
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(327, 367)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlConverting
        '
        Me.pnlConverting.BackColor = System.Drawing.Color.White
        Me.pnlConverting.Controls.Add(Me.lblDetails)
        Me.pnlConverting.Controls.Add(Me.lblStatus)
        Me.pnlConverting.Controls.Add(Me.prbarProgress)
        Me.pnlConverting.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlConverting.Location = New System.Drawing.Point(0, 0)
        Me.pnlConverting.Name = "pnlConverting"
        Me.pnlConverting.Size = New System.Drawing.Size(414, 107)
        Me.pnlConverting.TabIndex = 4
        '
        'lblDetails
        '
        Me.lblDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDetails.Location = New System.Drawing.Point(22, 61)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.Size = New System.Drawing.Size(370, 39)
        Me.lblDetails.TabIndex = 5
        Me.lblDetails.Text = "Details"
        Me.lblDetails.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(25, 6)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(367, 26)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Current Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'prbarProgress
        '
        Me.prbarProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prbarProgress.Location = New System.Drawing.Point(25, 35)
        Me.prbarProgress.Name = "prbarProgress"
        Me.prbarProgress.Size = New System.Drawing.Size(367, 23)
        Me.prbarProgress.TabIndex = 3
        '
        'pnlError
        '
        Me.pnlError.BackColor = System.Drawing.Color.White
        Me.pnlError.Controls.Add(Me.lblFailureDetails)
        Me.pnlError.Controls.Add(Me.lblFailure)
        Me.pnlError.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlError.Location = New System.Drawing.Point(0, 107)
        Me.pnlError.Name = "pnlError"
        Me.pnlError.Size = New System.Drawing.Size(414, 100)
        Me.pnlError.TabIndex = 5
        Me.pnlError.Visible = False
        '
        'lblFailureDetails
        '
        Me.lblFailureDetails.Location = New System.Drawing.Point(22, 32)
        Me.lblFailureDetails.Name = "lblFailureDetails"
        Me.lblFailureDetails.Size = New System.Drawing.Size(375, 71)
        Me.lblFailureDetails.TabIndex = 7
        '
        'lblFailure
        '
        Me.lblFailure.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFailure.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFailure.Location = New System.Drawing.Point(12, 12)
        Me.lblFailure.Name = "lblFailure"
        Me.lblFailure.Size = New System.Drawing.Size(367, 20)
        Me.lblFailure.TabIndex = 6
        Me.lblFailure.Text = "Conversion Failed"
        '
        'pnlSuccess
        '
        Me.pnlSuccess.BackColor = System.Drawing.Color.White
        Me.pnlSuccess.Controls.Add(Me.lblConversionDetails)
        Me.pnlSuccess.Controls.Add(Me.lblSuccess)
        Me.pnlSuccess.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSuccess.Location = New System.Drawing.Point(0, 207)
        Me.pnlSuccess.Name = "pnlSuccess"
        Me.pnlSuccess.Size = New System.Drawing.Size(414, 108)
        Me.pnlSuccess.TabIndex = 6
        Me.pnlSuccess.Visible = False
        '
        'lblConversionDetails
        '
        Me.lblConversionDetails.Location = New System.Drawing.Point(22, 29)
        Me.lblConversionDetails.Name = "lblConversionDetails"
        Me.lblConversionDetails.Size = New System.Drawing.Size(375, 79)
        Me.lblConversionDetails.TabIndex = 6
        '
        'lblSuccess
        '
        Me.lblSuccess.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSuccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSuccess.Location = New System.Drawing.Point(12, 3)
        Me.lblSuccess.Name = "lblSuccess"
        Me.lblSuccess.Size = New System.Drawing.Size(367, 20)
        Me.lblSuccess.TabIndex = 5
        Me.lblSuccess.Text = "Successful Conversion"
        '
        'oWorker
        '
        Me.oWorker.WorkerReportsProgress = True
        '
        'oBrowser
        '
        Me.oBrowser.Location = New System.Drawing.Point(16, 331)
        Me.oBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.oBrowser.Name = "oBrowser"
        Me.oBrowser.Size = New System.Drawing.Size(250, 232)
        Me.oBrowser.TabIndex = 7
        '
        'frmParser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(414, 402)
        Me.Controls.Add(Me.oBrowser)
        Me.Controls.Add(Me.pnlSuccess)
        Me.Controls.Add(Me.pnlError)
        Me.Controls.Add(Me.pnlConverting)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParser"
        Me.Text = "Quizware RTF Parser"
        Me.pnlConverting.ResumeLayout(False)
        Me.pnlError.ResumeLayout(False)
        Me.pnlSuccess.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlConverting As System.Windows.Forms.Panel
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents prbarProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlError As System.Windows.Forms.Panel
    Friend WithEvents pnlSuccess As System.Windows.Forms.Panel
    Friend WithEvents lblConversionDetails As System.Windows.Forms.Label
    Friend WithEvents lblSuccess As System.Windows.Forms.Label
    Friend WithEvents oWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents oBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents lblFailureDetails As System.Windows.Forms.Label
    Friend WithEvents lblFailure As System.Windows.Forms.Label
End Class
