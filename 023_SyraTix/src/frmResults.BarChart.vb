' Draws the results bar chart for the paint event it is given. It first turns each entry of
' m_oElements into a padded value label, either a raw number or a share of m_oDivisor. It then
' sizes the plotting area from the optional panel or from the form and pnlChart, and derives bar
' width, gaps and a pixel-per-unit multiplier. Next it draws the baseline, or a grey floor when
' the chart type is Bar3D, and hands each bar to DrawBarChart, keeping the returned rectangles in
' oSeriesPaths. Last it draws 45-degree axis labels and the value texts, or edit-mode symbols,
' above the bars. Bars and texts are drawn only while bFlip is True, and m_bRightToLeft mirrors x
' positions across pnlChart.Width.
#Region "Compile Options"

Option Explicit On

#End Region

Imports Turning.Anywhere.Common
Imports Lorvonia.TTSessionLibrary
Imports System.Math

Imports TTResponseWare.Models

Partial Public Class frmResults
	Inherits System.Windows.Forms.Form
	Implements TTPollingController.ITTPollingViewer, TTPollingController.ITTSessionViewer

#Region "Declarations - Version 8.0"

	''' <summary>
	''' Paints into e.Graphics. When panel is supplied, its width and height bound the chart.
	''' Otherwise the form width and the pnlChart height are used. Right-to-left mirroring always
	''' uses pnlChart.Width, whichever source sized the chart.
	''' </summary>
	Public Sub DrawRect(ByRef e As PaintEventArgs, Optional ByVal panel As Panel = Nothing)

		' **********************************************************************************************************
		' ** 05.13.2016 [Version 8.0.0.0]
		' **
		' **	DrawRects() IS THE ROUTINE THAT DRAWS HORIZONTAL BAR CHARTS. HOWEVER, THE VERY ROUTINE IS ALSO USED TO
		' **	CONSTRUCT VERTICAL BAR CHARTS. ON FIRST AND SECOND REVIEW, THE MOST LOGICAL THING MIGHT HAVE BEEN TO CHECK
		' **	THE CHART TYPE (HORIZONTAL/VERTICAL) AND CALL ONE OF TWO ROUTINES. NOT SO.
		' **
		' **********************************************************************************************************

		Dim nFont As Font = m_Settings.TableFont
		' Copies the first ten palette entries into a local array. Edit mode can then recolour
		' bars without changing the settings. Colours are indexed by bar position, so a bar's
		' position must fall within these ten entries.
		Dim lColors() As Color = {m_Settings.AWChartColors(0), m_Settings.AWChartColors(1), m_Settings.AWChartColors(2), m_Settings.AWChartColors(3), m_Settings.AWChartColors(4), _
		 m_Settings.AWChartColors(5), m_Settings.AWChartColors(6), m_Settings.AWChartColors(7), m_Settings.AWChartColors(8), m_Settings.AWChartColors(9)}

		' Only the Bar3D chart type turns on the depth effect. That switches on the bar
		' displacement and depth, the grey floor polygon and the extra vertical reserve further
		' down.
		Dim bStacked As Boolean = False										' ** REFERENCES ITTChartSettings
		If m_Settings.AWChartType = TTChart.ITTChartSettings.TTChartType.Bar3D Then
			bStacked = True
		End If

		Dim nStopY As Double
		Dim nCounter As Integer
		Dim nCounter2 As Integer
		Dim b45degrees As Boolean = True
		Dim bDraw3DBars As Boolean = True
		Dim nBarSeparation As Double
		Dim nBarDepth As Double												' ** USED FOR 3D BAR CHARTS
		Dim nBarWidth As Double
		Dim nSizeOfLabelX As Double
		Dim nSizeOfLabelY As Double
		Dim nSizeOfLabel As SizeF = New SizeF(0, 0)
		' m is the bar count, and every layout and drawing step below is guarded by m >= 1.
		Dim m As Integer = m_oElements.Length
		Dim nExtreme As Double												' ** USED TO DETERMINE LARGEST VALUE ASSOCIATED WITH BARS (NOTE THAT THE LARGEST DIMENSION COULD ALSO ARISE FROM X AND Y AXIS LENGTHS)
		Dim lpDPATH As New Drawing2D.GraphicsPath
		Dim pStart As Point
		Dim pEdge As Point
		Dim nStopX As Double								' ** USED TO DRAW Y-AXIS BOTTOM LINE (ALSO USED TO TRACK X-AXIS RIGHT WHILE DETERMINING PERCENTAGE RATIO/MULTIPLIER PER BAR)
		Dim nBarMultiplier As Double
		Dim nMaxTextWidth As Double
		Dim nTextOffset As Double
		Dim nXSpacing As Double								' ** USED TO DETERMINE THE SPACING BETWEEN BARS IF THE BARS TOTAL LENGTH IS LESS THAN WIDTH OT THE CHART CONTROL PANEL
		Dim lPercentTrends As String()
		Dim lRegularPoint As Double

		' nExtreme starts at zero, so negative values never raise it. If no element is positive,
		' nExtreme stays 0 and the bar multiplier later becomes 0.
		For nCounter = 0 To m_oElements.Length - 1
			Dim nLargestValue As Double = m_oElements(nCounter)

			If nLargestValue > nExtreme Then
				nExtreme = nLargestValue
			End If
		Next

		ReDim lPercentTrends(m_oElements.Length - 1)

		' In edit mode every label is "0". The value texts are replaced by symbols further down,
		' so only a one-character width is reserved for them.
		If m_bEditMode Then
			For nCounter = 0 To m_oElements.Length - 1
				lPercentTrends(nCounter) = "0"
			Next
		Else
			Select Case m_Settings.AWChartValueFormat
				Case TTChart.ITTChartSettings.DataValueFormat.NoDecimal
					' NoDecimal shows the raw values rounded by CInt, left-padded to the digit
					' count of the largest value so the labels line up. For example, with a
					' largest value of 125, the value 7 becomes "  7".
					Dim nExtremeLength As Integer = CInt(nExtreme).ToString.Length

					For nCounter = 0 To m_oElements.Length - 1
						lPercentTrends(nCounter) = CStr(CInt(m_oElements(nCounter)))
						Dim nSpacesAhead As Integer = nExtremeLength - lPercentTrends(nCounter).Length

						If nSpacesAhead > 0 Then
							For nCounter2 = 0 To nSpacesAhead - 1
								lPercentTrends(nCounter) = " " & lPercentTrends(nCounter)
							Next
						End If
					Next

				Case TTChart.ITTChartSettings.DataValueFormat.[Integer]
					For nCounter = 0 To m_oElements.Length - 1
						If m_oDivisor = 0 Then
							lPercentTrends(nCounter) = "  " & "0"
						Else
							' Integer shows the share as a whole percent. The element is divided
							' by m_oDivisor, rounded to two decimals and multiplied by 100.
							' Shorter results are padded to three characters. For example, 1 of 4
							' gives 0.25, then 25, then " 25%". A zero divisor gives "  0%".
							lPercentTrends(nCounter) = CStr(Math.Round(Val(m_oElements(nCounter) / m_oDivisor), 2) * 100)
							Dim nLengthStringViolation As Integer = lPercentTrends(nCounter).Length

							Select Case nLengthStringViolation
								Case 1
									lPercentTrends(nCounter) = "  " & lPercentTrends(nCounter)
								Case 2
									lPercentTrends(nCounter) = " " & lPercentTrends(nCounter)
							End Select
						End If

						lPercentTrends(nCounter) = lPercentTrends(nCounter) & "%"
					Next

				Case TTChart.ITTChartSettings.DataValueFormat.[Double]
					For nCounter = 0 To m_oElements.Length - 1
						If m_oDivisor = 0 Then
							lRegularPoint = 0
							lPercentTrends(nCounter) = lRegularPoint.ToString("F1", System.Globalization.CultureInfo.CurrentCulture)
						Else
							' Double shows the share with one decimal. The element is rounded to
							' three decimals, multiplied by 100 and formatted with "F1" in the
							' current culture, then padded to five characters. For example, 1 of 3
							' gives 0.333, then "33.3", then " 33.3%".
							lRegularPoint = Math.Round(Val(m_oElements(nCounter) / m_oDivisor), 3) * 100
							lPercentTrends(nCounter) = lRegularPoint.ToString("F1", System.Globalization.CultureInfo.CurrentCulture)
							Dim nLengthStringViolation As Integer = lPercentTrends(nCounter).Length

							Select Case nLengthStringViolation
								Case 2
									lPercentTrends(nCounter) = "   " & lPercentTrends(nCounter)
								Case 3
									lPercentTrends(nCounter) = "  " & lPercentTrends(nCounter)
								Case 4
									lPercentTrends(nCounter) = " " & lPercentTrends(nCounter)
							End Select
						End If

						lPercentTrends(nCounter) = lPercentTrends(nCounter) & "%"
					Next

				Case TTChart.ITTChartSettings.DataValueFormat.TwoDecimals
					For nCounter = 0 To m_oElements.Length - 1
						If m_oDivisor = 0 Then
							lRegularPoint = 0
							lPercentTrends(nCounter) = lRegularPoint.ToString("F2", System.Globalization.CultureInfo.CurrentCulture)
						Else
							' TwoDecimals rounds to four decimals and formats with "F2", padding
							' to six characters. For example, 1 of 3 gives 0.3333, then "33.33",
							' then " 33.33%". A zero divisor yields "0.00%" with no padding.
							lRegularPoint = Math.Round(Val(m_oElements(nCounter) / m_oDivisor), 4) * 100
							lPercentTrends(nCounter) = lRegularPoint.ToString("F2", System.Globalization.CultureInfo.CurrentCulture)
							Dim nLengthStringViolation As Integer = lPercentTrends(nCounter).Length

							Select Case nLengthStringViolation
								Case 3
									lPercentTrends(nCounter) = "   " & lPercentTrends(nCounter)
								Case 4
									lPercentTrends(nCounter) = "  " & lPercentTrends(nCounter)
								Case 5
									lPercentTrends(nCounter) = " " & lPercentTrends(nCounter)
							End Select
						End If

						lPercentTrends(nCounter) = lPercentTrends(nCounter) & "%"
					Next
			End Select
		End If

		Dim oStartBarBase As Point
		Dim pZeroDisplacement As Point

		' nStopX and nStopY start as the usable width and the height, before margins. The toggle
		' button's height is then removed, and non-3D charts lose a further 20 pixels.
		If Not panel Is Nothing Then
			nStopX = panel.Width
			nStopY = panel.Height + 75
		Else
			nStopX = Me.Width - 75
			nStopY = pnlChart.Height
		End If

		If bStacked = True Then
			nStopY -= btnToggle.Height
		Else
			nStopY = nStopY - btnToggle.Height - 20
		End If

		Dim nBarDisplacement As Double										' ** DISPLACEMENT OF 3D BARS WILL BE COMPLEMENTARY TO WIDTH OF BAR; IT IS IMPORTANT THAT BAR WIDTH NOT BE SO SLIM AS TO INTRODUCE COMPLICATIONS WITH 3D EFFECT
		Dim nPercentageRatio As Double
		Dim nExtrapolatedBarWidth As Double

		' The 3D look uses a fixed displacement of 35 and a depth of about one third of the bar
		' width. Both stay 0 for flat bars, so the calls that use them contribute only what they
		' return for zero depth.
		If bStacked = True Then
			nBarDisplacement = 35
			nPercentageRatio = 0.333333
			bDraw3DBars = True
		Else
			nBarDisplacement = 0
			bDraw3DBars = False
		End If

		Dim nBarMaxLength As Double
		Dim nStaggeredHorizontalSpacing As Double

		If m >= 1 Then
			' Floors of 100 by 325 keep the layout from collapsing on very small panels, before
			' the later margins are subtracted.
			If nStopX < 100 Then											' ** CONTROL PANEL WIDTH SET TO ACCOMMODATE CHART
				nStopX = 100
			End If

			If nStopY < 325 Then											' ** GIVE THE BARS VERTICAL ROOM
				nStopY = 325
			End If

			' With bFlip, the baseline starts near the bottom of the area, 5 pixels up.
			' Right-to-left layouts get a 50-pixel inset instead of 5. Otherwise the start is the
			' top-left corner.
			If bFlip Then													' ** IF FLIPPED ...
				If m_bRightToLeft Then
					pStart = New Point(50, CInt(nStopY - 5))				' ** LOCATION OF BASE OF Y AXIS (CORRECT LOCATION FOR NORMAL DATA)
				Else
					pStart = New Point(5, CInt(nStopY - 5))					' ** LOCATION OF BASE OF Y AXIS (CORRECT LOCATION FOR NORMAL DATA)
				End If

				pEdge = oZeroPoint
			Else
				pStart = New Point(5, 5)									' ** LOCATION OF BASE OF Y AXIS
				pEdge = oZeroPoint
			End If
			'*** CODE PATCH INCLUDED IN ORDER TO ACCOMMODATE REDUCTIONS IN BAR CHART SIZE SUCCEEDING THE DROPDOWN LEGEND CONTROL INTEGRATION
			nStopX -= 30
			nStopY -= 5

			' nBarWidth is a fresh local, so it is always computed here. Stacked: 85% of the width
			' split over m bars, less the share that the depth will add. For example, 600 and 4
			' bars give 127.5, which drops to about 95.6, leaving about 31.9 for the depth. Flat:
			' 80% of the width, so 600 and 4 bars give 120. In both cases the width is capped at
			' 15% of the primary screen's working width.
			If nBarWidth = 0 Then
				If bStacked = True Then
					nBarWidth = (nStopX * 0.85) / m
					nBarWidth = nBarWidth - (nBarWidth / ((1 + nPercentageRatio) / nPercentageRatio))
				Else
					nBarWidth = (nStopX * 0.8) / m
				End If

				If nBarWidth > Screen.PrimaryScreen.WorkingArea.Width * 0.15 Then     ' ** BAR MAX WIDTH IS SET TO 15% OF THE WIDTH OF THE SCREEN
					nBarWidth = Screen.PrimaryScreen.WorkingArea.Width * 0.15
				End If
			End If

			' The depth is one third of the bar width. The width is then reduced by the horizontal
			' reach of the depth offset, less 2, so the back faces stay inside the area.
			If bStacked Then
				nBarDepth = nBarWidth * nPercentageRatio
				nStopX = nStopX - (Abs(TranslatePoint(oZeroPoint, nBarDisplacement, nBarDepth).X) - 2)
			End If

			' Leftover width is split into 2m gaps, one on each side of every bar. For example,
			' 570 pixels and 4 bars of 120 give (570 - 480) / 8 = 11.25. When the bars overflow
			' the width, the spacing stays 0.
			If Not m * nBarWidth > nStopX Then								' ** IF THE NUMBER OF BARS EXCEEDS THE WIDTH OF THE CONTRIL PANEL ...
				nXSpacing = (nStopX - (m * nBarWidth)) / (m * 2)
			End If

			Dim nCounter3 As Integer
			' Measures the widest and tallest axis label. m_oAxisLabels must hold at least m
			' entries.
			For nCounter3 = 0 To m - 1										' ** GATHER EXTREMES TO BUILD SAFETY BLANKETS
				Dim sAxisLabel As String = m_oAxisLabels(nCounter3)

				nSizeOfLabel = e.Graphics.MeasureString(sAxisLabel, nFont)

				If nSizeOfLabel.Width > nSizeOfLabelX Then
					nSizeOfLabelX = nSizeOfLabel.Width
				End If

				If nSizeOfLabel.Height > nSizeOfLabelY Then
					nSizeOfLabelY = nSizeOfLabel.Height
				End If
			Next

			' Fixed padding added to the measured label extent before the rotated layout is
			' computed.
			nSizeOfLabelY += 25						' ** COMPENSATING
			nSizeOfLabelX += 60						' ** COMPENSATING

			If b45degrees Then
				' ** CALCULATE 45 DEGREE ANGLE OFFSET
				nStaggeredHorizontalSpacing = Sqrt(Pow(nSizeOfLabelY, 2) / 2)

				If m_bRightToLeft Then
					oStartBarBase = TranslatePoint(oZeroPoint, 90, nSizeOfLabelX)
				Else
					oStartBarBase = TranslatePoint(oZeroPoint, 45, nSizeOfLabelX)
				End If

				If bFlip Then
					oStartBarBase.Y = CInt(oStartBarBase.Y - nStaggeredHorizontalSpacing)
				Else
					oStartBarBase.Y = CInt(oStartBarBase.Y + nStaggeredHorizontalSpacing)
				End If

				oStartBarBase.X = CInt(oStartBarBase.X + nStaggeredHorizontalSpacing)

				' Shortens the label box one unit at a time until the label block takes no more
				' than half of the vertical room, or the length reaches 0.
				While Abs(oStartBarBase.Y) > (nStopY * 0.5) AndAlso nSizeOfLabelX > 0   ' ** CALIBRATE THE LABEL SIZE UNTIL THE LABELS FIT WITHIN THE SET BOUNDARIES
					nSizeOfLabelX -= 1          ' ** TO RANGE CALIBRATE THE SAFETY VARIABLE

					If m_bRightToLeft Then
						oStartBarBase = TranslatePoint(oZeroPoint, 90, nSizeOfLabelX)
					Else
						oStartBarBase = TranslatePoint(oZeroPoint, 45, nSizeOfLabelX)
					End If

					If bFlip Then
						oStartBarBase.Y = CInt(oStartBarBase.Y - nStaggeredHorizontalSpacing)
					Else
						oStartBarBase.Y = CInt(oStartBarBase.Y + nStaggeredHorizontalSpacing)
					End If

					oStartBarBase.X = CInt(oStartBarBase.X + nStaggeredHorizontalSpacing)
				End While

				' Bar width plus half the depth's horizontal reach, minus the label block's x
				' offset. A negative sum with pStart.X and the gap means the rotated label would
				' hang past the left start.
				nExtrapolatedBarWidth = (nBarWidth + xTranslationForAngle(nBarDisplacement, nBarDepth) * 0.5) - oStartBarBase.X

				' When a label overhangs and gaps exist, the overhang is absorbed into new gaps,
				' clamped at 0. The start then moves right, and the width shrinks, by 2m times the
				' reduction in the gap.
				If pStart.X + nExtrapolatedBarWidth + nXSpacing < 0 And nXSpacing > 0 Then
					Dim nTextGap As Double = nXSpacing
					nXSpacing = ((nStopX - (m * nBarWidth)) + nExtrapolatedBarWidth + nXSpacing) / (m * 2)

					If nXSpacing < 0 Then
						nXSpacing = 0
					End If

					nStopX = nStopX - ((m * 2) * (nTextGap - nXSpacing))
					pStart.X = CInt(pStart.X + (m * 2) * (nTextGap - nXSpacing))
				End If

				' Whatever overhang is left is removed by shortening the label box further, down
				' to zero if needed.
				Do While pStart.X + nExtrapolatedBarWidth + nXSpacing < 0 AndAlso nSizeOfLabelX > 0
					nSizeOfLabelX -= 1

					If m_bRightToLeft Then
						oStartBarBase = TranslatePoint(oZeroPoint, 90, nSizeOfLabelX)
					Else
						oStartBarBase = TranslatePoint(oZeroPoint, 45, nSizeOfLabelX)
					End If

					If bFlip Then
						oStartBarBase.Y = CInt(oStartBarBase.Y - nStaggeredHorizontalSpacing)
					Else
						oStartBarBase.Y = CInt(oStartBarBase.Y + nStaggeredHorizontalSpacing)
					End If

					oStartBarBase.X = CInt(oStartBarBase.X + nStaggeredHorizontalSpacing)

					nExtrapolatedBarWidth = (nBarWidth + xTranslationForAngle(nBarDisplacement, nBarDepth) * 0.5) - oStartBarBase.X
				Loop

				' Reserves the label block's vertical extent by taking it from the bar height and
				' moving the baseline by the same amount.
				If bFlip Then
					nStopY -= Abs(oStartBarBase.Y)
					pStart.Y += oStartBarBase.Y
				Else
					nStopY -= oStartBarBase.Y
					pStart.Y += oStartBarBase.Y
				End If
			Else
				nStopY -= nSizeOfLabelY

				If bFlip Then
					pStart.Y = CInt(pStart.Y - nSizeOfLabelY)
				Else
					pStart.Y = CInt(pStart.Y + nSizeOfLabelY)
				End If

				If bStacked = True Then
					nExtrapolatedBarWidth = nBarWidth + xTranslationForAngle(nBarDisplacement, nBarDepth) + nXSpacing * 0.5
				Else
					nExtrapolatedBarWidth = nBarWidth + xTranslationForAngle(nBarDisplacement, nBarDepth) + nXSpacing
				End If
			End If

			' Finds the longest value label. A run of zeros of that length, at most six, is then
			' measured in the table font to get the widest value text.
			nBarMaxLength = 0
			Dim sValueLabel As String
			For nCounter3 = 0 To m - 1										' ** TO BUILD SAFETY BLANKETS OUT OF ENCOMPASSING BOUNDARIES
				sValueLabel = lPercentTrends(nCounter3)

				If sValueLabel.Length > nBarMaxLength Then
					nBarMaxLength = sValueLabel.Length
				End If
			Next

			Select Case nBarMaxLength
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

			' Every listed format measures the same way. For any other format, nSizeOfLabel keeps
			' the last axis-label measurement taken above.
			Select Case m_Settings.AWChartValueFormat
				Case TTChart.ITTChartSettings.DataValueFormat.NoDecimal
					nSizeOfLabel = e.Graphics.MeasureString(sValueLabel, nFont)

				Case TTChart.ITTChartSettings.DataValueFormat.[Integer]
					nSizeOfLabel = e.Graphics.MeasureString(sValueLabel, nFont)

				Case TTChart.ITTChartSettings.DataValueFormat.[Double]
					nSizeOfLabel = e.Graphics.MeasureString(sValueLabel, nFont)

				Case TTChart.ITTChartSettings.DataValueFormat.TwoDecimals
					nSizeOfLabel = e.Graphics.MeasureString(sValueLabel, nFont)
			End Select

			nMaxTextWidth = nSizeOfLabel.Width
			Dim nTestTextHeight As Double = nSizeOfLabel.Height

			' Reserves two text heights above the tallest bar for its value text.
			nStopY -= 2 * Abs(nTestTextHeight)
			' Centres the value text over the bar face plus its depth reach. The fixed per-format
			' shifts that follow nudge it left.
			nTextOffset = (nBarWidth + xTranslationForAngle(nBarDisplacement, nBarDepth)) / 2 - nMaxTextWidth / 2

			If bStacked = True Then
				Select Case m_Settings.AWChartValueFormat
					Case TTChart.ITTChartSettings.DataValueFormat.NoDecimal
						nTextOffset -= 5

					Case TTChart.ITTChartSettings.DataValueFormat.[Integer]

					Case TTChart.ITTChartSettings.DataValueFormat.[Double]

					Case TTChart.ITTChartSettings.DataValueFormat.TwoDecimals
				End Select
			Else
				Select Case m_Settings.AWChartValueFormat
					Case TTChart.ITTChartSettings.DataValueFormat.NoDecimal
						nTextOffset -= 10

					Case TTChart.ITTChartSettings.DataValueFormat.[Integer]
						nTextOffset -= 15

					Case TTChart.ITTChartSettings.DataValueFormat.[Double]
						If m_bRightToLeft = True Then
							nTextOffset -= 10
						End If

					Case TTChart.ITTChartSettings.DataValueFormat.TwoDecimals
						nTextOffset -= 15
				End Select
			End If

			Dim nAdditionalBuffer As Integer
			If m > 1 Then
				nAdditionalBuffer = m - 1
			Else
				nAdditionalBuffer = 0
			End If

			' Total run of bars and gaps: m bar widths plus 2m gaps. For example, 4 × 120 + 8 ×
			' 11.25 = 570. This is the length of the baseline or floor.
			nBarSeparation = (nBarWidth * m) + (nXSpacing * 2) + (nAdditionalBuffer * 2 * nXSpacing)

			If bStacked Then
				nStopY -= Abs(yTranslationForAngle(nBarDisplacement, nBarDepth) + 2)
			Else
				nStopY -= 2
			End If

			' ** BOTTOM BUFFER
			If nStopY < 0 Then nStopY = 0

			' Scales the largest value to the height that remains. For example, 300 pixels and a
			' largest value of 50 give 6 pixels per unit. When nExtreme is 0, every bar gets zero
			' height and nothing is divided by zero.
			If nExtreme > 0 Then
				nBarMultiplier = nStopY / nExtreme
			Else
				nBarMultiplier = 0
			End If

			' Back edge of the floor, offset from the baseline by the bar depth plus 4.
			pZeroDisplacement = TranslatePoint(pStart, nBarDisplacement, nBarDepth + 4)

			' bDraw3DBars follows bStacked. For 3D charts, the floor is a closed outline filled
			' light grey. For flat charts, it is a single 2-pixel black baseline. The
			' right-to-left branch mirrors x coordinates across pnlChart.Width.
			If bDraw3DBars Then
				If m_bRightToLeft Then
					If bStacked Then
						lpDPATH.AddLine(New Point(pnlChart.Width - pStart.X, pStart.Y), New Point(CInt(pnlChart.Width - (pStart.X + nBarSeparation)), pStart.Y))
						lpDPATH.AddLine(New Point(CInt(pnlChart.Width - (pZeroDisplacement.X + nBarSeparation)), pZeroDisplacement.Y), New Point(pnlChart.Width - pZeroDisplacement.X, pZeroDisplacement.Y))
						lpDPATH.AddLine(New Point(pnlChart.Width - pStart.X, pStart.Y), New Point(pnlChart.Width - pZeroDisplacement.X, pZeroDisplacement.Y))

						Dim pNewPen As New Pen(Color.Black, 2)
						e.Graphics.DrawPath(pNewPen, lpDPATH)
						e.Graphics.FillPath(Brushes.LightGray, lpDPATH)
						pNewPen.Dispose()
					Else
						lpDPATH.AddLine(pStart, New Point(CInt(pnlChart.Width - (pStart.X + nBarSeparation)), pStart.Y))

						Dim pNewPen As New Pen(Color.Black, 2)
						e.Graphics.DrawPath(pNewPen, lpDPATH)
						pNewPen.Dispose()
					End If
				ElseIf bStacked Then
					lpDPATH.AddLine(pStart, New Point(CInt(pStart.X + nBarSeparation), pStart.Y))
					lpDPATH.AddLine(New Point(CInt(pZeroDisplacement.X + nBarSeparation), pZeroDisplacement.Y), pZeroDisplacement)
					lpDPATH.AddLine(pStart, pZeroDisplacement)

					Dim pNewPen As New Pen(Color.Black, 2)
					e.Graphics.DrawPath(pNewPen, lpDPATH)
					e.Graphics.FillPath(Brushes.LightGray, lpDPATH)
					pNewPen.Dispose()
				Else
					lpDPATH.AddLine(pStart, New Point(CInt(pStart.X + nBarSeparation), pStart.Y))

					Dim pNewPen As New Pen(Color.Black, 2)
					e.Graphics.DrawPath(pNewPen, lpDPATH)
					pNewPen.Dispose()
				End If
			End If

			' Cleared on every paint and refilled with one rectangle per drawn bar, in bar order,
			' from the values DrawBarChart returns.
			oSeriesPaths.Clear()
			Dim rBar As Rectangle
			If m_bEditMode = True Then
				For nCounter3 = 0 To m - 1
					If bFlip = True Then
						' In edit mode, true/false questions colour each bar from its answer's
						' value type: green, red or grey. Single-response questions turn every bar
						' grey. m_oQuestion.Answers must have an entry for each bar.
						If TypeOf m_oQuestion.Base Is MultiChoiceQuestion AndAlso CType(m_oQuestion.Base, MultiChoiceQuestion).TrueFalse Then
							Select Case m_oQuestion.Answers(nCounter3).ValueType
								Case TTValueType.Correct
									lColors(nCounter3) = Color.FromArgb(0, 128, 0)
								Case TTValueType.Incorrect
									lColors(nCounter3) = Color.FromArgb(255, 0, 0) ' FOR MEDIUM RED
								Case TTValueType.NoValue
									lColors(nCounter3) = Color.FromArgb(128, 128, 128)
								Case Else
							End Select
						ElseIf m_oQuestion.TPQuestionType = TTQuestionType.SingleResponse Then
							lColors(nCounter3) = Color.FromArgb(128, 128, 128) ' FOR LIGHT GREY
						End If
						' Each bar sits in a slot one bar width plus two gaps wide, with one gap
						' before it. For example, the bar at index 2 starts at pStart.X + 240 + 45
						' + 11.25. The bar's height is its value times the multiplier, and its
						' base is one pixel above the baseline.
						rBar = DrawBarChart((m_oElements(nCounter3) * nBarMultiplier), nBarWidth, lColors(nCounter3), New Point(CInt(pStart.X + (nBarWidth * nCounter3) + (nXSpacing * nCounter3 * 2) + nXSpacing), pStart.Y - 1), nBarDisplacement, nBarDepth, e)
						oSeriesPaths.Add(rBar)
					End If
				Next
			Else
				For nCounter3 = 0 To m - 1
					If bFlip = True Then
						' Same placement as in edit mode, but with the palette colours left
						' unchanged.
						rBar = DrawBarChart((m_oElements(nCounter3) * nBarMultiplier), nBarWidth, lColors(nCounter3), New Point(CInt(pStart.X + (nBarWidth * nCounter3) + (nCounter3 * 2) * nXSpacing + nXSpacing), pStart.Y - 1), nBarDisplacement, nBarDepth, e)
						oSeriesPaths.Add(rBar)
					End If
				Next
			End If

			If bFlip Then
				If bStacked Then
					nStopY = nStopY - Abs(yTranslationForAngle(nBarDisplacement, nBarDepth)) + 2
				Else
					nStopY = nStopY + 2
				End If
			Else
				If bStacked Then
					nStopY = nStopY + Abs(yTranslationForAngle(nBarDisplacement, nBarDepth)) + 2
				Else
					nStopY += 2
				End If
			End If

			If b45degrees Then
				Dim rect As RectangleF																		' ** USED TO HOLD RECTANGULAR REGIONS WITHIN CUSTOM DRAWN INSTANCES
				Dim xForm As New Drawing2D.Matrix															' ** USED TO TRANSFORM CUSTOM DRAWN INSTANCES

				' Recomputes the label origin from the final label length, this time without the
				' diagonal shift used while fitting.
				If m_bRightToLeft Then
					oStartBarBase = TranslatePoint(oZeroPoint, 90, nSizeOfLabelX)
				Else
					oStartBarBase = TranslatePoint(oZeroPoint, 45, nSizeOfLabelX)
				End If

				' In flipped layout, pStart.Y is moved to the label row for the loop below. The
				' same offset is added back after the labels are drawn.
				If bFlip Then
					pStart.Y -= oStartBarBase.Y
				End If

				Dim oLabelFormat As StringFormat

				' Labels are right-aligned and top-aligned in their box. Right-to-left layouts
				' also set the text direction; left-to-right layouts disable wrapping.
				If m_bRightToLeft Then
					oLabelFormat = New StringFormat(StringFormatFlags.DirectionRightToLeft)
					oLabelFormat.Alignment = StringAlignment.Far
					oLabelFormat.LineAlignment = StringAlignment.Near
				Else
					oLabelFormat = New StringFormat(StringFormatFlags.NoWrap)
					oLabelFormat.Alignment = StringAlignment.Far
					oLabelFormat.LineAlignment = StringAlignment.Near
				End If

				If bStacked Then
					If m_bRightToLeft Then
						For nCounter3 = 0 To m - 1
							' The path and matrix are reused for every label, so they are reset
							' first. Otherwise earlier glyphs and rotations would pile up on the
							' next label.
							lpDPATH.Reset()                                                                 ' ** RESET PATH SO THAT IT DOES NOT RUN AMOK
							xForm.Reset()                                                                   ' ** RESET FORM SO THAT IT DOES NOT RUN AMOK
							' Right-to-left labels are mirrored across pnlChart.Width and rotated
							' +45 degrees about the box corner. Left-to-right labels, below,
							' rotate -45 degrees.
							rect = New RectangleF(CSng(pnlChart.Width - (pStart.X - (nBarWidth * 0.5) + (nCounter3 * nBarWidth) + (nCounter3 * 2) * nXSpacing + nXSpacing + nExtrapolatedBarWidth + nStaggeredHorizontalSpacing)), CSng(pStart.Y + oStartBarBase.Y), CSng(nSizeOfLabelX), CSng(nSizeOfLabelY))
							lpDPATH.AddString(m_oAxisLabels(nCounter3), nFont.FontFamily, nFont.Style, nFont.Size, rect, oLabelFormat)
							xForm.RotateAt(45, New Point(CInt(pnlChart.Width - (pStart.X - (nBarWidth * 0.5) + (nCounter3 * nBarWidth) + (nCounter3 * 2) * nXSpacing + nXSpacing + nExtrapolatedBarWidth + nStaggeredHorizontalSpacing)), pStart.Y + oStartBarBase.Y))
							lpDPATH.Transform(xForm)
							e.Graphics.FillPath(Brushes.Black, lpDPATH)
						Next
					Else
						For nCounter3 = 0 To m - 1
							lpDPATH.Reset()                                                                 ' ** RESET PATH SO THAT IT DOES NOT RUN AMOK
							xForm.Reset()                                                                   ' ** RESET FORM SO THAT IT DOES NOT RUN AMOK
							rect = New RectangleF(CSng(pStart.X - (nBarWidth * 0.5) + (nCounter3 * nBarWidth) + ((nCounter3 * 2) * nXSpacing) + nXSpacing + nExtrapolatedBarWidth + nStaggeredHorizontalSpacing), CSng(pStart.Y), CSng(nSizeOfLabelX), CSng(nSizeOfLabelY))
							lpDPATH.AddString(m_oAxisLabels(nCounter3), nFont.FontFamily, nFont.Style, nFont.Size, rect, oLabelFormat)
							xForm.RotateAt(-45, New Point(CInt(pStart.X - (nBarWidth * 0.5) + (nCounter3 * nBarWidth) + (nCounter3 * 2) * nXSpacing + nXSpacing + nExtrapolatedBarWidth + nStaggeredHorizontalSpacing), pStart.Y))
							lpDPATH.Transform(xForm)
							e.Graphics.FillPath(Brushes.Black, lpDPATH)
							' *** MODIFIED DATES: JULY 2014
						Next
					End If
				Else
					If m_bRightToLeft Then
						For nCounter3 = 0 To m - 1
							lpDPATH.Reset()                                                                 ' ** RESET PATH SO THAT IT DOES NOT RUN AMOK
							xForm.Reset()                                                                   ' ** RESET FORM SO THAT IT DOES NOT RUN AMOK
							' Flat charts give the label box only half the measured label height.
							rect = New RectangleF(CSng(pnlChart.Width - (pStart.X - (nBarWidth * 0.5) + (nCounter3 * nBarWidth) + (nCounter3 * 2) * nXSpacing + nXSpacing + nExtrapolatedBarWidth + nStaggeredHorizontalSpacing)), CSng(pStart.Y + oStartBarBase.Y), CSng(nSizeOfLabelX), CSng(nSizeOfLabelY / 2))   ' *** CHANGE APPLIED TO WORD DOC LABEL, MAY PARALLEL IN POWER POINT CONTROL
							lpDPATH.AddString(m_oAxisLabels(nCounter3), nFont.FontFamily, nFont.Style, nFont.Size, rect, oLabelFormat)
							xForm.RotateAt(45, New Point(CInt(pnlChart.Width - (pStart.X - (nBarWidth * 0.5) + (nCounter3 * nBarWidth) + (nCounter3 * 2) * nXSpacing + nXSpacing + nExtrapolatedBarWidth + nStaggeredHorizontalSpacing)), pStart.Y + oStartBarBase.Y))
							lpDPATH.Transform(xForm)
							e.Graphics.FillPath(Brushes.Black, lpDPATH)
						Next
					Else
						For nCounter3 = 0 To m - 1
							lpDPATH.Reset()                                                                 ' ** RESET PATH SO THAT IT DOES NOT RUN AMOK
							xForm.Reset()                                                                   ' ** RESET FORM SO THAT IT DOES NOT RUN AMOK
							rect = New RectangleF(CSng(pStart.X - (nBarWidth * 0.5) + (nCounter3 * nBarWidth) + ((nCounter3 * 2) * nXSpacing) + nXSpacing + nExtrapolatedBarWidth + nStaggeredHorizontalSpacing), CSng(pStart.Y), CSng(nSizeOfLabelX), CSng(nSizeOfLabelY / 2))    ' *** CHANGE APPLIED TO WORD DOC LABEL, MAY PARALLEL IN POWER POINT CONTROL
							lpDPATH.AddString(m_oAxisLabels(nCounter3), nFont.FontFamily, nFont.Style, nFont.Size, rect, oLabelFormat)
							xForm.RotateAt(-45, New Point(CInt(pStart.X - (nBarWidth * 0.5) + (nCounter3 * nBarWidth) + (nCounter3 * 2) * nXSpacing + nXSpacing + nExtrapolatedBarWidth + nStaggeredHorizontalSpacing), pStart.Y))
							lpDPATH.Transform(xForm)
							e.Graphics.FillPath(Brushes.Black, lpDPATH)
						Next
					End If
				End If

				xForm.Dispose()
				oLabelFormat.Dispose()
				pStart.Y += oStartBarBase.Y
			End If

			' Raises the baseline by one text height so each value text sits just above its bar
			' top.
			pStart.Y = CInt(pStart.Y - nTestTextHeight)

			' Edit mode shows the toggle label and draws a Unicode symbol over each bar in place
			' of a value. The symbol font is sized from the grid settings and disposed after the
			' loop; the settings font is left alone. If neither question case applies, ch stays an
			' empty Char.
			If m_bEditMode = True Then
				lblChartToggle.Visible = True
				' *** FONT APPLICABLE FOR WINDOWS 7 ONLY :: ARIAL UNICODE MS
				nFont = New Font("Arial Unicode MS", CSng(CType(m_Settings, TTResponseGrids.iTTGridSettings).TPAWFontSize))
				For nCounter3 = 0 To m - 1
					If bFlip = True Then
						Dim ch As Char

						If TypeOf m_oQuestion.Base Is MultiChoiceQuestion AndAlso CType(m_oQuestion.Base, MultiChoiceQuestion).TrueFalse Then
							Select Case m_oQuestion.Answers(nCounter3).ValueType
								Case TTValueType.Correct
									ch = ChrW(&H2713)
								Case TTValueType.Incorrect
									ch = ChrW(&H2717)   ' ** X-MARK CHARACTER
								Case TTValueType.NoValue
									ch = ChrW(&H2298)
								Case Else
							End Select
						ElseIf m_oQuestion.TPQuestionType = TTQuestionType.SingleResponse Then
							ch = ChrW(&H2298)
						End If

						If m_bRightToLeft Then
							' Text y is the baseline minus the bar height, plus the vertical depth
							' offset, less 1. In right-to-left layouts, the measured text width is
							' subtracted so the text ends at the mirrored slot position.
							e.Graphics.DrawString(ch, nFont, Brushes.Black, CSng((pnlChart.Width - (pStart.X + (nBarWidth * nCounter3) + ((nCounter3 * 2) * nXSpacing) + nXSpacing + nTextOffset + 10)) - e.Graphics.MeasureString(ch, nFont).Width), CSng(pStart.Y - (m_oElements(nCounter3) * nBarMultiplier) + yTranslationForAngle(nBarDisplacement, nBarDepth) - 1))
						Else
							e.Graphics.DrawString(ch, nFont, Brushes.Black, CSng(pStart.X + (nBarWidth * nCounter3) + ((nCounter3 * 2) * nXSpacing) + nXSpacing + nTextOffset + 10), CSng(pStart.Y - (m_oElements(nCounter3) * nBarMultiplier) + yTranslationForAngle(nBarDisplacement, nBarDepth) - 1))
						End If
					End If
				Next
				nFont.Dispose()
			Else
				' In normal mode, the toggle label is hidden and each bar gets its formatted value
				' text, placed like the edit-mode symbols.
				lblChartToggle.Visible = False
				For nCounter3 = 0 To m - 1
					If bFlip = True Then
						If m_bRightToLeft Then
							e.Graphics.DrawString(lPercentTrends(nCounter3), nFont, Brushes.Black, CSng((pnlChart.Width - (pStart.X + (nBarWidth * nCounter3) + ((nCounter3 * 2) * nXSpacing) + nXSpacing + nTextOffset + 10)) - e.Graphics.MeasureString(lPercentTrends(nCounter3), nFont).Width), CSng(pStart.Y - (m_oElements(nCounter3) * nBarMultiplier) + yTranslationForAngle(nBarDisplacement, nBarDepth) - 1))
						Else
							e.Graphics.DrawString(lPercentTrends(nCounter3), nFont, Brushes.Black, CSng(pStart.X + (nBarWidth * nCounter3) + ((nCounter3 * 2) * nXSpacing) + nXSpacing + nTextOffset + 10), CSng(pStart.Y - (m_oElements(nCounter3) * nBarMultiplier) + yTranslationForAngle(nBarDisplacement, nBarDepth) - 1))
						End If
					End If
				Next
			End If
		End If

		' Disposed whether or not anything was drawn, including when there are no elements.
		lpDPATH.Dispose()

	End Sub

#End Region

End Class
