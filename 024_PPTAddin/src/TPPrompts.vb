''' <summary>
''' Base class for answer-now prompts, each a shape named TPPrompt. A subclass calls AddObject here
''' to remove any earlier prompt and then draws its own shape. It then calls FinishAddObject, which
''' sets the accessible title and adds both an appear and a disappear animation.
''' PositionAnimationEffect places each of those effects relative to the TPPolling effects.
''' </summary>
Public MustInherit Class TPPrompts
    Inherits TPSlideObject
    Public Enum TpPromptType As Long
        NONE = -1
        BEVEL = 0
        EXPLOSION = 1
        MARQUIS = 2
        SPEECH = 3

    End Enum

    MustOverride ReadOnly Property PromptType As TpPromptType

    Public Overrides Sub AddAnimation(ByRef Slide As TPPollingSlide, ByRef slideShape As Microsoft.Office.Interop.PowerPoint.Shape, triggerWithPrevious As Boolean)
        Slide.AddAppearAnimation(Me, slideShape, Not triggerWithPrevious)
        Slide.AddDisappearAnimation(Me, slideShape, Not triggerWithPrevious)
    End Sub

    Public Overrides Sub AddObject(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide)

        Dim oShape As Microsoft.Office.Interop.PowerPoint.Shape
        oShape = Common.GetShape(slide.PowerPointSlide, "TPPrompt")
        ' The name is looked up again after each delete, so every shape named TPPrompt is removed,
        ' not only the first.
        Do While (oShape Is Nothing) = False
            oShape.Delete()
            oShape = Common.GetShape(slide.PowerPointSlide, "TPPrompt")
        Loop
    End Sub
    Protected Sub FinishAddObject(ByVal slide As TPPollingSlide, ByVal shape As Microsoft.Office.Interop.PowerPoint.Shape)
        PowerPointConvienceMethods.PPSetShapeTitle(shape, My.Resources.AccessibilityText.AnswerNowPrompt)
        ' Passing True makes AddAnimation hand False to both the appear call and the disappear
        ' call.
        AddAnimation(slide, shape, True)
    End Sub

    Public Overrides Sub FormatObject(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType)
    End Sub

    Public Overrides ReadOnly Property SlideObjectType As iTPSlideObject.TpSlideObjectType
        Get
            Return iTPSlideObject.TpSlideObjectType.PROMPT
        End Get
    End Property

    Public Overrides Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, myEffect As Microsoft.Office.Interop.PowerPoint.Effect)
        ' Exit effects go after the last TPPolling effect, and entrance effects go after the
        ' TPPolling effect that FindEffect returns. If no such effect exists, the new effect is
        ' not moved.
        If myEffect.Exit = Microsoft.Office.Core.MsoTriState.msoTrue Then
            Dim otlEffect As Microsoft.Office.Interop.PowerPoint.Effect = Slide.FindLastEffectWith("TPPolling", Microsoft.Office.Core.MsoTriState.msoTrue)
            If (otlEffect Is Nothing) = False Then
                Slide.MoveAfter(myEffect, otlEffect)
            End If
        Else
            Dim otlEffect As Microsoft.Office.Interop.PowerPoint.Effect = Slide.FindEffect("TPPolling", Microsoft.Office.Core.MsoTriState.msoFalse, False)
            If (otlEffect Is Nothing) = False Then Slide.MoveAfter(myEffect, otlEffect)
        End If
    End Sub

End Class
