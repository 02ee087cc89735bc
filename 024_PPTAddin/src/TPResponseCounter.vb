' Base class for response counter slide objects. It removes old counter shapes, orders the
' counter's animation effects after the polling effect, and redraws the count as an image inside
' the group item named "TPResponseCounterText". Subclasses supply the counter type. AddObject here
' only deletes existing "TPResponseCounter" shapes and creates none.
Imports Lorvonia.TTSessionLibrary
Imports System.Drawing
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public MustInherit Class TPResponseCounter
    Inherits TPSlideObject

    ''' <summary>
    ''' NONE (-1) marks the absence of a counter; OVAL is the only drawn style listed.
    ''' </summary>
    Public Enum TpResponseCounterType As Long
        NONE = -1
        OVAL = 0
    End Enum

    Public MustOverride ReadOnly Property ResponseCounterType As TpResponseCounterType

    Public Overrides Sub AddAnimation(ByRef Slide As TPPollingSlide, ByRef slideShape As PowerPoint.Shape, ByVal triggerWithPrevious As Boolean)
        ' Passes False as the third argument, regardless of the value of triggerWithPrevious.
        Slide.AddAppearAnimation(Me, slideShape, False)
    End Sub

    Public Overrides Sub AddObject(ByVal question As TTQuestion, ByRef slide As TPPollingSlide)
        'delete existing instance of slide object
        Dim shapeResponseCounter As PowerPoint.Shape = GetShape(slide.PowerPointSlide, "TPResponseCounter")
        ' Repeats the lookup until it returns Nothing, so every shape with this name is removed,
        ' not just the first. On a slide with none, nothing happens.
        Do Until shapeResponseCounter Is Nothing
            shapeResponseCounter.Delete()
            shapeResponseCounter = GetShape(slide.PowerPointSlide, "TPResponseCounter")
        Loop

    End Sub

    Public Overrides Sub FormatObject(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType)

    End Sub

    Public Overrides ReadOnly Property SlideObjectType As iTPSlideObject.TpSlideObjectType
        Get
            Return iTPSlideObject.TpSlideObjectType.RESPONSE_COUNTER
        End Get
    End Property

    Public Overridable Sub UpdateText(ByRef slide As PowerPoint.Slide, ByVal responseCount As Integer, _
                                      ByVal participantCount As Integer, ByVal expectedParticipantCount As Integer) 'BUG_1916
        Dim shapeResponseCounter As PowerPoint.Shape = GetShape(slide, "TPResponseCounter")

        ' Nothing is updated when the counter is missing or hidden.
        If shapeResponseCounter Is Nothing OrElse shapeResponseCounter.Visible = False Then Return

        'get response counter text shape
        Dim i As Integer
        Dim shapeTPResponseCounterText As PowerPoint.Shape

        'find the response counter text shape
        For i = 1 To shapeResponseCounter.GroupItems.Count
            If shapeResponseCounter.GroupItems(i).Name = "TPResponseCounterText" Then
                shapeTPResponseCounterText = shapeResponseCounter.GroupItems(i)

                ' With no expected count, only the raw count is drawn. Otherwise, the localized
                ' X-of-Y text is filled with responseCount and participantCount, and
                ' expectedParticipantCount only chooses which form is used.
                If expectedParticipantCount = 0 Then 'BUG_1916
                    ' The image is 350 pixels wide, and its height follows the shape's aspect
                    ' ratio. A 100 by 40 shape gives 350 * 40 / 100 = 140.
                    WriteTextImageToShape(shapeTPResponseCounterText, CStr(responseCount), 44, Color.White, 350, _
                                          CInt(350 * shapeTPResponseCounterText.Height / shapeTPResponseCounterText.Width))
                Else 'BUG_1916
                    WriteTextImageToShape(shapeTPResponseCounterText, DisplayString(My.Resources.Localization.XofY, responseCount.ToString, participantCount.ToString), 44, Color.White, 350, _
                                          CInt(350 * shapeTPResponseCounterText.Height / shapeTPResponseCounterText.Width)) 'BUG_1916
                End If 'BUG_1916

                ' Stops at the first matching item.
                Exit For

            End If
        Next i

    End Sub

    Public Overrides Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, ByVal myEffect As Effect)

        ' Exit effects are moved after the TPPolling effect found with msoTrue, and other effects
        ' after the one found with msoFalse. When no such effect exists, the order stays as it is.
        If myEffect.Exit = MsoTriState.msoTrue Then

            'find effect of poll exit (if exists)
            Dim PollEffect As PowerPoint.Effect = Slide.FindEffect("TPPolling", MsoTriState.msoTrue, False)
            If Not PollEffect Is Nothing Then
                Slide.MoveAfter(myEffect, PollEffect)
            End If

        Else
            Dim PollEffect As PowerPoint.Effect = Slide.FindEffect("TPPolling", MsoTriState.msoFalse, False)
            If Not PollEffect Is Nothing Then
                Slide.MoveAfter(myEffect, PollEffect)
            End If
        End If

    End Sub

End Class
