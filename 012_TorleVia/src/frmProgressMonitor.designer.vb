<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmProgressMonitor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgressMonitor))
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlOverall = New TPPanel()
        Me.dgvOverall = New System.Windows.Forms.DataGridView()
        Me.colVersion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAvgAns = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAvgScore = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlOverall_BottomBar = New TPPanel()
        Me.lblAvgScore = New System.Windows.Forms.Label()
        Me.lblAvgAnswered = New System.Windows.Forms.Label()
        Me.lblEntireTest = New System.Windows.Forms.Label()
        Me.pnlToolbar = New TPPanel()
        Me.btnHelp = New CYVIRO.TTButton()
        Me.btnOverall = New CYVIRO.TTButton()
        Me.btnIndividual = New CYVIRO.TTButton()
        Me.pnlIndividual = New TPPanel()
        Me.TtPnlIndivGrid = New CYVIRO.TTPanel()
        Me.dgvIndividual = New System.Windows.Forms.DataGridView()
        Me.pnlIndv_bottombar = New CYVIRO.TTPanel()
        Me.lblNoResponse = New System.Windows.Forms.Label()
        Me.lblNoValue = New System.Windows.Forms.Label()
        Me.lblIncorrect = New System.Windows.Forms.Label()
        Me.lblCorrect = New System.Windows.Forms.Label()
        Me.lblDash = New System.Windows.Forms.Label()
        Me.lblCircleSlash = New System.Windows.Forms.Label()
        Me.lblX = New System.Windows.Forms.Label()
        Me.lblCheckmark = New System.Windows.Forms.Label()
        Me.pnlOverall.SuspendLayout()
        CType(Me.dgvOverall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOverall_BottomBar.SuspendLayout()
        Me.pnlToolbar.SuspendLayout()
        Me.pnlIndividual.SuspendLayout()
        Me.TtPnlIndivGrid.SuspendLayout()
        CType(Me.dgvIndividual, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlIndv_bottombar.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOverall
        '
        resources.ApplyResources(Me.pnlOverall, "pnlOverall")
        Me.pnlOverall.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.pnlOverall.Controls.Add(Me.dgvOverall)
        Me.pnlOverall.Controls.Add(Me.pnlOverall_BottomBar)
        Me.pnlOverall.CornerRadius = 30
        Me.pnlOverall.DarkGradientColor = System.Drawing.Color.White
        Me.pnlOverall.DrawDarkGradient = True
        Me.pnlOverall.DrawGlossGradient = False
        Me.pnlOverall.DrawPill = False
        Me.pnlOverall.FillArea = True
        Me.pnlOverall.FillRectangle = True
        Me.pnlOverall.FillSolidPill = True
        Me.pnlOverall.LightGradientColor = System.Drawing.Color.White
        Me.pnlOverall.Name = "pnlOverall"
        Me.pnlOverall.PillFillColor = System.Drawing.Color.White
        Me.pnlOverall.PillHeight = 562
        Me.pnlOverall.PillInset_Top = 0
        Me.pnlOverall.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dgvOverall
        '
        Me.dgvOverall.AllowUserToAddRows = False
        Me.dgvOverall.AllowUserToDeleteRows = False
        Me.dgvOverall.AllowUserToResizeRows = False
        Me.dgvOverall.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvOverall.BackgroundColor = System.Drawing.Color.White
        Me.dgvOverall.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOverall.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colVersion, Me.colAvgAns, Me.colAvgScore})
        resources.ApplyResources(Me.dgvOverall, "dgvOverall")
        Me.dgvOverall.Name = "dgvOverall"
        Me.dgvOverall.ReadOnly = True
        Me.dgvOverall.RowHeadersVisible = False
        DataGridViewCellStyle16.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle16.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvOverall.RowsDefaultCellStyle = DataGridViewCellStyle16
        Me.dgvOverall.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'colVersion
        '
        resources.ApplyResources(Me.colVersion, "colVersion")
        Me.colVersion.Name = "colVersion"
        Me.colVersion.ReadOnly = True
        Me.colVersion.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colAvgAns
        '
        resources.ApplyResources(Me.colAvgAns, "colAvgAns")
        Me.colAvgAns.Name = "colAvgAns"
        Me.colAvgAns.ReadOnly = True
        Me.colAvgAns.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colAvgScore
        '
        resources.ApplyResources(Me.colAvgScore, "colAvgScore")
        Me.colAvgScore.Name = "colAvgScore"
        Me.colAvgScore.ReadOnly = True
        Me.colAvgScore.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'pnlOverall_BottomBar
        '
        Me.pnlOverall_BottomBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.pnlOverall_BottomBar.Controls.Add(Me.lblAvgScore)
        Me.pnlOverall_BottomBar.Controls.Add(Me.lblAvgAnswered)
        Me.pnlOverall_BottomBar.Controls.Add(Me.lblEntireTest)
        Me.pnlOverall_BottomBar.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(181, Byte), Integer))
        resources.ApplyResources(Me.pnlOverall_BottomBar, "pnlOverall_BottomBar")
        Me.pnlOverall_BottomBar.DrawGlossGradient = False
        Me.pnlOverall_BottomBar.DrawPill = False
        Me.pnlOverall_BottomBar.FillArea = False
        Me.pnlOverall_BottomBar.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.pnlOverall_BottomBar.Name = "pnlOverall_BottomBar"
        Me.pnlOverall_BottomBar.PillFillColor = System.Drawing.Color.White
        Me.pnlOverall_BottomBar.PillHeight = 135
        Me.pnlOverall_BottomBar.PillInset_Top = 0
        Me.pnlOverall_BottomBar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlOverall_BottomBar.UseManualColorBounds = True
        '
        'lblAvgScore
        '
        resources.ApplyResources(Me.lblAvgScore, "lblAvgScore")
        Me.lblAvgScore.BackColor = System.Drawing.Color.Transparent
        Me.lblAvgScore.Name = "lblAvgScore"
        '
        'lblAvgAnswered
        '
        resources.ApplyResources(Me.lblAvgAnswered, "lblAvgAnswered")
        Me.lblAvgAnswered.BackColor = System.Drawing.Color.Transparent
        Me.lblAvgAnswered.Name = "lblAvgAnswered"
        '
        'lblEntireTest
        '
        resources.ApplyResources(Me.lblEntireTest, "lblEntireTest")
        Me.lblEntireTest.BackColor = System.Drawing.Color.Transparent
        Me.lblEntireTest.Name = "lblEntireTest"
        '
        'pnlToolbar
        '
        Me.pnlToolbar.BackColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.pnlToolbar.Controls.Add(Me.btnHelp)
        Me.pnlToolbar.Controls.Add(Me.btnOverall)
        Me.pnlToolbar.Controls.Add(Me.btnIndividual)
        Me.pnlToolbar.DarkGradientColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.pnlToolbar, "pnlToolbar")
        Me.pnlToolbar.DrawPill = False
        Me.pnlToolbar.FillArea = False
        Me.pnlToolbar.LightGradientColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.PillFillColor = System.Drawing.Color.White
        Me.pnlToolbar.PillHeight = 8
        Me.pnlToolbar.PillInset_Top = 0
        Me.pnlToolbar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.pnlToolbar.UseManualColorBounds = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.AntiAlias = False
        Me.btnHelp.AsHyperlink = False
        Me.btnHelp.AutoAdjustImageColor = True
        Me.btnHelp.BackColor = System.Drawing.Color.Transparent
        Me.btnHelp.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnHelp.ButtonAlpha = 0
        Me.btnHelp.CornerRadius = 7
        Me.btnHelp.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnHelp.DrawBGColor = False
        Me.btnHelp.DropDownContextMenuStrip = Nothing
        Me.btnHelp.ForeColor = System.Drawing.Color.Black
        Me.btnHelp.Highlight = True
        Me.btnHelp.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnHelp.Image = My.Resources.Resources.helpButton_32
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Selected = False
        Me.btnHelp.ShowBorder = False
        Me.btnHelp.ShowFocus = False
        Me.btnHelp.Toggleable = False
        Me.btnHelp.UseDarkStyle = False
        Me.btnHelp.UseTPStyle = False
        '
        'btnOverall
        '
        resources.ApplyResources(Me.btnOverall, "btnOverall")
        Me.btnOverall.AntiAlias = False
        Me.btnOverall.AsHyperlink = False
        Me.btnOverall.AutoAdjustImageColor = True
        Me.btnOverall.BackColor = System.Drawing.Color.Transparent
        Me.btnOverall.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnOverall.ButtonAlpha = 0
        Me.btnOverall.CornerRadius = 7
        Me.btnOverall.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnOverall.DrawBGColor = False
        Me.btnOverall.DropDownContextMenuStrip = Nothing
        Me.btnOverall.ForeColor = System.Drawing.Color.Black
        Me.btnOverall.Highlight = True
        Me.btnOverall.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnOverall.Image = My.Resources.Resources.groupProgress_32
        Me.btnOverall.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOverall.Name = "btnOverall"
        Me.btnOverall.Selected = False
        Me.btnOverall.ShowBorder = False
        Me.btnOverall.ShowFocus = False
        Me.btnOverall.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOverall.Toggleable = True
        Me.btnOverall.UseDarkStyle = False
        Me.btnOverall.UseTPStyle = False
        '
        'btnIndividual
        '
        resources.ApplyResources(Me.btnIndividual, "btnIndividual")
        Me.btnIndividual.AntiAlias = False
        Me.btnIndividual.AsHyperlink = False
        Me.btnIndividual.AutoAdjustImageColor = True
        Me.btnIndividual.BackColor = System.Drawing.Color.Transparent
        Me.btnIndividual.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnIndividual.ButtonAlpha = 0
        Me.btnIndividual.CornerRadius = 7
        Me.btnIndividual.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Dark
        Me.btnIndividual.DrawBGColor = False
        Me.btnIndividual.DropDownContextMenuStrip = Nothing
        Me.btnIndividual.ForeColor = System.Drawing.Color.Black
        Me.btnIndividual.Highlight = True
        Me.btnIndividual.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnIndividual.Image = My.Resources.Resources.Participant
        Me.btnIndividual.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnIndividual.Name = "btnIndividual"
        Me.btnIndividual.Selected = False
        Me.btnIndividual.ShowBorder = False
        Me.btnIndividual.ShowFocus = False
        Me.btnIndividual.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnIndividual.Toggleable = True
        Me.btnIndividual.UseDarkStyle = False
        Me.btnIndividual.UseTPStyle = False
        '
        'pnlIndividual
        '
        Me.pnlIndividual.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.pnlIndividual.Controls.Add(Me.TtPnlIndivGrid)
        Me.pnlIndividual.Controls.Add(Me.pnlIndv_bottombar)
        Me.pnlIndividual.CornerRadius = 30
        Me.pnlIndividual.DarkGradientColor = System.Drawing.Color.White
        Me.pnlIndividual.DrawGlossGradient = False
        Me.pnlIndividual.DrawPill = False
        Me.pnlIndividual.FillArea = True
        Me.pnlIndividual.FillRectangle = True
        Me.pnlIndividual.FillSolidPill = True
        Me.pnlIndividual.LightGradientColor = System.Drawing.Color.White
        resources.ApplyResources(Me.pnlIndividual, "pnlIndividual")
        Me.pnlIndividual.Name = "pnlIndividual"
        Me.pnlIndividual.PillFillColor = System.Drawing.Color.White
        Me.pnlIndividual.PillHeight = 131
        Me.pnlIndividual.PillInset_Top = 70
        Me.pnlIndividual.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TtPnlIndivGrid
        '
        Me.TtPnlIndivGrid.BorderColor = System.Drawing.Color.Gray
        Me.TtPnlIndivGrid.Controls.Add(Me.dgvIndividual)
        resources.ApplyResources(Me.TtPnlIndivGrid, "TtPnlIndivGrid")
        Me.TtPnlIndivGrid.DrawCustomBorder = False
        Me.TtPnlIndivGrid.DrawPill = True
        Me.TtPnlIndivGrid.FillArea = False
        Me.TtPnlIndivGrid.Name = "TtPnlIndivGrid"
        Me.TtPnlIndivGrid.PillFillColor = System.Drawing.Color.White
        Me.TtPnlIndivGrid.PillHeight = 8
        Me.TtPnlIndivGrid.PillText = Nothing
        Me.TtPnlIndivGrid.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dgvIndividual
        '
        Me.dgvIndividual.AllowUserToAddRows = False
        Me.dgvIndividual.AllowUserToDeleteRows = False
        Me.dgvIndividual.AllowUserToResizeRows = False
        Me.dgvIndividual.BackgroundColor = System.Drawing.Color.White
        Me.dgvIndividual.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvIndividual, "dgvIndividual")
        Me.dgvIndividual.Name = "dgvIndividual"
        Me.dgvIndividual.ReadOnly = True
        Me.dgvIndividual.RowHeadersVisible = False
        Me.dgvIndividual.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'pnlIndv_bottombar
        '
        Me.pnlIndv_bottombar.BorderColor = System.Drawing.Color.Gray
        Me.pnlIndv_bottombar.Controls.Add(Me.lblNoResponse)
        Me.pnlIndv_bottombar.Controls.Add(Me.lblNoValue)
        Me.pnlIndv_bottombar.Controls.Add(Me.lblIncorrect)
        Me.pnlIndv_bottombar.Controls.Add(Me.lblCorrect)
        Me.pnlIndv_bottombar.Controls.Add(Me.lblDash)
        Me.pnlIndv_bottombar.Controls.Add(Me.lblCircleSlash)
        Me.pnlIndv_bottombar.Controls.Add(Me.lblX)
        Me.pnlIndv_bottombar.Controls.Add(Me.lblCheckmark)
        resources.ApplyResources(Me.pnlIndv_bottombar, "pnlIndv_bottombar")
        Me.pnlIndv_bottombar.DrawCustomBorder = False
        Me.pnlIndv_bottombar.DrawPill = True
        Me.pnlIndv_bottombar.FillArea = False
        Me.pnlIndv_bottombar.Name = "pnlIndv_bottombar"
        Me.pnlIndv_bottombar.PillFillColor = System.Drawing.Color.White
        Me.pnlIndv_bottombar.PillHeight = 8
        Me.pnlIndv_bottombar.PillText = Nothing
        Me.pnlIndv_bottombar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNoResponse
        '
        resources.ApplyResources(Me.lblNoResponse, "lblNoResponse")
        Me.lblNoResponse.BackColor = System.Drawing.Color.Transparent
        Me.lblNoResponse.ForeColor = System.Drawing.Color.Black
        Me.lblNoResponse.Name = "lblNoResponse"
        '
        'lblNoValue
        '
        resources.ApplyResources(Me.lblNoValue, "lblNoValue")
        Me.lblNoValue.BackColor = System.Drawing.Color.Transparent
        Me.lblNoValue.ForeColor = System.Drawing.Color.Black
        Me.lblNoValue.Name = "lblNoValue"
        '
        'lblIncorrect
        '
        resources.ApplyResources(Me.lblIncorrect, "lblIncorrect")
        Me.lblIncorrect.BackColor = System.Drawing.Color.Transparent
        Me.lblIncorrect.ForeColor = System.Drawing.Color.Black
        Me.lblIncorrect.Name = "lblIncorrect"
        '
        'lblCorrect
        '
        resources.ApplyResources(Me.lblCorrect, "lblCorrect")
        Me.lblCorrect.BackColor = System.Drawing.Color.Transparent
        Me.lblCorrect.ForeColor = System.Drawing.Color.Black
        Me.lblCorrect.Name = "lblCorrect"
        '
        'lblDash
        '
        resources.ApplyResources(Me.lblDash, "lblDash")
        Me.lblDash.BackColor = System.Drawing.Color.Transparent
        Me.lblDash.ForeColor = System.Drawing.Color.Black
        Me.lblDash.Name = "lblDash"
        '
        'lblCircleSlash
        '
        resources.ApplyResources(Me.lblCircleSlash, "lblCircleSlash")
        Me.lblCircleSlash.BackColor = System.Drawing.Color.Transparent
        Me.lblCircleSlash.ForeColor = System.Drawing.Color.Black
        Me.lblCircleSlash.Name = "lblCircleSlash"
        '
        'lblX
        '
        resources.ApplyResources(Me.lblX, "lblX")
        Me.lblX.BackColor = System.Drawing.Color.Transparent
        Me.lblX.ForeColor = System.Drawing.Color.Black
        Me.lblX.Name = "lblX"
        '
        'lblCheckmark
        '
        resources.ApplyResources(Me.lblCheckmark, "lblCheckmark")
        Me.lblCheckmark.BackColor = System.Drawing.Color.Transparent
        Me.lblCheckmark.ForeColor = System.Drawing.Color.Black
        Me.lblCheckmark.Name = "lblCheckmark"
        '
        'frmProgressMonitor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.Controls.Add(Me.pnlOverall)
        Me.Controls.Add(Me.pnlToolbar)
        Me.Controls.Add(Me.pnlIndividual)
        Me.Name = "frmProgressMonitor"
        Me.pnlOverall.ResumeLayout(False)
        CType(Me.dgvOverall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOverall_BottomBar.ResumeLayout(False)
        Me.pnlToolbar.ResumeLayout(False)
        Me.pnlIndividual.ResumeLayout(False)
        Me.TtPnlIndivGrid.ResumeLayout(False)
        CType(Me.dgvIndividual, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlIndv_bottombar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlOverall As TPPanel
    Friend WithEvents pnlToolbar As TPPanel
    Friend WithEvents btnOverall As CYVIRO.TTButton
    Friend WithEvents btnIndividual As CYVIRO.TTButton
    Friend WithEvents pnlIndividual As TPPanel
    Friend WithEvents TtPnlIndivGrid As CYVIRO.TTPanel
    Friend WithEvents dgvIndividual As System.Windows.Forms.DataGridView
    Friend WithEvents pnlIndv_bottombar As CYVIRO.TTPanel
    Friend WithEvents lblNoResponse As System.Windows.Forms.Label
    Friend WithEvents lblNoValue As System.Windows.Forms.Label
    Friend WithEvents lblIncorrect As System.Windows.Forms.Label
    Friend WithEvents lblCorrect As System.Windows.Forms.Label
    Friend WithEvents lblDash As System.Windows.Forms.Label
    Friend WithEvents lblCircleSlash As System.Windows.Forms.Label
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblCheckmark As System.Windows.Forms.Label
    Friend WithEvents dgvOverall As System.Windows.Forms.DataGridView
    Friend WithEvents pnlOverall_BottomBar As TPPanel
    Friend WithEvents lblAvgScore As System.Windows.Forms.Label
    Friend WithEvents lblAvgAnswered As System.Windows.Forms.Label
    Friend WithEvents lblEntireTest As System.Windows.Forms.Label
    Friend WithEvents colVersion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAvgAns As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAvgScore As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnHelp As CYVIRO.TTButton
End Class
