''' <summary>
''' Outlines each correct answer's paragraph with a green rounded rectangle and then makes those
''' outlines flash. AddObject deletes old indicators through the base class. It draws one unfilled
''' rectangle per correct answer, sized to that paragraph's bounds, names and tags it CAI1, CAI2 and
''' so on, and passes it to FinishAddObject. Afterwards it scans the slide's main animation sequence
''' and appends a repeating flash-bulb effect for each effect whose shape carries the IsCAI tag.
''' </summary>
Public Class TPBlinkingRectangle
    Inherits TPCorrectAnswerIndicator

    Public Overrides ReadOnly Property CorrectAnswerIndicatorType() As TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType
        Get
            Return TpCorrectAnswerIndicatorType.BLINKING_RECTANGLE
        End Get
    End Property

    Public Overrides Sub AddObject(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide)
        Dim oShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim iIndex As Integer
        Dim shpCAI As Microsoft.Office.Interop.PowerPoint.Shape
        Dim objText As Microsoft.Office.Interop.PowerPoint.TextRange
        Dim oMC As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
        Dim iCAIIndex As Integer = 0
        Dim iWidth As Integer = -1
        Dim effFadeChart As Microsoft.Office.Interop.PowerPoint.Effect
        Dim fadeInProgress As Boolean = False

        MyBase.AddObject(question, slide)


        oShape = Common.GetShape(slide.PowerPointSlide, "TPAnswers")
        If (oShape Is Nothing) = False Then
            objText = oShape.TextFrame.TextRange
            oMC = question
            For iIndex = 0 To oMC.AnswerCount - 1
                If oMC.Answers(iIndex).IsCorrect = True Then
                    If iWidth = -1 Then
                        iWidth = objText.Paragraphs(iIndex + 1, -1).BoundHeight * 0.6
                    End If
                    ' The rectangle starts 2 points left of the paragraph and is 2 points wider,
                    ' so its right edge lines up with the paragraph's while its left edge clears
                    ' the text.
                    shpCAI = slide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle, objText.Paragraphs(iIndex + 1, -1).BoundLeft - 2, objText.Paragraphs(iIndex + 1, -1).BoundTop, objText.Paragraphs(iIndex + 1, -1).BoundWidth + 2, objText.Paragraphs(iIndex + 1, -1).BoundHeight / 1)
                    iCAIIndex += 1
                    shpCAI.Name = "CAI" & iCAIIndex
                    shpCAI.Tags.Add("IsCAI", "True")
                    shpCAI.Tags.Add("Type", TpCorrectAnswerIndicatorType.BLINKING_RECTANGLE)
                    shpCAI.Fill.Visible = 0
                    shpCAI.Line.Weight = 2
                    shpCAI.Line.ForeColor.RGB = RGB(0, 200, 0)
                    MyBase.FinishAddObject(slide, shpCAI, iCAIIndex)
                End If
            Next iIndex

            ' The scan runs from the last effect down. Each AddEffect call with index -1 appends
            ' past the starting count, so the new flash effects are never revisited.
            iIndex = slide.PowerPointSlide.TimeLine.MainSequence.Count
            Do While iIndex >= 1
                ' This matches effects on indicator shapes, such as the ones FinishAddObject just
                ' added; effects on other shapes are skipped.
                If slide.PowerPointSlide.TimeLine.MainSequence.Item(iIndex).Shape.Tags.Item("IsCAI") = "True" Then
                    effFadeChart = slide.PowerPointSlide.TimeLine.MainSequence.AddEffect(slide.PowerPointSlide.TimeLine.MainSequence.Item(iIndex).Shape, Microsoft.Office.Interop.PowerPoint.MsoAnimEffect.msoAnimEffectFlashBulb,
                                                                    Microsoft.Office.Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Microsoft.Office.Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, -1)
                    ' The first match met, which is the latest in the sequence, starts after the
                    ' previous effect. Every later match runs with the one before it, so all the
                    ' rectangles flash together.
                    If fadeInProgress = False Then
                        effFadeChart.Timing.TriggerType = Microsoft.Office.Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious
                        fadeInProgress = True
                    Else
                        effFadeChart.Timing.TriggerType = Microsoft.Office.Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious
                    End If
                    effFadeChart.Timing.RepeatCount = 2 * 5 'number of seconds to show showing
                End If
                iIndex -= 1
            Loop
        End If

    End Sub

    Public Overrides Sub FormatObject(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(slide, slideType)
    End Sub

End Class
