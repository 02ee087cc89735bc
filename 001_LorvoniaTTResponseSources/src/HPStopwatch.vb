''' <summary>
''' Measures performance-counter ticks between Start and Stop. Start resets the origin, so separate
''' runs do not accumulate.
''' </summary>
Public Class HPStopwatch
   Private m_StartCounter As Long
   Private m_EndCounter As Long
   Private m_IsRunning As Boolean

   Private Shared m_Stopwatch As HPStopwatch = New HPStopwatch()

   ''' <summary>
   ''' One instance is shared by all callers, so overlapping users reset each other's timing.
   ''' </summary>
   Public Shared ReadOnly Property DefaultWatch() As HPStopwatch
      Get
         Return HPStopwatch.m_Stopwatch
      End Get
   End Property

   Public Sub Start()
      m_StartCounter = HPCounter.Counter
      m_IsRunning = True
   End Sub

   ''' <summary>
   ''' The value is live while running, frozen after Stop, and 0 before any Start.
   ''' </summary>
   Public ReadOnly Property Counter() As Long
      Get
         If m_IsRunning Then
            Return HPCounter.Counter - m_StartCounter
         Else
            Return m_EndCounter - m_StartCounter
         End If
      End Get
   End Property

   Public ReadOnly Property TotalMilliSeconds() As Double
      Get
         ' For example, 25,000 ticks at 10,000,000 per second gives 2.5 ms.
         Return ((CDbl(Counter) / CDbl(HPCounter.Frequency)) * 1000)
      End Get
   End Property

   Public ReadOnly Property IsRunning() As Boolean
      Get
         Return m_IsRunning
      End Get
   End Property

   Public Sub [Stop]()
      m_EndCounter = HPCounter.Counter
      m_IsRunning = False
   End Sub

   Public Sub New()
      ' empty default constructor
   End Sub
End Class
