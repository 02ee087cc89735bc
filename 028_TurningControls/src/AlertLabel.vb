''' <summary>A message label coloured by AlertStyle (info blue, success green, error red), with a border and an optional icon glyph.</summary>
Public Class AlertLabel
    Inherits Label

    Private _alertStyle As TurningAlertStyle = TurningAlertStyle.Info
    Private _icon As TurningIcon.TurningIconEnum = TurningIcon.TurningIconEnum.None
    ''' <summary>
    ''' Color.Empty means no custom colour has been set.
    ''' </summary>
    Private _customBorderColor As Color = Color.Empty

    Public Sub New()
        ' UserPaint with AllPaintingInWmPaint leaves all drawing to OnPaint. ResizeRedraw repaints
        ' everything on resize, because the text rewraps to the new width.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property AlertStyle As TurningAlertStyle
        Get
            Return _alertStyle
        End Get
        Set(ByVal value As TurningAlertStyle)
            _alertStyle = value
            Invalidate()
        End Set
    End Property

    Public Property Icon As TurningIcon.TurningIconEnum
        Get
            Return _icon
        End Get
        Set(ByVal value As TurningIcon.TurningIconEnum)
            _icon = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Border colour; Color.Empty uses the style's own.</summary>
    Public Property CustomBorderColor As Color
        Get
            Return _customBorderColor
        End Get
        Set(ByVal value As Color)
            _customBorderColor = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim back, fore, border As Color
        ' Any style other than Success and Error, Info included, takes the last branch.
        Select Case _alertStyle
            Case TurningAlertStyle.Success
                back = Color.FromArgb(223, 240, 216) : fore = Color.FromArgb(60, 118, 61) : border = Color.FromArgb(214, 233, 198)
            Case TurningAlertStyle.Error
                back = Color.FromArgb(242, 222, 222) : fore = Color.FromArgb(169, 68, 66) : border = Color.FromArgb(235, 204, 209)
            Case Else
                back = Color.FromArgb(217, 237, 247) : fore = Color.FromArgb(49, 112, 143) : border = Color.FromArgb(188, 232, 241)
        End Select
        ' A custom colour replaces only the border; the fill and text keep the style's colours.
        If Not _customBorderColor.IsEmpty Then border = _customBorderColor
        Dim g = e.Graphics
        g.Clear(back)
        Using p As New Pen(border)
            ' Width - 1 and Height - 1 keep the right and bottom edges inside the client area.
            g.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
        End Using
        ' Content is inset 6 px from the sides and 4 px from the top and bottom.
        Dim textRect = Rectangle.Inflate(ClientRectangle, -6, -4)
        If TurningIcon.HasGlyph(_icon) Then
            ' The icon is a square one text line high, centred on the label's full height. For
            ' example, with Font.Height 16 and Height 40 it sits at y 12, and the text starts 16 +
            ' 6 = 22 px further right.
            Dim s = Font.Height
            g.SmoothingMode = SmoothingMode.AntiAlias
            TurningIcon.Draw(g, _icon, New Rectangle(textRect.X, (Height - s) \ 2, s, s), fore)
            textRect = New Rectangle(textRect.X + s + 6, textRect.Y, textRect.Width - s - 6, textRect.Height)
        End If
        ' WordBreak wraps long text within whatever width the icon leaves.
        TextRenderer.DrawText(g, Text, Font, textRect, fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak Or TextFormatFlags.Left)
    End Sub
End Class
