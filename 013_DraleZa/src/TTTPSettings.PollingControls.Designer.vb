#Region "References"
Imports DraleZa.My
Imports DraleZa.My.Resources
#End Region

Partial Class TTTPSettings
    Inherits System.Windows.Forms.UserControl
    Friend WithEvents lblChartColors As System.Windows.Forms.Label
    Friend WithEvents cboChartColors As System.Windows.Forms.ComboBox
    Friend WithEvents lblDefinedChartColors As System.Windows.Forms.Label
    Friend WithEvents lblChartColor1 As System.Windows.Forms.Label
    Friend WithEvents lblChartColor2 As System.Windows.Forms.Label
    Friend WithEvents lblChartColor3 As System.Windows.Forms.Label
    Friend WithEvents lblChartColor4 As System.Windows.Forms.Label
    Friend WithEvents lblChartColor5 As System.Windows.Forms.Label
    Friend WithEvents cpChartColor1 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor2 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor3 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor5 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor4 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor9 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor10 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor8 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor7 As CYVIRO.TTColorPicker
    Friend WithEvents cpChartColor6 As CYVIRO.TTColorPicker
    Friend WithEvents lblChartColor10 As System.Windows.Forms.Label
    Friend WithEvents lblChartColor9 As System.Windows.Forms.Label
    Friend WithEvents lblChartColor8 As System.Windows.Forms.Label
    Friend WithEvents lblChartColor7 As System.Windows.Forms.Label
    Friend WithEvents lblChartColor6 As System.Windows.Forms.Label
    Friend WithEvents cpDefinedLabelColor As CYVIRO.TTColorPicker
    Friend WithEvents lblDefinedLabelColors As System.Windows.Forms.Label
    Friend WithEvents cboChartLabels As System.Windows.Forms.ComboBox
    Friend WithEvents lblChartLabels As System.Windows.Forms.Label
    Friend WithEvents cboChartValue As System.Windows.Forms.ComboBox
    Friend WithEvents lblChartValue As System.Windows.Forms.Label
    Friend WithEvents cboDefaultChartType As System.Windows.Forms.ComboBox
    Friend WithEvents lblDefaultChartType As System.Windows.Forms.Label
    Friend WithEvents cboResponseDivisor As System.Windows.Forms.ComboBox
    Friend WithEvents lblResponseDivisor As System.Windows.Forms.Label
    Friend WithEvents chkShowResults As System.Windows.Forms.CheckBox
    Friend WithEvents cboResultsDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents lblResultsDisplay As System.Windows.Forms.Label
    Friend WithEvents chkAcceptFirstResponseOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoAdvanceAfterObjects As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutomaticallyOpenPolling As System.Windows.Forms.CheckBox
    Friend WithEvents lblCountdownSeconds As System.Windows.Forms.Label
    Friend WithEvents txtCountdownTime As CYVIRO.TTNumericBox
    Friend WithEvents btnCountdownSound As CYVIRO.TTButton
    Friend WithEvents txtCountdownSound As System.Windows.Forms.TextBox
    Friend WithEvents lblCountdownSound As System.Windows.Forms.Label
    Friend WithEvents chkResponseGrid As System.Windows.Forms.CheckBox
    Friend WithEvents cboResponseGridType As System.Windows.Forms.ComboBox
    Friend WithEvents lblResponseGridType As System.Windows.Forms.Label
    Friend WithEvents cboResponseGridText As System.Windows.Forms.ComboBox
    Friend WithEvents lblResponseGridText As System.Windows.Forms.Label
    Friend WithEvents lblRotationInterval As System.Windows.Forms.Label
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents cboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents lblThirdResponseColor As System.Windows.Forms.Label
    Friend WithEvents lblSecondResponseColor As System.Windows.Forms.Label
    Friend WithEvents lblFirstResponseColor As System.Windows.Forms.Label
    Friend WithEvents lblStartingCellColor As System.Windows.Forms.Label
    Friend WithEvents cpThirdResponse As CYVIRO.TTColorPicker
    Friend WithEvents cpSecondResponse As CYVIRO.TTColorPicker
    Friend WithEvents cpFirstResponse As CYVIRO.TTColorPicker
    Friend WithEvents cpStartingCell As CYVIRO.TTColorPicker
    Friend WithEvents chkMultipleResponses As System.Windows.Forms.CheckBox
    Friend WithEvents cboNumResponses As System.Windows.Forms.ComboBox
    Friend WithEvents lblNumResponses As System.Windows.Forms.Label

End Class
