''' <summary>
''' Places a green gradient right-arrow to the left of each correct answer on a polling slide.
''' AddObject clears old indicators through the base class and reads the chart layout from the
''' TPChart shape's Type tag. It then walks the answers, where answer i is paragraph i+1 of the
''' TPAnswers text. Each arrow is named CAI1, CAI2 and so on, tagged, and passed to FinishAddObject.
''' </summary>
Public Class TPArrow
    Inherits TPCorrectAnswerIndicator

    Public Overrides ReadOnly Property CorrectAnswerIndicatorType() As TpCorrectAnswerIndicatorType
        Get
            Return TpCorrectAnswerIndicatorType.ARROW
        End Get
    End Property

    Public Overrides Sub AddObject(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide)


        Dim oShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim iIndex As Integer
        Dim iTop As Integer
        Dim oChartShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim chartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE
        Dim shpCAI As Microsoft.Office.Interop.PowerPoint.Shape
        Dim objText As Microsoft.Office.Interop.PowerPoint.TextRange
        Dim oMC As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
        Dim iCAIIndex As Integer = 0
        Dim iWidth As Integer = -1

        ' This runs first because the base call deletes the existing CAI shapes, so the new names
        ' restart at CAI1.
        MyBase.AddObject(question, slide)
        oChartShape = Common.GetShape(slide.PowerPointSlide, "TPChart")
        If (oChartShape Is Nothing) = False Then chartType = CLng(oChartShape.Tags("Type"))

        oShape = Common.GetShape(slide.PowerPointSlide, "TPAnswers")
        If (oShape Is Nothing) = False Then
            objText = oShape.TextFrame.TextRange
            oMC = question
            For iIndex = 0 To oMC.AnswerCount - 1
                If oMC.Answers(iIndex).IsCorrect = True Then
                    ' The size is worked out once, from the first correct answer, and reused for
                    ' every arrow. For example, a paragraph 30 points tall gives 18. Under an
                    ' OFFSET chart it gives 9, because that case halves the value and always
                    ' measures paragraph 1.
                    If iWidth = -1 Then
                        If chartType = ITPChart.TpChartType.OFFSET Then
                            iWidth = CInt((objText.Paragraphs(1, -1).BoundHeight * 0.6) / 2)
                        Else
                            iWidth = CInt(objText.Paragraphs(iIndex + 1, -1).BoundHeight * 0.6)
                        End If
                    End If
                    ' The first answer's arrow sits a third of a width below its paragraph top,
                    ' and later ones sit two thirds below. With top 100 and width 18, that is 106
                    ' or 112.
                    If iIndex = 0 Then
                        iTop = CInt(objText.Paragraphs(iIndex + 1, -1).BoundTop + (iWidth / 3))
                    Else
                        iTop = CInt(objText.Paragraphs(iIndex + 1, -1).BoundTop + (iWidth / 1.5))
                    End If
                    ' The left edge sits 0.8 of a width left of the answer box, so an 18-point
                    ' arrow overlaps the box by 3.6 points.
                    shpCAI = slide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRightArrow, oShape.Left - (iWidth * 0.8), iTop, iWidth, iWidth)
                    iCAIIndex += 1
                    shpCAI.Name = "CAI" & iCAIIndex
                    shpCAI.Tags.Add("IsCAI", "True")
                    shpCAI.Tags.Add("Type", TpCorrectAnswerIndicatorType.ARROW)
                    shpCAI.Line.Visible = 0
                    shpCAI.Fill.ForeColor.RGB = RGB(0, 128, 0)
                    shpCAI.Fill.BackColor.RGB = RGB(0, 255, 0)
                    shpCAI.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientVertical, 2)
                    shpCAI.Adjustments.Item(1) = 0.4919
                    shpCAI.Adjustments.Item(2) = 0.2801
                    MyBase.FinishAddObject(slide, shpCAI, iCAIIndex)
                End If
            Next iIndex
        End If

    End Sub


    Public Overrides Sub FormatObject(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(slide, slideType)
    End Sub

End Class
