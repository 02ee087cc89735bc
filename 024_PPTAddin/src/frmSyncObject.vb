' A hidden window on the add-in's thread: the pipe to the main program raises its events through it.
Public Class frmSyncObject
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ShowInTaskbar = False
        FormBorderStyle = FormBorderStyle.None
        Size = New Size(1, 1)
        Opacity = 0
    End Sub
End Class
