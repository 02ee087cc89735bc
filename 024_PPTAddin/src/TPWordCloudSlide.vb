' A slide that shows a short-answer slide's responses as a word cloud (Tools, Word cloud), redrawn when the show reaches it.
Imports Lorvonia.TTSessionLibrary
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Friend Class TPWordCloudSlide
    Inherits TPChartSlide

    ''' <summary>
    ''' This holds the GUID of the source polling slide. It stays Empty until SetData is called or
    ''' LoadSlide reads a PrimaryGUID tag.
    ''' </summary>
    Private _Primary As Guid = Guid.Empty

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Word Cloud"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.WordCloudSlide
        End Get
    End Property

    Public Overrides ReadOnly Property ChartType As ITPChart.TpChartType
        Get
            Return ITPChart.TpChartType.WORDCLOUD
        End Get
    End Property

    Public Sub SetData(ByVal oPrimary As TPPollingSlide)
        _Primary = oPrimary.SlideGUID
    End Sub

    Public Overrides Sub LoadSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.LoadSlide(oSlide)
        ' An empty tag leaves _Primary as it is. A non-empty value that is not in GUID format
        ' makes the Guid constructor throw.
        If oSlide.Tags("PrimaryGUID") <> "" Then _Primary = New Guid(oSlide.Tags("PrimaryGUID"))
    End Sub

    ''' <summary>
    ''' Only the type number and the source GUID are written, without calling MyBase, and these are
    ''' the tags LoadSlide reads back.
    ''' </summary>
    Public Overrides Sub SaveSlide()
        _slide.Tags.Add("Type", CStr(CLng(SlideType)))
        _slide.Tags.Add("PrimaryGUID", _Primary.ToString)
    End Sub

    ''' <summary>The cloud fills the slide below its title.</summary>
    Public Overrides Sub PopulateSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.PopulateSlide(oSlide)
        Dim oSource As TPPollingSlide = TryCast(TPSlides.FindSlideBySlideGUID(_Primary), TPPollingSlide)
        ' Shape 1 is treated as the title. It is overwritten with the source question text only
        ' when the source slide is found.
        If oSlide.Shapes.Count > 0 AndAlso oSource IsNot Nothing Then oSlide.Shapes(1).TextFrame.TextRange.Text = oSource.Question.Text
        If GetShape(oSlide, "TPChart") Is Nothing Then
            ' Worked example on a 960 by 540 slide: the left edge is at 96 and the top at 135,
            ' with a size of 768 by 378, so the shape ends at 864 and 513.
            Dim oChart As PowerPoint.Shape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, PPApp.ActivePresentation.PageSetup.SlideWidth * 0.1F, PPApp.ActivePresentation.PageSetup.SlideHeight * 0.25F, PPApp.ActivePresentation.PageSetup.SlideWidth * 0.8F, PPApp.ActivePresentation.PageSetup.SlideHeight * 0.7F)
            oChart.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            oChart.Name = "TPChart"
            ' The shape is created only once. Later calls find it by the name TPChart and reuse
            ' it.
            oChart.Tags.Add("Type", CStr(CInt(ITPChart.TpChartType.WORDCLOUD)))
        End If
        ' Shapes are deleted from the last index down, so each deletion shifts only indices that
        ' have already been visited.
        For i As Integer = oSlide.Shapes.Count To 1 Step -1
            If oSlide.Shapes(i).Name.StartsWith("Content Placeholder") Then oSlide.Shapes(i).Delete()
        Next
        ShowResults()
    End Sub

    ''' <summary>
    ''' Reaching the slide in the show redraws the cloud from the source slide's current Results
    ''' tag.
    ''' </summary>
    Public Overrides Sub HandleSlideShowNextSlide()
        ShowResults()
    End Sub

    Public Overrides Sub ToggleChartValue()
    End Sub

    Private Sub ShowResults()
        Dim oSource As TPPollingSlide = TryCast(TPSlides.FindSlideBySlideGUID(_Primary), TPPollingSlide)
        Dim oShape As PowerPoint.Shape = GetShape(_slide, "TPChart")
        If oSource Is Nothing OrElse oShape Is Nothing Then Return
        Dim oResults As TTResults = GetResults(oSource.PowerPointSlide.Tags("Results"))
        ' When GetResults yields Nothing, an empty result set is still passed to the chart.
        If oResults Is Nothing Then oResults = New TTResults
        Call New TPWordCloudChart(oSource).ShowResults(oResults, oShape, g_oSettings.TPChartValueFormat, _slide)
    End Sub

End Class
