''' <summary>
''' Counts down whole seconds with a WinForms timer that ticks every 1000 ms, keeping the remaining
''' time between a settable minimum and maximum. Each tick subtracts one; reaching the minimum stops
''' the timer and pins the value there. AddTime clamps to the maximum and SubtractTime to the
''' minimum. TimeChanged fires after every change, and TimerStarted and TimerStopped report the
''' running state.
''' </summary>
Public Class TPCountdownTimer
    Private WithEvents oTimer As Windows.Forms.Timer
    Private dTimeLeft As Double
    Private bIsRunning As Boolean
    Private dMinTime As Double
    Private dMaxTime As Double

    Public Event TimerStarted()
    Public Event TimerStopped()
    Public Event TimeChanged()

    Public Sub New(ByVal InitialTime As Double)
        MyBase.New()
        ' The initial value is not clamped to the 0 to 999 range.
        dTimeLeft = InitialTime
        oTimer = New Windows.Forms.Timer
        oTimer.Interval = 1000
        dMinTime = 0
        dMaxTime = 999
    End Sub
    Public ReadOnly Property TimeLeft() As Double
        Get
            Return dTimeLeft
        End Get
    End Property
    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return bIsRunning
        End Get
    End Property

    Public Property MinimumTime() As Double
        Get
            Return dMinTime
        End Get
        Set(ByVal Value As Double)
            dMinTime = Value
        End Set
    End Property

    Public Property MaximumTime() As Double
        Get
            Return dMaxTime
        End Get
        Set(ByVal Value As Double)
            dMaxTime = Value
        End Set
    End Property
    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        dTimeLeft -= 1
        ' For example, with a minimum of 0 and 1 second left, the tick gives 0, so the timer stops
        ' and stays at 0.
        If dTimeLeft <= dMinTime Then
            StopTimer()
            ' This runs after StopTimer, so TimerStopped handlers see the unclamped value.
            dTimeLeft = dMinTime
        End If
        RaiseEvent TimeChanged()
    End Sub

    Public Sub AddTime(ByVal TimeToAdd As Double)
        If dTimeLeft + TimeToAdd >= dMaxTime Then
            dTimeLeft = dMaxTime
        Else
            dTimeLeft += TimeToAdd
        End If
        RaiseEvent TimeChanged()
    End Sub
    Public Sub SubtractTime(ByVal TimeToSubtract As Double)
        ' Reaching the minimum here does not stop a running timer; the next tick does.
        If dTimeLeft - TimeToSubtract <= dMinTime Then
            dTimeLeft = dMinTime
        Else
            dTimeLeft -= TimeToSubtract
        End If
        RaiseEvent TimeChanged()
    End Sub
    Public Sub StartTimer()
        ' Sets the analytics flag even when no timer exists.
        Turning.Repository.Analytics.PollingSession.used_countdown_timer = True
        If Not oTimer Is Nothing Then
            oTimer.Start()
            bIsRunning = True
            RaiseEvent TimerStarted()
        End If
    End Sub
    Public Sub StopTimer()
        If Not oTimer Is Nothing Then
            oTimer.Stop()
            bIsRunning = False
            RaiseEvent TimerStopped()
        End If
    End Sub
End Class
