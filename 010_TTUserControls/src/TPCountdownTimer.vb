''' <summary>
''' Counts down remaining time with a Timer that ticks every 1000 ms, keeps the value between a
''' minimum and a maximum, and reports changes through events. Each tick removes one unit and raises
''' TimeChanged, or on reaching the minimum stops the timer, raises TimeExpired and clamps the
''' value. AddTime and SubtractTime change the remaining time at once and clamp it to the same
''' bounds. ShowTimer creates a frmCountdownTimer for this instance when needed, starts counting and
''' shows the form; HideTimer hides the form and stops counting.
''' </summary>
Public Class TPCountdownTimer

   Private WithEvents oTimer As Timer

   Private dTimeLeft As Double
   Private bIsRunning As Boolean
   Private dMinTime As Double
   Private dMaxTime As Double

   Private CountDownTimerForm As frmCountdownTimer

   Public Event TimerStarted()
   Public Event TimerStopped()
   Public Event TimeChanged()
   Public Event TimeExpired()

   Public Sub New(ByVal InitialTime As Double)

      ' The initial time is not clamped, so it may lie outside the default range of 0 to 999.
      dTimeLeft = InitialTime
      oTimer = New Timer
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
      Set(value As Double)
         dMinTime = value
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

   Public ReadOnly Property Visible() As Boolean
      Get

         If Not CountDownTimerForm Is Nothing AndAlso Not CountDownTimerForm.IsDisposed Then
            Return CountDownTimerForm.Visible
         Else
            Return False
         End If

      End Get
   End Property

   Private Sub oTimer_Tick(sender As Object, e As EventArgs) Handles oTimer.Tick

      dTimeLeft -= 1

      ' TimeExpired is raised before the clamp, so handlers may see a value below the minimum:
      ' with 0.5 left and a minimum of 0, they see -0.5 before it becomes 0.
      If dTimeLeft <= dMinTime Then
         StopTimer()
         RaiseEvent TimeExpired()
         dTimeLeft = dMinTime
      Else
         RaiseEvent TimeChanged()
      End If

   End Sub

   Public Sub AddTime(ByVal TimeToAdd As Double)

      ' With a maximum of 999 and 990 left, adding 20 gives 999 instead of 1010.
      If dTimeLeft + TimeToAdd >= dMaxTime Then
         dTimeLeft = dMaxTime
      Else
         dTimeLeft += TimeToAdd
      End If

      RaiseEvent TimeChanged()

   End Sub

   Public Sub SubtractTime(ByVal TimeToSubtract As Double)

      If dTimeLeft - TimeToSubtract <= dMinTime Then
         dTimeLeft = dMinTime
      Else
         dTimeLeft -= TimeToSubtract
      End If

      RaiseEvent TimeChanged()

   End Sub

   Public Sub StartTimer()

      ' A second start while running does nothing and raises no event.
      If Not oTimer Is Nothing AndAlso Not IsRunning Then
         oTimer.Start()
         bIsRunning = True
         RaiseEvent TimerStarted()
      End If

   End Sub

   Public Sub StopTimer()
      If Not oTimer Is Nothing Then
         oTimer.Stop()
         ' Unlike StartTimer, this raises TimerStopped even when the timer was not running.
         bIsRunning = False
         RaiseEvent TimerStopped()
      End If

   End Sub

   Public Sub ShowTimer()

      ' A disposed form cannot be shown again, so a new one replaces it.
      If CountDownTimerForm Is Nothing OrElse CountDownTimerForm.IsDisposed Then
         CountDownTimerForm = New frmCountdownTimer(Me)
      End If

      StartTimer()

      CountDownTimerForm.Show()

   End Sub

   Public Sub HideTimer()

      If Not CountDownTimerForm Is Nothing AndAlso Not CountDownTimerForm.IsDisposed Then
         CountDownTimerForm.Hide()
         StopTimer()
      End If

   End Sub

End Class
