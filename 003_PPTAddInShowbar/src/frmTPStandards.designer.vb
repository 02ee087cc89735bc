<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTPStandards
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTPStandards))
        Me.lstvQuestions = New System.Windows.Forms.ListView()
        Me.colImages = New System.Windows.Forms.ColumnHeader()
        Me.colQuestions = New System.Windows.Forms.ColumnHeader()
        Me.splStandards = New System.Windows.Forms.SplitContainer()
        Me.ucStandards = New MivoRia.MivoRia()
        Me.splStandards.Panel1.SuspendLayout()
        Me.splStandards.Panel2.SuspendLayout()
        Me.splStandards.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstvQuestions
        '
        Me.lstvQuestions.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lstvQuestions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstvQuestions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colImages, Me.colQuestions})
        Me.lstvQuestions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstvQuestions.FullRowSelect = True
        Me.lstvQuestions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstvQuestions.HideSelection = False
        Me.lstvQuestions.Location = New System.Drawing.Point(0, 0)
        Me.lstvQuestions.Name = "lstvQuestions"
        Me.lstvQuestions.Size = New System.Drawing.Size(218, 583)
        Me.lstvQuestions.TabIndex = 3
        Me.lstvQuestions.UseCompatibleStateImageBehavior = False
        Me.lstvQuestions.View = System.Windows.Forms.View.Details
        '
        'colImages
        '
        Me.colImages.Width = 20
        '
        'colQuestions
        '
        Me.colQuestions.Width = 180
        '
        'splStandards
        '
        Me.splStandards.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splStandards.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splStandards.IsSplitterFixed = True
        Me.splStandards.Location = New System.Drawing.Point(0, 0)
        Me.splStandards.Name = "splStandards"
        '
        'splStandards.Panel1
        '
        Me.splStandards.Panel1.Controls.Add(Me.lstvQuestions)
        '
        'splStandards.Panel2
        '
        Me.splStandards.Panel2.Controls.Add(Me.ucStandards)
        Me.splStandards.Size = New System.Drawing.Size(984, 583)
        Me.splStandards.SplitterDistance = 218
        Me.splStandards.TabIndex = 4
        '
        'ucStandards
        '
        Me.ucStandards.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ucStandards.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ucStandards.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucStandards.Location = New System.Drawing.Point(19, 20)
        Me.ucStandards.Name = "ucStandards"
        Me.ucStandards.Size = New System.Drawing.Size(719, 541)
        Me.ucStandards.TabIndex = 0
        '
        'frmTPStandards
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(984, 583)
        Me.Controls.Add(Me.splStandards)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(990, 356)
        Me.Name = "frmTPStandards"
        Me.ShowIcon = False
        Me.Text = "Standards"
        Me.splStandards.Panel1.ResumeLayout(False)
        Me.splStandards.Panel2.ResumeLayout(False)
        Me.splStandards.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lstvQuestions As System.Windows.Forms.ListView
    Friend WithEvents colImages As System.Windows.Forms.ColumnHeader
    Friend WithEvents colQuestions As System.Windows.Forms.ColumnHeader
    Friend WithEvents ucStandards As MivoRia.MivoRia
    Friend WithEvents splStandards As System.Windows.Forms.SplitContainer
End Class
