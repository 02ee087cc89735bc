' Handles the PowerPoint events that reach a polling slide, in both the slide show and the editor.
' In the slide show, click-driven animations on the "TPPolling" and "TPCountdown" shapes start or
' end polling and start or stop the countdown timer, and audience responses and feedback are
' passed to the global session. In the editor, each selection change is compared with the previous
' selection stored in _lastSelection. When focus leaves the question, answer or picture-choice
' shapes, the edits are saved to the slide, and the question settings pane opens for the newly
' selected shape. Helpers here also toggle the chart between counts and percentages, build the
' chart color list from tags, the theme or settings, and wrap a slide snapshot in an XHTML page.
Imports Turning.Repository.Repository.TTLog
Imports System.Text
Imports PPTAddin.TPSlides
Imports System.IO
Imports System.Windows.Forms
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Interop
Imports TPSlideType = PPTAddin.ITPSlide.TPSlideType
Imports Turning.TTNamedPipe
Imports TTImport
Imports CYVIRO
Imports TurningControls

Partial Public MustInherit Class TPPollingSlide
    Implements ITPSlide, ITPResultSlide

#Region "Private Variables"

#End Region

#Region "Methods"
#Region "ITPSlide Methods"

    ''' <summary>
    ''' Switches the chart between absolute counts and a percentage format, then redraws the cached
    ''' results. _isTogglingChartValue drops any call made while a toggle is already in progress,
    ''' including a re-entrant call from inside ShowRawResults.
    ''' </summary>
    Public Sub ToggleChartValue()
        If _isTogglingChartValue = False Then
            _isTogglingChartValue = True

            ' Leaving ABS_COUNT picks the percentage format in order of precedence: the chart
            ' shape's "NumberFormat" tag, then the global chart value setting, then PER_0_DEC.
            ' Each later source is used only if the earlier ones still give ABS_COUNT, so the
            ' result is never ABS_COUNT.
            If _numberFormat = TTTPSettings.DataValueFormat.ABS_COUNT Then
                Dim chartShape As PowerPoint.Shape = GetShape(_slide, "TPChart")
                If Not (chartShape Is Nothing) Then
                    ' An empty tag leaves _numberFormat unchanged, so the next step falls through
                    ' to the settings value.
                    If chartShape.Tags("NumberFormat") <> "" Then
                        _numberFormat = CType(chartShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
                    End If
                End If

                If _numberFormat = TTTPSettings.DataValueFormat.ABS_COUNT Then
                    _numberFormat = g_oSettings.TPChartValueFormat
                End If
                If _numberFormat = TTTPSettings.DataValueFormat.ABS_COUNT Then
                    _numberFormat = TTTPSettings.DataValueFormat.PER_0_DEC
                End If
            Else
                _numberFormat = TTTPSettings.DataValueFormat.ABS_COUNT
            End If
            ' The Finally block clears the re-entry flag even if redrawing throws, so later
            ' toggles are not blocked.
            Try
                ShowRawResults(_results)
            Finally
                _isTogglingChartValue = False
            End Try
        End If
    End Sub
#End Region

#Region "ITPResultSlide Methods"

#Region "Private Methods"

    ''' <summary>
    ''' A one-shot tick: the timer is stopped at once. The show counts as ended only when PowerPoint
    ''' has no slide show windows left. In that case the pipe server is told that question settings
    ''' are off, and the ribbon controls are invalidated so they query their enabled state again.
    ''' </summary>
    Private Sub tmrSlideShowNextSlide_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tmrSlideShowNextSlide.Tick
        _tmrSlideShowNextSlide.Stop()
        If PPApp.SlideShowWindows.Count = 0 Then
            LogMessage(LogEventType.ActionEvent, "SlideShowEnded")
            g_oPipeClient.SendMessage(g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.QuestionSettingOff))
            ' Ribbon invalidation only applies when the running PowerPoint version is newer than
            ' the POWERPOINT2003 constant.
            If PowerPointVersion > POWERPOINT2003 Then
                If g_oTPRibbon IsNot Nothing Then
                    g_oTPRibbon.InvalidateControl(My.Resources.Localization.ResetText)
                    g_oTPRibbon.InvalidateControl("PollingSource")
                    g_oTPRibbon.InvalidateControl("RTR")
                    g_oTPRibbon.InvalidateControl("ParticipantList")
                    g_oTPRibbon.InvalidateControl("Receiver")
                    g_oTPRibbon.InvalidateControl("Manage")
                    g_oTPRibbon.InvalidateControl("LoadList")
                    g_oTPRibbon.InvalidateControl("Continue")
                    g_oTPRibbon.InvalidateControl("Settings")
                End If
            End If
        End If
    End Sub

