' Base class for correct-answer indicators, which are shapes named with a CAI prefix and tagged
' IsCAI. A subclass calls AddObject here first to remove indicators left from an earlier pass,
' then draws its own shapes. It then calls FinishAddObject, which sets the accessible title and an
' appear animation, and PositionAnimationEffect slots that animation into the slide's sequence.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Public MustInherit Class TPCorrectAnswerIndicator
    Inherits TPSlideObject

    Public Enum TpCorrectAnswerIndicatorType As Long
        NONE = -1
        RECTANGLE = 0
        CHECKMARK = 1
        SMILEY = 2
        STAR = 3
        ARROW = 4
        BLINKING_RECTANGLE = 5
        CUSTOM = 10
    End Enum

    'Returns true if this slide already contains correct answer indicators
    Public Shared Function ExistsOnSlide(ByVal slide As PowerPoint.Slide) As Boolean
        Dim index As Integer

        If (slide Is Nothing) Then Return False

        ' This checks only the name prefix, case-sensitively; the IsCAI tag is not consulted here.
        For index = 1 To slide.Shapes.Count
            If slide.Shapes(index).Name.StartsWith("CAI") Then Return True
        Next index
        Return False
    End Function

    Protected Sub FinishAddObject(ByRef oSlide As TPPollingSlide, ByRef oShape As PowerPoint.Shape, ByVal count As Integer)
        ' This titles the shape for accessibility and then animates it. The count is the 1-based
        ' indicator number, and only indicator 1 leads AddAppearAnimation to receive True as its
        ' last argument.
        PowerPointConvienceMethods.PPSetShapeTitle(oShape, My.Resources.AccessibilityText.CorrectAnswerIndicator)
        'add the animation after the previous correct answer indicator, if one exists
        If count > 1 Then AddAnimation(oSlide, oShape, True) Else AddAnimation(oSlide, oShape, False)
    End Sub
    Public Overrides Sub AddObject(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide)
        Dim iPointsIndex As Integer
        Dim shape As PowerPoint.Shape

        ' The loop walks the shapes from last to first, so deleting one does not shift the indices
        ' still to be visited. A shape is removed only if it has both the CAI name prefix and the
        ' IsCAI tag.
        For iPointsIndex = slide.PowerPointSlide.Shapes.Count To 1 Step -1
            shape = slide.PowerPointSlide.Shapes.Item(iPointsIndex)
            If shape.Name.StartsWith("CAI") AndAlso shape.Tags.Item("IsCAI") = "True" Then
                ' The Type tag is parsed back to the enum. CUSTOM picture indicators are copied to
                ' the clipboard before deletion; all other indicators are just deleted.
                If CType(System.Enum.Parse(GetType(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType), shape.Tags.Item("Type")), Long) = TpCorrectAnswerIndicatorType.CUSTOM Then
                    slide.PowerPointSlide.Shapes(iPointsIndex).Copy()
                    slide.PowerPointSlide.Shapes(iPointsIndex).Delete()
                Else
                    slide.PowerPointSlide.Shapes(iPointsIndex).Delete()
                End If
            End If
        Next iPointsIndex
    End Sub

    Public MustOverride ReadOnly Property CorrectAnswerIndicatorType() As TpCorrectAnswerIndicatorType

    Public Overrides Sub FormatObject(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal iTPSlideType As ITPSlide.TPSlideType)
    End Sub

    Public Overrides ReadOnly Property SlideObjectType As iTPSlideObject.TpSlideObjectType
        Get
            Return iTPSlideObject.TpSlideObjectType.CORRECT_ANSWER_INDICATOR
        End Get
    End Property

    Public Overrides Sub AddAnimation(ByRef Slide As TPPollingSlide, ByRef caiShape As PowerPoint.Shape, ByVal triggerAfterPrevious As Boolean)
        Slide.AddAppearAnimation(Me, caiShape, Not triggerAfterPrevious)
    End Sub

    Public Overrides Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, myEffect As PowerPoint.Effect)
        ' The new effect goes after an effect found by the IsCAI tag. If there is none, it goes
        ' after the TPChart effect that follows the TPPolling effect, or else after the TPPolling
        ' effect itself. If no anchor is found, the effect stays where it is.
        Dim oEffect As PowerPoint.Effect = Slide.FindEffect("IsCAI", Microsoft.Office.Core.MsoTriState.msoFalse, True)
        If oEffect Is Nothing Then
            Dim pollingEffect As PowerPoint.Effect = Slide.FindEffect("TPPolling", Microsoft.Office.Core.MsoTriState.msoTrue, False)
            If pollingEffect Is Nothing = False Then
                oEffect = Slide.FindEffectAfterEffect("TPChart", pollingEffect, Microsoft.Office.Core.MsoTriState.msoFalse, False)
                If oEffect Is Nothing Then
                    oEffect = pollingEffect
                End If
            End If
        End If
        If oEffect Is Nothing = False Then Slide.MoveAfter(myEffect, oEffect)
    End Sub

End Class
