' Paints two data series as paired bars in one chart on the results form, using the form's series
' arrays, divisors, axis labels and chart settings. DrawDualCharts takes a paint event's Graphics
' and works in stages. It finds each series' maximum and builds the value labels, then fits bar
' width, gaps and the size of the rotated axis labels into the panel, and scales bar heights. It
' then draws the baseline or floor box, the bars, the axis labels and the value labels. Bars and
' value labels are drawn only when bFlip is set, and right-to-left layout mirrors X coordinates
' against the panel width.
Partial Public Class frmResults
    Inherits System.Windows.Forms.Form
    Implements TTPollingController.ITTPollingViewer, TTPollingController.ITTSessionViewer

#Region "Private members"
    'Toggles the image in the chart
    'Keep the zero point location for later calculations

#End Region


#Region " Double Charting "

    ''' <summary>
    ''' Draws the primary and secondary charts for a side-by-side comparison
    ''' </summary>
    Public Sub DrawDualCharts(ByVal e As PaintEventArgs)
        Dim oLabelFont As Font = m_Settings.TableFont
        Dim oTempColors As Color() = { _
           m_Settings.AWChartColors(0), m_Settings.AWChartColors(1), _
           m_Settings.AWChartColors(2), m_Settings.AWChartColors(3), _
           m_Settings.AWChartColors(4), m_Settings.AWChartColors(5), _
           m_Settings.AWChartColors(6), m_Settings.AWChartColors(7), _
           m_Settings.AWChartColors(8), m_Settings.AWChartColors(9)}
        'Usually the top of the bar is the data value
        Dim bTopIsDataValue As Boolean = False
        ' The TH chart type switches the layout to a style drawn in depth: a shaded floor box, an
        ' fX of 35, and bars narrowed to leave room for their depth. Every other type draws flat
        ' bars on a single baseline.
        If m_Settings.AWChartType = TTChart.ITTChartSettings.TTChartType.TH Then
            bTopIsDataValue = True
        End If
        'Declare drawing component
        Dim oGraphPath As System.Drawing.Drawing2D.GraphicsPath
        oGraphPath = New System.Drawing.Drawing2D.GraphicsPath()

        'How many elements are there?
        Dim i As Integer
        Dim bDrawAxisLabels As Boolean = True
        Dim bDrawBox As Boolean = True

        'i used as loop variable
        Dim dMaxDataValue As Double = 0
        Dim dMaxDataValue2 As Double = 0
        Dim dMaxCombined As Double

        Dim fBarDataValue As Double
        Dim fMaxBarDataValue As Double
        Dim oLabelSize As New SizeF
        Dim oBarRect As Rectangle

        ' dZ is the category count, taken from the longer of the two series, so the shorter series
        ' simply has no bar or label for the extra categories.
        Dim dZ As Object = m_oElements.Length
        dZ = IIf(m_oElements.Length < m_oElements2.Length, m_oElements2.Length, m_oElements.Length)

        ' One pass finds each series' own maximum; a series whose values are all at or below zero
        ' keeps a maximum of 0, which later leaves its height multiplier at zero.
        For i = 0 To dZ - 1
            If i < m_oElements.Length Then
                fBarDataValue = m_oElements(i)
                If fBarDataValue > dMaxDataValue Then dMaxDataValue = fBarDataValue
            End If
            If i < m_oElements2.Length Then
                fBarDataValue = m_oElements2(i)
                If fBarDataValue > dMaxDataValue2 Then dMaxDataValue2 = fBarDataValue
            End If
        Next

        ' The combined maximum is passed to both label calls so both series are formatted against
        ' the same upper value; for COUNT it also sets one shared vertical scale.
        dMaxCombined = IIf(dMaxDataValue > dMaxDataValue2, dMaxDataValue, dMaxDataValue2)

        Dim sDataLabels As String() = New String(m_oElements.Length - 1) {}
        Dim sDataLabels2 As String() = New String(m_oElements2.Length - 1) {}
        'Turn the values into strings
        DetermineDataLabels(sDataLabels, m_oElements, dMaxCombined, m_oDivisor)
        DetermineDataLabels(sDataLabels2, m_oElements2, dMaxCombined, m_oDivisor2)

        Dim oZeroP As New Point
        Dim oZeroP2 As New Point

        'get height and width of chart
        Dim iWidth As Double = Me.Width - 75
        Dim iHeight As Double = pnlChart.Height
        Dim fX As Double

        If bTopIsDataValue Then
            iHeight = iHeight - btnToggle.Height
        Else
            iHeight = iHeight - btnToggle.Height - 20
        End If

        If bTopIsDataValue Then
            fX = 35
            fMaxBarDataValue = 0.333333
            bDrawBox = True
        Else
            fX = 0
            bDrawBox = False
        End If

        ' With no categories nothing is drawn; the path is disposed here because the disposal at
        ' the end of the method is skipped.
        If dZ < 1 Then oGraphPath.Dispose() : Exit Sub

        'Add check to make sure doesn't disappear
        If iWidth < 100 Then iWidth = 100
        ' These minimums keep the chart from collapsing on a small form; the steps below can still
        ' shrink both sizes further.
        If iHeight < 325 Then iHeight = 325

        ' With bFlip the origin starts near the bottom of the usable height; right-to-left layout
        ' starts it 50 pixels in rather than 5, because X values are later mirrored as panel width
        ' minus X.
        If bFlip Then
            If common.m_bRightToLeft Then
                oZeroP = New Point(50, iHeight - 5)
            Else
                oZeroP = New Point(5, iHeight - 5)
            End If
            oZeroP2 = oZeroPoint
        Else
            oZeroP = New Point(5, 5)
            oZeroP2 = oZeroPoint
        End If

        'Leave some space for the scale.
        iWidth = iWidth - 30
        iHeight = iHeight - 5
        'set bar width and spacing
        Dim dBar_Width As Double = 0 'declare bar_width
        Dim dBar_Width2 As Double
        Dim dBar_Spacing As Double = 0
        If dBar_Width = 0 Then
            If bTopIsDataValue Then
                ' fMaxBarDataValue is 0.333333, so (1+f)/f is 4 and a quarter of the width is
                ' removed. Example: iWidth 800 and 4 categories give 800*0.85/8 = 85, then 85 -
                ' 21.25 = 63.75; a non-TH chart gets 800*0.8/8 = 80. The cap at 15% of the primary
                ' screen's working width stops bars growing wide when there are few categories.
                dBar_Width = iWidth * 0.85 / (dZ * 2)
                dBar_Width = dBar_Width - dBar_Width / ((1 + fMaxBarDataValue) / fMaxBarDataValue)
            Else
                dBar_Width = iWidth * 0.8 / (dZ * 2)
            End If
            If dBar_Width > (Screen.PrimaryScreen.WorkingArea.Width * 0.15) Then
                dBar_Width = Screen.PrimaryScreen.WorkingArea.Width * 0.15
            End If
        End If

        If bTopIsDataValue Then
            ' The depth dBar_Width2 is a third of the bar width; the width budget loses the X
            ' extent of oZeroPoint translated by fX and that depth, and then gains 2.
            dBar_Width2 = dBar_Width * fMaxBarDataValue
            iWidth = iWidth - Math.Abs(TranslatePoint(oZeroPoint, fX, dBar_Width2).X) + 2
        End If

        ' Leftover width is split evenly into one gap per bar slot, two slots per category.
        ' Example: 800 wide with 4 categories of 80-pixel bars gives (800 - 640) / 8 = 20. When
        ' the bars fill or overflow the width, spacing stays 0.
        If dZ * 2 * dBar_Width < iWidth Then
            dBar_Spacing = (iWidth - (dZ * 2 * dBar_Width)) / (dZ * 2)
        End If

        Dim dLabel_Height As Double
        Dim dLabel_Width As Double
        Dim dValueLabel_Height As Double
        Dim dValueLabel_Width As Double

        'get max Height AndAlso Width Of data Label
        Dim dYLabel_Space As Double
        Dim dXLabel_Space As Double
        Dim oFirstPoint As New Point
        Dim dSpacing As Double
        'First pass: get maximum length of values
        For i = 0 To dZ - 1
            ' Only labels for existing categories are measured; a category without a label leaves
            ' the maxima unchanged. Padding of 25 and 60 pixels is added afterwards.
            If i < m_oAxisLabels.Length Then
                oLabelSize = e.Graphics.MeasureString(m_oAxisLabels(i), oLabelFont)
                If oLabelSize.Width > dLabel_Width Then
                    dLabel_Width = oLabelSize.Width
                End If
                If oLabelSize.Height > dLabel_Height Then
                    dLabel_Height = oLabelSize.Height
                End If
            End If
        Next
        dLabel_Height = dLabel_Height + 25
        dLabel_Width = dLabel_Width + 60

        If bDrawAxisLabels Then
            'set points of acute triangle
            dXLabel_Space = Math.Sqrt(dLabel_Height ^ 2 / 2)
            If common.m_bRightToLeft Then
                oFirstPoint = TranslatePoint(oZeroPoint, 90, dLabel_Width)
            Else
                oFirstPoint = TranslatePoint(oZeroPoint, 45, dLabel_Width)
            End If
            If bFlip Then
                oFirstPoint.Y = oFirstPoint.Y - dXLabel_Space
            Else
                oFirstPoint.Y = oFirstPoint.Y + dXLabel_Space
            End If
            oFirstPoint.X = oFirstPoint.X + dXLabel_Space

            'Shorten the width of the labels if the chart is too small.
            Do While (Math.Abs(oFirstPoint.Y) > iHeight * 0.5) AndAlso (dLabel_Width > 0)
                dLabel_Width -= 1
                If common.m_bRightToLeft Then
                    oFirstPoint = TranslatePoint(oZeroPoint, 90, dLabel_Width)
                Else
                    oFirstPoint = TranslatePoint(oZeroPoint, 45, dLabel_Width)
                End If
                If bFlip Then
                    oFirstPoint.Y = oFirstPoint.Y - dXLabel_Space
                Else
                    oFirstPoint.Y = oFirstPoint.Y + dXLabel_Space
                End If
                oFirstPoint.X = oFirstPoint.X + dXLabel_Space
            Loop

            'get longest data label
            dSpacing = dBar_Width + xTranslationForAngle(fX, dBar_Width2) / 2 - oFirstPoint.X

            ' If the first label anchor would fall left of the panel, the gaps absorb the
            ' shortfall first. Spacing is recomputed with the negative offset added and floored at
            ' 0. The origin then moves right, and the width shrinks, by the gap removed across all
            ' 2*dZ slots.
            If oZeroP.X + dSpacing + dBar_Spacing < 0 And dBar_Spacing > 0 Then
                Dim dOldBar_Spacing As Double = dBar_Spacing
                dBar_Spacing = ((iWidth - (dZ * 2 * dBar_Width)) + dSpacing + dBar_Spacing) / (dZ * 2)
                If dBar_Spacing < 0 Then dBar_Spacing = 0 'Shouldn't have a negative space between bars

                'calculate new width of box
                iWidth = iWidth - (dZ * 2) * (dOldBar_Spacing - dBar_Spacing)
                oZeroP.X = oZeroP.X + (dZ * 2) * (dOldBar_Spacing - dBar_Spacing)
            End If

            ' Any shortfall left once the gaps are used up comes out of the label width, one pixel
            ' per step, with the anchor recomputed each time.
            Do While oZeroP.X + dSpacing + dBar_Spacing < 0 AndAlso dLabel_Width > 0
                dLabel_Width = dLabel_Width - 1
                If common.m_bRightToLeft Then
                    oFirstPoint = TranslatePoint(oZeroPoint, 90, dLabel_Width)
                Else
                    oFirstPoint = TranslatePoint(oZeroPoint, 45, dLabel_Width)
                End If
                If bFlip Then
                    oFirstPoint.Y = oFirstPoint.Y - dXLabel_Space
                Else
                    oFirstPoint.Y = oFirstPoint.Y + dXLabel_Space
                End If
                oFirstPoint.X = oFirstPoint.X + dXLabel_Space

                dSpacing = dBar_Width + xTranslationForAngle(fX, dBar_Width2) / 2 - oFirstPoint.X
            Loop

            ' The labels' vertical reach is taken from the plotting height and the origin is moved
            ' by it; with bFlip the height uses the absolute value, since the reach may be
            ' negative.
            If bFlip Then
                iHeight = iHeight - Math.Abs(oFirstPoint.Y)
                oZeroP.Y = oZeroP.Y + oFirstPoint.Y
            Else
                iHeight = iHeight - oFirstPoint.Y
                oZeroP.Y = oZeroP.Y + oFirstPoint.Y
            End If
        Else
            'set up label and coordinate values
            iHeight = iHeight - dLabel_Height 'save room for labels
            If bFlip Then
                oZeroP.Y = oZeroP.Y - dLabel_Height 'make room for labels
            Else
                oZeroP.Y = oZeroP.Y + dLabel_Height 'make room for labels
            End If

            If bTopIsDataValue Then ' yea I know, this is stupid. Whatever.
                dSpacing = dBar_Width + xTranslationForAngle(fX, dBar_Width2) + dBar_Spacing * 0.5
            Else
                dSpacing = dBar_Width + xTranslationForAngle(fX, dBar_Width2) + dBar_Spacing
            End If
        End If

        Dim iMaxLabelLength As Integer = 0
        Dim sValueLabel As String

        ' Only the primary series' labels decide how much width is reserved for value labels; the
        ' second series' labels are not measured here.
        For i = 0 To sDataLabels.Length - 1
            sValueLabel = sDataLabels(i)
            If sValueLabel.Length > iMaxLabelLength Then
                iMaxLabelLength = sValueLabel.Length
            End If
        Next

        ' The reserved width is measured from a run of zeros as long as the longest label, capped
        ' at six. A longest length of 0 falls to Case Else and also reserves six, and edit mode
        ' reserves a single digit.
        Select Case iMaxLabelLength
            Case 1
                sValueLabel = "0"
            Case 2
                sValueLabel = "00"
            Case 3
                sValueLabel = "000"
            Case 4
                sValueLabel = "0000"
            Case 5
                sValueLabel = "00000"
            Case Else
                sValueLabel = "000000"
        End Select

        If m_bEditMode Then
            sValueLabel = "0"
        End If


        ' Each listed format measures the same string; a format not listed here leaves oLabelSize
        ' holding the last axis-label measurement.
        Select Case m_Settings.AWChartValueFormat

            Case TTChart.ITTChartSettings.DataValueFormat.COUNT
                oLabelSize = e.Graphics.MeasureString(sValueLabel, oLabelFont)

            Case TTChart.ITTChartSettings.DataValueFormat.NONE
                oLabelSize = e.Graphics.MeasureString(sValueLabel, oLabelFont)

            Case TTChart.ITTChartSettings.DataValueFormat.PERCENT
                oLabelSize = e.Graphics.MeasureString(sValueLabel, oLabelFont)

            Case TTChart.ITTChartSettings.DataValueFormat.SCORE
                oLabelSize = e.Graphics.MeasureString(sValueLabel, oLabelFont)
        End Select


        dValueLabel_Width = oLabelSize.Width
        dValueLabel_Height = oLabelSize.Height

        ' Height for the value labels is reserved at twice their measured height.
        iHeight = iHeight - 2 * Math.Abs(dValueLabel_Height)

        'Find the center
        dYLabel_Space = (dBar_Width + xTranslationForAngle(fX, dBar_Width2)) / 2 - dValueLabel_Width / 2
        If bTopIsDataValue Then
            Select Case m_Settings.AWChartValueFormat
                Case TTChart.ITTChartSettings.DataValueFormat.COUNT
                    dYLabel_Space = dYLabel_Space - 5
                Case TTChart.ITTChartSettings.DataValueFormat.NONE
                Case TTChart.ITTChartSettings.DataValueFormat.PERCENT
                Case TTChart.ITTChartSettings.DataValueFormat.SCORE
            End Select
        Else
            Select Case m_Settings.AWChartValueFormat
                Case TTChart.ITTChartSettings.DataValueFormat.COUNT
                    dYLabel_Space = dYLabel_Space - 10
                Case TTChart.ITTChartSettings.DataValueFormat.NONE
                    dYLabel_Space = dYLabel_Space - 15
                Case TTChart.ITTChartSettings.DataValueFormat.PERCENT
                    If common.m_bRightToLeft Then
                        dYLabel_Space = dYLabel_Space - 10
                    End If
                Case TTChart.ITTChartSettings.DataValueFormat.SCORE
                    dYLabel_Space = dYLabel_Space - 15
            End Select

        End If

        Dim iExtraCategories As Integer
        If dZ > 1 Then
            iExtraCategories = dZ - 1
        Else
            iExtraCategories = 0
        End If

        ' With dZ of at least 1 this equals 2*dZ*(bar width + spacing). Example: 4 categories,
        ' 80-pixel bars and 20-pixel gaps give 640 + 40 + 120 = 800, the full span of bar slots
        ' and gaps.
        Dim iGridWidth As Double = dBar_Width * 2 * dZ + dBar_Spacing * 2 + (iExtraCategories * 2) * dBar_Spacing
        If bTopIsDataValue Then
            iHeight = iHeight - Math.Abs(yTranslationForAngle(fX, dBar_Width2) + 2)
        Else
            iHeight = iHeight - 2
        End If
        'check for an invalid score AndAlso set to zero
        If iHeight < 0 Then iHeight = 0

        Dim dHeight_Multiplier As Double = 0
        Dim dHeight_Multiplier2 As Double = 0
        ' COUNT puts both series on one scale. Other formats compare each series' maximum divided
        ' by its divisor, and the larger one fills the full height. Example with height 300: max
        ' 50 over divisor 100 is 0.5, and max 30 over divisor 40 is 0.75. That gives multiplier2 =
        ' 10 and multiplier1 = 300*(0.5/0.75)/50 = 4, so the tallest bars reach 300 and 200. A
        ' series whose maximum is 0 keeps multiplier 0.
        If dMaxCombined > 0 Then
            If m_Settings.AWChartValueFormat = TTChart.ITTChartSettings.DataValueFormat.COUNT Then
                dHeight_Multiplier = iHeight / dMaxCombined
                dHeight_Multiplier2 = iHeight / dMaxCombined
            Else
                Dim dScaledMax As Double
                Dim dScaledMax2 As Double

                dScaledMax = dMaxDataValue / m_oDivisor
                dScaledMax2 = dMaxDataValue2 / m_oDivisor2

                If dScaledMax > dScaledMax2 OrElse dMaxDataValue2 = 0 Then
                    dHeight_Multiplier = iHeight / dMaxDataValue
                    If dMaxDataValue2 > 0 Then dHeight_Multiplier2 = (iHeight * (dScaledMax2 / dScaledMax)) / dMaxDataValue2
                Else
                    dHeight_Multiplier2 = iHeight / dMaxDataValue2
                    If dMaxDataValue > 0 Then dHeight_Multiplier = (iHeight * (dScaledMax / dScaledMax2)) / dMaxDataValue
                End If

            End If
        Else
            dHeight_Multiplier = 0
        End If

        ' oZeroP2 is the back corner of the floor: the origin translated by fX and by the depth
        ' plus 4.
        oZeroP2 = TranslatePoint(oZeroP, fX, dBar_Width2 + 4)
        ' TH outlines a floor made of the front baseline, the back baseline and the edge joining
        ' them, with a 2-pixel black pen, then fills it light gray; other types draw only the
        ' baseline. Right-to-left layout mirrors X as panel width minus X.
        If bDrawBox Then
            If common.m_bRightToLeft Then
                If bTopIsDataValue Then
                    oGraphPath.AddLine(New Point(Me.pnlChart.Width - oZeroP.X, oZeroP.Y), New Point(Me.pnlChart.Width - (oZeroP.X + iGridWidth), oZeroP.Y)) 'line spanning to right hand side of area
                    oGraphPath.AddLine(New Point(Me.pnlChart.Width - (oZeroP2.X + iGridWidth), oZeroP2.Y), New Point(Me.pnlChart.Width - oZeroP2.X, oZeroP2.Y))
                    oGraphPath.AddLine(New Point(Me.pnlChart.Width - oZeroP.X, oZeroP.Y), New Point(Me.pnlChart.Width - oZeroP2.X, oZeroP2.Y))
                    Dim oPen As New Pen(Color.Black, 2)
                    e.Graphics.DrawPath(oPen, oGraphPath)
                    oPen.Dispose()
                    Dim oSBrush As Brush = New SolidBrush(Color.LightGray)
                    e.Graphics.FillPath(oSBrush, oGraphPath)
                    oSBrush.Dispose()
                Else
                    oGraphPath.AddLine(oZeroP, New Point(Me.pnlChart.Width - (oZeroP.X + iGridWidth), oZeroP.Y)) 'line spanning to right hand side of area
                    Dim oPen As New Pen(Color.Black, 2)
                    e.Graphics.DrawPath(oPen, oGraphPath)
                    oPen.Dispose()
                End If
            Else
                If bTopIsDataValue Then
                    oGraphPath.AddLine(oZeroP, New Point(oZeroP.X + iGridWidth, oZeroP.Y))
                    oGraphPath.AddLine(New Point(oZeroP2.X + iGridWidth, oZeroP2.Y), oZeroP2)
                    oGraphPath.AddLine(oZeroP, oZeroP2)
                    Dim oPen As New Pen(Color.Black, 2)
                    e.Graphics.DrawPath(oPen, oGraphPath)
                    oPen.Dispose()
                    Dim oSBrush As Brush = New SolidBrush(Color.LightGray)
                    e.Graphics.FillPath(oSBrush, oGraphPath)
                    oSBrush.Dispose()
                Else
                    oGraphPath.AddLine(oZeroP, New Point(oZeroP.X + iGridWidth, oZeroP.Y))
                    Dim oPen As New Pen(Color.Black, 2)
                    e.Graphics.DrawPath(oPen, oGraphPath)
                    oPen.Dispose()
                End If

            End If
        End If

        ' oSeriesPaths is emptied and refilled on each paint, so it holds only the rectangles from
        ' the latest layout.
        oSeriesPaths.Clear()


        ' Each category owns two adjacent slots: the second series in blue in the first slot and
        ' the primary series in red one bar width further on. Example with origin X 5, bar 80 and
        ' gap 20: category 1 starts at 5 + 160 + 40 + 20 = 225, and its red bar at 305.
        For i = 0 To dZ - 1
            If bFlip Then
                Dim dBarHeight As Double = 0
                Dim dPerim As Double = dBar_Width
                Dim fBarPointX As Double

                fBarPointX = oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing
                Dim dBarPoint As New Point(fBarPointX, oZeroP.Y - 1)

                'ponder this for a moment... Still don't really get it.
                If i < m_oElements2.Length Then
                    dBarHeight = m_oElements2(i) * dHeight_Multiplier2
                    oBarRect = DrawBarChart(dBarHeight, dPerim, Color.Blue, dBarPoint, fX, dBar_Width2, e)
                End If
                If i < m_oElements.Length Then
                    dBarPoint.X = dBarPoint.X + dBar_Width
                    dBarHeight = m_oElements(i) * dHeight_Multiplier
                    oBarRect = DrawBarChart(dBarHeight, dPerim, Color.Red, dBarPoint, fX, dBar_Width2, e)
                End If
                ' The rectangle stored per category is the last one drawn: the primary bar when it
                ' exists, otherwise the second series' bar. Because dZ is the longer length, every
                ' category has at least one bar.
                oSeriesPaths.Add(oBarRect)
            End If
        Next

        If bFlip Then
            If bTopIsDataValue Then
                iHeight = iHeight - Math.Abs(yTranslationForAngle(fX, dBar_Width2)) + 2 'give a little room
            Else
                iHeight = iHeight + 2
            End If
        Else
            If bTopIsDataValue Then
                iHeight = iHeight + Math.Abs(yTranslationForAngle(fX, dBar_Width2)) + 2 'give a little room
            Else
                iHeight = iHeight + 2
            End If
        End If


        If bDrawAxisLabels Then
            Dim sfRotation As New System.Drawing.Drawing2D.Matrix

            If common.m_bRightToLeft Then
                ' oFirstPoint is recomputed from the final label width, this time without the
                ' triangle offsets, to place the labels.
                oFirstPoint = TranslatePoint(oZeroPoint, 90, dLabel_Width)
            Else
                oFirstPoint = TranslatePoint(oZeroPoint, 45, dLabel_Width)
            End If

            If bFlip Then
                oZeroP.Y = oZeroP.Y - oFirstPoint.Y
            End If

            ' Both directions far-align text in its rectangle. Left-to-right adds NoWrap so each
            ' label stays on one line, while right-to-left sets the text direction instead.
            Dim oLabelFormat As System.Drawing.StringFormat
            If common.m_bRightToLeft Then
                oLabelFormat = New System.Drawing.StringFormat(StringFormatFlags.DirectionRightToLeft)
                oLabelFormat.Alignment = StringAlignment.Far
                oLabelFormat.LineAlignment = StringAlignment.Near
            Else
                oLabelFormat = New System.Drawing.StringFormat(StringFormatFlags.NoWrap)
                oLabelFormat.Alignment = StringAlignment.Far
                oLabelFormat.LineAlignment = StringAlignment.Near
            End If

            ' Labels loop over every axis label rather than over dZ. TH layout gives each label
            ' rectangle the full label height, other types half of it.
            If bTopIsDataValue Then
                'draw axis labels
                If common.m_bRightToLeft Then
                    For i = 0 To m_oAxisLabels.Length - 1
                        ' The path and matrix are shared across labels, so both are reset first;
                        ' otherwise earlier glyphs and rotations would build up. Each label is
                        ' laid into an unrotated rectangle at its bar's anchor and then rotated
                        ' about that corner, +45 degrees when mirrored and -45 otherwise.
                        oGraphPath.Reset()
                        sfRotation.Reset()
                        Dim oRect As New RectangleF(Me.pnlChart.Width - (oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dSpacing + dXLabel_Space), oZeroP.Y + oFirstPoint.Y, dLabel_Width, dLabel_Height)
                        oGraphPath.AddString(m_oAxisLabels(i), oLabelFont.FontFamily, oLabelFont.Style, oLabelFont.Size, oRect, oLabelFormat)
                        sfRotation.RotateAt(45, New Point(Me.pnlChart.Width - (oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dSpacing + dXLabel_Space), oZeroP.Y + oFirstPoint.Y))
                        oGraphPath.Transform(sfRotation)
                        e.Graphics.FillPath(Brushes.Black, oGraphPath)
                    Next
                Else
                    For i = 0 To m_oAxisLabels.Length - 1
                        oGraphPath.Reset()
                        sfRotation.Reset()
                        Dim oRect As New RectangleF(oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dSpacing + dXLabel_Space, oZeroP.Y, dLabel_Width, dLabel_Height)
                        oGraphPath.AddString(m_oAxisLabels(i), oLabelFont.FontFamily, oLabelFont.Style, oLabelFont.Size, oRect, oLabelFormat)
                        sfRotation.RotateAt(-45, New Point(oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dSpacing + dXLabel_Space, oZeroP.Y))
                        oGraphPath.Transform(sfRotation)
                        e.Graphics.FillPath(Brushes.Black, oGraphPath)

                    Next
                End If
            Else
                If common.m_bRightToLeft Then
                    For i = 0 To m_oAxisLabels.Length - 1
                        oGraphPath.Reset()
                        sfRotation.Reset()

                        Dim oRect As New RectangleF(Me.pnlChart.Width - (oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dSpacing + dXLabel_Space), oZeroP.Y + oFirstPoint.Y, dLabel_Width, dLabel_Height / 2)
                        oGraphPath.AddString(m_oAxisLabels(i), oLabelFont.FontFamily, oLabelFont.Style, oLabelFont.Size, oRect, oLabelFormat)
                        sfRotation.RotateAt(45, New Point(Me.pnlChart.Width - (oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dSpacing + dXLabel_Space), oZeroP.Y + oFirstPoint.Y))
                        oGraphPath.Transform(sfRotation)
                        e.Graphics.FillPath(Brushes.Black, oGraphPath)
                    Next
                Else
                    For i = 0 To m_oAxisLabels.Length - 1
                        oGraphPath.Reset()
                        sfRotation.Reset()
                        Dim oRect As New RectangleF(oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dSpacing + dXLabel_Space, oZeroP.Y, dLabel_Width, dLabel_Height / 2)
                        oGraphPath.AddString(m_oAxisLabels(i), oLabelFont.FontFamily, oLabelFont.Style, oLabelFont.Size, oRect, oLabelFormat)
                        sfRotation.RotateAt(-45, New Point(oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dSpacing + dXLabel_Space, oZeroP.Y))
                        oGraphPath.Transform(sfRotation)

                        e.Graphics.FillPath(Brushes.Black, oGraphPath)
                    Next
                End If
            End If
            ' The label reach is added back to the origin, and the next step lifts it by one
            ' value-label height so the value text sits above the bar tops.
            oZeroP.Y = oZeroP.Y + oFirstPoint.Y
            sfRotation.Dispose()
            oLabelFormat.Dispose()
        End If
        oZeroP.Y = oZeroP.Y - dValueLabel_Height

        'Draw scale labels with dHeight_Multiplier
        lblChartToggle.Visible = False

        'draw score/vote box AndAlso line graph
        For i = 0 To dZ - 1
            If bFlip Then
                If common.m_bRightToLeft Then
                    If i < sDataLabels.Length Then e.Graphics.DrawString(sDataLabels(i), oLabelFont, Brushes.Black, Me.pnlChart.Width - (oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dYLabel_Space + 10) - e.Graphics.MeasureString(sDataLabels(i), oLabelFont).Width - dBar_Width, oZeroP.Y - (m_oElements(i) * dHeight_Multiplier) + yTranslationForAngle(fX, dBar_Width2) - 1)
                    If i < sDataLabels2.Length Then e.Graphics.DrawString(sDataLabels2(i), oLabelFont, Brushes.Black, Me.pnlChart.Width - (oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dYLabel_Space + 10) - e.Graphics.MeasureString(sDataLabels2(i), oLabelFont).Width, oZeroP.Y - (m_oElements2(i) * dHeight_Multiplier2) + yTranslationForAngle(fX, dBar_Width2) - 1)
                Else
                    If i < sDataLabels.Length Then e.Graphics.DrawString(sDataLabels(i), oLabelFont, Brushes.Black, oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dYLabel_Space + 10 + dBar_Width, oZeroP.Y - (m_oElements(i) * dHeight_Multiplier) + yTranslationForAngle(fX, dBar_Width2) - 1)
                    If i < sDataLabels2.Length Then e.Graphics.DrawString(sDataLabels2(i), oLabelFont, Brushes.Black, oZeroP.X + i * 2 * dBar_Width + i * 2 * dBar_Spacing + dBar_Spacing + dYLabel_Space + 10, oZeroP.Y - (m_oElements2(i) * dHeight_Multiplier2) + yTranslationForAngle(fX, dBar_Width2) - 1)
                End If
            End If
        Next
        ' The path is disposed only after its last use, the axis-label drawing above.
        oGraphPath.Dispose()

    End Sub
#End Region


End Class
