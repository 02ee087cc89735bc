' Builds and drives a smoothed line chart held in an embedded MSGraph OLE object on a polling
' slide, fed by a tab-separated series of numbers. AddChart places the object, tags it with the
' chart type and runs PopulateChart then FormatChart while it is hidden; ResetChart and ClearChart
' rerun the same pair on an existing shape. ShowM2MResults parses the series, writes it into row 2
' of the graph datasheet and puts the elapsed seconds in the category-axis title. FormatChart and
' ShowM2MResults both end by handing the chart to CloseGraphChart after their edits.
Imports TurningControls
Imports System.Drawing.Imaging
Imports Lorvonia.TTSessionLibrary
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Microsoft.Office.Interop

Partial Public Class TPM2MGraph
    Inherits TPGraph
    Implements IM2MChart

    Public Sub New(ByVal slide As TPPollingSlide)
        MyBase.New(slide)
    End Sub

    Public Overrides ReadOnly Property ChartType As ITPChart.TpChartType
        Get
            Return ITPChart.TpChartType.M2M
        End Get
    End Property

    Public Overrides Sub AddChart(ByVal question As TTQuestion, ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType, ByVal isNewSlide As Boolean)
        Dim chartShape As PowerPoint.Shape
        ' The object sits 5 points from the left and 100 from the top, and its size takes 10 and
        ' 100 points off the slide size, so it has 5-point side margins and reaches the slide's
        ' bottom edge; a 720 x 540 slide gives a 710 x 440 object at (5, 100).
        Dim Left As Integer = 5
        Dim Top As Integer = 100
        Dim Width As Integer = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth - 10)
        Dim Height As Integer = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight - 100)

        ' Inserts an empty chart by the MSGraph.Chart ProgID, neither shown as an icon nor linked
        ' to a file.
        chartShape = slide.Shapes.AddOLEObject(
            Left,
            Top,
            Width,
            Height,
            "MSGraph.Chart", "",
            Microsoft.Office.Core.MsoTriState.msoFalse, "",
            0,
            "",
            Microsoft.Office.Core.MsoTriState.msoFalse)

        ' Kept hidden while it is filled and formatted and shown only at the end; if either step
        ' throws, the shape stays hidden.
        chartShape.Visible = Microsoft.Office.Core.MsoTriState.msoFalse

        chartShape.Name = "TPChart"

        ' The Type tag stores the numeric chart type as a string; ConvertToImageChart and
        ' InternalConvertToResponsesOnly read this tag back with CInt.
        chartShape.Tags.Add("Type", CStr(ChartType))
        PopulateChart(question, chartShape, slide)
        FormatChart(question, chartShape, slide)

        chartShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
    End Sub

    ''' <summary>
    ''' Reset and clear do the same thing for this chart: both rebuild the data and reapply
    ''' formatting on the existing shape.
    ''' </summary>
    Public Overrides Sub ResetChart(ByVal question As TTQuestion, ByRef chartShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide)
        PopulateChart(question, chartShape, slide)
        FormatChart(question, chartShape, slide)
    End Sub



    Public Overrides Sub ClearChart(ByVal question As TTQuestion, ByRef chartShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide)
        PopulateChart(question, chartShape, slide)
        FormatChart(question, chartShape, slide)
    End Sub

    ''' <summary>
    ''' Leaves quietly unless the shape is an embedded OLE object, and the cast below is guarded
    ''' too, so a shape holding some other OLE server is left unchanged.
    ''' </summary>
    Public Sub ShowM2MResults(ByVal data As String, seconds As Integer, ByRef chartShape As PowerPoint.Shape) Implements IM2MChart.ShowM2MResults
        If (chartShape Is Nothing) OrElse (chartShape.Type <> Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject) Then
            Return
        End If
        Dim oChart As Microsoft.Office.Interop.Graph.Chart
        Dim oDataSheet As Microsoft.Office.Interop.Graph.DataSheet
        Dim c As Integer
        Dim values As Double()
        Dim iFirstOfLastTen As Integer

        Try
            oChart = CType(chartShape.OLEFormat.Object, Microsoft.Office.Interop.Graph.Chart)
        Catch ex As Exception
            oChart = Nothing
        End Try

        If Not (oChart Is Nothing) Then
            Try
                oDataSheet = oChart.Application.DataSheet

                ' Parsing sits inside the Try, so a malformed number is absorbed by the empty
                ' Catch and the chart is still closed in Finally.
                values = ConvertData(data)

                ' Fewer than ten values: the whole sheet is cleared and value k goes raw into row
                ' 2, column k + 2, so three values fill columns 2 to 4.
                If (values.Length < 10) Then
                    oDataSheet.Cells.ClearContents()
                    For c = 0 To values.Length - 1
                        oDataSheet.Cells(2, c + 2).Value = values(c)
                    Next c
                Else
                    ' With ten or more values only the last ten are written, each rounded to two
                    ' decimals by Common.MyFormatNumber.
                    iFirstOfLastTen = values.Length - 10
                    For c = iFirstOfLastTen To values.Length - 1
                        oDataSheet.Cells(2, c + 2).Value = Common.MyFormatNumber(values(c), 2)
                    Next c
                End If

                ' Set Title
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory).AxisTitle.Text = My.Resources.Localization.DurationColon & " " & seconds & " " & My.Resources.Localization.Seconds

                ' If any step above throws, the exception is absorbed and CloseGraphChart is still
                ' reached in the Finally block.
            Catch ex As Exception
            Finally
                CloseGraphChart(oChart)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Splits on tabs and converts each piece with CDbl between SetCulture(DefaultCulture) and
    ''' RestoreCulture, since CDbl reads numbers by the current culture; RestoreCulture is in
    ''' Finally, so it still runs when a piece fails to parse and the exception goes back to the
    ''' caller.
    ''' </summary>
    Private Function ConvertData(stringData As String) As Double()
        Dim pieces As String() = Split(stringData, vbTab)

        SetCulture(DefaultCulture)

        ' One slot per tab-separated piece: 1.5, 3 and 4.25 separated by tabs give a three-element
        ' array.
        Dim values As Double() = New Double(pieces.Length - 1) {}

        Try
            For c As Integer = 0 To pieces.Length - 1
                values(c) = CDbl(pieces(c))
            Next c
        Finally
            RestoreCulture()
        End Try

        Return values
    End Function

    '
    'Default formatting which applies to all M2M Graphs
    '
    Protected Overrides Sub FormatChart(ByVal question As TTQuestion, ByRef chartShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide)
        Dim lineStyleNone As Microsoft.Office.Interop.Graph.XlColorIndex
        Dim oChart As Microsoft.Office.Interop.Graph.Chart
        Dim axis As Microsoft.Office.Interop.Graph.Axis
        Dim valueAxis As Microsoft.Office.Interop.Graph.Axis

        oChart = CType(chartShape.OLEFormat.Object, Microsoft.Office.Interop.Graph.Chart)

        ' A single series drawn as a smoothed line with a 4-point weight, no legend and no
        ' plot-area border; SeriesCollection(1) requires the datasheet to hold at least one
        ' series.
        oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlLine
        oChart.HasLegend = False

        lineStyleNone = Microsoft.Office.Interop.Graph.XlColorIndex.xlColorIndexNone
        oChart.PlotArea.Border.LineStyle = lineStyleNone

        oChart.SeriesCollection(1).Smooth = True

        oChart.SeriesCollection(1).Border.Weight = 4

        axis = CType(oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory), Microsoft.Office.Interop.Graph.Axis)
        valueAxis = CType(oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue), Microsoft.Office.Interop.Graph.Axis)

        ' The category axis shows no ticks or labels, only a title; it starts at 0 seconds, and
        ' ShowM2MResults later rewrites it with the real duration.
        axis.MajorTickMark = Microsoft.Office.Interop.Graph.XlTickMark.xlTickMarkNone
        axis.MinorTickMark = Microsoft.Office.Interop.Graph.XlTickMark.xlTickMarkNone
        axis.TickLabelPosition = Microsoft.Office.Interop.Graph.XlTickLabelPosition.xlTickLabelPositionNone
        axis.HasTitle = True

        axis.AxisTitle.Text = My.Resources.Localization.DurationColon & " 0 " & My.Resources.Localization.Seconds

        lineStyleNone = Microsoft.Office.Interop.Graph.XlColorIndex.xlColorIndexNone

        valueAxis.Border.LineStyle = lineStyleNone

        valueAxis.HasMinorGridlines = False
        valueAxis.HasMajorGridlines = True

        ' Set the graph the scale destribution of the m2m results
        valueAxis.MinimumScale = 1
        ' With major unit 1 the gridlines fall at 1, 2, 3, 4 and 5, the 0.2 above 5 leaves
        ' headroom over the top line, and the category axis crosses at the bottom value 1.
        valueAxis.MaximumScale = 5.2
        valueAxis.MajorUnit = 1
        valueAxis.MinorUnit = 0.5
        valueAxis.CrossesAt = 1

        CloseGraphChart(oChart)
    End Sub

End Class
