' Drives the Microsoft Graph OLE chart on a polling slide. It places the answer and question text
' boxes around the chart, fills the chart's datasheet with placeholder, zeroed or live result
' values, and colors the bars, slices and labels. AddChart runs the base chart setup first and
' then adjusts shapes found by name. PopulateChart, ResetChart and ShowResults share one pattern:
' open the chart object, clear the datasheet, write labels in row 1 and values in row 2 from
' column 2 onward, optionally color, then pass the chart to CloseGraphChart. Per-chart number,
' label and color choices live in shape tags, with the global settings as fallback.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports SlideContainers = Lorvonia.TTSessionLibrary.SlideContainers
Imports Resources = PPTAddin.My.Resources
Imports TTNamedPipe = Turning.TTNamedPipe
Imports Lorvonia.TTSessionLibrary
Imports System.Collections.Generic
Imports TPSlideType = PPTAddin.ITPSlide.TPSlideType
Imports Microsoft.Office.Interop.PowerPoint
Imports PPTAddin.Utils
Imports System.Windows.Forms

''' <summary>
''' Abstract graph-style chart that adds text layout, datasheet filling and coloring to TPChart. The
''' ChartType value it inherits selects the layout, plot order and coloring branch in nearly every
''' method.
''' </summary>
Public MustInherit Class TPGraph
    Inherits TPChart
    ''' <summary>
    ''' Polling slide given at construction. Only the results overload of SetChartColors reads it,
    ''' through its SlideType, and that overload does nothing when the field is Nothing.
    ''' </summary>
    Protected _tpSlide As TPPollingSlide

    ''' <summary>
    ''' Stores the slide without checking it, so Nothing is accepted; it simply turns off
    ''' result-based correct/incorrect coloring.
    ''' </summary>
    Sub New(ByVal oSlide As TPPollingSlide)
        _tpSlide = oSlide
    End Sub


    ''' <summary>
    ''' Marks every subclass as a graph chart; the value is fixed at True here.
    ''' </summary>
    Public Overrides ReadOnly Property IsGraph() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Lays out the named answer and question shapes after the base class has built the chart.
    ''' Positions and widths are applied only to new slides, while paragraph spacing is enforced on
    ''' every call. Running it again on an existing slide therefore restores the spacing without
    ''' moving shapes the user has placed.
    ''' </summary>
    Public Overrides Sub AddChart(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType, ByVal isNewSlide As Boolean)

        ' Start time for the one-second cap on the autosize wait below. It is taken before the
        ' base call, so time spent there counts against the cap, and a slow base call can leave no
        ' time for waiting at all.
        Dim dStartTime As Date = Now
        ' Call the base chart First
        MyBase.AddChart(question, slide, slideType, isNewSlide)
        ' A missing "TPAnswers" shape skips all answer formatting; the question layout further
        ' down still runs.
        Dim answersShape = GetShape(slide, "TPAnswers")
        If Not answersShape Is Nothing Then

            Select Case ChartType

                ' Bar and pie family: the answers sit on the left part of the slide beside the
                ' chart.
                Case ITPChart.TpChartType.VERTICAL, ITPChart.TpChartType.HORIZONTAL, ITPChart.TpChartType.DOUGHNUT, ITPChart.TpChartType.PIE, ITPChart.TpChartType.DISTRIBUTEDPIE

                    If isNewSlide Then
                        ' Horizontal charts keep the box's current width. The other types get the
                        ' left half of the slide minus the left margin, e.g. a 720-point-wide
                        ' slide gives 720 / 2 - 36 = 324 points.
                        If ChartType = ITPChart.TpChartType.HORIZONTAL Then
                            answersShape.Left = 110
                            answersShape.Top = 126
                        Else
                            answersShape.Left = 36
                            answersShape.Top = 126
                            answersShape.Width = PPAPP.ActivePresentation.PageSetup.SlideWidth / 2 - answersShape.Left
                        End If
                        ' Font size steps down with the paragraph count: 1 to 8 answers get 32
                        ' points, 9 get 30 and 10 get 27. Any other count, including more than 10,
                        ' keeps the current size.
                        Select Case answersShape.TextFrame.TextRange.Paragraphs().Count()
                            Case 1, 2, 3, 4, 5, 6, 7, 8
                                ' This property and those below are written only when they differ,
                                ' so a shape that is already formatted is not touched.
                                If answersShape.TextFrame.TextRange.Font.Size <> 32 Then
                                    answersShape.TextFrame.TextRange.Font.Size = 32
                                End If
                            Case 9
                                If answersShape.TextFrame.TextRange.Font.Size <> 30 Then
                                    answersShape.TextFrame.TextRange.Font.Size = 30
                                End If
                            Case 10
                                If answersShape.TextFrame.TextRange.Font.Size <> 27 Then
                                    answersShape.TextFrame.TextRange.Font.Size = 27
                                End If
                        End Select

                    End If

                    ' Spacing after is left in points. Spacing before and within are switched to
                    ' line units, giving 0.2 lines before each paragraph and single spacing
                    ' within.
                    If answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleAfter <> MsoTriState.msoFalse Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleAfter = MsoTriState.msoFalse
                    End If

                    ' The test is for msoFalse exactly, so a mixed value across paragraphs is left
                    ' unchanged here.
                    If answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleBefore = MsoTriState.msoFalse Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleBefore = MsoTriState.msoTrue
                    End If

                    If answersShape.TextFrame.TextRange.ParagraphFormat.SpaceBefore <> 0.2 Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.SpaceBefore = 0.2
                    End If

                    If answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleWithin = MsoTriState.msoFalse Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleWithin = MsoTriState.msoTrue
                    End If

                    If answersShape.TextFrame.TextRange.ParagraphFormat.SpaceWithin <> 1 Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1
                    End If
                    ' Any failure from the TextFrame2 autosize calls is swallowed so the rest of
                    ' the layout still runs.
                    Try
                        ' AutoSize is compared with False, the MsoAutoSize value 0. Only in that
                        ' case is the old bound height recorded and shrink-text-on-overflow turned
                        ' on.
                        If answersShape.TextFrame2.AutoSize = False Then
                            Dim oldHeight As Double = answersShape.TextFrame2.TextRange.BoundHeight
                            answersShape.TextFrame2.AutoSize = MsoAutoSize.msoAutoSizeTextToFitShape
                            ' Pumps messages until the text's bound height differs from the
                            ' recorded one, or until one second has passed since the method
                            ' started. If the height never changes, the loop simply ends at the
                            ' time limit.
                            Do While oldHeight = answersShape.TextFrame.TextRange.BoundHeight AndAlso (Now - dStartTime).TotalMilliseconds < 1000
                                System.Windows.Forms.Application.DoEvents()
                            Loop
                        End If
                    Catch ex As Exception

                    End Try
                    ' Lets pending window messages be processed before the question shape is
                    ' placed.
                    System.Windows.Forms.Application.DoEvents()


                ' Offset charts use a wider answer box that starts higher. On a 720-point slide
                ' the width is 580 and the right edge lands at 690. Font size and autosize are not
                ' adjusted for this type.
                Case ITPChart.TpChartType.OFFSET
                    If isNewSlide Then
                        answersShape.Left = 110
                        answersShape.Top = 90
                        answersShape.Width = PPAPP.ActivePresentation.PageSetup.SlideWidth - 140
                    End If

                    ' Unlike the bar and pie case, spacing after is switched to line units and set
                    ' to one line.
                    If answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleAfter = MsoTriState.msoFalse Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleAfter = MsoTriState.msoTrue
                    End If

                    If answersShape.TextFrame.TextRange.ParagraphFormat.SpaceAfter <> 1 Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.SpaceAfter = 1
                    End If

                    If answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleBefore = MsoTriState.msoFalse Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleBefore = MsoTriState.msoTrue
                    End If

                    If answersShape.TextFrame.TextRange.ParagraphFormat.SpaceBefore <> 0.2 Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.SpaceBefore = 0.2
                    End If

                    If answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleWithin = MsoTriState.msoFalse Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleWithin = MsoTriState.msoTrue
                    End If

                    If answersShape.TextFrame.TextRange.ParagraphFormat.SpaceWithin <> 1 Then
                        answersShape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1
                    End If

                ' M2M writes all six spacing settings unconditionally, without the compare-first
                ' checks used above.
                Case ITPChart.TpChartType.M2M

                    ' Uses a fixed 500-point width whatever the slide size.
                    If isNewSlide Then
                        answersShape.Left = 36
                        answersShape.Top = 126
                        answersShape.Width = 500
                    End If

                    ' Spacing after is set in points to 0, so paragraphs are separated only by the
                    ' 0.2-line space before.
                    answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleAfter = MsoTriState.msoFalse

                    answersShape.TextFrame.TextRange.ParagraphFormat.SpaceAfter = 0

                    answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleBefore = MsoTriState.msoTrue

                    answersShape.TextFrame.TextRange.ParagraphFormat.SpaceBefore = 0.2

                    answersShape.TextFrame.TextRange.ParagraphFormat.LineRuleWithin = MsoTriState.msoTrue

                    answersShape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1

            End Select

        End If
        ' The question box is placed only on new slides, and a missing shape is skipped.
        Dim questionShape = GetShape(slide, "TPQuestion")
        If isNewSlide AndAlso questionShape IsNot Nothing Then
            Select Case ChartType
                ' Most types put the question 21.625 points from the top. Offset moves it to the
                ' very top, which pairs with its answers starting at 90 rather than 126.
                Case ITPChart.TpChartType.VERTICAL, ITPChart.TpChartType.M2M, ITPChart.TpChartType.HORIZONTAL, ITPChart.TpChartType.DOUGHNUT, ITPChart.TpChartType.PIE, ITPChart.TpChartType.DISTRIBUTEDPIE
                    questionShape.Top = 21.625
                    questionShape.Left = 36

                Case ITPChart.TpChartType.OFFSET
                    questionShape.Top = 0
                    questionShape.Left = 36
            End Select

        End If

    End Sub

    ''' <summary>
    ''' For horizontal and offset bar charts, reverses the category axis so the first category is
    ''' drawn at the top instead of the bottom, and shows every tick label. It acts only while the
    ''' axis is not yet reversed, so repeated calls never flip it back. Other chart types and a
    ''' Nothing chart are ignored, and errors from the axis are swallowed.
    ''' </summary>
    Protected Sub ReversePlotOrder(ByRef chartGraph As Microsoft.Office.Interop.Graph.Chart)

        If ChartType = ITPChart.TpChartType.HORIZONTAL OrElse ChartType = ITPChart.TpChartType.OFFSET Then
            If chartGraph IsNot Nothing Then

                Dim axisCat As Microsoft.Office.Interop.Graph.Axis = chartGraph.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory)
                If axisCat IsNot Nothing AndAlso axisCat.ReversePlotOrder = False Then
                    Try
                        axisCat.TickLabelSpacing = 1
                        axisCat.ReversePlotOrder = True
                    Catch ex As Exception

                    End Try

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a live result set into the datasheet, one column per result, as absolute counts or as
    ''' fractions of a divisor chosen in the settings. It then colors, orients and closes the chart.
    ''' Afterwards the Graph server has quit, so the chart must be reopened from the shape before it
    ''' can be used again.
    ''' </summary>
    Public Overrides Sub ShowResults(ByVal results As Lorvonia.TTSessionLibrary.TTResults, ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByVal numberFormat As TTTPSettings.DataValueFormat, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)

        ' Reading OLEFormat.Object gives the embedded Graph chart; every path below ends by
        ' passing it to CloseGraphChart.
        Dim chartGraph As Microsoft.Office.Interop.Graph.Chart = chartShape.OLEFormat.Object
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, Nothing, Nothing)

        ' The datasheet belongs to the Graph application behind the chart and is released
        ' separately once the chart is closed.
        Dim dataSheetGraph As Microsoft.Office.Interop.Graph.DataSheet = chartGraph.Application.DataSheet
        ' Clearing all cells first means columns left over from an earlier, longer result list
        ' vanish instead of showing stale values.
        dataSheetGraph.Cells.ClearContents()

        ' Percentages are count divided by responses, by participants, or, for any other setting,
        ' by responders. A zero divisor becomes 1, so an empty session shows 0 instead of dividing
        ' by zero.
        Dim divisor As Double = 1
        Select Case g_oSettings.TPResponseDivisor
            Case TTTPSettings.ResponseDivisor.RESPONSES
                divisor = results.Responses
            Case TTTPSettings.ResponseDivisor.PARTICIPANTS
                divisor = results.Participants
            Case Else
                divisor = results.Responders
        End Select
        If divisor = 0 Then divisor = 1
        Dim lblFormat As TTTPSettings.LabelFormat
        ' A label format stored on the chart shape overrides the global setting. The tag text is
        ' converted to the enum by CType, so it must hold the enum's numeric value as FormatChart
        ' writes it.
        If chartShape.Tags("LabelFormat") <> "" Then
            lblFormat = CType(chartShape.Tags("LabelFormat"), TTTPSettings.LabelFormat)
        Else
            lblFormat = g_oSettings.TPChartLabelFormat
        End If
        Dim lblValues() As String = Nothing
        ' Bullet labels come from the slide that owns the chart shape. The array is indexed by
        ' result position, so it must hold at least one entry per result.
        If lblFormat = TTTPSettings.LabelFormat.BULLETS Then
            lblValues = GetChartBullets(CType(chartShape.Parent, PowerPoint.Slide))
        End If



        ' The header range is set to text so answer labels stay as typed. The data block A1:J10
        ' gets the number format that matches the chosen value format.
        dataSheetGraph("A0:J0").NumberFormat = "@"
        dataSheetGraph("A1:J10").NumberFormat = GetChartValueFormat(numberFormat)
        ' Result x goes to column x + 2, with its label in row 1 and its value in row 2, leaving
        ' column 1 free. For percentages, MyFormatNumber receives two more digits than the percent
        ' decimals: 7 of 24 responders gives 7 / 24 = 0.29166..., passed with 2, 3 or 4 digits for
        ' 0, 1 or 2 percent decimals.
        For x As Integer = 0 To results.Results.Count - 1
            If lblFormat = TTTPSettings.LabelFormat.BULLETS Then
                dataSheetGraph.Cells(1, x + 2).Value = lblValues(x)
            Else
                ' Text mode labels each column with the result's Name.
                dataSheetGraph.Cells(1, x + 2).Value = results.Result(x).Name
            End If
            Select Case numberFormat
                Case TTTPSettings.DataValueFormat.ABS_COUNT
                    dataSheetGraph.Cells(2, x + 2).Value = results.Result(x).Count
                Case TTTPSettings.DataValueFormat.PER_0_DEC
                    dataSheetGraph.Cells(2, x + 2).Value = MyFormatNumber(results.Result(x).Count / divisor, 2)
                Case TTTPSettings.DataValueFormat.PER_1_DEC
                    dataSheetGraph.Cells(2, x + 2).Value = MyFormatNumber(results.Result(x).Count / divisor, 3)
                Case TTTPSettings.DataValueFormat.PER_2_DEC
                    dataSheetGraph.Cells(2, x + 2).Value = MyFormatNumber(results.Result(x).Count / divisor, 4)
            End Select

        Next
        ' Coloring runs only when a slide is given and its AutoFormatChart tag is not "FALSE" in
        ' any letter case; an empty tag leaves coloring on.
        If Not slide Is Nothing AndAlso slide.Tags("AutoFormatChart").ToUpper() <> "FALSE" Then
            SetChartColors(results, chartShape, chartGraph, ChartType, 0)
        End If
        ' Plot order is set after the data is written, so the reversal applies to the final
        ' categories.
        ReversePlotOrder(chartGraph)
        ' CloseGraphChart refreshes, quits the server and sets chartGraph to Nothing through
        ' ByRef.
        CloseGraphChart(chartGraph)
        ReleaseCOMObjects(dataSheetGraph)
        ' When the PowerPoint version equals the OFFICE2007 constant, the chart is opened again
        ' from the shape, refreshed and closed a second time. Since closing also refreshes, this
        ' path refreshes twice before quitting.
        If PowerPointVersion = OFFICE2007 Then
            chartGraph = chartShape.OLEFormat.Object
            RefreshGraphChart(chartGraph)
            CloseGraphChart(chartGraph)
        End If

    End Sub

    ''' <summary>
    ''' Reverses the category axis of the slide's "TPChart" chart unconditionally, then mirrors the
    ''' row-2 values in place while the row-1 labels stay where they are. A slide without that shape
    ''' or without a chart object is left alone.
    ''' </summary>
    Public Overridable Sub Convert2008Chart(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim sChart As Microsoft.Office.Interop.PowerPoint.Shape = GetShape(slide, "TPChart")
        If sChart IsNot Nothing Then
            Dim chartGraph As Microsoft.Office.Interop.Graph.Chart = sChart.OLEFormat.Object
            If chartGraph IsNot Nothing Then
                Dim axisCat As Microsoft.Office.Interop.Graph.Axis = chartGraph.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory)
                ' Axis errors are swallowed so the value reversal still runs.
                Try
                    axisCat.TickLabelSpacing = 1
                    axisCat.ReversePlotOrder = True
                Catch ex As Exception

                End Try


                Dim dataSheetGraph As Microsoft.Office.Interop.Graph.DataSheet = chartGraph.Application.DataSheet
                Dim iCnt As Integer
                Dim dBuf As New List(Of Double)
                ' Reads consecutive values from row 2, columns 2 to 11, stopping at the first
                ' empty cell. That means at most ten values, and nothing after a gap.
                For iCnt = 2 To 11
                    If dataSheetGraph.Cells(2, iCnt).Value Is Nothing OrElse dataSheetGraph.Cells(2, iCnt).Value.ToString = "" Then Exit For
                    dBuf.Add(dataSheetGraph.Cells(2, iCnt).Value)
                Next
                Dim iCol As Integer = 2
                ' Writes the values back from column 2 in reverse order, so 10, 20, 30 become 30,
                ' 20, 10.
                For iCnt = dBuf.Count - 1 To 0 Step -1
                    dataSheetGraph.Cells(2, iCol).Value = dBuf(iCnt)
                    iCol += 1
                Next
                ' The datasheet and chart are released after closing; CloseGraphChart has already
                ' set chartGraph to Nothing by then.
                CloseGraphChart(chartGraph)
                ReleaseCOMObjects(dataSheetGraph)
                ReleaseCOMObjects(chartGraph)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the chart back to an empty state for a question. Labels are written as in
    ''' PopulateChart, but every value is zero. Number formats are built here from literals rather
    ''' than GetChartValueFormat. All datasheet work sits in a Try whose Finally always closes the
    ''' chart and releases the datasheet, and any exception is swallowed.
    ''' </summary>
    Public Overrides Sub ResetChart(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim chartGraph As Microsoft.Office.Interop.Graph.Chart = Nothing
        Dim mcQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
        Dim dataSheetGraph As Microsoft.Office.Interop.Graph.DataSheet = Nothing
        Dim iCnt As Integer

        Dim numberFormat As TTTPSettings.DataValueFormat
        ' A value format tag on the shape wins over the global setting, with the same CType rule
        ' as the label format.
        If chartShape.Tags("NumberFormat") <> "" Then
            numberFormat = CType(chartShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
        Else
            numberFormat = g_oSettings.TPChartValueFormat
        End If
        Dim lblFormat As TTTPSettings.LabelFormat
        If chartShape.Tags("LabelFormat") <> "" Then
            lblFormat = CType(chartShape.Tags("LabelFormat"), TTTPSettings.LabelFormat)
        Else
            lblFormat = g_oSettings.TPChartLabelFormat
        End If
        Dim lblValues() As String = Nothing
        If lblFormat = TTTPSettings.LabelFormat.BULLETS Then
            lblValues = GetChartBullets(CType(chartShape.Parent, PowerPoint.Slide))
        End If

        ' Opening the chart sits outside the Try, so a shape without a Graph object throws to the
        ' caller before any cleanup is needed.
        chartGraph = chartShape.OLEFormat.Object
        Try
            dataSheetGraph = chartGraph.Application.DataSheet
            dataSheetGraph.Cells.ClearContents()
            dataSheetGraph("A0:J0").NumberFormat = "@"
            ' Percent formats use the PowerPoint culture's currency decimal separator. With a
            ' comma separator, one decimal gives "0,0%" and two give "0,00%".
            Select Case numberFormat
                Case TTTPSettings.DataValueFormat.ABS_COUNT
                    dataSheetGraph("A1:J10").NumberFormat = "0"
                Case TTTPSettings.DataValueFormat.PER_0_DEC
                    dataSheetGraph("A1:J10").NumberFormat = "0%"
                Case TTTPSettings.DataValueFormat.PER_1_DEC
                    dataSheetGraph("A1:J10").NumberFormat = "0" & PowerPointCulture.NumberFormat.CurrencyDecimalSeparator & "0%"
                Case TTTPSettings.DataValueFormat.PER_2_DEC
                    dataSheetGraph("A1:J10").NumberFormat = "0" & PowerPointCulture.NumberFormat.CurrencyDecimalSeparator & "00%"
            End Select

            ' Numeric and short answer questions have no fixed answer list, so six placeholder
            ' columns labeled 1 to 6 are written. The cast questions are not read any further.
            Select Case question.TPQuestionType
                Case TTQuestionType.Numeric
                    Dim numericQuestion As Lorvonia.TTSessionLibrary.NumericResponseQuestion = CType(question, Lorvonia.TTSessionLibrary.NumericResponseQuestion)
                    For iCnt = 0 To 5
                        dataSheetGraph.Cells(1, iCnt + 2).Value = iCnt + 1
                        Select Case numberFormat
                            Case TTTPSettings.DataValueFormat.ABS_COUNT
                                ' Zero is written as text: "0" for counts and "0%" for every
                                ' percent format.
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0"
                            Case TTTPSettings.DataValueFormat.PER_0_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                            Case TTTPSettings.DataValueFormat.PER_1_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                            Case TTTPSettings.DataValueFormat.PER_2_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                        End Select

                    Next
                Case TTQuestionType.ShortAnswer
                    Dim shortQuestion As Lorvonia.TTSessionLibrary.ShortAnswerQuestion = CType(question, Lorvonia.TTSessionLibrary.ShortAnswerQuestion)
                    For iCnt = 0 To 5
                        dataSheetGraph.Cells(1, iCnt + 2).Value = iCnt + 1
                        Select Case numberFormat
                            Case TTTPSettings.DataValueFormat.ABS_COUNT
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0"
                            Case TTTPSettings.DataValueFormat.PER_0_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                            Case TTTPSettings.DataValueFormat.PER_1_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                            Case TTTPSettings.DataValueFormat.PER_2_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                        End Select

                    Next
                ' Multiple choice gets one column per answer, labeled with the slide bullet or the
                ' answer text. A question with zero answers leaves the sheet empty.
                Case TTQuestionType.SingleResponse, TTQuestionType.SingleResponse,
                    TTQuestionType.SingleResponse
                    mcQuestion = CType(question, Lorvonia.TTSessionLibrary.MultiChoiceQuestion)
                    For iCnt = 0 To mcQuestion.AnswerCount - 1
                        If lblFormat = TTTPSettings.LabelFormat.BULLETS Then
                            dataSheetGraph.Cells(1, iCnt + 2).Value = lblValues(iCnt)
                        Else
                            dataSheetGraph.Cells(1, iCnt + 2).Value = mcQuestion.Answers(iCnt).Text
                        End If
                        Select Case numberFormat
                            Case TTTPSettings.DataValueFormat.ABS_COUNT
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0"
                            Case TTTPSettings.DataValueFormat.PER_0_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                            Case TTTPSettings.DataValueFormat.PER_1_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                            Case TTTPSettings.DataValueFormat.PER_2_DEC
                                dataSheetGraph.Cells(2, iCnt + 2).Value = "0%"
                        End Select
                    Next
            End Select
            ' Lets Graph process the new cell values before coloring.
            System.Windows.Forms.Application.DoEvents()
            ' Short answer charts are never recolored here; other types follow the same
            ' AutoFormatChart tag rule as ShowResults.
            If question.TPQuestionType <> TTQuestionType.ShortAnswer _
               AndAlso Not slide Is Nothing AndAlso slide.Tags("AutoFormatChart").ToUpper() <> "FALSE" Then
                SetChartColors(question, chartShape, chartGraph, ChartType, 0)
                SetLabelColors(chartShape, chartGraph, ChartType)
            End If


        Catch ex As Exception

        Finally
            ' Runs even after an error, so the Graph server is quit and the chart released on
            ' every exit from the Try.
            CloseGraphChart(chartGraph)

            If Not dataSheetGraph Is Nothing Then ReleaseCOMObjects(dataSheetGraph)
        End Try


    End Sub


    ''' <summary>
    ''' Fills a chart with an even placeholder distribution so every column has the same height.
    ''' Numeric and short answer questions get six columns holding 1 or one sixth each. Multiple
    ''' choice gets one column per answer holding 1, or 1 divided by the answer count. The method
    ''' then colors the chart, reverses plot order where needed and closes it.
    ''' </summary>
    Protected Overrides Sub PopulateChart(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim chartGraph As Microsoft.Office.Interop.Graph.Chart

        Dim mcQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
        Dim dataSheetGraph As Microsoft.Office.Interop.Graph.DataSheet
        Dim iCnt As Integer
        Dim numberFormat As TTTPSettings.DataValueFormat
        If chartShape.Tags("NumberFormat") <> "" Then
            numberFormat = CType(chartShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
        Else
            numberFormat = g_oSettings.TPChartValueFormat
        End If
        Dim lblFormat As TTTPSettings.LabelFormat
        If chartShape.Tags("LabelFormat") <> "" Then
            lblFormat = CType(chartShape.Tags("LabelFormat"), TTTPSettings.LabelFormat)
        Else
            lblFormat = g_oSettings.TPChartLabelFormat
        End If
        Dim lblValues() As String = Nothing
        If lblFormat = TTTPSettings.LabelFormat.BULLETS Then
            lblValues = GetChartBullets(CType(chartShape.Parent, PowerPoint.Slide))
        End If


        chartGraph = chartShape.OLEFormat.Object

        dataSheetGraph = chartGraph.Application.DataSheet
        dataSheetGraph.Cells.ClearContents()
        dataSheetGraph("A0:J0").NumberFormat = "@"
        ' The number format comes from GetChartValueFormat, as in ShowResults.
        dataSheetGraph("A1:J10").NumberFormat = GetChartValueFormat(numberFormat)


        Select Case question.TPQuestionType
            Case TTQuestionType.Numeric
                Dim numericQuestion As Lorvonia.TTSessionLibrary.NumericResponseQuestion = CType(question, Lorvonia.TTSessionLibrary.NumericResponseQuestion)
                For iCnt = 0 To 5
                    dataSheetGraph.Cells(1, iCnt + 2).Value = iCnt + 1
                    Select Case numberFormat
                        Case TTTPSettings.DataValueFormat.ABS_COUNT
                            dataSheetGraph.Cells(2, iCnt + 2).Value = "1"
                        Case TTTPSettings.DataValueFormat.PER_0_DEC
                            ' One sixth is about 0.1667, passed with 2, 3 or 4 digits for 0, 1 or
                            ' 2 percent decimals.
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / 6, 2)
                        Case TTTPSettings.DataValueFormat.PER_1_DEC
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / 6, 3)
                        Case TTTPSettings.DataValueFormat.PER_2_DEC
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / 6, 4)
                    End Select

                Next
            Case TTQuestionType.ShortAnswer
                Dim shortQuestion As Lorvonia.TTSessionLibrary.ShortAnswerQuestion = CType(question, Lorvonia.TTSessionLibrary.ShortAnswerQuestion)
                For iCnt = 0 To 5
                    dataSheetGraph.Cells(1, iCnt + 2).Value = iCnt + 1
                    Select Case numberFormat
                        Case TTTPSettings.DataValueFormat.ABS_COUNT
                            dataSheetGraph.Cells(2, iCnt + 2).Value = "1"
                        Case TTTPSettings.DataValueFormat.PER_0_DEC
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / 6, 2)
                        Case TTTPSettings.DataValueFormat.PER_1_DEC
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / 6, 3)
                        Case TTTPSettings.DataValueFormat.PER_2_DEC
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / 6, 4)
                    End Select

                Next
            Case TTQuestionType.SingleResponse, TTQuestionType.SingleResponse,
                TTQuestionType.SingleResponse
                mcQuestion = CType(question, Lorvonia.TTSessionLibrary.MultiChoiceQuestion)
                For iCnt = 0 To mcQuestion.AnswerCount - 1
                    If lblFormat = TTTPSettings.LabelFormat.BULLETS Then
                        dataSheetGraph.Cells(1, iCnt + 2).Value = lblValues(iCnt)
                    Else
                        dataSheetGraph.Cells(1, iCnt + 2).Value = mcQuestion.Answers(iCnt).Text
                    End If
                    Select Case numberFormat
                        Case TTTPSettings.DataValueFormat.ABS_COUNT
                            dataSheetGraph.Cells(2, iCnt + 2).Value = "1"
                        Case TTTPSettings.DataValueFormat.PER_0_DEC
                            ' Each answer gets an equal share, e.g. 4 answers give 0.25 each. With
                            ' no answers the loop does not run, so nothing is divided.
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / mcQuestion.AnswerCount, 2)
                        Case TTTPSettings.DataValueFormat.PER_1_DEC
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / mcQuestion.AnswerCount, 3)
                        Case TTTPSettings.DataValueFormat.PER_2_DEC
                            dataSheetGraph.Cells(2, iCnt + 2).Value = MyFormatNumber(1 / mcQuestion.AnswerCount, 4)
                    End Select
                Next
        End Select
        ' Gives Graph a chance to process the datasheet changes before coloring.
        System.Windows.Forms.Application.DoEvents()

        If question.TPQuestionType <> TTQuestionType.ShortAnswer _
               AndAlso Not slide Is Nothing AndAlso slide.Tags("AutoFormatChart").ToUpper() <> "FALSE" Then

            SetChartColors(question, chartShape, chartGraph, ChartType, 0)
            SetLabelColors(chartShape, chartGraph, ChartType)

        End If
        ' Without this, horizontal and offset charts would list the first answer at the bottom.
        ReversePlotOrder(chartGraph)

        CloseGraphChart(chartGraph)
        ReleaseCOMObjects(dataSheetGraph)
    End Sub


    ''' <summary>
    ''' Makes sure the slide's "TPChart" shape carries NumberFormat and LabelFormat tags, seeding
    ''' each empty one from the global settings while existing tags are kept. chartShape is replaced
    ''' through ByRef with the shape found, or with Nothing when the slide has none.
    ''' </summary>
    Protected Overridable Sub FormatChart(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)

        chartShape = GetShape(slide, "TPChart")
        If Not chartShape Is Nothing Then
            If chartShape.Tags("NumberFormat") = "" Then
                ' Each digit written here is what the readers' CType turns back into the enum.
                ' Counts are stored as "3"; percentages are stored as "0", "1" or "2" by decimal
                ' count. A setting outside these cases leaves the tag empty.
                Select Case g_oSettings.TPChartValueFormat
                    Case TTTPSettings.DataValueFormat.ABS_COUNT
                        chartShape.Tags.Add("NumberFormat", "3")
                    Case TTTPSettings.DataValueFormat.PER_0_DEC
                        chartShape.Tags.Add("NumberFormat", "0")
                    Case TTTPSettings.DataValueFormat.PER_1_DEC
                        chartShape.Tags.Add("NumberFormat", "1")
                    Case TTTPSettings.DataValueFormat.PER_2_DEC
                        chartShape.Tags.Add("NumberFormat", "2")
                End Select
            End If
            If chartShape.Tags("LabelFormat") = "" Then
                ' Text labels are stored as "0" and bullets as "1".
                Select Case g_oSettings.TPChartLabelFormat
                    Case TTTPSettings.LabelFormat.TEXT
                        chartShape.Tags.Add("LabelFormat", "0")
                    Case TTTPSettings.LabelFormat.BULLETS
                        chartShape.Tags.Add("LabelFormat", "1")
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes straight through to the base animation.
    ''' </summary>
    Public Overrides Sub AddAnimation(ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape)
        MyBase.AddAnimation(chartShape)
    End Sub

    ''' <summary>
    ''' Refreshes the chart only when Val of the version exceeds OFFICE2003, then asks the Graph
    ''' application to update, swallowing any error from Update.
    ''' </summary>
    Public Sub RefreshGraphChart(ByRef chartGraph As Microsoft.Office.Interop.Graph.Chart)
        If Val(ControlModule.PowerPointVersion) > OFFICE2003 Then
            chartGraph.Refresh()
            ' Message pumping after the refresh is skipped for M2M, horizontal and offset charts.
            If Me.ChartType <> ITPChart.TpChartType.M2M AndAlso Me.ChartType <> ITPChart.TpChartType.HORIZONTAL AndAlso Me.ChartType <> ITPChart.TpChartType.OFFSET Then
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
        Try
            chartGraph.Application.Update()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ends a chart session in a fixed order: refresh first while the server still runs, quit the
    ''' Graph server, release the COM object, then clear the caller's variable through ByRef.
    ''' Callers that need the chart again must reopen it from the shape, as ShowResults does.
    ''' </summary>
    Public Sub CloseGraphChart(ByRef chartGraph As Microsoft.Office.Interop.Graph.Chart)

        RefreshGraphChart(chartGraph)
        Try
            ' Quit failures are swallowed so the release below still happens.
            chartGraph.Application.Quit()
        Catch ex As Exception

        End Try
        ReleaseCOMObjects(chartGraph)
        chartGraph = Nothing

    End Sub

    ''' <summary>
    ''' Colors points by each result's correct, incorrect or no-value state. It acts only when the
    ''' shape's ColorType tag is CORRECTINCORRECT, a polling slide is known, and that slide is a
    ''' numeric or short answer slide; otherwise nothing changes.
    ''' </summary>
    Public Overloads Sub SetChartColors(ByRef results As Lorvonia.TTSessionLibrary.TTResults, ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef chartGraph As Microsoft.Office.Interop.Graph.Chart, ByVal chartType As ITPChart.TpChartType, Optional ByVal oldNumAnswers As Integer = 0)
        If chartShape.Tags("ColorType").ToUpper() = "CORRECTINCORRECT" AndAlso Not _tpSlide Is Nothing Then
            If _tpSlide.SlideType = ITPSlide.TPSlideType.NumericSlide OrElse _tpSlide.SlideType = ITPSlide.TPSlideType.ShortAnswerSlide Then

                ' Charts with more than one series, except doughnuts, get every series set to
                ' scheme value -4105 and nothing more.
                Dim serCount As Integer = chartGraph.SeriesCollection.Count
                If serCount > 1 AndAlso chartType <> ITPChart.TpChartType.DOUGHNUT Then
                    For serIndex As Integer = 1 To serCount
                        chartGraph.SeriesCollection(serIndex).Fill.ForeColor.schemecolor = -4105
                    Next

                    Exit Sub
                End If
                ' Only the last series is colored, and point N is matched to result N - 1, so
                ' Results must hold at least as many entries as that series has points.
                If serCount > 0 Then
                    If chartType = ITPChart.TpChartType.VERTICAL OrElse chartType = ITPChart.TpChartType.HORIZONTAL OrElse chartType = ITPChart.TpChartType.OFFSET Then
                        Dim numPts As Integer = chartGraph.SeriesCollection(serCount).Points.Count
                        For ansIndex As Integer = 1 To numPts
                            ' Bar types: correct results get scheme color 10, incorrect 3 and no
                            ' value 48. Each point's fill is hidden and set to -4142 before the
                            ' final color is applied. A result of any other value type leaves its
                            ' point as it was.
                            If results.Results(ansIndex - 1).ValueType = TTValueType.Correct Then
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.Visible = False
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = -4142
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = 10
                            ElseIf results.Results(ansIndex - 1).ValueType = TTValueType.Incorrect Then
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.Visible = False
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = -4142
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = 3
                            ElseIf results.Results(ansIndex - 1).ValueType = TTValueType.NoValue Then
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.Visible = False
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = -4142
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = 48
                            End If

                        Next
                        Exit Sub
                    ElseIf chartType = ITPChart.TpChartType.DOUGHNUT Or chartType = ITPChart.TpChartType.PIE Or chartType = ITPChart.TpChartType.DISTRIBUTEDPIE Then
                        Dim numPts As Integer = chartGraph.SeriesCollection(serCount).Points.Count
                        For ansIndex As Integer = 1 To numPts
                            ' Pie types: correct results get scheme color 10 and are pulled out,
                            ' by 20 for doughnuts and 30 otherwise. Incorrect and no-value results
                            ' get -4105 and no explosion.
                            If results.Results(ansIndex - 1).ValueType = TTValueType.Correct Then
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.Visible = False
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = -4142
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = 10
                                If chartType = ITPChart.TpChartType.DOUGHNUT Then
                                    If chartGraph.SeriesCollection(serCount).Points(ansIndex).Explosion <> 20 Then
                                        chartGraph.SeriesCollection(serCount).Points(ansIndex).Explosion = 20
                                    End If
                                Else
                                    If chartGraph.SeriesCollection(serCount).Points(ansIndex).Explosion <> 30 Then
                                        chartGraph.SeriesCollection(serCount).Points(ansIndex).Explosion = 30
                                    End If
                                End If
                            ElseIf results.Results(ansIndex - 1).ValueType = TTValueType.Incorrect Then
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.Visible = False
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = -4105
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Explosion = 0
                            ElseIf results.Results(ansIndex - 1).ValueType = TTValueType.NoValue Then
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.Visible = False
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = -4105
                                chartGraph.SeriesCollection(serCount).Points(ansIndex).Explosion = 0
                            End If
                        Next
                        Exit Sub
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Colors a chart from its question, before any results. The color type comes from the
    ''' ColorType tag. When the tag is missing or unknown, it comes from the settings, which are
    ''' then written back to ColorType and DefinedColors so later calls take the tag path. The
    ''' series count and chart type then choose a branch. Several branches start after
    ''' oldNumAnswers, e.g. a value of 3 leaves points 1 to 3 alone.
    ''' </summary>
    Public Overloads Sub SetChartColors(ByRef question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef chartGraph As Microsoft.Office.Interop.Graph.Chart, ByVal chartType As ITPChart.TpChartType, Optional ByVal oldNumAnswers As Integer = 0)
        Dim iAnsCounter As Integer
        Dim jInd As Integer
        Dim success As Boolean = False
        Dim mcQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
        Dim colArry() As String = Nothing
        Dim colorType As TTTPSettings.TPChartColorType = TTTPSettings.TPChartColorType.POWERPOINT_SCHEME
        Select Case UCase(chartShape.Tags("ColorType"))
            Case "SCHEME"
                colorType = TTTPSettings.TPChartColorType.POWERPOINT_SCHEME
            Case "DEFINED"
                colorType = TTTPSettings.TPChartColorType.DEFINED
                ' Defined colors are one comma-separated list of integers. Entries are converted
                ' with CType only when used, so a non-numeric entry throws at that point.
                colArry = Split(chartShape.Tags("DefinedColors"), ",")
            Case "CORRECTINCORRECT"
                colorType = TTTPSettings.TPChartColorType.CORRECT_INCORRECT
            Case Else
                colorType = g_oSettings.ChartColorType
                ' Eleven slots: ten point colors from the settings indexer and, at index 10, the
                ' label color that SetLabelColors reads back.
                colArry = New String(10) {}
                For iCnt As Integer = 0 To 9
                    colArry(iCnt) = g_oSettings(iCnt)

                Next
                colArry(10) = g_oSettings.DefinedLabelColor
                ' Whatever type the settings give is written to the tag, and the full list is
                ' stored whatever that type is.
                If colorType = TTTPSettings.TPChartColorType.DEFINED Then
                    chartShape.Tags.Add("ColorType", "DEFINED")
                ElseIf colorType = TTTPSettings.TPChartColorType.CORRECT_INCORRECT Then
                    chartShape.Tags.Add("ColorType", "CORRECTINCORRECT")
                Else
                    chartShape.Tags.Add("ColorType", "SCHEME")
                End If
                chartShape.Tags.Add("DefinedColors", Join(colArry, ","))

        End Select

        ' With more than one series, except doughnuts, whole series are colored: -4105 for scheme
        ' and correct/incorrect, the list entry at the series position for defined colors, and
        ' settings entry 8 for any other type.
        Dim serCount As Integer = chartGraph.SeriesCollection.Count
        If serCount > 1 AndAlso chartType <> ITPChart.TpChartType.DOUGHNUT Then
            For serIndex As Integer = 1 To serCount
                If colorType = TTTPSettings.TPChartColorType.POWERPOINT_SCHEME Then
                    chartGraph.SeriesCollection(serIndex).Fill.ForeColor.SchemeColor = -4105
                ElseIf colorType = TTTPSettings.TPChartColorType.DEFINED Then
                    chartGraph.SeriesCollection(serIndex).Fill.ForeColor.schemecolor = CType(colArry(serIndex - 1), Integer)
                ElseIf colorType = TTTPSettings.TPChartColorType.CORRECT_INCORRECT Then
                    chartGraph.SeriesCollection(serIndex).Fill.ForeColor.schemecolor = -4105
                Else
                    chartGraph.SeriesCollection(serIndex).Fill.ForeColor.schemecolor = g_oSettings(8)

                End If
            Next

            Exit Sub
        End If
        ' A single series, or a doughnut, is colored point by point on its last series.
        If serCount > 0 Then
            If colorType = TTTPSettings.TPChartColorType.POWERPOINT_SCHEME Then
                ' Horizontal charts under the scheme walk the points from last to first. A point
                ' whose fill type is -4142 is left alone, and every other point gets -4105. The
                ' flag is reset right after each skipped point, so it affects only that point.
                If chartType = ITPChart.TpChartType.HORIZONTAL Then
                    Dim numPts As Integer = chartGraph.SeriesCollection(serCount).Points.Count + 1
                    Dim ansIndex As Integer = 0
                    For jInd = chartGraph.SeriesCollection(serCount).Points.Count To 1 Step -1
                        If chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Type = -4142 Then
                            success = True
                        End If
                        If success = False Then
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4105
                        Else
                            success = False
                        End If
                        ansIndex += 1
                    Next
                    Exit Sub
                ElseIf chartType = ITPChart.TpChartType.OFFSET Then
                    Dim numPts As Integer = chartGraph.SeriesCollection(serCount).Points.Count + 1
                    Dim ansIndex As Integer = 0
                    For jInd = chartGraph.SeriesCollection(serCount).Points.Count To 1 Step -1
                        If chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Type = -4142 Then
                            success = True
                        End If
                        If success = False Then
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4105
                        Else
                            success = False
                        End If
                        ansIndex += 1
                    Next
                    Exit Sub
                ElseIf chartType = ITPChart.TpChartType.DOUGHNUT Or chartType = ITPChart.TpChartType.PIE Or chartType = ITPChart.TpChartType.DISTRIBUTEDPIE Then
                    iAnsCounter = oldNumAnswers + 1
                    Dim numPts As Integer = chartGraph.SeriesCollection(serCount).Points.Count
                    For jInd = iAnsCounter To numPts
                        If chartType <> ITPChart.TpChartType.DISTRIBUTEDPIE Then
                            If chartGraph.SeriesCollection(serCount).Points(jInd).explosion <> 0 Then

                                chartGraph.SeriesCollection(serCount).Points(jInd).Explosion = 0
                            End If
                        Else
                            If chartGraph.SeriesCollection(serCount).Points(jInd).Explosion <> 25 Then
                                chartGraph.SeriesCollection(serCount).Points(jInd).Explosion = 25
                            End If
                        End If
                        If chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Type = MsoFillType.msoFillPatterned Then
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.visible = False
                            chartGraph.Legend.LegendEntries(jInd).Font.ColorIndex = -4105
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4105
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Solid()
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.visible = True

                        Else
                            chartGraph.Legend.LegendEntries(jInd).Font.ColorIndex = -4105
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4105
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Solid()
                        End If

                    Next
                    Exit Sub
                End If
                ' Remaining chart types, such as vertical and M2M, get -4105 on each point from
                ' oldNumAnswers + 1, with patterned fills hidden first.
                iAnsCounter = oldNumAnswers + 1
                Dim pointCount As Integer = chartGraph.SeriesCollection(serCount).Points.Count
                For jInd = iAnsCounter To pointCount
                    If chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Type = MsoFillType.msoFillPatterned Then
                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.visible = False
                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4142
                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor()
                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4105
                    Else
                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4105
                    End If

                Next
            ElseIf colorType = TTTPSettings.TPChartColorType.CORRECT_INCORRECT Then
                ' Correct/incorrect coloring for multiple choice needs the answer count to equal
                ' the point count; otherwise nothing is colored.
                If question.TPQuestionType = TTQuestionType.SingleResponse OrElse question.TPQuestionType = TTQuestionType.SingleResponse Then
                    mcQuestion = CType(question, Lorvonia.TTSessionLibrary.MultiChoiceQuestion)
                    If Not mcQuestion Is Nothing AndAlso mcQuestion.AnswerCount = chartGraph.SeriesCollection(serCount).Points.Count Then
                        If chartType = ITPChart.TpChartType.VERTICAL OrElse chartType = ITPChart.TpChartType.HORIZONTAL OrElse chartType = ITPChart.TpChartType.OFFSET Then
                            Dim numPts As Integer
                            ' Graded questions: correct answers get scheme color 10 and the others
                            ' 3. Ungraded questions get 48 on every point.
                            If mcQuestion.IsGraded Then
                                numPts = chartGraph.SeriesCollection(serCount).Points.Count
                                For jInd = 1 To numPts
                                    If mcQuestion.Answers(jInd - 1).IsCorrect = True Then
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Visible = False
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4142
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = 10
                                    Else
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Visible = False
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4142
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = 3
                                    End If
                                Next
                            Else
                                numPts = chartGraph.SeriesCollection(serCount).Points.Count
                                For jInd = 1 To numPts
                                    chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Visible = False
                                    chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4142
                                    chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = 48
                                Next
                            End If
                            Exit Sub
                        ElseIf chartType = ITPChart.TpChartType.DOUGHNUT Or chartType = ITPChart.TpChartType.PIE Or chartType = ITPChart.TpChartType.DISTRIBUTEDPIE Then
                            Dim numPts As Integer
                            ' Pie types, graded: correct answers get 10 and an explosion of 20 for
                            ' doughnuts or 30 otherwise, and the rest get -4105 with no explosion.
                            ' Ungraded questions get -4105 with no explosion on every point.
                            If mcQuestion.IsGraded Then
                                numPts = chartGraph.SeriesCollection(serCount).Points.Count
                                For jInd = 1 To numPts
                                    If mcQuestion.Answers(jInd - 1).IsCorrect = True Then
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Visible = False
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4142
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = 10
                                        If chartType = ITPChart.TpChartType.DOUGHNUT Then
                                            If chartGraph.SeriesCollection(serCount).Points(jInd).Explosion <> 20 Then
                                                chartGraph.SeriesCollection(serCount).Points(jInd).Explosion = 20
                                            End If
                                        Else
                                            If chartGraph.SeriesCollection(serCount).Points(jInd).Explosion <> 30 Then
                                                chartGraph.SeriesCollection(serCount).Points(jInd).Explosion = 30
                                            End If
                                        End If
                                    Else
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Visible = False
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4105
                                        chartGraph.SeriesCollection(serCount).Points(jInd).Explosion = 0
                                    End If
                                Next
                            Else
                                numPts = chartGraph.SeriesCollection(serCount).Points.Count
                                For jInd = 1 To numPts
                                    chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Visible = False
                                    chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4105
                                    chartGraph.SeriesCollection(serCount).Points(jInd).Explosion = 0
                                Next
                            End If
                            Exit Sub
                        End If
                    End If
                ElseIf question.TPQuestionType = TTQuestionType.ShortAnswer OrElse question.TPQuestionType = TTQuestionType.Numeric Then
                    ' Short answer and numeric charts get 48 on every point and, when a legend
                    ' exists, on every legend entry's font.
                    For ansIndex As Integer = 1 To chartGraph.SeriesCollection(serCount).Points.Count
                        chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.Visible = False
                        chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = -4142
                        chartGraph.SeriesCollection(serCount).Points(ansIndex).Fill.ForeColor.SchemeColor = 48
                        If chartGraph.HasLegend Then chartGraph.Legend.LegendEntries(ansIndex).Font.ColorIndex = 48
                    Next
                    Exit Sub
                End If
            Else
                ' Defined colors on pie types use the same explosion rules as the scheme branch,
                ' hide patterned fills and set the legend font to -4105. Point N takes list entry
                ' N - 1 with a solid fill, so the list needs an entry for every recolored point.
                If chartType = ITPChart.TpChartType.DOUGHNUT Or chartType = ITPChart.TpChartType.PIE Or chartType = ITPChart.TpChartType.DISTRIBUTEDPIE Then
                    iAnsCounter = oldNumAnswers + 1
                    Dim numPts As Integer = chartGraph.SeriesCollection(serCount).Points.Count
                    For jInd = iAnsCounter To numPts
                        If chartType <> ITPChart.TpChartType.DISTRIBUTEDPIE Then
                            If chartGraph.SeriesCollection(serCount).Points(jInd).explosion <> 0 Then

                                chartGraph.SeriesCollection(serCount).Points(jInd).Explosion = 0
                            End If
                        Else
                            If chartGraph.SeriesCollection(serCount).Points(jInd).Explosion <> 25 Then
                                chartGraph.SeriesCollection(serCount).Points(jInd).Explosion = 25
                            End If
                        End If


                        If chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Type = MsoFillType.msoFillPatterned Then
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.visible = False
                        End If

                        chartGraph.Legend.LegendEntries(jInd).Font.ColorIndex = -4105
                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = CType(colArry(jInd - 1), Integer)
                        chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Solid()

                    Next
                    Exit Sub
                End If
                ' Other chart types with defined colors: point N takes list entry N - 1, starting
                ' after oldNumAnswers.
                iAnsCounter = oldNumAnswers + 1
                Dim pointCount As Integer = chartGraph.SeriesCollection(serCount).Points.Count
                For jInd = iAnsCounter To pointCount
                    ' Below the OFFICE2007 constant, only points whose fill type is not -4142 are
                    ' recolored. From that version on, each point is recolored with its errors
                    ' swallowed, so one failing point does not stop the rest.
                    If PowerPointVersion < OFFICE2007 Then
                        If chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Type = MsoFillType.msoFillPatterned Then
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.visible = False
                        End If
                        If chartGraph.SeriesCollection(serCount).Points(jInd).Fill.Type <> -4142 Then
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4142
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = CType(colArry(jInd - 1), Integer)
                        End If
                    Else
                        Try
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.visible = False
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = -4142
                            chartGraph.SeriesCollection(serCount).Points(jInd).Fill.ForeColor.SchemeColor = CType(colArry(jInd - 1), Integer)
                        Catch ex As Exception

                        End Try


                    End If

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the font color of every data label and, for non-pie charts, of the category tick
    ''' labels. For a DEFINED ColorType the color is entry 10 of an 11-entry DefinedColors list, or
    ''' else the global DefinedLabelColor. Any other ColorType uses -4105.
    ''' </summary>
    Public Sub SetLabelColors(ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef chartGraph As Microsoft.Office.Interop.Graph.Chart, ByVal chartType As ITPChart.TpChartType)
        Dim jInd As Integer
        Dim chartSer As Microsoft.Office.Interop.Graph.Series
        Dim colArry() As String
        ' -1 marks that no color has been found yet, so a list entry of -1 also falls back to the
        ' global setting.
        Dim schemeVal As Integer = -1
        If chartShape.Tags("ColorType").ToUpper() = "DEFINED" Then
            If chartShape.Tags("DefinedColors") <> "" Then
                colArry = Split(chartShape.Tags("DefinedColors"), ",")
                ' Only a list of exactly 11 entries supplies the label color: ten point colors
                ' plus the label color, as SetChartColors writes it.
                If colArry.Length = 11 Then schemeVal = CType(colArry(10), Integer)
            End If
            If schemeVal = -1 Then schemeVal = g_oSettings.DefinedLabelColor
            ' Every series is visited here, not only the last one that SetChartColors colors point
            ' by point.
            For Each chartSer In chartGraph.SeriesCollection
                If chartSer.HasDataLabels Then
                    Dim numLabels As Integer = chartSer.DataLabels.Count
                    For jInd = 1 To numLabels
                        chartSer.DataLabels.Item(jInd).Font.ColorIndex = schemeVal
                    Next
                End If
                ' Each series is released once its labels are done.
                ReleaseCOMObjects(chartSer)
            Next
            ' Pie types have no category axis, so only bar-style charts get their tick labels
            ' colored.
            If chartType <> ITPChart.TpChartType.DISTRIBUTEDPIE AndAlso chartType <> ITPChart.TpChartType.DOUGHNUT AndAlso chartType <> ITPChart.TpChartType.PIE _
                           AndAlso chartGraph(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory) Then
                Dim axisCat As Microsoft.Office.Interop.Graph.Axis = chartGraph.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory)
                axisCat.TickLabels.Font.ColorIndex = schemeVal
                ReleaseCOMObjects(axisCat)
            End If


        Else
            ' Non-defined color types put the same -4105 value on all data labels and tick labels.
            For Each chartSer In chartGraph.SeriesCollection
                If chartSer.HasDataLabels Then
                    Dim numLabels As Integer = chartSer.DataLabels.Count
                    For jInd = 1 To numLabels
                        chartSer.DataLabels.Item(jInd).Font.ColorIndex = -4105
                    Next
                End If
                ReleaseCOMObjects(chartSer)
            Next
            If chartType <> ITPChart.TpChartType.DISTRIBUTEDPIE AndAlso chartType <> ITPChart.TpChartType.DOUGHNUT AndAlso chartType <> ITPChart.TpChartType.PIE _
               AndAlso chartGraph(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory) Then
                Dim axisCat As Microsoft.Office.Interop.Graph.Axis = chartGraph.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory)
                axisCat.TickLabels.Font.ColorIndex = -4105
                ReleaseCOMObjects(axisCat)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the chart up just enough for its bottom edge to meet the bottom of the slide, without
    ''' changing its size. For example, slide height 540, top 200 and height 400 give an overshoot
    ''' of 60 and a new top of 140. A chart already inside the slide is not moved, and one taller
    ''' than the slide ends with a negative top.
    ''' </summary>
    Public Sub FitChartOnSlide(ByRef chartShape As Microsoft.Office.Interop.PowerPoint.Shape)
        Dim overShoot As Double = 0
        overShoot = chartShape.Top + chartShape.Height - PPAPP.ActivePresentation.PageSetup.SlideHeight
        If overShoot > 0 Then chartShape.Top = chartShape.Top - overShoot
    End Sub

End Class
