<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMergeSessions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMergeSessions))
        Me.lstvSessions = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.btnMerge = New CYVIRO.TTButton
        Me.btnCancel = New CYVIRO.TTButton
        Me.optParticipant = New System.Windows.Forms.RadioButton
        Me.optQuestion = New System.Windows.Forms.RadioButton
        Me.optParticipantQuestion = New System.Windows.Forms.RadioButton
        Me.toolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lstvSessions
        '
        resources.ApplyResources(Me.lstvSessions, "lstvSessions")
        Me.lstvSessions.CheckBoxes = True
        Me.lstvSessions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName})
        Me.lstvSessions.FullRowSelect = True
        Me.lstvSessions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstvSessions.Name = "lstvSessions"
        Me.lstvSessions.UseCompatibleStateImageBehavior = False
        Me.lstvSessions.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        resources.ApplyResources(Me.colName, "colName")
        '
        'btnMerge
        '
        resources.ApplyResources(Me.btnMerge, "btnMerge")
        Me.btnMerge.AntiAlias = False
        Me.btnMerge.AsHyperlink = False
        Me.btnMerge.AutoAdjustImageColor = True
        Me.btnMerge.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnMerge.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnMerge.ButtonAlpha = 255
        Me.btnMerge.CornerRadius = 7
        Me.btnMerge.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Archetype
        Me.btnMerge.DrawBGColor = False
        Me.btnMerge.DropDownContextMenuStrip = Nothing
        Me.btnMerge.Highlight = True
        Me.btnMerge.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnMerge.Image = Nothing
        Me.btnMerge.Name = "btnMerge"
        Me.btnMerge.Selected = False
        Me.btnMerge.ShowFocus = True
        Me.btnMerge.Toggleable = False
        Me.btnMerge.UseDarkStyle = False
        Me.btnMerge.UseTPStyle = True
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
        Me.btnCancel.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Archetype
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
        'optParticipant
        '
        resources.ApplyResources(Me.optParticipant, "optParticipant")
        Me.optParticipant.Name = "optParticipant"
        Me.toolTips.SetToolTip(Me.optParticipant, resources.GetString("optParticipant.ToolTip"))
        Me.optParticipant.UseVisualStyleBackColor = True
        '
        'optQuestion
        '
        resources.ApplyResources(Me.optQuestion, "optQuestion")
        Me.optQuestion.Checked = True
        Me.optQuestion.Name = "optQuestion"
        Me.optQuestion.TabStop = True
        Me.toolTips.SetToolTip(Me.optQuestion, resources.GetString("optQuestion.ToolTip"))
        Me.optQuestion.UseVisualStyleBackColor = True
        '
        'optParticipantQuestion
        '
        resources.ApplyResources(Me.optParticipantQuestion, "optParticipantQuestion")
        Me.optParticipantQuestion.Name = "optParticipantQuestion"
        Me.toolTips.SetToolTip(Me.optParticipantQuestion, resources.GetString("optParticipantQuestion.ToolTip"))
        Me.optParticipantQuestion.UseVisualStyleBackColor = True
        '
        'frmMergeSessions
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.optParticipantQuestion)
        Me.Controls.Add(Me.optQuestion)
        Me.Controls.Add(Me.optParticipant)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnMerge)
        Me.Controls.Add(Me.lstvSessions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMergeSessions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstvSessions As System.Windows.Forms.ListView
    Friend WithEvents btnMerge As CYVIRO.TTButton
    Friend WithEvents btnCancel As CYVIRO.TTButton
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents optParticipant As System.Windows.Forms.RadioButton
    Friend WithEvents optQuestion As System.Windows.Forms.RadioButton
    Friend WithEvents optParticipantQuestion As System.Windows.Forms.RadioButton
    Friend WithEvents toolTips As System.Windows.Forms.ToolTip
End Class
