Imports System.Drawing
Imports TTChartEngine

''' <summary>The results chart as the add-in (024) draws it onto a slide.</summary>
Public Class ChartEngineTests

    Private Shared Function BarHeight(bmp As Bitmap, c As Color) As Integer
        Dim top As Integer = -1, bottom As Integer = -1
        For y = 0 To bmp.Height - 1
            For x = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).ToArgb() = c.ToArgb() Then
                    If top < 0 Then top = y
                    bottom = y
                    Exit For
                End If
            Next
        Next
        Return If(top < 0, 0, bottom - top + 1)
    End Function

    <Fact>
    Public Sub BarsAreDrawnInProportionToTheResults()
        ' As VariableCustomImageChart.ConvertResults fills it: 6 and 3 of 12 responses, bullets as labels.
        Dim results As New TTChartResults With {.responseCount = 12}
        results.results.Add(New TTChartResults.TTChartResult("Paris", "A", 6, Nothing))
        results.results.Add(New TTChartResults.TTChartResult("Rome", "B", 3, Nothing))
        Dim generator As New TTChartGenerator With {.UsingScale = False, .UseBullets = True, .ValueFormat = ChartValueFormat.Percent,
                                                    .Colors = {Color.FromArgb(255, 200, 0, 0), Color.FromArgb(255, 0, 0, 200)}}

        Dim bmp = DirectCast(generator.GenerateImage(results, New Size(400, 300), TTChartGenerator.TTChartEngineType.TTVerticalImage), Bitmap)

        Dim paris = BarHeight(bmp, Color.FromArgb(255, 200, 0, 0)), rome = BarHeight(bmp, Color.FromArgb(255, 0, 0, 200))
        Assert.InRange(rome, 20, 300)
        Assert.InRange(paris, 2 * rome - 2, 2 * rome + 2)
        ' Not scaled: half of the responses fills about half of the chart height, not all of it.
        Assert.InRange(paris, 100, 160)
    End Sub

End Class
