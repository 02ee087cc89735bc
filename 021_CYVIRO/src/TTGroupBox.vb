''' <summary>
''' Paints a titled box: a rounded outline with a solid or two-color blended fill, with Text drawn
''' either above the box or across its top edge. OnPaint measures the title first, because its
''' height decides where the box starts and its width decides how much border is covered. It then
''' strokes and fills a path from RoundRectangle and draws the title last so it sits on top. The
''' border and title-background setters invalidate on change, while the fill and title-placement
''' settings show at the next repaint.
''' </summary>
Public Class TTGroupBox

    Public Sub New()
        InitializeComponent()
        ' The box paints everything itself, double-buffered, and redraws fully on resize;
        ' UpdateStyles applies this at once.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        UpdateStyles()
    End Sub

    ''' <summary>
    ''' Clicking the box asks for focus on the box itself.
    ''' </summary>
    Private Sub TTGroupBox_Click(sender As Object, e As System.EventArgs) Handles MyBase.Click
        Focus()
    End Sub

    ''' <summary>
    ''' The default border is black at alpha 130, so whatever lies beneath partly shows through it.
    ''' </summary>
    Private _BorderColor As Color = Color.FromArgb(130, 0, 0, 0)
    Private _TextBackColor As Color = Color.White
    ''' <summary>
    ''' This is used as the arc box size in RoundRectangle, so 12 gives corners that curve with a
    ''' 6-pixel radius.
    ''' </summary>
    Private _CornerRadius As Integer = 12
    Private _BorderThickness As Integer = 1
    Private _TitleInBorder As Boolean = False
    Private _BoxColor As Color = Color.FromArgb(228, 228, 228)
    Private _DrawGradientBox As Boolean = False
    Private _GradientColor1 As New Color
    Private _GradientColor2 As New Color

    'invalidate changes of these two
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal Value As Color)
            ' Unchanged values return early, so no repaint is queued.
            If Value = _BorderColor Then Exit Property
            _BorderColor = Value
            Invalidate()
        End Set
    End Property

    Public Property TextBackColor() As Color
        Get
            Return _TextBackColor
        End Get
        Set(ByVal Value As Color)
            If Value = _TextBackColor Then Exit Property
            _TextBackColor = Value
            Invalidate()
        End Set
    End Property

    Public Property BorderThickness() As Integer
        Get
            Return _BorderThickness
        End Get
        Set(ByVal Value As Integer)
            If _BorderThickness <> Value Then
                _BorderThickness = Value
                Invalidate()
            End If
        End Set
    End Property

    Public Property CornerRadius() As Integer
        Get
            Return _CornerRadius
        End Get
        Set(ByVal Value As Integer)
            If _CornerRadius <> Value Then
                _CornerRadius = Value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' BoxColor, DrawGradientBox, both gradient colors and TitleInBorder do not invalidate, so a
    ''' change shows at the next repaint.
    ''' </summary>
    Public Property BoxColor() As Color
        Get
            Return _BoxColor
        End Get
        Set(ByVal Value As Color)
            _BoxColor = Value
        End Set
    End Property

    Public Property DrawGradientBox() As Boolean
        Get
            Return _DrawGradientBox
        End Get
        Set(ByVal Value As Boolean)
            _DrawGradientBox = Value
        End Set
    End Property

    Public Property GradientColor1() As Color
        Get
            Return _GradientColor1
        End Get
        Set(ByVal Value As Color)
            _GradientColor1 = Value
        End Set
    End Property

    Public Property GradientColor2() As Color
        Get
            Return _GradientColor2
        End Get
        Set(ByVal Value As Color)
            _GradientColor2 = Value
        End Set
    End Property

    'True = title draws inside border. False (default) = title draws on edge of border
    Public Property TitleInBorder() As Boolean
        Get
            Return _TitleInBorder
        End Get
        Set(ByVal Value As Boolean)
            _TitleInBorder = Value
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue only tells the designer which font not to write out; it does not set the font,
    ''' which still comes from MyBase.Font.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(Font), "Segoe UI, 9pt, style=Bold")> _
    Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            MyBase.Font = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim tSize As Size
        ' The measured title size drives the layout. The text box is made 15% wider than measured,
        ' so 80 pixels become 92, giving the centered text room.
        tSize = TextRenderer.MeasureText(Text, Font)
        Dim formatting As New StringFormat
        Dim bounds As New Rectangle(ClientRectangle.X, ClientRectangle.Y, ClientRectangle.Width, ClientRectangle.Height)
        Dim textBounds As New Rectangle(ClientRectangle.X, ClientRectangle.Y, tSize.Width * 1.15, tSize.Height)
        Dim borderPen As New Pen(_BorderColor)

        formatting.Alignment = StringAlignment.Center
        formatting.Trimming = StringTrimming.EllipsisCharacter ' just in case...

        borderPen.Width = _BorderThickness

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' With the title on the border, the box top moves down by half the title height plus one
        ' (11 for a 20-pixel title), so the border runs through the text, and the title shifts 14
        ' pixels right past the rounded corner. Otherwise the box starts below the title plus a
        ' 2-pixel gap, which is 22 pixels for the same title.
        If _TitleInBorder Then
            textBounds.X += 14
            textBounds.Y += 1
            bounds.Y += tSize.Height / 2 + 1
            bounds.Height -= tSize.Height / 2 + 1
        Else
            textBounds.X += 5

            bounds.Y += tSize.Height + 2
            bounds.Height -= tSize.Height + 2
        End If
        ' A title wider than the box is cut back so it ends 14 pixels before the box's right edge.
        ' For example, a 92-pixel title at x 14 in a 100-pixel control loses 20 pixels and becomes
        ' 72 wide; ellipsis trimming then fits the text.
        If textBounds.Right > bounds.Right Then
            textBounds.Width -= textBounds.Right - bounds.Right + 14
        End If
        Dim path As Drawing2D.GraphicsPath = RoundRectangle(bounds, _CornerRadius)
        ' The fill is drawn after the outline, so it covers the inner half of the stroke and only
        ' the outer half stays visible.
        e.Graphics.DrawPath(borderPen, path)
        If _DrawGradientBox = False Then
            Using boxBrush As New SolidBrush(_BoxColor)
                e.Graphics.FillPath(boxBrush, path)
            End Using
        Else
            ' The gradient runs top to bottom over the box. Factors 0, 0.3, 0.7, 1 at positions 0,
            ' 0.5, 0.5, 1 ramp to 30% over the top half, jump to 70% at the middle, then ramp to
            ' GradientColor2.
            Dim fill As New Drawing2D.LinearGradientBrush(bounds, _GradientColor1, _GradientColor2, Drawing2D.LinearGradientMode.Vertical)
            Dim bodyBlend As New Drawing2D.Blend
            bodyBlend.Factors = New Single() {0.0F, 0.3F, 0.7F, 1.0F}
            bodyBlend.Positions = New Single() {0.0F, 0.5F, 0.5F, 1.0F}

            fill.Blend = bodyBlend
            e.Graphics.FillPath(fill, path)
            fill.Dispose()
        End If
        ' With the title on the border, a line in the control's back color is drawn over the
        ' border under the title, at the border's thickness, so the border appears broken behind
        ' the text. The parent's back color is used when the control is transparent.
        If _TitleInBorder Then

            If Me.BackColor <> Color.Transparent Then
                borderPen.Color = Me.BackColor
            Else
                borderPen.Color = Me.Parent.BackColor
            End If
            e.Graphics.DrawLine(borderPen, textBounds.Location.X, bounds.Y, textBounds.Location.X + textBounds.Width, bounds.Location.Y)
        End If


        ' The title is drawn last so neither the outline nor the covering line hides it; it is
        ' centered in its box and trimmed with an ellipsis.
        Using textBrush As New SolidBrush(ForeColor)
            e.Graphics.DrawString(Text, Font, textBrush, textBounds, formatting)
        End Using
        path.Dispose()
        borderPen.Dispose()
        formatting.Dispose()
    End Sub

    ''' <summary>
    ''' Trims width and height by one pixel so the right and bottom strokes stay inside the control,
    ''' and clamps the radius to that size. The radius is the arc box size, so the visible curve
    ''' radius is half of it. Zero or less gives square corners; otherwise four clockwise arcs are
    ''' closed into one figure.
    ''' </summary>
    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer) As Drawing2D.GraphicsPath
        r.Width -= 1
        r.Height -= 1

        'make sure that the radius not greather than the rectangle
        If radius > r.Width Then radius = r.Width
        If radius > r.Height Then
            radius = r.Height
        End If

        Dim roundedPath As New Drawing2D.GraphicsPath()
        If radius <= 0 Then
            roundedPath.AddRectangle(r)
        Else
            roundedPath.AddArc(r.Left, r.Top, radius, radius, 180, 90)
            roundedPath.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
            roundedPath.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
            roundedPath.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
            roundedPath.CloseFigure()

        End If

        Return roundedPath
    End Function

    Private Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then Throw New ArgumentOutOfRangeException("percent")
        Dim currentAlpha As Byte = colorIn.A

        Dim red As Integer = colorIn.R + CInt(((255 - colorIn.R) / 100.0) * percent)
        Dim green As Integer = colorIn.G + CInt(((255 - colorIn.G) / 100.0) * percent)
        Dim blue As Integer = colorIn.B + CInt(((255 - colorIn.B) / 100.0) * percent)
        Return Color.FromArgb(CInt(currentAlpha), red, green, blue)
    End Function

    Private Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then Throw New ArgumentOutOfRangeException("percent")
        Dim currentAlpha As Byte = colorIn.A

        Dim red As Integer = colorIn.R - CInt(colorIn.R / 100.0 * percent)
        Dim green As Integer = colorIn.G - CInt(colorIn.G / 100.0 * percent)
        Dim blue As Integer = colorIn.B - CInt(colorIn.B / 100.0 * percent)

        Return Color.FromArgb(CInt(currentAlpha), red, green, blue)
    End Function

End Class
