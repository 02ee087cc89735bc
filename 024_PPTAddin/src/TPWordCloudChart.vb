' Shows free-text poll results as a word cloud image filling a borderless rectangle named TPChart.
' AddChart sizes that rectangle from the slide dimensions and the slide's answer or results box,
' keeps its bottom on the slide, sends it to the back and calls PopulateChart. PopulateChart takes
' the results saved in the slide's Results tag, or a built-in sample set, and ShowResults renders
' them with TTWordCloud in the theme's accent colors, saves a PNG and loads it as the shape's
' picture fill. ClearChart swaps in a fully transparent image instead, and ConvertToImageChart
' rebuilds an existing chart shape as this kind of chart.
Imports TurningControls
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Text
Imports TTChart
Imports TTImport
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Interop

Public Class TPWordCloudChart
	Inherits TPChart

	''' <summary>
	''' The owning polling slide; AddChart adds the shape to its PowerPoint slide and
	''' GetSchemeColors reads that slide's theme.
	''' </summary>
	Private _tpslide As TPPollingSlide
	Protected Shared cpChartColors As CYVIRO.TTColorPicker = New CYVIRO.TTColorPicker()
	''' <summary>
	''' Converts an Office RGB integer, with red in the low byte, into an opaque ARGB integer by
	''' swapping the red and blue bytes and subtracting 16777216, which sets alpha to 255 in signed
	''' 32-bit form. Office red 255 gives 255 * 65536 - 16777216 = -65536, that is &amp;HFFFF0000.
	''' </summary>
	Private Function FixRGBColor(color As Integer) As Integer
		Return (color Mod 256) * 65536 + color \ 65536 + ((color \ 256) Mod 256) * 256 - 16777216
	End Function
	Public Overrides ReadOnly Property ChartType As ITPChart.TpChartType
		Get
			Return ITPChart.TpChartType.WORDCLOUD
		End Get
	End Property

	''' <summary>
	''' The result slide must be a TPPollingSlide, or the cast throws.
	''' </summary>
	Public Sub New(oSlide As ITPResultSlide)
        _tpslide = CType(oSlide, TPPollingSlide)
	End Sub

	''' <summary>
	''' Only ever moves the shape up, by however far its bottom passes the slide's bottom edge, and
	''' never changes its size. Top 200 and height 405 on a 540-point slide give a difference of 65,
	''' so the top becomes 135.
	''' </summary>
	Protected Sub FitChartOnSlide(ByRef chartShape As PowerPoint.Shape)
		Dim difference As Double = 0		' can be negative or positive

		' vertical
		difference = chartShape.Top + chartShape.Height - PPApp.ActivePresentation.PageSetup.SlideHeight

		' if the chart reaches below the slide, we'll correct the top
		' The width should be fine

		If difference > 0 Then
			chartShape.Top = CSng(chartShape.Top - difference)

		End If

		' horizontal currently does nothing, because we are setting left = 10% and width = 80% of slide width


	End Sub

	''' <summary>
	''' Replaces an existing chart shape with a new borderless rectangle: the position, size and
	''' other details are captured before Delete and then applied to the rectangle, which is
	''' populated and followed by SetChartAnimations(Nothing).
	''' </summary>
	Public Shared Function ConvertToImageChart(tpSlide As TPPollingSlide, ByVal chartShape As PowerPoint.Shape) As TPWordCloudChart

		Dim oldChartType As Integer

		oldChartType = CInt(chartShape.Tags("Type"))

		Dim chartShapeDetails = New ShapeDetails(chartShape)
		Dim ret = New TPWordCloudChart(tpSlide)

		chartShape.Delete()

		' The rectangle is built from the captured details, since the deleted shape can no longer
		' be read.
		chartShape = tpSlide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, chartShapeDetails.left, chartShapeDetails.top, chartShapeDetails.width, chartShapeDetails.height)
		chartShape.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
		chartShape.Name = "TPChart"

		chartShapeDetails.Apply(chartShape)

		ret.PopulateChart(tpSlide.Question, chartShape, tpSlide.PowerPointSlide)

        tpSlide.SetChartAnimations(Nothing)

        Return ret

	End Function


	Public Overrides Sub AddChart(ByVal question As TTQuestion, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType, ByVal isNewSlide As Boolean)
		Dim left As Integer
		Dim top As Integer
		Dim width As Integer
		Dim height As Integer
		Dim chartShape As PowerPoint.Shape = Nothing

		MyBase.AddChart(question, slide, slideType, isNewSlide)

		' Left is a 10% margin, width 80% of the slide width and height 75% of the slide height; a
		' 720 x 540 slide gives left 72, width 576 and height 405.
		left = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth * 0.1)
		width = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth * 0.8)
		height = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight * 0.75)
		' New slides take their top from the TPResults box for WordCloudSlideV2 or from TPAnswers
		' otherwise; a missing shape makes the lookup throw, and the top falls back to 126 or 0.
		' Existing slides use 126.
		If (isNewSlide) Then
            Select Case slideType
                Case ITPSlide.TPSlideType.WordCloudSlideV2
                    Try
                        top = CInt(slide.Shapes("TPResults").Top)
                    Catch ex As Exception
                        ' if no bullets box
                        top = 126
                    End Try
                Case Else

                    Try
                        top = CInt(slide.Shapes("TPAnswers").Top)
                    Catch ex As Exception
                        ' if no bullets box
                        top = 0
                    End Try
            End Select
        Else
			top = 126
		End If

		If (chartShape Is Nothing) Then
			' The rectangle is added to _tpslide's PowerPoint slide, not to the slide argument.
			chartShape = _tpslide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, left, top, width, height)
			chartShape.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
			chartShape.Name = "TPChart"
		Else
			chartShape.Left = left
			chartShape.Top = top
			chartShape.Width = width
			chartShape.Height = height
		End If
		chartShape.Tags.Add("Type", CStr(ChartType))

		' The bottom is pulled back onto the slide, then the shape goes to the back of the z-order
		' so the other slide shapes draw above the cloud, before the image is populated.
		FitChartOnSlide(chartShape)

		chartShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)

		chartShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

		PopulateChart(question, chartShape, slide)

	End Sub


	''' <summary>
	''' The cloud's palette is the slide theme's Accent1 to Accent6 colors in that order, each
	''' turned into opaque ARGB by FixRGBColor.
	''' </summary>
	Private Function GetSchemeColors() As List(Of System.Drawing.Color)
		Return New List(Of System.Drawing.Color) From
			{System.Drawing.Color.FromArgb(FixRGBColor(_tpslide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent1).RGB)),
			 System.Drawing.Color.FromArgb(FixRGBColor(_tpslide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent2).RGB)),
			 System.Drawing.Color.FromArgb(FixRGBColor(_tpslide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent3).RGB)),
			 System.Drawing.Color.FromArgb(FixRGBColor(_tpslide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent4).RGB)),
			 System.Drawing.Color.FromArgb(FixRGBColor(_tpslide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent5).RGB)),
			 System.Drawing.Color.FromArgb(FixRGBColor(_tpslide.PowerPointSlide.ThemeColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeAccent6).RGB))}
	End Function


	Public Overrides Sub ShowResults(ByVal results As TTResults, ByRef currentShape As PowerPoint.Shape, NumberFormat As TTTPSettings.DataValueFormat, ByRef oSlide As PowerPoint.Slide)
		If (results Is Nothing) Then
			' blank it
			currentShape.Fill.Solid()
		Else
			' The cloud is rendered at 1.5 times the shape size in pixels, so a 576 x 405 shape
			' gives an 864 x 608 image (607.5 rounds to the even 608), which the fill then
			' stretches over the shape.
			Dim oWordCloud As New TTWordCloud(CInt(currentShape.Width * 1.5), CInt(currentShape.Height * 1.5), GetSchemeColors())

			' The file has a fixed name in m_OptionalPresentationPath; the Using block disposes
			' the bitmap before UserPicture reads the file, and the file is deleted after the fill
			' has loaded it.
			Dim tmpImageFileName As String = IO.Path.Combine(m_OptionalPresentationPath, "wordcloud.png")
			Using bmp = oWordCloud.GenerateWordCloudFromResults(results)
				bmp.Save(tmpImageFileName)
			End Using
			currentShape.Fill.UserPicture(tmpImageFileName)
			currentShape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

			File.Delete(tmpImageFileName)

		End If
	End Sub

	Protected Overrides Sub PopulateChart(ByVal oQuestion As TTQuestion, ByRef oChartShape As PowerPoint.Shape, ByRef oSlide As PowerPoint.Slide)
		Dim resultsString As String
		Dim results As TTResults = Nothing
		Dim NumberFormat As TTTPSettings.DataValueFormat

		If (Not oChartShape Is Nothing) AndAlso (Not oSlide Is Nothing) Then
			TTLog.LogTrace(TTLog.LogEventType.ActionEvent, Nothing, Nothing)

			' Unlike ResetChart, an empty NumberFormat tag is filled in here with the global
			' setting, so later calls read the same value.
			If (oChartShape.Tags("NumberFormat") <> "") Then
				NumberFormat = CType(CInt(oChartShape.Tags("NumberFormat")), TTTPSettings.DataValueFormat)
			Else
				NumberFormat = g_oSettings.TPChartValueFormat
				oChartShape.Tags.Add("NumberFormat", CStr(NumberFormat))
			End If

			' Saved results come from the slide's Results tag through TTResults.Load; an empty tag
			' or a load that yields Nothing falls back to the sample set.
			If Not oSlide Is Nothing Then
				resultsString = oSlide.Tags("Results")
				If (Not String.IsNullOrEmpty(resultsString)) Then
					results = TTResults.Load(resultsString)
				End If
			End If
			If (results Is Nothing) Then
				results = GenerateBlankResults(oQuestion)

			End If

			ShowResults(results, oChartShape, NumberFormat, oSlide)

			' DoEvents lets Windows Forms process pending messages after the fill has changed.
			System.Windows.Forms.Application.DoEvents()

		End If

	End Sub

	''' <summary>
	''' A fixed sample of ten phrases with counts from 2 to 25, used when the slide has no saved
	''' results; video games (25), hiking (23) and kayaking (20) carry the most weight.
	''' </summary>
	Private Shared Function GenerateBlankResults(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion) As TTResults
		Dim results As Lorvonia.TTSessionLibrary.TTResults
		Dim result As Lorvonia.TTSessionLibrary.TTResult

		results = New Lorvonia.TTSessionLibrary.TTResults
		result = New Lorvonia.TTSessionLibrary.TTResult("kayaking", Nothing, 20)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("ice fishing", Nothing, 3)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("hiking", Nothing, 23)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("rock climbing", Nothing, 5)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("swimming", Nothing, 10)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("running", Nothing, 4)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("jogging", Nothing, 5)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("bungee jumping", Nothing, 3)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("weight lifting", Nothing, 2)
		results.Results.Add(result)

		result = New Lorvonia.TTSessionLibrary.TTResult("video games", Nothing, 25)
		results.Results.Add(result)

		Return results

	End Function

	''' <summary>
	''' Redraws with GenerateDefaultResults(oQuestion, 0) and the stored or default number format,
	''' which is not written back to the tag; any exception is logged and swallowed, and the
	''' previous image stays.
	''' </summary>
	Public Overrides Sub ResetChart(ByVal oQuestion As TTQuestion, ByRef oChartShape As PowerPoint.Shape, ByRef oSlide As PowerPoint.Slide)
		Dim NumberFormat As TTTPSettings.DataValueFormat

		If (oChartShape.Tags("NumberFormat") <> "") Then
			NumberFormat = CType(CInt(oChartShape.Tags("NumberFormat")), TTTPSettings.DataValueFormat)
		Else
			NumberFormat = g_oSettings.TPChartValueFormat
		End If

		Try
			' reshow results
            ShowResults(GenerateDefaultResults(oQuestion, 0), oChartShape, NumberFormat, oSlide)
		Catch ex As Exception
			TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Exception: " & ex.Message, ex.StackTrace)
		End Try

	End Sub

	Public Overrides Sub ClearChart(ByVal oQuestion As TTQuestion, ByRef oChartShape As PowerPoint.Shape, ByRef oSlide As PowerPoint.Slide)

		' For a word cloud, the best way to clear the chart is to show a BLANK image on it
		ShowBlank(oChartShape)

	End Sub

	''' <summary>
	''' Draws a fully transparent bitmap with one pixel per point of the shape, saves it under a new
	''' GUID name in the temp folder, passes the file to ReplaceChart and then deletes it.
	''' </summary>
	Public Sub ShowBlank(ByRef currentShape As PowerPoint.Shape)
		' Generates a blank image chart
		Dim bg As Bitmap
		Dim tmpImageFileName As String = System.IO.Path.GetTempPath() & Guid.NewGuid().ToString() & ".png"

		bg = New Bitmap(CInt(currentShape.Width), CInt(currentShape.Height), System.Drawing.Imaging.PixelFormat.Format32bppArgb)

		bg.MakeTransparent()

		bg.Save(tmpImageFileName, System.Drawing.Imaging.ImageFormat.Png)
		bg.Dispose()

		ReplaceChart(currentShape, tmpImageFileName)
		File.Delete(tmpImageFileName)

	End Sub

End Class
