' Shows poll results as plain numbers drawn beside the answer list rather than as a graph. The
' numbers are rendered with GDI+ onto a transparent PNG, which becomes the picture fill of a
' borderless rectangle named TPChart, one value per paragraph of the slide's TPAnswers shape.
' AddChart creates and positions that rectangle, and PopulateChart, ResetChart, ClearChart and
' ShowResults all draw through UpdatePercentageText. The number format comes from the shape's
' NumberFormat tag, or from the global setting when the tag is empty. Populate, reset and clear do
' nothing when the chart's slide has no TPAnswers shape.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.IO
Imports TurningControls
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Interop

Public Class TPResponsesOnlyGraph : Inherits TPGraph

	''' <summary>
	''' The result slide must be a TPPollingSlide, or the cast throws.
	''' </summary>
	Public Sub New(ByVal slide As ITPResultSlide)
		MyBase.New(CType(slide, TPPollingSlide))
	End Sub

	Public Overrides ReadOnly Property ChartType As ITPChart.TpChartType
		Get
			Return ITPChart.TpChartType.RESPONSESONLY
		End Get
	End Property

	Public Overrides ReadOnly Property IsGraph As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Adopts an older shape named TPPercentages as this chart by renaming it TPChart and tagging
	''' its type; a slide without that shape is left as it is.
	''' </summary>
	Public Overrides Sub Convert2008Chart(ByRef slide As PowerPoint.Slide)
		Dim percentagesShape As PowerPoint.Shape = common.GetShape(slide, "TPPercentages")
		If (Not percentagesShape Is Nothing) Then
			percentagesShape.Name = "TPChart"
			percentagesShape.Tags.Add("Type", CStr(ChartType))
		End If

	End Sub

	Public Overrides Sub AddChart(ByVal question As TTQuestion, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType, ByVal isNewSlide As Boolean)
		MyBase.AddChart(question, slide, slideType, isNewSlide)
		Dim answersShape As PowerPoint.Shape = common.GetShape(slide, "TPAnswers")
		If (Not answersShape Is Nothing) Then
			' The rectangle sits at a fixed 540 points from the left and is 136 wide, taking the
			' answers shape's top and height so each drawn value lines up with its answer
			' paragraph.
			Dim percentagesShape As PowerPoint.Shape = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 540, answersShape.Top, 136, answersShape.Height)
			' Hidden and borderless while its picture fill is generated, then shown before the
			' animation is attached.
			percentagesShape.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
			percentagesShape.Name = "TPChart"
			percentagesShape.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
			percentagesShape.Tags.Add("Type", CStr(ChartType))
			PopulateChart(question, percentagesShape, slide)

			'On audience screen, the percentages shape will be the only visible shape
			percentagesShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
			AddAnimation(percentagesShape)
		End If
	End Sub
	''' <summary>
	''' Redraws the values from GenerateBlankResults with the stored or default number format;
	''' unlike PopulateChart, it neither deletes text nor reapplies formatting.
	''' </summary>
	Public Overrides Sub ResetChart(ByVal question As TTQuestion, ByRef percentagesShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide)
		Dim answersShape As PowerPoint.Shape = common.GetShape(percentagesShape.Parent, "TPAnswers")
		If (Not answersShape Is Nothing) Then
			Dim numberFormat As TTTPSettings.DataValueFormat
			' The NumberFormat tag holds the enum as an integer string; when it is empty,
			' g_oSettings.TPChartValueFormat is used and nothing is written back to the tag.
			If (percentagesShape.Tags("NumberFormat") <> "") Then
				numberFormat = CType(CInt(percentagesShape.Tags("NumberFormat")), TTTPSettings.DataValueFormat)
			Else
				numberFormat = g_oSettings.TPChartValueFormat
			End If
			ShowResults(GenerateBlankResults(question), percentagesShape, numberFormat, slide)
		End If
	End Sub

	''' <summary>
	''' Same steps as ResetChart.
	''' </summary>
	Public Overrides Sub ClearChart(ByVal question As TTQuestion, ByRef percentagesShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide)
		Dim answersShape As PowerPoint.Shape = common.GetShape(percentagesShape.Parent, "TPAnswers")
		If (Not answersShape Is Nothing) Then
			Dim numberFormat As TTTPSettings.DataValueFormat
			If (percentagesShape.Tags("NumberFormat") <> "") Then
				numberFormat = CType(CInt(percentagesShape.Tags("NumberFormat")), TTTPSettings.DataValueFormat)
			Else
				numberFormat = g_oSettings.TPChartValueFormat
			End If
			ShowResults(GenerateBlankResults(question), percentagesShape, numberFormat, slide)
		End If
	End Sub

	''' <summary>
	''' Returns question.GetResults unchanged.
	''' </summary>
	Private Function GenerateBlankResults(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion) As TTResults

		Return question.GetResults
	End Function

    ''' <summary>
    ''' Turns an existing chart shape into a responses-only chart in place: the same shape is
    ''' repopulated with drawn values, then SetChartAnimations is called with Nothing, and the new
    ''' chart object is returned.
    ''' </summary>
    Friend Shared Function InternalConvertToResponsesOnly(tpSlide As TPPollingSlide, chartShape As PowerPoint.Shape) As ITPChart
        Dim oSettings As TTTPSettings
        Dim oldChartType As Integer
        Dim oldChartShape As ShapeDetails
        Dim oNewChart As TPResponsesOnlyGraph

        oSettings = g_oSettings

        oldChartShape = New ShapeDetails(chartShape)

        oldChartType = CInt(chartShape.Tags("Type"))

        oNewChart = New TPResponsesOnlyGraph(tpSlide)
        ' PopulateChart needs a TPAnswers shape on the chart shape's slide; without one the shape
        ' is left as it was.
        oNewChart.PopulateChart(tpSlide.Question, chartShape, tpSlide.PowerPointSlide)

        tpSlide.SetChartAnimations(Nothing)

        Return oNewChart

    End Function

    Protected Overrides Sub PopulateChart(ByVal question As TTQuestion, ByRef percentagesShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide)

        ' The answers shape is looked up on the chart shape's own parent, not on the slide
        ' argument.
        Dim answersShape As PowerPoint.Shape = common.GetShape(percentagesShape.Parent, "TPAnswers")
        If (Not answersShape Is Nothing) Then
            ' Removes any text in the rectangle, since the values live in its picture fill rather
            ' than its text frame.
            percentagesShape.TextFrame.DeleteText()
            Dim numberFormat As TTTPSettings.DataValueFormat
            If percentagesShape.Tags("NumberFormat") <> "" Then
                numberFormat = CType(CInt(percentagesShape.Tags("NumberFormat")), TTTPSettings.DataValueFormat)
            Else
                numberFormat = g_oSettings.TPChartValueFormat
            End If
            ' Draws the values for GenerateDefaultResults(question, 1), then applies the base
            ' formatting through FormatChart.
            UpdatePercentageText(GenerateDefaultResults(question, 1), answersShape, percentagesShape, numberFormat)
            FormatChart(question, percentagesShape, slide)
        End If
    End Sub
    Protected Overrides Sub FormatChart(ByVal question As TTQuestion, ByRef percentagesShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide)
        MyBase.FormatChart(question, percentagesShape, slide)

    End Sub

    ''' <summary>
    ''' Needs a TPAnswers shape on the chart's slide, because UpdatePercentageText measures its
    ''' paragraphs.
    ''' </summary>
    Public Overrides Sub ShowResults(ByVal results As TTResults, ByRef chartShape As PowerPoint.Shape, ByVal numberFormat As TTTPSettings.DataValueFormat, ByRef slide As PowerPoint.Slide)

        Dim answersShape As PowerPoint.Shape = common.GetShape(chartShape.Parent, "TPAnswers")

        UpdatePercentageText(results, answersShape, chartShape, numberFormat)

    End Sub

    '
    ' Add percentage text to percentagesShape for each answer line
    '
    Private Sub UpdatePercentageText(ByVal results As TTResults, ByRef answersShape As PowerPoint.Shape, ByRef percentagesShape As PowerPoint.Shape, ByVal numberFormat As TTTPSettings.DataValueFormat)
        Dim individualResultText As String
        Dim background As Bitmap = Nothing
        Dim f As Font = Nothing
        Dim g As Graphics = Nothing
        Dim format As StringFormat = Nothing
        Dim rect As RectangleF
        Dim c As System.Drawing.Color
        Dim i As Integer
        Dim tempFile As String
        Dim count As Double
        Dim h As Integer

        count = 1

        ' h is the distance from the answers shape's top to the bottom of its last paragraph, and
        ' Paragraphs(-1, -1).Count is the paragraph total; a last paragraph with BoundTop 400 and
        ' BoundHeight 30 in a shape at Top 150 gives h = 280. The rectangle grows to h but never
        ' shrinks.
        h = CInt(answersShape.TextFrame.TextRange.Paragraphs(answersShape.TextFrame.TextRange.Paragraphs(-1, -1).Count, -1).BoundTop + _
            answersShape.TextFrame.TextRange.Paragraphs(answersShape.TextFrame.TextRange.Paragraphs(-1, -1).Count, -1).BoundHeight - _
            answersShape.Top)

        If (h > percentagesShape.Height) Then
            percentagesShape.Height = h
        End If

        'Generate result percentages text on image chart
        Try
            ' The bitmap has one pixel per point of the shape at 96 DPI, and the picture fill
            ' stretches it over the shape, so pixels map one to one onto slide points. The 0.75
            ' font factor (72/96) means a 24-point answer font becomes an 18-point Font that draws
            ' 24 pixels tall, matching the answer text.
            background = New Bitmap(CInt(percentagesShape.Width), CInt(percentagesShape.Height), System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            background.SetResolution(96, 96)

            f = New Font(answersShape.TextEffect.FontName, CSng(answersShape.TextEffect.FontSize * 0.75), System.Drawing.FontStyle.Regular)

            g = Graphics.FromImage(background)
            ' A transparent background lets only the drawn values show through the fill.
            g.Clear(System.Drawing.Color.Transparent)
            format = New StringFormat()

            ' A TextColor tag holds a signed ARGB integer and overrides the answer text color,
            ' which otherwise goes through FixColor before Color.FromArgb.
            If percentagesShape.Tags("TextColor") <> "" Then
                c = System.Drawing.Color.FromArgb(CInt(percentagesShape.Tags("TextColor")))
            Else
                c = System.Drawing.Color.FromArgb(FixColor(answersShape.TextFrame.TextRange.Font.Color.RGB))
            End If

            ' No wrapping and far alignment keep each value on one line against the right edge of
            ' the rectangle.
            format.FormatFlags = StringFormatFlags.NoWrap
            format.Alignment = StringAlignment.Far

            'for CJK compatibility
            format.LineAlignment = StringAlignment.Center

            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = PixelOffsetMode.HighQuality

            ' Percentages divide by participants, by responses or, for any other setting, by
            ' responders; a zero divisor becomes 1, so an empty poll gives 0 rather than a
            ' division by zero.
            Select Case g_oSettings.TPResponseDivisor
                Case TTTPSettings.ResponseDivisor.PARTICIPANTS
                    count = results.Participants

                Case TTTPSettings.ResponseDivisor.RESPONSES
                    count = results.Responses
                Case Else
                    count = results.Responders
            End Select

            If count = 0 Then
                count = 1
            End If

            individualResultText = Nothing

            ' Paragraph i pairs with results.Result(i - 1), so the results need at least one entry
            ' per answer paragraph. With 3 of 8 responders, PER_1_DEC gives 100 * 3 / 8 = 37.5
            ' shown to one decimal with a percent sign, and ABS_COUNT shows the raw 3.
            For i = 1 To answersShape.TextFrame.TextRange.Paragraphs(-1, -1).Count
                Select Case numberFormat
                    Case TTTPSettings.DataValueFormat.ABS_COUNT
                        individualResultText = CStr(results.Result(i - 1).Count)
                    Case TTTPSettings.DataValueFormat.PER_0_DEC
                        individualResultText = Common.MyFormatNumber(100 * results.Result(i - 1).Count / count, 0) & "%"
                    Case TTTPSettings.DataValueFormat.PER_1_DEC
                        individualResultText = Common.MyFormatNumber(100 * results.Result(i - 1).Count / count, 1) & "%"
                    Case TTTPSettings.DataValueFormat.PER_2_DEC
                        individualResultText = Common.MyFormatNumber(100 * results.Result(i - 1).Count / count, 2) & "%"
                End Select

                'First try to draw the text with 20 points of buffer at the front. The idea is that the given percentages shape will'
                'overlap the centreline between the answer bar and its' percentage bar
                rect = New RectangleF(-20, answersShape.TextFrame.TextRange.Paragraphs(i, -1).BoundTop - answersShape.Top, CSng(background.Width + 20), CSng(answersShape.TextFrame.TextRange.Paragraphs(i, -1).BoundHeight / 0.75))

                Using brush As New SolidBrush(c)
                    g.DrawString(individualResultText, f, brush, rect, format)
                End Using

            Next

            g.Save()

            ' A new GUID per call gives each render its own temp file, and the inner Finally
            ' deletes it even if UserPicture throws.
            tempFile = System.IO.Path.GetTempPath() & Guid.NewGuid().ToString() & ".png"

            background.Save(tempFile, ImageFormat.Png)

            Try
                percentagesShape.Fill.UserPicture(tempFile)
            Finally
                File.Delete(tempFile)
            End Try
        Finally
            ' The GDI+ objects are disposed whether drawing succeeded or not, and each is checked
            ' first because an earlier step may have thrown before it was created.
            If g IsNot Nothing Then g.Dispose()
            If format IsNot Nothing Then format.Dispose()
            If f IsNot Nothing Then f.Dispose()
            If background IsNot Nothing Then background.Dispose()
        End Try

    End Sub
End Class
