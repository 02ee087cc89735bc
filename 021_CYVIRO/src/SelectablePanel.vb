' A panel that takes the keyboard focus (by Tab or by a click), so accessibility tools can read out what it shows.
Public Class SelectablePanel
    Inherits Panel

    Public Sub New()
        SetStyle(ControlStyles.Selectable, True)
        TabStop = True
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Focus()
        MyBase.OnMouseDown(e)
    End Sub

End Class
