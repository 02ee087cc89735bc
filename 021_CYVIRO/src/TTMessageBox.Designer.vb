<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTMessageBox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TTMessageBox))
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonTable = New System.Windows.Forms.TableLayoutPanel()
        Me.chkSuppress = New TurningControls.StandardCheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.BackColor = System.Drawing.SystemColors.Control
        Me.lblMessage.Name = "lblMessage"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonTable, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkSuppress, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMessage, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'ButtonTable
        '
        resources.ApplyResources(Me.ButtonTable, "ButtonTable")
        Me.ButtonTable.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonTable.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns
        Me.ButtonTable.Name = "ButtonTable"
        '
        'chkSuppress
        '
        resources.ApplyResources(Me.chkSuppress, "chkSuppress")
        Me.chkSuppress.BackColor = System.Drawing.SystemColors.Control
        Me.chkSuppress.Name = "chkSuppress"
        Me.chkSuppress.UseVisualStyleBackColor = False
        '
        'TTMessageBox
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TTMessageBox"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents chkSuppress As TurningControls.StandardCheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonTable As System.Windows.Forms.TableLayoutPanel
End Class
