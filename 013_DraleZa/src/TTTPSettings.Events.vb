' Backs a settings panel whose controls edit the shared g_oSettings object directly: the
' Initialize methods fill the drop-down lists, and each change handler writes the chosen value
' back as soon as its control changes. The list handlers turn the selected position into an enum
' value, so the order in which items are added must match the Case order in the matching handler.
' Color pickers write only once _ready is True, check boxes and lists write on every change, and
' text boxes write when they lose focus. The Apply All buttons read the current value back out of
' g_oSettings, turn it into text and pass it with a message name to RaiseApplyAll.
Imports Lorvonia.TTSessionLibrary

Partial Class TTTPSettings
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Items are added in the same order as the Case branches of
    ''' cboDefaultChartType_SelectedIndexChanged, so position 0 is Vertical and position 6 is
    ''' ResponsesOnly; inserting or reordering an entry here shifts every later chart type unless
    ''' the handler is changed to match.
    ''' </summary>
    Private Sub InitializeDefaultChartTypeMenu()
        cboDefaultChartType.Items.Add(My.Resources.Localization.Vertical)
        cboDefaultChartType.Items.Add(My.Resources.Localization.HorizontalChart)
        cboDefaultChartType.Items.Add(My.Resources.Localization.Pie3DChart)
        cboDefaultChartType.Items.Add(My.Resources.Localization.DistributedPieChart)
        cboDefaultChartType.Items.Add(My.Resources.Localization.OffsetChart)
        cboDefaultChartType.Items.Add(My.Resources.Localization.DoughnutChart)
        cboDefaultChartType.Items.Add(My.Resources.Localization.ResponsesOnlyChart)
    End Sub

    ''' <summary>
    ''' Positions 0, 1 and 2 map to Devices, Responses and Participants in
    ''' cboResponseDivisor_SelectedIndexChanged, so this order is part of that mapping.
    ''' </summary>
    Private Sub InitializeResponseDivisorMenu()
        cboResponseDivisor.Items.Add(My.Resources.Localization.Devices)
        cboResponseDivisor.Items.Add(My.Resources.Localization.Responses)
        cboResponseDivisor.Items.Add(My.Resources.Localization.Participants)
    End Sub

    ''' <summary>
    ''' AfterPolling is position 0 and DuringPolling position 1, matching the two cases of
    ''' cboResultsDisplay_SelectedIndexChanged.
    ''' </summary>
    Private Sub InitializeDisplayResultsMenu()
        cboResultsDisplay.Items.Add(My.Resources.Localization.AfterPolling)
        cboResultsDisplay.Items.Add(My.Resources.Localization.DuringPolling)
    End Sub

    ''' <summary>
    ''' Unlike the other lists these entries are literal sample strings rather than resources; their
    ''' order gives ALPHA_UPPER, ALPHA_LOWER, NUMERIC and NUMERIC_ZERO for positions 0 to 3 in
    ''' cboBulletFormat_SelectedIndexChanged.
    ''' </summary>
    Private Sub InitializeBulletFormatMenu()
        cboBulletFormat.Items.Add("A, B, C, D")
        cboBulletFormat.Items.Add("a, b, c, d")
        cboBulletFormat.Items.Add("1, 2, 3, 4")
        cboBulletFormat.Items.Add("0, 1, 2, 3")
    End Sub

    ''' <summary>
    ''' None must stay first: position 0 maps to TPCountdownType.None, and positions 1 to 4 map to
    ''' SQUARE, LETTER, CLOCK and GEMSTONE in cboCountdownTimer_SelectedIndexChanged.
    ''' </summary>
    Private Sub InitializeCountdownTimerMenu()
        cboCountdownTimer.Items.Add(My.Resources.Localization.None)
        cboCountdownTimer.Items.Add(My.Resources.Localization.SquareCountdown)
        cboCountdownTimer.Items.Add(My.Resources.Localization.LetterCountdown)
        cboCountdownTimer.Items.Add(My.Resources.Localization.ClockCountdown)
        cboCountdownTimer.Items.Add(My.Resources.Localization.GemstoneCountdown)
    End Sub

    ''' <summary>
    ''' Positions 0 to 2 correspond to TTResponseGrid TABLE, RESPONSE and NONRESPONSE in
    ''' cboResponseGridType_SelectedIndexChanged.
    ''' </summary>
    Private Sub InitializeResponseGridTypeMenu()
        cboResponseGridType.Items.Add(My.Resources.Localization.Grid_Table)
        cboResponseGridType.Items.Add(My.Resources.Localization.Grid_Response)
        cboResponseGridType.Items.Add(My.Resources.Localization.Grid_NonResponse)
    End Sub

    ''' <summary>
    ''' Position 0 shows both name and device id (eCellText.NameAndDeviceId), position 1 the name
    ''' only and position 2 the device id only.
    ''' </summary>
    Private Sub InitializeResponseGridTextMenu()
        cboResponseGridText.Items.Add(My.Resources.Localization.GridDisplayBoth)
        cboResponseGridText.Items.Add(My.Resources.Localization.GridDisplayName)
        cboResponseGridText.Items.Add(My.Resources.Localization.GridDisplayDeviceId)
    End Sub

    ''' <summary>
    ''' The items are Integers, not strings, so cboRotationInterval_SelectedIndexChanged can pass
    ''' SelectedItem straight to CInt; the nine values run from 2 to 10 inclusive.
    ''' </summary>
    Private Sub InitializeRotationIntervalMenu()
        Dim iCount As Integer
        For iCount = 2 To 10
            cboRotationInterval.Items.Add(iCount)
        Next
    End Sub

    ''' <summary>
    ''' Adds the 41 sizes 8 through 48 as Integers; cboFontSize_SelectedIndexChanged stores the item
    ''' value, not its position, so selecting index 4 stores 12.
    ''' </summary>
    Private Sub InitializeResponseGridFontSizeMenu()
        Dim iCount As Integer
        For iCount = 8 To 48
            cboFontSize.Items.Add(iCount)
        Next
    End Sub

    ''' <summary>
    ''' Offers response limits 2 to 10 as Integers; ToggleMultiResponseSettings enables or disables
    ''' this list together with chkMultipleResponses.
    ''' </summary>
    Private Sub InitializeNumResponsesMenu()
        Dim iCount As Integer
        For iCount = 2 To 10
            cboNumResponses.Items.Add(iCount)
        Next
    End Sub

    ''' <summary>
    ''' None is position 0 so that it maps to PromptTypes.None; Bevel, Explosion, Speech and Marquis
    ''' follow at positions 1 to 4.
    ''' </summary>
    Private Sub InitializePromptMenu()
        cboPrompt.Items.Add(My.Resources.Localization.None)
        cboPrompt.Items.Add(My.Resources.Localization.PromptBevel)
        cboPrompt.Items.Add(My.Resources.Localization.PromptExplosion)
        cboPrompt.Items.Add(My.Resources.Localization.PromptSpeech)
        cboPrompt.Items.Add(My.Resources.Localization.PromptMarquis)
    End Sub

    ''' <summary>
    ''' Fills the fastest-responders list and the participant-scores list with the same three
    ''' entries in the same order, because both handlers map positions 0, 1 and 2 to NAME, DEVICE_ID
    ''' and USER_ID.
    ''' </summary>
    Private Sub InitializeParticipantInfoMenus()
        cboParticipantInfo.Items.Add(My.Resources.Localization.Name)
        cboParticipantInfo.Items.Add(My.Resources.Localization.DeviceID)
        cboParticipantInfo.Items.Add(My.Resources.Localization.UserId)

        cboParticipantInfo_ParticipantScores.Items.Add(My.Resources.Localization.Name)
        cboParticipantInfo_ParticipantScores.Items.Add(My.Resources.Localization.DeviceID)
        cboParticipantInfo_ParticipantScores.Items.Add(My.Resources.Localization.UserId)

    End Sub

    ''' <summary>
    ''' One loop fills both count lists with 1 to 20, so the two offer the same range; the values
    ''' are Integers read back with CInt(SelectedItem).
    ''' </summary>
    Private Sub InitializeParticipantCountMenus()
        Dim iCount As Integer
        For iCount = 1 To 20
            cboParticipantCount.Items.Add(iCount)
            cboParticipantCount_ParticipantScores.Items.Add(iCount)
        Next
    End Sub

    ''' <summary>
    ''' Both score lists put Cumulative at position 0, which the handlers store as
    ''' TTScoreCalculation.SESSION, and SingleScore at position 1, stored as LAST_QUESTION.
    ''' </summary>
    Private Sub InitializeScoreCalculationMenus()
        cboScoreCalculation_ParticipantScores.Items.Add(My.Resources.Localization.Cumulative)
        cboScoreCalculation_ParticipantScores.Items.Add(My.Resources.Localization.SingleScore)

        cboScoreCalculation_TeamScores.Items.Add(My.Resources.Localization.Cumulative)
        cboScoreCalculation_TeamScores.Items.Add(My.Resources.Localization.SingleScore)

    End Sub

    ''' <summary>
    ''' Team counts 1 to 20 as Integers, read back by value in
    ''' cboTeamDisplayCount_SelectedIndexChanged, so index 0 stores 1.
    ''' </summary>
    Private Sub InitializeTeamDisplayCountMenu()
        Dim iCount As Integer
        For iCount = 1 To 20
            cboTeamDisplayCount.Items.Add(iCount)
        Next
    End Sub


    ''' <summary>
    ''' Lets the user pick a sound file; the path goes into both the text box and
    ''' g_oSettings.CountdownSound only when the dialog returns OK, so cancelling keeps the previous
    ''' sound.
    ''' </summary>
    Private Sub btnCountdownSound_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCountdownSound.Click
        Dim dlgOpenFile As New OpenFileDialog()
        ' The part before the bar is the text shown in the file-type list and the part after it is
        ' the pattern list used for filtering; both halves list the same extensions as one entry.
        dlgOpenFile.Filter = "(*.aiff;*au;*mid;*.midi;*mp3;*wav;*.wma)|" & "*.aiff;*au;*mid;*.midi;*mp3;*wav;*.wma"
        dlgOpenFile.Multiselect = False
        ' Starts in the user's Music folder; RestoreDirectory makes the dialog put the process's
        ' current directory back when it closes, so browsing here does not change how relative
        ' paths resolve elsewhere.
        dlgOpenFile.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
        dlgOpenFile.FilterIndex = 0
        dlgOpenFile.RestoreDirectory = True
        ' With CheckFileExists the dialog rejects a typed name that does not exist, so OK is
        ' returned only for a path that existed when it was chosen.
        dlgOpenFile.CheckFileExists = True

        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            txtCountdownSound.Text = dlgOpenFile.FileName
            g_oSettings.CountdownSound = txtCountdownSound.Text
        End If

    End Sub
    ''' <summary>
    ''' Writes only once _ready is True, so ColorChanged events raised before then leave
    ''' TPChartColors untouched; the ten pickers cpChartColor1 to cpChartColor10 each own one slot,
    ''' picker N writing index N-1, and they store the picker's ColorIndex rather than a Color.
    ''' </summary>
    Private Sub cpChartColor1_ColorChanged() Handles cpChartColor1.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(0) = cpChartColor1.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor2_ColorChanged() Handles cpChartColor2.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(1) = cpChartColor2.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor3_ColorChanged() Handles cpChartColor3.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(2) = cpChartColor3.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor4_ColorChanged() Handles cpChartColor4.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(3) = cpChartColor4.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor5_ColorChanged() Handles cpChartColor5.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(4) = cpChartColor5.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor6_ColorChanged() Handles cpChartColor6.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(5) = cpChartColor6.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor7_ColorChanged() Handles cpChartColor7.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(6) = cpChartColor7.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor8_ColorChanged() Handles cpChartColor8.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(7) = cpChartColor8.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor9_ColorChanged() Handles cpChartColor9.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(8) = cpChartColor9.ColorIndex
        End If
    End Sub
    Private Sub cpChartColor10_ColorChanged() Handles cpChartColor10.ColorChanged
        If _ready Then
            g_oSettings.TPChartColors(9) = cpChartColor10.ColorIndex
        End If
    End Sub
    ''' <summary>
    ''' Stored beside the ten chart colors and sent as the last field of the Apply All chart-colors
    ''' message built in btnApplyAll_ChartColors_Click.
    ''' </summary>
    Private Sub cpDefinedLabelColor_ColorChanged() Handles cpDefinedLabelColor.ColorChanged
        If _ready Then
            g_oSettings.DefinedLabelColor = cpDefinedLabelColor.ColorIndex
        End If
    End Sub
    ''' <summary>
    ''' Positions 0 to 3 map to Count, Percent, Both and Points. A position outside these cases,
    ''' such as -1 when the selection is cleared, matches no Case and leaves TPChartValueFormat
    ''' unchanged.
    ''' </summary>
    Private Sub cboChartValue_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboChartValue.SelectedIndexChanged
        Select Case cboChartValue.SelectedIndex
            Case 0
                g_oSettings.TPChartValueFormat = TTChart.ITTChartSettings.DataValueFormat.Count
            Case 1
                g_oSettings.TPChartValueFormat = TTChart.ITTChartSettings.DataValueFormat.Percent
            Case 2
                g_oSettings.TPChartValueFormat = TTChart.ITTChartSettings.DataValueFormat.Both
            Case 3
                g_oSettings.TPChartValueFormat = TTChart.ITTChartSettings.DataValueFormat.Points
        End Select
    End Sub
    ''' <summary>
    ''' Position 0 gives LabelFormat.Response and position 1 LabelFormat.Bullet; any other index
    ''' leaves the setting as it was.
    ''' </summary>
    Private Sub cboChartLabels_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboChartLabels.SelectedIndexChanged
        Select Case cboChartLabels.SelectedIndex
            Case 0
                g_oSettings.TPChartLabelFormat = TTChart.ITTChartSettings.LabelFormat.Response
            Case 1
                g_oSettings.TPChartLabelFormat = TTChart.ITTChartSettings.LabelFormat.Bullet
        End Select
    End Sub
    ''' <summary>
    ''' The Case numbers follow the item order added in InitializeDefaultChartTypeMenu; for example
    ''' picking the fourth entry, DistributedPieChart, gives SelectedIndex 3 and stores
    ''' TTChartType.PieDistributed.
    ''' </summary>
    Private Sub cboDefaultChartType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDefaultChartType.SelectedIndexChanged
        Select Case cboDefaultChartType.SelectedIndex
            Case 0
                g_oSettings.TPChartType = TTChart.ITTChartSettings.TTChartType.Vertical
            Case 1
                g_oSettings.TPChartType = TTChart.ITTChartSettings.TTChartType.Horizontal
            Case 2
                g_oSettings.TPChartType = TTChart.ITTChartSettings.TTChartType.Pie3D
            Case 3
                g_oSettings.TPChartType = TTChart.ITTChartSettings.TTChartType.PieDistributed
            Case 4
                g_oSettings.TPChartType = TTChart.ITTChartSettings.TTChartType.PieOffset
            Case 5
                g_oSettings.TPChartType = TTChart.ITTChartSettings.TTChartType.Doughnut
            Case 6
                g_oSettings.TPChartType = TTChart.ITTChartSettings.TTChartType.ResponsesOnly
        End Select
    End Sub
    ''' <summary>
    ''' Like the other list handlers it has no Case Else, so an index of -1 leaves TPResponseDivisor
    ''' unchanged.
    ''' </summary>
    Private Sub cboResponseDivisor_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboResponseDivisor.SelectedIndexChanged
        Select Case cboResponseDivisor.SelectedIndex
            Case 0
                g_oSettings.TPResponseDivisor = TTChart.ITTChartSettings.TTResponseDivisor.Devices
            Case 1
                g_oSettings.TPResponseDivisor = TTChart.ITTChartSettings.TTResponseDivisor.Responses
            Case 2
                g_oSettings.TPResponseDivisor = TTChart.ITTChartSettings.TTResponseDivisor.Participants
        End Select
    End Sub
    ''' <summary>
    ''' Check boxes write on every CheckedChanged without the _ready guard used by the color
    ''' pickers, so setting Checked from code also updates g_oSettings.
    ''' </summary>
    Private Sub chkAcceptFirstResponseOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAcceptFirstResponseOnly.CheckedChanged
        g_oSettings.AcceptFirstResponseOnly = chkAcceptFirstResponseOnly.Checked
    End Sub
    ''' <summary>
    ''' Text boxes commit only when they lose focus, so a value typed into a box that still has
    ''' focus has not reached g_oSettings. CInt parses the text and rounds to an Integer, so "12.7"
    ''' stores 13; text that is not numeric, including an empty box, makes CInt raise
    ''' InvalidCastException.
    ''' </summary>
    Private Sub txtCountdownTime_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtCountdownTime.LostFocus
        g_oSettings.DefaultCountdownTime = CInt(txtCountdownTime.Text)
    End Sub
    ''' <summary>
    ''' CDbl keeps fractional point values, so "2.5" stores 2.5; the text is parsed with the current
    ''' culture's decimal separator, and non-numeric text fails the same way as in
    ''' txtCountdownTime_LostFocus.
    ''' </summary>
    Private Sub txtCorrectPointValue_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtCorrectPointValue.LostFocus
        g_oSettings.DefaultCorrectPointValue = CDbl(txtCorrectPointValue.Text)
    End Sub
    ''' <summary>
    ''' Parses like the correct-points handler; a negative entry such as "-1" is stored as -1.0 with
    ''' no range check here.
    ''' </summary>
    Private Sub txtIncorrectPointValue_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtIncorrectPointValue.LostFocus
        g_oSettings.DefaultIncorrectPointValue = CDbl(txtIncorrectPointValue.Text)
    End Sub
    ''' <summary>
    ''' Positions 0 to 3 give ALPHA_UPPER, ALPHA_LOWER, NUMERIC and NUMERIC_ZERO, matching the
    ''' sample strings beginning A, a, 1 and 0 in InitializeBulletFormatMenu.
    ''' </summary>
    Private Sub cboBulletFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboBulletFormat.SelectedIndexChanged
        Select Case cboBulletFormat.SelectedIndex
            Case 0
                g_oSettings.DefaultBulletStyle = TTBulletStyle.ALPHA_UPPER
            Case 1
                g_oSettings.DefaultBulletStyle = TTBulletStyle.ALPHA_LOWER
            Case 2
                g_oSettings.DefaultBulletStyle = TTBulletStyle.NUMERIC
            Case 3
                g_oSettings.DefaultBulletStyle = TTBulletStyle.NUMERIC_ZERO
        End Select
    End Sub
    Private Sub chkResponseGrid_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkResponseGrid.CheckedChanged
        g_oSettings.TPResponseGrid = chkResponseGrid.Checked
    End Sub
    ''' <summary>
    ''' Chooses the chart color source: position 0 POWERPOINT_SCHEME, 1 DEFINED, 2
    ''' CORRECT_INCORRECT. This enum is declared on TCSettings, unlike the chart enums, which come
    ''' from TTChart.ITTChartSettings.
    ''' </summary>
    Private Sub cboChartColors_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboChartColors.SelectedIndexChanged
        Select Case cboChartColors.SelectedIndex
            Case 0
                g_oSettings.ChartColorType = TCSettings.TPChartColorType.POWERPOINT_SCHEME
            Case 1
                g_oSettings.ChartColorType = TCSettings.TPChartColorType.DEFINED
            Case 2
                g_oSettings.ChartColorType = TCSettings.TPChartColorType.CORRECT_INCORRECT
        End Select
    End Sub
    Private Sub chkShowResults_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowResults.CheckedChanged
        g_oSettings.TPShowResults = chkShowResults.Checked
    End Sub
    ''' <summary>
    ''' Two positions only, in the order added by InitializeDisplayResultsMenu: 0 is AfterPolling
    ''' and 1 is DuringPolling.
    ''' </summary>
    Private Sub cboResultsDisplay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboResultsDisplay.SelectedIndexChanged
        Select Case cboResultsDisplay.SelectedIndex
            Case 0
                g_oSettings.ResultsDisplay = TTChart.ITTChartSettings.ResultsDisplayType.AfterPolling
            Case 1
                g_oSettings.ResultsDisplay = TTChart.ITTChartSettings.ResultsDisplayType.DuringPolling
        End Select
    End Sub
    Private Sub chkAutoAdvanceAfterObjects_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAutoAdvanceAfterObjects.CheckedChanged
        g_oSettings.AutoAdvanceAfterObjects = chkAutoAdvanceAfterObjects.Checked
    End Sub
    Private Sub chkAutomaticallyOpenPolling_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAutomaticallyOpenPolling.CheckedChanged
        g_oSettings.AutoOpenPolling = chkAutomaticallyOpenPolling.Checked
    End Sub
    ''' <summary>
    ''' The grid type enum comes from TTQuestion in the session library, while the cell text enum in
    ''' the next handler comes from TTResponseGrids.iTTGridSettings.
    ''' </summary>
    Private Sub cboResponseGridType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboResponseGridType.SelectedIndexChanged
        Select Case cboResponseGridType.SelectedIndex
            Case 0
                g_oSettings.TPResponseGridType = Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.TABLE
            Case 1
                g_oSettings.TPResponseGridType = Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.RESPONSE
            Case 2
                g_oSettings.TPResponseGridType = Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.NONRESPONSE
        End Select
    End Sub
    Private Sub cboResponseGridText_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboResponseGridText.SelectedIndexChanged
        Select Case cboResponseGridText.SelectedIndex
            Case 0
                g_oSettings.TPCellText = TTResponseGrids.iTTGridSettings.eCellText.NameAndDeviceId
            Case 1
                g_oSettings.TPCellText = TTResponseGrids.iTTGridSettings.eCellText.Name
            Case 2
                g_oSettings.TPCellText = TTResponseGrids.iTTGridSettings.eCellText.DeviceId
        End Select
    End Sub
    ''' <summary>
    ''' CInt(SelectedItem) reads the Integer value of the item, so index 0 stores 2 and index 8
    ''' stores 10. If the selection is cleared SelectedItem is Nothing and CInt(Nothing) is 0, so
    ''' TPRotationTime becomes 0.
    ''' </summary>
    Private Sub cboRotationInterval_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboRotationInterval.SelectedIndexChanged
        g_oSettings.TPRotationTime = CInt(cboRotationInterval.SelectedItem)
    End Sub
    ''' <summary>
    ''' Same value-based read as the rotation list: index 0 stores 8 and index 40 stores 48.
    ''' </summary>
    Private Sub cboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboFontSize.SelectedIndexChanged
        g_oSettings.TPFontSize = CInt(cboFontSize.SelectedItem)
    End Sub
    ''' <summary>
    ''' The four response-grid cell pickers store the Color itself into TPCellColor1 to
    ''' TPCellColor4, not a ColorIndex as the chart pickers do, and they apply the same _ready guard
    ''' through an early Return.
    ''' </summary>
    Private Sub cpStartingCell_ColorChanged() Handles cpStartingCell.ColorChanged
        If Not _ready Then Return
        g_oSettings.TPCellColor1 = cpStartingCell.Color
    End Sub
    Private Sub cpFirstResponse_ColorChanged() Handles cpFirstResponse.ColorChanged
        If Not _ready Then Return
        g_oSettings.TPCellColor2 = cpFirstResponse.Color
    End Sub
    Private Sub cpSecondResponse_ColorChanged() Handles cpSecondResponse.ColorChanged
        If Not _ready Then Return
        g_oSettings.TPCellColor3 = cpSecondResponse.Color
    End Sub
    Private Sub cpThirdResponse_ColorChanged() Handles cpThirdResponse.ColorChanged
        If Not _ready Then Return
        g_oSettings.TPCellColor4 = cpThirdResponse.Color
    End Sub
    ''' <summary>
    ''' The setting is written first and then read back to drive ToggleMultiResponseSettings, so the
    ''' dependent controls follow whatever value g_oSettings holds after the assignment.
    ''' </summary>
    Private Sub chkMultipleResponses_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMultipleResponses.CheckedChanged
        g_oSettings.MultipleResponses = chkMultipleResponses.Checked
        Me.ToggleMultiResponseSettings(g_oSettings.MultipleResponses)
    End Sub
    ''' <summary>
    ''' Turns the response-limit label, the limit list and the two multi-response check boxes on or
    ''' off together; disabling them does not change ResponseLimit, AllowDuplicates or
    ''' AllOrNothingScoring.
    ''' </summary>
    Private Sub ToggleMultiResponseSettings(ByVal enabled As Boolean)
        lblNumResponses.Enabled = enabled
        cboNumResponses.Enabled = enabled
        chkAllowDuplicates.Enabled = enabled
        chkAllOrNothingScoring.Enabled = enabled
    End Sub
    ''' <summary>
    ''' Stores the item value, so index 0 gives a limit of 2; a cleared selection yields 0 through
    ''' CInt(Nothing).
    ''' </summary>
    Private Sub cboNumResponses_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboNumResponses.SelectedIndexChanged
        g_oSettings.ResponseLimit = CInt(cboNumResponses.SelectedItem)
    End Sub
    Private Sub chkAllowDuplicates_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllowDuplicates.CheckedChanged
        g_oSettings.AllowDuplicates = chkAllowDuplicates.Checked
    End Sub
    Private Sub chkAllOrNothingScoring_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllOrNothingScoring.CheckedChanged
        g_oSettings.AllOrNothingScoring = chkAllOrNothingScoring.Checked()
    End Sub
    ''' <summary>
    ''' None is position 0 and the four prompt styles follow in the order added by
    ''' InitializePromptMenu; an index with no Case leaves PromptType as it was.
    ''' </summary>
    Private Sub cboPrompt_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboPrompt.SelectedIndexChanged
        Select Case cboPrompt.SelectedIndex
            Case 0
                g_oSettings.PromptType = PPTAddInShowbar.iTTTPSettings.PromptTypes.None
            Case 1
                g_oSettings.PromptType = PPTAddInShowbar.iTTTPSettings.PromptTypes.Bevel
            Case 2
                g_oSettings.PromptType = PPTAddInShowbar.iTTTPSettings.PromptTypes.Explosion
            Case 3
                g_oSettings.PromptType = PPTAddInShowbar.iTTTPSettings.PromptTypes.Speech
            Case 4
                g_oSettings.PromptType = PPTAddInShowbar.iTTTPSettings.PromptTypes.Marquis
        End Select
    End Sub
    ''' <summary>
    ''' The prompt text is stored exactly as typed, with no conversion, when the box loses focus; an
    ''' empty box stores an empty string.
    ''' </summary>
    Private Sub txtPromptText_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtPromptText.LostFocus
        g_oSettings.PromptMessage = txtPromptText.Text
    End Sub
    Private Sub chkRacingWinnerBoard_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRacingWinnerBoard.CheckedChanged
        g_oSettings.RacingWinnerBoard = chkRacingWinnerBoard.Checked
    End Sub
    ''' <summary>
    ''' CDbl parses the text, then CInt rounds the Double to the nearest Integer with ties going to
    ''' the even number: "7.6" stores 8 and "2.5" stores 2. Non-numeric text raises
    ''' InvalidCastException in CDbl.
    ''' </summary>
    Private Sub txtThreshold_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtThreshold.LostFocus
        g_oSettings.Threshhold = CInt(CDbl(txtThreshold.Text))
    End Sub
    ''' <summary>
    ''' Same pattern as the countdown-sound picker, but for an image: it starts in the Personal
    ''' folder and writes g_oSettings.AnimatedImage only on OK.
    ''' </summary>
    Private Sub btnAnimatedImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnimatedImage.Click
        Dim dlgOpenFile As New OpenFileDialog()
        ' The localized AllPictures text is the label and everything after the bar is one
        ' semicolon-separated pattern list, so all the image types appear as a single filter
        ' entry.
        dlgOpenFile.Filter = My.Resources.Localization.AllPictures & "|*.emf;*.wmf;*.jpg;*.jpeg;*.jfif;*.jpe;*.png;*.bmp;*.dib;*.rle;*.bmz;*.gif;*.gfa;*.emz;*.wmz;*.pcz;*.tif;*.tiff;*.cdr;*.cgm;*.eps;*.pct;*.pict;*.wpg"
        dlgOpenFile.Multiselect = False
        dlgOpenFile.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        dlgOpenFile.FilterIndex = 0
        dlgOpenFile.RestoreDirectory = True
        dlgOpenFile.CheckFileExists = True

        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            txtAnimatedImage.Text = dlgOpenFile.FileName
            g_oSettings.AnimatedImage = txtAnimatedImage.Text
        End If

    End Sub
    Private Sub chkCollapseShowbar_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCollapseShowbar.CheckedChanged
        g_oSettings.CollapseShowbar = chkCollapseShowbar.Checked
    End Sub
    Private Sub chkDisplayShowbar_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDisplayShowbar.CheckedChanged
        g_oSettings.DisplayShowbar = chkDisplayShowbar.Checked
    End Sub
    Private Sub chkIncludePowerPointPresentation_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIncludePowerPointPresentation.CheckedChanged
        g_oSettings.IncludePPPresentation = chkIncludePowerPointPresentation.Checked
    End Sub
    Private Sub chkUseSecondaryMonitor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseSecondaryMonitor.CheckedChanged
        g_oSettings.UseSecondaryMonitor = chkUseSecondaryMonitor.Checked
    End Sub
    Private Sub chkDisplayCorrectRespondersOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDisplayCorrectRespondersOnly.CheckedChanged
        g_oSettings.DisplayCorrectRespondersOnly = chkDisplayCorrectRespondersOnly.Checked
    End Sub
    ''' <summary>
    ''' Maps the fastest-responders display choice to TTParticipantDisplay; the participant-scores
    ''' handler below applies the identical mapping to its own list and setting.
    ''' </summary>
    Private Sub cboParticipantInfo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboParticipantInfo.SelectedIndexChanged
        Select Case cboParticipantInfo.SelectedIndex
            Case 0
                g_oSettings.ParticipantInfo_FastestResponders = Lorvonia.TTSessionLibrary.TTParticipantDisplay.NAME
            Case 1
                g_oSettings.ParticipantInfo_FastestResponders = Lorvonia.TTSessionLibrary.TTParticipantDisplay.DEVICE_ID
            Case 2
                g_oSettings.ParticipantInfo_FastestResponders = Lorvonia.TTSessionLibrary.TTParticipantDisplay.USER_ID
        End Select
    End Sub
    ''' <summary>
    ''' Stores the count itself, 1 to 20, not the list position.
    ''' </summary>
    Private Sub cboParticipantCount_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboParticipantCount.SelectedIndexChanged
        g_oSettings.ParticipantCount_FastestResponders = CInt(cboParticipantCount.SelectedItem)
    End Sub
    Private Sub cboParticipantInfo_ParticipantScores_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboParticipantInfo_ParticipantScores.SelectedIndexChanged
        Select Case cboParticipantInfo_ParticipantScores.SelectedIndex
            Case 0
                g_oSettings.ParticipantInfo_ParticipantScores = Lorvonia.TTSessionLibrary.TTParticipantDisplay.NAME
            Case 1
                g_oSettings.ParticipantInfo_ParticipantScores = Lorvonia.TTSessionLibrary.TTParticipantDisplay.DEVICE_ID
            Case 2
                g_oSettings.ParticipantInfo_ParticipantScores = Lorvonia.TTSessionLibrary.TTParticipantDisplay.USER_ID
        End Select
    End Sub
    Private Sub cboParticipantCount_ParticipantScores_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboParticipantCount_ParticipantScores.SelectedIndexChanged
        g_oSettings.ParticipantCount_ParticipantScores = CInt(cboParticipantCount_ParticipantScores.SelectedItem)
    End Sub
    ''' <summary>
    ''' Cumulative maps to SESSION and SingleScore to LAST_QUESTION; the team-scores handler repeats
    ''' this mapping for ScoreCalculation_TeamScores.
    ''' </summary>
    Private Sub cboScoreCalculation_ParticipantScores_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScoreCalculation_ParticipantScores.SelectedIndexChanged
        Select Case cboScoreCalculation_ParticipantScores.SelectedIndex
            Case 0
                g_oSettings.ScoreCalculation_ParticipantScores = Lorvonia.TTSessionLibrary.TTScoreCalculation.SESSION
            Case 1
                g_oSettings.ScoreCalculation_ParticipantScores = Lorvonia.TTSessionLibrary.TTScoreCalculation.LAST_QUESTION
        End Select
    End Sub
    Private Sub cboTeamDisplayCount_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTeamDisplayCount.SelectedIndexChanged
        g_oSettings.TeamDisplayCount = CInt(cboTeamDisplayCount.SelectedItem)
    End Sub
    Private Sub chkIncludeNegativePointTeams_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIncludeNegativePointTeams.CheckedChanged
        g_oSettings.IncludeTeamsWithNegativePoints = chkIncludeNegativePointTeams.Checked
    End Sub
    Private Sub cboScoreCalculation_TeamScores_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScoreCalculation_TeamScores.SelectedIndexChanged
        Select Case cboScoreCalculation_TeamScores.SelectedIndex
            Case 0
                g_oSettings.ScoreCalculation_TeamScores = Lorvonia.TTSessionLibrary.TTScoreCalculation.SESSION
            Case 1
                g_oSettings.ScoreCalculation_TeamScores = Lorvonia.TTSessionLibrary.TTScoreCalculation.LAST_QUESTION
        End Select
    End Sub
    ''' <summary>
    ''' Index 0 stores TPCountdownType.None; positions 1 to 4 follow the countdown styles added in
    ''' InitializeCountdownTimerMenu.
    ''' </summary>
    Private Sub cboCountdownTimer_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCountdownTimer.SelectedIndexChanged
        Select Case cboCountdownTimer.SelectedIndex
            Case 0
                g_oSettings.CountdownTimer = PPTAddInShowbar.iTTTPSettings.TPCountdownType.None
            Case 1
                g_oSettings.CountdownTimer = PPTAddInShowbar.iTTTPSettings.TPCountdownType.SQUARE
            Case 2
                g_oSettings.CountdownTimer = PPTAddInShowbar.iTTTPSettings.TPCountdownType.LETTER
            Case 3
                g_oSettings.CountdownTimer = PPTAddInShowbar.iTTTPSettings.TPCountdownType.CLOCK
            Case 4
                g_oSettings.CountdownTimer = PPTAddInShowbar.iTTTPSettings.TPCountdownType.GEMSTONE
        End Select
    End Sub
    Private Sub gbxQuestions_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gbxQuestions.Enter

    End Sub
    Private Sub cpFirstResponse_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles cpFirstResponse.Load

    End Sub
    Private Sub cpStartingCell_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cpStartingCell.Load

    End Sub
    Private Sub lblStartingCellColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblStartingCellColor.Click

    End Sub

