' A slide that repeats a polling slide's results as a chart of its own kind (Tools, Result slide). The source slide and
' the chart kind are kept in the slide's tags.
Imports Lorvonia.TTSessionLibrary
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Friend Class TPMultiChoiceResultSlide
    Inherits TPChartSlide

    ''' <summary>
    ''' GUID of the source polling slide. It stays Guid.Empty until SetData or LoadSlide sets it,
    ''' and ShowResults draws nothing if no polling slide is found for it.
    ''' </summary>
    Private _Primary As Guid = Guid.Empty
    Private _ChartType As ITPChart.TpChartType = ITPChart.TpChartType.VERTICAL
    ''' <summary>
    ''' Starts from the global setting when the object is created; LoadSlide replaces it when the
    ''' slide has a numeric tag.
    ''' </summary>
    Private _NumberFormat As TTTPSettings.DataValueFormat = g_oSettings.TPChartValueFormat

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Result Slide"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.MultiChoiceResultSlide
        End Get
    End Property

    Public Overrides ReadOnly Property ChartType As ITPChart.TpChartType
        Get
            Return _ChartType
        End Get
    End Property

    Public Sub SetData(ByVal oSource As TPPollingSlide, ByVal eChartType As ITPChart.TpChartType)
        ' Only the GUID is kept, not the slide object, so the link survives a reload through the
        ' PrimaryGUID tag.
        _Primary = oSource.SlideGUID
        _ChartType = eChartType
    End Sub

    Public Overrides Sub LoadSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.LoadSlide(oSlide)
        ' An empty tag keeps the current GUID; text that is not a valid GUID makes the Guid
        ' constructor throw.
        If oSlide.Tags("PrimaryGUID") <> "" Then _Primary = New Guid(oSlide.Tags("PrimaryGUID"))
        ' Non-numeric or missing tags are skipped, so the field defaults stay.
        If IsNumeric(oSlide.Tags("ChartType")) Then _ChartType = CType(CInt(oSlide.Tags("ChartType")), ITPChart.TpChartType)
        If IsNumeric(oSlide.Tags("NumberFormat")) Then _NumberFormat = CType(CInt(oSlide.Tags("NumberFormat")), TTTPSettings.DataValueFormat)
    End Sub

    Public Overrides Sub SaveSlide()
        ' Enums are saved as numbers so the IsNumeric checks in LoadSlide accept them.
        _slide.Tags.Add("Type", CStr(CLng(SlideType)))
        _slide.Tags.Add("PrimaryGUID", _Primary.ToString)
        _slide.Tags.Add("ChartType", CStr(CInt(_ChartType)))
        _slide.Tags.Add("NumberFormat", CStr(CInt(_NumberFormat)))
    End Sub

    Public Overrides Sub PopulateSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.PopulateSlide(oSlide)
        ShowResults()
    End Sub

    Public Overrides Sub HandleSlideShowNextSlide()
        ShowResults()
    End Sub

    Public Overrides Sub ToggleChartValue()
        ' Example with the global format PER_0_DEC: ABS_COUNT becomes PER_0_DEC, and any other
        ' format becomes ABS_COUNT. If the global format is itself ABS_COUNT, PER_0_DEC is used
        ' instead, so the toggle always changes the value.
        _NumberFormat = If(_NumberFormat = TTTPSettings.DataValueFormat.ABS_COUNT, If(g_oSettings.TPChartValueFormat = TTTPSettings.DataValueFormat.ABS_COUNT, TTTPSettings.DataValueFormat.PER_0_DEC, g_oSettings.TPChartValueFormat), TTTPSettings.DataValueFormat.ABS_COUNT)
        ShowResults()
    End Sub

    ''' <summary>Draws the source slide's saved results (its default results before it was polled).</summary>
    Private Sub ShowResults()
        Dim oSource As TPPollingSlide = TryCast(TPSlides.FindSlideBySlideGUID(_Primary), TPPollingSlide)
        Dim oShape As PowerPoint.Shape = GetShape(_slide, "TPChart")
        If oSource Is Nothing OrElse oShape Is Nothing Then Return
        Dim oResults As TTResults = GetResults(oSource.PowerPointSlide.Tags("Results"))
        If oResults Is Nothing Then oResults = TPChart.GenerateDefaultResults(oSource.Question, 0)
        ' A new chart object is built on each call, using the current chart type and number
        ' format, and it draws into this slide's TPChart shape.
        Call New VariableCustomImageChart(oSource, _ChartType).ShowResults(oResults, oShape, _NumberFormat, _slide)
    End Sub

End Class
