''' <summary>
''' Draws a MenuStrip whose background is a single colour 25 percent lighter than BackColor. The
''' constructor sets the Renderer to a TPMenuRenderer. OnPaintBackground builds a rectangle one
''' pixel larger than the client area on each side and turns it into a path through RoundRectangle
''' with radius 0. It fills that path with a vertical gradient brush and recomputes m_PillHeight on
''' every paint. The colour helpers scale each RGB channel by a percentage and keep alpha, and the
''' TPFormCorners flags choose which corners RoundRectangle rounds.
''' </summary>
Public Class TPMenuStrip
    Inherits MenuStrip

    Private WithEvents tpStyle As TTStyle = TTStyle.GetInstance
    Private m_CornerRadius As Integer = 2
    Private m_PillHeight As Integer = 8
    Private m_BorderSize As Integer = 2
    Private m_GradientOffset As Integer = 0
    Private m_RoundCorners As TPFormCorners
    Private m_tpStyle As TTStyle = TTStyle.GetInstance
    Private m_OverrideDefaultStyle As Boolean = False

    <System.ComponentModel.Category("Appearance"),
     System.ComponentModel.DefaultValue(False),
     System.ComponentModel.Description("Ignore any TPStyle associated with this panel")>
    Public Property OverrideDefaultStyle() As Boolean
        Get
            Return m_OverrideDefaultStyle
        End Get
        Set(ByVal value As Boolean)
            ' Invalidate runs only when the value actually changes, so assigning the same value
            ' causes no repaint.
            If m_OverrideDefaultStyle <> value Then
                m_OverrideDefaultStyle = value
                Invalidate()
            End If
        End Set
    End Property

    <Flags()>
    Public Enum TPFormCorners
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = 15
    End Enum

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        'Must be called for VB.NET projects
        InitializeComponent()


        Renderer = New TPMenuRenderer

        ' The fore colour comes from the shared style's FormBackColor, not from the strip's own
        ' BackColor, and is assigned only when it differs.
        Dim newForeColor As Color = TTStyle.TextColor(tpStyle.FormBackColor)
        If newForeColor <> ForeColor Then
            ForeColor = newForeColor
        End If
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' A zero width or height would make the LinearGradientBrush constructor throw, so painting
        ' stops before any path or brush is created.
        If Me.ClientRectangle.Width = 0 Or Me.ClientRectangle.Height = 0 Then Exit Sub

        pevent.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim h1Color As Color = Me.LightenColor(Me.BackColor, 25)
        Dim centerColor As Color = h1Color
        Dim edgeColor As Color = h1Color

        ' The one-pixel growth cancels the pixel RoundRectangle trims: a 100 by 24 client area
        ' gives X=-1, Y=-1, 102 by 26, and the path then spans -1 to 100 across, covering every
        ' client pixel.
        Dim rect As Rectangle = Me.ClientRectangle
        rect.X -= 1
        rect.Y -= 1
        rect.Width += 2
        rect.Height += 2

        Dim rectHighlight As Rectangle = rect
        rectHighlight.Height = rect.Height / 2 + m_GradientOffset

        Dim path As Drawing2D.GraphicsPath = Me.RoundRectangle(rect, 0, TPFormCorners.All)
        Dim highlightPath As Drawing2D.GraphicsPath = Me.RoundRectangle(rectHighlight, 0, TPFormCorners.All)
        ' Every paint overwrites m_PillHeight: a height of 24 with a border of 2 gives 22.
        m_PillHeight = Me.ClientRectangle.Height - m_BorderSize

        'Create a linear gradient brush geometrically
        'adjust blend below to increate fade of edge colour
        Dim gradientBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, centerColor, edgeColor, Drawing2D.LinearGradientMode.Vertical)
        Dim blend As Drawing2D.Blend = New Drawing2D.Blend
        ' With factors 0 up to 30 percent and 1 from 70 percent, the brush holds the start colour
        ' at the top, blends through the middle band and holds the end colour below; both colours
        ' are h1Color here, so the fill is flat.
        blend.Positions = New Single() {0.0F, 0.3F, 0.7F, 1.0F}
        blend.Factors = New Single() {0.0F, 0.0F, 1.0F, 1.0F}
        gradientBrush.Blend = blend

        'Draw the path
        pevent.Graphics.FillPath(gradientBrush, path)
        gradientBrush.Dispose()

        Dim ready As Boolean = False
        While Not ready AndAlso (rect.Width >= 1 AndAlso rect.Height >= 1)
            ready = (path.IsVisible(rect.Left, rect.Top) _
                          AndAlso path.IsVisible(rect.Right, rect.Top) _
                          AndAlso path.IsVisible(rect.Left, rect.Bottom) _
                          AndAlso path.IsVisible(rect.Right, rect.Bottom))

            rect.Inflate(-1, -1)
        End While
        path.Dispose()
        highlightPath.Dispose()

    End Sub

    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer, ByVal corners As TPFormCorners) As Drawing2D.GraphicsPath
        Dim Path As New Drawing2D.GraphicsPath
        ' After shrinking by one, r.Right and r.Bottom point at the last pixel inside the original
        ' rectangle rather than one past it.
        r.Width -= 1
        r.Height -= 1

        If radius > r.Width Then radius = r.Width
        If radius > r.Height Then radius = r.Height

        ' A radius of zero or less, which OnPaintBackground always passes, returns a plain
        ' rectangle and skips the corner handling.
        If radius <= 0 Then Path.AddRectangle(r) : Return Path

        ' The radius is used as the width and height of each arc's bounding box, so the visible
        ' curve has half that radius.
        If (corners And TPFormCorners.TopLeft) = TPFormCorners.TopLeft Then
            'Draw the top left corner
            Path.AddArc(r.Left, r.Top, radius, radius, 180, 90)
        Else
            ' An unflagged corner adds a zero-length line at the exact corner point, so the figure
            ' passes through it and the corner stays square.
            Path.AddLine(r.Left, r.Top, r.Left, r.Top)
        End If

        If (corners And TPFormCorners.TopRight) = TPFormCorners.TopRight Then
            'Draw the top right corner
            Path.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
        Else
            Path.AddLine(r.Right, r.Top, r.Right, r.Top)
        End If

        If (corners And TPFormCorners.BottomRight) = TPFormCorners.BottomRight Then
            'Draw the bottom right corner
            Path.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
        Else
            Path.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
        End If

        If (corners And TPFormCorners.BottomLeft) = TPFormCorners.BottomLeft Then
            'Draw the bottom left corner
            Path.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
        Else
            Path.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
        End If

        Path.CloseFigure()
        Return Path
    End Function

    ''' <summary>
    ''' Subtracts percent of each channel from itself and keeps alpha: R 200 at 25 percent removes
    ''' 50 and leaves 150.
    ''' </summary>
    Private Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        Dim r As Byte = CByte(Convert.ToInt32(Math.Round(colorIn.R / 100 * percent, 0)))
        Dim g As Byte = CByte(Convert.ToInt32(Math.Round(colorIn.G / 100 * percent, 0)))
        Dim b As Byte = CByte(Convert.ToInt32(Math.Round(colorIn.B / 100 * percent, 0)))

        Return Color.FromArgb(colorIn.A, colorIn.R - r, colorIn.G - g, colorIn.B - b)
    End Function

    Private Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        ' Each channel moves toward 255 by percent of its remaining distance, so it never passes
        ' 255: R 100 at 25 percent adds 155/100*25 = 38.75, which rounds to 39 and gives 139.
        Dim r As Byte = CByte(Convert.ToInt32(Math.Round((255 - colorIn.R) / 100 * percent, 0)))
        Dim g As Byte = CByte(Convert.ToInt32(Math.Round((255 - colorIn.G) / 100 * percent, 0)))
        Dim b As Byte = CByte(Convert.ToInt32(Math.Round((255 - colorIn.B) / 100 * percent, 0)))

        Return Color.FromArgb(colorIn.A, colorIn.R + r, colorIn.G + g, colorIn.B + b)
    End Function

End Class
