' Places semi-transparent orange rectangles that mark hot-spot areas over the TWHotSpotShape
' group. Each rectangle gets the lowest free name TWHSIShape_n, which both adding methods find by
' probing names from 1 upward. ClearAll removes every shape carrying that prefix. Rectangles are
' added only when the group exists, and each receives a transparency animation that
' PositionAnimationEffect moves to the front of the timeline.
Imports Lorvonia.TTSessionLibrary
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core

Public Class HotSpotIndicator
    Inherits TPSlideObject
    Public Overrides ReadOnly Property SlideObjectType As iTPSlideObject.TpSlideObjectType
        Get
            Return iTPSlideObject.TpSlideObjectType.HOTSPOT_INDICATOR
        End Get
    End Property
    ''' <summary>
    ''' hsRectangle.rectangle is read as fractions of the group. With the group at Left 100 and
    ''' Width 400, a rectangle Left of 0.25 and Width of 0.5 gives a shape starting at 200 that is
    ''' 200 wide.
    ''' </summary>
    Public Sub AddHotSpotRectangle(ByRef slide As TPPollingSlide, hsRectangle As HotSpotRectangle)
        Dim hsiShapeIndex As Integer
        Dim hsiShape As PowerPoint.Shape
        Dim groupShape = Common.GetShape(slide.PowerPointSlide, "TWHotSpotShape")

        hsiShapeIndex = 0
        hsiShape = Nothing

        If (groupShape IsNot Nothing) Then
            ' Probing stops at the first unused number, so gaps are reused: with TWHSIShape_1 and
            ' TWHSIShape_3 present, the new shape becomes TWHSIShape_2.
            Do
                hsiShapeIndex = hsiShapeIndex + 1
                hsiShape = Common.GetShape(slide.PowerPointSlide, "TWHSIShape_" & hsiShapeIndex)
            Loop While (hsiShape IsNot Nothing)

            hsiShape = slide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, _
                    groupShape.Left + (groupShape.Width * hsRectangle.rectangle.Left), _
                    groupShape.Top + (groupShape.Height * hsRectangle.rectangle.Top), _
                    groupShape.Width * hsRectangle.rectangle.Width, _
                    groupShape.Height * hsRectangle.rectangle.Height)

            hsiShape.Name = "TWHSIShape_" & hsiShapeIndex
            hsiShape.Fill.ForeColor.RGB = RGB(242, 141, 42)
            hsiShape.Line.ForeColor.RGB = RGB(255, 255, 255)
            hsiShape.Line.Transparency = 0.0
            hsiShape.Line.Weight = 0.25
            hsiShape.Fill.Transparency = 0.5

            slide.AddTransparencyAnimation(Me, hsiShape, False)
        End If
    End Sub
    ''' <summary>
    ''' Adds a default marker centred on the group and covering a fifth of its width and height. For
    ''' a 500-wide group it starts 200 in and is 100 wide, so it is centred at 250.
    ''' </summary>
    Public Overrides Sub AddObject(ByVal question As TTQuestion, ByRef slide As TPPollingSlide)
        Dim hsiShapeIndex As Integer
        Dim hsiShape As PowerPoint.Shape
        Dim groupShape = Common.GetShape(slide.PowerPointSlide, "TWHotSpotShape")

        hsiShapeIndex = 0
        hsiShape = Nothing

        If (groupShape IsNot Nothing) Then
            Do
                hsiShapeIndex = hsiShapeIndex + 1
                hsiShape = Common.GetShape(slide.PowerPointSlide, "TWHSIShape_" & hsiShapeIndex)
            Loop While (hsiShape IsNot Nothing)

            hsiShape = slide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, _
                    groupShape.Left + (groupShape.Width * 0.4), _
                    groupShape.Top + (groupShape.Height * 0.4), _
                    groupShape.Width * 0.2, _
                    groupShape.Height * 0.2)

            hsiShape.Name = "TWHSIShape_" & hsiShapeIndex
            hsiShape.Fill.ForeColor.RGB = RGB(242, 141, 42)
            hsiShape.Line.ForeColor.RGB = RGB(255, 255, 255)
            hsiShape.Line.Transparency = 0.0
            hsiShape.Line.Weight = 0.25
            hsiShape.Fill.Transparency = 0.5

            slide.AddTransparencyAnimation(Me, hsiShape, False)
        End If
    End Sub
    Public Overrides Sub FormatObject(ByRef slide As PowerPoint.Slide, slideType As ITPSlide.TPSlideType)

    End Sub
    Public Overrides Sub AddAnimation(ByRef Slide As TPPollingSlide, ByRef hsiShape As PowerPoint.Shape, triggerAfterPrevious As Boolean)
        Slide.AddTransparencyAnimation(Me, hsiShape, False)
    End Sub
    Public Overrides Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, ByVal myEffect As PowerPoint.Effect)
        myEffect.MoveTo(1)
    End Sub

    ''' <summary>
    ''' Matching shapes are collected before any is deleted, because deleting while For Each walks
    ''' the Shapes collection would change the collection under it.
    ''' </summary>
    Friend Overloads Shared Sub ClearAll(powerPointSlide As PowerPoint.Slide)
        Dim deleteMe As New List(Of PowerPoint.Shape)

        For Each shape As PowerPoint.Shape In powerPointSlide.Shapes
            If shape.Name.StartsWith("TWHSIShape_") Then
                deleteMe.Add(shape)
            End If
        Next

        While deleteMe.Count > 0
            deleteMe(0).Delete()
            deleteMe.RemoveAt(0)
        End While
    End Sub
End Class
