' Builds the horizontal image chart on a results slide and lays out the answers text box beside
' it. AddChart removes any old shape named TPChart, works out a rectangle from the TPAnswers box
' or the slide size, adds a borderless rectangle named TPChart, and then calls AdjustAnswers to
' resize the answer text and shrink its fonts so it fits. The chart is sent behind the answers and
' handed to PopulateChart. The shared OnFormatToAnswers lets chart code fit a shape to the answer
' paragraphs and returns the shape's bounds as they were before the change.
Imports Microsoft.Office
Imports Microsoft.Office.Interop

Public Class HorizontalCustomImageChart
    Inherits VariableCustomImageChart

    ''' <summary>
    ''' True only while AddChart is building and placing the TPChart rectangle, and cleared again
    ''' before PopulateChart runs.
    ''' </summary>
    Private _addingChart As Boolean = False

    Sub New(ByVal slide As ITPResultSlide)
        MyBase.New(slide, ITPChart.TpChartType.HORIZONTAL)
    End Sub

    Public Overrides Sub AddChart(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType, ByVal isNewSlide As Boolean)
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim oShape As PowerPoint.Shape
        Dim oAnswersShape As PowerPoint.Shape

        ' Any chart shape left from an earlier call is deleted first, so the slide never ends up
        ' with two shapes named TPChart.
        oShape = GetShape(slide, "TPChart")
        If oShape IsNot Nothing Then
            oShape.Delete()
        End If

        oShape = Nothing

        _addingChart = True

        oAnswersShape = GetShape(slide, "TPAnswers")
        ' With no answers box, the chart uses the right half of the slide; for a 720 x 540 slide
        ' that is left 355, width 360 and height 405.
        If oAnswersShape Is Nothing Then
            iLeft = CInt((PPApp.ActivePresentation.PageSetup.SlideWidth / 2) - 5)
            iWidth = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth / 2)
            iHeight = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight * 0.75)
        Else
            iLeft = CInt(oAnswersShape.Left)
            iWidth = CInt(oAnswersShape.Width)
            iHeight = CInt(oAnswersShape.Height)
        End If

        ' On a new slide, short-answer and numeric slides align with the TPResults shape and all
        ' other types with TPAnswers. A missing shape makes the indexer throw, which falls back to
        ' 126 or 0; existing slides always use 126.
        If isNewSlide Then
            Select Case slideType
                Case (ITPSlide.TPSlideType.ShortAnswerSlide), (ITPSlide.TPSlideType.NumericSlide)
                    Try
                        iTop = CInt(slide.Shapes("TPResults").Top)
                    Catch ex As Exception
                        iTop = 126
                    End Try
                Case Else
                    Try
                        iTop = CInt(slide.Shapes("TPAnswers").Top)
                    Catch ex As Exception
                        iTop = 0
                    End Try
            End Select

            AdjustAnswerShapeWidth(slide)
        Else
            iTop = 126
        End If
        If oShape Is Nothing Then
            ' The rectangle has no outline and is named TPChart so later GetShape calls can find
            ' it again.
            oShape = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, Left:=iLeft, Top:=iTop, Width:=iWidth, Height:=iHeight)
            oShape.Line.Visible = Core.MsoTriState.msoFalse
            oShape.Name = "TPChart"
        Else
            oShape.Left = iLeft
            oShape.Top = iTop
            oShape.Width = iWidth
            oShape.Height = iHeight
        End If
        ' The chart type is stored on the shape as its numeric value in text form.
        oShape.Tags.Add("Type", CStr(CLng(ChartType)))
        ' Runs after the chart shape exists, so the answers box is moved and its fonts are shrunk
        ' around the new chart.
        AdjustAnswers(slide)

        oShape = GetShape(slide, "TPChart")
        ' Sending the chart to the back keeps the answer text drawn on top of it.
        oShape.ZOrder(Core.MsoZOrderCmd.msoSendToBack)

        _addingChart = False

        oShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

        'Place a chart on the slide
        PopulateChart(question, oShape, slide)
    End Sub

    'code added to let chart code set the answers shapes left and top and width.
    Friend Shared Function OnFormatToAnswers(ByVal slide As PowerPoint.Slide, ByVal chartGenerator As TTChartEngine.TTChartGenerator, ByVal currentShape As PowerPoint.Shape, Optional ByVal AddingChart As Boolean = False) As Rectangle
        Dim shapeRect As Rectangle
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, Nothing, Nothing)

        ' The returned rectangle holds the bounds from before any change, so callers get the old
        ' position even when the shape is moved below.
        shapeRect = New Rectangle(currentShape.Left, currentShape.Top, currentShape.Width, currentShape.Height)

        ' Formatting runs when a chart is being added or when the slide's AutoFormatChart tag is
        ' anything other than FALSE (the comparison ignores case).
        If AddingChart OrElse slide.Tags("AutoFormatChart").ToUpper <> "FALSE" Then
            Dim oAnswers As PowerPoint.Shape = GetShape(slide, "TPAnswers")
            Try
                SetCulture(Nothing)
                If currentShape IsNot Nothing AndAlso oAnswers IsNot Nothing Then

                    Dim iParaCount As Integer = oAnswers.TextFrame.TextRange.Paragraphs.Count
                    Dim iLargestFont As Integer = CInt(oAnswers.TextFrame.TextRange.Paragraphs(iParaCount).Font.Size)

                    Dim dLineSpacing As Double
                    Dim dLastHeight As Double = oAnswers.TextFrame.TextRange.Paragraphs(iParaCount).BoundHeight
                    Dim dFirstHeight As Double = oAnswers.TextFrame.TextRange.Paragraphs(1).BoundHeight
                    Dim dHeightDifference As Double = Math.Abs(dLastHeight - dFirstHeight)

                    ' Line height is the taller of the first and last answer paragraphs. With 4
                    ' paragraphs and heights 24 and 30, the shape height is 30*4 + 2*(30*0.75) =
                    ' 165.
                    dLineSpacing = IIf(dFirstHeight > dLastHeight, dFirstHeight, dLastHeight)
                    Dim iHeight As Double = (dLineSpacing * iParaCount) + (2 * (dLineSpacing * 0.75))

                    currentShape.Height = iHeight

                    ' The top sits 0.8 of a line above the first paragraph. The left edge is moved
                    ' out by twice the last paragraph's font size, and the width runs to 90% of
                    ' the master width.
                    currentShape.Top = oAnswers.TextFrame.TextRange.Paragraphs(1).BoundTop - (dLineSpacing * 0.8)
                    currentShape.Left = oAnswers.Left - (iLargestFont * 2.0)
                    currentShape.Width = slide.Master.Width * 0.9 - currentShape.Left
                End If

            Catch ex As Exception
                Throw ex
            Finally
                ' The culture set above is restored even when an exception is rethrown.
                RestoreCulture()
            End Try

        End If
        Return shapeRect
    End Function

    ''' <summary>
    ''' Resizes the answers box to 80% of the master width starting at 15%, and to 70% of the height
    ''' starting at 25%. It then shrinks all answer fonts in steps of 2 until the text fits.
    ''' </summary>
    Private Sub AdjustAnswers(ByVal slide As PowerPoint.Slide)
        Dim oAnswers As PowerPoint.Shape


        oAnswers = GetShape(slide, "TPAnswers")
        If oAnswers IsNot Nothing Then
            Try
                ' Autosize is turned off so the size set here stays and the paragraph heights
                ' measured below reflect it.
                oAnswers.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
                oAnswers.Width = 0.8 * slide.Master.Width
                oAnswers.Left = 0.15 * slide.Master.Width
                oAnswers.Height = 0.7 * slide.Master.Height
                oAnswers.Top = 0.25 * slide.Master.Height

                Dim iHeight As Double = oAnswers.Height

                Dim iLargestFont As Single = 0
                Dim iLargestParagraphIndex As Integer = -1

                Dim iParaCount As Integer = oAnswers.TextFrame.TextRange.Paragraphs.Count
                oAnswers.TextFrame.TextRange.ParagraphFormat.LineRuleAfter = Microsoft.Office.Core.MsoTriState.msoTrue
                oAnswers.TextFrame.TextRange.ParagraphFormat.LineRuleBefore = Microsoft.Office.Core.MsoTriState.msoTrue
                oAnswers.TextFrame.TextRange.ParagraphFormat.SpaceBefore = 0.2
                oAnswers.TextFrame.TextRange.ParagraphFormat.LineRuleWithin = Microsoft.Office.Core.MsoTriState.msoTrue
                oAnswers.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1

                ' Finds the paragraph with the largest font; its bound height is taken as the
                ' starting line height.
                For i As Integer = 1 To iParaCount
                    If oAnswers.TextFrame.TextRange.Paragraphs(i).Font.Size > iLargestFont Then
                        iLargestFont = oAnswers.TextFrame.TextRange.Paragraphs(i).Font.Size
                        iLargestParagraphIndex = i
                    End If

                Next


                Dim dLineSpacing As Single = 0


                If iLargestParagraphIndex <> -1 Then
                    dLineSpacing = oAnswers.TextFrame.TextRange.Paragraphs(iLargestParagraphIndex).BoundHeight
                Else
                    dLineSpacing = oAnswers.TextFrame.TextRange.Paragraphs(iParaCount).BoundHeight
                End If

                ' One extra line is counted on top of the paragraphs. For example, 5 paragraphs at
                ' 70 give 420.
                Dim iTotalHeight As Double = dLineSpacing * (iParaCount + 1)

                ' The limit is 95% of the box height: with a 540-high master the box is 378 and
                ' the limit 359.1, so 420 forces shrinking. Each pass sets every paragraph to one
                ' size, and shrinking stops once the size is 14 or less (15 goes to 13).
                Do While iTotalHeight > 0.95 * iHeight AndAlso iLargestFont > 14
                    iLargestFont -= 2
                    oAnswers.TextFrame.TextRange.Paragraphs.Font.Size = iLargestFont

                    dLineSpacing = oAnswers.TextFrame.TextRange.Paragraphs(1).BoundHeight
                    For i As Integer = 2 To iParaCount
                        If oAnswers.TextFrame.TextRange.Paragraphs(i).BoundHeight > dLineSpacing Then
                            dLineSpacing = oAnswers.TextFrame.TextRange.Paragraphs(i).BoundHeight
                        End If

                    Next
                    iTotalHeight = dLineSpacing * (iParaCount + 1)
                Loop
            Catch ex As Exception
                ' Layout errors are logged and swallowed so the chart is still added; the COM
                ' reference is released in every case.
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception: " & ex.Message, ex.StackTrace)
                'Do nothing with this- we just want to trap the error
            Finally
                ReleaseCOMObjects(oAnswers)
            End Try
        End If
    End Sub

End Class
