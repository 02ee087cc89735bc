' Adds the polling marker to a slide: a 1 by 1 point, 90% transparent grey rectangle named
' TPPolling in the top-left corner. Its appear and disappear effects mark when polling is open.
' AddObject replaces any TPStartPoll or existing TPPolling shape, and PositionAnimationEffect then
' slots the two effects into the timeline relative to the other polling objects.
Imports Lorvonia.TTSessionLibrary
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core

Public Class TPPolling
    Inherits TPSlideObject
    Public Sub New()

    End Sub
    Public Overrides Sub AddAnimation(ByRef slide As TPPollingSlide, ByRef slideShape As PowerPoint.Shape, triggerWithPrevious As Boolean)
        ' The appear effect is added with its flag off and the disappear effect with its flag on.
        slide.AddAppearAnimation(Me, slideShape, False)
        slide.AddDisappearAnimation(Me, slideShape, True)
    End Sub
    Public Overrides Sub AddObject(ByVal question As TTQuestion, ByRef slide As TPPollingSlide)
        Dim pollingShape As PowerPoint.Shape

        pollingShape = Common.GetShape(slide.PowerPointSlide, "TPStartPoll")
        If (pollingShape IsNot Nothing) Then
            pollingShape.Delete()
        End If

        ' look to see if there is already a polling shape
        ' this would happen on the first question if the
        ' polling close auto is on.
        pollingShape = Common.GetShape(slide.PowerPointSlide, "TPPolling")
        If (pollingShape IsNot Nothing) Then
            pollingShape.Delete()
        End If

        ' A 1 by 1 shape at the origin stays nearly invisible while still carrying the animation
        ' effects and an accessibility title.
        pollingShape = slide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 1, 1)
        pollingShape.Fill.BackColor.RGB = RGB(127, 127, 127)
        pollingShape.Fill.Transparency = 0.9
        pollingShape.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        pollingShape.Name = "TPPolling"
        PowerPointConvienceMethods.PPSetShapeTitle(pollingShape, My.Resources.AccessibilityText.PollingShape)

        AddAnimation(slide, pollingShape, False)
    End Sub
    Public Overrides ReadOnly Property SlideObjectType As iTPSlideObject.TpSlideObjectType
        Get
            Return iTPSlideObject.TpSlideObjectType.POLLING
        End Get
    End Property
    Public Overrides Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, ByVal myEffect As PowerPoint.Effect)

        If (myEffect.Exit = Office.MsoTriState.msoTrue) Then
            ' find the first countdown or Response Counter effect
            ' and move this effect before it
            Dim entryObjects = New List(Of String)
            Dim exitObjects = New List(Of String)
            Dim oFirstCountdownEffect As PowerPoint.Effect

            ' TPCountdown and TPResponseCounter are searched as exit objects; TPChart, IsCAI and
            ' IsStat are searched as entry objects.
            exitObjects.Add("TPCountdown")
            exitObjects.Add("TPResponseCounter")
            entryObjects.Add("TPChart")
            entryObjects.Add("IsCAI")
            entryObjects.Add("IsStat")

            oFirstCountdownEffect = Slide.FindFirstEffectOf(entryObjects, exitObjects)

            ' If no such effect is found, the exit effect keeps its current place in the sequence.
            If (oFirstCountdownEffect IsNot Nothing) Then
                Slide.MoveBefore(myEffect, oFirstCountdownEffect)
            End If

        Else
            ' find the first polling effect and move this effect to that spot.
            Dim oPollingOpenEffect As PowerPoint.Effect

            oPollingOpenEffect = Slide.FindPollingOpenAfterEffect()
            ' Without a polling-open effect, the entry effect becomes the first in the sequence.
            If Not oPollingOpenEffect Is Nothing Then
                myEffect.MoveAfter(oPollingOpenEffect)
            Else
                myEffect.MoveTo(1)
            End If
        End If
    End Sub
    Public Overrides Sub FormatObject(ByRef slide As PowerPoint.Slide, slideType As ITPSlide.TPSlideType)

    End Sub
End Class
