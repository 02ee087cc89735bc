' Stand-in for the MS Graph interop (Microsoft.Office.Interop.Graph): an embedded chart with its datasheet (series in
' rows: row 1 holds the category labels, column 1 the series names), axes, series, points and labels, kept in memory.
Namespace Microsoft.Office.Interop.Graph

    Public Class Chart
        Private ReadOnly axesByType As New Dictionary(Of XlAxisType, Axis)
        Private ReadOnly series As New Dictionary(Of Integer, Series)
        Public ReadOnly Property Application As New Application
        Public Property ChartType As XlChartType = XlChartType.xl3DColumn
        Public Property HasLegend As Boolean = True
        Public Property HasTitle As Boolean
        Public ReadOnly Property ChartTitle As New TextElement
        Public ReadOnly Property Legend As New Legend
        Public ReadOnly Property PlotArea As New Area
        Public ReadOnly Property ChartArea As New Area
        Public ReadOnly Property Walls As New Area
        Public Property DisplayBlanksAs As XlDisplayBlanksAs
        ''' <summary>The 3-D view of a column chart (degrees; right-angle axes; depth between the series).</summary>
        Public Property Rotation As Integer = 20
        Public Property Elevation As Integer = 15
        Public Property RightAngleAxes As Boolean
        Public Property GapDepth As Integer = 150

        Public Function Axes(Type As XlAxisType, Optional AxisGroup As XlAxisGroup = XlAxisGroup.xlPrimary) As Axis
            If Not axesByType.ContainsKey(Type) Then axesByType(Type) = New Axis
            Return axesByType(Type)
        End Function

        ''' <summary>Without an index: the series collection; with one: that series (a datasheet row below row 1).</summary>
        Public Function SeriesCollection(Optional Index As Integer = 0) As Object
            If Index = 0 Then Return New SeriesList(Me)
            ' Any index gets a series here, even past the datasheet's last row, unlike MS Graph,
            ' which raises an error for a series that does not exist.
            If Not series.ContainsKey(Index) Then series(Index) = New Series(Application.DataSheet, Index + 1)
            Return series(Index)
        End Function

        ''' <summary>
        ''' Does nothing here, while MS Graph redraws the chart.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        ''' <summary>The charts made here (columns, lines, bubbles) have both axes.</summary>
        Default Public ReadOnly Property HasAxis(Index1 As XlAxisType, Optional Index2 As XlAxisGroup = XlAxisGroup.xlPrimary) As Boolean
            Get
                ' Always True and read-only here, whatever the axis or group, unlike MS Graph,
                ' where HasAxis can be set to add or remove an axis.
                Return True
            End Get
        End Property
    End Class

    Public Class SeriesList
        Implements IEnumerable
        Private ReadOnly chart As Chart
        Friend Sub New(c As Chart)
            chart = c
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Math.Max(0, chart.Application.DataSheet.LastRow - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(1, Count).Select(Function(i) chart.SeriesCollection(i)).GetEnumerator()
        End Function
    End Class

    Public Class Application
        Public ReadOnly Property DataSheet As New DataSheet
        ''' <summary>The chart reads its datasheet directly, so there is nothing to send back.</summary>
        Public Sub Update()
        End Sub
        ''' <summary>
        ''' Does nothing here, while MS Graph closes the Graph application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class DataSheet
        Friend ReadOnly Values As New Dictionary(Of Long, Object)
        ''' <summary>Without row and column: every cell.</summary>
        Public Function Cells(Optional Row As Integer = 0, Optional Column As Integer = 0) As Range
            Return New Range(Me, Row, Column)
        End Function
        ''' <summary>A block of cells by address such as "A1:J10" (only its number format is set through it).</summary>
        Default Public ReadOnly Property Range(Address As String) As Range
            Get
                ' The address is ignored, and the range covers the whole sheet, so ClearContents
                ' through it empties every cell, unlike MS Graph, which clears only that block. A
                ' NumberFormat set here stays on this new object and changes no cell.
                Return New Range(Me, 0, 0)
            End Get
        End Property
        Friend ReadOnly Property LastRow As Integer
            Get
                Return If(Values.Count = 0, 0, CInt(Values.Keys.Max(Function(k) k \ 1000)))
            End Get
        End Property
        Friend ReadOnly Property LastColumn As Integer
            Get
                Return If(Values.Count = 0, 0, CInt(Values.Keys.Max(Function(k) k Mod 1000)))
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly sheet As DataSheet
        Private ReadOnly key As Long
        Public Property NumberFormat As String
        Friend Sub New(s As DataSheet, r As Integer, c As Integer)
            sheet = s
            key = r * 1000L + c
        End Sub
        ''' <summary>An empty cell reads as an empty string.</summary>
        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                Return If(sheet.Values.TryGetValue(key, v), v, "")
            End Get
            Set(v As Object)
                If v Is Nothing OrElse v.ToString() = "" Then sheet.Values.Remove(key) Else sheet.Values(key) = v
            End Set
        End Property
        Public Sub ClearContents()
            If key = 0 Then sheet.Values.Clear() Else sheet.Values.Remove(key)
        End Sub
        ''' <summary>Pastes the clipboard's text (tab-separated columns, one row a line) from this cell on.</summary>
        Public Sub Paste()
            Dim lines = System.Windows.Forms.Clipboard.GetText().Replace(vbCrLf, vbLf).Split(ChrW(10))
            For r = 0 To lines.Length - 1
                Dim cells = lines(r).Split(ChrW(9))
                For c = 0 To cells.Length - 1
                    sheet.Cells(CInt(key \ 1000) + r, CInt(key Mod 1000) + c).Value = cells(c)
                Next
            Next
        End Sub
    End Class

    Public Class Series
        Private ReadOnly sheet As DataSheet
        Private ReadOnly row As Integer
        Private ReadOnly pts As New Dictionary(Of Integer, Point)
        Public Property HasDataLabels As Boolean
        Public Property Smooth As Boolean
        Public ReadOnly Property Fill As New Fill
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property DataLabels As DataLabels
        Friend Sub New(s As DataSheet, r As Integer)
            sheet = s
            row = r
            DataLabels = New DataLabels(Me)
        End Sub
        ''' <summary>Without an index: the points collection; with one: that point (a datasheet column after column 1).</summary>
        Public Function Points(Optional Index As Integer = 0) As Object
            If Index = 0 Then Return New PointList(Math.Max(0, sheet.LastColumn - 1))
            ' As with SeriesCollection, any index gets a point here, unlike MS Graph, which raises
            ' an error for a point past the last.
            If Not pts.ContainsKey(Index) Then pts(Index) = New Point
            Return pts(Index)
        End Function
    End Class

    Public Class PointList
        Public ReadOnly Property Count As Integer
        Friend Sub New(n As Integer)
            Count = n
        End Sub
    End Class

    Public Class Point
        Public Property Explosion As Integer
        Public ReadOnly Property Fill As New Fill
        Public ReadOnly Property DataLabel As New DataLabel
    End Class

    Public Class Fill
        Public Property Visible As Boolean = True
        Public Property Type As Microsoft.Office.Core.MsoFillType = Microsoft.Office.Core.MsoFillType.msoFillSolid
        Public ReadOnly Property ForeColor As New ChartColor
        Public Sub Solid()
            Type = Microsoft.Office.Core.MsoFillType.msoFillSolid
        End Sub
    End Class

    Public Class ChartColor
        Public Property SchemeColor As Integer
        Public Property RGB As Integer
    End Class

    Public Class Border
        Public Property LineStyle As Integer
        Public Property Weight As Integer
    End Class

    Public Class Area
        Public ReadOnly Property Border As New Border
        ''' <summary>
        ''' Does nothing here, while MS Graph resets the area's formatting.
        ''' </summary>
        Public Sub ClearFormats()
        End Sub
    End Class

    Public Class ChartFont
        Public Property Size As Single = 10
        Public Property ColorIndex As Integer
        Public Property Color As Integer
    End Class

    Public Class TextElement
        Public Property Text As String
        Public ReadOnly Property Font As New ChartFont
    End Class

    Public Class Legend
        Private ReadOnly entries As New Dictionary(Of Integer, DataLabel)
        Public Property Position As XlLegendPosition
        Public ReadOnly Property Font As New ChartFont
        Public Function LegendEntries(Index As Integer) As DataLabel
            If Not entries.ContainsKey(Index) Then entries(Index) = New DataLabel
            Return entries(Index)
        End Function
    End Class

    ''' <summary>A point's label (or a legend entry): its font.</summary>
    Public Class DataLabel
        Public ReadOnly Property Font As New ChartFont
        Public Property ColorIndex As Integer
    End Class

    ''' <summary>The labels of a series, one per point.</summary>
    Public Class DataLabels
        Private ReadOnly series As Series
        Public Property Position As XlDataLabelPosition
        Public Property ShowValue As Boolean
        Public Property ShowSeriesName As Boolean
        Public Property ShowBubbleSize As Boolean
        Friend Sub New(s As Series)
            series = s
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return series.Points().Count
            End Get
        End Property
        Public Function Item(Index As Integer) As DataLabel
            Return series.Points(Index).DataLabel
        End Function
    End Class

    Public Class Axis
        Public Property HasTitle As Boolean
        Public ReadOnly Property AxisTitle As New TextElement
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property TickLabels As New TextElement
        Public Property CrossesAt As Double
        Public Property HasMajorGridlines As Boolean
        Public Property HasMinorGridlines As Boolean
        Public Property MajorTickMark As XlTickMark
        Public Property MinorTickMark As XlTickMark
        Public Property MajorUnit As Double
        Public Property MinorUnit As Double
        Public Property MaximumScale As Double
        Public Property MinimumScale As Double
        Public Property ReversePlotOrder As Boolean
        Public Property TickLabelPosition As XlTickLabelPosition
        Public Property TickLabelSpacing As Integer
    End Class

End Namespace
