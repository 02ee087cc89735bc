' Base of the charts placed on polling slides (pictures drawn by the chart engine, or Graph charts): the shape named
' TPChart, its animation, and the default results and bullet labels a new chart shows.
Imports Lorvonia.TTSessionLibrary
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public MustInherit Class TPChart
    Implements ITPChart

    ''' <summary>The label kinds a chart's LabelFormat tag holds.</summary>
    Public Enum TpChartLabelType
        TEXT = 0
        BULLETS = 1
    End Enum

    Protected Const OFFICE2003 As Integer = 11
    Protected Const OFFICE2007 As Integer = 12

    Public MustOverride ReadOnly Property ChartType As ITPChart.TpChartType Implements ITPChart.ChartType

    Public Overridable ReadOnly Property IsGraph As Boolean Implements ITPChart.IsGraph
        Get
            Return False
        End Get
    End Property

    ''' <summary>A new chart replaces the slide's old one.</summary>
    Public Overridable Sub AddChart(question As TTQuestion, ByRef slide As PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType, isNewSlide As Boolean) Implements ITPChart.AddChart
        Dim oOld As PowerPoint.Shape = GetShape(slide, "TPChart")
        If oOld IsNot Nothing Then oOld.Delete()
    End Sub

    Public MustOverride Sub ShowResults(results As TTResults, ByRef chartShape As PowerPoint.Shape, numberFormat As TTTPSettings.DataValueFormat, ByRef slide As PowerPoint.Slide) Implements ITPChart.ShowResults

    Public Overridable Sub ResetChart(question As TTQuestion, ByRef chartShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide) Implements ITPChart.ResetChart
        ShowResults(GenerateDefaultResults(question, 0), chartShape, g_oSettings.TPChartValueFormat, slide)
    End Sub

    Public Overridable Sub ClearChart(question As TTQuestion, ByRef chartShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide) Implements ITPChart.ClearChart
        ResetChart(question, chartShape, slide)
    End Sub

    Protected Overridable Sub PopulateChart(question As TTQuestion, ByRef chartShape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide)
        ShowResults(GenerateDefaultResults(question, 1), chartShape, g_oSettings.TPChartValueFormat, slide)
    End Sub

    ''' <summary>The chart's picture becomes the image in the file.</summary>
    Protected Sub ReplaceChart(ByRef chartShape As PowerPoint.Shape, ByVal sFile As String)
        chartShape.Fill.UserPicture(sFile)
    End Sub

    Public Function HasAnimation(ByRef oChartShape As PowerPoint.Shape) As Boolean Implements ITPChart.HasAnimation
        Dim oSeq As PowerPoint.Sequence = CType(oChartShape.Parent, PowerPoint.Slide).TimeLine.MainSequence
        For i As Integer = 1 To oSeq.Count
            If oSeq.Item(i).Shape Is oChartShape Then Return True
        Next
        Return False
    End Function

    ''' <summary>The chart's effects follow the polling slide's settings (shown when polling closes, or live).</summary>
    Public Overridable Sub AddAnimation(ByRef chartShape As PowerPoint.Shape) Implements ITPChart.AddAnimation
        Dim oTPSlide As TPPollingSlide = TryCast(TPSlides.LoadSlide(CType(chartShape.Parent, PowerPoint.Slide), True), TPPollingSlide)
        If oTPSlide IsNot Nothing Then oTPSlide.SetChartAnimations(Nothing)
    End Sub

    Public Sub RemoveAnimation(ByRef chartShape As PowerPoint.Shape) Implements ITPChart.RemoveAnimation
        Dim oSeq As PowerPoint.Sequence = CType(chartShape.Parent, PowerPoint.Slide).TimeLine.MainSequence
        For i As Integer = oSeq.Count To 1 Step -1
            If oSeq.Item(i).Shape Is chartShape Then oSeq.Item(i).Delete()
        Next
    End Sub

    ''' <summary>Only Graph charts have a datasheet to open.</summary>
    Public Overridable Sub OpenWorkbook(ByRef chartshape As PowerPoint.Shape, ByRef slide As PowerPoint.Slide) Implements ITPChart.OpenWorkbook
    End Sub

    ''' <summary>The chart object for a slide's TPChart shape, from the shape's kind and Type tag.</summary>
    Public Shared Function LoadChart(ByVal tpSlide As TPPollingSlide, ByVal chartShape As PowerPoint.Shape) As ITPChart
        Dim eType As ITPChart.TpChartType = ITPChart.TpChartType.VERTICAL
        If chartShape.Tags("Type") <> "" Then eType = CType(CInt(chartShape.Tags("Type")), ITPChart.TpChartType)
        Select Case eType
            Case ITPChart.TpChartType.WORDCLOUD
                Return New TPWordCloudChart(tpSlide)
            Case ITPChart.TpChartType.M2M
                Return New TPM2MGraph(tpSlide)
            Case ITPChart.TpChartType.RESPONSESONLY
                Return New TPResponsesOnlyGraph(tpSlide)
            Case ITPChart.TpChartType.HORIZONTAL
                Return New HorizontalCustomImageChart(tpSlide)
            Case ITPChart.TpChartType.OFFSET
                Return New OffsetCustomImageChart(tpSlide)
            Case Else
                Return New VariableCustomImageChart(tpSlide, eType)
        End Select
    End Function

    ''' <summary>The Graph datasheet's number format for a value format.</summary>
    Protected Shared Function GetChartValueFormat(ByVal eFormat As TTTPSettings.DataValueFormat) As String
        Dim sDec As String = PowerPointCulture.NumberFormat.NumberDecimalSeparator
        Select Case eFormat
            Case TTTPSettings.DataValueFormat.ABS_COUNT
                Return "0"
            Case TTTPSettings.DataValueFormat.PER_1_DEC
                Return "0" & sDec & "0%"
            Case TTTPSettings.DataValueFormat.PER_2_DEC
                Return "0" & sDec & "00%"
            Case Else
                Return "0%"
        End Select
    End Function

    ''' <summary>Office colours are BGR; this gives the opaque ARGB value of the same colour.</summary>
    Public Shared Function FixColor(ByVal color As Integer) As Integer
        Return Drawing.Color.FromArgb(255, color And &HFF, (color >> 8) And &HFF, (color >> 16) And &HFF).ToArgb()
    End Function

    ''' <summary>Results a chart shows before polling: one per answer, each count the factor times its position (0: empty).</summary>
    Public Shared Function GenerateDefaultResults(ByVal question As TTQuestion, ByVal factor As Double) As TTResults
        Dim oResults As New TTResults
        Dim mc As MultiChoiceQuestion = TryCast(question, MultiChoiceQuestion)
        If mc IsNot Nothing Then
            For i As Integer = 0 To mc.AnswerCount - 1
                oResults.Results.Add(New TTResult(mc.Answers(i).Text, mc.GetBullet(i), factor * (i + 1)))
                oResults.Responses += CInt(factor * (i + 1))
            Next
        End If
        oResults.Responders = oResults.Responses
        Return oResults
    End Function

    ''' <summary>The bullet labels of the slide's answers, then numbers for any further results.</summary>
    Public Shared Function GetChartBullets(ByVal slide As PowerPoint.Slide) As String()
        Dim oBullets As New List(Of String)
        Dim oTPSlide As TPPollingSlide = TryCast(TPSlides.LoadSlide(slide), TPPollingSlide)
        Dim mc As MultiChoiceQuestion = If(oTPSlide Is Nothing, Nothing, TryCast(oTPSlide.Question, MultiChoiceQuestion))
        If mc IsNot Nothing Then
            For i As Integer = 0 To mc.AnswerCount - 1
                oBullets.Add(mc.GetBullet(i))
            Next
        End If
        For i As Integer = oBullets.Count + 1 To 100
            oBullets.Add(CStr(i))
        Next
        Return oBullets.ToArray
    End Function

End Class
