' Converts a polling slide stored in the older add-in format to the current one, and keeps the
' slide in step with its question's properties. Convert2008Slide reads legacy tags from the slide
' and from named shapes and rewrites them as tags on the chart shape. It then replaces old
' countdown, grid, prompt, counter, correct-answer and statistics shapes by calling the matching
' Add methods with the slide's display type. RefreshSlide runs only when
' ControlModule.PowerPointVersion equals POWERPOINT2007 and a show is running; it nudges the chart
' shape and steps the show's click position, storing the click index in _ignoreAnimationIndex. Two
' handlers watch _question: every standard property change saves the slide, and each named TT
' property change is mirrored into slide tags or animations and then saved, unless isLoading is
' set.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Lorvonia.TTSessionLibrary

Partial Public MustInherit Class TPPollingSlide

    Implements PPTAddin.ITPSlide, PPTAddin.ITPResultSlide

#Region "Declarations"

    ''' <summary>
    ''' Grid kinds passed to AddGrid when old ResponseTable, ResponseGrid and NonResponseGrid shapes
    ''' are replaced; NONE is -1, so it sits outside the 0-based grid values.
    ''' </summary>
    Enum TpGridType As Long
        NONE = -1
        RESPONSE_GRID = 0
        NON_RESPONSE_GRID = 1
        RESPONSE_TABLE = 2
    End Enum

#End Region

