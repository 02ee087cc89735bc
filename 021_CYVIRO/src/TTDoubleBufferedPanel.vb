' A Panel painted through a back buffer, so it does not flicker while it or its children redraw.
Public Class TTDoubleBufferedPanel
    Inherits Panel

    Public Sub New()
        DoubleBuffered = True
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

End Class
