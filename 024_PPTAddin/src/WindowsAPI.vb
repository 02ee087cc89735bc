Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Diagnostics

Module WindowsAPI

#Region "Code for attaching window"

    ''' <summary>
    ''' The values are the Win32 SW_ constants; Maximize and ShowMaximized are both 3, as in Win32.
    ''' </summary>
    Friend Enum ShowWindowCommands As Integer
        Hide = 0
        Normal = 1
        ShowMinimized = 2
        Maximize = 3
        ShowMaximized = 3
        ShowNoActivate = 4
        Show = 5
        Minimize = 6
        ShowMinNoActive = 7
        ShowNA = 8
        Restore = 9
        ShowDefault = 10
        ForceMinimize = 11
    End Enum

    ''' <summary>
    ''' Win32 expects length to hold the size of this structure before it is passed to
    ''' GetWindowPlacement or SetWindowPlacement.
    ''' </summary>
    Friend Structure WINDOWPLACEMENT
        Public length As Integer
        Public flags As Integer
        Public showCmd As ShowWindowCommands
        Public minPosition As Point
        Public maxPosition As Point
        Public normalPosition As Rectangle

        '''<summary>
        '''CopyTo function
        '''</summary>
        Public Sub CopyTo(ByRef newPlacement As WINDOWPLACEMENT)
            ' Every field is copied, length included, so the target can be passed on as it is.
            newPlacement.length = Me.length
            newPlacement.flags = Me.flags
            newPlacement.showCmd = Me.showCmd
            newPlacement.minPosition = Me.minPosition
            newPlacement.maxPosition = Me.maxPosition
            newPlacement.normalPosition = Me.normalPosition
        End Sub
    End Structure

    ' The Class_Name or the Caption of the window
    ' should be 0 (when you compare with long var,it auto add it)
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As Long) As IntPtr

    ' The window handle
    ' Should be GA_ROOT for this version
    Public Declare Function GetAncestor Lib "user32" (ByVal hwnd As IntPtr, ByVal flags As Integer) As IntPtr

    Public Declare Function GetForegroundWindow Lib "user32" () As IntPtr

    Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As IntPtr

    Public Declare Function SetParent Lib "user32" (ByVal HwndChild As IntPtr, ByVal HwndParent As IntPtr) As Long

    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As IntPtr) As Long

    ''' <summary>
    ''' With SendMessage, wParam False stops redrawing and True turns it back on.
    ''' </summary>
    Public Const WM_SETREDRAW As Integer = 11

    <DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Boolean, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' These flags combine with Or. Some names share a value, as in Win32, for example DrawFrame
    ''' and FrameChanged at &amp;H20.
    ''' </summary>
    <FlagsAttribute()>
    Public Enum SetWindowPosFlags As UInteger
        ''' <summary>
        ''' If the calling thread and the thread that owns the window are attached to different input queues, 
        ''' the system posts the request to the thread that owns the window. This prevents the calling thread from 
        ''' blocking its execution while other threads process the request.
        ''' </summary>
        SynchronousWindowPosition = &H4000
        ''' <summary>
        ''' Prevents generation of the WM_SYNCPAINT message.
        ''' </summary>
        DeferErase = &H2000
        ''' <summary>
        ''' Draws a frame (defined in the window's class description) around the window.
        ''' </summary>
        DrawFrame = &H20
        ''' <summary>
        ''' Applies new frame styles set using the SetWindowLong function. Sends a WM_NCCALCSIZE message to 
        ''' the window, even if the window's size is not being changed. If this flag is not specified, WM_NCCALCSIZE 
        ''' is sent only when the window's size is being changed.
        ''' </summary>
        FrameChanged = &H20
        ''' <summary>
        ''' Hides the window.
        ''' </summary>
        HideWindow = &H80
        ''' <summary>
        ''' Does not activate the window. If this flag is not set, the window is activated and moved to the 
        ''' top of either the topmost or non-topmost group (depending on the setting of the hWndInsertAfter 
        ''' parameter).
        ''' </summary>
        DoNotActivate = &H10
        ''' <summary>
        ''' Discards the entire contents of the client area. If this flag is not specified, the valid 
        ''' contents of the client area are saved and copied back into the client area after the window is sized or 
        ''' positioned.
        ''' </summary>
        DoNotCopyBits = &H100
        ''' <summary>
        ''' Retains the current position (ignores X and Y parameters).
        ''' </summary>
        IgnoreMove = &H2
        ''' <summary>
        ''' Does not change the owner window's position in the Z order.
        ''' </summary>
        DoNotChangeOwnerZOrder = &H200
        ''' <summary>
        ''' Does not redraw changes. If this flag is set, no repainting of any kind occurs. This applies to 
        ''' the client area, the nonclient area (including the title bar and scroll bars), and any part of the parent 
        ''' window uncovered as a result of the window being moved. When this flag is set, the application must 
        ''' explicitly invalidate or redraw any parts of the window and parent window that need redrawing.
        ''' </summary>
        DoNotRedraw = &H8
        ''' <summary>
        ''' Same as the SWP_NOOWNERZORDER flag.
        ''' </summary>
        DoNotReposition = &H200
        ''' <summary>
        ''' Prevents the window from receiving the WM_WINDOWPOSCHANGING message.
        ''' </summary>
        DoNotSendChangingEvent = &H400
        ''' <summary>
        ''' Retains the current size (ignores the cx and cy parameters).
        ''' </summary>
        IgnoreResize = &H1
        ''' <summary>
        ''' Retains the current Z order (ignores the hWndInsertAfter parameter).
        ''' </summary>
        IgnoreZOrder = &H4
        ''' <summary>
        ''' Displays the window.
        ''' </summary>
        ShowWindow = &H40
    End Enum

    <DllImport("user32.dll", EntryPoint:="SetWindowPos", SetLastError:=True)> _
    Public Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, _
        ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As SetWindowPosFlags) As Boolean
    End Function

    <DllImport("kernel32.dll", EntryPoint:="SetLastError", SetLastError:=True)> _
    Public Sub SetLastError(ByVal errorCode As Integer)
    End Sub

    <DllImport("kernel32.dll", EntryPoint:="GetCurrentThread", SetLastError:=True)> _
    Public Function GetCurrentThread() As IntPtr
    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetCurrentThreadId")> _
    Private Function GetCurrentThreadId() As Integer
    End Function

    ''' <summary>
    ''' AttachThreadInput
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="AttachThreadInput", SetLastError:=True)> _
    Friend Function AttachThreadInput(ByVal idAttach As IntPtr, ByVal idAttachTo As IntPtr, ByVal fAttach As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' The composite styles refer to members declared further down, which VB allows. WS_GROUP and
    ''' WS_MINIMIZEBOX share &amp;H20000, and WS_TABSTOP and WS_MAXIMIZEBOX share &amp;H10000; which
    ''' meaning applies depends on the kind of window.
    ''' </summary>
    Public Enum WindowStyles As UInteger
        WS_BORDER = &H800000UI
        WS_CAPTION = &HC00000UI
        WS_CHILD = &H40000000UI
        WS_CLIPCHILDREN = &H2000000UI
        WS_CLIPSIBLINGS = &H4000000UI
        WS_DISABLED = &H8000000UI
        WS_DLGFRAME = &H400000UI
        WS_GROUP = &H20000UI
        WS_HSCROLL = &H100000UI
        WS_MAXIMIZE = &H1000000UI
        WS_MAXIMIZEBOX = &H10000UI
        WS_MINIMIZE = &H20000000UI
        WS_MINIMIZEBOX = &H20000UI
        WS_OVERLAPPED = &H0UI
        WS_OVERLAPPEDWINDOW = WS_OVERLAPPED Or WS_CAPTION Or WS_SYSMENU Or WS_SIZEFRAME Or WS_MINIMIZEBOX Or WS_MAXIMIZEBOX
        WS_POPUP = &H80000000UI
        WS_POPUPWINDOW = WS_POPUP Or WS_BORDER Or WS_SYSMENU
        WS_SIZEFRAME = &H40000UI
        WS_SYSMENU = &H80000UI
        WS_TABSTOP = &H10000UI
        WS_VISIBLE = &H10000000UI
        WS_VSCROLL = &H200000UI
    End Enum

    ''' <summary>
    ''' Negative values are GWL indexes. The DWLP entries are positive byte offsets that only apply
    ''' to dialog windows.
    ''' </summary>
    Public Enum WindowLongFlags As Integer

        GWL_EXSTYLE = -20
        GWLP_HINSTANCE = -6
        GWLP_HWNDPARENT = -8
        GWL_ID = -12

        GWL_STYLE = -16

        GWL_USERDATA = -21
        GWL_WNDPROC = -4
        DWLP_USER = &H8
        DWLP_MSGRESULT = &H0
        DWLP_DLGPROC = &H4

    End Enum

    Public Declare Function GetWindowLong Lib "user32.dll" Alias "GetWindowLongA" (ByVal hWnd As IntPtr, ByVal nIndex As WindowLongFlags) As Long

    Public Declare Function SetWindowLong Lib "user32.dll" Alias "SetWindowLongA" (ByVal hWnd As IntPtr, ByVal nIndex As WindowLongFlags, ByVal dwNewLong As UInt32) As Long

    Public Declare Function GetWindowPlacement Lib "user32" (ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean

    Public Declare Function SetWindowPlacement Lib "user32" (ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean

    Friend Declare Auto Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As System.IntPtr) As Long

    Friend Declare Auto Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As UInt32) As Boolean

    Friend Declare Auto Function SwitchToThisWindow Lib "user32.dll" (ByVal hWnd As System.IntPtr, ByVal fAltTab As Boolean) As Long

    Public Sub FocusShowbar()
        Dim runningProcesses() As Process

        ' The name is given without ".exe". When no such process runs, the array is empty and
        ' nothing happens.
        runningProcesses = Process.GetProcessesByName("DraleZa")

        Dim runningProcess As Process

        For Each runningProcess In runningProcesses

            ' A process with no main window yields IntPtr.Zero here. Windows may also refuse the
            ' change and only flash the taskbar button.
            SetForegroundWindow(runningProcess.MainWindowHandle)

        Next runningProcess

    End Sub

    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId", SetLastError:=True)> _
    Friend Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByRef lpdwProcessId As Int32) As Int32
    End Function

    ''' <summary>
    ''' This overload is picked when the process id argument is an IntPtr, as at 255.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId", SetLastError:=True)> _
    Friend Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByRef lpdwProcessId As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' While the foreground thread's input is attached, this thread may raise a window that Windows
    ''' would otherwise refuse to bring forward.
    ''' </summary>
    Friend Sub SetForegroundWindowEx(ByVal hWnd As IntPtr)
        ' Show is 5, which activates the window at its current size and position.
        Dim nCmdShowWindowCommands As UInt32 = ShowWindowCommands.Show

        Dim lThisThreadID As IntPtr = New IntPtr(GetCurrentThreadId())
        Dim lFore As IntPtr = GetForegroundWindow()
        Dim lPid As IntPtr
        Dim lForeThreadID As IntPtr = GetWindowThreadProcessId(lFore, lPid)

        If lForeThreadID <> lThisThreadID Then
            AttachThreadInput(lForeThreadID, lThisThreadID, True)
            BringWindowToTop(hWnd)
            ShowWindow(hWnd, nCmdShowWindowCommands)
            ' Detach after every attach, so the two threads do not share input state after this
            ' call.
            AttachThreadInput(lForeThreadID, lThisThreadID, False)
        Else
            BringWindowToTop(hWnd)
            ShowWindow(hWnd, nCmdShowWindowCommands)
        End If

    End Sub