#Region "Subs and Functions"

    ''' <summary>
    ''' Takes the chart shape by reference but does nothing unless the version check passes, the
    ''' shape is not Nothing and a slide show window is open.
    ''' </summary>
    Public Sub RefreshSlide(ByRef oChartShape As PowerPoint.Shape)

        Dim blnOnline As Boolean = False
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Started", Nothing)

        'Fixes CC/MVP Graph before slide displays

        If Me.ChartType = ITPChart.TpChartType.RESPONSESONLY Then
            ' Both branches of the chart-type test set blnOnline under the same condition, so only
            ' ControlModule.PowerPointVersion decides whether the refresh runs.
            If ControlModule.PowerPointVersion = POWERPOINT2007 Then
                blnOnline = True
            End If
        Else
            If ControlModule.PowerPointVersion = POWERPOINT2007 Then
                blnOnline = True
            End If
        End If
        If blnOnline = True And Not oChartShape Is Nothing Then
            ' The window count is checked first because Item(1) cannot be read when no show is
            ' running.
            If Common.PPApp.SlideShowWindows.Count > 0 Then
                ' The current click index is stored in the field before any stepping below changes
                ' it.
                _ignoreAnimationIndex = Common.PPApp.SlideShowWindows.Item(1).View.GetClickIndex()

                Dim iCurAni As Integer = 0
                Dim iSafetyCount As Integer
                iCurAni = Common.PPApp.SlideShowWindows.Item(1).View.GetClickIndex
                If iCurAni = 0 Then
                    ' Moving the chart 0.01 right and then 0.01 left leaves its position
                    ' unchanged; the same pair runs in both branches.
                    oChartShape.IncrementLeft(0.01)
                    oChartShape.IncrementLeft(-0.01)
                Else
                    oChartShape.IncrementLeft(0.01)
                    oChartShape.IncrementLeft(-0.01)
                    If iCurAni <> 0 Then
                        ' Waits, pumping Windows messages with DoEvents, until the show reports
                        ' click index 0; for example, a show at click 3 stays in this loop until
                        ' its index reads 0.
                        Do While Common.PPApp.SlideShowWindows.Item(1).View.GetClickIndex <> 0
                            ' After more than 1000 passes the wait is abandoned, with one more
                            ' nudge and message pump, so the method still finishes.
                            If iSafetyCount > 1000 Then
                                oChartShape.IncrementLeft(0.01)
                                oChartShape.IncrementLeft(-0.01)
                                Application.DoEvents()
                                Exit Do
                            End If
                            Application.DoEvents()
                            iSafetyCount += 1
                        Loop
                    End If
                    'Goes back to the slide
                    If Common.PPApp.SlideShowWindows.Count > 0 Then
                        ' Returns the show to the click index read before the wait, e.g.
                        ' GotoClick(3) after the index had dropped to 0; the window count is
                        ' checked again because the show may have ended during DoEvents.
                        Common.PPApp.SlideShowWindows.Item(1).View.GotoClick(iCurAni)
                    End If
                End If
            End If
        End If
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Ended", Nothing)

    End Sub
    ''' <summary>
    ''' Each step below looks up an old shape by name, so a slide that lacks that shape simply skips
    ''' the step.
    ''' </summary>
    Overridable Sub Convert2008Slide(ByRef oSlide As PowerPoint.Slide) Implements ITPSlide.Convert2008Slide

        Dim i As Integer
        Dim blnCAI As Boolean = False
        Dim iCorrectIndicators As Integer
        Dim blnStatObject As Boolean = False
        Dim oChartShape As PowerPoint.Shape
        Dim sCorrectIndicatorShape As String = ""
        Dim sPromptText As String = ""
        Dim sStatType As String = ""

        Dim TPStandards() As String
        Dim CurrentStandard() As String
        Dim iChartColorsType As TTTPSettings.TPChartColorType = TTTPSettings.TPChartColorType.POWERPOINT_SCHEME
        Dim colors() As String = Nothing


        ' Standards are stored as records separated by |smicln|, and each record is split on
        ' |slsh|. The second field and then the first are passed to TTStandard, so every record
        ' needs at least two fields.
        If oSlide.Tags.Item("TPStandards") <> "" Then
            TPStandards = Split(oSlide.Tags.Item("TPStandards"), "|smicln|")
            For i = 0 To TPStandards.Length - 1
                CurrentStandard = Split(TPStandards(i), "|slsh|")
                Dim newStandard As New TTStandard(CurrentStandard(1), CurrentStandard(0), "", "")
                Me._question.Standards.Add(newStandard)
            Next
        End If

        '//findes the oSlideshape chart and countdownnew shape
        '//throughout the show
        oChartShape = Common.GetShape(oSlide, "TPChart")
        If oChartShape IsNot Nothing Then

            ' Legacy numeric chart codes map to current chart types, and several codes share one
            ' type (0, 4, 9 and 56 all become VERTICAL); a code that is not listed adds no Type
            ' tag.
            If oChartShape.Tags.Item("ChartType") <> "" Then
                Select Case CInt(oChartShape.Tags.Item("ChartType"))
                    Case 0
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.VERTICAL)
                    Case 1
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.PIE)
                    Case 2
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.HORIZONTAL)
                    Case 3
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.DOUGHNUT)
                    Case 4
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.VERTICAL)
                    Case 9
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.VERTICAL)
                    Case 50
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.PIE)
                    Case 51
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.RESPONSESONLY)
                    Case 52
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.PIE)
                    Case 53
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.HORIZONTAL)
                    Case 54
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.DOUGHNUT)
                    Case 55
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.RESPONSESONLY)
                    Case 56
                        oChartShape.Tags.Add("Type", ITPChart.TpChartType.VERTICAL)
                End Select
            End If

            ' Only the four exact format strings are recognised; any other ValueFormat text leaves
            ' NumberFormat untagged.
            If oSlide.Tags.Item("ValueFormat") <> "" Then
                Select Case oSlide.Tags.Item("ValueFormat")
                    Case "0"
                        oChartShape.Tags.Add("NumberFormat", TTTPSettings.DataValueFormat.ABS_COUNT)
                    Case "0%"
                        oChartShape.Tags.Add("NumberFormat", TTTPSettings.DataValueFormat.PER_0_DEC)
                    Case "0.0%"
                        oChartShape.Tags.Add("NumberFormat", TTTPSettings.DataValueFormat.PER_1_DEC)
                    Case "0.00%"
                        oChartShape.Tags.Add("NumberFormat", TTTPSettings.DataValueFormat.PER_2_DEC)
                End Select
            End If
            ' Only the text 0 selects text labels; a missing tag or any other value gives bullets.
            If oSlide.Tags.Item("ChartLabels") = "0" Then
                oChartShape.Tags.Add("LabelFormat", TTTPSettings.LabelFormat.TEXT)
            Else
                oChartShape.Tags.Add("LabelFormat", TTTPSettings.LabelFormat.BULLETS)
            End If

            ' Val turns the tag into a number. A value of 1 means defined colours when indices
            ' exist and the scheme otherwise, and 2 means correct/incorrect colouring. Any other
            ' non-empty value adds no ColorType tag and leaves iChartColorsType at its
            ' POWERPOINT_SCHEME default.
            If oSlide.Tags.Item("ChartColors") <> "" Then
                Select Case Val(oSlide.Tags.Item("ChartColors"))
                    Case 1
                        If oSlide.Tags.Item("ChartColorIndices") <> "" Then
                            iChartColorsType = TTTPSettings.TPChartColorType.DEFINED
                            oChartShape.Tags.Add("ColorType", "DEFINED")
                        Else
                            iChartColorsType = TTTPSettings.TPChartColorType.POWERPOINT_SCHEME
                            oChartShape.Tags.Add("ColorType", "SCHEME")
                        End If
                    Case 2
                        iChartColorsType = TTTPSettings.TPChartColorType.CORRECT_INCORRECT
                        oChartShape.Tags.Add("ColorType", "CORRECTINCORRECT")
                End Select
            Else
                iChartColorsType = TTTPSettings.TPChartColorType.POWERPOINT_SCHEME
                oChartShape.Tags.Add("ColorType", "SCHEME")
            End If


            ' DefinedColors always ends up with 11 entries, and slot 10 holds the defined label
            ' colour. With indices 3,5,7 the array grows to 0..10 and slots 3 to 9 stay Nothing,
            ' which Join writes as empty: the result is 3,5,7 followed by seven empty entries and
            ' the label colour. More than eleven indices are cut to eleven, and slot 10 is
            ' overwritten.
            If iChartColorsType = TTTPSettings.TPChartColorType.DEFINED Then
                colors = Split(oSlide.Tags.Item("ChartColorIndices"), ",")
                ReDim Preserve colors(10)
                colors(10) = g_oSettings.DefinedLabelColor

            Else
                ' Without defined indices, the first ten colours come from g_oSettings by index 0
                ' to 9.
                ReDim colors(10)
                For i = 0 To 9
                    colors(i) = g_oSettings(i)
                Next i
                colors(10) = g_oSettings.DefinedLabelColor

            End If


            oChartShape.Tags.Add("DefinedColors", Join(colors, ","))

        Else

            '//findes the oSlideshape percentages shape and countdownnew shape
            '//throughout the show
            oChartShape = Common.GetShape(oSlide, "TPPercentages")
            ' With no TPChart shape, chart conversion for this slide is handed to
            ' TPResponsesOnlyGraph.
            Dim oResponsesOnly As New TPResponsesOnlyGraph(Nothing)
            oResponsesOnly.Convert2008Chart(oSlide)

        End If

        ' An old Countdown shape is deleted and replaced by a square timer. The new timer is then
        ' found by its name TPCountdown so the old seconds and sound tags can be copied onto it.
        oChartShape = Common.GetShape(oSlide, "Countdown")
        If oChartShape IsNot Nothing Then
            oChartShape.Delete()
            AddCountdownTimer(Me.DisplaySlideType, TPCountdownTimer.TpCountdownType.SQUARE)
            '//findes the oSlideshape Countdown shape and countdownnew shape
            '//throughout the show
            oChartShape = Common.GetShape(oSlide, "TPCountdown")
            If oChartShape IsNot Nothing Then
                If oSlide.Tags.Item("CountdownSeconds") <> "" Then
                    oChartShape.Tags.Add("TPCountdownSeconds", oSlide.Tags.Item("CountdownSeconds"))
                    ' The seconds text is also written into the second item of the new timer's
                    ' group, so the displayed number matches the tag.
                    oChartShape.GroupItems(2).TextFrame.TextRange.Text = oSlide.Tags.Item("CountdownSeconds")
                End If
                If oSlide.Tags.Item("CountdownSound") <> "" Then
                    oChartShape.Tags.Add("TPCountdownSound", oSlide.Tags.Item("CountdownSound"))
                End If

            End If


        End If
        ' CountdownNew is handled the same way as Countdown; if a slide has both, each one
        ' triggers its own AddCountdownTimer call.
        oChartShape = Common.GetShape(oSlide, "CountdownNew")
        If oChartShape IsNot Nothing Then
            oChartShape.Delete()
            AddCountdownTimer(Me.DisplaySlideType, TPCountdownTimer.TpCountdownType.SQUARE)
            '//findes the oSlideshape Countdown shape and countdownnew shape
            '//throughout the show
            oChartShape = Common.GetShape(oSlide, "TPCountdown")
            If oChartShape IsNot Nothing Then
                If oSlide.Tags.Item("CountdownSeconds") <> "" Then
                    oChartShape.Tags.Add("TPCountdownSeconds", oSlide.Tags.Item("CountdownSeconds"))
                    oChartShape.GroupItems(2).TextFrame.TextRange.Text = oSlide.Tags.Item("CountdownSeconds")
                End If
                If oSlide.Tags.Item("CountdownSound") <> "" Then
                    oChartShape.Tags.Add("TPCountdownSound", oSlide.Tags.Item("CountdownSound"))
                End If
            End If
        End If

        oChartShape = Common.GetShape(oSlide, "ResponseTable")
        If oChartShape IsNot Nothing Then
            oChartShape.Delete()
            AddGrid(Me.DisplaySlideType, TpGridType.RESPONSE_TABLE)
        End If


        ' Grid shapes are replaced only when tagged IsRespGrid with the exact text True; otherwise
        ' they stay on the slide untouched.
        oChartShape = Common.GetShape(oSlide, "ResponseGrid")
        If oChartShape IsNot Nothing Then
            If oChartShape.Tags.Item("IsRespGrid") = "True" Then
                oChartShape.Delete()
                AddGrid(Me.DisplaySlideType, TpGridType.RESPONSE_GRID)
            End If
        End If

        oChartShape = Common.GetShape(oSlide, "NonResponseGrid")
        If oChartShape IsNot Nothing Then
            If oChartShape.Tags.Item("IsRespGrid") = "True" Then
                oChartShape.Delete()
                AddGrid(Me.DisplaySlideType, TpGridType.NON_RESPONSE_GRID)
            End If
        End If


        '//deletes the oSlideshape and countdownnew shape object
        oChartShape = Common.GetShape(oSlide, "AnswerNow")
        If oChartShape IsNot Nothing Then
            ' The prompt text is read from the old group's second item before Delete, then written
            ' into the new bevel prompt if that prompt has a text frame.
            sPromptText = oChartShape.GroupItems.Item(2).TextFrame.TextRange.Text
            oChartShape.Delete()
            AddPrompt(Me.DisplaySlideType, TPPrompts.TpPromptType.BEVEL)
            oChartShape = Common.GetShape(oSlide, "TPPrompt")
            If oChartShape IsNot Nothing Then
                If oChartShape.HasTextFrame Then
                    oChartShape.TextFrame.TextRange.Text = sPromptText

                End If
            End If
        End If

        oChartShape = Common.GetShape(oSlide, "ResponseCounter")
        If oChartShape IsNot Nothing Then
            oChartShape.Delete()
            AddResponseCounter(Me.DisplaySlideType, TPResponseCounter.TpResponseCounterType.OVAL)
        End If

        '// Tags CAI:s 1.1 file up
        sCorrectIndicatorShape = ""

        ' Walks backwards so that deleting a shape does not shift the indexes still to be visited.
        ' sCorrectIndicatorShape keeps the last non-empty ShapeType seen, so it ends with the
        ' value from the lowest-indexed tagged shape. A shape without its own ShapeType is judged
        ' by the value carried over from the previous shape. Shapes whose type is 7 stay on the
        ' slide, and all other tagged shapes are deleted.
        For i = oSlide.Shapes.Count To 1 Step -1

            If oSlide.Shapes.Item(i).Tags.Item("CorShape") = "True" Then
                blnCAI = True
                If oSlide.Shapes.Item(i).Tags.Item("ShapeType") <> "" Then
                    sCorrectIndicatorShape = oSlide.Shapes.Item(i).Tags.Item("ShapeType")
                End If
                If sCorrectIndicatorShape <> "7" Then

                    oSlide.Shapes.Item(i).Delete()
                End If

            End If
        Next

        If blnCAI = True Then
            ' Types 1 to 6 add one built-in indicator for the whole slide, while type 7 converts
            ' the kept shapes in place. Any other value adds nothing, even though the tagged
            ' shapes have already been deleted.
            Select Case sCorrectIndicatorShape
                Case "1"
                    AddCorrectAnswerIndicator(Me.DisplaySlideType, TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.RECTANGLE)
                Case "2"
                    AddCorrectAnswerIndicator(Me.DisplaySlideType, TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.CHECKMARK)
                Case "3"
                    AddCorrectAnswerIndicator(Me.DisplaySlideType, TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.SMILEY)
                Case "4"
                    AddCorrectAnswerIndicator(Me.DisplaySlideType, TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.STAR)
                Case "5"
                    AddCorrectAnswerIndicator(Me.DisplaySlideType, TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.ARROW)
                Case "6"
                    AddCorrectAnswerIndicator(Me.DisplaySlideType, TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.BLINKING_RECTANGLE)
                Case "7"
                    Dim iCustController As New TPCustom
                    ' Numbers the kept shapes CAI1, CAI2 and so on in slide order, turns off their
                    ' old animation setting and tags them as custom indicators. AddAnimation gets
                    ' False for the first shape and True for each later one.
                    For i = 1 To oSlide.Shapes.Count
                        If oSlide.Shapes.Item(i).Tags.Item("CorShape") = "True" Then
                            iCorrectIndicators = iCorrectIndicators + 1
                            oSlide.Shapes.Item(i).AnimationSettings.Animate = 0
                            oSlide.Shapes.Item(i).name = "CAI" & CStr(iCorrectIndicators)
                            oSlide.Shapes.Item(i).Tags.Add("IsCAI", "True")
                            oSlide.Shapes.Item(i).Tags.Add("Type", TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.CUSTOM)
                            If iCorrectIndicators > 1 Then
                                iCustController.AddAnimation(Me, oSlide.Shapes.Item(i), True)
                            Else
                                iCustController.AddAnimation(Me, oSlide.Shapes.Item(i), False)
                            End If
                        End If
                    Next
            End Select
        End If

        sStatType = ""
        For i = oSlide.Shapes.Count To 1 Step -1
            ' Compares the name without its last character, so StatObject1 or StatObject2 match
            ' but StatObject12 does not. Matching shapes are deleted backwards, and sStatType ends
            ' with the Style of the lowest-indexed match.
            If oSlide.Shapes.Item(i).Name.Substring(0, oSlide.Shapes.Item(i).name.Length - 1) = "StatObject" Then
                blnStatObject = True
                sStatType = oSlide.Shapes.Item(i).Tags("Style")
                oSlide.Shapes.Item(i).Delete()
            End If
        Next
        If blnStatObject = True Then
            ' Styles 0 to 3 choose mean, median, variance or standard deviation; any other style
            ' adds no statistic.
            Select Case sStatType
                Case "0"
                    AddStat(Me.DisplaySlideType, TPStats.TpStatsType.MEAN)
                Case "1"
                    AddStat(Me.DisplaySlideType, TPStats.TpStatsType.MEDIAN)
                Case "2"
                    AddStat(Me.DisplaySlideType, TPStats.TpStatsType.VARIANCE)
                Case "3"
                    AddStat(Me.DisplaySlideType, TPStats.TpStatsType.STANDARD_DEVIATION)
            End Select

        End If


    End Sub
    ''' <summary>
    ''' Any PropertyChanged raised by the question saves the slide, whatever the property name.
    ''' </summary>
    Private Sub _Question_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _question.PropertyChanged
        SaveSlide()
    End Sub

    ''' <summary>
    ''' While isLoading is set, changes are not logged, applied or saved.
    ''' </summary>
    Private Sub _Question_TTPropertyChanged(propertyName As String) Handles _question.TTPropertyChanged
        If isLoading Then Exit Sub
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "TPPollingSlide.TTPropertyChanged  [" & propertyName & "] = " & Me._question.TTProperty(propertyName))

        ' The name is upper-cased so that matching ignores case; names not listed fall through to
        ' the save at the end.
        Select Case propertyName.ToUpper
            Case "LIVECHARTING"

                Me.SetChartAnimations(Me._question.TTProperty("LiveCharting") = "True")

            Case "SHOWRESULTS"

                Me.SetChartAnimations(Nothing)

            Case "AUTOOPENPOLL"

                ' Only the exact text False turns auto-open off: the slide tag is set and the
                ' TPPolling effect waits for a page click. Any other value tags True and sets the
                ' effect to start with the previous one. If no such effect is found, only the tag
                ' changes.
                If Me._question.TTProperty("AutoOpenPoll") = "False" Then
                    Me._slide.Tags.Add("AutoOpenPoll", "False")
                    Dim eff As PowerPoint.Effect = Me.FindEffect("TPPolling", Microsoft.Office.Core.MsoTriState.msoFalse, False)
                    If (eff IsNot Nothing) Then
                        eff.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick
                    End If
                Else
                    Me._slide.Tags.Add("AutoOpenPoll", "True")
                    Dim eff As PowerPoint.Effect = Me.FindEffect("TPPolling", Microsoft.Office.Core.MsoTriState.msoFalse, False)
                    If (eff IsNot Nothing) Then
                        eff.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious
                    End If
                End If

            Case "AUTOFORMATCHART"

                If Me._question.TTProperty("AutoFormatChart") = "False" Then
                    Me._slide.Tags.Add("AutoFormatChart", "False")
                Else
                    Me._slide.Tags.Add("AutoFormatChart", "True")
                End If


        End Select

        ' Runs after every property name, whether or not it matched a case above.
        Me.SaveSlide()
    End Sub
#End Region

End Class
