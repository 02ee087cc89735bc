' Keeps a polling slide's result chart, answer list, result tables and bullet numbering in step
' with its question object and with PowerPoint's animation timeline. SetChartAnimations rebuilds
' the chart's Appear or Transparency effect in the main sequence from ShowResults, live polling
' and the LiveCharting tag, and hands HotSpot slides to HotSpotImage. ForceUpdateQuestionObject
' runs UpdateQuestion, UpdateAnswers, PopulateChart and SaveSlide in that order. UpdateAnswers
' copies the answer list between the "TPAnswers" shape and the question, then calls
' SetBulletStyle, which may refresh the chart. Chart calls share _slide, _question, _chart and
' _numberFormat, and run between SetCulture and RestoreCulture.
Imports TPSlideType = PPTAddin.ITPSlide.TPSlideType
Imports TpSlideObjectType = PPTAddin.iTPSlideObject.TpSlideObjectType

Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Partial Public MustInherit Class TPPollingSlide
    Implements ITPSlide
    Implements ITPResultSlide

    ''' <summary>
    ''' Chooses the shape to animate, then rebuilds its effect. A non-Nothing liveCharting is first
    ''' saved as the "LiveCharting" slide tag. When the results are shown, the chart gets an Appear
    ''' effect. When they are hidden, it gets a Transparency effect set to opacity 0 and moved to
    ''' the front. A HotSpot slide with no "TWHotSpotShape" leaves shpToAnimate as Nothing, so the
    ''' method changes nothing.
    ''' </summary>
    Public Sub SetChartAnimations(Optional ByVal liveCharting As Boolean? = Nothing)
        Dim shpToAnimate As PowerPoint.Shape = Nothing
        Dim strShapeName As String = Nothing
        Dim effToAnimate As PowerPoint.Effect

        ' HotSpot slides animate the "TWHotSpotResultShape" item inside the "TWHotSpotShape"
        ' group. Every other slide type animates "TPChart".
        If SlideType <> TPSlideType.HotSpot Then
            shpToAnimate = GetShape(_slide, "TPChart")
            strShapeName = "TPChart"
        Else
            Dim hotSpotShape As PowerPoint.Shape = GetShape(_slide, "TWHotSpotShape")
            If hotSpotShape IsNot Nothing Then
                shpToAnimate = GetGroupShape(hotSpotShape, "TWHotSpotResultShape")
                strShapeName = "TWHotSpotResultShape"
                If liveCharting.HasValue Then
                    If liveCharting.Value = True Then
                        _slide.Tags.Add("LiveCharting", "True")
                    Else
                        _slide.Tags.Add("LiveCharting", "False")
                    End If
                Else
                    ' With no argument, the saved tag decides. Any tag value other than exactly
                    ' "True" gives False, so liveCharting.Value below always has a value.
                    liveCharting = (_slide.Tags("LiveCharting") = "True")
                End If
                Dim hotSpotAnimator As New HotSpotImage
                ' Effects already on the result shape are cleared before HotSpotImage adds its
                ' own. The Return then skips the chart logic below for HotSpot slides.
                ClearEffects("TWHotSpotResultShape")
                hotSpotAnimator.AddAnimation(Me, hotSpotShape, liveCharting.Value)
                Return
            End If
        End If

        If shpToAnimate IsNot Nothing Then
            ' Outside the HotSpot branch the tag is only written. The live-polling choice below
            ' comes from UseLivePolling(_slide), not from liveCharting.
            If liveCharting.HasValue Then
                If liveCharting.Value = True Then
                    _slide.Tags.Add("LiveCharting", "True")
                Else
                    _slide.Tags.Add("LiveCharting", "False")
                End If
            End If

            Dim shouldShowSlideResult As Boolean = _question.ShowResults
            Dim shouldUseLivePolling As Boolean = UseLivePolling(_slide)
            ' Shown results need the chart hidden effect removed and an Appear effect rebuilt.
            ' Hidden results go the opposite way in the Else branch.
            If shouldShowSlideResult Then

                ' A leftover Transparency effect would keep the chart invisible even after it
                ' appears, so it is deleted first.
                effToAnimate = FindSpecificEffect(strShapeName, PowerPoint.MsoAnimEffect.msoAnimEffectTransparency)

                If effToAnimate IsNot Nothing Then
                    effToAnimate.Delete()
                End If

                effToAnimate = FindSpecificEffect(strShapeName, PowerPoint.MsoAnimEffect.msoAnimEffectAppear)

                ' In live polling the Appear effect is placed after the first "TPPolling" effect,
                ' so the chart shows up together with polling. Otherwise it goes before the
                ' "IsStat" effect when one exists, or else after the last "TPPolling" effect.
                If shouldUseLivePolling Then
                    If effToAnimate IsNot Nothing Then
                        effToAnimate.Delete()
                        effToAnimate = Nothing
                    End If

                    ' Index -1 appends the effect to the end of the main sequence. The trigger is
                    ' then switched to With Previous, so the chart needs no click of its own and
                    ' takes its timing from where MoveAfter places it.
                    effToAnimate = _slide.TimeLine.MainSequence.AddEffect(shpToAnimate,
                        EffectId:=PowerPoint.MsoAnimEffect.msoAnimEffectAppear,
                        Level:=PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Trigger:=PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, Index:=-1)

                    effToAnimate.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious

                    Dim effPollingResult As PowerPoint.Effect = Nothing
                    effPollingResult = FindEffect("TPPolling", MsoTriState.msoFalse, False)
                    If effPollingResult IsNot Nothing Then
                        ' If no "TPPolling" effect is found, the Appear effect stays at the end of
                        ' the sequence.
                        MoveAfter(effToAnimate, effPollingResult)
                    End If
                Else
                    If effToAnimate IsNot Nothing Then
                        effToAnimate.Delete()
                        effToAnimate = Nothing
                    End If

                    If effToAnimate Is Nothing Then
                        effToAnimate = _slide.TimeLine.MainSequence.AddEffect(shpToAnimate, EffectId:=PowerPoint.MsoAnimEffect.msoAnimEffectAppear,
                            Level:=PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Trigger:=PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, Index:=-1)

                        effToAnimate.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious

                        Dim effLastPollingEffect As PowerPoint.Effect = Nothing
                        Dim effIsStatEffect As PowerPoint.Effect = Nothing

                        ' An "IsStat" effect takes precedence: the chart appears just before it,
                        ' whatever "TPPolling" effects exist.
                        effIsStatEffect = FindEffect("IsStat", MsoTriState.msoFalse, False)

                        If effIsStatEffect IsNot Nothing Then
                            MoveBefore(effToAnimate, effIsStatEffect)
                        Else
                            effLastPollingEffect = FindLastEffectWith("TPPolling", MsoTriState.msoTrue)
                            If effLastPollingEffect IsNot Nothing Then
                                MoveAfter(effToAnimate, effLastPollingEffect)
                            End If
                        End If

                    End If
                End If

            Else
                ' Results are hidden. Any Appear effect is removed so the chart never becomes
                ' visible during the show.
                effToAnimate = FindSpecificEffect(strShapeName, PowerPoint.MsoAnimEffect.msoAnimEffectAppear)

                If effToAnimate IsNot Nothing Then
                    effToAnimate.Delete()
                End If

                effToAnimate = FindSpecificEffect(strShapeName, PowerPoint.MsoAnimEffect.msoAnimEffectTransparency)

                ' An existing Transparency effect is reused as it is. Only a newly created one
                ' gets its opacity behavior configured.
                If effToAnimate Is Nothing Then
                    effToAnimate = _slide.TimeLine.MainSequence.AddEffect(GetShape(PowerPointSlide, strShapeName), EffectId:=PowerPoint.MsoAnimEffect.msoAnimEffectTransparency,
                            Level:=PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Trigger:=PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, Index:=-1)

                    effToAnimate.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious

                    ' Behaviors is 1-based. Only Set behaviors on the opacity property are
                    ' changed, and "0" makes the shape fully transparent.
                    For i As Integer = 1 To effToAnimate.Behaviors.Count
                        If effToAnimate.Behaviors(i).Type = PowerPoint.MsoAnimType.msoAnimTypeSet Then
                            If effToAnimate.Behaviors(i).SetEffect.Property = PowerPoint.MsoAnimProperty.msoAnimOpacity Then
                                effToAnimate.Behaviors(i).SetEffect.To = "0"
                            End If
                        End If
                    Next
                End If
                ' Moving the effect to position 1 makes it run first on the slide, with no click,
                ' so the chart is hidden before anything else plays.
                effToAnimate.MoveTo(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds an exit effect for prompt, countdown timer, polling and response counter objects; any
    ''' other object type gets no effect. When requireClick is False, the effect runs After Previous
    ''' instead of waiting for a click. Placing the effect in the sequence is left to the slide
    ''' object's PositionAnimationEffect.
    ''' </summary>
    Friend Sub AddDisappearAnimation(ByVal slideObject As iTPSlideObject, ByVal shape As PowerPoint.Shape, ByVal requireClick As Boolean)
        Dim mainSequence As PowerPoint.Sequence = _slide.TimeLine.MainSequence
        Dim newEff As PowerPoint.Effect = Nothing

        Select Case slideObject.SlideObjectType
            Case TpSlideObjectType.PROMPT
                newEff = mainSequence.AddEffect(shape, PowerPoint.MsoAnimEffect.msoAnimEffectAppear, , PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case TpSlideObjectType.COUNTDOWN_TIMER
                newEff = mainSequence.AddEffect(shape, PowerPoint.MsoAnimEffect.msoAnimEffectAppear, , PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case TpSlideObjectType.POLLING
                newEff = mainSequence.AddEffect(shape, PowerPoint.MsoAnimEffect.msoAnimEffectAppear, , PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case TpSlideObjectType.RESPONSE_COUNTER
                newEff = mainSequence.AddEffect(shape, PowerPoint.MsoAnimEffect.msoAnimEffectAppear, , PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
        End Select

        If Not newEff Is Nothing Then
            ' Marking the Appear effect as an exit turns it into a disappear effect.
            newEff.Exit = MsoTriState.msoTrue

            If Not requireClick Then
                newEff.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious
            End If

            slideObject.PositionAnimationEffect(Me, newEff)
        End If
    End Sub

    ''' <summary>
    ''' The order matters: answers are read after the question is updated, the chart is rebuilt from
    ''' those answers, and the slide is saved last. The settings pane is refreshed only when this
    ''' instance is the slide currently being edited.
    ''' </summary>
    Friend Sub ForceUpdateQuestionObject()
        UpdateQuestion()
        UpdateAnswers()
        PopulateChart()
        SaveSlide()
        If g_oCurrentEditTPSlide IsNot Nothing AndAlso Me Is g_oCurrentEditTPSlide Then
            questionSettingsPane.ShowTPSlide(g_oCurrentEditTPSlide)
        End If
    End Sub

    ''' <summary>
    ''' For a read-only question, the question's answers are written into the "TPAnswers" shape.
    ''' Otherwise the shape's paragraphs are the source: the answer count is trimmed or padded to
    ''' match the paragraph count, then each answer's text is copied from its paragraph. Bullets are
    ''' reapplied in both cases.
    ''' </summary>
    Protected Overridable Sub UpdateAnswers()
        Dim strAnswers As String = Nothing
        Dim answerShape As PowerPoint.Shape = GetShape(_slide, "TPAnswers")
        If answerShape IsNot Nothing Then
            ' Runs before any paragraph is counted, so every count below sees the shape after this
            ' cleanup.
            ClearEmptyParagraphs(answerShape.TextFrame.TextRange.Paragraphs)
            ' The assignment converts _question to MultiChoiceQuestion, so this method needs a
            ' multi-choice question.
            Dim choiceQuestion As MultiChoiceQuestion = _question
            If _question.IsReadOnly Then
                For Each answer As TTAnswer In choiceQuestion.Answers
                    ' Answers are joined with CR LF, one paragraph per answer. For example, "Yes"
                    ' and "No" give "Yes" & vbCrLf & "No".
                    If strAnswers Is Nothing Then
                        strAnswers = answer.Text
                    Else
                        strAnswers = strAnswers & vbCrLf & answer.Text
                    End If
                Next
                answerShape.TextFrame.TextRange.Text = strAnswers
            Else
                ' The check ignores case. The cast requires this slide to be a
                ' TPMultichoiceSlide.
                If _slide.Tags("IsPictureSlide").ToUpper = "TRUE" Then
                    CType(Me, TPMultichoiceSlide).UpdatePictureSlide(_slide)
                End If

                Dim i As Integer
                ' The For bounds are evaluated once. With 5 answers and 3 paragraphs, the loop
                ' runs twice and removes the last answer each time, leaving 3. With 2 answers and
                ' 4 paragraphs, it adds two empty answers.
                If choiceQuestion.AnswerCount > answerShape.TextFrame.TextRange.Paragraphs().Paragraphs().Count Then
                    For i = 1 To choiceQuestion.AnswerCount - answerShape.TextFrame.TextRange.Paragraphs().Paragraphs().Count
                        choiceQuestion.RemoveAnswer(choiceQuestion.AnswerCount - 1)
                    Next
                ElseIf choiceQuestion.AnswerCount < answerShape.TextFrame.TextRange.Paragraphs().Paragraphs().Count Then
                    For i = 1 To answerShape.TextFrame.TextRange.Paragraphs().Paragraphs().Count - choiceQuestion.AnswerCount
                        choiceQuestion.AddAnswer("")
                    Next
                End If

                ' Zero answers here means zero paragraphs. A placeholder answer is added and
                ' written into the shape, so the shape and the question hold one entry each.
                If choiceQuestion.AnswerCount = 0 Then
                    choiceQuestion.AddAnswer(My.Resources.Localization.EnterAnswerText)
                    answerShape.TextFrame.TextRange.Paragraphs.Text = My.Resources.Localization.EnterAnswerText
                End If

                For i = 1 To answerShape.TextFrame.TextRange.Paragraphs().Paragraphs().Count
                    ' Answers is zero-based while Paragraphs is one-based, hence i - 1. Carriage
                    ' returns and vertical tabs (PowerPoint line breaks) are stripped and tabs
                    ' become spaces, so "Red" & vbTab & "Wine" & vbCr becomes "Red Wine".
                    choiceQuestion.Answers(i - 1).Text = answerShape.TextFrame.TextRange.Paragraphs().Paragraphs(i).Text.Replace(ChrW(13), "").Replace(ChrW(13) & ChrW(10), "").Replace(ChrW(11), "").Replace(ChrW(9), " ")
                Next
            End If

            ' Bullets are reapplied after the text changes, so the numbering matches the current
            ' paragraphs.
            Me.SetBulletStyle(choiceQuestion.BulletStyle)
        End If
    End Sub

    ''' <summary>
    ''' Stores a copy made through a temporary session, not the caller's object. The caller's
    ''' NarrativeGUID is cleared on the passed-in question itself before copying. IsReadOnly is then
    ''' set explicitly on the copy to match the source.
    ''' </summary>
    Public Sub SetQuestion(ByVal question As TTQuestion)
        Dim tempSessionToCopyQuestion As TTSession = New TTSession(TTSessionType.DraleZa)
        question.NarrativeGUID = Guid.Empty
        _question = tempSessionToCopyQuestion.CopyQuestion(question)
        _question.IsReadOnly = question.IsReadOnly
    End Sub

    ''' <summary>
    ''' Builds a 7-row, 2-column table named "TPResults". Row 1 holds the "Rank" and "Responses"
    ''' headers. Rows 2 to 7 are numbered 1 to 6 in column 1, and row 7's response cell reads
    ''' "Other". AddKeywordsTable places its table relative to this shape's name.
    ''' </summary>
    Protected Function AddResultsTable(ByRef slide As PowerPoint.Slide) As PowerPoint.Shape
        Dim currentRow As Integer
        Dim wordTable As PowerPoint.Shape = slide.Shapes.AddTable(1, 1)
        Dim tableModel As PowerPoint.Table = wordTable.Table

        wordTable.Fill.Visible = MsoTriState.msoFalse
        wordTable.Left = 10
        ' Vertical position counts up from the slide height. A 540-point slide gives Top = 125,
        ' and a 405-point slide (under 500) gives 405 - 320 = 85.
        If (PPApp.ActivePresentation.PageSetup.SlideHeight) >= 500 Then
            wordTable.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - 415
        Else
            wordTable.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - 320
        End If

        '//Set the column names
        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue
        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Color.RGB = RGB(0, 0, 0)
        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Text = ""
        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
        If (PPApp.ActivePresentation.PageSetup.SlideHeight) >= 500 Then
            tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 24
        Else
            tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 22
        End If

        Dim Column As PowerPoint.Column
        Column = tableModel.Columns.Item(1)
        ' Total width is 130 + 240 = 370 on POWERPOINT2003 and 230 + 230 = 460 on other versions.
        If (PowerPointVersion = POWERPOINT2003) Then
            Column.Width = 130
        Else
            Column.Width = 230
        End If

        ' Adds the second column at the end of the table.
        Column = tableModel.Columns.Add(-1)
        If (PowerPointVersion = POWERPOINT2003) Then
            Column.Width = 240
        Else
            Column.Width = 230
        End If

        If (PPApp.ActivePresentation.PageSetup.SlideHeight) >= 500 Then
            tableModel.Rows(1).Height = 25 'allows for descender letters
        Else
            tableModel.Rows(1).Height = 23
        End If

        ' Transparency 1 hides all four borders of the header row.
        tableModel.Rows.Item(1).Cells.Borders.Item(PowerPoint.PpBorderType.ppBorderBottom).Transparency = 1
        tableModel.Rows.Item(1).Cells.Borders.Item(PowerPoint.PpBorderType.ppBorderTop).Transparency = 1
        tableModel.Rows.Item(1).Cells.Borders.Item(PowerPoint.PpBorderType.ppBorderLeft).Transparency = 1
        tableModel.Rows.Item(1).Cells.Borders.Item(PowerPoint.PpBorderType.ppBorderRight).Transparency = 1

        ' Six added rows give 7 rows in all, which the cell addresses below rely on.
        For currentRow = 1 To 6
            tableModel.Rows.Add(-1)
        Next currentRow

        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Text = My.Resources.Localization.Rank
        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppTitle
        tableModel.Cell(1, 2).Shape.TextFrame.TextRange.Text = My.Resources.Localization.Responses
        tableModel.Cell(1, 2).Shape.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppTitle
        ' Column 2 of row 7 is labelled here, and the loop below still fills in rank "6" in column
        ' 1 of that row.
        tableModel.Cell(7, 2).Shape.TextFrame.TextRange.Text = My.Resources.Localization.Other
        tableModel.Cell(7, 2).Shape.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppTitle

        For currentRow = 2 To tableModel.Rows.Count
            tableModel.Cell(currentRow, 1).Shape.TextFrame.TextRange.Text = CStr(currentRow - 1)
            tableModel.Cell(currentRow, 1).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
            tableModel.Cell(currentRow, 1).Shape.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppTitle
            tableModel.Cell(currentRow, 2).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
            tableModel.Cell(currentRow, 2).Shape.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppTitle
        Next currentRow

        ' Versions below POWERPOINT2010 hide cell fills completely. Newer versions use 0.99
        ' transparency, so the fill is all but invisible.
        If (PowerPointVersion < POWERPOINT2010) Then
            For rowIndex As Integer = 1 To tableModel.Rows.Count
                For columnIndex As Integer = 1 To tableModel.Columns.Count
                    tableModel.Cell(rowIndex, columnIndex).Shape.Fill.Visible = MsoTriState.msoFalse
                Next
            Next
        Else
            For rowIndex As Integer = 1 To tableModel.Rows.Count
                For columnIndex As Integer = 1 To tableModel.Columns.Count
                    tableModel.Cell(rowIndex, columnIndex).Shape.Fill.Transparency = 0.99
                Next
            Next
        End If

        wordTable.Name = "TPResults"
        Return wordTable
    End Function

    ''' <summary>
    ''' Builds a two-row, one-column table, 350 points wide, named "TPKeywords". It sits 10 points
    ''' below "TPResults". If "TPResults" is missing, the shape lookup throws and Top falls back to
    ''' 0.
    ''' </summary>
    Protected Function AddKeywordsTable(ByRef oSlide As PowerPoint.Slide, Optional ByVal iNumColumns As Integer = -1, Optional ByVal iNumRows As Integer = -1) As PowerPoint.Shape
        Dim wordTable As PowerPoint.Shape = oSlide.Shapes.AddTable(1, 1)
        Dim tableModel As PowerPoint.Table = wordTable.Table
        Dim rowModel As PowerPoint.Row
        ' Versions after POWERPOINT2007 get a 0.99-transparent fill; older ones have the fill
        ' hidden.
        If (PowerPointVersion > POWERPOINT2007) Then
            wordTable.Fill.Transparency = 0.99
        Else
            wordTable.Fill.Visible = MsoTriState.msoFalse
        End If

        wordTable.Left = 10
        wordTable.Width = 350
        Try
            wordTable.Top = oSlide.Shapes("TPResults").Top + oSlide.Shapes("TPResults").Height + 10
        Catch ex As Exception
            wordTable.Top = 0
        End Try

        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppTitle
        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue
        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Text = ""
        '//Set the column names
        tableModel.TableDirection = PowerPoint.PpDirection.ppDirectionLeftToRight
        tableModel.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
        If (PPApp.ActivePresentation.PageSetup.SlideHeight) >= 500 Then
            tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 24
        Else
            tableModel.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 22
        End If

        tableModel.Columns(1).Width = 350


        If (PPApp.ActivePresentation.PageSetup.SlideHeight) >= 500 Then
            tableModel.Rows(1).Height = 25 'allows for descender letters
        Else
            tableModel.Rows(1).Height = 23
        End If

        tableModel.Rows.Item(1).Cells.Borders.Item(PowerPoint.PpBorderType.ppBorderBottom).Transparency = 1
        tableModel.Rows.Item(1).Cells.Borders.Item(PowerPoint.PpBorderType.ppBorderTop).Transparency = 1
        tableModel.Rows.Item(1).Cells.Borders.Item(PowerPoint.PpBorderType.ppBorderLeft).Transparency = 1
        tableModel.Rows.Item(1).Cells.Borders.Item(PowerPoint.PpBorderType.ppBorderRight).Transparency = 1
        ' The second row takes the same height rule as the header row: 25 points on slides at
        ' least 500 high, 23 otherwise.
        rowModel = tableModel.Rows.Add(-1)
        If (PPApp.ActivePresentation.PageSetup.SlideHeight) >= 500 Then
            rowModel.Height = 25
        Else
            rowModel.Height = 23
        End If

        If (PowerPointVersion > POWERPOINT2007) Then
            For rowIndex As Integer = 1 To tableModel.Rows.Count
                For columnIndex As Integer = 1 To tableModel.Columns.Count
                    tableModel.Cell(rowIndex, columnIndex).Shape.Fill.Transparency = 0.99
                Next
            Next
        End If
        wordTable.Name = "TPKeywords"
        Return wordTable
    End Function

    ''' <summary>
    ''' Applies the numbering style to the "TPAnswers" paragraphs and records in the "Zerobased" tag
    ''' whether numbering starts at zero. The tag is reset to "False" on every call. Afterwards it
    ''' relabels picture choices and refreshes a chart whose labels show bullets.
    ''' </summary>
    Public Sub SetBulletStyle(ByVal bulletStyle As TTBulletStyle)
        Dim shapeAnswers As PowerPoint.Shape = GetShape(_slide, "TPAnswers")
        If shapeAnswers IsNot Nothing Then
            shapeAnswers.Tags.Add("Zerobased", "False")

            Select Case bulletStyle
                Case TTBulletStyle.ALPHA_LOWER
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCPeriod
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                Case TTBulletStyle.ALPHA_UPPER
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaUCPeriod
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                Case TTBulletStyle.ROMAN_LOWER
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanLCPeriod
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                Case TTBulletStyle.ROMAN_UPPER
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanUCPeriod
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                Case TTBulletStyle.NUMERIC_ZERO
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
                    shapeAnswers.Tags.Add("Zerobased", "True")

                    ' Each paragraph gets a literal character as its bullet. Code 47 + i gives 48
                    ' ("0") for the first paragraph and 49 ("1") for the second, so digits 0 to 9
                    ' cover the first ten paragraphs.
                    For i As Integer = 1 To shapeAnswers.TextFrame.TextRange.Paragraphs().Count
                        shapeAnswers.TextFrame.TextRange.Paragraphs(i).ParagraphFormat.Bullet.UseTextFont = MsoTriState.msoTrue
                        shapeAnswers.TextFrame.TextRange.Paragraphs(i).ParagraphFormat.Bullet.Character = 47 + i
                    Next
                ' Any other style, including plain numeric, falls back to Arabic numbering
                ' starting at 1.
                Case Else
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
                    shapeAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
            End Select

            ' If picture slide set bullets with text
            If _slide.Tags("IsPictureSlide") = "True" Then
                ' Picture choices are matched to bullet texts in the order they appear in
                ' _slide.Shapes, not by name. The n-th "TPPictureChoice" group has its "PSText"
                ' items set to bulletTexts(n - 1).
                Dim bulletTexts As String() = GetBullets(CType(_question, MultiChoiceQuestion).BulletStyle)
                Dim textCount As Integer = 0
                For shapeCount As Integer = 1 To _slide.Shapes.Count
                    If _slide.Shapes(shapeCount).Name.StartsWith("TPPictureChoice") Then
                        textCount += 1


                        For groupCount As Integer = 1 To _slide.Shapes(shapeCount).GroupItems.Count
                            If _slide.Shapes(shapeCount).GroupItems(groupCount).Name.StartsWith("PSText") _
                            AndAlso CBool(_slide.Shapes(shapeCount).GroupItems(groupCount).HasTextFrame) Then
                                _slide.Shapes(shapeCount).GroupItems(groupCount).TextFrame.TextRange.Text = bulletTexts(textCount - 1)
                            End If
                        Next
                    End If
                Next
            End If

            Dim shapeChart As PowerPoint.Shape = GetShape(_slide, "TPChart")
            If shapeChart IsNot Nothing Then

                Try
                    SetCulture(Nothing)

                    Dim chartLabelFormat As TTTPSettings.LabelFormat
                    ' A non-empty "LabelFormat" tag on the chart overrides the global setting. The
                    ' tag's text is converted straight to the enum.
                    If shapeChart.Tags("LabelFormat") <> "" Then
                        chartLabelFormat = CType(shapeChart.Tags("LabelFormat"), TTTPSettings.LabelFormat)
                    Else
                        chartLabelFormat = g_oSettings.TPChartLabelFormat
                    End If

                    ' Only bullet-style labels depend on the bullet style, so only they trigger a
                    ' results refresh.
                    If chartLabelFormat = TTTPSettings.LabelFormat.BULLETS Then
                        RefreshResults()
                    End If

                Catch ex As Exception
                Finally
                    ' Exceptions in the refresh are swallowed, but the culture is always restored.
                    RestoreCulture()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The number and label formats are overwritten only when their tags are non-empty; otherwise
    ''' earlier values stay in place.
    ''' </summary>
    Public Sub LoadChart(ByVal chartShape As PowerPoint.Shape)
        If chartShape IsNot Nothing Then
            _chart = TPChart.LoadChart(Me, chartShape)

            If chartShape.Tags("NumberFormat") <> "" Then
                _numberFormat = CType(chartShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
            End If

            If chartShape.Tags("LabelFormat") <> "" Then
                _labelFormat = CType(chartShape.Tags("LabelFormat"), TTTPSettings.LabelFormat)
            End If
        End If
    End Sub

    ''' <summary>
    ''' If there is no "TPChart" but a "TPEditChart" exists, the latter is converted and looked up
    ''' again under "TPChart". A native chart shape is also converted, and _chart is replaced by the
    ''' result. A "NumberFormat" tag that fails to convert falls back to the global value format.
    ''' </summary>
    Public Overridable Sub ResetChart()
        Dim chartShape As PowerPoint.Shape = GetShape(_slide, "TPChart")
        If chartShape Is Nothing Then
            chartShape = GetShape(_slide, "TPEditChart")
            If chartShape IsNot Nothing Then
                VariableCustomImageChart.ConvertToImageChart(Me, chartShape)
                chartShape = GetShape(_slide, "TPChart")
            End If
        End If

        If chartShape IsNot Nothing Then
            Try
                _numberFormat = CType(chartShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
            Catch ex As Exception
                _numberFormat = g_oSettings.TPChartValueFormat
            End Try

            If chartShape.Type = MsoShapeType.msoChart Then
                _chart = VariableCustomImageChart.ConvertToImageChart(Me, chartShape)
                chartShape = GetShape(_slide, "TPChart")
            End If

            If _chart IsNot Nothing Then
                Try
                    SetCulture(Nothing)
                    ' The chart is reset under the culture set by SetCulture. The Finally ensures
                    ' the culture is restored even if ResetChart throws.
                    _chart.ResetChart(_question, chartShape, _slide)
                Finally
                    RestoreCulture()
                End Try
            End If
        End If
    End Sub

    Public Overridable Sub OpenWorkBook()
        ' chartShape may be Nothing here and is passed on unchecked. Only a missing _chart skips
        ' the call.
        Dim chartShape As PowerPoint.Shape = GetShape(_slide, "TPChart")
        If _chart IsNot Nothing Then
            Try
                SetCulture(Nothing)
                _chart.OpenWorkbook(chartShape, _slide)
            Finally
                RestoreCulture()
            End Try
        End If
    End Sub

    Public Sub PopulateChart()
        RefreshResults()
    End Sub

    ''' <summary>
    ''' Only charts tagged for correct/incorrect coloring are refreshed, since their colors depend
    ''' on the answers. The tag compare ignores case.
    ''' </summary>
    Public Sub UpdateChartColors()
        Dim chartShape As PowerPoint.Shape = GetShape(_slide, "TPChart")
        If chartShape IsNot Nothing Then
            If chartShape.Tags("ColorType").ToString.ToUpper = "CORRECTINCORRECT" Then
                RefreshResults()
            End If
        End If
    End Sub

    ''' <summary>
    ''' _isTogglingChartValue blocks nested calls. The Finally clears it even if ShowRawResults
    ''' throws. Results are reloaded from the "Results" tag only when HasData is set; otherwise the
    ''' current _results are shown.
    ''' </summary>
    Public Sub ShowOriginalChartValue()
        If Not _isTogglingChartValue Then
            _isTogglingChartValue = True

            Dim chartShape As PowerPoint.Shape = GetShape(_slide, "TPChart")
            If Not chartShape Is Nothing AndAlso Not chartShape.Tags("NumberFormat") = "" Then
                _numberFormat = CType(chartShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
            Else
                _numberFormat = g_oSettings.TPChartValueFormat
            End If

            If HasData Then
                Me._results = TTResults.Load(_slide.Tags("Results"))
            End If

            Try
                ShowRawResults(_results)
            Finally
                _isTogglingChartValue = False
            End Try
        End If
    End Sub

End Class
