Imports System.Security
Imports System.Runtime.InteropServices

''' <summary>
''' Both functions return nonzero on success and write a 64-bit value through the ByRef argument.
''' </summary>
Public NotInheritable Class Win32

   <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function QueryPerformanceCounter(ByRef Counter As Long) As Integer
   End Function

   <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function QueryPerformanceFrequency(ByRef counter As Long) As Integer
   End Function

   Private Sub New()
      ' empty private constructor
   End Sub
End Class
