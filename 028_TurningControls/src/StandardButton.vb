''' <summary>The program's push button: a rounded face coloured by ButtonStyle, HoverColor under the mouse, an optional icon glyph.</summary>
Public Class StandardButton
    Inherits Button

    Private _buttonStyle As TurningButtonStyle = TurningButtonStyle.Normal
    Private _icon As TurningIcon.TurningIconEnum = TurningIcon.TurningIconEnum.None
    ''' <summary>
    ''' Color.Empty turns hover colouring off entirely.
    ''' </summary>
    Private _hoverColor As Color = Color.FromArgb(24, 61, 78)
    ''' <summary>
    ''' _hot means the mouse is over the button and _down means the left button is held; both only
    ''' change how the face is drawn.
    ''' </summary>
    Private _hot, _down As Boolean

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property ButtonStyle As TurningButtonStyle
        Get
            Return _buttonStyle
        End Get
        Set(ByVal value As TurningButtonStyle)
            _buttonStyle = value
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

    ''' <summary>Face colour while the mouse is over the button.</summary>
    Public Property HoverColor As Color
        Get
            Return _hoverColor
        End Get
        Set(ByVal value As Color)
            _hoverColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Draws the styled face even where a system-drawn button would be used (Classic style, Branding.UseNewUI off).</summary>
    Public Property ForceCustomDrawing As Boolean

    ''' <summary>Adds Padding to the size the button asks for when it sizes itself.</summary>
    Public Property IncludePadding As Boolean

    Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
        Dim t = TextRenderer.MeasureText(Text, Font)
        ' Allows a 16 px margin, plus an icon Font.Height wide and a 4 px gap when there is a
        ' glyph. For example, 60 px of text, a glyph and Font.Height 15 give 60 + 16 + 19 = 95.
        Dim w = t.Width + 16 + If(TurningIcon.HasGlyph(_icon), Font.Height + 4, 0)
        Dim h = t.Height + 10
        If IncludePadding Then w += Padding.Horizontal : h += Padding.Vertical
        ' Never below MinimumSize, as Control.GetPreferredSize has it: a layout sizes its cell by this.
        Return New Size(Math.Max(w, MinimumSize.Width), Math.Max(h, MinimumSize.Height))
    End Function

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        _hot = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        _hot = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As MouseEventArgs)
        ' Only the left button shows the pressed face; any other button clears it.
        _down = (mevent.Button = MouseButtons.Left)
        Invalidate()
        MyBase.OnMouseDown(mevent)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As MouseEventArgs)
        _down = False
        Invalidate()
        MyBase.OnMouseUp(mevent)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        ' Classic style, or the old UI, hands painting to the system button, and nothing below
        ' runs.
        If Not ForceCustomDrawing AndAlso (_buttonStyle = TurningButtonStyle.Classic OrElse Not Branding.UseNewUI) Then
            MyBase.OnPaint(pevent)
            Return
        End If
        ' Filled styles: white text on the brand colour. Outlined styles: brand-coloured text and border.
        Dim back As Color = Branding.Primary, fore As Color = Color.White, border As Color = Branding.Primary
        Dim radius = 4
        Select Case _buttonStyle
            ' Outlined styles keep the Primary border.
            Case TurningButtonStyle.Secondary, TurningButtonStyle.MaterialWithBorder, TurningButtonStyle.DialogCancel, TurningButtonStyle.Navigation
                back = Color.Empty : fore = Branding.Primary
            Case TurningButtonStyle.OrangeGhost
                back = Color.Empty : fore = Color.DarkOrange : border = Color.DarkOrange
            Case TurningButtonStyle.NoBorder
                ' Text only, with square corners and no outline.
                back = Color.Empty : fore = Branding.Primary : border = Color.Empty : radius = 0
            Case TurningButtonStyle.Neutral, TurningButtonStyle.Simple, TurningButtonStyle.UseHover, TurningButtonStyle.Medium
                back = Color.FromArgb(240, 240, 240) : fore = Color.FromArgb(51, 51, 51) : border = Color.FromArgb(204, 204, 204)
            Case TurningButtonStyle.DarkBlue
                ' The border matches the dark face so no edge shows; the text stays white.
                back = Color.FromArgb(16, 42, 67) : border = back
            Case TurningButtonStyle.Rounded, TurningButtonStyle.Slider
                ' A radius of half the height; RoundedPath caps the diameter at the shorter side,
                ' which gives round pill ends.
                radius = Height \ 2
        End Select
        If Not Enabled Then
            ' Filled faces turn grey with white text; outlined ones only get grey text.
            If back.IsEmpty Then fore = Branding.DarkGrey Else back = Branding.DarkGrey : fore = Color.White
            ' Borderless styles stay borderless when disabled.
            If Not border.IsEmpty Then border = Branding.DarkGrey
        ElseIf _hot AndAlso Not _hoverColor.IsEmpty Then
            back = If(_down, ControlPaint.Dark(_hoverColor, 0.1F), _hoverColor)
            ' Picks the text colour for contrast. The default hover colour has brightness (78 +
            ' 24) / 2 / 255 = 0.2, below 0.5, so its text is white.
            fore = If(_hoverColor.GetBrightness() < 0.5F, Color.White, Color.Black)
            If Not border.IsEmpty Then border = back
        End If

        Dim g = pevent.Graphics
        ' The parent's background is painted first, so it shows through the rounded corners and
        ' unfilled styles.
        MyBase.OnPaintBackground(pevent)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim face As New Rectangle(0, 0, Width - 1, Height - 1)
        If Not back.IsEmpty Then
            Using b As New SolidBrush(back)
                DrawingCommon.FillRoundedRectangle(g, face, radius, b, Corners.All)
            End Using
        End If
        If Not border.IsEmpty Then
            Using p As New Pen(border)
                DrawingCommon.DrawRoundedRectangle(g, face, radius, p, Corners.All)
            End Using
        End If

        ' The icon sits left of the text; the two together are centred.
        Dim textRect = face
        If TurningIcon.HasGlyph(_icon) Then
            Dim s = Font.Height
            ' Adds a 4 px gap after the text; empty text gives 0, so the icon alone is centred.
            Dim tw = If(String.IsNullOrEmpty(Text), 0, TextRenderer.MeasureText(g, Text, Font).Width + 4)
            ' Centres the icon and text as one block, but never closer than 2 px to the left edge.
            Dim left = Math.Max(2, (Width - s - tw) \ 2)
            TurningIcon.Draw(g, _icon, New Rectangle(left, (Height - s) \ 2, s, s), fore)
            ' The text box starts after the icon and its 4 px gap.
            textRect = New Rectangle(left + s + 4, 0, tw, Height)
        End If
        TextRenderer.DrawText(g, Text, Font, textRect, fore, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        ' The focus rectangle is inset 3 px and drawn in the text colour, against the face colour
        ' or against BackColor when there is no fill.
        If Focused AndAlso ShowFocusCues Then ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(face, -3, -3), fore, If(back.IsEmpty, BackColor, back))
    End Sub
End Class
