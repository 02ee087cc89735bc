''' <summary>
''' Draws a green check-mark outline to the left of each correct answer on a polling slide.
''' AddObject clears old indicators through the base class and reads the chart layout from the
''' TPChart shape's Type tag. For every correct answer in TPAnswers it builds a freeform polygon,
''' flips it, sizes it to a square and places it beside the answer's paragraph. Each mark is named
''' CAI1, CAI2 and so on, tagged, raised to the front and passed to FinishAddObject.
''' </summary>
Public Class TPCheckmark
    Inherits TPCorrectAnswerIndicator

    Public Overrides ReadOnly Property CorrectAnswerIndicatorType() As TpCorrectAnswerIndicatorType
        Get
            Return TpCorrectAnswerIndicatorType.CHECKMARK
        End Get
    End Property

    Public Overrides Sub AddObject(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide)
        Dim oShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim iIndex As Integer
        Dim iTop As Integer
        Dim chartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE
        Dim shpCAI As Microsoft.Office.Interop.PowerPoint.Shape
        Dim objText As Microsoft.Office.Interop.PowerPoint.TextRange
        Dim oMC As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
        Dim iCAIIndex As Integer = 0
        Dim iWidth As Integer = -1

        MyBase.AddObject(question, slide)

        If (Common.GetShape(slide.PowerPointSlide, "TPChart") Is Nothing) = False Then chartType = slide.PowerPointSlide.Shapes("TPChart").Tags("Type")


        oShape = Common.GetShape(slide.PowerPointSlide, "TPAnswers")
        If (oShape Is Nothing) = False Then
            objText = oShape.TextFrame.TextRange
            oMC = question
            For iIndex = 0 To oMC.AnswerCount - 1
                If oMC.Answers(iIndex).IsCorrect = True Then
                    ' The size is set once, from the first correct answer. Under an OFFSET chart
                    ' it is half of 60% of paragraph 1's height. For a wrapped answer it is the
                    ' first line's height. Otherwise it is 80% of the paragraph height, so a
                    ' single-line paragraph 30 points tall gives 24.
                    If iWidth = -1 Then
                        If chartType = ITPChart.TpChartType.OFFSET Then
                            iWidth = CInt((objText.Paragraphs(1, -1).BoundHeight * 0.6) / 2)
                        Else
                            If (objText.Paragraphs(iIndex + 1, -1).Lines(-1, -1).Count) > 1 Then
                                iWidth = CInt(objText.Paragraphs(iIndex + 1, -1).Lines(1, -1).BoundHeight)
                            Else
                                iWidth = CInt(objText.Paragraphs(iIndex + 1, -1).BoundHeight * 0.8)
                            End If
                        End If
                    End If

                    ' Six straight segments at fixed negative coordinates form a closed outline
                    ' that ends at its start point. The outline is drawn off the slide and only
                    ' resized and moved afterwards.
                    Dim freeForm As Microsoft.Office.Interop.PowerPoint.FreeformBuilder = slide.PowerPointSlide.Shapes.BuildFreeform(Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -48, -426)
                    freeForm.AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentLine, Microsoft.Office.Core.MsoEditingType.msoEditingAuto, -30, -468, 0, 0, 0, 0)
                    freeForm.AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentLine, Microsoft.Office.Core.MsoEditingType.msoEditingAuto, -78, -510, 0, 0, 0, 0)
                    freeForm.AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentLine, Microsoft.Office.Core.MsoEditingType.msoEditingAuto, -150, -396, 0, 0, 0, 0)
                    freeForm.AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentLine, Microsoft.Office.Core.MsoEditingType.msoEditingAuto, -150, -372, 0, 0, 0, 0)
                    freeForm.AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentLine, Microsoft.Office.Core.MsoEditingType.msoEditingAuto, -72, -468, 0, 0, 0, 0)
                    freeForm.AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentLine, Microsoft.Office.Core.MsoEditingType.msoEditingAuto, -48, -426, 0, 0, 0, 0)
                    shpCAI = freeForm.ConvertToShape()
                    iCAIIndex += 1
                    shpCAI.Name = "CAI" & iCAIIndex
                    shpCAI.Tags.Add("IsCAI", "True")
                    shpCAI.Tags.Add("Type", TpCorrectAnswerIndicatorType.CHECKMARK)
                    ' This rotates the drawn outline by 180 degrees; the square size and the
                    ' position set next apply to the rotated shape.
                    shpCAI.Rotation = 180
                    shpCAI.Height = iWidth
                    shpCAI.Width = iWidth
                    shpCAI.Fill.ForeColor.RGB = RGB(0, 200, 0)
                    shpCAI.Line.Visible = 0
                    ' With width 24, the mark's left edge lands 19.2 points left of the answer
                    ' box, so 4.8 points of the mark overlap the box.
                    shpCAI.Left = CSng(oShape.Left - (iWidth * 0.8))

                    ' This sets the vertical offset from the paragraph top. The first answer gets
                    ' no offset, or a third of the width under OFFSET. Later answers get a third
                    ' of the width, or a half under OFFSET, so with width 24 a later answer sits 8
                    ' points lower.
                    If iIndex = 0 Then
                        If chartType = ITPChart.TpChartType.OFFSET Then
                            shpCAI.Top = CSng(objText.Paragraphs(iIndex + 1, -1).BoundTop + (iWidth / 3))
                        Else
                            shpCAI.Top = objText.Paragraphs(iIndex + 1, -1).BoundTop
                        End If
                    Else
                        If chartType = ITPChart.TpChartType.OFFSET Then
                            shpCAI.Top = CSng(objText.Paragraphs(iIndex + 1, -1).BoundTop + (iWidth / 2))
                        Else
                            shpCAI.Top = CSng(objText.Paragraphs(iIndex + 1, -1).BoundTop + (iWidth / 3))
                        End If
                    End If
                    shpCAI.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                    MyBase.FinishAddObject(slide, shpCAI, iCAIIndex)
                End If
            Next iIndex
        End If
    End Sub

    Public Overrides Sub FormatObject(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(slide, slideType)
    End Sub

End Class
