' Places a smiley-face shape to the left of each correct answer in the "TPAnswers" text shape of a
' multiple-choice question. The size is computed once from the first correct answer's line height
' and shrunk when the "TPChart" Type tag says OFFSET. Each face is named CAI1, CAI2, ... in order,
' tagged as an indicator, and handed to FinishAddObject with its number.
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Public Class TPSmiley
    Inherits TPCorrectAnswerIndicator

    Public Overrides ReadOnly Property CorrectAnswerIndicatorType As TpCorrectAnswerIndicatorType
        Get
            Return TpCorrectAnswerIndicatorType.SMILEY
        End Get
    End Property

    Public Overrides Sub AddObject(ByVal oQuestion As TTQuestion, ByRef oSlide As TPPollingSlide)

        MyBase.AddObject(oQuestion, oSlide)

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
        ShapeChart = GetShape(oSlide.PowerPointSlide, "TPChart")
        If ShapeChart IsNot Nothing Then
            ' The chart type stays NONE when the slide has no chart shape, which selects the
            ' full-size branch below.
            ChartType = ShapeChart.Tags.Item("Type")
        End If

        'access answers shape
        ShapeAnswers = GetShape(oSlide.PowerPointSlide, "TPAnswers")
        ' No answers shape means there are no paragraphs to align to, so nothing is added.
        If ShapeAnswers Is Nothing Then Exit Sub
        myParagraphs = ShapeAnswers.TextFrame.TextRange


        'Determine which answers are correct -- add smiley
        shapeMultipleChoiceQuestion = oQuestion
        For iAnswerIndex = 0 To shapeMultipleChoiceQuestion.AnswerCount - 1
            If shapeMultipleChoiceQuestion.Answers(iAnswerIndex).IsCorrect Then

                ' The value -1 means the size is not yet computed. It is set from the first
                ' correct answer only and reused for the rest.
                If iStarHeight = -1 Then 'each smiley is the same height and width. Just use on for all answers
                    'determine the line height
                    If ChartType = ITPChart.TpChartType.OFFSET Then
                        ' The size is 60% of the line height, halved for OFFSET charts. A 40-point
                        ' line gives 24, or 12 with OFFSET.
                        iStarHeight = CInt((myParagraphs.Paragraphs(iAnswerIndex + 1).BoundHeight * 0.6 / 2))
                    Else
                        iStarHeight = CInt(myParagraphs.Paragraphs(iAnswerIndex + 1).BoundHeight * 0.6)
                    End If
                End If

                'determine the location of the smiley
                If iAnswerIndex = 0 Then
                    iStarTop = CInt((myParagraphs.Paragraphs(iAnswerIndex + 1).BoundTop + (iStarHeight / 3)))
                Else
                    iStarTop = CInt((myParagraphs.Paragraphs(iAnswerIndex + 1).BoundTop + (iStarHeight / 1.5)))
                End If

                'add the smiley
                shapeCorrectAnswer = oSlide.PowerPointSlide.Shapes.AddShape _
                (Microsoft.Office.Core.MsoAutoShapeType.msoShapeSmileyFace, CSng(ShapeAnswers.Left - (iStarHeight * 0.8)), iStarTop, iStarHeight, iStarHeight)
                iSlideObjectCount += 1
                shapeCorrectAnswer.Name = "CAI" & iSlideObjectCount
                shapeCorrectAnswer.Tags.Add("IsCAI", "True")
                shapeCorrectAnswer.Tags.Add("Type", TpCorrectAnswerIndicatorType.SMILEY)
                shapeCorrectAnswer.Shadow.Type = Microsoft.Office.Core.MsoShadowType.msoShadow14
                shapeCorrectAnswer.Fill.Solid()
                shapeCorrectAnswer.Fill.Transparency = 0
                shapeCorrectAnswer.Fill.ForeColor.RGB = RGB(255, 255, 0)
                shapeCorrectAnswer.Fill.BackColor.RGB = RGB(255, 153, 0)
                ' The two-color gradient is applied only below POWERPOINT2007; otherwise the solid
                ' yellow fill remains.
                If ControlModule.PowerPointVersion < POWERPOINT2007 Then
                    shapeCorrectAnswer.Fill.TwoColorGradient(MsoGradientStyle.msoGradientFromCenter, 1)
                End If

                FinishAddObject(oSlide, shapeCorrectAnswer, iSlideObjectCount)

            End If

        Next iAnswerIndex

    End Sub

    Public Overrides Sub FormatObject(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal iTPSlideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(oSlide, iTPSlideType)
    End Sub
End Class
