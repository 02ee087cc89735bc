' A WinForms user control that shows and edits a slide's chart and countdown settings, keeping
' most of them as PowerPoint tags on the slide and its shapes. A caller hands over a slide and
' shape through SetTPEditChart, SetTPChart or SetTPCountdown. These store the references in the
' m_o* fields, read the slide's IsReadOnly tag and set bUpdating while AddChartControls or
' AddCountdownControls position panels (ShowControl) and copy tag values into controls
' (SetControls). ToggleControls then enables or disables the inputs. The event handlers later
' write user changes back to tags or pass them to ITPSlide.ApplySetting. They check bUpdating, and
' the color pickers check m_bIgnoreColorChange, so that loading values into controls does not
' write them straight back.
Imports Microsoft.Office.Interop

Public Class TTObjectSettings

    ''' <summary>
    ''' Used to determine if we are Polling in the Polling Module or in a DraleZa sessions.
    ''' This should be set when creating the settings object.
    ''' </summary>
    Private bInDraleZa As Boolean = True
    ''' <summary>
    ''' Backed by bInDraleZa, which starts as True; the property only stores and returns that value.
    ''' </summary>
    Property InDraleZa() As Boolean
        Set(value As Boolean)
            bInDraleZa = value
        End Set
        Get
            Return bInDraleZa
        End Get
    End Property

    ''' <summary>
    ''' Creates a new instance of settings object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DoubleBuffered = True

    End Sub

    ''' <summary>
    ''' The slide whose settings are shown. Each Set* method that gets a shape replaces it, and
    ''' Initialize clears it; most handlers read it.
    ''' </summary>
    Private m_oTPSlide As ITPSlide = Nothing                            ' the draleza slide
    ''' <summary>
    ''' Null when the slide has no chart or after SetTPEditChart; the chart handlers test it before
    ''' writing any tag.
    ''' </summary>
    Private m_oTPChartShape As PowerPoint.Shape = Nothing               ' the draleza chart shape
    ''' <summary>
    ''' The countdown shape whose TPCountdownSeconds and TPCountdownSound tags are read in
    ''' SetControls and written by the sound and seconds handlers.
    ''' </summary>
    Private m_oTPCountdownShape As PowerPoint.Shape = Nothing           ' the draleza countdown shape

    ''' <summary>
    ''' Raised only around the bulk picker assignment in SetControls, so each picker's ColorChanged
    ''' event reaches UpdateColors and returns without rewriting the RGBColors tag.
    ''' </summary>
    Private m_bIgnoreColorChange As Boolean = False               'Keeps the color changes from doing things we don't want when initializing the control

    ''' <summary>
    ''' True while SetTPChart or SetTPCountdown fill the controls; most handlers skip writing back
    ''' while it is set, because setting SelectedIndex or Checked in code raises their events.
    ''' </summary>
    Private bUpdating As Boolean = False
    ''' <summary>
    ''' Running tab order that grows by one on each ShowControl call, so controls get tab indexes in
    ''' the order they were shown.
    ''' </summary>
    Private iTabIndex As Integer = 0

    ''' <summary>
    ''' On first load only the "no slide selected" label is shown, placed at y = 5.
    ''' </summary>
    Private Sub TTObjectSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        HideAllSlideTypeControls()
        ShowControl(lblNoSlideSelected, 5)
    End Sub

    ''' <summary>
    ''' Set the controls for editing the chart.
    ''' </summary>
    ''' <param name="oTPSlide">The slide whose chart is edited.</param>
    ''' <remarks></remarks>
    Public Sub SetTPEditChart(ByVal oTPSlide As ITPSlide)
        ' Never set to True here, so ToggleControls below always enables pnlChart's inputs.
        Dim bReadOnly As Boolean = False

        SuspendLayout()

        ' The chart shape is cleared, so every chart handler's null check on m_oTPChartShape stops
        ' it from writing tags while in this mode.
        m_oTPSlide = oTPSlide
        m_oTPChartShape = Nothing

        ' Only pnlChart stays visible; the header, footer, colors and refresh subpanels are
        ' hidden.
        pnlChartFooter.Visible = False
        pnlChart.Visible = True
        pnlChartHeader.Visible = False
        pnlColors.Visible = False
        pnlRefresh.Visible = False
        ToggleControls(pnlChart, Not bReadOnly)
        ' Reset here as well, so handlers respond to user edits after this call even if an earlier
        ' fill left the flag set.
        bUpdating = False

        ResumeLayout()

    End Sub

    ''' <summary>
    ''' Set the controls for an existing chart.
    ''' </summary>
    ''' <param name="oChartShape">The shape that contains the path to the chart.</param>
    ''' <remarks></remarks>
    Public Sub SetTPChart(ByVal oTPSlide As ITPSlide, ByRef oChartShape As PowerPoint.Shape)
        Dim bReadOnly As Boolean = False
        Dim oChart As ITPChart

        'Hide the container panel for the chart settings
        If oChartShape Is Nothing Then
            ' Without a chart shape the chart and color UI is hidden and the field is cleared. The
            ' method returns before SuspendLayout, so there is no ResumeLayout to pair with it.
            btnChart.Visible = False
            btnColors.Visible = False
            HideControl(pnlColors)
            HideControl(pnlChart)
            m_oTPChartShape = Nothing
            Exit Sub
        End If

        ' Layout is suspended so the many visibility and position changes below are laid out once,
        ' at ResumeLayout.
        SuspendLayout()

        m_oTPSlide = oTPSlide
        m_oTPChartShape = oChartShape

        ' The slide counts as read-only when its IsReadOnly tag equals "true" in any letter case;
        ' any other value leaves it editable.
        If m_oTPSlide.PowerPointSlide IsNot Nothing Then
            If m_oTPSlide.PowerPointSlide.Tags("IsReadOnly").ToUpper = "TRUE" Then
                bReadOnly = True
            End If
        End If

        ' The loaded chart object is used only to choose which controls to show; the settings
        ' themselves come from the shape's tags in SetControls.
        oChart = TPChart.LoadChart(oTPSlide, oChartShape)

        ' Set before AddChartControls, because SetControls assigns combo indexes and checkboxes
        ' whose change events would otherwise call ApplySetting or write tags.
        bUpdating = True

        ' Word-cloud charts get no chart or color settings at all; every other type shows its
        ' panels and is then enabled or disabled as a whole.
        If oChart.ChartType <> ITPChart.TpChartType.WORDCLOUD Then
            AddChartControls(oChart)
            ToggleControls(pnlChart, Not bReadOnly)

            ' This runs after ToggleControls on purpose. Horizontal, offset and responses-only
            ' charts keep the label combo disabled even on an editable slide; in the other order,
            ' ToggleControls would re-enable it.
            If oChart.ChartType = ITPChart.TpChartType.HORIZONTAL Or oChart.ChartType = ITPChart.TpChartType.OFFSET Or
                    oChart.ChartType = ITPChart.TpChartType.RESPONSESONLY Then
                cboChartLabels.Enabled = False
            End If
        Else
            btnChart.Visible = False
            pnlChart.Visible = False
            btnColors.Visible = False
            pnlColors.Visible = False
        End If

        ' Cleared only after SetControls has finished, so later user changes go through the
        ' handlers.
        bUpdating = False
        ResumeLayout()

    End Sub

    ''' <summary>
    ''' Set the controls for the timer.
    ''' </summary>
    ''' <param name="oCountdownShape">The shape that holds the countdown timer.</param>
    ''' <remarks></remarks>
    Public Sub SetTPCountdown(ByVal oTPSlide As ITPSlide, ByRef oCountdownShape As PowerPoint.Shape)
        Dim bReadOnly As Boolean = False

        ' Without a countdown shape, Panel1 is hidden and nothing else changes, including
        ' m_oTPCountdownShape.
        If oCountdownShape Is Nothing Then
            HideControl(Panel1)
            Exit Sub
        End If

        SuspendLayout()

        m_oTPSlide = oTPSlide
        m_oTPCountdownShape = oCountdownShape

        If m_oTPSlide.PowerPointSlide IsNot Nothing Then
            If m_oTPSlide.PowerPointSlide.Tags("IsReadOnly").ToUpper = "TRUE" Then
                bReadOnly = True
            End If
        End If

        ' Guards the control updates made by AddCountdownControls/SetControls, the same way as in
        ' SetTPChart.
        bUpdating = True

        AddCountdownControls()
        ' pnlCountdown follows the slide's IsReadOnly tag, computed the same way as for charts.
        ToggleControls(pnlCountdown, Not bReadOnly)

        bUpdating = False
        ResumeLayout()

        ' Panel1 is made visible only after layout resumes, once its contents have been filled.
        Panel1.Visible = True
    End Sub


    ''' <summary>
    ''' Enables or disables the control passed in and all of it's children.
    ''' </summary>
    ''' <param name="enableControls">If set to <c>true</c> [enable controls].</param>
    Public Sub ToggleControls(ByRef parentCtrl As Control, enableControls As Boolean)
        'If we are disabling, then disable everything that is not a container.
        If Not (TypeOf parentCtrl Is Panel OrElse TypeOf parentCtrl Is Label OrElse
            TypeOf parentCtrl Is CYVIRO.TTExpandingPanel OrElse TypeOf parentCtrl Is TTUserControls.TTQuestionSettings) Then
            ' A disabled WinForms container disables all its children, so panels, labels and the
            ' two container types are always enabled and only the leaf inputs take the requested
            ' state.
            parentCtrl.Enabled = enableControls
        Else
            'Always enable containers
            parentCtrl.Enabled = True
        End If
        ' Depth-first recursion over every descendant, so nested panels are handled the same way
        ' at each level.
        If parentCtrl.HasChildren Then
            For Each ctrlChild As Control In parentCtrl.Controls
                ToggleControls(ctrlChild, enableControls)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resets the slide and shape references.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initialize()
        ' Clears all three references, so the null checks in the handlers turn their writes into
        ' no-ops.
        m_oTPSlide = Nothing
        m_oTPChartShape = Nothing
        m_oTPCountdownShape = Nothing
    End Sub

    ''' <summary>
    ''' Add the Chart objects to the settings
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddChartControls(chart As ITPChart)
        ' Vertical position for pnlChart; ShowControl places it at y = 5.
        Dim iHeight As Integer = 5

        btnChart.Visible = True
        btnColors.Visible = True
        ' Responses-only charts show the footer, refresh and text-color panel but hide the header
        ' and color choices. Every other type shows those and hides the text-color panel.
        If chart.ChartType = ITPChart.TpChartType.RESPONSESONLY Then
            pnlRefresh.Visible = True
            pnlChartHeader.Visible = False
            pnlChartFooter.Visible = True
            pnlColors.Visible = False
            btnColors.Visible = False
            pnlResponsesOnlyColor.Visible = True
        Else
            pnlChartHeader.Visible = True
            pnlColors.Visible = True
            pnlRefresh.Visible = True
            btnColors.Visible = True
            pnlChartFooter.Visible = True
            pnlResponsesOnlyColor.Visible = False
        End If
        ' Also gives pnlChart the next tab index from iTabIndex.
        ShowControl(pnlChart, iHeight)

        ' Copies the tag values into the now-visible controls; the caller has already set
        ' bUpdating.
        SetControls()
    End Sub

    ''' <summary>
    ''' Add the countdown objects to the settings
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddCountdownControls()
        Dim iHeight As Integer = 5

        ' Places pnlCountdown at y = 5, then fills it from the countdown shape's tags in
        ' SetControls.
        ShowControl(pnlCountdown, iHeight)

        SetControls()
    End Sub

    ''' <summary>
    ''' Shows and hides the controls based on the type of slide we are working with
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Returns the control to its first-load state: only the "no slide selected" label is
        ' shown.
        HideAllSlideTypeControls()
        ShowControl(lblNoSlideSelected, 5)
    End Sub

    ''' <summary>
    ''' Shows and positions the given control
    ''' </summary>
    ''' <param name="oControl">the control to show</param>
    ''' <param name="height">the control's vertical position; afterwards moved below the control</param>
    ''' <remarks></remarks>
    Private Sub ShowControl(ByRef oControl As Control, ByRef height As Integer)
        ' Shows the control, gives it the next tab index and moves it to y = height, keeping its
        ' X.
        oControl.Visible = True
        oControl.TabIndex = iTabIndex
        iTabIndex += 1
        oControl.Location = New Point(oControl.Location.X, height)

        ' ByRef lets a caller stack controls: for height 5 and a control 100 pixels tall, the
        ' control goes to y = 5 and height becomes 110. A literal argument such as 5 is passed as
        ' a temporary, so the update has no effect there.
        height += oControl.Height + 5
    End Sub

    Private Sub HideAllSlideTypeControls()
        ' Only the "no slide selected" label is hidden here; chart and countdown panels are hidden
        ' elsewhere.
        lblNoSlideSelected.Visible = False
    End Sub

    Private Sub HideControl(oControl As Panel)
        ' Takes a Panel, which is why the chart and countdown paths pass panels here.
        oControl.Visible = False
    End Sub

    ''' <summary>
    ''' Set the controls based on the Chart object
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetControls()
        ' Holds the 11 comma-separated color entries: ten chart colors followed by the label color
        ' at index 10.
        Dim TempColorArray() As String = Nothing

        'For the autoformat chart control

        Try
            ' Any exception while reading the slide tags is swallowed, so the two checkboxes keep
            ' their previous state. Auto-format is checked unless the tag reads FALSE;
            ' auto-advance is unchecked unless it reads TRUE.
            If Not (m_oTPSlide Is Nothing) Then
                If Not (m_oTPSlide.PowerPointSlide Is Nothing) Then
                    If m_oTPSlide.PowerPointSlide.Tags.Item("AutoFormatChart").ToUpper = "FALSE" Then
                        chkAutoFormatChart.Checked = False
                    Else
                        chkAutoFormatChart.Checked = True
                    End If

                    ' A missing AutoAdvanceSlide tag leaves auto-advance unchecked.
                    If Not m_oTPSlide.PowerPointSlide.Tags.Item("AutoAdvanceSlide") Is Nothing Then
                        If m_oTPSlide.PowerPointSlide.Tags.Item("AutoAdvanceSlide").ToUpper = "TRUE" Then
                            chkAutoAdvanceSlide.Checked = True
                        Else
                            chkAutoAdvanceSlide.Checked = False
                        End If
                    Else
                        chkAutoAdvanceSlide.Checked = False
                    End If
                End If
            End If
        Catch oEx As Exception
        End Try

        'Hide autoformat chart checkbox if not a polling slide
        If m_oTPSlide.IsPollingSlide = False Then
            ' Non-polling slides hide the countdown button and panel and the auto-format checkbox;
            ' polling slides show them.
            btnCountdown.Visible = False
            pnlCountdown.Visible = False
            chkAutoFormatChart.Visible = False
        Else
            chkAutoFormatChart.Visible = True
            btnCountdown.Visible = True
            pnlCountdown.Visible = True
            ' Countdown fields are filled only when a countdown shape was passed to
            ' SetTPCountdown.
            If Not m_oTPCountdownShape Is Nothing Then
                Try
                    If Not m_oTPCountdownShape Is Nothing Then
                        ' A stored value of "0" is rewritten to "1" in the tag before it is shown,
                        ' so the box reads 1. Non-numeric text makes CInt throw, and the catch
                        ' leaves the box unchanged.
                        If Not m_oTPCountdownShape.Tags("TPCountdownSeconds") = "" Then
                            If CInt(m_oTPCountdownShape.Tags("TPCountdownSeconds")) = 0 Then m_oTPCountdownShape.Tags.Add("TPCountdownSeconds", "1")
                            tbCountdownSeconds.Text = CInt(m_oTPCountdownShape.Tags("TPCountdownSeconds"))
                        End If
                    End If
                Catch oEx As Exception
                End Try
                ' The sound box mirrors the TPCountdownSound tag and is cleared when the tag is
                ' empty.
                Try
                    If Not m_oTPCountdownShape.Tags("TPCountdownSound") = "" Then
                        txtCountdownSound.Text = m_oTPCountdownShape.Tags("TPCountdownSound")
                    Else
                        txtCountdownSound.Text = ""
                    End If
                Catch oEx As Exception
                End Try
            End If
        End If

        'For the Chart settings
        If Not m_oTPChartShape Is Nothing Then
            ' Priority-ranking and group-assignment slides get only the scheme and defined
            ' choices; other slides also get correct/incorrect as index 2. The order 0, 1, 2 must
            ' match the Select below and the cases in cboChartColors_SelectedIndexChanged.
            If m_oTPSlide.DisplaySlideType = ITPSlide.TPSlideType.PriorityRankingSlide Or m_oTPSlide.DisplaySlideType = ITPSlide.TPSlideType.GroupAssignmentSlide Then
                cboChartColors.Items.Clear()
                cboChartColors.Items.AddRange(New String() {Common.DisplayString(My.Resources.Localization.PowerPointScheme, "PowerPoint"),
                                                            My.Resources.Localization.Defined})
            Else
                cboChartColors.Items.Clear()
                cboChartColors.Items.AddRange(New String() {Common.DisplayString(My.Resources.Localization.PowerPointScheme, "PowerPoint"),
                                My.Resources.Localization.Defined,
                                My.Resources.Localization.CorrectIncorrect})
            End If

            'Colors from a scheme, defined, or correct/incorrect
            Try
                ' The ColorType tag is matched without regard to letter case. An empty tag is
                ' first filled with "SCHEME" and then selected. Unknown values fall back to index
                ' 0, and CORRECTINCORRECT also falls back to 0 on the two slide types whose list
                ' has no index 2.
                If Not (m_oTPChartShape.Tags("ColorType") = "") Then
                    Select Case m_oTPChartShape.Tags("ColorType").ToString.ToUpper
                        Case "SCHEME"
                            cboChartColors.SelectedIndex = 0    'scheme
                        Case "DEFINED"
                            cboChartColors.SelectedIndex = 1    'defined
                        Case "CORRECTINCORRECT"
                            If m_oTPSlide.DisplaySlideType = ITPSlide.TPSlideType.PriorityRankingSlide Or m_oTPSlide.DisplaySlideType = ITPSlide.TPSlideType.GroupAssignmentSlide Then
                                cboChartColors.SelectedIndex = 0
                            Else
                                cboChartColors.SelectedIndex = 2    'correct/incorrect
                            End If
                        Case Else
                            cboChartColors.SelectedIndex = 0    'scheme
                    End Select
                Else
                    m_oTPChartShape.Tags.Add("ColorType", "SCHEME")
                    cboChartColors.SelectedIndex = 0    'scheme
                End If
            Catch oEx As Exception
            End Try

            ' TextColor holds a signed ARGB integer as text, written through Color.ToArgb in the
            ' response-color handlers. If it is present, the picker gets that color and the
            ' checkbox is checked; if it is empty, the checkbox is cleared.
            Try
                'Check if we are doing a special text color on the chart
                If Not (m_oTPChartShape.Tags("TextColor") = "") Then
                    'Set the color
                    cpResponseOnlyColor.Color = Color.FromArgb(CInt(m_oTPChartShape.Tags("TextColor")))
                    chkResponseOnlyColor.Checked = True
                Else
                    chkResponseOnlyColor.Checked = False
                End If
            Catch oEx As Exception
            End Try

            ' LabelFormat stores the enum's integer value. TEXT selects index 0 and BULLETS index
            ' 1; any other number leaves the selection unchanged.
            Try
                'Value Label Format 
                If Not (m_oTPChartShape.Tags("LabelFormat") = "") Then
                    'Set the value
                    Dim eLabelFormat As New TTTPSettings.LabelFormat
                    ' CInt throws on non-numeric tag text, and the catch below then leaves the
                    ' combo unchanged.
                    eLabelFormat = CInt(m_oTPChartShape.Tags("LabelFormat"))

                    Select Case eLabelFormat
                        Case TTTPSettings.LabelFormat.TEXT
                            cboChartLabels.SelectedIndex = 0
                        Case TTTPSettings.LabelFormat.BULLETS
                            cboChartLabels.SelectedIndex = 1
                    End Select
                Else
                    'Set a default
                    m_oTPChartShape.Tags.Add("LabelFormat", CInt(ControlModule.g_oSettings.TPChartLabelFormat))

                    ' The default written to the tag comes from the global settings, but index 0
                    ' is selected whatever that default is.
                    cboChartLabels.SelectedIndex = 0
                End If
            Catch oEx As Exception
            End Try

            ' NumberFormat maps four enum values to combo indexes 0 to 3, the same mapping that
            ' cboChartValue_SelectedIndexChanged reverses. Empty means PER_0_DEC is written and
            ' index 1 selected.
            Try
                'Get the value from the chart settings
                If Not (m_oTPChartShape.Tags("NumberFormat") = "") Then
                    'Set the value
                    Dim eDataValueFormat As New TTTPSettings.DataValueFormat
                    eDataValueFormat = CInt(m_oTPChartShape.Tags("NumberFormat"))

                    Select Case eDataValueFormat
                        Case TTTPSettings.DataValueFormat.ABS_COUNT
                            cboChartValue.SelectedIndex = 0
                        Case TTTPSettings.DataValueFormat.PER_0_DEC
                            cboChartValue.SelectedIndex = 1
                        Case TTTPSettings.DataValueFormat.PER_1_DEC
                            cboChartValue.SelectedIndex = 2
                        Case TTTPSettings.DataValueFormat.PER_2_DEC
                            cboChartValue.SelectedIndex = 3
                    End Select
                Else
                    'Set a default
                    m_oTPChartShape.Tags.Add("NumberFormat", CInt(TTTPSettings.DataValueFormat.PER_0_DEC))

                    cboChartValue.SelectedIndex = 1
                End If
            Catch oEx As Exception
            End Try
            'users can either change the RGB colors or indexes of defined colors

            Dim bUseRGB As Boolean = False
            ' Order of precedence: RGBColors (ARGB integers written by UpdateColors), then
            ' DefinedColors (color indexes). When neither tag is set, defaults from the global
            ' settings are used and saved to DefinedColors.
            Try
                'Determine which set of colors to use
                If Not (m_oTPChartShape.Tags("RGBColors") = "") Then
                    'a color choice was made - use the RGB values
                    TempColorArray = Split(m_oTPChartShape.Tags("RGBColors"), ",")
                    ' Remembers which list was read, because RGB values go into Color and defined
                    ' values into ColorIndex.
                    bUseRGB = True
                ElseIf Not (m_oTPChartShape.Tags("DefinedColors") = "") Then
                    'a color choice was made - use the indexes
                    TempColorArray = Split(m_oTPChartShape.Tags("DefinedColors"), ",")
                Else
                    'Set defaults to the settings values
                    ReDim TempColorArray(10)
                    ' ReDim(10) made 11 slots; indexes 0 to 9 take the ten chart colors from
                    ' g_oSettings, and index 10 takes the label color.
                    For iIndex As Integer = 0 To 9
                        TempColorArray(iIndex) = ControlModule.g_oSettings(iIndex)
                    Next iIndex
                    ' The joined defaults are saved so the next load reads them from the
                    ' DefinedColors branch.
                    TempColorArray(10) = ControlModule.g_oSettings.DefinedLabelColor
                    m_oTPChartShape.Tags.Add("DefinedColors", Join(TempColorArray, ","))
                End If
            Catch oEx As Exception
            End Try

            ' Pickers are set only when the list has exactly 11 entries; a list of any other
            ' length leaves all eleven pickers as they are.
            If Not TempColorArray Is Nothing Then
                If TempColorArray.Length = 11 Then
                    ' Each assignment below raises ColorChanged; with this flag set, UpdateColors
                    ' ignores those events, so loading a defined-index list does not save it as
                    ' RGBColors.
                    m_bIgnoreColorChange = True

                    If bUseRGB Then
                        ' Each string entry is converted to an Integer ARGB value when passed to
                        ' Color.FromArgb.
                        cpChartColor1.Color = Color.FromArgb(TempColorArray(0))
                        cpChartColor2.Color = Color.FromArgb(TempColorArray(1))
                        cpChartColor3.Color = Color.FromArgb(TempColorArray(2))
                        cpChartColor4.Color = Color.FromArgb(TempColorArray(3))
                        cpChartColor5.Color = Color.FromArgb(TempColorArray(4))
                        cpChartColor6.Color = Color.FromArgb(TempColorArray(5))
                        cpChartColor7.Color = Color.FromArgb(TempColorArray(6))
                        cpChartColor8.Color = Color.FromArgb(TempColorArray(7))
                        cpChartColor9.Color = Color.FromArgb(TempColorArray(8))
                        cpChartColor10.Color = Color.FromArgb(TempColorArray(9))
                        cpDefinedLabelColor.Color = Color.FromArgb(TempColorArray(10))
                    Else
                        ' Index mode sets the picker's ColorIndex rather than an RGB color.
                        cpChartColor1.ColorIndex = CInt(TempColorArray(0))
                        cpChartColor2.ColorIndex = CInt(TempColorArray(1))
                        cpChartColor3.ColorIndex = CInt(TempColorArray(2))
                        cpChartColor4.ColorIndex = CInt(TempColorArray(3))
                        cpChartColor5.ColorIndex = CInt(TempColorArray(4))
                        cpChartColor6.ColorIndex = CInt(TempColorArray(5))
                        cpChartColor7.ColorIndex = CInt(TempColorArray(6))
                        cpChartColor8.ColorIndex = CInt(TempColorArray(7))
                        cpChartColor9.ColorIndex = CInt(TempColorArray(8))
                        cpChartColor10.ColorIndex = CInt(TempColorArray(9))
                        cpDefinedLabelColor.ColorIndex = CInt(TempColorArray(10))
                    End If

                    ' Cleared once all eleven pickers are set, so later user edits reach
                    ' UpdateColors.
                    m_bIgnoreColorChange = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the chosen color type to the slide through ApplySetting, but only on result slides
    ''' with a chart shape and a non-empty DefinedColors tag.
    ''' </summary>
    Private Sub cboChartColors_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChartColors.SelectedIndexChanged
        If Not bUpdating Then
            Dim sColorSetting As String = ""


            ' IsResultSlide is read on m_oTPSlide before the null test below, so that test does
            ' not keep this line from running.
            If m_oTPSlide.IsResultSlide Then
                Dim oTPSlide As ITPSlide = m_oTPSlide
                'The logic is the same for all chart types, so do the check and set for all

                If Not oTPSlide Is Nothing Then
                    If Not m_oTPChartShape Is Nothing Then
                        If Not m_oTPChartShape.Tags("DefinedColors") = "" Then
                            ' The setting is the color type's integer, a CRLF, then the
                            ' DefinedColors list. Choosing index 1, for example, sends the DEFINED
                            ' value, a line break, then the same 11 entries. Only the first line
                            ' differs between the three choices.
                            Select Case cboChartColors.SelectedIndex
                                Case Is = 0
                                    sColorSetting = CInt(TTTPSettings.TPChartColorType.POWERPOINT_SCHEME) & vbCrLf
                                    sColorSetting &= m_oTPChartShape.Tags("DefinedColors")
                                Case Is = 1
                                    sColorSetting = CInt(TTTPSettings.TPChartColorType.DEFINED) & vbCrLf
                                    sColorSetting &= m_oTPChartShape.Tags("DefinedColors")
                                Case Is = 2
                                    sColorSetting = CInt(TTTPSettings.TPChartColorType.CORRECT_INCORRECT) & vbCrLf
                                    sColorSetting &= m_oTPChartShape.Tags("DefinedColors")
                            End Select

                            oTPSlide.ApplySetting("TPChartColors", sColorSetting)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The combo index is compared directly with LabelFormat enum values, so the item order must
    ''' stay aligned with those values, just as SetControls maps TEXT to 0 and BULLETS to 1.
    ''' </summary>
    Private Sub cboChartLabels_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChartLabels.SelectedIndexChanged
        If Not bUpdating Then
            If m_oTPSlide.IsResultSlide Then
                Dim oTPSlide As ITPSlide = m_oTPSlide

                If Not oTPSlide Is Nothing Then
                    If Not m_oTPChartShape Is Nothing Then
                        Select Case cboChartLabels.SelectedIndex
                            Case TTTPSettings.LabelFormat.TEXT
                                ' The result slide applies the format under the lowercase key
                                ' tpchartlabelformat; nothing is written to the shape's tags here.
                                oTPSlide.ApplySetting("tpchartlabelformat", CInt(TTTPSettings.LabelFormat.TEXT))
                            Case TTTPSettings.LabelFormat.BULLETS
                                oTPSlide.ApplySetting("tpchartlabelformat", CInt(TTTPSettings.LabelFormat.BULLETS))
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The reverse of the NumberFormat mapping in SetControls: index 0 is ABS_COUNT, and indexes 1
    ''' to 3 are percentages with 0, 1 and 2 decimals.
    ''' </summary>
    Private Sub cboChartValue_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChartValue.SelectedIndexChanged
        If Not bUpdating AndAlso m_oTPSlide.IsResultSlide Then
            Dim oTPSlide As ITPSlide = m_oTPSlide

            If Not oTPSlide Is Nothing Then
                If Not m_oTPChartShape Is Nothing Then
                    Select Case cboChartValue.SelectedIndex
                        Case Is = 0
                            oTPSlide.ApplySetting("tpchartvalueformat", CInt(TTTPSettings.DataValueFormat.ABS_COUNT))
                        Case Is = 1
                            oTPSlide.ApplySetting("tpchartvalueformat", CInt(TTTPSettings.DataValueFormat.PER_0_DEC))
                        Case Is = 2
                            oTPSlide.ApplySetting("tpchartvalueformat", CInt(TTTPSettings.DataValueFormat.PER_1_DEC))
                        Case Is = 3
                            oTPSlide.ApplySetting("tpchartvalueformat", CInt(TTTPSettings.DataValueFormat.PER_2_DEC))
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' All eleven color pickers send their change to UpdateColors, which saves the full list again
    ''' rather than just the color that changed.
    ''' </summary>
    Private Sub cpChartColor1_ColorChanged() Handles cpChartColor1.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor2_ColorChanged() Handles cpChartColor2.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor3_ColorChanged() Handles cpChartColor3.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor4_ColorChanged() Handles cpChartColor4.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor5_ColorChanged() Handles cpChartColor5.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor6_ColorChanged() Handles cpChartColor6.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor7_ColorChanged() Handles cpChartColor7.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor8_ColorChanged() Handles cpChartColor8.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor9_ColorChanged() Handles cpChartColor9.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpChartColor10_ColorChanged() Handles cpChartColor10.ColorChanged
        UpdateColors()
    End Sub

    Private Sub cpDefinedLabelColor_ColorChanged() Handles cpDefinedLabelColor.ColorChanged
        UpdateColors()
    End Sub

    ''' <summary>
    ''' The TextColor tag is written as the color's signed ARGB integer, the form SetControls reads
    ''' back.
    ''' </summary>
    Private Sub cpResponseOnlyColor_ColorChanged() Handles cpResponseOnlyColor.ColorChanged
        If Not bUpdating AndAlso Not m_oTPChartShape Is Nothing Then
            m_oTPChartShape.Tags.Add("TextColor", cpResponseOnlyColor.Color.ToArgb)
            ' If the box was unchecked, checking it raises chkResponseOnlyColor_CheckedChanged,
            ' which writes the tag and refreshes the chart. The direct PopulateChart call is
            ' therefore only in the already-checked branch, so the chart is not rebuilt twice.
            If chkResponseOnlyColor.Checked = False Then
                chkResponseOnlyColor.Checked = True
            Else
                'Update the chart automatically if this is a polling slide
                If (Not m_oTPSlide Is Nothing) AndAlso (m_oTPSlide.IsPollingSlide) Then
                    ' A slide that reports IsPollingSlide is cast to TPPollingSlide to rebuild its
                    ' chart with the new text color.
                    CType(m_oTPSlide, TPPollingSlide).PopulateChart()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The checkbox controls whether the chart uses a special text color: unchecked empties the
    ''' TextColor tag, and checked stores the picker's current ARGB value.
    ''' </summary>
    Private Sub chkResponseOnlyColor_CheckedChanged(sender As Object, e As EventArgs) Handles chkResponseOnlyColor.CheckedChanged
        If Not bUpdating AndAlso Not m_oTPChartShape Is Nothing Then
            If chkResponseOnlyColor.Checked = False Then
                ' An empty TextColor tag is what SetControls reads as "no special text color".
                m_oTPChartShape.Tags.Add("TextColor", "")
            Else
                m_oTPChartShape.Tags.Add("TextColor", cpResponseOnlyColor.Color.ToArgb)
            End If
            'Update the chart automatically if this is a polling slide
            If (Not m_oTPSlide Is Nothing) AndAlso (m_oTPSlide.IsPollingSlide) Then
                CType(m_oTPSlide, TPPollingSlide).PopulateChart()
            End If
        End If

    End Sub

    'Updates the chart colors and cboChartScheme
    Private Sub UpdateColors()
        ' Eleven slots, indexes 0 to 10, matching the list layout that SetControls expects.
        Dim TempColorArray(10) As String
        ' Skipped during SetControls' bulk load (m_bIgnoreColorChange) and when there is no chart
        ' shape.
        If Not m_bIgnoreColorChange AndAlso Not m_oTPChartShape Is Nothing Then
            TempColorArray(0) = cpChartColor1.Color.ToArgb()
            TempColorArray(1) = cpChartColor2.Color.ToArgb()
            TempColorArray(2) = cpChartColor3.Color.ToArgb()
            TempColorArray(3) = cpChartColor4.Color.ToArgb()
            TempColorArray(4) = cpChartColor5.Color.ToArgb()
            TempColorArray(5) = cpChartColor6.Color.ToArgb()
            TempColorArray(6) = cpChartColor7.Color.ToArgb()
            TempColorArray(7) = cpChartColor8.Color.ToArgb()
            TempColorArray(8) = cpChartColor9.Color.ToArgb()
            TempColorArray(9) = cpChartColor10.Color.ToArgb()
            TempColorArray(10) = cpDefinedLabelColor.Color.ToArgb()
            ' Always saved as RGBColors, which SetControls prefers over DefinedColors the next
            ' time the chart is loaded.
            m_oTPChartShape.Tags.Add("RGBColors", Join(TempColorArray, ","))

            ' The slide is updated immediately only when the "defined" choice is selected on a
            ' result slide. It uses the same "type CRLF list" form as
            ' cboChartColors_SelectedIndexChanged, but carries these RGB values.
            If Me.cboChartColors.SelectedIndex = 1 AndAlso m_oTPSlide.IsResultSlide Then
                m_oTPSlide.ApplySetting("TPChartColors", CInt(TTTPSettings.TPChartColorType.DEFINED) & vbCrLf & Join(TempColorArray, ","))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs only for polling slides; it writes "True" or "False" to the slide's AutoFormatChart
    ''' tag, which SetControls reads back without regard to letter case.
    ''' </summary>
    Private Sub chkAutoFormatChart_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoFormatChart.CheckedChanged
        If Not bUpdating Then
            If Not m_oTPSlide Is Nothing AndAlso
                        Not m_oTPSlide.PowerPointSlide Is Nothing AndAlso
                        m_oTPSlide.IsPollingSlide Then
                Dim oPollingSlide As TPPollingSlide = DirectCast(m_oTPSlide, TPPollingSlide)
                If chkAutoFormatChart.Checked Then
                    m_oTPSlide.PowerPointSlide.Tags.Add("AutoFormatChart", "True")
                Else
                    m_oTPSlide.PowerPointSlide.Tags.Add("AutoFormatChart", "False")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog opens only when a countdown shape is set. The Using block disposes it afterwards,
    ''' whether or not a file was chosen.
    ''' </summary>
    Private Sub btnBrowseSound_Click(sender As Object, e As EventArgs) Handles btnBrowseSound.Click
        Using oFileDialog As New OpenFileDialog

            If Not (m_oTPCountdownShape Is Nothing) Then
                oFileDialog.CheckFileExists = True
                oFileDialog.Multiselect = False
                oFileDialog.Filter = My.Resources.Localization.SoundFile & "(*.aiff; *.au; *.mid; *.midi; *.mp3; *.wav; *.wma)|*.aiff;*.au;*.mid;*.midi;*.mp3;*.wav;*.wma"

                If oFileDialog.ShowDialog() = DialogResult.OK Then
                    txtCountdownSound.Text = oFileDialog.FileName
                    ' The full path of the chosen file is stored in the shape's TPCountdownSound
                    ' tag, which SetControls later shows in the text box.
                    m_oTPCountdownShape.Tags.Add("TPCountdownSound", oFileDialog.FileName)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Runs whenever the box loses focus, without checking bUpdating, and passes the number to
    ''' SetCountdownTime for the countdown shape.
    ''' </summary>
    Private Sub tbCountdownSeconds_LostFocus(sender As Object, e As EventArgs) Handles tbCountdownSeconds.LostFocus
        If Not (m_oTPCountdownShape Is Nothing) Then
            ' CInt rounds decimal text to the nearest whole number before it is passed on.
            Dim iNumberSeconds As Integer = CInt(tbCountdownSeconds.Text)
            TPCountdownTimer.SetCountdownTime(m_oTPCountdownShape, iNumberSeconds)
        End If
    End Sub

    ''' <summary>
    ''' Clears the sound through the polling slide's PowerPoint slide rather than the countdown
    ''' shape's tag, then empties the text box.
    ''' </summary>
    Private Sub btnClearSound_Click(sender As Object, e As EventArgs) Handles btnClearSound.Click
        If Not bUpdating Then
            If Not m_oTPSlide Is Nothing AndAlso
                        Not m_oTPSlide.PowerPointSlide Is Nothing AndAlso
                        m_oTPSlide.IsPollingSlide Then
                Dim oPollingSlide As TPPollingSlide = DirectCast(m_oTPSlide, TPPollingSlide)
                TPCountdownTimer.ClearCountdownSound(oPollingSlide.PowerPointSlide)
                txtCountdownSound.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only for polling slides; it writes "True" or "False" to the slide's AutoAdvanceSlide
    ''' tag, which SetControls treats as checked only when it reads TRUE.
    ''' </summary>
    Private Sub chkAutoAdvanceSlide_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoAdvanceSlide.CheckedChanged
        If Not bUpdating Then
            If Not m_oTPSlide Is Nothing AndAlso
                        Not m_oTPSlide.PowerPointSlide Is Nothing AndAlso
                        m_oTPSlide.IsPollingSlide Then
                If chkAutoAdvanceSlide.Checked Then
                    m_oTPSlide.PowerPointSlide.Tags.Add("AutoAdvanceSlide", "True")
                Else
                    m_oTPSlide.PowerPointSlide.Tags.Add("AutoAdvanceSlide", "False")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the chart on demand; this works only on polling slides, which are cast to
    ''' TPPollingSlide as in the color handlers.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        If Not bUpdating Then
            If Not m_oTPSlide Is Nothing AndAlso
                        m_oTPSlide.IsPollingSlide Then
                Dim oPollingSlide As TPPollingSlide = DirectCast(m_oTPSlide, TPPollingSlide)
                'Update the chart
                oPollingSlide.PopulateChart()
            End If
        End If
    End Sub

End Class
