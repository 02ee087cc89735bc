<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVersionAdd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVersionAdd))
        Me.lblCode = New CYVIRO.TTLabel
        Me.txtCode = New CYVIRO.TTNumericBox
        Me.optNewQuestions = New System.Windows.Forms.RadioButton
        Me.optExistingQuestions = New System.Windows.Forms.RadioButton
        Me.pnlExisting = New System.Windows.Forms.Panel
        Me.btnDeselectAll = New CYVIRO.TTButton
        Me.btnSelectAll = New CYVIRO.TTButton
        Me.lstvQuestions = New System.Windows.Forms.ListView
        Me.chkRandomizeAnswers = New System.Windows.Forms.CheckBox
        Me.chkRandomizeQuestions = New System.Windows.Forms.CheckBox
        Me.lblQuestions = New CYVIRO.TTLabel
        Me.pnlNewQuestions = New System.Windows.Forms.Panel
        Me.cboDefaultType = New System.Windows.Forms.ComboBox
        Me.txtNumber = New CYVIRO.TTNumericBox
        Me.lblDefaultType = New CYVIRO.TTLabel
        Me.lblNumber = New CYVIRO.TTLabel
        Me.btnCancel = New CYVIRO.TTButton
        Me.btnOK = New CYVIRO.TTButton
        Me.lblExample = New System.Windows.Forms.Label
        Me.pnlExisting.SuspendLayout()
        Me.pnlNewQuestions.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCode
        '
        Me.lblCode.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblCode, "lblCode")
        Me.lblCode.Name = "lblCode"
        '
        'txtCode
        '
        Me.txtCode.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.txtCode, "txtCode")
        Me.txtCode.Maximum = 999
        Me.txtCode.Minimum = 0
        Me.txtCode.Name = "txtCode"
        Me.txtCode.RemoveLeadingZeroes = False
        Me.txtCode.UsePlaceHolder = True
        Me.txtCode.ValidateOnEnter = False
        '
        'optNewQuestions
        '
        resources.ApplyResources(Me.optNewQuestions, "optNewQuestions")
        Me.optNewQuestions.ForeColor = System.Drawing.Color.Black
        Me.optNewQuestions.Name = "optNewQuestions"
        Me.optNewQuestions.TabStop = True
        Me.optNewQuestions.UseVisualStyleBackColor = True
        '
        'optExistingQuestions
        '
        resources.ApplyResources(Me.optExistingQuestions, "optExistingQuestions")
        Me.optExistingQuestions.ForeColor = System.Drawing.Color.Black
        Me.optExistingQuestions.Name = "optExistingQuestions"
        Me.optExistingQuestions.TabStop = True
        Me.optExistingQuestions.UseVisualStyleBackColor = True
        '
        'pnlExisting
        '
        Me.pnlExisting.BackColor = System.Drawing.Color.Transparent
        Me.pnlExisting.Controls.Add(Me.btnDeselectAll)
        Me.pnlExisting.Controls.Add(Me.btnSelectAll)
        Me.pnlExisting.Controls.Add(Me.lstvQuestions)
        Me.pnlExisting.Controls.Add(Me.chkRandomizeAnswers)
        Me.pnlExisting.Controls.Add(Me.chkRandomizeQuestions)
        Me.pnlExisting.Controls.Add(Me.lblQuestions)
        resources.ApplyResources(Me.pnlExisting, "pnlExisting")
        Me.pnlExisting.Name = "pnlExisting"
        '
        'btnDeselectAll
        '
        resources.ApplyResources(Me.btnDeselectAll, "btnDeselectAll")
        Me.btnDeselectAll.AntiAlias = False
        Me.btnDeselectAll.AsHyperlink = False
        Me.btnDeselectAll.AutoAdjustImageColor = True
        Me.btnDeselectAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnDeselectAll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDeselectAll.ButtonAlpha = 255
        Me.btnDeselectAll.CornerRadius = 7
        Me.btnDeselectAll.DefaultImageColor = CYVIRO.Common.DefaultImageColor.DarkGray
        Me.btnDeselectAll.DrawBGColor = False
        Me.btnDeselectAll.DropDownContextMenuStrip = Nothing
        Me.btnDeselectAll.Highlight = True
        Me.btnDeselectAll.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnDeselectAll.Image = Nothing
        Me.btnDeselectAll.Name = "btnDeselectAll"
        Me.btnDeselectAll.Selected = False
        Me.btnDeselectAll.ShowFocus = True
        Me.btnDeselectAll.Toggleable = False
        Me.btnDeselectAll.UseDarkStyle = True
        Me.btnDeselectAll.UseTPStyle = True
        '
        'btnSelectAll
        '
        resources.ApplyResources(Me.btnSelectAll, "btnSelectAll")
        Me.btnSelectAll.AntiAlias = False
        Me.btnSelectAll.AsHyperlink = False
        Me.btnSelectAll.AutoAdjustImageColor = True
        Me.btnSelectAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelectAll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSelectAll.ButtonAlpha = 255
        Me.btnSelectAll.CornerRadius = 7
        Me.btnSelectAll.DefaultImageColor = CYVIRO.Common.DefaultImageColor.DarkGray
        Me.btnSelectAll.DrawBGColor = False
        Me.btnSelectAll.DropDownContextMenuStrip = Nothing
        Me.btnSelectAll.Highlight = True
        Me.btnSelectAll.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSelectAll.Image = Nothing
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Selected = False
        Me.btnSelectAll.ShowFocus = True
        Me.btnSelectAll.Toggleable = False
        Me.btnSelectAll.UseDarkStyle = True
        Me.btnSelectAll.UseTPStyle = True
        '
        'lstvQuestions
        '
        Me.lstvQuestions.CheckBoxes = True
        Me.lstvQuestions.FullRowSelect = True
        Me.lstvQuestions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        resources.ApplyResources(Me.lstvQuestions, "lstvQuestions")
        Me.lstvQuestions.Name = "lstvQuestions"
        Me.lstvQuestions.ShowItemToolTips = True
        Me.lstvQuestions.UseCompatibleStateImageBehavior = False
        Me.lstvQuestions.View = System.Windows.Forms.View.Details
        '
        'chkRandomizeAnswers
        '
        resources.ApplyResources(Me.chkRandomizeAnswers, "chkRandomizeAnswers")
        Me.chkRandomizeAnswers.Checked = True
        Me.chkRandomizeAnswers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRandomizeAnswers.ForeColor = System.Drawing.Color.Black
        Me.chkRandomizeAnswers.Name = "chkRandomizeAnswers"
        Me.chkRandomizeAnswers.UseVisualStyleBackColor = True
        '
        'chkRandomizeQuestions
        '
        resources.ApplyResources(Me.chkRandomizeQuestions, "chkRandomizeQuestions")
        Me.chkRandomizeQuestions.Checked = True
        Me.chkRandomizeQuestions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRandomizeQuestions.ForeColor = System.Drawing.Color.Black
        Me.chkRandomizeQuestions.Name = "chkRandomizeQuestions"
        Me.chkRandomizeQuestions.UseVisualStyleBackColor = True
        '
        'lblQuestions
        '
        resources.ApplyResources(Me.lblQuestions, "lblQuestions")
        Me.lblQuestions.ForeColor = System.Drawing.Color.Black
        Me.lblQuestions.Name = "lblQuestions"
        '
        'pnlNewQuestions
        '
        Me.pnlNewQuestions.BackColor = System.Drawing.Color.Transparent
        Me.pnlNewQuestions.Controls.Add(Me.cboDefaultType)
        Me.pnlNewQuestions.Controls.Add(Me.txtNumber)
        Me.pnlNewQuestions.Controls.Add(Me.lblDefaultType)
        Me.pnlNewQuestions.Controls.Add(Me.lblNumber)
        resources.ApplyResources(Me.pnlNewQuestions, "pnlNewQuestions")
        Me.pnlNewQuestions.Name = "pnlNewQuestions"
        '
        'cboDefaultType
        '
        Me.cboDefaultType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefaultType.FormattingEnabled = True
        resources.ApplyResources(Me.cboDefaultType, "cboDefaultType")
        Me.cboDefaultType.Name = "cboDefaultType"
        '
        'txtNumber
        '
        Me.txtNumber.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.txtNumber, "txtNumber")
        Me.txtNumber.Minimum = 0
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.RemoveLeadingZeroes = True
        Me.txtNumber.UsePlaceHolder = True
        Me.txtNumber.ValidateOnEnter = False
        '
        'lblDefaultType
        '
        Me.lblDefaultType.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblDefaultType, "lblDefaultType")
        Me.lblDefaultType.Name = "lblDefaultType"
        '
        'lblNumber
        '
        Me.lblNumber.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblNumber, "lblNumber")
        Me.lblNumber.Name = "lblNumber"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.DarkGray
        Me.btnCancel.DrawBGColor = False
        Me.btnCancel.DropDownContextMenuStrip = Nothing
        Me.btnCancel.Highlight = True
        Me.btnCancel.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCancel.Image = Nothing
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Selected = False
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Toggleable = False
        Me.btnCancel.UseDarkStyle = True
        Me.btnCancel.UseTPStyle = True
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.AntiAlias = False
        Me.btnOK.AsHyperlink = False
        Me.btnOK.AutoAdjustImageColor = True
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnOK.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnOK.ButtonAlpha = 255
        Me.btnOK.CornerRadius = 7
        Me.btnOK.DefaultImageColor = CYVIRO.Common.DefaultImageColor.DarkGray
        Me.btnOK.DrawBGColor = False
        Me.btnOK.DropDownContextMenuStrip = Nothing
        Me.btnOK.Highlight = True
        Me.btnOK.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnOK.Image = Nothing
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Selected = False
        Me.btnOK.ShowFocus = True
        Me.btnOK.Toggleable = False
        Me.btnOK.UseDarkStyle = True
        Me.btnOK.UseTPStyle = True
        '
        'lblExample
        '
        resources.ApplyResources(Me.lblExample, "lblExample")
        Me.lblExample.ForeColor = System.Drawing.Color.Black
        Me.lblExample.Name = "lblExample"
        '
        'frmVersionAdd
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblExample)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlNewQuestions)
        Me.Controls.Add(Me.pnlExisting)
        Me.Controls.Add(Me.optExistingQuestions)
        Me.Controls.Add(Me.optNewQuestions)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.lblCode)
        Me.DrawGlossGradient = False
        Me.InvertDrawGradientFill = True
        Me.Name = "frmVersionAdd"
        Me.pnlExisting.ResumeLayout(False)
        Me.pnlExisting.PerformLayout()
        Me.pnlNewQuestions.ResumeLayout(False)
        Me.pnlNewQuestions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCode As CYVIRO.TTLabel
    Friend WithEvents txtCode As CYVIRO.TTNumericBox
    Friend WithEvents optNewQuestions As System.Windows.Forms.RadioButton
    Friend WithEvents optExistingQuestions As System.Windows.Forms.RadioButton
    Friend WithEvents pnlExisting As System.Windows.Forms.Panel
    Friend WithEvents chkRandomizeAnswers As System.Windows.Forms.CheckBox
    Friend WithEvents chkRandomizeQuestions As System.Windows.Forms.CheckBox
    Friend WithEvents lblQuestions As CYVIRO.TTLabel
    Friend WithEvents pnlNewQuestions As System.Windows.Forms.Panel
    Friend WithEvents cboDefaultType As System.Windows.Forms.ComboBox
    Friend WithEvents txtNumber As CYVIRO.TTNumericBox
    Friend WithEvents lblDefaultType As CYVIRO.TTLabel
    Friend WithEvents lblNumber As CYVIRO.TTLabel
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnOK As CYVIRO.TTButton
    Friend WithEvents lstvQuestions As System.Windows.Forms.ListView
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents btnDeselectAll As CYVIRO.TTButton
    Friend WithEvents btnSelectAll As CYVIRO.TTButton
End Class
