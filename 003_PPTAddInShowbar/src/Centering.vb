' Positions dialogs on screen in two ways. CenterToPowerPoint places a form in the middle of the
' monitor that GetPowerPointScreen finds for the first running POWERPNT process, or of the primary
' screen if there is none. HookWindowPosition instead installs a CBT hook on the calling thread.
' Its callback, CenteringHandler, moves the next window to be activated to the center of the
' primary screen and then removes the hook. The hook handle in hHook and the delegate in callback
' are module state shared by the install and the callback, so the hook must be installed on the
' thread that then shows the dialog.
Option Explicit On
Option Strict On

''' <summary>
''' Owner object for dialogs that reports the main window handle of the current process, read again
''' on every access.
''' </summary>
Public Class DialogPosition
    Implements System.Windows.Forms.IWin32Window

    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        End Get
    End Property
End Class

Friend Module Centering

    Public PowerPointWindow As New DialogPosition
    Public Function GetPowerPointScreen() As System.Windows.Forms.Screen

        ' The loop returns on its first pass, so only the first process in the array is used; with
        ' no POWERPNT process the primary screen is returned instead.
        Dim ptArray() = System.Diagnostics.Process.GetProcessesByName("POWERPNT")
        If Not ptArray Is Nothing AndAlso ptArray.Count > 0 Then
            Dim i As Integer
            Dim hwnd As IntPtr

            For i = 0 To ptArray.Count - 1
                hwnd = ptArray(i).MainWindowHandle
                Dim recordWindow As New RECT
                GetWindowRect(hwnd, recordWindow)
                ' RECT holds edges while Rectangle needs a size, e.g. Left 100 and Right 900 give
                ' width 800; Screen.FromRectangle then picks the monitor holding most of that
                ' area.
                Return System.Windows.Forms.Screen.FromRectangle(New System.Drawing.Rectangle(recordWindow.Left, recordWindow.Top, recordWindow.Right - recordWindow.Left, recordWindow.Bottom - recordWindow.Top))
            Next
        End If

        ' A rectangle built from the primary working area always resolves back to the primary
        ' screen.
        Return System.Windows.Forms.Screen.FromRectangle(New System.Drawing.Rectangle(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height))
    End Function


    ''' <summary>
    ''' CBT hook callback: lMsg is the hook code and wParam the handle of the window being
    ''' activated; lParam is not read.
    ''' </summary>
    Public Function CenteringHandler(ByVal lMsg As Long, ByVal wParam As Long, ByVal lParam As Long) As Long
        Const HCBT_ACTIVATE As Long = 5
        Dim windowRect As New RECT
        Dim formRect As New RECT

        If lMsg = HCBT_ACTIVATE Then
            Dim psScreen As System.Windows.Forms.Screen = System.Windows.Forms.Screen.PrimaryScreen

            GetWindowRect(CType(wParam, System.IntPtr), formRect)

            Dim x As Long
            Dim y As Long

            ' Centers on the primary screen, not the PowerPoint screen: with bounds 0,0 1920x1080
            ' and a form 400 wide, x = 0 + 960 - 200 = 760.
            x = CType(psScreen.Bounds.Left + (psScreen.Bounds.Width / 2) - (formRect.Right - formRect.Left) / 2, Long)
            y = CType(psScreen.Bounds.Top + (psScreen.Bounds.Height / 2) - (formRect.Bottom - formRect.Top) / 2, Long)
            ' SWP_NOSIZE makes the zero cx and cy irrelevant, and SWP_NOZORDER and SWP_NOACTIVATE
            ' leave stacking and activation to the activation under way.
            SetWindowPos(wParam, 0, x, y, 0, 0, SWP_NOSIZE Or SWP_NOZORDER Or SWP_NOACTIVATE)

            ' Removing the hook here means only the first activation after HookWindowPosition is
            ' repositioned.
            UnhookWindowsHookEx(hHook)
        End If

        ' Zero lets the activation proceed.
        CenteringHandler = 0
    End Function
    ''' <summary>
    ''' Manual start position is required so the Location set below is honoured when the form is
    ''' shown; e.g. screen height 1080 at top 0 and a form 300 high give Top = 390.
    ''' </summary>
    Public Sub CenterToPowerPoint(ByVal oForm As System.Windows.Forms.Form)
        oForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Dim PowerPointScreen As System.Windows.Forms.Screen = GetPowerPointScreen()
        Dim Top As Integer = CType(((PowerPointScreen.Bounds.Height - oForm.Height) / 2) + PowerPointScreen.Bounds.Top, Integer)
        Dim Left As Integer = CType(((PowerPointScreen.Bounds.Width - oForm.Width) / 2) + PowerPointScreen.Bounds.Left, Integer)
        oForm.Location = New System.Drawing.Point(Left, Top)
    End Sub

    Public Declare Function UnhookWindowsHookEx Lib "user32" (ByVal hHook As Long) As Long

    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Long, ByVal nIndex As Long) As Long

    Public Declare Function GetCurrentThreadId Lib "kernel32" () As Long

    Public Declare Function SetWindowsHookEx Lib "user32" Alias "SetWindowsHookExA" (ByVal idHook As Long, ByVal lpfn As CenteringHookDelegate, ByVal hmod As Long, ByVal dwThreadId As Long) As Long

    Public Delegate Function CenteringHookDelegate(ByVal lMsg As Long, ByVal wParam As Long, ByVal lParam As Long) As Long

    ''' <summary>
    ''' Keeping the delegate in a module field holds a reference while unmanaged code holds the hook
    ''' pointer; a delegate held only in a local could be collected by the garbage collector.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.FunctionPtr)> Private callback As CenteringHookDelegate

    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Long, ByVal hWndInsertAfter As Long, ByVal x As Long, ByVal y As Long, ByVal cx As Long, ByVal cy As Long, ByVal wFlags As Long) As Long

    Public Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef lpRect As RECT) As Integer
    ''' <summary>
    ''' Hook handle written by HookWindowPosition and released by CenteringHandler or
    ''' UnhookWindowPosition.
    ''' </summary>
    Public hHook As Long
    Public Const GWL_HINSTANCE = (-6)

    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Public Structure WINDOWINFO
        Public cbSize As Integer
        Public rcWindow As RECT
        Public rcClient As RECT
        Public dwStyle As Integer
        Public dwExStyle As Integer
        Public dwWindowStatus As UInt32
        Public cxWindowBorders As UInt32
        Public cyWindowBorders As UInt32
        Public atomWindowType As System.UInt16
        Public wCreatorVersion As Short
    End Structure

    Public Const SWP_NOSIZE = 1
    Public Const SWP_NOZORDER = 4
    Public Const SWP_NOACTIVATE = &H10

    '
    ' idHook values - CBT 
    '
    ' Notification that a window is about to be activated.  
    ' nCode is a CBT code
    ' wParam is the window handle of the window being activated
    ' lParam is unused and must be zero
    '
    ' Return value: non-zero to prevent activation, zero to allow activation.
    Public Const HCBT_ACTIVATE = 5
    ''' <summary>
    ''' WH_CBT and HCBT_ACTIVATE share the value 5 but are a hook type and a hook code respectively.
    ''' </summary>
    Public Const WH_CBT = 5

    ''' <summary>
    ''' Removes the hook when no window was activated after HookWindowPosition, so it cannot move a
    ''' later, unrelated window.
    ''' </summary>
    Public Sub UnhookWindowPosition()
        UnhookWindowsHookEx(hHook)
    End Sub

    ''' <summary>
    ''' Hooks CBT events for the calling thread only, using the module instance read from the parent
    ''' form's window.
    ''' </summary>
    Public Sub HookWindowPosition(ByVal oParent As System.Windows.Forms.Form)
        Dim hInst As Long

        hInst = GetWindowLong(CType(oParent.Handle, Long), GWL_HINSTANCE)

        Dim idThread As Long
        Dim fp As CenteringHookDelegate

        fp = AddressOf CenteringHandler
        callback = fp
        idThread = GetCurrentThreadId()
        hHook = SetWindowsHookEx(WH_CBT, fp, hInst, idThread)
    End Sub


End Module