#End Region

#Region "Image capture libraries"

    Private Enum Dwmwindowattribute As Integer
        DwmwaExtendedFrameBounds = 9
    End Enum

    Public Declare Function GetWindowDC Lib "user32" (ByVal hWnd As IntPtr) As IntPtr

    Public Declare Function ReleaseDC Lib "user32" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr

    Private Declare Function GetWindowRect Lib "user32" (ByVal hWnd As IntPtr, ByRef rect As RECT) As IntPtr

    ''' <summary>
    ''' The layout must match the Win32 RECT: four 32-bit values in this order. Right and Bottom are
    ''' exclusive, so Left 100 and Right 740 give a Width of 640.
    ''' </summary>
    Private Structure RECT
        Public Left As Int32
        Public Top As Int32
        Public Right As Int32
        Public Bottom As Int32

        Public Property Height() As Int32
            Get
                Return Bottom - Top
            End Get
            Set(ByVal value As Int32)
                ' Setting Height or Width keeps Top or Left fixed and moves the far edge.
                Bottom = value + Top
            End Set
        End Property

        Public Property Width() As Int32
            Get
                Return Right - Left
            End Get
            Set(ByVal value As Int32)
                Right = value + Left
            End Set
        End Property
    End Structure

    Public Declare Function PrintWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal hdcBlt As IntPtr, ByVal nFlags As Integer) As Boolean

    Public Const SRCCOPY As Int32 = &HCC0020 ' BitBlt dwRop parameter
    Public Const CAPTUREBLT As Int32 = &H40000000 ' Include layered windows

    Public Declare Function SetFocus Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr

    Public Declare Function BitBlt Lib "gdi32" (ByVal hObject As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hObjectSource As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean

    Public Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hDC As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr

    Public Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hDC As IntPtr) As IntPtr

    Public Declare Function DeleteDC Lib "gdi32" (ByVal hDC As IntPtr) As Boolean

    Public Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Boolean

    Public Declare Function SelectObject Lib "gdi32" (ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr

    Public Sub CaptureWindowToFile(ByVal handle As IntPtr, ByVal filename As String, ByVal format As ImageFormat)
        ' No screen is passed, so the whole window rectangle is captured. Only the format argument
        ' decides the encoding; the file name's extension is not consulted.
        Using img As Image = CaptureWindow(CType(handle, Long), Nothing)
            img.Save(filename, format)
        End Using
    End Sub

    Private Function GetWindowRectOld(ByVal handle As IntPtr)
        Dim rect As New RECT
        GetWindowRect(handle, rect)
        Return rect
    End Function

    Private Function GetWindowRectangle(ByVal handle As IntPtr) As RECT
        ' Major version 6 is Vista, the first release with dwmapi.dll, so older systems go
        ' straight to GetWindowRect.
        If Environment.OSVersion.Version.Major < 6 Then
            Return GetWindowRectOld(handle)
        End If

        Dim rect As RECT
        ' On Vista and later, the DWM extended frame bounds leave out the invisible resize border
        ' that GetWindowRect includes. If the DWM call fails, GetWindowRect is used instead.
        Return If(DWMWA_EXTENDED_FRAME_BOUNDS(handle, rect), rect, GetWindowRectOld(handle))
    End Function

    Private Function DWMWA_EXTENDED_FRAME_BOUNDS(ByVal handle As IntPtr, ByRef rectangle As RECT) As Boolean
        Dim rect As New RECT
        ' 9 is DwmwaExtendedFrameBounds. The size passed must be the 16 bytes of RECT.
        Dim result As Integer = DwmGetWindowAttribute(handle, 9, rect, Marshal.SizeOf(GetType(RECT)))
        rectangle = rect
        ' The call returns an HRESULT, where zero or more means success.
        Return result >= 0
    End Function

    <DllImport("dwmapi.dll", EntryPoint:="DwmGetWindowAttribute")>
    Private Function DwmGetWindowAttribute(ByVal hwnd As IntPtr,
                                           ByVal dwAttribute As Integer,
                                           ByRef pvAttribute As RECT,
                                           ByVal cbAttribute As Integer) As Integer
    End Function

    ''' <summary>
    ''' This copies screen pixels, so anything covering the window is captured too. A zero-size
    ''' window gives a zero width, which Bitmap rejects with an exception.
    ''' </summary>
    Public Function ScreenCapture(ByVal handle As IntPtr) As Image
        Dim r As WindowsAPI.RECT
        GetWindowRect(handle, r)

        Dim b As New Bitmap(r.Width, r.Height, PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(b)
        g.CopyFromScreen(r.Left, r.Top, 0, 0, New Size(r.Width, r.Height))
        g.Dispose()

        Return b
    End Function

    ''' <summary>
    ''' Each failing GDI call is logged with the last Win32 error in hex, and the method carries on
    ''' to the next step. Declare statements record the last error, so Err.LastDllError belongs to
    ''' that call.
    ''' </summary>
    Public Function CaptureWindow(ByVal handle As Long, Optional ByVal screen As Screen = Nothing) As Image
        Dim hDCwindow As IntPtr = GetWindowDC(CType(handle, IntPtr))
        Dim window As New RECT()
        window = GetWindowRectangle(CType(handle, IntPtr))
        Dim full As New RECT()
        GetWindowRect(CType(handle, IntPtr), full)

        Dim width As Integer = window.Width
        Dim height As Integer = window.Height

        Dim hDCmemory As IntPtr = CreateCompatibleDC(hDCwindow)
        ' A zero handle is how these GDI calls report failure.
        If hDCmemory = CType(0, IntPtr) Then
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "CreateCompatibleDC failed!", Err.LastDllError.ToString("x2"))
        End If
        Dim hBMP As IntPtr = CreateCompatibleBitmap(hDCwindow, width, height)

        If hBMP = CType(0, IntPtr) Then
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "CreateCompatibleBitmap failed!", Err.LastDllError.ToString("x2"))
        End If

        Dim hOld As IntPtr = SelectObject(hDCmemory, hBMP)
        If screen IsNot Nothing Then
            If window.Left < screen.Bounds.Left Then
                Dim topLeft As Integer = screen.Bounds.Left - window.Left
            End If
            If window.Top < screen.Bounds.Top Then
                Dim topLeft As Integer = screen.Bounds.Top - window.Top
            End If
        End If

        ' CAPTUREBLT adds layered windows to the copy. Source 0,0 of a window DC is the outer
        ' top-left corner of the whole window, title bar and borders included.
        Dim success As Boolean = BitBlt(hDCmemory, 0, 0, width, height, hDCwindow, window.Left - full.Left, window.Top - full.Top, SRCCOPY Or CAPTUREBLT)

        If success = False Then
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "BitBlt failed!", Err.LastDllError.ToString("x2"))
        End If

        ' FromHbitmap makes a GDI+ copy, so the GDI bitmap below can be released once this
        ' returns.
        Dim img As Image
        Try
            img = Image.FromHbitmap(hBMP)
        Finally
            ' Put the original bitmap back before deleting hBMP, because a bitmap still selected into
            ' a DC should not be deleted.
            SelectObject(hDCmemory, hOld)
            DeleteObject(hBMP)
            DeleteDC(hDCmemory)
            ' GetWindowDC must be paired with ReleaseDC for the same window, and CreateCompatibleDC
            ' with DeleteDC.
            ReleaseDC(CType(handle, IntPtr), hDCwindow)
        End Try
        Return img
    End Function

#End Region

End Module