#Region "Apply All Helper Functions"
    ''' <summary>
    ''' Every Apply All button goes through here; Message names the setting and Data carries its
    ''' current value as text, so callers passing an Integer, Boolean or Double rely on implicit
    ''' conversion to String, which turns True into "True" and a Double into its current-culture
    ''' text.
    ''' </summary>
    Private Sub ApplyAll(ByVal Message As String, ByVal Data As String)
        g_oSettings.RaiseApplyAll(Message, Data)
    End Sub
#End Region

#Region "Apply All Button Click"
    ''' <summary>
    ''' Builds a two-line payload: the ChartColorType enum as an Integer, a newline, then the ten
    ''' chart color indexes and the defined label color, separated by commas.
    ''' </summary>
    Private Sub btnApplyAll_ChartColors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_ChartColors.Click
        Dim s As String = ""
        Dim i As Integer
        s = CStr(CInt(g_oSettings.ChartColorType)) & vbNewLine
        ' The loop appends slots 0 to 8; when a For loop finishes its counter is one past the
        ' upper bound, so i is 9 at the next line and slot 9 is appended outside the loop.
        For i = 0 To 8
            s &= g_oSettings.TPChartColors(i) & ","
        Next
        s &= g_oSettings.TPChartColors(i) & ","
        ' The label color is the last field, with no trailing comma. For example ChartColorType 1,
        ' colors equal to their slot numbers and label color 3 give "1" & vbNewLine &
        ' "0,1,2,3,4,5,6,7,8,9,3".
        s &= g_oSettings.DefinedLabelColor
        ApplyAll("TPChartColors", s)
    End Sub

    Private Sub btnApplyAll_ChartLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_ChartLabels.Click
        ' The enum is sent as its underlying Integer and then becomes text through ApplyAll's
        ' String parameter, so the receiver gets a number rather than the enum name.
        ApplyAll("TPChartLabelFormat", CInt(g_oSettings.TPChartLabelFormat))
    End Sub

    Private Sub btnApplyAll_ChartValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_ChartValues.Click
        ApplyAll("TPChartValueFormat", CInt(g_oSettings.TPChartValueFormat))
    End Sub

    Private Sub btnApplyAll_ShowResults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_ShowResults.Click
        ' Boolean settings arrive at RaiseApplyAll as "True" or "False".
        ApplyAll("TPShowResults", g_oSettings.TPShowResults)
    End Sub

    Private Sub btnApplyAll_AutoFormatCharts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_AutoFormatCharts.Click
        ApplyAll("TPAutoFormatChart", g_oSettings.TPAutoFormatChart)
    End Sub

    Private Sub btnApplyAll_FirstResponse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_FirstResponse.Click
        ApplyAll("TPAcceptFirstResponseOnly", g_oSettings.AcceptFirstResponseOnly)
    End Sub

    Private Sub btnApplyAll_BulletFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_BulletFormat.Click
        ApplyAll("TPDefaultBulletStyle", CInt(g_oSettings.DefaultBulletStyle))
    End Sub

    Private Sub btnApplyAll_AutoAdvance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_AutoAdvance.Click
        ApplyAll("AutoAdvanceAfterObjects", g_oSettings.AutoAdvanceAfterObjects)
    End Sub

    Private Sub btnApplyAll_AutoOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_AutoOpen.Click
        ApplyAll("AutoOpenPolling", g_oSettings.AutoOpenPolling)
    End Sub

    Private Sub btnApplyAll_CountdownSeconds_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApplyAll_CountdownSeconds.Click
        ' The value sent is the one last committed by txtCountdownTime_LostFocus, not necessarily
        ' the text currently shown in the box.
        ApplyAll("TPDefaultCountdownTime", g_oSettings.DefaultCountdownTime)
    End Sub

    Private Sub btnApplyAll_CountdownSound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_CountdownSound.Click
        ' Sends the full path stored by btnCountdownSound_Click.
        ApplyAll("CountdownSound", g_oSettings.CountdownSound)
    End Sub

    Private Sub btnApplyAll_CorrectPoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_CorrectPoints.Click
        ' The Double point value is turned into text with the current culture, so 2.5 becomes
        ' "2,5" under a culture that uses a comma as decimal separator.
        ApplyAll("TPDefaultCorrectPointValue", g_oSettings.DefaultCorrectPointValue)
    End Sub

    Private Sub btnApplyAll_IncorrectPoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_IncorrectPoints.Click
        ApplyAll("TPDefaultIncorrectPointValue", g_oSettings.DefaultIncorrectPointValue)
    End Sub

    Private Sub btnApplyAll_Prompts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_Prompts.Click
        ' Sends the prompt text as last committed by txtPromptText_LostFocus; it is already a
        ' String and needs no conversion.
        ApplyAll("PromptMessage", g_oSettings.PromptMessage)
    End Sub

    Private Sub btnApplyAll_CorrectOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_CorrectOnly.Click
        ApplyAll("TPDisplayCorrectRespondersOnly", g_oSettings.DisplayCorrectRespondersOnly)
    End Sub

    Private Sub btnApplyAll_FastestPartInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_FastestPartInfo.Click
        ' The fastest-responders display choice is sent as the Integer of its TTParticipantDisplay
        ' value.
        ApplyAll("TPParticipantInfo_FastestResponders", CInt(g_oSettings.ParticipantInfo_FastestResponders))
    End Sub

#End Region
End Class
