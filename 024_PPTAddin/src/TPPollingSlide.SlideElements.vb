' Checks a polling slide's required shapes, repairs or demotes it, and adds optional elements to
' it. ValidateSlide looks up the named shapes "TPQuestion", "TPAnswers" and "TPChart" and asks the
' user about each missing one. A Yes answer runs the matching Repair method, and a No answer ends
' in DemoteSlide, which strips the slide's tags. The Add methods build objects that draw
' themselves through AddObject(_question, Me) and are then kept in _slideObjects. AddGrid and the
' repairs also change the shared _question and persist it with SaveSlide, and AddChart replaces
' _chart.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Lorvonia.TTSessionLibrary
Imports PPTAddin.My.Resources

Partial Public MustInherit Class TPPollingSlide
    Implements ITPSlide, ITPResultSlide


#Region "ValidateSlide"
    ''' <summary>
    ''' Runs the shape checks first, then the correct-answer-indicator scan, and only then the
    ''' per-type prompts, so a repair started from a prompt cannot change which shapes were counted
    ''' as missing.
    ''' </summary>
    Public Overridable Sub ValidateSlide() Implements ITPSlide.ValidateSlide
        Dim bRepairRequested As Boolean
        Dim bFoundQuestionShape As Boolean
        Dim bFoundAnswersShape As Boolean
        Dim bFoundChart As Boolean

        ' Each flag only records whether Common.GetShape found a shape by that exact name; no
        ' content or position is checked.
        If Common.GetShape(_slide, "TPQuestion") IsNot Nothing Then
            bFoundQuestionShape = True
        End If
        If Common.GetShape(_slide, "TPAnswers") IsNot Nothing Then
            bFoundAnswersShape = True
        End If
        If Common.GetShape(_slide, "TPChart") IsNot Nothing Then
            bFoundChart = True
        End If

        ' Only multiple-choice and true/false slides resync the indicator flag from the slide
        ' itself, so a deleted indicator shape turns the setting off on the next validation.
        If Me.SlideType = ITPSlide.TPSlideType.MultiChoiceSlide OrElse Me.SlideType = ITPSlide.TPSlideType.TrueFalse Then
            Dim bCAIFound = False

            For Each shp As PowerPoint.Shape In _slide.Shapes
                ' A shape counts as an indicator only if its name starts with "CAI" and its
                ' "IsCAI" tag is exactly "True"; the first such shape is enough to stop the scan.
                If shp.Name.StartsWith("CAI") Then
                    If shp.Tags.Item("IsCAI") = "True" Then
                        bCAIFound = True
                        Exit For
                    End If
                End If
            Next

            If bCAIFound = True Then
                _question.UseCorrectAnswerIndicator = True
            Else
                _question.UseCorrectAnswerIndicator = False
            End If


        End If

        ' Slide types not listed in any Case skip every check, so the flag stays False and they
        ' are never demoted here.
        Select Case Me.SlideType

            Case ITPSlide.TPSlideType.MultiChoiceSlide, ITPSlide.TPSlideType.TrueFalse, ITPSlide.TPSlideType.WagerSlide, ITPSlide.TPSlideType.RankingDataSlide
                ' When both shapes are missing the user gets one combined prompt, not two. On Yes
                ' the question is repaired first, so the SaveSlide inside RepairAnswersShape runs
                ' after both shapes exist.
                If bFoundQuestionShape = False AndAlso bFoundAnswersShape = False Then
                    If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbCrLf & vbCrLf & "-" & Localization.MustContainQuestionText & vbCrLf & "-" & Localization.MustContainAnswerText & vbCrLf & vbCrLf & Common.DisplayString(Localization.AutoFixPrompt, My.Application.Info.ProductName) & vbCrLf & Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = Windows.Forms.DialogResult.No Then
                        ' The flag is set on a No answer, so it marks the slide for demotion at
                        ' the end rather than for a repair.
                        bRepairRequested = True
                    Else
                        RepairQuestionShape()
                        RepairAnswersShape()
                    End If
                ElseIf bFoundQuestionShape = False Then
                    If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbCrLf & vbCrLf & "-" & Localization.MustContainQuestionText & vbCrLf & vbCrLf & Common.DisplayString(Localization.AutoFixPrompt, My.Application.Info.ProductName) & vbCrLf & Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = Windows.Forms.DialogResult.No Then
                        bRepairRequested = True
                    Else
                        RepairQuestionShape()
                    End If
                ElseIf bFoundAnswersShape = False Then
                    If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbCrLf & vbCrLf & "-" & Localization.MustContainAnswerText & vbCrLf & vbCrLf & Common.DisplayString(Localization.AutoFixPrompt, My.Application.Info.ProductName) & vbCrLf & Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = Windows.Forms.DialogResult.No Then
                        bRepairRequested = True
                    Else
                        RepairAnswersShape()
                    End If
                End If

            ' These answer types collect free responses, so only the question shape is required
            ' and a missing answers shape is never reported.
            Case ITPSlide.TPSlideType.ShortAnswerSlide, ITPSlide.TPSlideType.NumericSlide, ITPSlide.TPSlideType.WordCloudSlide
                If bFoundQuestionShape = False Then
                    If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbCrLf & vbCrLf & "-" & Localization.MustContainQuestionText & vbCrLf & vbCrLf & Common.DisplayString(Localization.AutoFixPrompt, My.Application.Info.ProductName) & vbCrLf & Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = Windows.Forms.DialogResult.No Then
                        bRepairRequested = True
                    Else
                        RepairQuestionShape()
                    End If
                End If

            ' An M2M slide is judged only by its chart shape; question and answers are not checked
            ' for it.
            Case ITPSlide.TPSlideType.M2MSlide
                If bFoundChart = False Then
                    If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbCrLf & vbCrLf & "-" & Localization.MustContainChart & vbCrLf & vbCrLf & Common.DisplayString(Localization.AutoFixPrompt, My.Application.Info.ProductName) & vbCrLf & Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = Windows.Forms.DialogResult.No Then
                        bRepairRequested = True
                    Else
                        RepairM2MChart()
                    End If
                End If

        End Select

        ' Demotion is postponed until after the Select so that every check for the slide has
        ' finished before its tags are removed.
        If bRepairRequested = True Then
            DemoteSlide()
        End If

    End Sub
#End Region

#Region "Common Methods"
    ''' <summary>
    ''' Turns the slide back into an ordinary slide by deleting its "Type" and "TPQuestionXML" tags,
    ''' then clears the current edit slide and empties the settings pane so nothing keeps pointing
    ''' at it.
    ''' </summary>
    Public Sub DemoteSlide()

        _slide.Tags.Delete("Type")
        _slide.Tags.Delete("TPQuestionXML")

        TPSlides.g_oCurrentEditTPSlide = Nothing
        Common.questionSettingsPane.ShowTPSlide(Nothing)

    End Sub

    ''' <summary>
    ''' Each call assigns a new Windows Forms timer to the field and starts it with a 500 ms
    ''' interval; the previous timer object is simply replaced.
    ''' </summary>
    Public Sub StartSlideShowNextSlideTimer()
        _tmrSlideShowNextSlide = New Timer
        _tmrSlideShowNextSlide.Interval = 500
        _tmrSlideShowNextSlide.Start()
    End Sub

    ''' <summary>
    ''' Same pattern with a 1 ms interval, so the timer's tick follows almost at once once the
    ''' message loop runs.
    ''' </summary>
    Private Sub StartStartPollingTimer()
        _tmrStartPolling = New Timer
        _tmrStartPolling.Interval = 1
        _tmrStartPolling.Start()
    End Sub