#End Region

    Public Overridable Sub HandlePreviousAnimation() Implements ITPSlide.HandlePreviousAnimation
    End Sub

    ''' <summary>
    ''' Runs the effects of the current click on the slide show's main sequence. It starts from the
    ''' first effect for the click index and follows each next effect whose trigger is WithPrevious
    ''' or AfterPrevious. It stops at the first effect that needs another click, or at the end of
    ''' the sequence.
    ''' </summary>
    Public Overridable Sub HandleNextAnimation() Implements ITPSlide.HandleNextAnimation
        Dim iClickIndex As Integer = 0
        Dim oMainSequence As PowerPoint.Sequence
        Dim oAnim As PowerPoint.Effect

        LogTrace(LogEventType.ActionEvent, "Started", Nothing)

        Try
            ' If the click index cannot be read, it falls back to 0, which is the index of the
            ' effects that run before the first click.
            iClickIndex = PPApp.SlideShowWindows(1).View.GetClickIndex()
        Catch ex As Exception
            LogMessage(LogEventType.ErrorEvent, "Exception retrieving GetClickIndex", ex)
            iClickIndex = 0
        End Try

        'only look at running or paused slide shows
        If PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowRunning OrElse PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowPaused Then
            oMainSequence = PPApp.SlideShowWindows(1).View.Slide.TimeLine.MainSequence
            oAnim = oMainSequence.FindFirstAnimationForClick(iClickIndex)

            Do Until oAnim Is Nothing
                If Not (oAnim.Shape Is Nothing) Then
                    Select Case oAnim.Shape.Name
                        ' An exit effect on "TPPolling" ends polling if it is running. Any other
                        ' effect on it starts polling, but only if the slide is not polling and
                        ' has no results yet, so replaying the slide does not overwrite collected
                        ' results.
                        Case "TPPolling"
                            If oAnim.Exit = Microsoft.Office.Core.MsoTriState.msoTrue Then
                                If IsPolling Then
                                    EndPolling(False, False, False)
                                End If
                            Else
                                If IsPolling = False AndAlso HasResults = False Then
                                    StartPolling()
                                End If
                            End If
                        Case "TPCountdown"
                            ' An entrance effect on "TPCountdown" starts the timer, and
                            ' CheckStartCountdownTimer does nothing unless polling is active. Any
                            ' other Exit value stops the timer.
                            If oAnim.Exit = Microsoft.Office.Core.MsoTriState.msoFalse Then
                                CheckStartCountdownTimer()
                            Else
                                oAnim.Exit = Microsoft.Office.Core.MsoTriState.msoTrue
                                CheckStopCountdownTimer()
                            End If
                    End Select
                End If

                'Find the next
                If oMainSequence.Count > oAnim.Index Then
                    'In liveSlides, the animations have listed TriggerType with previous and after previous 
                    'as a chained animation that will execute in order. So we define the animations as running 
                    'together if the next animation is chained to this animation.
                    Select Case oMainSequence(oAnim.Index + 1).Timing.TriggerType
                        Case PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious, _
                             PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious
                            oAnim = oMainSequence(oAnim.Index + 1)
                        Case Else
                            oAnim = Nothing
                    End Select
                Else
                    oAnim = Nothing
                End If
            Loop
        End If
        LogTrace(LogEventType.ActionEvent, "Ended", Nothing)
    End Sub

    ''' <summary>
    ''' Each response is recorded on the session's current question with the local time it was
    ''' handled, whatever slide is showing.
    ''' </summary>
    Public Overridable Sub HandleResponse(ByVal deviceID As String, ByVal response As String) Implements ITPSlide.HandleResponse
        g_oSession.CurrentQuestion.AddResponse(deviceID, response, Now)
    End Sub

    Public Overridable Sub HandleSlideClose() Implements ITPSlide.HandleSlideClose
        ' A slide left while polling (for another slide or at the show's end) ends its poll, so that it keeps the results (and follows no branch).
        If IsPolling Then EndPolling(True, False, False)
    End Sub

    Public Overridable Sub HandleSlideOpen() Implements ITPSlide.HandleSlideOpen
    End Sub

    ''' <summary>
    ''' Tracks editor selection changes through _lastSelection, which holds the previous selection's
    ''' type, shape names and slide indexes. It does three things: it commits edits when focus
    ''' leaves a question, answer or picture-choice shape; it decides whether the slide must be
    ''' validated; and it chooses which view of the question settings pane to show.
    ''' </summary>
    Public Overridable Sub HandleWindowSelectionChanged(ByRef Sel As PowerPoint.Selection) Implements ITPSlide.HandleWindowSelectionChanged
        Dim numShapes As Integer
        Dim iIndex As Integer
        Dim bValidate As Boolean = False
        Dim bOpenChartQuestionSetting As Boolean = False
        Dim bOpenCountdownQuestionSetting As Boolean = False
        ' Despite its name, bForceOpenQuestionSettings suppresses the pane: the pane is shown only
        ' when this flag is False.
        Dim bForceOpenQuestionSettings As Boolean = False

        ' Leaving a selection that contained any of the hotspot shapes always triggers validation.
        If _lastSelection IsNot Nothing AndAlso _
            (_lastSelection.ShapeNames.Contains("TWHotSpotShape") OrElse _
             _lastSelection.ShapeNames.Contains("TWHotSpotImageShape") OrElse _
             _lastSelection.ShapeNames.Contains("TWHotSpotResultShape")) Then
            bValidate = True
        End If

        ' A Nothing selection commits the last edited shape, but it leaves _lastSelection as it
        ' was and never opens the pane. Only the final validation check at the end of the method
        ' can still run.
        If Sel Is Nothing Then
            If _lastSelection IsNot Nothing AndAlso _lastSelection.SlideIndexes.Count = 1 Then
                ' 1 slide clicked
                If _lastSelection.SelectionType = PowerPoint.PpSelectionType.ppSelectionShapes OrElse _
                   _lastSelection.SelectionType = PowerPoint.PpSelectionType.ppSelectionText Then
                    Select Case _lastSelection.ShapeNames(0)
                        Case "TPAnswers"
                            ' Answer edits are written back only when AnswersNeedUpdated reports a
                            ' change. Question edits are always written back. The chart is
                            ' repopulated after answers change because its categories follow the
                            ' answers.
                            If AnswersNeedUpdated = True Then
                                UpdateAnswers()
                                PopulateChart()
                                SaveSlide()
                            End If
                        Case "TPQuestion"
                            UpdateQuestion()
                            SaveSlide()
                        Case Else
                            If _lastSelection.ShapeNames(0).StartsWith("TPPictureChoice") Then
                                UpdateAnswers()
                                PopulateChart()
                                SaveSlide()
                            End If
                    End Select
                End If
            End If
            'Sel IS NOTHING -> Else
        Else
            If _lastSelection IsNot Nothing Then
                ' The comparison only applies when exactly one slide is selected now and before.
                ' Any multi-slide selection skips the edit commit and simply requests validation.
                If Sel.SlideRange.Count = 1 AndAlso _
                   _lastSelection.SlideIndexes.Count = 1 Then
                    ' only 1 slide clicked
                    If Sel.SlideRange(1).SlideIndex = _lastSelection.SlideIndexes(0) Then
                        ' and only on the same slide
                        If Sel.Type = PowerPoint.PpSelectionType.ppSelectionShapes OrElse _
                           Sel.Type = PowerPoint.PpSelectionType.ppSelectionText Then
                            ' if we are selecting shapes now
                            If _lastSelection.SelectionType = PowerPoint.PpSelectionType.ppSelectionShapes OrElse _
                               _lastSelection.SelectionType = PowerPoint.PpSelectionType.ppSelectionText Then
                                ' if we were selecting shapes last
                                If Sel.ShapeRange(1).Name <> _lastSelection.ShapeNames(0) Then
                                    Select Case _lastSelection.ShapeNames(0)
                                        Case "TPAnswers"
                                            If AnswersNeedUpdated = True Then
                                                UpdateAnswers()
                                                PopulateChart()
                                                SaveSlide()
                                            End If
                                        Case "TPQuestion"
                                            UpdateQuestion()
                                            SaveSlide()
                                        Case Else
                                            If _lastSelection.ShapeNames(0).StartsWith("TPPictureChoice") Then
                                                UpdateAnswers()
                                                PopulateChart()
                                                SaveSlide()
                                            End If
                                    End Select
                                    bValidate = True
                                Else
                                    bForceOpenQuestionSettings = True
                                End If
                            End If

                            'What kind of shape did we just select?
                            Select Case Sel.ShapeRange(1).Name
                                Case "TPQuestion"
                                    'text will be the option that is the edit option when clicked again
                                    'It will not be deselect
                                    If Sel.Type = PowerPoint.PpSelectionType.ppSelectionText AndAlso _
                                        Sel.ShapeRange(1).TextFrame.TextRange.Text = My.Resources.Localization.EnterQuestionText Then
                                        Sel.ShapeRange(1).TextFrame.TextRange.Select()
                                    End If
                                Case "TPAnswers"
                                    'text will be the option that is the edit option when clicked again
                                    'It will not be deselect
                                    If Sel.Type = PowerPoint.PpSelectionType.ppSelectionText AndAlso _
                                        Sel.ShapeRange(1).TextFrame.TextRange.Text = My.Resources.Localization.EnterAnswerText Then
                                        Sel.ShapeRange(1).TextFrame.TextRange.Select()
                                    End If

                                Case "TPCountdown"
                                    bOpenCountdownQuestionSetting = True
                                Case "TPChart"
                                    bOpenChartQuestionSetting = True
                            End Select

                        Else
                            'What was the last shape we were on?
                            If _lastSelection.SelectionType = PowerPoint.PpSelectionType.ppSelectionShapes OrElse _
                                _lastSelection.SelectionType = PowerPoint.PpSelectionType.ppSelectionText Then
                                ' were were selecting shapes last
                                Select Case _lastSelection.ShapeNames(0)
                                    Case "TPAnswers"
                                        If AnswersNeedUpdated = True Then
                                            UpdateAnswers()
                                            PopulateChart()
                                            SaveSlide()
                                        End If
                                    Case "TPQuestion"
                                        UpdateQuestion()
                                        SaveSlide()
                                    Case Else
                                        If _lastSelection.ShapeNames(0).StartsWith("TPPictureChoice") Then
                                            UpdateAnswers()
                                            PopulateChart()
                                            SaveSlide()
                                        End If
                                End Select
                                bValidate = True
                            End If
                        End If
                    End If
                Else
                    bValidate = True
                End If
            Else        ' This is the first selection

                If Sel.Type = PowerPoint.PpSelectionType.ppSelectionShapes OrElse _
                    Sel.Type = PowerPoint.PpSelectionType.ppSelectionText Then
                    'What kind of shape did we just select?
                    Select Case Sel.ShapeRange(1).Name
                        Case "TPQuestion"
                            'text will be the option that is the edit option when clicked again
                            'It will not be deselect
                            If Sel.ShapeRange(1).TextFrame.TextRange.Text = My.Resources.Localization.EnterQuestionText Then
                                Sel.ShapeRange(1).TextFrame.TextRange.Select()
                            End If

                        Case "TPAnswers"
                            'text will be the option that is the edit option when clicked again
                            'It will not be deselect
                            If Sel.ShapeRange(1).TextFrame.TextRange.Text = My.Resources.Localization.EnterAnswerText Then
                                Sel.ShapeRange(1).TextFrame.TextRange.Select()
                            End If

                        Case "TPCountdown"
                            bOpenCountdownQuestionSetting = True

                        Case "TPChart"
                            bOpenChartQuestionSetting = True
                    End Select

                End If

                bValidate = True

            End If

            ' An empty selection clears _lastSelection. If there was already no previous
            ' selection, the pane is not opened.
            If Sel.Type = PowerPoint.PpSelectionType.ppSelectionNone Then
                If _lastSelection Is Nothing Then
                    bForceOpenQuestionSettings = True
                End If
                _lastSelection = Nothing
            Else
                ' The new selection is copied into plain lists, since Sel is a live COM object
                ' that would reflect later changes. ShapeRange and SlideRange are 1-based, while
                ' ShapeNames and SlideIndexes are 0-based.
                _lastSelection = New LastSelection
                _lastSelection.SelectionType = Sel.Type
                If Sel.Type = PowerPoint.PpSelectionType.ppSelectionShapes OrElse _
                   Sel.Type = PowerPoint.PpSelectionType.ppSelectionText Then
                    numShapes = Sel.ShapeRange.Count
                    For iIndex = 1 To numShapes
                        _lastSelection.ShapeNames.Add(Sel.ShapeRange(iIndex).Name)
                    Next
                End If
                numShapes = Sel.SlideRange.Count
                For iIndex = 1 To numShapes
                    _lastSelection.SlideIndexes.Add(Sel.SlideRange(iIndex).SlideIndex)
                Next
            End If

            If bValidate Then
                ' The "IsReadOnly" tag is compared case-insensitively with "True", so slides
                ' tagged read-only are never validated. bValidate is reset afterwards so the check
                ' after the If block does not validate a second time.
                If _slide.Tags("IsReadOnly").ToUpper <> "True".ToUpper Then
                    g_oCurrentEditTPSlide.ValidateSlide()
                    ' If validation leaves no current edit slide, the pane is not opened for this
                    ' slide.
                    If g_oCurrentEditTPSlide Is Nothing Then
                        bForceOpenQuestionSettings = True
                    End If
                    bValidate = False
                End If
            End If
            'Chart Not Supported for M2M
            If Not bForceOpenQuestionSettings Then
                ' The chart settings view is skipped for M2M charts, which fall through to the
                ' countdown or slide view. Chart takes precedence over countdown, and the slide
                ' view is the default.
                If bOpenChartQuestionSetting AndAlso ChartType <> ITPChart.TpChartType.M2M Then
                    questionSettingsPane.ShowTPChart(Me, Sel.ShapeRange(1))
                ElseIf bOpenCountdownQuestionSetting Then
                    questionSettingsPane.ShowTPCountdown(Me, Sel.ShapeRange(1))
                Else
                    questionSettingsPane.ShowTPSlide(Me)
                End If
            End If
        End If

        ' Reached mainly from the Nothing-selection path, where a pending hotspot validation is
        ' still honored for editable slides.
        If bValidate AndAlso _slide.Tags("IsReadOnly").ToUpper <> "True".ToUpper Then
            g_oCurrentEditTPSlide.ValidateSlide()
        End If
        ValidateReadOnlySlide()
    End Sub

    ''' <summary>
    ''' Only adds the polling items to the context menu. Cancel is left unchanged, so PowerPoint's
    ''' own menu still appears.
    ''' </summary>
    Public Overridable Sub HandleWindowBeforeRightClick(ByVal Sel As PowerPoint.Selection, ByRef Cancel As Boolean) Implements ITPSlide.HandleWindowBeforeRightClick
        TPRightClick.ShowPollingItems()
    End Sub


    Public Overridable Sub HandleFeedback(ByVal deviceID As String, ByVal feedback As String) Implements ITPSlide.HandleFeedback
        ' Feedback is stored as an individual-to-presenter message. The device ID is first passed
        ' through PublicMethods.LTrimZeros, and the last argument is an empty string.
        g_oSession.AddFeedback(New Lorvonia.TTSessionLibrary.TTMessage(Lorvonia.TTSessionLibrary.TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, feedback, PublicMethods.LTrimZeros(deviceID), ""))
    End Sub

    Public Overridable Sub HandleColorSchemeChanged() Implements ITPSlide.HandleColorSchemeChanged
        ' Results are redrawn because, for the "SCHEME" color type, GetChartColors takes the chart
        ' colors from the theme's accent colors.
        RefreshResults()
    End Sub
