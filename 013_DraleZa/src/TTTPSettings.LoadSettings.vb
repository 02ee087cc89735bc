' A settings panel that fills its combo boxes with choices when it is built, then on Load copies
' every value from the global settings object into its checkboxes, combo boxes, color pickers and
' text boxes. The two steps must run in that order, because LoadSettings selects combo entries by
' position or by item, and an index past the end of an empty list throws. Each enumeration value
' is turned into a fixed list position that must match the order in which the matching Initialize
' routine added its items. For example, the chart color scheme uses PowerPoint at 0, Defined at 1
' and Correct/Incorrect at 2.
Imports System.Collections.Generic
Imports Lorvonia.TTSessionLibrary.TTQuestion
Imports PPTAddInShowbar

Imports Microsoft.Win32

Partial Friend Class TTTPSettings
    Inherits UserControl
    Implements iTTSettingsControl

#Region "Controls"
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Stays False through construction and the whole Load handler, and becomes True only after
    ''' LoadSettings has filled every control.
    ''' </summary>
    Private _ready As Boolean = False
#End Region

#Region "New"

    ''' <summary>
    ''' InitializeComponent creates the controls, and each Initialize call then fills one combo
    ''' box's item list, so that LoadSettings later finds the positions it selects.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        InitializeChartColorsMenu()
        InitializeChartLabelsMenu()
        InitializeChartValueMenu()
        InitializeDefaultChartTypeMenu()
        InitializeResponseDivisorMenu()
        InitializeDisplayResultsMenu()
        InitializeBulletFormatMenu()
        InitializeCountdownTimerMenu()
        InitializeResponseGridTypeMenu()
        InitializeResponseGridTextMenu()
        InitializeRotationIntervalMenu()
        InitializeResponseGridFontSizeMenu()
        InitializeNumResponsesMenu()
        InitializePromptMenu()
        ' Each of these three groups serves two combo boxes in LoadSettings. Info and count each
        ' cover fastest responders and participant scores, and calculation covers participant and
        ' team scores.
        InitializeParticipantInfoMenus()
        InitializeParticipantCountMenus()
        InitializeScoreCalculationMenus()
        InitializeTeamDisplayCountMenu()

    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Clicking the bare background of the panel moves keyboard focus to the control itself.
    ''' </summary>
    Private Sub TTTPSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        Me.Focus()
    End Sub


    Private Sub TTTPSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The multi-response controls are toggled from the global flag before any values are
        ' loaded, and chkMultipleResponses itself is set later inside LoadSettings.
        ToggleMultiResponseSettings(g_oSettings.MultipleResponses)

        ' The global settings object is passed in, so the write-backs to g_oSettings inside
        ' LoadSettings assign each of those properties to itself on this path.
        LoadSettings(g_oSettings)

        ' Set last, so it stays False while LoadSettings changes the controls.
        _ready = True

    End Sub

