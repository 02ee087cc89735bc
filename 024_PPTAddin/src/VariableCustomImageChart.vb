' Renders poll results as a PNG picture that fills a plain PowerPoint rectangle. AddChart creates
' the rectangle, tags it and places it. PopulateChart then picks the results and value format and
' passes them to ShowResults. ShowResults configures a TTChartGenerator (label style, colors,
' value format, font), renders an image at twice the shape's size and loads it as the shape's fill
' through a temporary file. Per-chart settings travel between calls in shape tags such as Type,
' NumberFormat, LabelFormat, ColorType and DefinedColors; when a tag is missing, global settings
' supply the value. Shared helpers also build a comparison chart from tab-separated text and
' collect colors from a native chart.
Imports Microsoft.Office.Interop.PowerPoint
Imports TTChartEngine
Imports System.IO
Imports System.Drawing.Imaging

''' <summary>
''' A chart based on a CustomImageChart but with variable font 
''' </summary>
''' <remarks>Subclasses will have a font with a height based on the size of the shape.</remarks>
Public Class VariableCustomImageChart
    Inherits TPChart

    ''' <summary>
    ''' Result slide given at construction. AddChart uses its DefaultPosition and PowerPointSlide,
    ''' ShowResults uses its Bullets, and SetChartColors reads its slide colors and question.
    ''' </summary>
    Private _tpslide As ITPResultSlide
    ''' <summary>
    ''' Fixed at construction. ChartType returns it, AddChart stores it in the shape's "Type" tag,
    ''' and ShowResults maps it to a chart-engine type.
    ''' </summary>
    Protected _chartType As ITPChart.TpChartType
    Protected Shared cpChartColors As New CYVIRO.TTColorPicker

    Public Overrides ReadOnly Property ChartType As ITPChart.TpChartType
        Get
            Return _chartType
        End Get
    End Property

    ''' <summary>
    ''' Make a new VariableCustomImageChart and set its properties
    ''' </summary>
    Public Sub New(ByVal oSlide As ITPResultSlide, ByVal chartType As ITPChart.TpChartType)
        _tpslide = oSlide
        _chartType = chartType
    End Sub

    ''' <summary>
    ''' Adjust the Answer Shape Width to half the slide width.
    ''' </summary>
    ''' <param name="oSlide"> Slide - The current slide </param>
    Protected Sub AdjustAnswerShapeWidth(ByVal oSlide As Slide)
        Dim oAnswerShape As Shape

        oAnswerShape = GetShape(oSlide, "TPAnswers")
        If Not oAnswerShape Is Nothing Then
            ' Makes the answer text end at the middle of the slide, leaving the right half for the
            ' chart. For example, a 720-wide slide with the shape's Left at 36 gives a width of
            ' 324.
            oAnswerShape.Width = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - oAnswerShape.Left
        End If
    End Sub

    ''' <summary>
    ''' Move the chart shape up so that it fits on the slide
    ''' </summary>
    ''' <param name="chartShape">Shape - The shape that contains the chart</param>
    Protected Sub FitChartOnSlide(ByRef chartShape As Shape)
        Dim pixelsOffScreen As Double = 0

        ' Distance by which the bottom edge passes the slide's bottom. For example, top 400,
        ' height 200 and slide height 540 give 60, so the top moves to 340. The shape is only
        ' moved, never resized, so a shape taller than the slide ends up with a negative top.
        pixelsOffScreen = chartShape.Top + chartShape.Height - PPApp.ActivePresentation.PageSetup.SlideHeight
        If pixelsOffScreen > 0 Then
            chartShape.Top = chartShape.Top - pixelsOffScreen
        End If
    End Sub

    ''' <summary>
    ''' Builds the chart shape on the slide and draws it. The base class runs first, then the
    ''' rectangle is created and tagged, and finally PopulateChart renders the image before
    ''' animation is added.
    ''' </summary>
    Public Overrides Sub AddChart(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As PPTAddin.ITPSlide.TPSlideType, ByVal isNewSlide As Boolean)
        Dim iTop As Integer
        Dim iLeft As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim chartShape As Shape = Nothing

        MyBase.AddChart(question, slide, slideType, isNewSlide)

        ' Assigning to Integer rounds the results. A 720 x 540 slide gives left 355, width 360 and
        ' height 405.
        iLeft = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - 5
        iWidth = PPApp.ActivePresentation.PageSetup.SlideWidth / 2
        iHeight = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.75

        If isNewSlide Then
            Select Case slideType
                'We look for the TpResults object when working with a short answer or numeric question
                Case ITPSlide.TPSlideType.ShortAnswerSlide, ITPSlide.TPSlideType.NumericSlide
                    ' Shapes(name) throws when no shape has that name, so each lookup is wrapped
                    ' and falls back to a fixed top: 126 for short-answer and numeric slides, and
                    ' 0 otherwise.
                    Try
                        iTop = slide.Shapes("TPResults").Top
                    Catch ex As Exception
                        iTop = 126 'Arbitrary number - since we don't have a TpResults shape, set the top of the chart to the default
                    End Try
                Case Else
                    Try
                        iTop = slide.Shapes("TPAnswers").Top
                    Catch ex As Exception
                        iTop = 0
                    End Try
            End Select

            ' Narrowing the answers runs only for new slides, so an existing slide keeps its
            ' layout.
            AdjustAnswerShapeWidth(slide)
        Else
            iTop = 126
        End If

        ' chartShape is still Nothing at this point, so the rectangle is created at the slide's
        ' DefaultPosition with its outline hidden and the name "TPChart".
        If chartShape Is Nothing Then
            With _tpslide.DefaultPosition
                chartShape = _tpslide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, .Left, .Top, .Width, .Height)
            End With
            chartShape.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            chartShape.Name = "TPChart"
        Else
            'Position Chart Shape.  Make it 50% of Page Width 
            chartShape.Left = iLeft
            chartShape.Top = iTop
            chartShape.Width = iWidth
            chartShape.Height = iHeight
        End If

        ' ConvertToImageChart reads this tag back with CInt to rebuild the chart with the same
        ' type.
        chartShape.Tags.Add("Type", ChartType)
        ' Fitting happens after sizing, so the final height is used when pulling the shape back
        ' onto the slide.
        FitChartOnSlide(chartShape)
        ' Sending the picture to the back lets other shapes on the slide, such as answer text,
        ' draw over it.
        chartShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)

        'Make Chart Shape Visible
        chartShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

        ' Rendering comes before AddAnimation, so the animation is attached to a shape that
        ' already has its picture fill.
        PopulateChart(question, chartShape, slide)

        AddAnimation(chartShape)
    End Sub

    ''' <summary>
    ''' Draws results into the shape's fill. The generator's font and colors come from the shape and
    ''' its tags, and the image is rendered at double the shape's size.
    ''' </summary>
    Public Overrides Sub ShowResults(ByVal results As Lorvonia.TTSessionLibrary.TTResults, ByRef currentShape As Microsoft.Office.Interop.PowerPoint.Shape, ByVal NumberFormat As TTTPSettings.DataValueFormat, ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim chartGenerator As New TTChartEngine.TTChartGenerator
        Dim chartEngineType As TTChartEngine.TTChartGenerator.TTChartEngineType
        Dim imgChart As Image
        Dim strTempFile As String
        Dim label_format As String

        ' Left unchanged by every later step, so charts from this class never use a scale.
        chartGenerator.UsingScale = False

        'Copy the font of the currentShape onto the chart
        Try
            ' A non-empty LabelFormat tag on the shape overrides the global label format.
            If currentShape.Tags("LabelFormat") <> "" Then
                label_format = currentShape.Tags("LabelFormat")
            Else
                label_format = g_oSettings.TPChartLabelFormat
            End If

            ' Bullets are used only when the label format parses to 1. A non-numeric value throws
            ' here, and the empty Catch then skips the color, value-format and font setup, leaving
            ' the generator's defaults.
            chartGenerator.UseBullets = ((CDbl(label_format)) = 1)
            SetChartColors(chartGenerator, currentShape, _tpslide, results)
            chartGenerator.ValueFormat = ConvertChartValueFormat(NumberFormat)
            With currentShape.TextFrame2.TextRange.Font
                ' Font size is the shape's text size times 1.5 (for example 18 pt becomes 27 pt),
                ' in regular style whatever the shape's own style.
                chartGenerator.baseFont = New Drawing.Font(.Name, .Size * 1.5F, Drawing.FontStyle.Regular)
            End With
        Catch ex As Exception
        End Try

        'Convert the ChartType to a ChartEngineType
        chartEngineType = GetChartEngineType(ChartType)

        'If the current show slide does not match the slide we are working on, then format the chart to the answers shape
        If g_oCurrentShowTPSlide Is Nothing OrElse g_oCurrentShowTPSlide.PowerPointSlide IsNot oSlide Then
            ' Only horizontal and offset types have an answers-alignment step, supplied by the
            ' shared methods of their own classes. Other types render without it.
            If chartEngineType = TTChartGenerator.TTChartEngineType.TTHorizontalImage Then
                HorizontalCustomImageChart.OnFormatToAnswers(oSlide, chartGenerator, currentShape, False)
            ElseIf chartEngineType = TTChartGenerator.TTChartEngineType.TTOffSetImage Then
                OffsetCustomImageChart.OnFormatToAnswers(oSlide, chartGenerator, currentShape, False)
            End If
        End If

        'Set the proper size images for the chart
        imgChart = chartGenerator.GenerateImage(ConvertResults(results, _tpslide.Bullets), New Size(CInt(currentShape.Width) * 2, CInt(currentShape.Height) * 2), chartEngineType)

        'Save the image of the chart to a temp file
        strTempFile = Path.GetTempPath & Guid.NewGuid.ToString & ".png"
        ' Failures while saving or applying the fill are swallowed, so the shape keeps its
        ' previous fill. The Finally block still disposes the image.
        Try
            imgChart.Save(strTempFile, ImageFormat.Png)
            currentShape.Fill.UserPicture(strTempFile)
            File.Delete(strTempFile)
        Catch ex As Exception
        Finally
            If imgChart IsNot Nothing Then imgChart.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the chart engine type
    ''' </summary>
    ''' <param name="chartType">the chart type from ITPChart</param>
    ''' <returns>the chart type from TTChartGenerator</returns>
    Private Function GetChartEngineType(ByVal chartType As ITPChart.TpChartType) As TTChartGenerator.TTChartEngineType
        ' Maps this add-in's chart type to the engine's. DISTRIBUTEDPIE maps to the stacked image,
        ' and any type not listed falls back to TTBasic.
        Select Case chartType
            Case ITPChart.TpChartType.HORIZONTAL
                Return TTChartGenerator.TTChartEngineType.TTHorizontalImage
            Case ITPChart.TpChartType.OFFSET
                Return TTChartGenerator.TTChartEngineType.TTOffSetImage
            Case ITPChart.TpChartType.VERTICAL
                Return TTChartGenerator.TTChartEngineType.TTVerticalImage
            Case ITPChart.TpChartType.PIE
                Return TTChartGenerator.TTChartEngineType.TTPieImage
            Case ITPChart.TpChartType.DISTRIBUTEDPIE
                Return TTChartGenerator.TTChartEngineType.TTStackedImage
            Case Else
                Return TTChartGenerator.TTChartEngineType.TTBasic
        End Select
    End Function

    ''' <summary>
    ''' Sets the fore color and the series colors of the chart generator based on the color tags of the chart shape
    ''' </summary>
    ''' <param name="chartGenerator">The chart generator to set the colors on</param>
    ''' <param name="chartShape">The shape that holds the color tags</param>
    ''' <param name="tpSlide">The slide of the chart</param>
    ''' <param name="results">The results shown on the chart</param>
    Public Shared Sub SetChartColors(ByVal chartGenerator As TTChartEngine.TTChartGenerator, ByVal chartShape As Shape, ByVal tpSlide As ITPResultSlide, ByVal results As Lorvonia.TTSessionLibrary.TTResults)
        ' Chooses colors from the shape's "ColorType" tag, compared after upper-casing. A missing
        ' or unknown tag takes the Case Else path, which writes the tags from global settings and
        ' calls this method once more.
        Dim colors As New List(Of System.Drawing.Color)
        Dim colorsDefined As String() = Nothing
        Dim colorsRGB As String() = Nothing
        Dim type As TTTPSettings.TPChartColorType = TTTPSettings.TPChartColorType.POWERPOINT_SCHEME

        'Determine Charts Color Type
        Select Case UCase(chartShape.Tags("ColorType"))
            ' Scheme mode takes the fore color from the slide's foreground scheme color and six
            ' series colors from theme accents 1 to 6, in that order.
            Case "SCHEME"
                'set fore color
                chartGenerator.ForeColor = System.Drawing.Color.FromArgb(FixColor(tpSlide.PowerPointSlide.ColorScheme(PpColorSchemeIndex.ppForeground).RGB))
                colors.Add(System.Drawing.Color.FromArgb(FixColor(tpSlide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent1).RGB)))
                colors.Add(System.Drawing.Color.FromArgb(FixColor(tpSlide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent2).RGB)))
                colors.Add(System.Drawing.Color.FromArgb(FixColor(tpSlide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent3).RGB)))
                colors.Add(System.Drawing.Color.FromArgb(FixColor(tpSlide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent4).RGB)))
                colors.Add(System.Drawing.Color.FromArgb(FixColor(tpSlide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent5).RGB)))
                colors.Add(System.Drawing.Color.FromArgb(FixColor(tpSlide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent6).RGB)))
                chartGenerator.Colors = colors.ToArray
            Case "DEFINED"
                'set fore color
                type = TTTPSettings.TPChartColorType.DEFINED
                'Set Colors
                colorsDefined = Split(chartShape.Tags("DefinedColors"), ",")
                If Not (chartShape.Tags.Item("RGBColors") Is Nothing) Then
                    colorsRGB = Split(chartShape.Tags.Item("RGBColors"), ",")
                    ' An RGBColors tag with fewer than 10 entries is ignored, and the defined
                    ' color indexes are used instead.
                    If colorsRGB.Length < 10 Then
                        colorsRGB = Nothing
                    End If
                End If
                For i As Integer = 0 To 9
                    If (colorsRGB Is Nothing) OrElse (colorsRGB.Length < i) Then
                        ' The outer FromArgb(255, …) forces full opacity whatever alpha the stored
                        ' value carries.
                        colors.Add(System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(CYVIRO.TTColorPicker.GetColorValue(CInt(colorsDefined(i))))))
                    Else
                        colors.Add(System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(CInt(colorsRGB(i)))))
                    End If
                Next
                If colorsRGB Is Nothing OrElse (colorsRGB.Length < 10) Then
                    chartGenerator.ForeColor = System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(CYVIRO.TTColorPicker.GetColorValue(CInt(colorsDefined(10)))))
                Else
                    chartGenerator.ForeColor = System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(CInt(colorsRGB(10))))
                End If
                chartGenerator.Colors = colors.ToArray
            ' Correct/incorrect mode colors each answer green or red when the question is graded,
            ' and blue otherwise. Short-answer and numeric questions get one blue per result.
            ' Other question types leave the color list empty.
            Case "CORRECTINCORRECT"
                'set fore colors
                type = TTTPSettings.TPChartColorType.CORRECT_INCORRECT
                chartGenerator.ForeColor = System.Drawing.Color.FromArgb(FixColor(tpSlide.PowerPointSlide.ColorScheme(PpColorSchemeIndex.ppForeground).RGB))
                If tpSlide.Question.TPQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse OrElse tpSlide.Question.TPQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.MultiResponse Then
                    ' The cast assumes single- and multi-response questions are
                    ' MultiChoiceQuestion instances. Any other object would throw here.
                    Dim choiceQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion = CType(tpSlide.Question, Lorvonia.TTSessionLibrary.MultiChoiceQuestion)

                    For Each answer As Lorvonia.TTSessionLibrary.TTAnswer In choiceQuestion.Answers
                        If choiceQuestion.IsGraded Then
                            If answer.IsCorrect Then
                                colors.Add(System.Drawing.Color.Green)
                            Else
                                colors.Add(System.Drawing.Color.Red)
                            End If
                        Else
                            colors.Add(System.Drawing.Color.Blue)
                        End If
                    Next
                ElseIf tpSlide.Question.TPQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.ShortAnswer OrElse tpSlide.Question.TPQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.Numeric Then
                    For Each result As Lorvonia.TTSessionLibrary.TTResult In results.Results
                        colors.Add(System.Drawing.Color.Blue)
                    Next
                End If
            ' Without a usable tag, the defaults are written into the shape's tags so the chart
            ' keeps these colors on later renders. The recursive call then handles one of the
            ' three named cases.
            Case Else
                'Set Fore Color
                type = g_oSettings.ChartColorType
                ' New String(10) creates 11 elements, indexes 0 to 10, matching the layout that
                ' the DEFINED case reads.
                colorsDefined = New String(10) {}
                'Set Colors
                For i As Integer = 0 To 9
                    colorsDefined(i) = g_oSettings(i)
                Next
                colorsDefined(10) = g_oSettings.DefinedLabelColor
                If type = TTTPSettings.TPChartColorType.DEFINED Then
                    chartShape.Tags.Add("ColorType", "DEFINED")
                ElseIf type = TTTPSettings.TPChartColorType.CORRECT_INCORRECT Then
                    chartShape.Tags.Add("ColorType", "CORRECTINCORRECT")
                Else
                    chartShape.Tags.Add("ColorType", "SCHEME")
                End If
                chartShape.Tags.Add("DefinedColors", Join(colorsDefined, ","))
                SetChartColors(chartGenerator, chartShape, tpSlide, results)
                ' Returning skips the final assignment because the recursive call has already set
                ' Colors.
                Return
        End Select

        ' This is the only place that sets Colors in correct/incorrect mode. The other two cases
        ' have already set it to the same list.
        chartGenerator.Colors = colors.ToArray
    End Sub

    ''' <summary>
    ''' Converts from TTSessionLibrary.TTResults to TTChartEngine.TTChartResults 
    ''' </summary>
    ''' <param name="results">TTSessionLibrary.TTResults</param>
    ''' <param name="bullets">String()</param>
    ''' <returns>TTChartEngine.TTChartResults</returns>
    Public Shared Function ConvertResults(ByVal results As Lorvonia.TTSessionLibrary.TTResults, ByVal bullets As String()) As TTChartEngine.TTChartResults
        ' Copies results into the engine's format. The response count comes from the configured
        ' divisor: responses, participants, or responders for any other setting.
        Dim chartResults As New TTChartEngine.TTChartResults
        Dim index As Integer

        'Set up the response count
        Select Case g_oSettings.TPResponseDivisor
            Case TTTPSettings.ResponseDivisor.RESPONSES
                chartResults.responseCount = results.Responses
            Case TTTPSettings.ResponseDivisor.PARTICIPANTS
                chartResults.responseCount = results.Participants
            Case Else
                chartResults.responseCount = results.Responders
        End Select
        index = 0

        ' A non-zero PageSize makes the If below true, which selects numeric labels over bullet
        ' labels.
        chartResults.setsize = results.PageSize
        ' highest is set only when the results carry a Highest item. Otherwise the engine's
        ' default stays.
        If results.Highest IsNot Nothing Then chartResults.highest = results.Highest.Count

        'Set up the result items based on the results collection
        If chartResults.setsize Then
            For Each result As Lorvonia.TTSessionLibrary.TTResult In results.Results
                ' Paged labels count from the page offset. For example, offset 10 makes the first
                ' item "11".
                chartResults.results.Add(New TTChartEngine.TTChartResults.TTChartResult(result.Name, index + results.Offset + 1, result.Count, Nothing))
                index += 1
            Next
        Else
            For Each result As Lorvonia.TTSessionLibrary.TTResult In results.Results
                ' Unpaged labels come from the slide's bullets by position, so bullets needs at
                ' least as many entries as there are results.
                chartResults.results.Add(New TTChartEngine.TTChartResults.TTChartResult(result.Name, bullets(index), result.Count, Nothing))
                index += 1
            Next
        End If

        Return chartResults
    End Function

    ''' <summary>
    ''' Converts from TTTPSettings.DataValueFormat to TTChartEngine.ChartValueFormat
    ''' </summary>
    ''' <param name="format">The TTTPSettings.DataValueFormat to convert</param>
    ''' <returns>TTChartEngine.ChartValueFormat</returns>
    Public Shared Function ConvertChartValueFormat(ByVal format As TTTPSettings.DataValueFormat) As ChartValueFormat
        ' Maps the settings value format to the engine's. Any format not listed becomes plain
        ' percent.
        Select Case format
            Case TTTPSettings.DataValueFormat.ABS_COUNT
                Return ChartValueFormat.ShowCount
            Case TTTPSettings.DataValueFormat.PER_1_DEC
                Return ChartValueFormat.OnePercetDec
            Case TTTPSettings.DataValueFormat.PER_2_DEC
                Return ChartValueFormat.TwoPercentDec
            Case Else
                Return ChartValueFormat.Percent
        End Select
    End Function

    ''' <summary>
    ''' Add data to the chart object stored in the input chartshape.
    ''' </summary>
    ''' <param name="oQuestion">TTQuestion - The question shown on the chart</param>
    ''' <param name="oChartShape">Chart - The shape that has the chart information</param>
    ''' <param name="oSlide"> The current slide </param>
    Protected Overrides Sub PopulateChart(ByVal oQuestion As Lorvonia.TTSessionLibrary.TTQuestion, ByRef oChartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        ' Draws the chart from stored or default results.
        Dim oTTResults As Lorvonia.TTSessionLibrary.TTResults = Nothing
        Dim sTTResultsXML As String
        Dim chartValueFormat As TTTPSettings.DataValueFormat

        ' Without a shape or a slide, nothing is drawn.
        If oChartShape Is Nothing OrElse oSlide Is Nothing Then Exit Sub
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, Nothing, Nothing)

        If oChartShape.Tags("NumberFormat") <> "" Then
            ' A stored NumberFormat wins. Otherwise the global format is used and written to the
            ' tag, so later redraws keep it even if the global setting changes.
            chartValueFormat = CType(oChartShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
        Else
            chartValueFormat = g_oSettings.TPChartValueFormat
            oChartShape.Tags.Add("NumberFormat", chartValueFormat)
        End If

        If oSlide IsNot Nothing Then
            ' Results are stored as XML in the slide's "Results" tag. An empty or missing tag
            ' leads to default results for the question.
            sTTResultsXML = oSlide.Tags.Item("Results")
            If Not String.IsNullOrEmpty(sTTResultsXML) Then
                oTTResults = Lorvonia.TTSessionLibrary.TTResults.Load(sTTResultsXML)
            End If
        End If

        If oTTResults Is Nothing Then
            oTTResults = GenerateDefaultResults(oQuestion, 1)
        End If

        ShowResults(oTTResults, oChartShape, chartValueFormat, oSlide)
        ' Lets pending window messages run so PowerPoint can repaint after the fill changes.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Update the results shape to show the default results
    ''' </summary>
    ''' <param name="oQuestion">TTQuestion to show on the slide</param>
    ''' <param name="oChartShape">Shape that contains the results and the formatting</param>
    ''' <param name="oSlide">The slide to update the results on</param>
    Public Overrides Sub ResetChart(ByVal oQuestion As Lorvonia.TTSessionLibrary.TTQuestion, ByRef oChartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        ' Redraws with default results built with 0 instead of PopulateChart's 1. The NumberFormat
        ' tag is read but never written here. Errors are logged, not raised.
        Dim valueFormat As TTTPSettings.DataValueFormat
        If oChartShape.Tags("NumberFormat") <> "" Then
            valueFormat = CType(oChartShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
        Else
            valueFormat = g_oSettings.TPChartValueFormat
        End If
        Try
            ShowResults(GenerateDefaultResults(oQuestion, 0), oChartShape, valueFormat, oSlide)
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Exception: " & ex.Message, ex.StackTrace)
        End Try
    End Sub

    Public Overrides Sub ClearChart(ByVal oQuestion As Lorvonia.TTSessionLibrary.TTQuestion, ByRef oChartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        ShowBlank(oChartShape)
    End Sub

    ''' <summary>
    ''' Clears the chart by filling the shape with a fully transparent bitmap the size of the shape.
    ''' The image is written to a temporary file for ReplaceChart and deleted afterwards.
    ''' </summary>
    Public Sub ShowBlank(ByRef currentShape As Shape)
        'Save the image of the chart to a temp file
        Dim strTempFile As String = Path.GetTempPath & Guid.NewGuid.ToString & ".png"
        Dim bmp As New Bitmap(currentShape.Width, currentShape.Height, PixelFormat.Format32bppArgb)
        bmp.MakeTransparent()
        bmp.Save(strTempFile, ImageFormat.Png)
        bmp.Dispose()
        ReplaceChart(currentShape, strTempFile)
        File.Delete(strTempFile)
    End Sub

    ''' <summary>
    ''' Rebuilds a chart shape as this class. The "Type" tag gives the chart type and ShapeDetails
    ''' records the old shape's properties.
    ''' </summary>
    Public Shared Function ConvertToImageChart(ByVal tpSlide As TPPollingSlide, ByVal chartShape As Shape) As VariableCustomImageChart
        Dim _tpChartTypeValue As Integer = CInt(chartShape.Tags("Type"))
        ' Details are captured before Delete because the shape cannot be read after it is removed.
        Dim shapeDetails As New ShapeDetails(chartShape)
        Dim chart As VariableCustomImageChart
        chart = New VariableCustomImageChart(tpSlide, _tpChartTypeValue)
        chartShape.Delete()

        'Add chart Shape
        chartShape = tpSlide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, shapeDetails.left, shapeDetails.top, shapeDetails.width, shapeDetails.height)
        chartShape.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        chartShape.Name = "TPChart"
        shapeDetails.Apply(chartShape)

        chart.PopulateChart(tpSlide.Question, chartShape, tpSlide.PowerPointSlide)

        ' Animations are reset after the new shape exists, so they refer to the rebuilt chart.
        tpSlide.SetChartAnimations(Nothing)

        Return chart
    End Function

    ''' <summary>
    ''' Draws a comparison chart from tab-separated text. Colors always come from the parent slide's
    ''' scheme and theme accents, not from tags. Setup failures are swallowed, but image creation
    ''' and the file steps are not guarded.
    ''' </summary>
    Public Shared Sub GenerateCompairisonChart(ByVal currentShape As Shape, ByVal numberFormat As TTTPSettings.DataValueFormat, ByVal data As String, ByVal title As String)
        Dim chartGenerator As New TTChartEngine.TTChartGenerator
        Dim strTempFile As String
        Dim imgChart As Image
        Dim mainChartData As TTChartEngine.TTChartResults
        Dim subData As List(Of TTChartEngine.TTChartResults)
        Dim label_format As String

        chartGenerator.UsingScale = False

        'Copy the font of the currentShape onto the chart
        Try
            If currentShape.Tags("LabelFormat") <> "" Then
                label_format = currentShape.Tags("LabelFormat")
            Else
                label_format = g_oSettings.TPChartLabelFormat
            End If

            chartGenerator.UseBullets = ((CDbl(label_format)) = 1)
            ' Parent is cast to Slide, so a shape not placed directly on a slide throws here and
            ' the remaining setup is skipped.
            Dim sld As Slide = CType(currentShape.Parent, Slide)
            chartGenerator.ForeColor = System.Drawing.Color.FromArgb(FixColor(sld.ColorScheme(PpColorSchemeIndex.ppForeground).RGB))
            Dim colors As New List(Of System.Drawing.Color)
            colors.Add(System.Drawing.Color.FromArgb(FixColor(sld.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent1).RGB)))
            colors.Add(System.Drawing.Color.FromArgb(FixColor(sld.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent2).RGB)))
            colors.Add(System.Drawing.Color.FromArgb(FixColor(sld.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent3).RGB)))
            colors.Add(System.Drawing.Color.FromArgb(FixColor(sld.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent4).RGB)))
            colors.Add(System.Drawing.Color.FromArgb(FixColor(sld.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent5).RGB)))
            colors.Add(System.Drawing.Color.FromArgb(FixColor(sld.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent6).RGB)))

            chartGenerator.Colors = colors.ToArray

            chartGenerator.ValueFormat = ConvertChartValueFormat(numberFormat)
        Catch ex As Exception

        End Try

        mainChartData = New TTChartEngine.TTChartResults()
        subData = New List(Of TTChartEngine.TTChartResults)()
        ' BuildChartData fills both objects in place: category names go into mainChartData and one
        ' series per data row goes into subData.
        BuildChartData(title, data, mainChartData, subData)

        'Set the proper size images for the chart
        imgChart = chartGenerator.GenerateImage(mainChartData, subData, New Size(CInt(currentShape.Width) * 2, CInt(currentShape.Height) * 2))

        'Save the image of the chart to a temp file
        strTempFile = Path.GetTempPath & Guid.NewGuid.ToString & ".png"
        imgChart.Save(strTempFile, ImageFormat.Png)
        currentShape.Fill.UserPicture(strTempFile)
        File.Delete(strTempFile)
    End Sub

    ''' <summary>
    ''' Parses a table whose lines are separated by vbNewLine. The first line's fields after the
    ''' first become category names. Each later line with at least two fields becomes a series named
    ''' by its first field. For example, "\tYes\tNo" followed by "Group A\t40%\t60%" gives
    ''' categories Yes and No and a series "Group A" with values 40 and 60 and a response count of
    ''' 100.
    ''' </summary>
    Private Shared Sub BuildChartData(ByVal title As String, ByVal data As String, ByVal mainData As TTChartEngine.TTChartResults, ByVal subData As List(Of TTChartEngine.TTChartResults))
        Dim lines As String() = Split(data, vbNewLine)
        Dim fields As String()

        ' A single line, or empty text, adds nothing.
        If lines.Length > 1 Then
            fields = lines(0).Split(vbTab)
            mainData.name = title
            For i As Integer = 1 To fields.Length - 1
                mainData.results.Add(New TTChartEngine.TTChartResults.TTChartResult(Trim(fields(i)), String.Empty, 0, Nothing))
            Next

            For row As Integer = 1 To lines.Length - 1
                fields = lines(row).Split(vbTab)
                If fields.Length > 1 Then
                    subData.Add(New TTChartEngine.TTChartResults(fields(0).Trim, 0))
                    For col As Integer = 1 To fields.Length - 1
                        Dim x As Double
                        ' Percent values are detected with the current culture's symbol, then
                        ' parsed under en-US with the symbol removed. RestoreCulture runs even
                        ' when parsing fails.
                        If fields(col).EndsWith(Globalization.CultureInfo.CurrentCulture.NumberFormat.PercentSymbol) Then
                            SetCulture(New Globalization.CultureInfo("en-US"))
                            Try
                                x = Double.Parse(fields(col).Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.PercentSymbol, ""))
                                ' Marking a series as percent data sets its response count to 100,
                                ' so the parsed values are read as shares of 100.
                                subData(row - 1).responseCount = 100
                            Finally
                                RestoreCulture()
                            End Try
                        Else
                            x = Double.Parse(CDbl(fields(col)))
                        End If
                        subData(row - 1).results.Add(New TTChartEngine.TTChartResults.TTChartResult(String.Empty, String.Empty, 0, x))
                    Next
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Collects colors from a native chart as one comma-and-space-separated string. A chart with
    ''' several series gives one color per series, and a single series gives one color per point.
    ''' The list is padded to 10 from global settings, then a font color is appended.
    ''' </summary>
    Public Shared Function PullDefinedColorsFromExcelChart(ByVal chart As Microsoft.Office.Interop.PowerPoint.Chart) As String
        Dim result As New List(Of String)
        Dim seriesCount As Integer = chart.SeriesCollection.Count
        Dim pointIndex As Object
        If seriesCount > 1 Then
            For t As Integer = 1 To seriesCount
                result.Add(FixColor(chart.SeriesCollection(t).Fill.ForeColor.RGB))
            Next
        End If
        If seriesCount = 1 Then
            For pointIndex = 1 To chart.SeriesCollection(seriesCount).Points.Count
                result.Add(FixColor(chart.SeriesCollection(1).Points(pointIndex).Fill.ForeColor.RGB))
            Next
        End If
        ' With zero series, all 10 entries come from the settings. With ten or fewer colors
        ' collected, the font color lands at index 10, where SetChartColors reads the fore color.
        Do While result.Count < 10
            result.Add(CYVIRO.TTColorPicker.GetColorValue(g_oSettings(result.Count)))
        Loop
        Try
            Dim fontColor
            ' The legend font color is used when there is a legend. Otherwise the first point's
            ' data label color is used.
            If chart.HasLegend Then
                fontColor = chart.Legend.Font.Color
            Else
                fontColor = chart.SeriesCollection(1).Points(1).DataLabel.Font.Color
            End If

            ' A missing color falls back to the label's ColorIndex through the color picker. An
            ' Int32 value is treated as an RGB value. Any other type is logged and replaced with
            ' black.
            If fontColor Is Nothing Then
                result.Add(CYVIRO.TTColorPicker.GetColorValue(chart.SeriesCollection(1).Points(1).DataLabel.ColorIndex))
            ElseIf fontColor.GetType.Name = "Int32" Then
                result.Add(FixColor(fontColor))
            Else
                TTLog.LogMessage(TTLog.LogEventType.DataEvent, "Unknown chart font color format", fontColor.GetType.Name)
                result.Add(Drawing.Color.Black.ToArgb)
            End If
        Catch ex As Exception
            ' Any failure while reading the font color still appends black, so the string always
            ' ends with a font-color entry.
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception while trying to deterimine font color", ex)
            result.Add(Drawing.Color.Black.ToArgb)
        End Try
        Return String.Join(", ", result)
    End Function
End Class
