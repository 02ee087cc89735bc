Public Class ScreenMask

    Private Shared instance As ScreenMask

    Private Const HWND_NOTOPMOST As Long = -2
    Private Const HWND_TOPMOST As Long = -1

    Public Interface MaskCallback
        Sub Process()
    End Interface

    Public Shared Sub DisplayFullScreen(ByVal maskImage As Image, ByVal maskprocess As MaskCallback)
        ' The one shared form is reused across calls, and a new one is built only when none exists
        ' yet or the last one was disposed.
        If instance Is Nothing OrElse instance.IsDisposed Then
            instance = New ScreenMask
        End If
        instance.MaskProcess = maskprocess
        instance.BackgroundImage = maskImage
        instance.WindowState = FormWindowState.Normal
        instance.Location = My.Computer.Screen.WorkingArea.Location
        instance.Size = My.Computer.Screen.WorkingArea.Size
        ' With no callback, the mask is shown modeless and stays up until Release is called; with
        ' a callback, the mask is shown modally and closes itself.
        If maskprocess Is Nothing Then
            instance.Show()
            ' The IgnoreMove and IgnoreResize flags make SetWindowPos keep the bounds set above
            ' and change only the z-order, pinning the mask above other windows.
            WindowsAPI.SetWindowPos(instance.Handle, HWND_TOPMOST, 0, 0, 0, 0, WindowsAPI.SetWindowPosFlags.IgnoreMove Or WindowsAPI.SetWindowPosFlags.IgnoreResize)
        Else
            instance.ShowDialog()
            ' ShowDialog returns only after the timer tick closes the form, so the instance is
            ' already disposed when the next call checks it.
            instance.Dispose()
        End If
    End Sub

    Private _maskCallback As MaskCallback
    Public WriteOnly Property MaskProcess() As MaskCallback
        Set(ByVal value As MaskCallback)
            _maskCallback = value
        End Set
    End Property

    Public Shared Sub Release()
        If instance IsNot Nothing AndAlso Not instance.IsDisposed Then
            instance.Close()
            instance.Dispose()
        End If
    End Sub

    Private Sub ScreenMask_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the modal path sets a callback, so only that path arms the launch timer.
        If _maskCallback IsNot Nothing Then
            tmrLaunch.Enabled = True
        Else
            tmrLaunch.Enabled = False
        End If
    End Sub
    Private Sub tmrLaunch_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrLaunch.Tick
        ' The timer is stopped before Process runs, so the callback runs once per display.
        tmrLaunch.Enabled = False
        _maskCallback.Process()
        Me.Close()
    End Sub
End Class
