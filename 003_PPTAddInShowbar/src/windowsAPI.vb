' Declares user32 window functions and wraps two of them: one keeps a form above other windows,
' and the other brings running PowerPoint windows to the foreground.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module WindowsAPI
	Friend Declare Auto Function FindWindowEx Lib "user32.dll" (ByVal parentHandle As IntPtr, _
	ByVal childAfter As IntPtr, ByVal lclassName As String, ByVal windowTitle As String) As IntPtr

	Friend Declare Auto Function SetWindowPos Lib "user32.dll" (ByVal hwnd As Integer, ByVal InsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cX As Integer, ByVal cY As Integer, ByVal Flags As Integer) As Boolean

	<StructLayout(LayoutKind.Sequential)> Public Structure RECT
		Public Left As Integer
		Public Top As Integer
		Public Right As Integer
		Public Bottom As Integer
	End Structure

	Friend Declare Auto Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer

	Friend Declare Auto Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Long

	Friend Declare Auto Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, _
	   ByVal lpWindowName As String) As IntPtr

	Friend Declare Auto Function BringWindowToTop Lib "user32.dll" (ByVal hwnd As Integer) As Long

	Friend Declare Auto Function GetActiveWindow Lib "user32.dll" () As IntPtr

	Friend Declare Auto Function GetForegroundWindow Lib "user32.dll" () As IntPtr

	''' <summary>
	''' Passing -1 as InsertAfter puts the window in the topmost band, while the flags leave its
	''' size, position and activation unchanged.
	''' </summary>
	Friend Function BringtoTop(ByVal oForm As Form) As Boolean
		' SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE
		Return SetWindowPos(CInt(oForm.Handle), -1, 0, 0, 0, 0, &H13)
	End Function

	Public Sub FocusPowerPoint()
		' Each process named PowerPnt is handled in turn; its window is looked up again by its
		' main window title, and a zero handle means no window has that title.
		For Each proc In System.Diagnostics.Process.GetProcessesByName("PowerPnt")
			Dim hWnd As IntPtr
			hWnd = FindWindow(Nothing, proc.MainWindowTitle)
			If Not hWnd = Nothing Then
				SetForegroundWindow(hWnd)
			End If
		Next
	End Sub

End Module
