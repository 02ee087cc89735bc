' Shows a modal form while a message sent over the named pipe waits for its reply, then gives the
' reply back to the caller. ShowPhoenixForm replaces any open instance, gives the message a new
' ID, sends it and blocks in ShowDialog. The timer tick or ClosePhoenixForm later ends that wait
' by setting DialogResult. The shared _instance and _timeOut tie these calls together, so only one
' form waits at a time. Afterwards focus returns to the slide show or to PowerPoint.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.PowerPoint
Imports Turning.TTNamedPipe
Imports Turning.TTNamedPipe.Messages

Public Class frmTPActivity

    ''' <summary>
    ''' Field order follows the Win32 RECT layout that GetWindowRect fills in.
    ''' </summary>
    Public Structure Rect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GetWindowRect(hwnd As Integer, ByRef lpRect As Rect) As Integer
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Long
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GetActiveWindow() As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GetForegroundWindow() As IntPtr
    End Function

    Private Shared _instance As frmTPActivity
    ''' <summary>
    ''' Shared across instances and set 500 ms after each send; ClosePhoenixForm ends the wait once
    ''' it passes, even without a reply.
    ''' </summary>
    Private Shared _timeOut As Date
    ''' <summary>
    ''' Creation time of the form, used by ClosePhoenixForm to enforce a 3000 ms minimum display.
    ''' </summary>
    Private _firstShow As Date
    Private Property Message As TTMessage

    Private Sub New()
        InitializeComponent()
    End Sub

    Public Shared Function ShowPhoenixForm(msg As TTMessage, Optional fromRibbon As Boolean = True) As TTMessage
        If msg Is Nothing Then Return Nothing
        If _instance IsNot Nothing AndAlso Not _instance.IsDisposed Then
            _instance.Close()
        End If
        _instance = Nothing
        _instance = New frmTPActivity
        _instance._firstShow = Now
        _instance.Message = msg
        ' The ID is set before sending so the timer and ClosePhoenixForm can look up the reply by
        ' it.
        _instance.Message.ID = g_oPipeClient.CreateMessageID()
        g_oPipeClient.SendMessage(msg)
        _timeOut = Now.AddMilliseconds(500)
        ' Blocks until the timer tick or ClosePhoenixForm sets DialogResult.
        _instance.ShowDialog()
        If Not fromRibbon AndAlso PPApp.SlideShowWindows.Count > 0 Then
            PPApp.SlideShowWindows(1).Activate()
        Else
            PPApp.Activate()
            If questionSettingsPane IsNot Nothing AndAlso Not questionSettingsPane.IsDisposed Then
                questionSettingsPane.BringToFront()
            End If
        End If

        ' Holds the response if one arrived, Nothing if the pipe dropped, or otherwise the request
        ' as it was sent.
        msg = _instance.Message
        _instance.Close()
        _instance = Nothing
        Return msg
    End Function

    Public Shared Sub ClosePhoenixForm()
        If _instance IsNot Nothing AndAlso Not _instance.IsDisposed Then
            ' Example: a call 2 s after the form appears does nothing; at 3.5 s the form closes,
            ' taking the response if one exists, or simply closing because the 500 ms _timeOut has
            ' passed.
            If (Now - _instance._firstShow).TotalMilliseconds > 3000 Then
                If g_oPipeClient.HasResult(_instance.Message.ID) Then
                    _instance.Message = g_oPipeClient.GetResponse(_instance.Message.ID)
                    _instance.DialogResult = DialogResult.OK
                Else
                    If _timeOut < Now Then
                        _instance.DialogResult = DialogResult.OK
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub tmrCheckResponse_Tick(sender As Object, e As EventArgs) Handles tmrCheckResponse.Tick
        If Not g_oPipeClient.IsConnected Then
            Message = Nothing
            ' A dialog result ends ShowDialog (and, unlike Hide under Mono, enables the host's windows
            ' again). Message is cleared first, so a dropped link makes ShowPhoenixForm return Nothing.
            Me.DialogResult = DialogResult.Cancel
            Return
        End If
        If g_oPipeClient.HasResult(Message.ID) Then
            Message = g_oPipeClient.GetResponse(Message.ID)
            Me.DialogResult = DialogResult.OK
        End If
        ' A keep-alive is sent only while one of this application's forms is active.
        If Form.ActiveForm IsNot Nothing Then
            g_oPipeClient.SendMessage(g_oPipeClient.CreateMessage(ClientMessages.X_KEEP_ALIVE_MESSAGE))
        End If
    End Sub

    Private Sub frmTPActivity_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Send failures are swallowed so activation never raises.
        Try
            g_oPipeClient.SendMessage(g_oPipeClient.CreateMessage(ClientMessages.X_KEEP_ALIVE_MESSAGE))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmTPActivity_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Maximized places the form 20 px in from the bottom-right of the screen holding
            ' PowerPoint's top-left corner; for a 0,0 1920x1040 working area and a 300x200 form
            ' that gives Left 1600, Top 820.
            If PPApp.WindowState = PpWindowState.ppWindowMaximized Then
                Dim screen = Windows.Forms.Screen.FromPoint(New Point(CInt(PPApp.Left), CInt(PPApp.Top)))

                Left = screen.WorkingArea.Left + screen.WorkingArea.Width - Me.Width - 20
                Top = screen.WorkingArea.Top + screen.WorkingArea.Height - Me.Height - 20
            ElseIf PPApp.WindowState = PpWindowState.ppWindowMinimized Then
                Dim screen = Windows.Forms.Screen.PrimaryScreen

                Left = screen.WorkingArea.Left + screen.WorkingArea.Width - Me.Width - 20
                Top = screen.WorkingArea.Top + screen.WorkingArea.Height - Me.Height - 20
            Else
                Left = CInt(PPApp.Left)
                Top = CInt(PPApp.Top)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