#End Region

    ''' <summary>
    ''' Copies each setting into its control. Enum values go through Select Case to a list position,
    ''' and a value that matches no Case leaves that combo box's selection as it was. Numeric
    ''' choices such as rotation time and response limit are selected by item rather than by
    ''' position, so they depend on the stored value equalling one of the list's items.
    ''' </summary>
    Private Sub LoadSettings(ByVal settings As TCSettings)

        'Chart settings
        Select Case settings.ChartColorType
            Case TCSettings.TPChartColorType.POWERPOINT_SCHEME
                cboChartColors.SelectedIndex = 0
            Case TCSettings.TPChartColorType.DEFINED
                cboChartColors.SelectedIndex = 1
            Case TCSettings.TPChartColorType.CORRECT_INCORRECT
                cboChartColors.SelectedIndex = 2
        End Select

        ' TPChartColors is read at positions 0 through 9, so it must hold at least ten entries or
        ' this throws.
        cpChartColor1.ColorIndex = settings.TPChartColors(0)
        cpChartColor2.ColorIndex = settings.TPChartColors(1)
        cpChartColor3.ColorIndex = settings.TPChartColors(2)
        cpChartColor4.ColorIndex = settings.TPChartColors(3)
        cpChartColor5.ColorIndex = settings.TPChartColors(4)
        cpChartColor6.ColorIndex = settings.TPChartColors(5)
        cpChartColor7.ColorIndex = settings.TPChartColors(6)
        cpChartColor8.ColorIndex = settings.TPChartColors(7)
        cpChartColor9.ColorIndex = settings.TPChartColors(8)
        cpChartColor10.ColorIndex = settings.TPChartColors(9)
        cpDefinedLabelColor.ColorIndex = settings.DefinedLabelColor

        ' Only two label formats are mapped, and AnswerLetter lands on position 1, the item that
        ' InitializeChartLabelsMenu adds as Bullets.
        Select Case settings.TPChartLabelFormat
            Case TTChart.ITTChartSettings.LabelFormat.AnswerText
                cboChartLabels.SelectedIndex = 0
            Case TTChart.ITTChartSettings.LabelFormat.AnswerLetter
                cboChartLabels.SelectedIndex = 1
        End Select

        ' Positions 0 to 3 follow InitializeChartValueMenu's order: count, then the 0, 00 and 000
        ' percentage formats.
        Select Case settings.TPChartValueFormat
            Case TTChart.ITTChartSettings.DataValueFormat.ResponseCount
                cboChartValue.SelectedIndex = 0
            Case TTChart.ITTChartSettings.DataValueFormat.Percentage0
                cboChartValue.SelectedIndex = 1
            Case TTChart.ITTChartSettings.DataValueFormat.Percentage00
                cboChartValue.SelectedIndex = 2
            Case TTChart.ITTChartSettings.DataValueFormat.Percentage000
                cboChartValue.SelectedIndex = 3
        End Select

        ' Seven chart types map to positions 0 to 6, which must follow the order used by
        ' InitializeDefaultChartTypeMenu.
        Select Case settings.TPChartType
            Case TTChart.ITTChartSettings.TTChartType.BarChart
                cboDefaultChartType.SelectedIndex = 0
            Case TTChart.ITTChartSettings.TTChartType.BarChart3D
                cboDefaultChartType.SelectedIndex = 1
            Case TTChart.ITTChartSettings.TTChartType.ColumnChart
                cboDefaultChartType.SelectedIndex = 2
            Case TTChart.ITTChartSettings.TTChartType.ColumnChart3D
                cboDefaultChartType.SelectedIndex = 3
            Case TTChart.ITTChartSettings.TTChartType.LineChart
                cboDefaultChartType.SelectedIndex = 4
            Case TTChart.ITTChartSettings.TTChartType.PieChart
                cboDefaultChartType.SelectedIndex = 5
            Case TTChart.ITTChartSettings.TTChartType.PieChart3D
                cboDefaultChartType.SelectedIndex = 6
        End Select

        ' The divisor picks which entries a percentage is taken over: all entries, only correct
        ' ones, or only incorrect ones.
        Select Case settings.TPResponseDivisor
            Case TTChart.ITTChartSettings.TTResponseDivisor.AllResponseEntries
                cboResponseDivisor.SelectedIndex = 0
            Case TTChart.ITTChartSettings.TTResponseDivisor.AllCorrectEntries
                cboResponseDivisor.SelectedIndex = 1
            Case TTChart.ITTChartSettings.TTResponseDivisor.AllIncorrectEntries
                cboResponseDivisor.SelectedIndex = 2
        End Select

        chkShowResults.Checked = settings.TPShowResults

        chkAutoFormatChart.Checked = settings.TPAutoFormatChart

        Select Case settings.ResultsDisplay
            Case TTChart.ITTChartSettings.ResultsDisplayType.SlideAddOn
                cboResultsDisplay.SelectedIndex = 0
            Case TTChart.ITTChartSettings.ResultsDisplayType.Window
                cboResultsDisplay.SelectedIndex = 1
        End Select

        chkAcceptFirstResponseOnly.Checked = settings.AcceptFirstResponseOnly

        'Responses tab

        Select Case settings.DefaultBulletStyle
            Case Lorvonia.TTSessionLibrary.TTBulletStyle.ALPHA_UPPER
                cboBulletFormat.SelectedIndex = 0
            Case Lorvonia.TTSessionLibrary.TTBulletStyle.ALPHA_LOWER
                cboBulletFormat.SelectedIndex = 1
            Case Lorvonia.TTSessionLibrary.TTBulletStyle.NUMERIC
                cboBulletFormat.SelectedIndex = 2
            Case Lorvonia.TTSessionLibrary.TTBulletStyle.NUMERIC_ZERO
                cboBulletFormat.SelectedIndex = 3
        End Select

        'set auto layout settings
        chkAutoAdvanceAfterObjects.Checked = settings.AutoAdvanceAfterObjects

        chkAutomaticallyOpenPolling.Checked = settings.AutoOpenPolling

        Select Case settings.CountdownTimer
            Case PPTAddInShowbar.iTTTPSettings.TPCountdownType.NONE
                cboCountdownTimer.SelectedIndex = 0
            Case PPTAddInShowbar.iTTTPSettings.TPCountdownType.SQUARE
                cboCountdownTimer.SelectedIndex = 1
            Case PPTAddInShowbar.iTTTPSettings.TPCountdownType.LETTER
                cboCountdownTimer.SelectedIndex = 2
            Case PPTAddInShowbar.iTTTPSettings.TPCountdownType.CLOCK
                cboCountdownTimer.SelectedIndex = 3
            Case PPTAddInShowbar.iTTTPSettings.TPCountdownType.GEMSTONE
                cboCountdownTimer.SelectedIndex = 4
        End Select

        ' The numeric value is converted to text implicitly. The next line copies it into the
        ' global settings, which matters only when a different settings object is passed in.
        txtCountdownTime.Text = settings.DefaultCountdownTime
        g_oSettings.DefaultCountdownTime = settings.DefaultCountdownTime

        'timer sound
        txtCountdownSound.Text = settings.CountdownSound
        g_oSettings.CountdownSound = settings.CountdownSound

        'answer grid settings
        chkResponseGrid.Checked = settings.TPResponseGrid

        Select Case settings.TPResponseGridType
            Case Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.TABLE
                cboResponseGridType.SelectedIndex = 0
            Case Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.RESPONSE
                cboResponseGridType.SelectedIndex = 1
            Case Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.NONRESPONSE
                cboResponseGridType.SelectedIndex = 2
        End Select

        Select Case settings.TPCellText
            Case TTResponseGrids.iTTGridSettings.eCellText.AllResponses
                cboResponseGridText.SelectedIndex = 0
            Case TTResponseGrids.iTTGridSettings.eCellText.Number
                cboResponseGridText.SelectedIndex = 1
            Case TTResponseGrids.iTTGridSettings.eCellText.CorrectResponses
                cboResponseGridText.SelectedIndex = 2
        End Select

        ' Selected by value, so the stored rotation time and font size must be items that the
        ' rotation and font-size Initialize routines put in the lists.
        cboRotationInterval.SelectedItem = settings.TPRotationTime
        cboFontSize.SelectedItem = settings.TPFontSize

        ' Response grid cells use actual Color values, whereas the chart pickers above take color
        ' indexes.
        cpStartingCell.Color = settings.TPCellColor1
        cpFirstResponse.Color = settings.TPCellColor2
        cpSecondResponse.Color = settings.TPCellColor3
        cpThirdResponse.Color = settings.TPCellColor4

        'grading settings
        chkMultipleResponses.Checked = settings.MultipleResponses
        ' The response limit is also selected by value from the list built by
        ' InitializeNumResponsesMenu.
        cboNumResponses.SelectedItem = settings.ResponseLimit
        chkAllowDuplicates.Checked = settings.AllowDuplicates
        chkAllOrNothingScoring.Checked = settings.AllOrNothingScoring

        ' The point values are shown as text, and the paired assignments keep the global copy
        ' equal to the values loaded here.
        txtCorrectPointValue.Text = settings.DefaultCorrectPointValue
        g_oSettings.DefaultCorrectPointValue = settings.DefaultCorrectPointValue

        txtIncorrectPointValue.Text = settings.DefaultIncorrectPointValue
        g_oSettings.DefaultIncorrectPointValue = settings.DefaultIncorrectPointValue

        ' Five prompt styles map to positions 0 to 4 in the order InitializePromptMenu must use.
        Select Case settings.PromptType
            Case iTTTPSettings.PromptTypes.None
                cboPrompt.SelectedIndex = 0
            Case iTTTPSettings.PromptTypes.Bevel
                cboPrompt.SelectedIndex = 1
            Case iTTTPSettings.PromptTypes.Explosion
                cboPrompt.SelectedIndex = 2
            Case iTTTPSettings.PromptTypes.Speech
                cboPrompt.SelectedIndex = 3
            Case iTTTPSettings.PromptTypes.Marquis
                cboPrompt.SelectedIndex = 4
        End Select

        chkDisplayCorrectRespondersOnly.Checked = settings.DisplayCorrectRespondersOnly

        'participant info menus

        ' Fastest responders scores
        Select Case settings.ParticipantInfo_FastestResponders
            ' The NAME, DEVICE_ID and USER_ID mapping to positions 0 to 2 is repeated for the
            ' participant scores box below, so both lists need the same item order.
            Case Lorvonia.TTSessionLibrary.TTParticipantDisplay.NAME
                cboParticipantInfo.SelectedIndex = 0
            Case Lorvonia.TTSessionLibrary.TTParticipantDisplay.DEVICE_ID
                cboParticipantInfo.SelectedIndex = 1
            Case Lorvonia.TTSessionLibrary.TTParticipantDisplay.USER_ID
                cboParticipantInfo.SelectedIndex = 2
        End Select

        ' Fastest responders count
        cboParticipantCount.SelectedItem = settings.ParticipantCount_FastestResponders

        ' Participant scores
        Select Case settings.ParticipantInfo_ParticipantScores
            Case Lorvonia.TTSessionLibrary.TTParticipantDisplay.NAME
                cboParticipantInfo_ParticipantScores.SelectedIndex = 0
            Case Lorvonia.TTSessionLibrary.TTParticipantDisplay.DEVICE_ID
                cboParticipantInfo_ParticipantScores.SelectedIndex = 1
            Case Lorvonia.TTSessionLibrary.TTParticipantDisplay.USER_ID
                cboParticipantInfo_ParticipantScores.SelectedIndex = 2
        End Select

        ' Participant scores count
        cboParticipantCount_ParticipantScores.SelectedItem = settings.ParticipantCount_ParticipantScores

        ' Participant score calculation
        Select Case settings.ScoreCalculation_ParticipantScores
            ' SESSION is position 0 and LAST_QUESTION is position 1, here and again for team
            ' scores below.
            Case Lorvonia.TTSessionLibrary.TTScoreCalculation.SESSION
                cboScoreCalculation_ParticipantScores.SelectedIndex = 0
            Case Lorvonia.TTSessionLibrary.TTScoreCalculation.LAST_QUESTION
                cboScoreCalculation_ParticipantScores.SelectedIndex = 1
        End Select

        ' Fastest responding teams count
        cboTeamDisplayCount.SelectedItem = settings.TeamDisplayCount

        ' Include negative score teams
        chkIncludeNegativePointTeams.Checked = settings.IncludeTeamsWithNegativePoints

        ' Team scores calculation
        Select Case settings.ScoreCalculation_TeamScores
            Case Lorvonia.TTSessionLibrary.TTScoreCalculation.SESSION
                cboScoreCalculation_TeamScores.SelectedIndex = 0
            Case Lorvonia.TTSessionLibrary.TTScoreCalculation.LAST_QUESTION
                cboScoreCalculation_TeamScores.SelectedIndex = 1
        End Select

        chkIncludeNonResponders.Checked = settings.IncludeNonResponders

        chkRacingWinnerBoard.Checked = settings.RacingWinnerBoard

        ' The property name Threshhold is spelled this way on the settings type. Like the other
        ' text fields, its value is written back to the global settings after display.
        txtThreshold.Text = settings.Threshhold
        g_oSettings.Threshhold = settings.Threshhold

        txtAnimatedImage.Text = settings.AnimatedImage
        g_oSettings.AnimatedImage = settings.AnimatedImage

        txtPromptText.Text = settings.PromptMessage
        g_oSettings.PromptMessage = settings.PromptMessage

        ' The remaining checkboxes map one-to-one onto boolean settings and need no translation.
        chkOpenConnectionInfoOnPresentationStart.Checked = settings.OpenConnectionInfoOnPresentationStart

        chkCollapseShowbar.Checked = settings.CollapseShowbar
        chkDisplayShowbar.Checked = settings.DisplayShowbar

        chkIncludePowerPointPresentation.Checked = settings.IncludePPPresentation
        chkUseSecondaryMonitor.Checked = settings.UseSecondaryMonitor

    End Sub

