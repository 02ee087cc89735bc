' Stand-in for the slide program's interop windows, selection, slide show and animation timeline
' (Microsoft.Office.Interop.PowerPoint): the show moves through slides and their click animations and raises the
' application's slide-show events.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Class DocumentWindow
        Private Shared lastHandle As Integer = &H10000
        Public ReadOnly Property Presentation As Presentation
        Public ReadOnly Property Selection As Selection
        Public ReadOnly Property HWND As Integer
        ''' <summary>The slide pane is pane 2 (after the thumbnails).</summary>
        Public ReadOnly Property Panes As New InMemoryCollection(Of Pane)
        Friend Sub New(p As Presentation)
            Presentation = p
            Selection = New Selection(p.App)
            ' Window handles in this stub are made up from a counter that starts at &H10000 and
            ' goes up by 4 per window, unlike PowerPoint, whose HWND is a real window handle.
            lastHandle += 4
            HWND = lastHandle
            Panes.List.AddRange({New Pane(Me), New Pane(Me)})
        End Sub
        Public Sub Activate()
            Presentation.App.ActiveWindow = Me
        End Sub
        Public ReadOnly Property View As New View(Me)
    End Class

    ''' <summary>The normal view: the slide being edited (the first selected one).</summary>
    Public Class View
        Private ReadOnly window As DocumentWindow
        Friend Sub New(w As DocumentWindow)
            window = w
        End Sub
        Public ReadOnly Property Slide As Slide
            Get
                ' In this stub this gives the first selected slide, else the presentation's first
                ' slide, unlike PowerPoint, where it is the slide shown in the view.
                If window.Selection.SlideRange.Count > 0 AndAlso window.Selection.SlideRange(1).SlideIndex > 0 Then Return window.Selection.SlideRange(1)
                Return window.Presentation.Slides.List.FirstOrDefault()
            End Get
        End Property
    End Class

    Public Class Pane
        Private ReadOnly window As DocumentWindow
        Friend Sub New(w As DocumentWindow)
            window = w
        End Sub
        ''' <summary>
        ''' Any pane only activates its whole window in this stub, so no pane is chosen, unlike
        ''' PowerPoint, where Pane.Activate activates that pane.
        ''' </summary>
        Public Sub Activate()
            window.Activate()
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly app As Application
        Public ReadOnly Property Type As PpSelectionType
        Public ReadOnly Property SlideRange As New SlideRange
        Public ReadOnly Property ShapeRange As ShapeRange
        Public ReadOnly Property TextRange As TextRange
        Friend Sub New(a As Application)
            app = a
        End Sub

        Private Sub SetAll(t As PpSelectionType, slides As IEnumerable(Of Slide), shapes As ShapeRange, text As TextRange)
            _Type = t
            SlideRange.List.Clear()
            SlideRange.List.AddRange(slides)
            _ShapeRange = shapes
            _TextRange = text
            app.OnSelectionChange(Me)
        End Sub
        Friend Sub SetSlides(ParamArray s As Slide())
            SetAll(PpSelectionType.ppSelectionSlides, s, Nothing, Nothing)
        End Sub
        Friend Sub SetShapes(s As Slide, shapes As Shape())
            Dim r As New ShapeRange(s)
            r.List.AddRange(shapes)
            SetAll(PpSelectionType.ppSelectionShapes, {s}, r, Nothing)
        End Sub
        Friend Sub SetText(sh As Shape, t As TextRange)
            Dim r As New ShapeRange(sh.Slide)
            r.List.Add(sh)
            SetAll(PpSelectionType.ppSelectionText, {sh.Slide}, r, t)
        End Sub
        Public Sub Unselect()
            SetAll(PpSelectionType.ppSelectionNone, {}, Nothing, Nothing)
        End Sub
    End Class

    Public Class SlideRange
        Inherits InMemoryCollection(Of Slide)
    End Class

    Public Class SlideShowWindow
        Public ReadOnly Property Presentation As Presentation
        Public ReadOnly Property View As SlideShowView
        ''' <summary>The handle of the host's slide show form, which the host sets.</summary>
        Friend Handle As IntPtr
        Public ReadOnly Property HWND As Integer
            Get
                Return Handle.ToInt32()
            End Get
        End Property
        Friend Sub New(p As Presentation)
            Presentation = p
            View = New SlideShowView(Me)
        End Sub
        ''' <summary>The host's slide show form comes to the front through this event.</summary>
        Friend Event Activated()
        Public Sub Activate()
            RaiseEvent Activated()
        End Sub
    End Class

    Public Class SlideShowView
        Private ReadOnly window As SlideShowWindow
        Private clickIndex As Integer
        Public ReadOnly Property Slide As Slide
        Private _state As PpSlideShowState = PpSlideShowState.ppSlideShowRunning
        Public Property State As PpSlideShowState
            Get
                Return _state
            End Get
            Set(value As PpSlideShowState)
                _state = value
                RaiseEvent Changed()
            End Set
        End Property
        ''' <summary>Raised after each move so the host can redraw.</summary>
        Friend Event Changed()
        Friend Sub New(w As SlideShowWindow)
            window = w
        End Sub

        Private ReadOnly Property Slides As List(Of Slide)
            Get
                Return window.Presentation.Slides.List
            End Get
        End Property
        Private ReadOnly Property ClickCount As Integer
            Get
                Return Slide.TimeLine.MainSequence.List.Where(Function(e) e.Timing.TriggerType = MsoAnimTriggerType.msoAnimTriggerOnPageClick).Count()
            End Get
        End Property

        ''' <summary>
        ''' ResetSlide is ignored in this stub, so every jump restarts the slide at click 0, unlike
        ''' PowerPoint, where msoFalse picks the animation up from where it was left.
        ''' </summary>
        Public Sub GotoSlide(Index As Integer, Optional ResetSlide As MsoTriState = MsoTriState.msoTrue)
            If Index < 1 OrElse Index > Slides.Count Then Return
            _Slide = Slides(Index - 1)
            clickIndex = 0
            State = PpSlideShowState.ppSlideShowRunning
            window.Presentation.App.OnNextSlide(window)
            RaiseEvent Changed()
        End Sub

        ''' <summary>The next click animation, else the next shown slide, else the end screen, else the end of the show.</summary>
        Public Sub [Next]()
            If State = PpSlideShowState.ppSlideShowDone Then
                [Exit]()
            ElseIf clickIndex < ClickCount Then
                clickIndex += 1
                window.Presentation.App.OnNextClick(window, True)
                RaiseEvent Changed()
            Else
                Dim i = Slide.SlideIndex + 1
                Do While i <= Slides.Count AndAlso Slides(i - 1).SlideShowTransition.Hidden = MsoTriState.msoTrue
                    i += 1
                Loop
                If i <= Slides.Count Then
                    GotoSlide(i)
                Else
                    State = PpSlideShowState.ppSlideShowDone
                    RaiseEvent Changed()
                End If
            End If
        End Sub

        Public Sub Previous()
            If clickIndex > 0 AndAlso State <> PpSlideShowState.ppSlideShowDone Then
                clickIndex -= 1
                window.Presentation.App.OnNextClick(window, False)
                RaiseEvent Changed()
            Else
                GotoSlide(If(State = PpSlideShowState.ppSlideShowDone, Slide.SlideIndex, Slide.SlideIndex - 1))
            End If
        End Sub

        Public Sub GotoClick(Index As Integer)
            clickIndex = Math.Max(0, Math.Min(Index, ClickCount))
            RaiseEvent Changed()
        End Sub

        Public Function GetClickIndex() As Integer
            Return clickIndex
        End Function

        Public Sub [Exit]()
            window.Presentation.EndShow()
            RaiseEvent Changed()
        End Sub
    End Class

    Public Class TimeLine
        Public ReadOnly Property MainSequence As New Sequence
    End Class

    Public Class Sequence
        Inherits InMemoryCollection(Of Effect)

        ''' <summary>
        ''' Level is ignored in this stub, so text is never built by paragraph level, unlike
        ''' PowerPoint, which animates the text by the given level.
        ''' </summary>
        Public Function AddEffect(Shape As Shape, effectId As MsoAnimEffect, Optional Level As MsoAnimateByLevel = MsoAnimateByLevel.msoAnimateLevelNone, Optional trigger As MsoAnimTriggerType = MsoAnimTriggerType.msoAnimTriggerOnPageClick, Optional Index As Integer = -1) As Effect
            Dim e As New Effect(Me, Shape, effectId)
            e.Timing.TriggerType = trigger
            If Index < 1 OrElse Index > List.Count Then List.Add(e) Else List.Insert(Index - 1, e)
            Return e
        End Function

        ''' <summary>The first effect that starts on click number Click (1-based).</summary>
        Public Function FindFirstAnimationForClick(Click As Integer) As Effect
            Dim n = 0
            For Each e In List
                If e.Timing.TriggerType = MsoAnimTriggerType.msoAnimTriggerOnPageClick Then n += 1
                If n = Click Then Return e
            Next
            Return Nothing
        End Function
    End Class

    Public Class Effect
        Private ReadOnly seq As Sequence
        Public ReadOnly Property Shape As Shape
        Public Property EffectType As MsoAnimEffect
        Public Property [Exit] As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property Timing As New Timing
        Public ReadOnly Property Behaviors As New InMemoryCollection(Of AnimationBehavior)

        Friend Sub New(s As Sequence, sh As Shape, t As MsoAnimEffect)
            seq = s
            Shape = sh
            EffectType = t
            ' Each effect gets one behavior in this stub: a motion one with no path for
            ' msoAnimEffectPathUp and a set one otherwise. PowerPoint instead gives an effect the
            ' behaviors of its full definition.
            Dim b As New AnimationBehavior With {.Type = If(t = MsoAnimEffect.msoAnimEffectPathUp, MsoAnimType.msoAnimTypeMotion, MsoAnimType.msoAnimTypeSet)}
            If t = MsoAnimEffect.msoAnimEffectTransparency Then b.SetEffect.Property = MsoAnimProperty.msoAnimOpacity : b.SetEffect.To = "0.5"
            Behaviors.List.Add(b)
        End Sub

        Public ReadOnly Property Index As Integer
            Get
                Return seq.List.IndexOf(Me) + 1
            End Get
        End Property
        Public Sub MoveTo(toPos As Integer)
            seq.List.Remove(Me)
            seq.List.Insert(Math.Max(0, Math.Min(toPos - 1, seq.List.Count)), Me)
        End Sub
        Public Sub MoveAfter(Effect As Effect)
            seq.List.Remove(Me)
            seq.List.Insert(seq.List.IndexOf(Effect) + 1, Me)
        End Sub
        Public Sub MoveBefore(Effect As Effect)
            seq.List.Remove(Me)
            seq.List.Insert(seq.List.IndexOf(Effect), Me)
        End Sub
        Public Sub Delete()
            seq.List.Remove(Me)
        End Sub
    End Class

    Public Class Timing
        Public Property TriggerType As MsoAnimTriggerType
        Public Property TriggerDelayTime As Single
        Public Property Duration As Single = 0.5
        Public Property RepeatCount As Integer = 1
    End Class

    Public Class AnimationBehavior
        Public Property Type As MsoAnimType
        Public ReadOnly Property SetEffect As New SetEffect
        Public ReadOnly Property MotionEffect As New MotionEffect
        Public ReadOnly Property Timing As New Timing
    End Class

    Public Class SetEffect
        Public Property [Property] As MsoAnimProperty
        Public Property [To] As Object
    End Class

    Public Class MotionEffect
        Public Property Path As String
    End Class

End Namespace