#End Region
#End Region

#Region "Countdown Timers"

    ''' <summary>
    ''' Acts only while polling. The countdown starts only when exactly one countdown timer object
    ''' is on the slide. _startCountdown is cleared only inside the polling branch.
    ''' </summary>
    Private Sub CheckStartCountdownTimer()
        If IsPolling = True Then
            Dim slideObjects As List(Of iTPSlideObject)
            slideObjects = GetSlideObject(iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER)
            If slideObjects.Count = 1 Then
                Dim oCountdownTimer As TPCountdownTimer
                ' The slide object is narrowed from iTPSlideObject to TPCountdownTimer. A Nothing
                ' result is skipped rather than started.
                oCountdownTimer = slideObjects(0)
                If Not oCountdownTimer Is Nothing Then
                    oCountdownTimer.StartCountdownTimer(Me, SlideType)
                End If
            End If
            _startCountdown = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike the start check, stopping does not depend on IsPolling. _startCountdown is cleared
    ''' even when no single timer object is found.
    ''' </summary>
    Private Sub CheckStopCountdownTimer()
        Dim slideObjects As List(Of iTPSlideObject)
        slideObjects = GetSlideObject(iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER)
        If slideObjects.Count = 1 Then
            Dim oCountdownTimer As TPCountdownTimer
            oCountdownTimer = slideObjects(0)
            If Not oCountdownTimer Is Nothing Then
                oCountdownTimer.StopCountdownTimer(Me, SlideType)
            End If
        End If
        _startCountdown = False
    End Sub

