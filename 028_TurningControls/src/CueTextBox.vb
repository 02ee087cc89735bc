''' <summary>A text box that shows Cue in grey while it is empty and not focused.</summary>
Public Class CueTextBox
    Inherits TextBox

    Private Const WM_PAINT As Integer = &HF
    Private _cue As String = ""

    Public Property Cue As String
        Get
            Return _cue
        End Get
        Set(ByVal value As String)
            _cue = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' The box paints itself first; the cue is drawn over the empty box afterwards.
        If m.Msg = WM_PAINT AndAlso TextLength = 0 AndAlso Not Focused AndAlso Not String.IsNullOrEmpty(_cue) Then
            Using g = CreateGraphics()
                TextRenderer.DrawText(g, _cue, Font, New Rectangle(1, 1, ClientSize.Width - 2, ClientSize.Height - 2), SystemColors.GrayText, BackColor, TextFormatFlags.Left Or TextFormatFlags.Top Or TextFormatFlags.EndEllipsis)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnTextChanged(e)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub
End Class
