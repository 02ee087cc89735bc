Public NotInheritable Class HPCounter

   Private Sub New()
      ' empty private constructor
   End Sub

   ''' <summary>
   ''' The frequency is fixed at system boot, so it is read once here and reused.
   ''' </summary>
   Shared Sub New()
      Win32.QueryPerformanceFrequency(m_Frequency)
   End Sub

   Public Shared ReadOnly Property Counter() As Long
      Get
         Dim counterValue As Long = 0
         Win32.QueryPerformanceCounter(counterValue)
         Return counterValue
      End Get
   End Property

   Public Shared ReadOnly Property Frequency() As Long
      Get
         Return m_Frequency
      End Get
   End Property

   Private Shared m_Frequency As Long

   Public Shared ReadOnly Property TotalSeconds() As Double
      Get
         ' This counts seconds from the counter's own origin, not from any Start, so only
         ' differences between readings are meaningful.
         Return (CDbl(Counter) / CDbl(m_Frequency))
      End Get
   End Property
End Class
