' Adds a five-point star to the left of each correct answer in the "TPAnswers" text shape of a
' multiple-choice question. The size is computed once from the first correct answer's paragraph
' height and halved under an OFFSET chart read from the "TPChart" tag. Each star is named CAI1,
' CAI2, ... and passed with its number to FinishAddObject, after the base AddObject has run.
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Public Class TPStar
    Inherits TPCorrectAnswerIndicator

    Public Overrides ReadOnly Property CorrectAnswerIndicatorType As TpCorrectAnswerIndicatorType
        Get
            Return TpCorrectAnswerIndicatorType.STAR
        End Get
    End Property

    Public Overrides Sub AddObject(ByVal oQuestion As TTQuestion, ByRef slide As TPPollingSlide)

        MyBase.AddObject(oQuestion, slide)

        Dim iAnswerIndex As Integer
        Dim iStarTop As Integer
        Dim ChartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE
        Dim ShapeAnswers As PowerPoint.Shape
        Dim shapeCorrectAnswer As PowerPoint.Shape
        Dim ShapeChart As PowerPoint.Shape
        Dim myParagraphs As TextRange

        Dim iSlideObjectCount As Integer = 0
        Dim shapeMultipleChoiceQuestion As MultiChoiceQuestion
        Dim iStarHeight = -1

        'access chart shape
        ShapeChart = GetShape(slide.PowerPointSlide, "TPChart")
        If ShapeChart IsNot Nothing Then
            ' The chart's Type tag is converted to TpChartType. Without a chart shape, the type
            ' stays NONE.
            ChartType = ShapeChart.Tags.Item("Type")
        End If

        'access answers shape
        ShapeAnswers = GetShape(slide.PowerPointSlide, "TPAnswers")
        ' Exits without adding anything when the slide has no answers shape.
        If ShapeAnswers Is Nothing Then Exit Sub
        myParagraphs = ShapeAnswers.TextFrame.TextRange


        'Determine which answers are correct -- add star
        shapeMultipleChoiceQuestion = oQuestion
        ' Expects one paragraph per answer, in the same order, so answer i uses paragraph i + 1.
        For iAnswerIndex = 0 To shapeMultipleChoiceQuestion.AnswerCount - 1
            If shapeMultipleChoiceQuestion.Answers(iAnswerIndex).IsCorrect Then

                If iStarHeight = -1 Then 'each star is the same height and width. Just use on for all answers
                    'determine the line height
                    If ChartType = ITPChart.TpChartType.OFFSET Then
                        ' For example, a BoundHeight of 50 gives 30, or 15 under an OFFSET chart.
                        ' Later correct answers reuse this size even if their lines differ in
                        ' height.
                        iStarHeight = CInt(myParagraphs.Paragraphs(iAnswerIndex + 1).BoundHeight * 0.6 / 2)
                    Else
                        iStarHeight = CInt(myParagraphs.Paragraphs(iAnswerIndex + 1).BoundHeight * 0.6)
                    End If
                End If

                'determine the location of the star
                If iAnswerIndex = 0 Then
                    iStarTop = CInt(myParagraphs.Paragraphs(iAnswerIndex + 1).BoundTop + (iStarHeight / 3))
                Else
                    ' The first answer sits one third of the size below its paragraph top, and the
                    ' others two thirds. With size 30 and BoundTop 150, that gives 160 or 170.
                    iStarTop = CInt(myParagraphs.Paragraphs(iAnswerIndex + 1).BoundTop + (iStarHeight / 1.5))
                End If

                'add the star
                shapeCorrectAnswer = slide.PowerPointSlide.Shapes.AddShape _
                (Microsoft.Office.Core.MsoAutoShapeType.msoShape5pointStar, CSng(ShapeAnswers.Left - (iStarHeight * 0.8)), iStarTop, iStarHeight, iStarHeight)
                iSlideObjectCount += 1
                shapeCorrectAnswer.Name = "CAI" & iSlideObjectCount
                shapeCorrectAnswer.Tags.Add("IsCAI", "True")
                shapeCorrectAnswer.Tags.Add("Type", TpCorrectAnswerIndicatorType.STAR)
                ' The star has no outline. Its look comes from the yellow-to-amber gradient from
                ' the center, which is applied here whatever the PowerPoint version.
                shapeCorrectAnswer.Line.Visible = MsoTriState.msoFalse
                shapeCorrectAnswer.Fill.ForeColor.RGB = RGB(255, 255, 0)
                shapeCorrectAnswer.Fill.BackColor.RGB = RGB(255, 204, 0)
                shapeCorrectAnswer.Fill.TwoColorGradient(MsoGradientStyle.msoGradientFromCenter, 1)

                FinishAddObject(slide, shapeCorrectAnswer, iSlideObjectCount)

            End If

        Next iAnswerIndex

    End Sub

    Public Overrides Sub FormatObject(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal iTPSlideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(oSlide, iTPSlideType)
    End Sub

End Class
