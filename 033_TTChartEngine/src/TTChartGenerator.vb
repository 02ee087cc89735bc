''' <summary>How the value of each bar is written.</summary>
Public Enum ChartValueFormat
    ''' <summary>
    ''' ShowCount writes the raw value; the other three write a percent of the divisor with 0, 1 or
    ''' 2 decimals (see FormatValue).
    ''' </summary>
    ShowCount
    Percent
    OnePercetDec
    TwoPercentDec
End Enum

''' <summary>Draws a results chart (bars, pie, stacked bar, comparison or hot-spot clicks) as a bitmap.</summary>
Public Class TTChartGenerator

    Public Enum TTChartEngineType
        ''' <summary>
        ''' GenerateImage draws TTBasic, TTVerticalImage and any other unmatched type as vertical
        ''' bars.
        ''' </summary>
        TTBasic
        TTVerticalImage
        TTHorizontalImage
        TTOffSetImage
        TTPieImage
        TTStackedImage
        HOT_SPOT
        ''' <summary>
        ''' An alias, so both names select the hot-spot drawing.
        ''' </summary>
        TTChartHotSpot = HOT_SPOT
    End Enum

    ''' <summary>True: bars are scaled to the highest value; False: to the divisor (responseCount), so a bar shows its share.</summary>
    Public Property UsingScale As Boolean = True
    ''' <summary>Label each bar with its bullet instead of its answer text.</summary>
    Public Property UseBullets As Boolean
    Public Property ValueFormat As ChartValueFormat = ChartValueFormat.Percent
    ''' <summary>
    ''' All chart text uses this font, and its line height also sets the label bands, the legend
    ''' rows and the space kept above the bars.
    ''' </summary>
    Public Property baseFont As Font = New Font(FontFamily.GenericSansSerif, 12.0F)
    ''' <summary>
    ''' Bars, slices and legend squares take these colours by index, repeating past the end (see
    ''' ColorAt).
    ''' </summary>
    Public Property Colors As Color() = {Color.RoyalBlue, Color.OrangeRed, Color.ForestGreen, Color.Gold, Color.MediumPurple, Color.DarkCyan, Color.Chocolate, Color.HotPink, Color.SlateGray, Color.YellowGreen}
    Public Property ForeColor As Color = Color.Black
    ''' <summary>Hot spot: the correct areas and the clicks, each as fractions (0 to 1) of the picture's width and height.</summary>
    Public Property correctAreas As List(Of RectangleF)
    ''' <summary>
    ''' Hot-spot clicks are drawn in three colours: correct in green, incorrect in red, and others
    ''' in blue.
    ''' </summary>
    Public Property correctPoints As List(Of PointF)
    Public Property incorrectPoints As List(Of PointF)
    Public Property otherPoints As List(Of PointF)

    Public Function GenerateImage(ByVal results As TTChartResults, ByVal size As Size, ByVal chartType As TTChartEngineType) As Image
        ' The bitmap is at least 1 by 1, and it is cleared to transparent so MergeImages can lay
        ' it over a picture.
        Dim bmp As New Bitmap(Math.Max(1, size.Width), Math.Max(1, size.Height))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
            g.Clear(Color.Transparent)
            Dim area As New RectangleF(0, 0, bmp.Width, bmp.Height)
            If chartType = TTChartEngineType.HOT_SPOT Then
                ' A hot-spot chart ignores results and draws only the hot-spot properties.
                DrawHotSpot(g, area)
            ElseIf results IsNot Nothing AndAlso results.results.Count > 0 Then
                Select Case chartType
                    Case TTChartEngineType.TTHorizontalImage
                        DrawHorizontal(g, area, results, True)
                    Case TTChartEngineType.TTOffSetImage
                        ' The offset chart lies behind the answer text on the slide, which labels its bars.
                        DrawHorizontal(g, area, results, False)
                    Case TTChartEngineType.TTPieImage
                        DrawPie(g, area, results)
                    Case TTChartEngineType.TTStackedImage
                        DrawStacked(g, area, results)
                    Case Else
                        DrawVertical(g, area, results)
                End Select
            End If
        End Using
        Return bmp
    End Function

    ''' <summary>Comparison chart: one group of bars for each entry of subData (its name under the group), one bar per series named in mainData, values taken from x.</summary>
    Public Function GenerateImage(ByVal mainData As TTChartResults, ByVal subData As List(Of TTChartResults), ByVal size As Size) As Image
        Dim bmp As New Bitmap(Math.Max(1, size.Width), Math.Max(1, size.Height))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
            g.Clear(Color.Transparent)
            ' Returning here still disposes the Graphics through the Using block.
            If mainData Is Nothing OrElse subData Is Nothing OrElse subData.Count = 0 OrElse mainData.results.Count = 0 Then Return bmp
            Dim lineHeight As Single = baseFont.GetHeight(g)
            Using textBrush As New SolidBrush(ForeColor)
                ' Legend across the top: one coloured square and name per series.
                Dim legendX As Single = 0
                For i As Integer = 0 To mainData.results.Count - 1
                    Using b As New SolidBrush(ColorAt(i))
                        g.FillRectangle(b, legendX, lineHeight * 0.2F, lineHeight * 0.6F, lineHeight * 0.6F)
                    End Using
                    g.DrawString(mainData.results(i).name, baseFont, textBrush, legendX + lineHeight * 0.8F, 0)
                    ' Each legend entry takes a square, its gap and its measured name, so entries
                    ' follow one another without overlapping.
                    legendX += lineHeight * 1.2F + g.MeasureString(mainData.results(i).name, baseFont).Width
                Next
                ' The highest value over all groups gives every group the same scale while
                ' UsingScale is True.
                Dim maxValue As Double = 0
                For Each group As TTChartResults In subData
                    For Each r As TTChartResults.TTChartResult In group.results
                        maxValue = Math.Max(maxValue, r.x)
                    Next
                Next
                ' The legend keeps 1.5 lines at the top.
                Dim plot As New RectangleF(0, lineHeight * 1.5F, bmp.Width, bmp.Height - lineHeight * 1.5F)
                Dim groupWidth As Single = plot.Width / subData.Count
                For gi As Integer = 0 To subData.Count - 1
                    Dim group As TTChartResults = subData(gi)
                    ' Each group's bars use the middle 80% of its share, leaving 1.2 lines below
                    ' for its name. For example, a width of 600 with 3 groups gives a 200-wide
                    ' share and a slot from x 20, 160 wide.
                    Dim slot As New RectangleF(plot.X + gi * groupWidth + groupWidth * 0.1F, plot.Y, groupWidth * 0.8F, plot.Height - lineHeight * 1.2F)
                    Dim divisor As Double = If(UsingScale OrElse group.responseCount <= 0, maxValue, group.responseCount)
                    ' A group whose responseCount is 100 has values already in percent: divisor
                    ' 100 gives pct = x, so 37.4 with Percent shows "37%". Any other group shows x
                    ' as a number.
                    DrawBars(g, slot, group.results, Function(r) r.x, divisor, Function(r) FormatValue(r.x, If(group.responseCount = 100, 100, 0), group.responseCount = 100))
                    DrawCentered(g, group.name, textBrush, New RectangleF(slot.X, slot.Bottom, slot.Width, lineHeight * 1.2F))
                Next
            End Using
        End Using
        Return bmp
    End Function

    ''' <summary>The chart (or click) picture drawn over the question's picture, at the picture's size.</summary>
    Public Function MergeImages(ByVal background As Image, ByVal overlay As Image) As Image
        ' The new bitmap is the background's size and the overlay is stretched to it, so the
        ' background image itself is not changed.
        Dim bmp As New Bitmap(background.Width, background.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.DrawImage(background, 0, 0, background.Width, background.Height)
            If overlay IsNot Nothing Then g.DrawImage(overlay, 0, 0, background.Width, background.Height)
        End Using
        Return bmp
    End Function

    Private Sub DrawVertical(ByVal g As Graphics, ByVal area As RectangleF, ByVal results As TTChartResults)
        Dim lineHeight As Single = baseFont.GetHeight(g)
        ' Slots are sized for the larger of the result count and setsize, so a short set keeps the
        ' bar width of a full one. For example, 3 results, setsize 5 and width 500 give 100-wide
        ' slots and a 300-wide plot that starts at the left.
        Dim places As Integer = Math.Max(results.results.Count, results.setsize)
        Dim slotWidth As Single = area.Width / places
        ' The bottom 1.2 lines are kept for the labels under the axis.
        Dim plot As New RectangleF(area.X, area.Y, results.results.Count * slotWidth, area.Height - lineHeight * 1.2F)
        DrawBars(g, plot, results.results, Function(r) r.count, Divisor(results), Function(r) FormatValue(r.count, results.responseCount, ValueFormat <> ChartValueFormat.ShowCount))
        Using textBrush As New SolidBrush(ForeColor), axisPen As New Pen(ForeColor)
            g.DrawLine(axisPen, area.X, plot.Bottom, area.Right, plot.Bottom)
            For i As Integer = 0 To results.results.Count - 1
                DrawCentered(g, LabelOf(results.results(i)), textBrush, New RectangleF(area.X + i * slotWidth, plot.Bottom, slotWidth, lineHeight * 1.2F))
            Next
        End Using
    End Sub

    ' Bars side by side in the given box, each in an equal slot, its value written above it.
    Private Sub DrawBars(ByVal g As Graphics, ByVal box As RectangleF, ByVal items As List(Of TTChartResults.TTChartResult), ByVal valueOf As Func(Of TTChartResults.TTChartResult, Double), ByVal scaleTo As Double, ByVal textOf As Func(Of TTChartResults.TTChartResult, String))
        Dim lineHeight As Single = baseFont.GetHeight(g)
        Dim slotWidth As Single = box.Width / items.Count
        ' One line is kept above a full-height bar so that its value text still fits inside the
        ' box.
        Dim barTop As Single = box.Y + lineHeight
        Using textBrush As New SolidBrush(ForeColor)
            For i As Integer = 0 To items.Count - 1
                ' The height is the value's share of the scale (clamped to 0..1 by Fraction) times
                ' the space below that reserved line.
                Dim height As Single = CSng(Fraction(valueOf(items(i)), scaleTo) * (box.Bottom - barTop))
                ' The bar fills the middle 60% of its slot and grows up from the bottom.
                Dim bar As New RectangleF(box.X + i * slotWidth + slotWidth * 0.2F, box.Bottom - height, slotWidth * 0.6F, height)
                Using b As New SolidBrush(ColorAt(i))
                    g.FillRectangle(b, bar)
                End Using
                ' The value is written in the line just above the top of its own bar.
                DrawCentered(g, textOf(items(i)), textBrush, New RectangleF(box.X + i * slotWidth, bar.Y - lineHeight, slotWidth, lineHeight))
            Next
        End Using
    End Sub

    Private Sub DrawHorizontal(ByVal g As Graphics, ByVal area As RectangleF, ByVal results As TTChartResults, ByVal withLabels As Boolean)
        Dim places As Integer = Math.Max(results.results.Count, results.setsize)
        ' As in DrawVertical, rows are sized for max(count, setsize).
        Dim rowHeight As Single = area.Height / places
        Dim labelWidth As Single = 0
        If withLabels Then
            For Each r As TTChartResults.TTChartResult In results.results
                labelWidth = Math.Max(labelWidth, g.MeasureString(LabelOf(r), baseFont).Width)
            Next
            ' The label column is the widest label, but at most a third of the width.
            labelWidth = Math.Min(labelWidth, area.Width / 3)
        End If
        ' Space for the value text is measured from the widest percent ("100%" with the chosen
        ' decimals) plus one spare character.
        Dim valueWidth As Single = g.MeasureString(FormatValue(100, 100, True) & "0", baseFont).Width
        ' The bar gets what is left of the width; it is never negative.
        Dim barSpace As Single = Math.Max(0, area.Width - labelWidth - valueWidth)
        Dim divisorValue As Double = Divisor(results)
        Using textBrush As New SolidBrush(ForeColor), format As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            For i As Integer = 0 To results.results.Count - 1
                Dim r As TTChartResults.TTChartResult = results.results(i)
                Dim row As New RectangleF(area.X, area.Y + i * rowHeight, area.Width, rowHeight)
                ' The bar starts after the label column (at the left edge when there are no
                ' labels) and fills the middle 60% of the row's height.
                Dim bar As New RectangleF(row.X + labelWidth, row.Y + rowHeight * 0.2F, CSng(Fraction(r.count, divisorValue) * barSpace), rowHeight * 0.6F)
                Using b As New SolidBrush(ColorAt(i))
                    g.FillRectangle(b, bar)
                End Using
                If withLabels Then g.DrawString(LabelOf(r), baseFont, textBrush, New RectangleF(row.X, row.Y, labelWidth, rowHeight), format)
                ' The value is written right after the bar's end, so it moves with the bar's
                ' length.
                g.DrawString(FormatValue(r.count, results.responseCount, ValueFormat <> ChartValueFormat.ShowCount), baseFont, textBrush, New RectangleF(bar.Right, row.Y, valueWidth, rowHeight), format)
            Next
        End Using
    End Sub

    Private Sub DrawPie(ByVal g As Graphics, ByVal area As RectangleF, ByVal results As TTChartResults)
        Dim lineHeight As Single = baseFont.GetHeight(g)
        ' The pie fits the left half of the area, at 95% of the smaller of the height and half the
        ' width; the right half holds the legend.
        Dim diameter As Single = Math.Min(area.Height, area.Width / 2) * 0.95F
        Dim pie As New RectangleF(area.X + (area.Width / 2 - diameter) / 2, area.Y + (area.Height - diameter) / 2, diameter, diameter)
        Dim total As Double = 0
        For Each r As TTChartResults.TTChartResult In results.results
            ' Only positive counts add to the total.
            total += Math.Max(0, r.count)
        Next
        g.SmoothingMode = SmoothingMode.AntiAlias
        Using textBrush As New SolidBrush(ForeColor), outline As New Pen(ForeColor)
            ' With nothing to share out, only the circle's outline is drawn.
            If total = 0 Then g.DrawEllipse(outline, pie)
            ' GDI+ measures angles clockwise from 3 o'clock, so -90 starts the first slice at 12
            ' o'clock.
            Dim angle As Single = -90
            For i As Integer = 0 To results.results.Count - 1
                Dim r As TTChartResults.TTChartResult = results.results(i)
                Using b As New SolidBrush(ColorAt(i))
                    If total > 0 AndAlso r.count > 0 Then
                        ' Each slice gets its share of 360 degrees. For example, counts 3 and 1
                        ' give a total of 4 and sweeps of 270 and 90.
                        Dim sweep As Single = CSng(360 * r.count / total)
                        g.FillPie(b, pie.X, pie.Y, pie.Width, pie.Height, angle, sweep)
                        angle += sweep
                    End If
                    ' Legend on the right half: colour, label and value of each slice.
                    Dim y As Single = area.Y + i * lineHeight * 1.2F
                    g.FillRectangle(b, area.X + area.Width / 2, y + lineHeight * 0.2F, lineHeight * 0.6F, lineHeight * 0.6F)
                End Using
                g.DrawString(LabelOf(r) & "  " & FormatValue(r.count, results.responseCount, ValueFormat <> ChartValueFormat.ShowCount), baseFont, textBrush, area.X + area.Width / 2 + lineHeight, area.Y + i * lineHeight * 1.2F)
            Next
        End Using
    End Sub

    ' One bar across the width, split into a part per answer in proportion to its count.
    Private Sub DrawStacked(ByVal g As Graphics, ByVal area As RectangleF, ByVal results As TTChartResults)
        Dim total As Double = 0
        For Each r As TTChartResults.TTChartResult In results.results
            total += Math.Max(0, r.count)
        Next
        ' Without a positive total there is nothing to split, and the bitmap stays empty.
        If total = 0 Then Return
        ' The band takes the middle half of the area's height.
        Dim band As New RectangleF(area.X, area.Y + area.Height * 0.25F, area.Width, area.Height * 0.5F)
        Dim x As Single = band.X
        Using textBrush As New SolidBrush(ForeColor)
            For i As Integer = 0 To results.results.Count - 1
                Dim r As TTChartResults.TTChartResult = results.results(i)
                If r.count <= 0 Then Continue For
                ' A part's width is its share of the band. For example, counts 2 and 6 on a width
                ' of 400 give parts 100 and 300 wide, laid left to right.
                Dim part As New RectangleF(x, band.Y, CSng(band.Width * r.count / total), band.Height)
                Using b As New SolidBrush(ColorAt(i))
                    g.FillRectangle(b, part)
                End Using
                DrawCentered(g, LabelOf(r) & " " & FormatValue(r.count, results.responseCount, ValueFormat <> ChartValueFormat.ShowCount), textBrush, part)
                x = part.Right
            Next
        End Using
    End Sub

    Private Sub DrawHotSpot(ByVal g As Graphics, ByVal area As RectangleF)
        g.SmoothingMode = SmoothingMode.AntiAlias
        If correctAreas IsNot Nothing Then
            Using fill As New SolidBrush(Color.FromArgb(80, Color.LimeGreen)), edge As New Pen(Color.Green, 2)
                For Each r As RectangleF In correctAreas
                    ' The stored fractions are scaled to the area, so one set of areas fits any
                    ' chart size.
                    Dim scaled As New RectangleF(r.X * area.Width, r.Y * area.Height, r.Width * area.Width, r.Height * area.Height)
                    g.FillRectangle(fill, scaled)
                    g.DrawRectangle(edge, scaled.X, scaled.Y, scaled.Width, scaled.Height)
                Next
            End Using
        End If
        ' The dot radius is 1/60 of the shorter side, but at least 3 pixels.
        Dim radius As Single = Math.Max(3, Math.Min(area.Width, area.Height) / 60)
        DrawPoints(g, area, otherPoints, Color.DodgerBlue, radius)
        DrawPoints(g, area, incorrectPoints, Color.Red, radius)
        ' Correct clicks are drawn last, so they lie on top where dots overlap.
        DrawPoints(g, area, correctPoints, Color.LimeGreen, radius)
    End Sub

    Private Shared Sub DrawPoints(ByVal g As Graphics, ByVal area As RectangleF, ByVal points As List(Of PointF), ByVal fillColor As Color, ByVal radius As Single)
        If points Is Nothing Then Return
        Using fill As New SolidBrush(fillColor), edge As New Pen(Color.Black)
            For Each p As PointF In points
                Dim dot As New RectangleF(p.X * area.Width - radius, p.Y * area.Height - radius, radius * 2, radius * 2)
                g.FillEllipse(fill, dot)
                g.DrawEllipse(edge, dot)
            Next
        End Using
    End Sub

    ' What the bars are measured against: the highest value when scaling, else the divisor of the percentages.
    Private Function Divisor(ByVal results As TTChartResults) As Double
        ' Starts from results.highest and is raised by any larger count.
        Dim maxCount As Double = results.highest
        For Each r As TTChartResults.TTChartResult In results.results
            maxCount = Math.Max(maxCount, r.count)
        Next
        ' Without scaling, bars show their share of responseCount. For example, with responseCount
        ' 40 a count of 10 fills a quarter of the height. A responseCount of zero or less falls
        ' back to the highest value.
        If UsingScale OrElse results.responseCount <= 0 Then Return maxCount
        Return results.responseCount
    End Function

    Private Shared Function Fraction(ByVal value As Double, ByVal scaleTo As Double) As Double
        ' A scale of zero or less, or a value of zero or less, gives no bar instead of a division
        ' by zero; a value above the scale is cut at full size.
        If scaleTo <= 0 OrElse value <= 0 Then Return 0
        Return Math.Min(1, value / scaleTo)
    End Function

    ' Count, or percent of the divisor with the decimals ValueFormat asks for; a value given in percent (divisor 100) is written as it is.
    Private Function FormatValue(ByVal value As Double, ByVal divisorValue As Double, ByVal asPercent As Boolean) As String
        ' "0.##" writes up to two decimals and drops trailing zeros.
        If Not asPercent Then Return value.ToString("0.##")
        ' For example, value 7, divisor 20 and OnePercetDec give "35.0%". A divisor of zero or
        ' less writes 0.
        Dim pct As Double = If(divisorValue > 0, 100 * value / divisorValue, 0)
        Select Case ValueFormat
            Case ChartValueFormat.OnePercetDec
                Return pct.ToString("0.0") & "%"
            Case ChartValueFormat.TwoPercentDec
                Return pct.ToString("0.00") & "%"
            Case Else
                Return pct.ToString("0") & "%"
        End Select
    End Function

    Private Function LabelOf(ByVal r As TTChartResults.TTChartResult) As String
        Return If(UseBullets, r.label, r.name)
    End Function

    Private Function ColorAt(ByVal index As Integer) As Color
        ' With no colours set, every bar is drawn RoyalBlue.
        If Colors Is Nothing OrElse Colors.Length = 0 Then Return Color.RoyalBlue
        Return Colors(index Mod Colors.Length)
    End Function

    Private Sub DrawCentered(ByVal g As Graphics, ByVal text As String, ByVal brush As Brush, ByVal box As RectangleF)
        ' The text stays on one line, centred in the box, and is cut with an ellipsis when it does
        ' not fit.
        Using format As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            g.DrawString(text, baseFont, brush, box, format)
        End Using
    End Sub

End Class
