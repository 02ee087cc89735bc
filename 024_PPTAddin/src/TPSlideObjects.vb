' Inserts add-in objects onto slides: correct-answer indicators, prompts, response counters,
' stats, countdown timers, grids and charts. Each public Insert method opens an undo entry and
' then picks its target slides. Outside a slide show the target is the slide passed in or, when
' that is Nothing, each selected slide not tagged read-only. During a show it is the slide passed
' in or the slide in the first show window. Each target goes to a private Add helper, which loads
' it with TPSlides.LoadSlide and acts only on polling slides that support the object. InsertChart
' can also convert plain PowerPoint slides.
Imports Microsoft.Office.Interop
Imports Lorvonia.TTSessionLibrary

Module TPSlideObjects
#Region "CAI Objects"
    ''' <summary>
    ''' Target rules shared by the Insert methods below: edit mode with no slide given means every
    ''' selected slide, and show mode with no slide given means the slide being shown.
    ''' </summary>
    Public Sub InsertCorrectAnswerIndicator(ByVal caiType As TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType, ByRef slide As PowerPoint.Slide)
        ' Opens an undo entry first, so all objects added to several slides can be undone as one
        ' step.
        PowerPointConvienceMethods.PPStartNewUndoEntry()
        If PPApp.SlideShowWindows.Count = 0 Then
            If slide IsNot Nothing Then
                AddCAI(caiType, slide)
            Else
                ' Because slide is ByRef and is also the loop variable, the caller's variable is
                ' left holding the last selected slide the loop visited.
                For Each slide In PPApp.ActiveWindow.Selection.SlideRange
                    ' ToUpper makes the IsReadOnly check case-insensitive, so both "true" and
                    ' "TRUE" skip the slide.
                    If slide.Tags("IsReadOnly").ToUpper = "TRUE" Then Continue For
                    AddCAI(caiType, slide)
                Next
            End If
        Else
            If slide IsNot Nothing Then
                AddCAI(caiType, slide)
            Else
                ' Only the first show window is used, so with several show windows open the others
                ' are ignored.
                AddCAI(caiType, PPApp.SlideShowWindows.Item(1).View.Slide)
            End If
        End If
        ' Clears the pending custom indicator after every insert, whether or not a slide accepted
        ' it.
        PPTAddin.TPCustom.CurrentCustomIndicator = Nothing
    End Sub
    ''' <summary>
    ''' A slide that LoadSlide does not recognise, or one that is not a polling slide, is silently
    ''' ignored. The indicator is added with the slide's own type, so callers never pass the type.
    ''' </summary>
    Private Sub AddCAI(caiType As TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim pollingSlide As ITPSlide = TPSlides.LoadSlide(slide, False)
        If pollingSlide IsNot Nothing Then
            If pollingSlide.IsPollingSlide Then
                Dim pollSlide As TPPollingSlide = CType(pollingSlide, TPPollingSlide)
                If pollSlide.SupportsCorrectAnswerIndicator Then pollSlide.AddCorrectAnswerIndicator(pollSlide.SlideType, caiType)
            End If
        End If
    End Sub
#End Region

#Region "Prompt Objects"
    ''' <summary>
    ''' Same target selection as InsertCorrectAnswerIndicator, without the step that clears the
    ''' custom indicator.
    ''' </summary>
    Public Sub InsertPrompt(ByVal promptType As TPPrompts.TpPromptType, ByRef slide As PowerPoint.Slide)
        PowerPointConvienceMethods.PPStartNewUndoEntry()
        If PPApp.SlideShowWindows.Count = 0 Then
            If slide IsNot Nothing Then
                AddPrompt(promptType, slide)
            Else
                For Each slide In PPApp.ActiveWindow.Selection.SlideRange
                    If slide.Tags("IsReadOnly").ToUpper = "TRUE" Then Continue For
                    AddPrompt(promptType, slide)
                Next
            End If
        Else
            If slide IsNot Nothing Then
                AddPrompt(promptType, slide)
            Else
                AddPrompt(promptType, PPApp.SlideShowWindows.Item(1).View.Slide)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prompts depend on SupportsObjects rather than a prompt-specific flag.
    ''' </summary>
    Private Sub AddPrompt(ByVal promptType As TPPrompts.TpPromptType, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim pollingSlide As ITPSlide = TPSlides.LoadSlide(slide, False)
        If pollingSlide IsNot Nothing Then
            If pollingSlide.IsPollingSlide Then
                Dim pollSlide As TPPollingSlide = CType(pollingSlide, TPPollingSlide)
                If pollSlide.SupportsObjects Then pollSlide.AddPrompt(pollSlide.SlideType, promptType)
            End If
        End If
    End Sub
#End Region

#Region "Response Counter Objects"
    ''' <summary>
    ''' Same target selection pattern, here for response counters.
    ''' </summary>
    Public Sub InsertResponseCounters(ByVal responserCounterType As TPResponseCounter.TpResponseCounterType, ByRef slide As PowerPoint.Slide)
        PowerPointConvienceMethods.PPStartNewUndoEntry()
        If PPApp.SlideShowWindows.Count = 0 Then
            If slide IsNot Nothing Then
                AddResponseCounter(responserCounterType, slide)
            Else
                For Each slide In PPApp.ActiveWindow.Selection.SlideRange
                    If slide.Tags("IsReadOnly").ToUpper = "TRUE" Then Continue For
                    AddResponseCounter(responserCounterType, slide)
                Next
            End If
        Else
            If slide IsNot Nothing Then
                AddResponseCounter(responserCounterType, slide)
            Else
                AddResponseCounter(responserCounterType, PPApp.SlideShowWindows.Item(1).View.Slide)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Like AddPrompt, this depends on SupportsObjects.
    ''' </summary>
    Private Sub AddResponseCounter(ByVal responserCounterType As TPResponseCounter.TpResponseCounterType, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim pollingSlide As ITPSlide = TPSlides.LoadSlide(slide, False)
        If pollingSlide IsNot Nothing Then
            If pollingSlide.IsPollingSlide Then
                Dim pollSlide As TPPollingSlide = CType(pollingSlide, TPPollingSlide)
                If pollSlide.SupportsObjects Then pollSlide.AddResponseCounter(pollSlide.SlideType, responserCounterType)
            End If
        End If
    End Sub
#End Region

#Region "Stats Objects"
    ''' <summary>
    ''' Same target selection pattern, here for stats objects.
    ''' </summary>
    Public Sub InsertStats(ByVal statsType As TPStats.TpStatsType, ByRef slide As PowerPoint.Slide)
        PowerPointConvienceMethods.PPStartNewUndoEntry()
        If PPApp.SlideShowWindows.Count = 0 Then
            If slide IsNot Nothing Then
                AddStat(statsType, slide)
            Else
                For Each slide In PPApp.ActiveWindow.Selection.SlideRange
                    If slide.Tags("IsReadOnly").ToUpper = "TRUE" Then Continue For
                    AddStat(statsType, slide)
                Next
            End If
        Else
            If slide IsNot Nothing Then
                AddStat(statsType, slide)
            Else
                AddStat(statsType, PPApp.SlideShowWindows.Item(1).View.Slide)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stats have their own capability flag, SupportsStats, so a slide can accept other objects but
    ''' not stats.
    ''' </summary>
    Private Sub AddStat(statsType As TPStats.TpStatsType, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim pollingSlide As ITPSlide = TPSlides.LoadSlide(slide, False)
        If pollingSlide IsNot Nothing Then
            If pollingSlide.IsPollingSlide Then
                Dim pollSlide As TPPollingSlide = CType(pollingSlide, TPPollingSlide)
                If pollSlide.SupportsStats Then
                    pollSlide.AddStat(pollSlide.SlideType, statsType)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Countdown Timer Objects"
    ''' <summary>
    ''' The settings pane is asked to refresh for every target except a slide passed in while
    ''' editing. For example, a timer added to the selection is followed by a refresh, but a timer
    ''' added to a given slide in edit mode is not.
    ''' </summary>
    Public Sub InsertCountdownTimer(ByVal countdownType As TPCountdownTimer.TpCountdownType, ByRef slide As PowerPoint.Slide)
        PowerPointConvienceMethods.PPStartNewUndoEntry()
        If PPApp.SlideShowWindows.Count = 0 Then
            If slide IsNot Nothing Then
                AddTimer(countdownType, slide)
            Else
                For Each slide In PPApp.ActiveWindow.Selection.SlideRange
                    If slide.Tags("IsReadOnly").ToUpper = "TRUE" Then Continue For
                    AddTimer(countdownType, slide, True)
                Next
            End If
        Else
            If slide IsNot Nothing Then
                AddTimer(countdownType, slide, True)
            Else
                AddTimer(countdownType, PPApp.SlideShowWindows.Item(1).View.Slide, True)
            End If
        End If
    End Sub
    Private Sub AddTimer(countdownType As TPCountdownTimer.TpCountdownType, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, Optional refresh As Boolean = False)
        Dim pollingSlide As ITPSlide = TPSlides.LoadSlide(slide, False)
        If pollingSlide IsNot Nothing Then
            If pollingSlide.IsPollingSlide Then
                Dim pollSlide As TPPollingSlide = CType(pollingSlide, TPPollingSlide)
                If pollSlide.SupportsObjects Then
                    pollSlide.AddCountdownTimer(pollSlide.SlideType, countdownType)
                    If refresh Then
                        ' Reference comparison: the pane is redrawn only when the loaded object is
                        ' the same instance as the slide being edited, so other selected slides do
                        ' not redraw it.
                        If pollSlide Is TPSlides.g_oCurrentEditTPSlide Then
                            Try
                                ' Any exception from the pane is swallowed, so the timer stays
                                ' added even if the pane cannot redraw.
                                questionSettingsPane.ShowTPSlide(pollSlide)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region
#Region "Grid Objects"
    ''' <summary>
    ''' Unlike timers, grids ask for a pane refresh only during a slide show. Edit-mode inserts
    ''' never refresh.
    ''' </summary>
    Public Sub InsertGrid(ByVal gridType As TPPollingSlide.TpGridType, ByRef slide As PowerPoint.Slide)
        PowerPointConvienceMethods.PPStartNewUndoEntry()
        If PPApp.SlideShowWindows.Count = 0 Then
            If slide IsNot Nothing Then
                AddGrid(gridType, slide)
            Else
                For Each slide In PPApp.ActiveWindow.Selection.SlideRange
                    If slide.Tags("IsReadOnly").ToUpper = "TRUE" Then Continue For
                    AddGrid(gridType, slide)
                Next
            End If
        Else
            If slide IsNot Nothing Then
                AddGrid(gridType, slide, True)
            Else
                AddGrid(gridType, PPApp.SlideShowWindows.Item(1).View.Slide, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' When refresh is set, the pane is shown for this slide with no check against
    ''' g_oCurrentEditTPSlide, and any pane error is ignored.
    ''' </summary>
    Private Sub AddGrid(gridType As TPPollingSlide.TpGridType, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, Optional refresh As Boolean = False)
        Dim pollingSlide As ITPSlide = TPSlides.LoadSlide(slide, False)
        If pollingSlide IsNot Nothing Then
            If pollingSlide.IsPollingSlide Then
                Dim pollSlide As TPPollingSlide = CType(pollingSlide, TPPollingSlide)
                If pollSlide.SupportsObjects Then
                    pollSlide.AddGrid(pollSlide.SlideType, gridType)
                    If refresh Then
                        Try
                            questionSettingsPane.ShowTPSlide(pollSlide)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Chart Objects"
    ''' <summary>
    ''' Works only on the current selection and has no slide parameter. Slides that LoadSlide does
    ''' not recognise are converted to polling slides when possible. Charts are then added to
    ''' multiple-choice, true/false, short-answer and numeric polling slides, and to result slides.
    ''' </summary>
    Public Sub InsertChart(ByVal chartType As ITPChart.TpChartType)
        Dim PPSlide As PowerPoint.Slide = Nothing
        Dim oSlide As ITPSlide
        Dim blnConversionWarning As Boolean = True
        Dim blnCancelInsert As Boolean = False
        Dim blnConverted As Boolean

        PowerPointConvienceMethods.PPStartNewUndoEntry()

        For Each PPSlide In PPApp.ActiveWindow.Selection.SlideRange
            If PPSlide.Tags("IsReadOnly").ToUpper = "TRUE" Then
            Else
                blnConverted = False
                oSlide = TPSlides.LoadSlide(PPSlide, False)
                ' Text and object layouts are converted without asking, even after the user has
                ' cancelled. Other layouts depend on one shared prompt.
                If oSlide Is Nothing Then
                    'convert the slide
                    If PPSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutText OrElse _
                       PPSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutObject Then
                        'convert automatically
                        blnConverted = TPSlides.ConvertPowerPointSlide(PPSlide, chartType)
                    Else
                        'give warning
                        If blnCancelInsert Then
                            'do nothing
                        ElseIf blnConversionWarning Then
                            ' The warning is shown at most once per call. For example, with three
                            ' selected title-layout slides, answering Yes converts all three,
                            ' while answering No sets blnCancelInsert and converts none of them.
                            blnConversionWarning = False
                            Dim oForm As New frmInsertChartWarning
                            If oForm.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                                'convert as a text slide
                                blnConverted = TPSlides.ConvertPowerPointSlide(PPSlide, chartType)
                            Else
                                'cancel insert
                                blnCancelInsert = True
                            End If
                        Else
                            'convert as a text slide
                            blnConverted = TPSlides.ConvertPowerPointSlide(PPSlide, chartType)
                        End If
                    End If
                    ' Reloads the slide after the conversion attempt, and it stays Nothing if no
                    ' conversion happened.
                    oSlide = TPSlides.LoadSlide(PPSlide, False)
                End If
                If oSlide Is Nothing Then
                Else
                    If oSlide.IsPollingSlide Then
                        Dim oPollingSlide As TPPollingSlide = CType(oSlide, TPPollingSlide)
                        'make sure it has a question
                        If blnConverted Then
                            'create polling object
                            Dim oPolling As New TPPolling
                            ' Only newly converted slides get a polling object for their question,
                            ' so existing polling slides keep theirs.
                            oPolling.AddObject(oPollingSlide.Question, oPollingSlide)
                        End If

                        ' Other polling slide types are still processed but get no chart.
                        If oPollingSlide.SlideType = ITPSlide.TPSlideType.MultiChoiceSlide OrElse _
                            oPollingSlide.SlideType = ITPSlide.TPSlideType.TrueFalse OrElse _
                            oPollingSlide.SlideType = ITPSlide.TPSlideType.ShortAnswerSlide OrElse _
                            oPollingSlide.SlideType = ITPSlide.TPSlideType.NumericSlide Then
                            oPollingSlide.AddChart(oPollingSlide.SlideType, chartType, False)
                        End If
                        If blnConverted Then
                            'set the question settings to bullets by default
                            If oPollingSlide.SlideType = ITPSlide.TPSlideType.MultiChoiceSlide OrElse
                               oPollingSlide.SlideType = ITPSlide.TPSlideType.TrueFalse Then
                                ' Applies the default bullet style to the question and to the
                                ' slide, then saves, but only for newly converted multiple-choice
                                ' or true/false slides.
                                CType(oPollingSlide.Question, MultiChoiceQuestion).BulletStyle = g_oSettings.DefaultBulletStyle
                                oPollingSlide.SetBulletStyle(g_oSettings.DefaultBulletStyle)
                                oPollingSlide.SaveSlide()
                            End If
                        End If
                    ElseIf oSlide.IsResultSlide Then
                        ' Result slides take the chart with their own slide type, the same way
                        ' polling slides do.
                        oSlide.AddChart(oSlide.SlideType, chartType, False)
                    End If
                End If
            End If
        Next

        ' If nothing was being edited and exactly one slide is selected, that slide becomes the
        ' edited slide and the settings pane shows it. With more than one slide selected the pane
        ' is left unchanged.
        If TPSlides.g_oCurrentEditTPSlide Is Nothing AndAlso PPApp.ActiveWindow.Selection.SlideRange.Count = 1 Then
            TPSlides.g_oCurrentEditTPSlide = TPSlides.LoadSlide(PPApp.ActiveWindow.Selection.SlideRange.Item(1), False)
            If Not TPSlides.g_oCurrentEditTPSlide Is Nothing Then
                questionSettingsPane.ShowTPSlide(TPSlides.g_oCurrentEditTPSlide)
            End If
        End If
    End Sub
#End Region
End Module
