<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPM_TestSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPM_TestSelection))
        Me.btnCancel = New CYVIRO.TTButton()
        Me.btnApply = New CYVIRO.TTButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdoClassroom = New System.Windows.Forms.RadioButton()
        Me.rdoDistrict = New System.Windows.Forms.RadioButton()
        Me.grpDistrictInfo = New CYVIRO.TTGroupBox()
        Me.lstTests = New System.Windows.Forms.ListBox()
        Me.lstGradeLevels = New System.Windows.Forms.ListBox()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSelectGradeLevel = New System.Windows.Forms.Label()
        Me.lblSelectSubject = New System.Windows.Forms.Label()
        Me.grpDistrictInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AntiAlias = False
        Me.btnCancel.AsHyperlink = False
        Me.btnCancel.AutoAdjustImageColor = True
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.ButtonAlpha = 255
        Me.btnCancel.CornerRadius = 7
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnCancel.DrawBGColor = False
        Me.btnCancel.DropDownContextMenuStrip = Nothing
        Me.btnCancel.Highlight = True
        Me.btnCancel.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnCancel.Image = Nothing
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Selected = False
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Toggleable = False
        Me.btnCancel.UseDarkStyle = False
        Me.btnCancel.UseTPStyle = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.AntiAlias = False
        Me.btnApply.AsHyperlink = False
        Me.btnApply.AutoAdjustImageColor = True
        Me.btnApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnApply.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnApply.ButtonAlpha = 255
        Me.btnApply.CornerRadius = 7
        Me.btnApply.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Gray
        Me.btnApply.DrawBGColor = False
        Me.btnApply.DropDownContextMenuStrip = Nothing
        Me.btnApply.Highlight = True
        Me.btnApply.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnApply.Image = Nothing
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Selected = False
        Me.btnApply.ShowFocus = True
        Me.btnApply.Toggleable = False
        Me.btnApply.UseDarkStyle = False
        Me.btnApply.UseTPStyle = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'rdoClassroom
        '
        resources.ApplyResources(Me.rdoClassroom, "rdoClassroom")
        Me.rdoClassroom.Checked = True
        Me.rdoClassroom.Name = "rdoClassroom"
        Me.rdoClassroom.TabStop = True
        Me.rdoClassroom.UseVisualStyleBackColor = True
        '
        'rdoDistrict
        '
        resources.ApplyResources(Me.rdoDistrict, "rdoDistrict")
        Me.rdoDistrict.Name = "rdoDistrict"
        Me.rdoDistrict.UseVisualStyleBackColor = True
        '
        'grpDistrictInfo
        '
        resources.ApplyResources(Me.grpDistrictInfo, "grpDistrictInfo")
        Me.grpDistrictInfo.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpDistrictInfo.BorderThickness = 1
        Me.grpDistrictInfo.BoxColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.grpDistrictInfo.Controls.Add(Me.lstTests)
        Me.grpDistrictInfo.Controls.Add(Me.lstGradeLevels)
        Me.grpDistrictInfo.Controls.Add(Me.cboSubject)
        Me.grpDistrictInfo.Controls.Add(Me.Label2)
        Me.grpDistrictInfo.Controls.Add(Me.lblSelectGradeLevel)
        Me.grpDistrictInfo.Controls.Add(Me.lblSelectSubject)
        Me.grpDistrictInfo.CornerRadius = 12
        Me.grpDistrictInfo.DrawGradientBox = False
        Me.grpDistrictInfo.GradientColor1 = System.Drawing.Color.Empty
        Me.grpDistrictInfo.GradientColor2 = System.Drawing.Color.Empty
        Me.grpDistrictInfo.Name = "grpDistrictInfo"
        Me.grpDistrictInfo.TabStop = False
        Me.grpDistrictInfo.TextBackColor = System.Drawing.Color.White
        Me.grpDistrictInfo.TitleInBorder = False
        '
        'lstTests
        '
        Me.lstTests.FormattingEnabled = True
        resources.ApplyResources(Me.lstTests, "lstTests")
        Me.lstTests.Name = "lstTests"
        '
        'lstGradeLevels
        '
        Me.lstGradeLevels.FormattingEnabled = True
        resources.ApplyResources(Me.lstGradeLevels, "lstGradeLevels")
        Me.lstGradeLevels.Name = "lstGradeLevels"
        Me.lstGradeLevels.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.FormattingEnabled = True
        resources.ApplyResources(Me.cboSubject, "cboSubject")
        Me.cboSubject.Name = "cboSubject"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblSelectGradeLevel
        '
        Me.lblSelectGradeLevel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblSelectGradeLevel, "lblSelectGradeLevel")
        Me.lblSelectGradeLevel.Name = "lblSelectGradeLevel"
        '
        'lblSelectSubject
        '
        Me.lblSelectSubject.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblSelectSubject, "lblSelectSubject")
        Me.lblSelectSubject.Name = "lblSelectSubject"
        '
        'frmPM_TestSelection
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.grpDistrictInfo)
        Me.Controls.Add(Me.rdoDistrict)
        Me.Controls.Add(Me.rdoClassroom)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPM_TestSelection"
        Me.grpDistrictInfo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents btnApply As CYVIRO.TTButton
    Friend WithEvents Label1 As Label
    Friend WithEvents rdoClassroom As RadioButton
    Friend WithEvents rdoDistrict As RadioButton
    Friend WithEvents grpDistrictInfo As CYVIRO.TTGroupBox
    Friend WithEvents lstTests As ListBox
    Friend WithEvents lstGradeLevels As ListBox
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents lblSelectGradeLevel As Label
    Friend WithEvents lblSelectSubject As Label
End Class
