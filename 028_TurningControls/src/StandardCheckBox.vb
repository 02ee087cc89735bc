''' <summary>The program's check box; the Switch style draws a sliding on/off switch in place of the box.</summary>
Public Class StandardCheckBox
    Inherits CheckBox

    Private _checkBoxStyle As TurningCheckBoxStyle = TurningCheckBoxStyle.Standard

    Public Property CheckBoxStyle As TurningCheckBoxStyle
        Get
            Return _checkBoxStyle
        End Get
        Set(ByVal value As TurningCheckBoxStyle)
            _checkBoxStyle = value
            ' Changing the style changes the preferred size, so an auto-sized box is resized at
            ' once. Size.Empty asks for the size with no constraint.
            If AutoSize Then Size = GetPreferredSize(Size.Empty)
            Invalidate()
        End Set
    End Property

    Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
        ' Every style other than Switch keeps the base check box's measurement.
        If _checkBoxStyle <> TurningCheckBoxStyle.Switch Then Return MyBase.GetPreferredSize(proposedSize)
        Dim t = TextRenderer.MeasureText(Text, Font)
        ' The width is the track (two font heights), a 1 px margin and a 5 px gap, then the text;
        ' the height adds 4 px. With Font.Height 15 and text measuring 60 x 15, this gives 96 x
        ' 19.
        Return New Size(Font.Height * 2 + 6 + t.Width, Math.Max(t.Height, Font.Height) + 4)
    End Function

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        If _checkBoxStyle <> TurningCheckBoxStyle.Switch Then
            MyBase.OnPaint(pevent)
            Return
        End If
        Dim g = pevent.Graphics
        ' The background is painted by hand because the base OnPaint, which would draw the box, is
        ' skipped for this style.
        MyBase.OnPaintBackground(pevent)
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' Track: a pill twice as wide as high; the knob sits right when checked, left when not.
        Dim h = Font.Height
        Dim track As New Rectangle(1, (Height - h) \ 2, h * 2, h)
        ' A disabled box is always dark grey, whatever its checked state.
        Dim fill = If(Not Enabled, Branding.DarkGrey, If(Checked, Branding.Primary, Color.FromArgb(190, 190, 190)))
        Using b As New SolidBrush(fill)
            DrawingCommon.FillRoundedRectangle(g, track, h \ 2, b, Corners.All)
        End Using
        ' The knob is inset 2 px from the track on every side. With h 15 and the track at X 1
        ' (Right 31), the knob is 11 px wide and starts at X 3 unchecked or X 18 checked, so both
        ' positions leave a 2 px gap.
        Dim knob As New Rectangle(If(Checked, track.Right - h + 2, track.X + 2), track.Y + 2, h - 4, h - 4)
        g.FillEllipse(Brushes.White, knob)
        ' The text starts 5 px right of the track. This matches the 6 px (1 margin + 5 gap)
        ' counted in GetPreferredSize.
        Dim textRect As New Rectangle(track.Right + 5, 0, Width - track.Right - 5, Height)
        TextRenderer.DrawText(g, Text, Font, textRect, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
        If Focused AndAlso ShowFocusCues Then ControlPaint.DrawFocusRectangle(g, textRect)
    End Sub
End Class
