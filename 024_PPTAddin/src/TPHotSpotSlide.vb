' Backs a hotspot polling slide, where the audience picks points on an image and the presenter
' marks correct areas with indicator shapes whose names start with "TWHSIShape_". ValidateSlide
' checks that the image group is present and demotes the slide if it is missing. The selection
' handler keeps each indicator's transparency animation first in the sequence. Polling start and
' result display both turn indicator positions into rectangles measured as fractions of the
' "TWHotSpotShape" placeholder, so they match the image at any size. ValidateSize tests whether a
' candidate image fits after compression.
Imports System.Drawing
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports PPTAddin.PowerPointConvienceMethods
Imports PPTAddin.TPHotSpotSlide
Imports Lorvonia.TTSessionLibrary

Public Class TPHotSpotSlide
    Inherits TPPollingSlide
    ''' <summary>
    ''' Built once when the type initializes, so it keeps the presentation path as it was then; each
    ''' ValidateSize call overwrites this same file.
    ''' </summary>
    Public Shared HOTSPOT_TEST_IMAGE As String = IO.Path.Combine(ControlModule.m_OptionalPresentationPath, "hotspot.jpg")
    Public Enum HotSpotValidationError
        None = 0
        TooLarge = 1
        Unknown = 2
    End Enum

    Public Overrides Sub ValidateSlide()
        Dim bNeedDemote As Boolean = False

        'new editor
        Dim hotSpotPlaceHolder = GetShape(_slide, "TWHotSpotShape")
        ' Slides from the newer editor have the "TWHotSpotShape" group, and older slides are tried
        ' next by their bare image shape.
        If hotSpotPlaceHolder Is Nothing Then
            'old editor
            hotSpotPlaceHolder = GetShape(Me.PowerPointSlide, "TWHotSpotImageShape")

            'create placeholder shape if found
            If Not hotSpotPlaceHolder Is Nothing Then
                ' The old image shape is renamed before the new hotspot image object is added to
                ' the question and slide.
                hotSpotPlaceHolder.Name = "hotSpotPlaceHolder"
                Dim oHotSpotImage = New HotSpotImage
                oHotSpotImage.AddObject(Me._question, Me)
            Else
                bNeedDemote = True
            End If
        Else
            'shape group does exist, so make sure it contains some other shapes
            Dim hotSpotImageShape As PowerPoint.Shape = GetGroupShape(hotSpotPlaceHolder, "TWHotSpotImageShape")
            Dim resultsImage = GetGroupShape(hotSpotPlaceHolder, "TWHotSpotResultShape")

            ' A group with no image shape can't be polled, so it is demoted like a slide with no
            ' hotspot shape at all.
            If hotSpotImageShape Is Nothing Then
                bNeedDemote = True
            ElseIf Not resultsImage Is Nothing Then
                'since PP2010 will drop objects between groups make sure that results are on top of the image
                resultsImage.Left = hotSpotImageShape.Left
                resultsImage.Top = hotSpotImageShape.Top
                resultsImage.Width = hotSpotImageShape.Width
                resultsImage.Height = hotSpotImageShape.Height
            End If
        End If

        ' Demotion tells the user, converts the slide and returns, so base validation never runs
        ' on a demoted slide.
        If bNeedDemote Then
            CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.HotspotImageDemotion, My.Application.Info.ProductName))
            DemoteSlide()
            Exit Sub
        End If

        MyBase.ValidateSlide()
    End Sub

    Public Overrides Sub HandleWindowSelectionChanged(ByRef Sel As PowerPoint.Selection)
        ' Acts only when shapes are selected on exactly one slide and that slide is this one.
        If Not Sel Is Nothing AndAlso Sel.Type = PowerPoint.PpSelectionType.ppSelectionShapes AndAlso Sel.SlideRange.Count = 1 AndAlso Sel.SlideRange(1).SlideIndex = _slide.SlideIndex Then
            For Each shp As PowerPoint.Shape In Sel.ShapeRange
                If shp.Name.StartsWith("TWHSIShape_") Then
                    Dim oIndicator As New HotSpotIndicator
                    ' An indicator gets its transparency animation the first time it is selected,
                    ' and on later selections its existing effect is moved to position 1 so it
                    ' plays first.
                    Dim oEffect = FindEffectForShape(shp, Core.MsoTriState.msoFalse, False)
                    If oEffect Is Nothing Then
                        'this has not been added before so add it now
                        AddTransparencyAnimation(oIndicator, shp, False)
                    Else
                        If oEffect.Index > 1 Then
                            oEffect.MoveTo(1)
                        End If
                    End If
                End If
            Next
        End If

        MyBase.HandleWindowSelectionChanged(Sel)
    End Sub

    Public Overrides ReadOnly Property SupportsStats As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsCorrectAnswerIndicator As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub Convert2008Slide(ByRef slide As PowerPoint.Slide)

    End Sub

    Public Overrides Sub PopulateSlide(ByRef slide As PowerPoint.Slide)
        MyBase.PopulateSlide(slide)

        Dim oHotSpotQuestion = DirectCast(_question, HotSpotQuestion)
        ' Removes the shape at index 2 that the base population leaves on the slide.
        slide.Shapes(2).Delete()
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Hotspot"
        End Get
    End Property

    Public Overrides ReadOnly Property DisplaySlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.HotSpot
        End Get
    End Property

    Protected Overrides Sub InternalStartPolling()
        ' Old plots and areas are cleared so every poll starts from the indicators currently on
        ' the slide.
        HotSpotImage.ClearResults(PowerPointSlide)
        Dim oHotSpotQuestion = TryCast(_question, HotSpotQuestion)
        oHotSpotQuestion.Areas.Clear()

        Dim hotSpotPlaceHolder = GetShape(Me.PowerPointSlide, "TWHotSpotShape")

        For Each shp As PowerPoint.Shape In PowerPointSlide.Shapes
            If shp.Name.StartsWith("TWHSIShape_") Then
                ' Positions are fractions of the placeholder, so with the placeholder at Left 100
                ' and Width 400 and an indicator at Left 200 and Width 100, X is (200-100)/400 =
                ' 0.25 and Width is 0.25.
                Dim area As New RectangleF((shp.Left - hotSpotPlaceHolder.Left) / hotSpotPlaceHolder.Width, (shp.Top - hotSpotPlaceHolder.Top) / hotSpotPlaceHolder.Height, shp.Width / hotSpotPlaceHolder.Width, shp.Height / hotSpotPlaceHolder.Height)
                ' Every indicator goes into one group marked Correct. The group is created with
                ' the first indicator, so a slide with no indicators leaves Areas empty.
                If oHotSpotQuestion.Areas.Count = 0 Then
                    oHotSpotQuestion.Areas.Add(New HotSpotGroup)
                    oHotSpotQuestion.Areas(0).ValueType = TTValueType.Correct
                    oHotSpotQuestion.Areas(0).Value = _question.ScoringInfo.Correct
                End If
                oHotSpotQuestion.Areas(0).Shapes.Add(New HotSpotRectangle(area))
            End If
        Next

        MyBase.InternalStartPolling()
    End Sub

    Public Overrides ReadOnly Property SlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.HotSpot
        End Get
    End Property

    Public Overrides Sub ShowResults(ByVal oResults As TTResults, Optional ByVal isLivePolling As Boolean = False)
        If Not oResults Is Nothing Then
            Dim hotSpotPlaceHolder = GetShape(Me.PowerPointSlide, "TWHotSpotShape")
            Dim rects As New List(Of RectangleF)

            ' The correct-area rectangles are gathered only after polling closes, so an open poll
            ' passes an empty list and shows plots alone.
            If IsPollingClosed Then
                For Each shp As PowerPoint.Shape In PowerPointSlide.Shapes
                    If shp.Name.StartsWith("TWHSIShape_") Then
                        Dim area As New RectangleF((shp.Left - hotSpotPlaceHolder.Left) / hotSpotPlaceHolder.Width, (shp.Top - hotSpotPlaceHolder.Top) / hotSpotPlaceHolder.Height, shp.Width / hotSpotPlaceHolder.Width, shp.Height / hotSpotPlaceHolder.Height)
                        rects.Add(area)
                    End If
                Next
            End If

            HotSpotImage.ShowPlots(oResults, PowerPointSlide, rects)

            ' Results are kept only when non-null, and a null call changes nothing.
            _results = oResults
        End If
    End Sub

    ''' <summary>
    ''' Adds one more indicator, tracks it among the slide's objects and turns on the question's
    ''' correct-answer indicator.
    ''' </summary>
    Public Sub AddArea()
        Dim oHSI As New HotSpotIndicator
        oHSI.AddObject(Question, Me)
        Me._slideObjects.Add(oHSI)
        _question.UseCorrectAnswerIndicator = True
    End Sub

    Public Sub ClearAreas()
        HotSpotIndicator.ClearAll(PowerPointSlide)
    End Sub

    Public Overrides Sub ResetChart()
        HotSpotImage.ClearResults(PowerPointSlide)
    End Sub

    ''' <summary>
    ''' The compressed image is judged, not the source. It is saved as JPEG to HOTSPOT_TEST_IMAGE
    ''' and the saved file's length is compared with MAX_HOTSPOT_IMAGE_SIZE. Any exception, such as
    ''' an unreadable file, is logged and returns Unknown.
    ''' </summary>
    Public Shared Function ValidateSize(imageFile As String) As HotSpotValidationError
        Dim oError As HotSpotValidationError = HotSpotValidationError.None
        Try
            Using sourceBitmap As New Bitmap(imageFile)
                Using newBitmap As Bitmap = HotSpotQuestion.CompressImage(sourceBitmap)
                    System.IO.Directory.CreateDirectory(ControlModule.m_OptionalPresentationPath)
                    newBitmap.Save(HOTSPOT_TEST_IMAGE, Imaging.ImageFormat.Jpeg)
                End Using
            End Using
            Dim fileInfo = New System.IO.FileInfo(HOTSPOT_TEST_IMAGE)
            If fileInfo.Length > HotSpotQuestion.MAX_HOTSPOT_IMAGE_SIZE Then
                oError = HotSpotValidationError.TooLarge
            End If
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, ex.Message, ex)
            oError = HotSpotValidationError.Unknown
        End Try
        Return oError
    End Function
End Class
