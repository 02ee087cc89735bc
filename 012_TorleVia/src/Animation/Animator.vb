' Moves a reflected numeric property linearly from a start value to an end value over a given
' number of milliseconds, driven by a Windows Forms timer that ticks every 20 ms. startAnimation
' creates the timer and stamps the start time. On each tick, animate turns elapsed time into a
' value, writes it through the AnimatedProperty and raises animationFired. Once the duration has
' passed, it writes the exact end value and calls stopAnimation.
Imports System.Windows.Forms
Imports TorleVia.Animation.[Property]

Namespace Animation
    Public Class Animator

        Private animTimer As Timer
        Private animDuration = 250
        Private FREQUENCY = 20
        Private animProperty As AnimatedProperty
        Private animStartTime As Date
        Private pauseTime As Date
        Private animFrameRate As Long
        Private propStartValue As Long
        ''' <summary>
        ''' Kept as start minus end, so a tick's value is start minus propDelta times the elapsed
        ''' fraction; with start 0, end 100 and 250 ms, propDelta is -100 and at 125 ms the value is
        ''' 0 - (-50) = 50. Each end-value setter recomputes it.
        ''' </summary>
        Private propDelta As Long
        Private propEndValue As Long
        Private _reverseOnStop As Boolean
        Private isAnimating As Boolean = False

        Public Event animationFired(ByVal increment, ByVal totalValue)
        Public Event animationStopped()


        Public Sub New(ByVal aProperty, ByVal startValue, ByVal endValue, ByVal _duration)
            animProperty = aProperty
            animDuration = _duration 'property is milliseconds to finish animation
            propStartValue = startValue
            propEndValue = endValue
            propDelta = propStartValue - propEndValue
        End Sub

        Public Property StartValue
            Get
                Return propStartValue
            End Get
            Set(ByVal value)
                propStartValue = value
                propDelta = propStartValue - propEndValue
            End Set
        End Property

        Public Property StopValue
            Get
                Return propEndValue
            End Get
            Set(ByVal value)
                propEndValue = value
                propDelta = propStartValue - propEndValue
            End Set
        End Property

        Public Sub startAnimation()
            If Not isAnimating Then
                isAnimating = True
                If animTimer Is Nothing Then
                    animTimer = New Timer
                    animTimer.Interval = FREQUENCY
                    AddHandler animTimer.Tick, AddressOf animate
                    animStartTime = Now
                    animTimer.Start()
                Else
                    ' On resume, moving the start time forward by the paused span keeps the
                    ' elapsed fraction where it stopped instead of jumping ahead.
                    animStartTime = animStartTime + (Now - pauseTime)
                End If
            End If
        End Sub

        Public Sub pauseAnimation()
            If isAnimating Then pauseTime = Now
            isAnimating = False
        End Sub

        Public ReadOnly Property paused As Boolean
            Get
                Return Not isAnimating
            End Get
        End Property

        Public Sub stopAnimation()
            ' Dropping the timer makes finished true, and the next startAnimation then builds a
            ' fresh timer and restarts from time zero; with ReverseOnStop the ends are swapped
            ' first, so that run goes back the other way.
            If animTimer IsNot Nothing Then animTimer.Stop()
            isAnimating = False
            animTimer = Nothing
            If ReverseOnStop Then
                reverse()
            End If
            RaiseEvent animationStopped()
        End Sub

        Public ReadOnly Property finished() As Boolean
            Get
                Return animTimer Is Nothing
            End Get
        End Property

        Public Property ReverseOnStop() As Boolean
            Get
                Return _reverseOnStop
            End Get
            Set(ByVal value As Boolean)
                _reverseOnStop = value
            End Set
        End Property

        Private Sub reverse()
            Dim oldStartValue = propStartValue
            Dim oldEndValue = propEndValue
            propStartValue = oldEndValue
            propEndValue = oldStartValue
            propDelta = propStartValue - propEndValue
        End Sub

        Private Sub animate(ByVal sender As Object, ByVal e As EventArgs)
            ' The timer keeps ticking while paused, so this early exit is what freezes the
            ' animation.
            If paused Then Exit Sub
            Dim deltaT = (Now - animStartTime).TotalMilliseconds
            Dim deltaV = propDelta * (deltaT / animDuration)
            ' Read before the new value is written, so this is the current value minus the value
            ' about to be set.
            Dim deltaRemaining = animProperty.getValue - (propStartValue - deltaV)
            ' A duration of zero or less never passes this test, so such an animation jumps to the
            ' end value on its first tick.
            If deltaT < animDuration Then
                setValue(propStartValue - deltaV)
                RaiseEvent animationFired(deltaRemaining, deltaV)
            Else
                setValue(propEndValue)
                stopAnimation()
            End If
        End Sub

        Private Sub setValue(ByVal newValue)
            animProperty.setValue(newValue)
        End Sub

    End Class
End Namespace