#End Region

#Region "RepairSlide Methods"
    ''' <summary>
    ''' Rebuilds the M2M chart through the normal AddChart path, passing False for bNewSlide.
    ''' </summary>
    Private Sub RepairM2MChart()
        AddChart(ITPSlide.TPSlideType.M2MSlide, ITPChart.TpChartType.M2M, False)
    End Sub

    ''' <summary>
    ''' Restores the question shape by adding a title placeholder with -1 for all four position
    ''' arguments. If that call throws, the first shape whose upper-cased name contains "TITLE" is
    ''' deleted and the add is tried again.
    ''' </summary>
    Protected Sub RepairQuestionShape()

        Dim placeHolder As PowerPoint.Shape = Nothing

        Try
            placeHolder = _slide.Shapes.AddPlaceholder(PowerPoint.PpPlaceholderType.ppPlaceholderTitle, -1, -1, -1, -1)
        Catch ex As Exception
            For i As Integer = 1 To _slide.Shapes.Count
                If _slide.Shapes(i).Name.ToUpper.Contains("TITLE") Then
                    _slide.Shapes(i).Delete()
                    placeHolder = _slide.Shapes.AddPlaceholder(PowerPoint.PpPlaceholderType.ppPlaceholderTitle, -1, -1, -1, -1)
                    Exit For
                End If
            Next
        End Try

        ' A placeholder is found only if one of the two adds succeeded. Otherwise the user is told
        ' the repair failed and the slide is demoted, so no slide stays typed without a question
        ' shape.
        If placeHolder Is Nothing = False Then
            ' Renaming to "TPQuestion" is what makes Common.GetShape find the shape on the next
            ' validation.
            placeHolder.Name = "TPQuestion"
            PowerPointConvienceMethods.PPSetShapeTitle(placeHolder, AccessibilityText.QuestionText)
            placeHolder.TextFrame.TextRange.Text = Localization.EnterQuestionText

            ' UpdateQuestion runs after the default text is set, so the question is updated from
            ' the new placeholder text.
            UpdateQuestion()

        Else
            CYVIRO.TTMsgBox.ShowForm(Localization.UnableToRepair, MsgBoxStyle.OkOnly, "", Nothing, "OK")
            DemoteSlide()
        End If

    End Sub

    ''' <summary>
    ''' Restores the answers shape by adding a body placeholder. Unlike the question repair, the
    ''' fallback adopts the first existing text or content placeholder that has a text frame instead
    ''' of deleting and re-adding it.
    ''' </summary>
    Private Sub RepairAnswersShape()

        Dim placeHolder As PowerPoint.Shape = Nothing

        Try
            placeHolder = _slide.Shapes.AddPlaceholder(PowerPoint.PpPlaceholderType.ppPlaceholderBody, -1, -1, -1, -1)
        Catch ex As Exception
            'Find the "Content Placeholder" and set it as the TPAnswers shape.
            For i As Integer = 1 To _slide.Shapes.Count
                ' The match is on the upper-cased shape name, so "Content Placeholder 2" and "TEXT
                ' PLACEHOLDER" both qualify; shapes without a text frame are passed over.
                If _slide.Shapes(i).Name.ToUpper.Contains("TEXT PLACEHOLDER") OrElse _slide.Shapes(i).Name.ToUpper.Contains("CONTENT PLACEHOLDER") Then
                    If _slide.Shapes(i).HasTextFrame Then
                        placeHolder = _slide.Shapes(i)
                        Exit For
                    End If
                End If
            Next
        End Try


        If placeHolder Is Nothing = False Then
            placeHolder.Name = "TPAnswers"
            PowerPointConvienceMethods.PPSetShapeTitle(placeHolder, AccessibilityText.AnswerText)
            placeHolder.TextFrame.TextRange.Text = Localization.EnterAnswerText
            ' Numbered bullets and a "Zerobased" tag of "False" are the defaults. The NUMERIC_ZERO
            ' case below overwrites the tag with "True".
            placeHolder.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
            placeHolder.Tags.Add("Zerobased", "False")

            ' Answers are updated from the placeholder text before the bullet style is applied, so
            ' the style is taken from the question after that update.
            UpdateAnswers()

            ' Requires _question to be a MultiChoiceQuestion; DirectCast throws
            ' InvalidCastException for any other question type.
            Select Case DirectCast(_question, Lorvonia.TTSessionLibrary.MultiChoiceQuestion).BulletStyle
                Case Lorvonia.TTSessionLibrary.TTBulletStyle.ALPHA_LOWER
                    placeHolder.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCPeriod
                Case Lorvonia.TTSessionLibrary.TTBulletStyle.ALPHA_UPPER
                    placeHolder.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaUCPeriod
                Case Lorvonia.TTSessionLibrary.TTBulletStyle.ROMAN_LOWER
                    placeHolder.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanLCPeriod
                Case Lorvonia.TTSessionLibrary.TTBulletStyle.ROMAN_UPPER
                    placeHolder.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanUCPeriod
                Case Lorvonia.TTSessionLibrary.TTBulletStyle.NUMERIC_ZERO
                    placeHolder.Tags.Add("Zerobased", "True")
                    ' Counts the paragraphs in the answers text so each one can get its own bullet
                    ' character.
                    Dim count = placeHolder.TextFrame.TextRange.Paragraphs(-1, -1).Count
                    For i = 1 To count
                        ' The bullet character is set one paragraph at a time: paragraph 1 gets
                        ' code 48, paragraph 2 gets 49, and so on, one higher per line.
                        placeHolder.TextFrame.TextRange.Paragraphs(i, -1).ParagraphFormat.Bullet.Character = 47 + i
                    Next
                Case Else
                    placeHolder.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
            End Select

            ' The chart is repopulated and the slide saved before the settings pane is refreshed,
            ' so the pane shows the repaired state.
            PopulateChart()
            SaveSlide()

            Common.questionSettingsPane.ShowTPSlide(Me)

        Else
            CYVIRO.TTMsgBox.ShowForm(Localization.UnableToRepair, MsgBoxStyle.OkOnly, "", Nothing, "OK")
            DemoteSlide()
        End If

    End Sub
#End Region

#Region "Add Slide Elements"
    ''' <summary>
    ''' Keeps at most one countdown timer in _slideObjects and returns the timer it added. For a
    ''' type not listed it removes the existing timers and returns Nothing.
    ''' </summary>
    Public Overridable Function AddCountdownTimer(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPCountdownType As TPCountdownTimer.TpCountdownType) As TPCountdownTimer Implements ITPSlide.AddCountdownTimer

        Dim result As TPCountdownTimer = Nothing

        ' One instance of every timer kind is built on each call, but only the one chosen by
        ' iTPCountdownType is used.
        Dim oCountdownSquare As New TPCountdownSquare
        Dim oCountdownLetter As New TPCountdownLetter
        Dim oCountdownClock As New TPCountdownClock
        Dim oCountdownGemstone As New TPCountdownGemstone
        Dim oCountdownExternal As New TPCountdownExternal

        Dim i As Integer = 0
        ' The index advances only when nothing is removed, because RemoveAt shifts the next item
        ' into the same slot. With two timers at positions 0 and 1, both are removed while i stays
        ' 0.
        While i < _slideObjects.Count
            If _slideObjects(i).SlideObjectType = iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER Then
                _slideObjects.RemoveAt(i)
            Else
                i = i + 1
            End If
        End While

        Select Case iTPCountdownType
            Case TPCountdownTimer.TpCountdownType.SQUARE
                oCountdownSquare.AddObject(_question, Me)
                _slideObjects.Add(oCountdownSquare)
                result = oCountdownSquare

            Case TPCountdownTimer.TpCountdownType.LETTER
                oCountdownLetter.AddObject(_question, Me)
                _slideObjects.Add(oCountdownLetter)
                result = oCountdownLetter

            Case TPCountdownTimer.TpCountdownType.CLOCK
                oCountdownClock.AddObject(_question, Me)
                _slideObjects.Add(oCountdownClock)
                result = oCountdownClock

            Case TPCountdownTimer.TpCountdownType.GEMSTONE
                oCountdownGemstone.AddObject(_question, Me)
                _slideObjects.Add(oCountdownGemstone)
                result = oCountdownGemstone

            Case TPCountdownTimer.TpCountdownType.FLEXIBLE
                oCountdownExternal.AddObject(_question, Me)
                _slideObjects.Add(oCountdownExternal)
                result = oCountdownExternal

        End Select

        Return result

    End Function

    ''' <summary>
    ''' Appends an indicator without removing any already in _slideObjects, so repeated calls add
    ''' more than one.
    ''' </summary>
    Public Overridable Sub AddCorrectAnswerIndicator(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPCAIType As TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType) Implements ITPSlide.AddCorrectAnswerIndicator

        Dim Rectangle As New TPRectangle
        Dim Checkmark As New TPCheckmark
        Dim Smiley As New TPSmiley
        Dim Star As New TPStar
        Dim Arrow As New TPArrow
        Dim Blink As New TPBlinkingRectangle
        Dim Custom As New TPCustom

        Select Case iTPCAIType
            Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.RECTANGLE
                Rectangle.AddObject(_question, Me)
                _slideObjects.Add(Rectangle)

            Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.CHECKMARK
                Checkmark.AddObject(_question, Me)
                _slideObjects.Add(Checkmark)

            Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.SMILEY
                Smiley.AddObject(_question, Me)
                _slideObjects.Add(Smiley)

            Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.STAR
                Star.AddObject(_question, Me)
                _slideObjects.Add(Star)

            Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.ARROW
                Arrow.AddObject(_question, Me)
                _slideObjects.Add(Arrow)

            Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.BLINKING_RECTANGLE
                Blink.AddObject(_question, Me)
                _slideObjects.Add(Blink)

            Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.CUSTOM
                Custom.AddObject(_question, Me)
                _slideObjects.Add(Custom)

        End Select

        ' The flag is set after the Select, so it becomes True even for a type value that matched
        ' no Case.
        _question.UseCorrectAnswerIndicator = True

    End Sub

    ''' <summary>
    ''' Only the OVAL counter is supported; any other type value adds nothing.
    ''' </summary>
    Public Overridable Sub AddResponseCounter(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPResponseCounterType As TPResponseCounter.TpResponseCounterType) Implements ITPSlide.AddResponseCounter

        Dim oResponseCounter As New TPResponseCounterOval

        Select Case iTPResponseCounterType
            Case TPResponseCounter.TpResponseCounterType.OVAL
                oResponseCounter.AddObject(_question, Me)
                _slideObjects.Add(oResponseCounter)
        End Select

    End Sub

    ''' <summary>
    ''' Each call appends one statistic object. Duplicates are not checked, and a value that matches
    ''' no Case adds nothing.
    ''' </summary>
    Public Overridable Sub AddStat(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPStatType As TPStats.TpStatsType) Implements ITPSlide.AddStat
        Dim oStat_Mean As New TPStatsMean
        Dim oStat_Median As New TPStatsMedian
        Dim oStat_StandardDeviation As New TPStatsStandardDeviation
        Dim oStat_Variance As New TPStatsVariance

        Select Case iTPStatType
            Case TPStats.TpStatsType.MEAN
                oStat_Mean.AddObject(_question, Me)
                _slideObjects.Add(oStat_Mean)

            Case TPStats.TpStatsType.MEDIAN
                oStat_Median.AddObject(_question, Me)
                _slideObjects.Add(oStat_Median)

            Case TPStats.TpStatsType.STANDARD_DEVIATION
                oStat_StandardDeviation.AddObject(_question, Me)
                _slideObjects.Add(oStat_StandardDeviation)

            Case TPStats.TpStatsType.VARIANCE
                oStat_Variance.AddObject(_question, Me)
                _slideObjects.Add(oStat_Variance)

        End Select

    End Sub

    ''' <summary>
    ''' Same pattern as AddStat: the chosen prompt shape is drawn and appended, with no check for an
    ''' existing prompt.
    ''' </summary>
    Public Overridable Sub AddPrompt(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPPromptType As TPPrompts.TpPromptType) Implements ITPSlide.AddPrompt

        Dim oPrompt_Bevel As New TPPromptBevel
        Dim oPrompt_Explosion As New TPPromptExplosion
        Dim oPrompt_Marquis As New TPPromptMarquis
        Dim oPrompt_Speech As New TPPromptSpeech

        Select Case iTPPromptType
            Case TPPrompts.TpPromptType.BEVEL
                oPrompt_Bevel.AddObject(_question, Me)
                _slideObjects.Add(oPrompt_Bevel)

            Case TPPrompts.TpPromptType.EXPLOSION
                oPrompt_Explosion.AddObject(_question, Me)
                _slideObjects.Add(oPrompt_Explosion)

            Case TPPrompts.TpPromptType.MARQUIS
                oPrompt_Marquis.AddObject(_question, Me)
                _slideObjects.Add(oPrompt_Marquis)

            Case TPPrompts.TpPromptType.SPEECH
                oPrompt_Speech.AddObject(_question, Me)
                _slideObjects.Add(oPrompt_Speech)

        End Select

    End Sub

    ''' <summary>
    ''' Only changes the question's ResponseGrid setting; no slide object is created here.
    ''' </summary>
    Public Overridable Sub AddGrid(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPGridType As TpGridType) Implements ITPSlide.AddGrid
        Select Case iTPGridType
            Case TpGridType.RESPONSE_GRID
                _question.ResponseGrid = TTQuestion.TTResponseGrid.RESPONSE
            Case TpGridType.NON_RESPONSE_GRID
                _question.ResponseGrid = TTQuestion.TTResponseGrid.NONRESPONSE
            Case TpGridType.None
                ' The response table is the one grid type not listed.
                _question.ResponseGrid = TTQuestion.TTResponseGrid.NONE
            Case Else
                _question.ResponseGrid = TTQuestion.TTResponseGrid.TABLE
        End Select

        ' Saving right away stores the new grid choice with the slide.
        SaveSlide()

    End Sub

    ''' <summary>
    ''' Replaces _chart with a new chart object for the requested type and lets it build itself on
    ''' the slide.
    ''' </summary>
    Public Overridable Sub AddChart(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPChartType As ITPChart.TpChartType, bNewSlide As Boolean) Implements ITPSlide.AddChart

        Select Case iTPChartType
            Case ITPChart.TpChartType.NONE
                _chart = Nothing
            Case ITPChart.TpChartType.WORDCLOUD
                _chart = New TPWordCloudChart(Me)
            Case ITPChart.TpChartType.VERTICAL
                ' Vertical charts share VariableCustomImageChart with the pie family; the type
                ' value passed in tells the object which form to draw.
                _chart = New VariableCustomImageChart(Me, iTPChartType)
            Case ITPChart.TpChartType.HORIZONTAL
                ' For short-answer and numeric slides these chart types are refused by returning
                ' before _chart is touched, so the current chart stays as it was and the settings
                ' pane is not refreshed.
                If iTPSlideType = ITPSlide.TPSlideType.ShortAnswerSlide OrElse iTPSlideType = ITPSlide.TPSlideType.NumericSlide Then Return
                _chart = New HorizontalCustomImageChart(Me)
            Case ITPChart.TpChartType.OFFSET
                If iTPSlideType = ITPSlide.TPSlideType.ShortAnswerSlide OrElse iTPSlideType = ITPSlide.TPSlideType.NumericSlide Then Return
                _chart = New OffsetCustomImageChart(Me)
            Case ITPChart.TpChartType.PIE,
                 ITPChart.TpChartType.DISTRIBUTEDPIE,
                 ITPChart.TpChartType.DOUGHNUT
                _chart = New VariableCustomImageChart(Me, iTPChartType)
            Case ITPChart.TpChartType.RESPONSESONLY
                If iTPSlideType = ITPSlide.TPSlideType.ShortAnswerSlide OrElse iTPSlideType = ITPSlide.TPSlideType.NumericSlide Then Return
                _chart = New TPResponsesOnlyGraph(Me)
            Case ITPChart.TpChartType.M2M
                _chart = New TPM2MGraph(Me)
            Case Else
                ' NONE and unlisted types clear _chart; the Nothing check below then skips both
                ' building a chart and refreshing the pane.
                _chart = Nothing
        End Select

        Try
            ' Culture is switched before the chart is built and restored in Finally, so it is put
            ' back even when AddChart throws.
            Common.SetCulture(Nothing)
            If _chart IsNot Nothing Then
                _chart.AddChart(_question, _slide, iTPSlideType, bNewSlide)
                Common.questionSettingsPane.ShowTPSlide(Me)
            End If
        Catch ex As Exception
            ' Exceptions are logged with their stack trace and not rethrown, so a failed chart
            ' build leaves _chart set but lets the caller continue.
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception: " & ex.Message, ex.StackTrace)
        Finally
            Common.RestoreCulture()
        End Try

    End Sub
#End Region

End Class
