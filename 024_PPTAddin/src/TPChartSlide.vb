' Provides the common base for chart slides, which show results rather than collecting votes.
' InsertSlide empties a slide, lays out a centred rectangle named TPChart, then calls
' PopulateSlide. RemoveUnlinked scans a whole presentation and gathers the GUIDs of its polling
' slides. It passes them to each chart slide's HasDependants and offers to delete the chart slides
' for which that returns False.
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Interop
Public MustInherit Class TPChartSlide
    Inherits TPNonPollingSlide
    Protected Sub New()
        MyBase.New()
    End Sub

#Region " Properties "
    Public Overrides ReadOnly Property IsNonPollingSlide As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property IsInformationSlide() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property IsLeaderBoardSlide() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsChartSlide() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region

#Region " MustOverride Methods "
    Public MustOverride Overrides Sub HandleSlideShowNextSlide()
    Public MustOverride Sub ToggleChartValue()

#End Region

#Region " virtual methods "

    ''' <summary>
    ''' The ids list holds the polling slide GUIDs, with the same GUID as key and value. This base
    ''' version returns True for every slide, so RemoveUnlinked offers to delete a chart slide only
    ''' if a subclass overrides this.
    ''' </summary>
    Public Overridable Function HasDependants(ids As SortedList(Of Guid, Guid))
        Return True
    End Function

    ' Must Override
    Public Overrides ReadOnly Property ChartProvider() As ITPSlide.TPChartProvider
        Get
            Return ITPSlide.TPChartProvider.Basic
        End Get
    End Property

    Public Overrides Sub LoadSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        MyBase.LoadSlide(oSlide)
    End Sub


    Public Overrides Sub ValidateSlide()
        MyBase.ValidateSlide()
    End Sub

    Public Sub AddTable(ByVal iSlideType As ITPSlide.TPSlideType, ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        ' no table on Blank slide
    End Sub

    Public Overridable Sub InsertSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)

        Dim iTop As Integer
        Dim iLeft As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer

        ' Shapes are deleted from the last index down, because deleting from the front shifts the
        ' remaining shapes and skips every second one.
        For ActiveShape = oSlide.Shapes.Count To 1 Step -1
            oSlide.Shapes(ActiveShape).Delete()
        Next

        Dim oChartShape = GetShape(oSlide, "TPChart")

        ' A 5% margin on each side and 90% of each dimension centres the rectangle; for a 720 x
        ' 540 slide that gives left 36, top 27, width 648 and height 486.
        iLeft = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth * 0.05)
        iWidth = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth * 0.9)
        iHeight = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight * 0.9)
        iTop = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight * 0.05)

        Dim shpNewChart As Microsoft.Office.Interop.PowerPoint.Shape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, iLeft, iTop, iWidth, iHeight)
        shpNewChart.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        ' GetShape finds the rectangle later by the name TPChart, and the Type tag stores the
        ' chart type as a string.
        shpNewChart.Name = "TPChart"
        shpNewChart.Tags.Add("Type", CStr(Me.ChartType))

        PopulateSlide(oSlide)
    End Sub

    ' Use to clean up Power Point 2007 bugs
    Protected Sub RefreshGraph(ByRef oChartShape As PowerPoint.Shape)
        If ControlModule.PowerPointVersion <> POWERPOINT2007 OrElse oChartShape Is Nothing Then
            Return
        End If

        ' The shape moves down and back by the same amount, so its net position is unchanged; for
        ' other versions or a null shape nothing happens.
        Call oChartShape.IncrementTop(0.01)
        Call oChartShape.IncrementTop(-0.01)
    End Sub
    Protected Sub CloseChartGraph(ByRef oChartGraph As Microsoft.Office.Interop.Graph.Chart)
        ' For versions newer than 2003 the graph is refreshed and pending messages are pumped
        ' before Update and Quit. ByRef lets the caller's variable be cleared after the COM
        ' release.
        If PowerPointVersion > POWERPOINT2003 Then
            oChartGraph.Refresh()
            Windows.Forms.Application.DoEvents()
        End If
        oChartGraph.Application.Update()
        oChartGraph.Application.Quit()
        ReleaseCOMObjects(oChartGraph)
        oChartGraph = Nothing
    End Sub

    Shared Sub RemoveUnlinked(ByVal pres As PowerPoint.Presentation)


        Try
            Dim charttingSlides As List(Of TPChartSlide)
            Dim pollingSlides As SortedList(Of Guid, Guid)
            charttingSlides = New List(Of TPChartSlide)
            pollingSlides = New SortedList(Of Guid, Guid)

            Dim iSlideIndex As Integer = 0
            Dim iSlideCount = pres.Slides.Count

            For iSlideIndex = 1 To iSlideCount
                Dim oSlide = pres.Slides(iSlideIndex)
                ' Slides that LoadSlide returns Nothing for are skipped, and a polling slide is
                ' never also kept as a chart slide.
                Dim oTurningSlide As ITPSlide = TPSlides.LoadSlide(oSlide, False)

                If oTurningSlide IsNot Nothing Then
                    If oTurningSlide.IsPollingSlide Then
                        ' SortedList.Add throws on a repeated GUID, and the empty Catch then ends
                        ' the whole method without any prompt.
                        pollingSlides.Add(oTurningSlide.SlideGUID, oTurningSlide.SlideGUID)
                    ElseIf oTurningSlide.IsChartSlide Then

                        charttingSlides.Add(oTurningSlide)
                    End If
                End If
            Next


            iSlideIndex = 0
            ' The index advances only when nothing is removed, because RemoveAt shifts the next
            ' slide into the current position.
            While (iSlideIndex < charttingSlides.Count)
                If charttingSlides(iSlideIndex).HasDependants(pollingSlides) = True Then
                    charttingSlides.RemoveAt(iSlideIndex)
                Else
                    iSlideIndex += 1
                End If
            End While


            Dim message As String
            If charttingSlides.Count > 0 Then
                If charttingSlides.Count = 1 Then
                    message = My.Resources.Localization.DependentSlideWarningMessage_Single
                Else
                    message = DisplayString(My.Resources.Localization.DependentSlideWarningMessage, charttingSlides.Count)
                End If
                ' Slides are deleted only on Yes; one slide gets the singular message, and several
                ' get the formatted message with the count.
                If CYVIRO.TTMsgBox.ShowForm(message, MsgBoxStyle.YesNo) = vbYes Then
                    For Each oTurningSlide In charttingSlides
                        oTurningSlide.PowerPointSlide.Delete()
                    Next
                End If
            End If
        Catch ex As Exception
            ' something went wrong
        End Try

    End Sub

#End Region
End Class