#End Region

    ''' <summary>
    ''' Returns HTML for the question. With the text-only setting on, or for HotSpot slides, it uses
    ''' the question's own HTML. Otherwise it builds an XHTML page with a snapshot of the slide. Any
    ''' failure is logged and yields an empty string, so callers must handle "".
    ''' </summary>
    Protected Function GetSlideImageHTML() As String

        Try

            If g_oSettings.ResponseWareTextOnly OrElse _
                    SlideType = TPSlideType.HotSpot Then
                Return Question.GetQuestionHTML(False)
            Else

                Dim sbContent As New StringBuilder
                sbContent.AppendLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Strict//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd"">")
                sbContent.AppendLine("<html xmlns=""http://www.w3.org/1999/xhtml"">")
                sbContent.AppendLine("<head>")
                sbContent.AppendLine("<title>")
                sbContent.AppendLine("</title>")
                sbContent.AppendLine("<meta http-equiv=""content-type"" content=""text/html;charset=utf-8"" />")
                sbContent.AppendLine("</head>")
                sbContent.AppendLine("<body>")
                sbContent.AppendLine("<div>")
                ' The snapshot is looked up under the key "<question GUID>.<slide index>" and read
                ' from disk in full. It is embedded as a base64 JPEG data URI, so the page needs
                ' no external files.
                Dim byImagedata() As Byte = File.ReadAllBytes(SlideShotManager.SlideShotImage(_question.GUID.ToString & "." & _slide.SlideIndex, _slide))
                Dim sImageData As String = Convert.ToBase64String(byImagedata)
                sbContent.AppendLine("<img style=""width:100%;height:Auto;max-width:100%;"" src=""data:image/jpeg;base64," & sImageData & """ />")
                sbContent.AppendLine("</div>")
                sbContent.AppendLine("</body>")
                sbContent.AppendLine("</html>")
                Return sbContent.ToString()
            End If
        Catch ex As Exception
            LogMessage(LogEventType.ErrorEvent, "Exception building slide image HTML", ex)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Swaps the low and high bytes of a 24-bit color and keeps the middle byte. For example, 255
    ''' (0x0000FF) becomes 255*65536 = 16711680 (0xFF0000), and 0x123456 becomes 0x563412.
    ''' </summary>
    Private Function FixColor(ByVal color As Integer) As Integer
        Return (color Mod 256) * 65536 + (color \ 256 Mod 256) * 256 + color \ 65536
    End Function

    ''' <summary>
    ''' Swaps the bytes in the same way as FixColor, lightens the result by percent through
    ''' TTStyle.LightenColor, and returns it as a signed ARGB integer.
    ''' </summary>
    Private Function FixLightenColor(ByVal source As Integer, ByVal percent As Integer) As Integer
        Dim tmpColor As Color
        tmpColor = Color.FromArgb((source Mod 256) * 65536 + (source \ 256 Mod 256) * 256 + source \ 65536)
        tmpColor = TTStyle.LightenColor(tmpColor, percent)
        Return tmpColor.ToArgb
    End Function

    ''' <summary>
    ''' Builds the comma-separated color list for the chart from its "ColorType" tag, compared
    ''' case-insensitively. Each list has ten entries except for the "CORRECTINCORRECT" type, which
    ''' returns the single marker "CORRECT".
    ''' </summary>
    Private Function GetChartColors(ByVal chartShape As PowerPoint.Shape) As String
        Dim sColors As String = ""
        Dim sColorList As String()
        Dim sColorType As String = chartShape.Tags("ColorType")

        Select Case UCase(sColorType)
            ' The list is the six theme accents, followed by accents 1–4 lightened by 50 percent,
            ' for ten colors in all.
            Case "SCHEME"
                sColors = sColors & FixColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent1).RGB) & ","
                sColors = sColors & FixColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent2).RGB) & ","
                sColors = sColors & FixColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent3).RGB) & ","
                sColors = sColors & FixColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent4).RGB) & ","
                sColors = sColors & FixColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent5).RGB) & ","
                sColors = sColors & FixColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent6).RGB) & ","
                sColors = sColors & FixLightenColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent1).RGB, 50) & ","
                sColors = sColors & FixLightenColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent2).RGB, 50) & ","
                sColors = sColors & FixLightenColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent3).RGB, 50) & ","
                sColors = sColors & FixLightenColor(_slide.Master.Theme.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent4).RGB, 50)
                'PRB0040928 - If an Interactive Activity Exists, We want to be able to add a chart...however, we Dont want to override the users colors with the defaults
            Case "DEFINED"
                Dim i As Integer
                Dim sDefinedColors(0 To 9) As String
                Dim oColorPicker As New CYVIRO.TTColorPicker

                sColorList = Nothing
                'PRB0041764 - Chart Color Were being Reset to Colors in Document When Changing to Radar       
                'Hues were being lost between differnt chart types in PowerPoint. By storing the RGB values, we can keep the colors
                If chartShape.Tags("RGBColors") IsNot Nothing Then
                    sColorList = Split(chartShape.Tags("RGBColors"), ",")
                    'If we do not have enough RGB Values, ignore them
                    If sColorList.Length < 10 Then
                        sColorList = Nothing
                    End If
                End If
                If sColorList Is Nothing OrElse sColorList.Length < 10 Then
                    ' Without usable RGB values, ten color indexes come from the "DefinedColors"
                    ' tag, or from settings entries 0–9 when the tag is empty. Each index is
                    ' turned into an ARGB integer through TTColorPicker.
                    If chartShape.Tags("DefinedColors") <> "" Then
                        sDefinedColors = Split(chartShape.Tags("DefinedColors"), ",")
                    Else
                        For i = 0 To 9
                            sDefinedColors(i) = g_oSettings(i)
                        Next
                    End If
                    For i = 0 To 9
                        oColorPicker.ColorIndex = sDefinedColors(i)
                        sDefinedColors(i) = oColorPicker.Color.ToArgb
                    Next
                    sColors = Join(sDefinedColors, ",")
                Else
                    sColors = Join(sColorList, ", ")
                End If
            Case "CORRECTINCORRECT"
                sColors = "CORRECT"
            ' Any other or missing color type uses settings entries 0–9, joined with commas and
            ' with no trailing comma.
            Case Else
                Dim i As Integer
                For i = 0 To 9
                    sColors = sColors & g_oSettings(i)
                    If i <> 9 Then
                        sColors = sColors & ","
                    End If
                Next
        End Select
        Return sColors
    End Function

