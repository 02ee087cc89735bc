<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTChart
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.cmsRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetAsCorrectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsToggle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PercentageNoDecimalPlacesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PercentageOneDecimalPlaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PercentageTwoDecimalPlacesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbsoluteCountToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlChartDisplay = New System.Windows.Forms.Panel()
        Me.pnlFIBDisplay = New System.Windows.Forms.TableLayoutPanel()
        Me.cmsChangeDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeamLeaderboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartLeaderBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFastestResponders = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnChangeDisplay = New CYVIRO.TTButton()
        Me.btnToggle = New CYVIRO.TTButton()
        Me.btnEditMode = New CYVIRO.TTButton()
        Me.pnlLeaderBoard = New System.Windows.Forms.TableLayoutPanel()
        Me.cboLink = New System.Windows.Forms.ComboBox()
        Me.lblComparative = New CYVIRO.TTLabel()
        Me.pnlInfo = New CYVIRO.TTPanel()
        Me.lblNoData = New System.Windows.Forms.Label()
        Me.lblChartToggle = New CYVIRO.TTLabel()
        Me.cmsRightClick.SuspendLayout()
        Me.cmsToggle.SuspendLayout()
        Me.cmsChangeDisplay.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmsRightClick
        '
        Me.cmsRightClick.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmsRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetAsCorrectToolStripMenuItem})
        Me.cmsRightClick.Name = "cmsRightClick"
        Me.cmsRightClick.Size = New System.Drawing.Size(187, 30)
        '
        'SetAsCorrectToolStripMenuItem
        '
        Me.SetAsCorrectToolStripMenuItem.Name = "SetAsCorrectToolStripMenuItem"
        Me.SetAsCorrectToolStripMenuItem.Size = New System.Drawing.Size(186, 26)
        Me.SetAsCorrectToolStripMenuItem.Text = "Set as Correct"
        '
        'cmsToggle
        '
        Me.cmsToggle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PercentageNoDecimalPlacesToolStripMenuItem, Me.PercentageOneDecimalPlaceToolStripMenuItem, Me.PercentageTwoDecimalPlacesToolStripMenuItem, Me.AbsoluteCountToolStripMenuItem})
        Me.cmsToggle.Name = "cmsToggle"
        Me.cmsToggle.Size = New System.Drawing.Size(287, 92)
        '
        'PercentageNoDecimalPlacesToolStripMenuItem
        '
        Me.PercentageNoDecimalPlacesToolStripMenuItem.Name = "PercentageNoDecimalPlacesToolStripMenuItem"
        Me.PercentageNoDecimalPlacesToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.PercentageNoDecimalPlacesToolStripMenuItem.Text = "0%    (Percentage: No Decimal Places)"
        '
        'PercentageOneDecimalPlaceToolStripMenuItem
        '
        Me.PercentageOneDecimalPlaceToolStripMenuItem.Name = "PercentageOneDecimalPlaceToolStripMenuItem"
        Me.PercentageOneDecimalPlaceToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.PercentageOneDecimalPlaceToolStripMenuItem.Text = "0.0%  (Percentage: One Decimal Place)"
        '
        'PercentageTwoDecimalPlacesToolStripMenuItem
        '
        Me.PercentageTwoDecimalPlacesToolStripMenuItem.Name = "PercentageTwoDecimalPlacesToolStripMenuItem"
        Me.PercentageTwoDecimalPlacesToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.PercentageTwoDecimalPlacesToolStripMenuItem.Text = "0.00% (Percentage: Two Decimal Places)"
        '
        'AbsoluteCountToolStripMenuItem
        '
        Me.AbsoluteCountToolStripMenuItem.Name = "AbsoluteCountToolStripMenuItem"
        Me.AbsoluteCountToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.AbsoluteCountToolStripMenuItem.Text = "0     (Absolute Count)"
        '
        'pnlChartDisplay
        '
        Me.pnlChartDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlChartDisplay.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlChartDisplay.BackColor = System.Drawing.Color.Gold
        Me.pnlChartDisplay.Location = New System.Drawing.Point(0, 0)
        Me.pnlChartDisplay.Name = "pnlChartDisplay"
        Me.pnlChartDisplay.Size = New System.Drawing.Size(832, 572)
        Me.pnlChartDisplay.TabIndex = 2
        '
        'pnlFIBDisplay
        '
        Me.pnlFIBDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFIBDisplay.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlFIBDisplay.BackColor = System.Drawing.Color.Gray
        Me.pnlFIBDisplay.ColumnCount = 6
        Me.pnlFIBDisplay.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.pnlFIBDisplay.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.pnlFIBDisplay.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 1.0!))
        Me.pnlFIBDisplay.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 1.0!))
        Me.pnlFIBDisplay.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.pnlFIBDisplay.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.pnlFIBDisplay.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns
        Me.pnlFIBDisplay.Location = New System.Drawing.Point(0, 0)
        Me.pnlFIBDisplay.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlFIBDisplay.Name = "pnlFIBDisplay"
        Me.pnlFIBDisplay.RowCount = 5
        Me.pnlFIBDisplay.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlFIBDisplay.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlFIBDisplay.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlFIBDisplay.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlFIBDisplay.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlFIBDisplay.Size = New System.Drawing.Size(832, 575)
        Me.pnlFIBDisplay.TabIndex = 4
        Me.pnlFIBDisplay.Visible = False
        '
        'cmsChangeDisplay
        '
        Me.cmsChangeDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNone, Me.mnuTeamLeaderboard, Me.mnuPartLeaderBoard, Me.mnuFastestResponders})
        Me.cmsChangeDisplay.Name = "cmsChangeDisplay"
        Me.cmsChangeDisplay.Size = New System.Drawing.Size(201, 92)
        '
        'mnuNone
        '
        Me.mnuNone.Name = "mnuNone"
        Me.mnuNone.Size = New System.Drawing.Size(200, 22)
        Me.mnuNone.Text = "[None]"
        '
        'mnuTeamLeaderboard
        '
        Me.mnuTeamLeaderboard.Name = "mnuTeamLeaderboard"
        Me.mnuTeamLeaderboard.Size = New System.Drawing.Size(200, 22)
        Me.mnuTeamLeaderboard.Text = "Team Leaderboard"
        '
        'mnuPartLeaderBoard
        '
        Me.mnuPartLeaderBoard.Name = "mnuPartLeaderBoard"
        Me.mnuPartLeaderBoard.Size = New System.Drawing.Size(200, 22)
        Me.mnuPartLeaderBoard.Text = "Participant Leaderboard"
        '
        'mnuFastestResponders
        '
        Me.mnuFastestResponders.Name = "mnuFastestResponders"
        Me.mnuFastestResponders.Size = New System.Drawing.Size(200, 22)
        Me.mnuFastestResponders.Text = "Fastest Responder"
        '
        'btnChangeDisplay
        '
        Me.btnChangeDisplay.AsHyperlink = False
        Me.btnChangeDisplay.AutoAdjustImageColor = True
        Me.btnChangeDisplay.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnChangeDisplay.ButtonText = Nothing
        Me.btnChangeDisplay.DefaultImageColor = Common.DefaultImageColor.Black
        Me.btnChangeDisplay.DisplayMenuArrow = Common.MenuArrow.None
        Me.btnChangeDisplay.DropDownContextMenuStrip = Nothing
        Me.btnChangeDisplay.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChangeDisplay.Image = Nothing
        Me.btnChangeDisplay.Location = New System.Drawing.Point(3, 23)
        Me.btnChangeDisplay.Name = "btnChangeDisplay"
        Me.btnChangeDisplay.Selected = False
        Me.btnChangeDisplay.ShowFocus = True
        Me.btnChangeDisplay.Size = New System.Drawing.Size(30, 30)
        Me.btnChangeDisplay.TabIndex = 7
        Me.btnChangeDisplay.Toggleable = False
        Me.btnChangeDisplay.UseTPStyle = True
        '
        'btnToggle
        '
        Me.btnToggle.AsHyperlink = False
        Me.btnToggle.AutoAdjustImageColor = True
        Me.btnToggle.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnToggle.ButtonText = Nothing
        Me.btnToggle.DefaultImageColor = Common.DefaultImageColor.Black
        Me.btnToggle.DisplayMenuArrow = Common.MenuArrow.None
        Me.btnToggle.DropDownContextMenuStrip = Nothing
        Me.btnToggle.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnToggle.Image = Nothing
        Me.btnToggle.Location = New System.Drawing.Point(39, 23)
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Selected = False
        Me.btnToggle.ShowFocus = True
        Me.btnToggle.Size = New System.Drawing.Size(30, 30)
        Me.btnToggle.TabIndex = 8
        Me.btnToggle.Toggleable = False
        Me.btnToggle.UseTPStyle = True
        '
        'btnEditMode
        '
        Me.btnEditMode.AsHyperlink = False
        Me.btnEditMode.AutoAdjustImageColor = True
        Me.btnEditMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEditMode.ButtonText = Nothing
        Me.btnEditMode.DefaultImageColor = Common.DefaultImageColor.Black
        Me.btnEditMode.DisplayMenuArrow = Common.MenuArrow.None
        Me.btnEditMode.DropDownContextMenuStrip = Nothing
        Me.btnEditMode.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditMode.Image = Nothing
        Me.btnEditMode.Location = New System.Drawing.Point(75, 23)
        Me.btnEditMode.Name = "btnEditMode"
        Me.btnEditMode.Selected = False
        Me.btnEditMode.ShowFocus = True
        Me.btnEditMode.Size = New System.Drawing.Size(30, 30)
        Me.btnEditMode.TabIndex = 9
        Me.btnEditMode.Toggleable = False
        Me.btnEditMode.UseTPStyle = True
        '
        'pnlLeaderBoard
        '
        Me.pnlLeaderBoard.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLeaderBoard.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlLeaderBoard.BackColor = System.Drawing.Color.Gray
        Me.pnlLeaderBoard.ColumnCount = 6
        Me.pnlLeaderBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.pnlLeaderBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.5!))
        Me.pnlLeaderBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 0.5!))
        Me.pnlLeaderBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 0.5!))
        Me.pnlLeaderBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.pnlLeaderBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.5!))
        Me.pnlLeaderBoard.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns
        Me.pnlLeaderBoard.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeaderBoard.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLeaderBoard.Name = "pnlLeaderBoard"
        Me.pnlLeaderBoard.RowCount = 10
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.pnlLeaderBoard.Size = New System.Drawing.Size(832, 572)
        Me.pnlLeaderBoard.TabIndex = 10
        Me.pnlLeaderBoard.Visible = False
        '
        'cboLink
        '
        Me.cboLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLink.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLink.Enabled = False
        Me.cboLink.FormattingEnabled = True
        Me.cboLink.Location = New System.Drawing.Point(463, 44)
        Me.cboLink.Name = "cboLink"
        Me.cboLink.Size = New System.Drawing.Size(366, 21)
        Me.cboLink.TabIndex = 11
        '
        'lblComparative
        '
        Me.lblComparative.BackColor = System.Drawing.Color.Transparent
        Me.lblComparative.ForeColor = System.Drawing.Color.White
        Me.lblComparative.Location = New System.Drawing.Point(542, 14)
        Me.lblComparative.Name = "lblComparative"
        Me.lblComparative.Size = New System.Drawing.Size(287, 21)
        Me.lblComparative.TabIndex = 12
        Me.lblComparative.Text = "Compare with question :"
        Me.lblComparative.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlInfo
        '
        Me.pnlInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInfo.BackColor = System.Drawing.Color.Transparent
        Me.pnlInfo.Controls.Add(Me.lblChartToggle)
        Me.pnlInfo.Controls.Add(Me.btnChangeDisplay)
        Me.pnlInfo.Controls.Add(Me.lblComparative)
        Me.pnlInfo.Controls.Add(Me.btnToggle)
        Me.pnlInfo.Controls.Add(Me.cboLink)
        Me.pnlInfo.Controls.Add(Me.btnEditMode)
        Me.pnlInfo.DrawGlossGradient = False
        Me.pnlInfo.DrawPill = False
        Me.pnlInfo.DrawSolidPill = True
        Me.pnlInfo.FillArea = False
        Me.pnlInfo.Location = New System.Drawing.Point(0, 575)
        Me.pnlInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.PillFillColor = System.Drawing.Color.White
        Me.pnlInfo.PillHeight = 8
        Me.pnlInfo.PillText = Nothing
        Me.pnlInfo.Size = New System.Drawing.Size(832, 68)
        Me.pnlInfo.TabIndex = 13
        Me.pnlInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNoData
        '
        Me.lblNoData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNoData.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoData.Location = New System.Drawing.Point(485, 420)
        Me.lblNoData.Name = "lblNoData"
        Me.lblNoData.Size = New System.Drawing.Size(281, 51)
        Me.lblNoData.TabIndex = 6
        Me.lblNoData.Text = "No results to display."
        Me.lblNoData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoData.Visible = False
        '
        'lblChartToggle
        '
        Me.lblChartToggle.BackColor = System.Drawing.Color.Transparent
        Me.lblChartToggle.ForeColor = System.Drawing.Color.White
        Me.lblChartToggle.Location = New System.Drawing.Point(429, 0)
        Me.lblChartToggle.Name = "lblChartToggle"
        Me.lblChartToggle.Size = New System.Drawing.Size(390, 60)
        Me.lblChartToggle.TabIndex = 13
        Me.lblChartToggle.Text = "Click chart to toggle correct/incorrect answer values"
        Me.lblChartToggle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.lblChartToggle.Visible = False
        '
        'TTChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Maroon
        Me.Controls.Add(Me.lblNoData)
        Me.Controls.Add(Me.pnlLeaderBoard)
        Me.Controls.Add(Me.pnlChartDisplay)
        Me.Controls.Add(Me.pnlFIBDisplay)
        Me.Controls.Add(Me.pnlInfo)
        Me.DoubleBuffered = True
        Me.Name = "TTChart"
        Me.Size = New System.Drawing.Size(832, 643)
        Me.cmsRightClick.ResumeLayout(False)
        Me.cmsToggle.ResumeLayout(False)
        Me.cmsChangeDisplay.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmsRightClick As ContextMenuStrip
    Friend WithEvents SetAsCorrectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cmsToggle As ContextMenuStrip
    Friend WithEvents PercentageNoDecimalPlacesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PercentageOneDecimalPlaceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PercentageTwoDecimalPlacesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AbsoluteCountToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents pnlChartDisplay As Panel
    Friend WithEvents pnlFIBDisplay As TableLayoutPanel
    Friend WithEvents cmsChangeDisplay As ContextMenuStrip
    Friend WithEvents mnuNone As ToolStripMenuItem
    Friend WithEvents mnuTeamLeaderboard As ToolStripMenuItem
    Friend WithEvents mnuPartLeaderBoard As ToolStripMenuItem
    Friend WithEvents mnuFastestResponders As ToolStripMenuItem
    Friend WithEvents btnChangeDisplay As TTButton
    Friend WithEvents btnToggle As TTButton
    Friend WithEvents btnEditMode As TTButton
    Friend WithEvents pnlLeaderBoard As TableLayoutPanel
    Friend WithEvents cboLink As ComboBox
    Friend WithEvents lblComparative As TTLabel
    Friend WithEvents pnlInfo As TTPanel
    Friend WithEvents lblNoData As Label
    Friend WithEvents lblChartToggle As TTLabel
End Class