#Region "Private Menu Init's"

    ''' <summary>
    ''' The order of these three adds defines the positions that LoadSettings selects for
    ''' ChartColorType.
    ''' </summary>
    Private Sub InitializeChartColorsMenu()
        cboChartColors.Items.Add(My.Resources.Localization.PowerPointScheme)
        cboChartColors.Items.Add(My.Resources.Localization.DefinedScheme)
        cboChartColors.Items.Add(My.Resources.Localization.CorrectScheme)
    End Sub

    Private Sub InitializeChartLabelsMenu()
        ' AddRange keeps the array order, so AnswerText is position 0 and Bullets is position 1,
        ' matching the AnswerText and AnswerLetter cases in LoadSettings.
        cboChartLabels.Items.AddRange(New Object() {My.Resources.Localization.AnswerText, My.Resources.Localization.Bullets})
    End Sub

    Private Sub InitializeChartValueMenu()
        ' These four items line up with the ResponseCount and the 0, 00 and 000 percentage cases
        ' in LoadSettings. Inserting one here would shift every later position.
        cboChartValue.Items.Add(My.Resources.Localization.ResponseCount)
        cboChartValue.Items.Add(My.Resources.Localization._0Percent)
        cboChartValue.Items.Add(My.Resources.Localization._00Percent)
        cboChartValue.Items.Add(My.Resources.Localization._000Percent)
    End Sub

#End Region

End Class