#Region "Events"

    ''' <summary>
    ''' A one-shot delay: the timer is stopped first. IsPolling is checked again because polling may
    ''' have ended while the timer was pending, and in that case the internal start is skipped.
    ''' </summary>
    Private Sub tmrStartPolling_Tick() Handles _tmrStartPolling.Tick
        _tmrStartPolling.Stop()
        If Me.IsPolling = True Then
            InternalStartPolling()
        End If
    End Sub

#End Region

    Protected Overridable Sub StartPolling()
        ' IsPolling is set before the ribbon refresh and the delayed start. The refreshed controls
        ' then see the polling state, and tmrStartPolling_Tick calls InternalStartPolling only
        ' while IsPolling is still True.
        IsPolling = True
        If g_oTPRibbon IsNot Nothing Then
            g_oTPRibbon.InvalidateControl(My.Resources.Localization.ResetText)
            g_oTPRibbon.InvalidateControl("PollingSource")
            g_oTPRibbon.InvalidateControl("RTR")
            g_oTPRibbon.InvalidateControl("ParticipantList")
            g_oTPRibbon.InvalidateControl("Receiver")
            g_oTPRibbon.InvalidateControl("Manage")
            g_oTPRibbon.InvalidateControl("LoadList")
            g_oTPRibbon.InvalidateControl("Continue")
            g_oTPRibbon.InvalidateControl("Settings")
        End If
        StartStartPollingTimer()
    End Sub

End Class
