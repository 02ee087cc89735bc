' Marks the correct answers of a multiple-choice question with unfilled rounded rectangles drawn
' over the matching paragraphs of the "TPAnswers" text shape. Each rectangle is named CAI1, CAI2,
' ... in order of the correct answers, tagged as an indicator of this style, and passed to
' FinishAddObject with that running number.
Imports System.Drawing
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Public Class TPRectangle
    Inherits TPCorrectAnswerIndicator

    Public Overrides ReadOnly Property CorrectAnswerIndicatorType As TpCorrectAnswerIndicatorType
        Get
            Return TpCorrectAnswerIndicatorType.RECTANGLE

        End Get
    End Property

    Public Overrides Sub AddObject(ByVal oQuestion As TTQuestion, ByRef oSlide As TPPollingSlide)

        MyBase.AddObject(oQuestion, oSlide)

        Dim iSlideObjectCount As Integer = 0

        Dim myParagraphs As TextRange
        Dim ShapeAnswers As PowerPoint.Shape
        Dim shapeCorrectAnswer As PowerPoint.Shape
        Dim iAnswerIndex As Integer
        Dim dScaleDownFactor As Double = 1

        'access answer shape
        ShapeAnswers = GetShape(oSlide.PowerPointSlide, "TPAnswers")
        ' Without an answers shape there is nothing to outline, so no indicators are added.
        If ShapeAnswers Is Nothing Then Exit Sub
        myParagraphs = ShapeAnswers.TextFrame.TextRange

        'Determine which answers are correct -- add rectangle
        Dim moQuestion As MultiChoiceQuestion = oQuestion
        For iAnswerIndex = 0 To moQuestion.AnswerCount - 1
            If moQuestion.Answers(iAnswerIndex).IsCorrect Then
                'add an identical rectangle so that the correct answer is indicated
                ' for this multiple choice question
                shapeCorrectAnswer = oSlide.PowerPointSlide.Shapes.AddShape _
                (MsoAutoShapeType.msoShapeRoundedRectangle, CSng(myParagraphs.Paragraphs(iAnswerIndex + 1).BoundLeft - 2), _
                CSng(myParagraphs.Paragraphs(iAnswerIndex + 1).BoundTop), _
                CSng(myParagraphs.Paragraphs(iAnswerIndex + 1).BoundWidth + 2), _
                CSng(((myParagraphs.Paragraphs(iAnswerIndex + 1).BoundHeight) / dScaleDownFactor)))
                ' The counter grows only for correct answers, so the names stay consecutive even
                ' when incorrect answers fall between them.
                iSlideObjectCount += 1
                shapeCorrectAnswer.Name = "CAI" & iSlideObjectCount
                shapeCorrectAnswer.Tags.Add("IsCAI", "True")
                shapeCorrectAnswer.Tags.Add("Type", TpCorrectAnswerIndicatorType.RECTANGLE)
                shapeCorrectAnswer.Fill.Visible = MsoTriState.msoFalse
                shapeCorrectAnswer.Line.ForeColor.SchemeColor = PpColorSchemeIndex.ppAccent3
                shapeCorrectAnswer.Line.Weight = 2

                FinishAddObject(oSlide, shapeCorrectAnswer, iSlideObjectCount)
            End If
        Next iAnswerIndex

    End Sub

    Public Overrides Sub FormatObject(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal iTPSlideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(oSlide, iTPSlideType)
    End Sub
End Class
