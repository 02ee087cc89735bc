' Builds and maintains the hot-spot picture on a polling slide: a named group holding the author's
' image and a same-sized rectangle whose picture fill carries the response plot. AddObject turns
' the slide's placeholder into that group. The shared methods then find it again by name on any
' slide, so the names TWHotSpotShape, TWHotSpotImageShape and TWHotSpotResultShape must stay in
' step across all of them. ClearResults fills the result rectangle with a transparent PNG,
' ShowPlots fills it with a generated plot, and FetchImageBase64Png exports the image half as JPEG
' text. Both picture fills go through a temporary PNG file because UserPicture loads a picture
' from a path.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports Lorvonia.TTSessionLibrary
Imports TTChartEngine
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core

Public Class HotSpotImage
    Implements iTPSlideObject

    Public ReadOnly Property SlideObjectType As iTPSlideObject.TpSlideObjectType Implements iTPSlideObject.SlideObjectType
        Get
            Return iTPSlideObject.TpSlideObjectType.HOTSPOT_IMAGE
        End Get
    End Property
    ''' <summary>
    ''' When the question does not show results the group gets a transparency animation; otherwise
    ''' it gets a plain appear animation.
    ''' </summary>
    Public Sub AddAnimation(ByRef slide As TPPollingSlide, ByRef slideShape As PowerPoint.Shape, triggerWithPrevious As Boolean) Implements iTPSlideObject.AddAnimation
        If (Not slide.Question.ShowResults) Then
            slide.AddTransparencyAnimation(Me, slideShape, False)
        Else
            slide.AddAppearAnimation(Me, slideShape, False)
        End If
    End Sub
    ''' <summary>
    ''' Precondition: the slide holds a shape named hotSpotPlaceHolder. It is renamed and grouped,
    ''' so after this call it no longer exists under its placeholder name.
    ''' </summary>
    Public Sub AddObject(ByVal question As TTQuestion, ByRef slide As TPPollingSlide) Implements iTPSlideObject.AddObject
        Dim oHotSpotImage As PowerPoint.Shape
        Dim oGroupShape As PowerPoint.Shape

        ' Always delete any existing HSI group.
        oGroupShape = Common.GetShape(slide.PowerPointSlide, "TWHotSpotShape")
        ' GetShape is asked again after each delete so that every earlier group with this name is
        ' removed, not just the first one found.
        While oGroupShape IsNot Nothing
            oGroupShape.Delete()
            oGroupShape = Common.GetShape(slide.PowerPointSlide, "TWHotSpotShape")
        End While

        Dim hsi = DirectCast(question, HotSpotQuestion)
        oHotSpotImage = Common.GetShape(slide.PowerPointSlide, "hotSpotPlaceHolder")

        oHotSpotImage.Name = "TWHotSpotImageShape"

        ' The result rectangle copies the image's exact bounds so a plot drawn into it lines up
        ' with the picture underneath; its outline is hidden.
        Dim oResShape As PowerPoint.Shape = oHotSpotImage.Parent.Shapes.AddShape(Office.MsoAutoShapeType.msoShapeRectangle, oHotSpotImage.Left, oHotSpotImage.Top, oHotSpotImage.Width, oHotSpotImage.Height)
        oResShape.Name = "TWHotSpotResultShape"
        oResShape.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse

        ' Grouping is done by the two new names, which is why the placeholder is renamed first.
        ' The group keeps its aspect ratio and is sent behind the other slide content.
        Dim oRangeGroup = slide.PowerPointSlide.Shapes.Range(New String() {"TWHotSpotImageShape", "TWHotSpotResultShape"})
        oGroupShape = oRangeGroup.Group

        oGroupShape.Name = "TWHotSpotShape"
        oGroupShape.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoTrue
        oGroupShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
        oGroupShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)

        ' Need to re purge results from the slide.
        ClearResults(slide.PowerPointSlide)
        ' The animation is attached to the whole group, not only to the result rectangle.
        AddAnimation(slide, oGroupShape, True)
    End Sub
    Public Sub FormatObject(ByRef slide As PowerPoint.Slide, slideType As ITPSlide.TPSlideType) Implements iTPSlideObject.FormatObject

    End Sub
    ''' <summary>
    ''' Orders this object's effect in the slide timeline. A transparency effect goes to the front.
    ''' Any other effect is placed after the TPPolling effect, which is looked up with a different
    ''' second argument when the slide's LiveCharting tag is "True".
    ''' </summary>
    Public Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, ByVal myEffect As PowerPoint.Effect) Implements iTPSlideObject.PositionAnimationEffect
        Dim theEffect As PowerPoint.Effect

        theEffect = Nothing
        If (myEffect.EffectType = Microsoft.Office.Interop.PowerPoint.MsoAnimEffect.msoAnimEffectTransparency) Then
            myEffect.MoveTo(1)
            Exit Sub
        End If
        If (Slide.PowerPointSlide.Tags("LiveCharting") <> "True") Then
            theEffect = Slide.FindEffect("TPPolling", Office.MsoTriState.msoTrue, False)
        Else
            theEffect = Slide.FindEffect("TPPolling", Office.MsoTriState.msoFalse, False)
            ' With live charting, if the polling effect found is the very first one, this effect's
            ' trigger delay is set to 1 second.
            If ((theEffect IsNot Nothing) AndAlso (theEffect.Index = 1)) Then
                myEffect.Timing.TriggerDelayTime = 1
            End If
        End If
        If (theEffect IsNot Nothing) Then
            Slide.MoveAfter(myEffect, theEffect)
        End If
    End Sub
    ''' <summary>
    ''' Blanks the plot by filling the result rectangle with a new 32-bit ARGB bitmap of its size
    ''' made transparent, so the image beneath shows through. It does nothing when the group or the
    ''' rectangle is absent.
    ''' </summary>
    Public Shared Sub ClearResults(ByRef slide As PowerPoint.Slide)

        Dim groupShape = Common.GetGroupShape(Common.GetShape(slide, "TWHotSpotShape"), "TWHotSpotResultShape")

        If (groupShape IsNot Nothing) Then
            'Get rid of the results per HSI.
            Dim destinationFile As String = System.IO.Path.GetTempPath() & System.Guid.NewGuid().ToString & ".png"
            Dim bmp As New Bitmap(groupShape.Width, groupShape.Height, Imaging.PixelFormat.Format32bppArgb)
            bmp.MakeTransparent()
            bmp.Save(destinationFile, System.Drawing.Imaging.ImageFormat.Png)
            groupShape.Fill.Visible = Office.MsoTriState.msoTrue
            groupShape.Fill.UserPicture(destinationFile)
            File.Delete(destinationFile)
        End If
    End Sub
    ''' <summary>
    ''' Returns the image half of the group as Base64 JPEG text at quality 80, or Nothing when the
    ''' slide has no hot-spot group.
    ''' </summary>
    Public Shared Function FetchImageBase64Png(ByRef slide As PowerPoint.Slide) As String
        Dim groupShape = Common.GetGroupShape(Common.GetShape(slide, "TWHotSpotShape"), "TWHotSpotImageShape")
        Dim ms As System.IO.MemoryStream
        Dim shapeImage As System.Drawing.Image = Nothing
        Dim jgpEncoder As Imaging.ImageCodecInfo
        Dim myEncoderParameters As Imaging.EncoderParameters
        Dim tmpPath As String

        If (groupShape Is Nothing) Then Return Nothing

        Try
            ' The shape is exported as PNG through a late-bound Export call to a temp path, then
            ' read back and passed through HotSpotQuestion.CompressImage.
            tmpPath = System.IO.Path.GetTempFileName() & ".jpg"
            groupShape.GetType().InvokeMember("Export", BindingFlags.InvokeMethod, Nothing, groupShape, New Object() _
                {tmpPath, Microsoft.Office.Interop.PowerPoint.PpShapeFormat.ppShapeFormatPNG, 0, 0, _
                Microsoft.Office.Interop.PowerPoint.PpExportMode.ppScaleXY})

            shapeImage = HotSpotQuestion.CompressImage(Bitmap.FromFile(tmpPath))
        Catch e As Exception
            ' Any failure in exporting or loading falls back to an empty bitmap of the shape's
            ' size, so the caller still receives an encoded image.
            shapeImage = New Bitmap(CInt(groupShape.Width), CInt(groupShape.Height))
        End Try

        ms = New IO.MemoryStream()
        jgpEncoder = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders.FirstOrDefault(Function(x) x.FormatID = System.Drawing.Imaging.ImageFormat.Jpeg.Guid)
        myEncoderParameters = New Imaging.EncoderParameters(1)
        myEncoderParameters.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, 80L)


        shapeImage.Save(ms, jgpEncoder, myEncoderParameters)
        ms.Flush()

        ' GetBuffer exposes the stream's whole backing array, which can be longer than the data
        ' written, so the length limits encoding to the actual JPEG bytes.
        Return Convert.ToBase64String(ms.GetBuffer(), 0, CInt(ms.Length))
    End Function
    ''' <summary>
    ''' Draws the response points over the result rectangle. Until polling is closed, every point
    ''' goes to otherPoints and no correct areas are passed. Once closed, each result's points are
    ''' sorted by its value type and the supplied areas are drawn. A 300 by 200 result shape yields
    ''' a 600 by 400 plot image.
    ''' </summary>
    Public Shared Sub ShowPlots(results As TTResults, ByRef oSlide As PowerPoint.Slide, areas As List(Of RectangleF))
        Dim groupShape = Common.GetGroupShape(Common.GetShape(oSlide, "TWHotSpotShape"), "TWHotSpotResultShape")

        If (groupShape IsNot Nothing) Then
            Dim generator As New TTChartGenerator()
            generator.UsingScale = False

            generator.correctPoints = New List(Of PointF)
            generator.incorrectPoints = New List(Of PointF)
            generator.otherPoints = New List(Of PointF)

            If (ControlModule.IsPollingClosed) Then
                generator.correctAreas = areas
            Else
                generator.correctAreas = Nothing
            End If

            For Each result As TTResult In results.Results
                If (ControlModule.IsPollingClosed) Then

                    If result.ValueType = TTValueType.Correct Then
                        For Each pt As PointResponse In result.PointResponses
                            generator.correctPoints.Add(pt.InnerPoint)
                        Next
                    ElseIf result.ValueType = TTValueType.Incorrect Then
                        For Each pt As PointResponse In result.PointResponses
                            generator.incorrectPoints.Add(pt.InnerPoint)
                        Next
                    Else
                        For Each pt As PointResponse In result.PointResponses
                            generator.otherPoints.Add(pt.InnerPoint)
                        Next
                    End If
                Else
                    For Each pt As PointResponse In result.PointResponses
                        generator.otherPoints.Add(pt.InnerPoint)
                    Next
                End If
            Next

            ' Displaying over the selection would be too small, so we boost the font size.
            ' However, we are currently assuming the selection is 50% of the screen width and height.
            Dim img = generator.GenerateImage(Nothing, New Size(groupShape.Width * 2, groupShape.Height * 2), TTChartGenerator.TTChartEngineType.HOT_SPOT)

            Dim destinationFile As String = System.IO.Path.GetTempPath() & System.Guid.NewGuid().ToString & ".png"
            ' Any exception while saving or filling is swallowed; File.Delete runs only if both
            ' steps succeed.
            Try
                img.Save(destinationFile, Imaging.ImageFormat.Png)
                groupShape.Fill.Visible = Office.MsoTriState.msoTrue
                groupShape.Fill.UserPicture(destinationFile)
                File.Delete(destinationFile)
            Catch e As Exception
            End Try
        End If
    End Sub
End Class
