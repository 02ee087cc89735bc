<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBranchingRules
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBranchingRules))
        Me.bOK = New TurningControls.StandardButton()
        Me.bCancel = New TurningControls.StandardButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpCBRules = New System.Windows.Forms.TabPage()
        Me.bOrRule = New TurningControls.StandardButton()
        Me.bAndRule = New TurningControls.StandardButton()
        Me.bRenameRule = New TurningControls.StandardButton()
        Me.cboSlides = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rtbRuleDesc = New System.Windows.Forms.RichTextBox()
        Me.lvCBRules = New System.Windows.Forms.ListView()
        Me.lvchRuleName = New System.Windows.Forms.ColumnHeader()
        Me.bAddRule = New TurningControls.StandardButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bDeleteRule = New TurningControls.StandardButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tmrKeepOnTop = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tpCBRules.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bOK
        '
        Me.bOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        Me.bOK.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bOK.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.bOK.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.bOK.Location = New System.Drawing.Point(526, 9)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(74, 24)
        Me.bOK.TabIndex = 7
        Me.bOK.Text = "Save"
        Me.bOK.UseVisualStyleBackColor = True
        '
        'bCancel
        '
        Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bCancel.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.bCancel.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.bCancel.Location = New System.Drawing.Point(606, 9)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(74, 24)
        Me.bCancel.TabIndex = 6
        Me.bCancel.Text = "Cancel"
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tpCBRules)
        Me.TabControl1.Location = New System.Drawing.Point(16, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(666, 461)
        Me.TabControl1.TabIndex = 4
        '
        'tpCBRules
        '
        Me.tpCBRules.BackColor = System.Drawing.Color.White
        Me.tpCBRules.Controls.Add(Me.bOrRule)
        Me.tpCBRules.Controls.Add(Me.bAndRule)
        Me.tpCBRules.Controls.Add(Me.bRenameRule)
        Me.tpCBRules.Controls.Add(Me.cboSlides)
        Me.tpCBRules.Controls.Add(Me.Label3)
        Me.tpCBRules.Controls.Add(Me.rtbRuleDesc)
        Me.tpCBRules.Controls.Add(Me.lvCBRules)
        Me.tpCBRules.Controls.Add(Me.bAddRule)
        Me.tpCBRules.Controls.Add(Me.Label2)
        Me.tpCBRules.Controls.Add(Me.Label1)
        Me.tpCBRules.Controls.Add(Me.bDeleteRule)
        Me.tpCBRules.Location = New System.Drawing.Point(4, 22)
        Me.tpCBRules.Name = "tpCBRules"
        Me.tpCBRules.Padding = New System.Windows.Forms.Padding(3)
        Me.tpCBRules.Size = New System.Drawing.Size(658, 435)
        Me.tpCBRules.TabIndex = 0
        Me.tpCBRules.Text = "Conditional Branching Rules"
        '
        'bOrRule
        '
        Me.bOrRule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOrRule.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        Me.bOrRule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bOrRule.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.bOrRule.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.bOrRule.Location = New System.Drawing.Point(346, 153)
        Me.bOrRule.Name = "bOrRule"
        Me.bOrRule.Size = New System.Drawing.Size(100, 24)
        Me.bOrRule.TabIndex = 14
        Me.bOrRule.Text = "Button2"
        Me.bOrRule.UseVisualStyleBackColor = True
        '
        'bAndRule
        '
        Me.bAndRule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAndRule.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        Me.bAndRule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bAndRule.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.bAndRule.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.bAndRule.Location = New System.Drawing.Point(346, 124)
        Me.bAndRule.Name = "bAndRule"
        Me.bAndRule.Size = New System.Drawing.Size(100, 24)
        Me.bAndRule.TabIndex = 13
        Me.bAndRule.Text = "Button1"
        Me.bAndRule.UseVisualStyleBackColor = True
        '
        'bRenameRule
        '
        Me.bRenameRule.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        Me.bRenameRule.Enabled = False
        Me.bRenameRule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bRenameRule.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.bRenameRule.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.bRenameRule.Location = New System.Drawing.Point(239, 188)
        Me.bRenameRule.Name = "bRenameRule"
        Me.bRenameRule.Size = New System.Drawing.Size(100, 24)
        Me.bRenameRule.TabIndex = 12
        Me.bRenameRule.Text = "Rename"
        Me.bRenameRule.UseVisualStyleBackColor = True
        '
        'cboSlides
        '
        Me.cboSlides.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSlides.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSlides.FormattingEnabled = True
        Me.cboSlides.Location = New System.Drawing.Point(13, 28)
        Me.cboSlides.Name = "cboSlides"
        Me.cboSlides.Size = New System.Drawing.Size(626, 21)
        Me.cboSlides.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(330, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Select a Slide"
        '
        'rtbRuleDesc
        '
        Me.rtbRuleDesc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbRuleDesc.Location = New System.Drawing.Point(13, 241)
        Me.rtbRuleDesc.Name = "rtbRuleDesc"
        Me.rtbRuleDesc.Size = New System.Drawing.Size(626, 167)
        Me.rtbRuleDesc.TabIndex = 9
        Me.rtbRuleDesc.Text = ""
        '
        'lvCBRules
        '
        Me.lvCBRules.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvCBRules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvchRuleName})
        Me.lvCBRules.FullRowSelect = True
        Me.lvCBRules.HideSelection = False
        Me.lvCBRules.Location = New System.Drawing.Point(13, 72)
        Me.lvCBRules.MultiSelect = False
        Me.lvCBRules.Name = "lvCBRules"
        Me.lvCBRules.Size = New System.Drawing.Size(327, 104)
        Me.lvCBRules.TabIndex = 7
        Me.lvCBRules.UseCompatibleStateImageBehavior = False
        '
        'lvchRuleName
        '
        Me.lvchRuleName.Text = ""
        Me.lvchRuleName.Width = 300
        '
        'bAddRule
        '
        Me.bAddRule.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        Me.bAddRule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bAddRule.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.bAddRule.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.bAddRule.Location = New System.Drawing.Point(13, 188)
        Me.bAddRule.Name = "bAddRule"
        Me.bAddRule.Size = New System.Drawing.Size(100, 24)
        Me.bAddRule.TabIndex = 6
        Me.bAddRule.Text = "Add"
        Me.bAddRule.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 225)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(629, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Conditional Branching Rule Description"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(329, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Conditional Branching Rules"
        '
        'bDeleteRule
        '
        Me.bDeleteRule.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        Me.bDeleteRule.Enabled = False
        Me.bDeleteRule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDeleteRule.HoverColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.bDeleteRule.Icon = TurningControls.TurningIcon.TurningIconEnum.None
        Me.bDeleteRule.Location = New System.Drawing.Point(126, 188)
        Me.bDeleteRule.Name = "bDeleteRule"
        Me.bDeleteRule.Size = New System.Drawing.Size(100, 24)
        Me.bDeleteRule.TabIndex = 2
        Me.bDeleteRule.Text = "Delete"
        Me.bDeleteRule.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.Panel1.Controls.Add(Me.bOK)
        Me.Panel1.Controls.Add(Me.bCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 494)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(695, 42)
        Me.Panel1.TabIndex = 8
        '
        'tmrKeepOnTop
        '
        Me.tmrKeepOnTop.Enabled = True
        Me.tmrKeepOnTop.Interval = 500
        '
        'frmBranchingRules
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(695, 536)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(703, 563)
        Me.Name = "frmBranchingRules"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Conditional Branching"
        Me.TabControl1.ResumeLayout(False)
        Me.tpCBRules.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bOK As TurningControls.StandardButton
    Friend WithEvents bCancel As TurningControls.StandardButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpCBRules As System.Windows.Forms.TabPage
    Friend WithEvents lvCBRules As System.Windows.Forms.ListView
    Friend WithEvents lvchRuleName As System.Windows.Forms.ColumnHeader
    Friend WithEvents bAddRule As TurningControls.StandardButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bDeleteRule As TurningControls.StandardButton
    Friend WithEvents rtbRuleDesc As System.Windows.Forms.RichTextBox
    Friend WithEvents cboSlides As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents bRenameRule As TurningControls.StandardButton
    Friend WithEvents bOrRule As TurningControls.StandardButton
    Friend WithEvents bAndRule As TurningControls.StandardButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tmrKeepOnTop As System.Windows.Forms.Timer
End Class
