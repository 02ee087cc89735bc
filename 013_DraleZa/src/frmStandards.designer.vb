<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStandards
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStandards))
        Me.lstvQuestions = New System.Windows.Forms.ListView()
        Me.colImages = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colQuestions = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.splStandards = New System.Windows.Forms.SplitContainer()
        Me.ucStandards = New MivoRia.MivoRia()
        Me.splStandards.Panel1.SuspendLayout()
        Me.splStandards.Panel2.SuspendLayout()
        Me.splStandards.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstvQuestions
        '
        resources.ApplyResources(Me.lstvQuestions, "lstvQuestions")
        Me.lstvQuestions.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lstvQuestions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstvQuestions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colImages, Me.colQuestions})
        Me.lstvQuestions.FullRowSelect = True
        Me.lstvQuestions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstvQuestions.HideSelection = False
        Me.lstvQuestions.Name = "lstvQuestions"
        Me.lstvQuestions.UseCompatibleStateImageBehavior = False
        Me.lstvQuestions.View = System.Windows.Forms.View.Details
        '
        'colImages
        '
        resources.ApplyResources(Me.colImages, "colImages")
        '
        'colQuestions
        '
        resources.ApplyResources(Me.colQuestions, "colQuestions")
        '
        'splStandards
        '
        resources.ApplyResources(Me.splStandards, "splStandards")
        Me.splStandards.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splStandards.Name = "splStandards"
        '
        'splStandards.Panel1
        '
        resources.ApplyResources(Me.splStandards.Panel1, "splStandards.Panel1")
        Me.splStandards.Panel1.Controls.Add(Me.lstvQuestions)
        '
        'splStandards.Panel2
        '
        resources.ApplyResources(Me.splStandards.Panel2, "splStandards.Panel2")
        Me.splStandards.Panel2.Controls.Add(Me.ucStandards)
        '
        'ucStandards
        '
        resources.ApplyResources(Me.ucStandards, "ucStandards")
        Me.ucStandards.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ucStandards.MinimumSize = New System.Drawing.Size(709, 300)
        Me.ucStandards.Name = "ucStandards"
        '
        'frmStandards
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splStandards)
        Me.DoubleBuffered = True
        Me.Name = "frmStandards"
        Me.ShowIcon = False
        Me.splStandards.Panel1.ResumeLayout(False)
        Me.splStandards.Panel2.ResumeLayout(False)
        Me.splStandards.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstvQuestions As System.Windows.Forms.ListView
    Friend WithEvents colQuestions As System.Windows.Forms.ColumnHeader
    Friend WithEvents colImages As System.Windows.Forms.ColumnHeader
    Friend WithEvents splStandards As System.Windows.Forms.SplitContainer
    Friend WithEvents ucStandards As MivoRia.MivoRia

End Class
