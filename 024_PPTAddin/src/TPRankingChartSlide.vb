' Builds and refreshes a PowerPoint slide that shows ranking results as an MS Graph chart. It
' draws a 3D bubble chart when a Y criterion is set and a 3D column chart of X values when it is
' not. The ranking definition is held in oData; SaveSlide stores it in the slide's RankingData tag
' and LoadSlide reads it back. PopulateSlide recreates the TPChart OLE shape, fills its datasheet
' with placeholder rows from GetBlankData through the clipboard, and formats the chart. During a
' slide show, ShowResults pastes rows from GetLiveData, fetched over the named pipe, into the same
' datasheet. Convert2008Slide rebuilds a slide from older tags, using data staged in the shared
' ConversionData list.
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Interop.PowerPoint
Imports Turning.TTNamedPipe
Imports TTMessage = Turning.TTNamedPipe.TTMessage
Imports Lorvonia.TTSessionLibrary
Imports CYVIRO

Friend Class TPRankingChartSlide
    Inherits TPChartSlide

    ''' <summary>
    ''' Both label flags affect only the data labels set in FormatRnkXY, and only when
    ''' PowerPointVersion is above 9.
    ''' </summary>
    Private _ShowBubbleName As Boolean = True
    Private _ShowBubbleSize As Boolean = True
    Private oData As TTRankingData = Nothing
    ''' <summary>
    ''' Holds the largest X written by GetBlankData or GetLiveData.
    ''' </summary>
    Private dMax As Double = 0
    Friend Shared ConversionItems As New SortedList(Of String, TTRankingItem)
    ''' <summary>
    ''' Keyed by the first segment of a slide's RANKID tag. Convert2008Slide takes out and removes
    ''' the matching entry, so each entry serves at most one slide.
    ''' </summary>
    Friend Shared ConversionData As New SortedList(Of String, TTRankingData)
    Private Shared bFirstTime As Boolean = True

    Public Property ShowBubbleName() As Boolean

        Get
            Return _ShowBubbleName
        End Get
        Set(ByVal Value As Boolean)
            _ShowBubbleName = Value
        End Set
    End Property

    Public Property ShowBubbleSize() As Boolean

        Get
            Return _ShowBubbleSize
        End Get
        Set(ByVal Value As Boolean)
            _ShowBubbleSize = Value
        End Set
    End Property

    ''' <summary>
    ''' A slide is X-only when no Y criterion is set. This chooses the column layout over the bubble
    ''' layout in both data builders and in PopulateRankingChart, so oData must be loaded before it
    ''' is read.
    ''' </summary>
    Private ReadOnly Property IsXOnly() As Boolean

        Get
            If oData.YAxis = "" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides Sub LoadSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.LoadSlide(oSlide)
        ' Replaces any earlier data with the text that SaveSlide wrote into the RankingData tag.
        oData = New TTRankingData(Nothing)
        oData.LoadText(oSlide.Tags("RankingData"))
    End Sub

    Public Overrides Sub SaveSlide()
        MyBase.SaveSlide()
        _slide.Tags.Add("RankingData", oData.SaveText)
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Ranking Chart"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.RankingChartSlide
        End Get
    End Property

    Public Overrides Sub Convert2008Slide(ByRef oSlide As PowerPoint.Slide)
        Dim sRankID As String

        _slide = oSlide

        oSlide.Tags.Add("Type", ITPSlide.TPSlideType.RankingChartSlide)

        ' The rank ID is the text before the first |smicln| separator. A tag without that
        ' separator is used whole.
        sRankID = Split(oSlide.Tags("RANKID"), "|smicln|")(0)

        If PPTAddin.TPRankingChartSlide.ConversionData.ContainsKey(sRankID) Then
            oData = PPTAddin.TPRankingChartSlide.ConversionData(sRankID)
            PPTAddin.TPRankingChartSlide.ConversionData.Remove(sRankID)
        Else
            ' With no staged entry, the slide starts from empty ranking data and only receives the
            ' axis titles from the old tags.
            oData = New TTRankingData(Nothing)
        End If


        oData.XAxis = oSlide.Tags("XTITLE")
        oData.YAxis = oSlide.Tags("YTITLE")
        oData.ZAxis = oSlide.Tags("ZTITLE")

        ' Tag text is converted implicitly to Boolean, so it must read as a Boolean value such as
        ' True or False; any other text raises a cast error.
        ShowBubbleSize = oSlide.Tags("BUBBLESIZEVISIBLE")
        ShowBubbleName = oSlide.Tags("BUBBLENAMEVISIBLE")

        _slide.Tags.Add("RankingData", oData.SaveText)

        PopulateSlide(oSlide)
    End Sub

    Public Overrides Sub ToggleChartValue()

    End Sub

    Private Function GetBlankData() As String
        ' Builds tab-separated placeholder text for the datasheet and overwrites each item's X and
        ' Y with its index. In XY mode the first row holds the X values after a leading tab. Each
        ' item then adds two rows: its name and Y, and a nameless row with its Z. Both rows are
        ' shifted right by the item's index, so each item gets its own column. For items A and B
        ' the text is: tab 0 tab 1 / A tab 0 / tab Z(A) / B tab tab 1 / tab tab Z(B).
        Dim sData As New StringBuilder(1000)
        Dim i As Integer

        If IsXOnly = False Then

            'XY Data

            For i = 0 To oData.Items.Count - 1
                oData.Items(i).X = i
                oData.Items(i).Y = i
                sData.Append(ControlChars.Tab & oData.Items(i).X)
            Next

            For i = 0 To oData.Items.Count - 1
                oData.Items(i).Y = i
                sData.Append(ControlChars.NewLine & oData.Items(i).Name & ControlChars.Tab & StrDup(i, ControlChars.Tab) & oData.Items(i).Y)
                sData.Append(ControlChars.NewLine & ControlChars.Tab & StrDup(i, ControlChars.Tab) & oData.Items(i).Z)
            Next

            ' After the loop, i equals the item count, or 0 when there are no items, so dMax
            ' becomes the item count.
            dMax = i
        Else

            'X Only data

            sData.Append(ControlChars.NewLine)

            ' X-only text starts with an empty row, followed by one line per item of the form Name
            ' tab X.
            For i = 0 To oData.Items.Count - 1
                oData.Items(i).X = i
                oData.Items(i).Y = i
                sData.AppendLine(oData.Items(i).Name & ControlChars.Tab & oData.Items(i).X)
            Next

            dMax = i
        End If


        Return sData.ToString
    End Function


    Private Function GetLiveData() As String
        ' Sends the serialized ranking definition with TPMSG_GETRANKINGDATA. It builds datasheet
        ' text from the returned items in the same layout as GetBlankData, and returns an empty
        ' string when GetData returns Nothing. dMax is raised to the largest returned X but is
        ' never lowered here.
        Dim oMsgReq As TTMessage
        Dim oMsgResp As TTMessage
        Dim oRankings As List(Of TTRankingItem)
        Dim sData As StringBuilder
        Dim i As Integer

        oMsgReq = g_oPipeClient.CreateMessage(Messages.ClientMessages.TPMSG_GETRANKINGDATA)
        oMsgReq.Value("RankingData") = oData.SaveText

        oMsgResp = g_oPipeClient.GetData(oMsgReq, 2000)

        If Not oMsgResp Is Nothing Then
            oRankings = TTRankingItem.LoadText(oMsgResp.Value("Results"))

            If oRankings.Count > 0 Then
                ' With no Y criterion, every item gets Y 0 and size 3. With Y but no Z criterion,
                ' every bubble gets size 3, so all bubbles are drawn at one size.
                If oData.YAxis = "" Then
                    For i = 0 To oRankings.Count - 1
                        oRankings(i).Y = 0
                        oRankings(i).Z = 3
                    Next
                ElseIf oData.ZAxis = "" Then
                    For i = 0 To oRankings.Count - 1
                        oRankings(i).Z = 3
                    Next
                End If
            End If
            sData = New StringBuilder(1000)
            If IsXOnly = False Then
                For i = 0 To oRankings.Count - 1
                    sData.Append(ControlChars.Tab & oRankings(i).X)
                    If dMax < oRankings(i).X Then
                        dMax = oRankings(i).X
                    End If
                Next

                For i = 0 To oRankings.Count - 1
                    sData.Append(ControlChars.NewLine & oRankings(i).Name & ControlChars.Tab & StrDup(i, ControlChars.Tab) & oRankings(i).Y)
                    sData.Append(ControlChars.NewLine & ControlChars.Tab & StrDup(i, ControlChars.Tab) & oRankings(i).Z)
                Next
            Else

                sData.Append(ControlChars.NewLine)

                For i = 0 To oRankings.Count - 1
                    sData.AppendLine(oRankings(i).Name & ControlChars.Tab & oRankings(i).X)
                    If dMax < oRankings(i).X Then
                        dMax = oRankings(i).X
                    End If
                Next
            End If

            Return sData.ToString
        Else
            Return ""
        End If

    End Function


    '********************************************************************************
    'Populate Ranking chart slide.
    '********************************************************************************
    Private Function PopulateRankingChart(ByVal oChartGraph As Graph.Chart) As Integer
        ' Replaces the passed chart with the object from the slide's TPChart shape. Returns -1
        ' when that shape or its datasheet can't be reached; otherwise the function ends without a
        ' Return and yields 0.
        Dim oWorkSheet As Graph.DataSheet
        Dim e As System.Exception
        Dim sLabels(2) As String

        Try
            oChartGraph = _slide.Shapes("TPChart").OLEFormat.Object
            oWorkSheet = oChartGraph.Application.DataSheet
        Catch e
            Return -1
        End Try

        sLabels(0) = oData.XAxis
        sLabels(1) = oData.YAxis
        sLabels(2) = oData.ZAxis

        ' Clearing first stops rows from a longer earlier item list from staying in the datasheet.
        oWorkSheet.Cells.ClearContents()

        ' The text is pasted at cell (1,1), so tabs split it into columns and line breaks into
        ' rows. The clipboard is then set to an empty string, replacing whatever the user had
        ' copied.
        Clipboard.SetDataObject(GetBlankData)
        oWorkSheet.Cells(1, 1).Paste()

        oChartGraph.HasLegend = True
        oChartGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom

        Clipboard.SetDataObject("")

        ReleaseCOMObjects(oWorkSheet)

        If IsXOnly Then
            FormatRnkXOnly(_slide, oChartGraph)
        Else
            FormatRnkXY(_slide, oChartGraph)
        End If

        CloseChartGraph(oChartGraph)

    End Function

    ''' <summary>
    ''' Formats the chart as a 3D bubble chart with titled X and Y axes. When a Z criterion is set,
    ''' it becomes the chart title through the BubbleSizeX resource.
    ''' </summary>
    Private Sub FormatRnkXY(ByRef CurSlide As PowerPoint.Slide, ByRef oChartGraph As Graph.Chart)
        Dim oSeries As Graph.Series
        Dim ChartObj As Graph.Chart = oChartGraph

        With ChartObj
            .ChartArea.ClearFormats()

            .DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlInterpolated

            .ChartType = Graph.XlChartType.xlBubble3DEffect

            .PlotArea.Border.LineStyle = 1

            oChartGraph.Axes(Graph.XlAxisType.xlCategory, Graph.XlAxisGroup.xlPrimary).HasTitle = True
            oChartGraph.Axes(Graph.XlAxisType.xlCategory, Graph.XlAxisGroup.xlPrimary).TickLabels.Font.Size = 12
            oChartGraph.Axes(Graph.XlAxisType.xlCategory, Graph.XlAxisGroup.xlPrimary).AxisTitle.Font.Size = 18
            oChartGraph.Axes(Graph.XlAxisType.xlCategory, Graph.XlAxisGroup.xlPrimary).AxisTitle.Text = oData.XAxis

            oChartGraph.Axes(Graph.XlAxisType.xlValue, Graph.XlAxisGroup.xlPrimary).HasTitle = True
            oChartGraph.Axes(Graph.XlAxisType.xlValue, Graph.XlAxisGroup.xlPrimary).TickLabels.Font.Size = 12
            oChartGraph.Axes(Graph.XlAxisType.xlValue, Graph.XlAxisGroup.xlPrimary).AxisTitle.Font.Size = 18
            oChartGraph.Axes(Graph.XlAxisType.xlValue, Graph.XlAxisGroup.xlPrimary).AxisTitle.Text = oData.YAxis

            If oData.ZAxis <> "" Then
                oChartGraph.HasTitle = True
                oChartGraph.ChartTitle.Font.Size = 18
                oChartGraph.ChartTitle.Text = DisplayString(My.Resources.Localization.BubbleSizeX, oData.ZAxis)
            End If


            With .Axes(Graph.XlAxisType.xlCategory)
                ' For unpaired rankings both axes are fixed to the range 0 to oData.Scale; paired
                ' rankings keep automatic scaling. Both axes cross at 5 in either case.
                If oData.IsPaired = False Then
                    .Minimumscale = 0
                    .Maximumscale = oData.Scale
                End If

                .MajorTickMark = Graph.XlTickMark.xlTickMarkCross
                .MinorTickMark = Graph.XlTickMark.xlTickMarkCross
                .TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionLow
                .CrossesAt = 5
            End With


            With .Axes(Graph.XlAxisType.xlValue)
                If oData.IsPaired = False Then
                    .Minimumscale = 0
                    .Maximumscale = oData.Scale
                End If

                .MajorTickMark = Graph.XlTickMark.xlTickMarkCross
                .MinorTickMark = Graph.XlTickMark.xlTickMarkCross
                .TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionLow
                .CrossesAt = 5
            End With

            'Give the series a nice label
            For Each oSeries In oChartGraph.SeriesCollection
                oSeries.HasDataLabels = True
                ' At version 9 or lower, labels are only switched on and keep their default
                ' content. Above that, they are centred and show bubble size and series name
                ' according to the two flags, and never the value.
                If PowerPointVersion > 9 Then
                    oSeries.DataLabels.Position = Graph.XlDataLabelPosition.xlLabelPositionCenter
                    oSeries.DataLabels.ShowBubbleSize = ShowBubbleSize
                    oSeries.DataLabels.ShowSeriesName = ShowBubbleName
                    oSeries.DataLabels.showvalue = False
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' Formats a 3D column chart with an empty title and a bottom legend, and adds major gridlines
    ''' on the value axis.
    ''' </summary>
    Private Sub FormatRnkXOnly(ByRef CurSlide As PowerPoint.Slide, ByRef oChartGraph As Graph.Chart)
        With oChartGraph
            .ChartArea.ClearFormats()

            .DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlInterpolated

            .ChartType = Graph.XlChartType.xl3DColumn
            ' These 3D view settings are made through late binding on CObj rather than through the
            ' typed chart interface.
            CObj(oChartGraph).Rotation = 50
            CObj(oChartGraph).Elevation = 15
            CObj(oChartGraph).RightAngleAxes = True
            CObj(oChartGraph).GapDepth = 0
            .Walls.Border.Weight = 1

            .HasLegend = True
            .HasTitle = True

            With .Legend
                .Font.Size = 12
                .Position = Graph.XlLegendPosition.xlLegendPositionBottom
            End With

            With .ChartTitle
                .Font.Size = 24
                .Text = ""
            End With

            With .Axes(Graph.XlAxisType.xlCategory)
                .MajorTickMark = -4142
                .TickLabelPosition = -4142
            End With

            With .Axes(Graph.XlAxisType.xlValue)
                .HasMajorGridlines = True
                .TickLabels.Font.size = 18
            End With

        End With
    End Sub

    Public Overrides Sub PopulateSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.PopulateSlide(oSlide)

        ' Saving comes before the shapes are removed, so the ranking definition stays in the
        ' slide's tags.
        SaveSlide()

        ' Deletes every shape, walking from the last index down, because each deletion shifts the
        ' indexes of the shapes after it.
        For i As Integer = oSlide.Shapes.Count To 1 Step -1
            oSlide.Shapes(i).Delete()
        Next

        Dim bCultureChanged As Boolean


        ' SetCulture's result tells whether the culture has to be restored at the end.
        bCultureChanged = SetCulture(Nothing)
        Dim oShape As PowerPoint.Shape
        ' The chart is created just beyond the slide's right edge and filled and formatted there.
        ' Only afterwards is it moved to the left edge and made visible.
        oShape = _
                    oSlide.Shapes.AddOLEObject(PPApp.ActivePresentation.PageSetup.SlideWidth + 1, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, PPApp.ActivePresentation.PageSetup.SlideHeight, "MSGraph.Chart", "", MsoTriState.msoFalse, "", 0, "", MsoTriState.msoFalse)
        ' PopulateRankingChart, ShowResults and ValidateSlide all find the chart by the name
        ' TPChart.
        oShape.Name = "TPChart"
        Dim oChartGraph As Graph.Chart = oShape.OLEFormat.Object
        PopulateRankingChart(oChartGraph)

        oShape.Left = 0
        oShape.Visible = MsoTriState.msoTrue

        If bCultureChanged Then RestoreCulture()
    End Sub

    Private Sub ShowResults()
        ' Replaces the datasheet contents of the existing TPChart with live results and does not
        ' reformat the chart, so the chart type, axes and labels stay as PopulateSlide set them.
        Dim oShape As PowerPoint.Shape
        Dim oChart As Graph.Chart
        Dim oWorkSheet As Microsoft.Office.Interop.Graph.DataSheet

        Dim bCultureChanged As Boolean


        bCultureChanged = SetCulture(Nothing)
        oShape = _slide.Shapes("TPChart")

        oChart = oShape.OLEFormat.Object

        Clipboard.SetDataObject(GetLiveData)
        oWorkSheet = oChart.Application.DataSheet
        oWorkSheet.Cells.ClearContents()
        oWorkSheet.Cells(1, 1).Paste()
        Clipboard.SetDataObject("")


        CloseChartGraph(oChart)

        ' Under POWERPOINT2007 the OLE object is fetched and closed a second time before
        ' RefreshGraph runs.
        If PowerPointVersion = POWERPOINT2007 Then
            oChart = oShape.OLEFormat.Object
            CloseChartGraph(oChart)
        End If

        RefreshGraph(oShape)

        If bCultureChanged Then RestoreCulture()
    End Sub

    Public Overrides Sub HandleSlideShowNextSlide()
        ShowResults()
    End Sub

    ''' <summary>
    ''' Maps the first three criteria to the X, Y and Z axes, leaves any axis without a criterion
    ''' blank, and ignores extra entries. A single criterion therefore makes the slide X-only.
    ''' </summary>
    Private Sub LoadCriteria(ByVal oCriteria As List(Of String))
        If oCriteria.Count > 0 Then
            oData.XAxis = oCriteria(0)
        Else
            oData.XAxis = ""
        End If

        If oCriteria.Count > 1 Then
            oData.YAxis = oCriteria(1)
        Else
            oData.YAxis = ""
        End If

        If oCriteria.Count > 2 Then
            oData.ZAxis = oCriteria(2)
        Else
            oData.ZAxis = ""
        End If
    End Sub

    Public Sub SetData(_Data As TTRankingData)
        oData = _Data
    End Sub

    Public Overrides Sub ValidateSlide()
        ' When the slide has no TPChart shape, the user is offered a rebuild. Answering No leaves
        ' the slide unchanged; any other answer rebuilds the chart with placeholder data through
        ' PopulateSlide.
        Dim bAutoFixRequired As Boolean = False

        If GetShape(_slide, "TPChart") Is Nothing Then
            bAutoFixRequired = True
        End If

        If bAutoFixRequired Then
            If TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbNewLine & vbNewLine &
                           "-" & My.Resources.Localization.MustContainChart & vbNewLine & vbNewLine &
                           DisplayString(My.Resources.Localization.AutoFixPrompt, My.Application.Info.ProductName) & vbNewLine & My.Resources.Localization.DemoteSlideDescription,
                           MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = System.Windows.Forms.DialogResult.No Then

                Exit Sub
            End If
            PopulateSlide(_slide)

        End If

    End Sub
End Class
