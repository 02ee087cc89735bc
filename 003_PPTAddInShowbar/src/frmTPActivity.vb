' The window the showbar puts in front while it handles a request from the slide program; its dialogs open over it.
Public Class frmTPActivity
    Inherits Form

    Private Shared _instance As frmTPActivity

    Private Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        TopMost = True
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(240, 48)
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = My.Application.Info.ProductName})
    End Sub

    ''' <summary>The window, made on first use and after it was closed.</summary>
    Public Shared ReadOnly Property Instance As frmTPActivity
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmTPActivity
            Return _instance
        End Get
    End Property

    Public Shared Sub ShowForm()
        Instance.Show()
        Instance.BringToFront()
    End Sub

    Public Shared Sub CloseForm()
        If _instance IsNot Nothing AndAlso Not _instance.IsDisposed Then _instance.Close()
        _instance = Nothing
    End Sub

    Public Shared Function GetHandle() As IntPtr
        Return Instance.Handle
    End Function

End Class
