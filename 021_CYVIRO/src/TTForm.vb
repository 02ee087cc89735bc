''' <summary>
''' Paints a form's background in one of several styles, driven by the shared TTStyle object and the
''' form's own gradient switches. OnPaintBackground chooses what to draw. If the style turns
''' gradients off, it uses the standard background. If OverrideDefaultStyle is set, it draws a flat
''' fill with a gray outline. Otherwise it copies the style's back color and paints either a
''' two-layer gloss or a single vertical gradient, built from shades of that color. DarkenColor and
''' LightenColor produce the shades, and RoundRectangle builds every fill area and outline. The
''' property setters invalidate only when a value actually changes, which matters because painting
''' itself can set them.
''' </summary>
Public Class TTForm
    ''' <summary>
    ''' These style flags make the form paint everything itself in one double-buffered pass and
    ''' repaint fully on resize, so the gradient is rebuilt at the new size instead of being
    ''' stretched or partly redrawn.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.StandardClick Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)

        ' A fixed dialog border with no minimize or maximize buttons stops the user from resizing
        ' the window; ResizeRedraw still covers sizes set in code.
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
    End Sub

#Region "Constants And Variables"

    ''' <summary>
    ''' Each corner is its own bit, so values combine with Or and are tested with And in
    ''' RoundRectangle; All is 15, with every bit set.
    ''' </summary>
    <Flags()> _
    Public Enum TPFormCorners
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = TopLeft Or TopRight Or BottomLeft Or BottomRight
    End Enum

    Dim m_CornerRadius As Integer = 2
    Dim m_PillHeight As Integer = 8
    Dim m_BorderSize As Integer = 2
    ''' <summary>
    ''' m_GradientOffset is added to half the body height to size the upper gloss band, so a
    ''' positive value lengthens that band and a negative one shortens it.
    ''' </summary>
    Dim m_GradientOffset As Integer = 0
    Dim m_RoundCorners As TPFormCorners
    ''' <summary>
    ''' These three switches pick the fill in OnPaintBackground. Gloss takes priority, and the dark
    ''' and invert flags matter only when gloss is off.
    ''' </summary>
    Dim m_DrawGlossGradient As Boolean = True
    Dim m_invertGradient As Boolean = False
    Dim m_darkGradient As Boolean = False
#End Region

    <System.ComponentModel.Category("Appearance"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Draw the gradient fill")> _
    Public Property DrawGlossGradient() As Boolean
        Get
            Return m_DrawGlossGradient
        End Get
        Set(ByVal Value As Boolean)
            ' Comparing first means a repeated assignment, such as the FlatStyle forcing done on
            ' every paint, does not queue another repaint.
            If m_DrawGlossGradient <> Value Then
                m_DrawGlossGradient = Value
                Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
       System.ComponentModel.DefaultValue(False), _
       System.ComponentModel.Description("Draw the gradient fill")> _
    Public Property DrawDarkGradient() As Boolean
        Get
            Return m_darkGradient
        End Get
        Set(ByVal Value As Boolean)
            If m_darkGradient <> Value Then
                m_darkGradient = Value
                Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
       System.ComponentModel.DefaultValue(False), _
       System.ComponentModel.Description("Draw the gradient fill upsidedown")> _
    Public Property InvertDrawGradientFill() As Boolean
        Get
            Return m_invertGradient
        End Get
        Set(ByVal Value As Boolean)
            If m_invertGradient <> Value Then
                m_invertGradient = Value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the object returned by TTStyle.GetInstance when the form is built; its DrawGradiant,
    ''' FlatStyle and FormBackColor drive every background paint.
    ''' </summary>
    Private m_tpStyle As TTStyle = TTStyle.GetInstance
    Private m_OverrideDefaultStyle As Boolean = False
    <System.ComponentModel.Category("Appearance"), _
   System.ComponentModel.DefaultValue(False), _
   System.ComponentModel.Description("Ignore any TPStyle associated with this panel")> _
   Public Property [OverrideDefaultStyle]() As Boolean
        Get
            Return m_OverrideDefaultStyle
        End Get
        Set(ByVal Value As Boolean)
            If m_OverrideDefaultStyle <> Value Then
                m_OverrideDefaultStyle = Value
                Invalidate()
            End If
        End Set
    End Property

    'Paint the gradient background
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        ' When the style turns gradients off, the base class paints the ordinary background and
        ' none of the settings below apply.
        If m_tpStyle.DrawGradiant = False Then
            MyBase.OnPaintBackground(pevent)
            Exit Sub
        End If
        ' A zero width or height leaves the background unpainted, which also avoids building a
        ' LinearGradientBrush on an empty rectangle.
        If Not (Me.ClientRectangle.Width = 0 Or Me.ClientRectangle.Height = 0) Then 'Only Draw if Forms Client Rectangle has dimensions.

            ' Flat style forces the plain inverted gradient, with no gloss and no dark shades,
            ' which lands in the dtop-to-topGradientColor branch below.
            If m_tpStyle.FlatStyle Then
                InvertDrawGradientFill = True
                DrawGlossGradient = False
                DrawDarkGradient = False
            End If
            ' Normally the form takes its back color from the shared style, so every derived shade
            ' follows the style. With OverrideDefaultStyle set, the form's own BackColor is kept
            ' and painted flat instead.
            If Not OverrideDefaultStyle Then
                Me.BackColor = m_tpStyle.FormBackColor
            Else
                'Cool Normal Solid Fill with Border OutLine Code....
                Dim bg As New SolidBrush(BackColor)
                pevent.Graphics.FillRectangle(bg, ClientRectangle)
                bg.Dispose()

                ' Inset alignment keeps the one-pixel gray stroke on the inner side of the path.
                Dim edgePen As Pen = New Pen(Color.Gray)
                edgePen.Width = 1
                'Forms and Pages and Stuff
                edgePen.Alignment = Drawing.Drawing2D.PenAlignment.Inset
                Dim mappedRect As Rectangle = ClientRectangle
                ' Growing the rectangle by one pixel above and below pushes the top and bottom
                ' strokes just outside the client area once RoundRectangle trims a pixel, so only
                ' the left and right edges show.
                mappedRect.Inflate(0, 1)
                Dim path As Drawing2D.GraphicsPath = RoundRectangle(mappedRect, 0, TPFormCorners.All)
                pevent.Graphics.DrawPath(edgePen, path)
                path.Dispose()
                edgePen.Dispose()

                Exit Sub
            End If

            Dim AreaBrush As SolidBrush = New SolidBrush(Me.BackColor)
            pevent.Graphics.FillRectangle(AreaBrush, Me.Bounds)
            AreaBrush.Dispose()


            ' Anti-aliasing applies to every fill and stroke drawn after this in the current
            ' paint.
            pevent.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

            ' All four shades come from BackColor. For a channel of 200, dtop is 180 (darken 10),
            ' dbot is 150 (darken 25), topGradientColor is 214 (lighten 25) and
            ' bottomGradientColor is 228 (lighten 50). The border reuses dbot.
            Dim dtop As Color = Me.DarkenColor(Me.BackColor, 10)
            Dim dbot As Color = Me.DarkenColor(Me.BackColor, 25)
            Dim topGradientColor As Color = Me.LightenColor(Me.BackColor, 25)
            Dim bottomGradientColor As Color = Me.LightenColor(Me.BackColor, 50)
            Dim borderColor As Color = dbot

            ' The body is the client area grown by one pixel on every side, so after
            ' RoundRectangle's one-pixel trim the gloss fill still covers the whole client area
            ' with no unpainted rim.
            Dim body As Rectangle = Me.ClientRectangle
            With body
                .X -= 1
                .Y -= 1
                .Width += 2
                .Height += 2
            End With


            Dim roundedBody As Rectangle = body
            ' The upper gloss band is half the body height plus m_GradientOffset, and the Double
            ' from "/" is rounded on assignment. For example, a client height of 300 gives a body
            ' of 302 and a band of 151.
            roundedBody.Height = body.Height / 2 + m_GradientOffset

            ' A radius of 0 makes RoundRectangle return plain rectangles, so these fill areas have
            ' square corners.
            Dim body_path As Drawing2D.GraphicsPath = RoundRectangle(body, 0, TPFormCorners.All)
            Dim roundedBodyPath As Drawing2D.GraphicsPath = RoundRectangle(roundedBody, 0, TPFormCorners.All)

            'make the pill area
            m_PillHeight = Me.ClientRectangle.Height - (2 * m_BorderSize)
            Dim pillArea As New Rectangle(body.X + m_BorderSize, body.Y + m_BorderSize, body.Width - (m_BorderSize * 2), m_PillHeight)
            Dim pill_path As Drawing2D.GraphicsPath = RoundRectangle(pillArea, m_CornerRadius, TPFormCorners.All)

            'background
            Dim outer As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.BackColor, bottomGradientColor, Drawing2D.LinearGradientMode.Vertical)
            Dim inner As New Drawing2D.LinearGradientBrush(body, bottomGradientColor, Me.BackColor, Drawing2D.LinearGradientMode.Vertical)
            Dim inner2 As New Drawing2D.LinearGradientBrush(body, bottomGradientColor, topGradientColor, Drawing2D.LinearGradientMode.Vertical)
            Dim innerButtonBackup As New Drawing2D.LinearGradientBrush(pillArea, dbot, bottomGradientColor, Drawing2D.LinearGradientMode.Vertical)

            ' With factors 0, 0, 1, 1 at positions 0, 0.3, 0.7, 1, the first 30% of the height
            ' keeps the start color and the last 30% keeps the end color, so the change happens in
            ' the middle 40%. The border brush reuses this blend.
            Dim bodyBlend As New Drawing2D.Blend
            bodyBlend.Positions = New Single() {0, 0.3, 0.7, 1}
            bodyBlend.Factors = New Single() {0.0F, 0.0F, 1.0F, 1.0F}
            inner.Blend = bodyBlend

            ' Gloss draws two layers. First the whole body fades from the 50% lighter shade down
            ' to BackColor; then the upper band is filled over it, from that same shade to the 25%
            ' lighter one.
            If DrawGlossGradient Then
                pevent.Graphics.FillPath(inner, body_path)
                inner.Dispose()
                pevent.Graphics.FillPath(inner2, roundedBodyPath)
                inner2.Dispose()
            Else
                ' Without gloss, the brushes built above are released and outer is rebuilt from
                ' the dark/invert pair. Dark inverted runs topGradientColor to dbot, dark runs
                ' dbot to topGradientColor, light inverted runs dtop to topGradientColor, and
                ' light runs bottomGradientColor to dtop.
                inner.Dispose()
                inner2.Dispose()
                outer.Dispose()
                If DrawDarkGradient Then
                    If InvertDrawGradientFill = True Then
                        outer = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, topGradientColor, dbot, Drawing2D.LinearGradientMode.Vertical)
                    Else
                        outer = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, dbot, topGradientColor, Drawing2D.LinearGradientMode.Vertical)
                    End If
                Else
                    If InvertDrawGradientFill = True Then
                        outer = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, dtop, topGradientColor, Drawing2D.LinearGradientMode.Vertical)
                    Else
                        outer = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, bottomGradientColor, dtop, Drawing2D.LinearGradientMode.Vertical)
                    End If
                End If

                ' The fill path is the client area minus its last column and row, because of the
                ' one-pixel trim in RoundRectangle.
                Dim outer_path As Drawing2D.GraphicsPath = RoundRectangle(Me.ClientRectangle, 0, TPFormCorners.All)
                pevent.Graphics.FillPath(outer, outer_path)
                outer_path.Dispose()


            End If
            ' In the gloss branch this releases the brush from the background setup; otherwise it
            ' releases the replacement, so each outer brush is disposed exactly once.
            outer.Dispose()
            innerButtonBackup.Dispose()
            body_path.Dispose()
            roundedBodyPath.Dispose()
            pill_path.Dispose()
            ' The outline fades from white at the top to dbot at the bottom, using the same
            ' 30/40/30 blend as the body.
            Dim borderBrush As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.White, borderColor, Drawing2D.LinearGradientMode.Vertical) With {.Blend = bodyBlend}
            Dim borderPen As Pen = New Pen(borderBrush) With {.Width = 1}
            'Drawpath is very important.
            Dim border_path As Drawing2D.GraphicsPath = RoundRectangle(Me.ClientRectangle, 0, TPFormCorners.All)
            pevent.Graphics.DrawPath(borderPen, border_path)
            border_path.Dispose()
            borderPen.Dispose()
            borderBrush.Dispose()
        End If
    End Sub
    'This creates a rounded rectangle
    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer, ByVal corners As TPFormCorners) As Drawing2D.GraphicsPath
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

            If (corners And TPFormCorners.TopLeft) = TPFormCorners.TopLeft Then
                ' The arcs run clockwise, starting at the top-left sweep from 180 to 270 degrees.
                ' For r at 0,0 trimmed to 99 by 49 with radius 12, the top-right arc box starts at
                ' x 87.
                roundedPath.AddArc(r.Left, r.Top, radius, radius, 180, 90)
            Else
                roundedPath.AddLine(r.Left, r.Top, r.Left, r.Top)
            End If

            If (corners And TPFormCorners.TopRight) = TPFormCorners.TopRight Then
                roundedPath.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
            Else
                roundedPath.AddLine(r.Right, r.Top, r.Right, r.Top)
            End If

            If (corners And TPFormCorners.BottomRight) = TPFormCorners.BottomRight Then
                roundedPath.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
            Else
                roundedPath.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
            End If

            If (corners And TPFormCorners.BottomLeft) = TPFormCorners.BottomLeft Then
                roundedPath.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
            Else
                roundedPath.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
            End If

            roundedPath.CloseFigure()
        End If

        Return roundedPath
    End Function

    'This darkens the color
    Private Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then Throw New ArgumentOutOfRangeException("percent")
        Dim currentAlpha As Byte = colorIn.A


        Dim red As Integer = colorIn.R - CInt(colorIn.R / 100.0 * percent)
        Dim green As Integer = colorIn.G - CInt(colorIn.G / 100.0 * percent)
        Dim blue As Integer = colorIn.B - CInt(colorIn.B / 100.0 * percent)

        Return Color.FromArgb(CInt(currentAlpha), red, green, blue)

    End Function

    'this lightens the color
    Private Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then Throw New ArgumentOutOfRangeException("percent")
        Dim currentAlpha As Byte = colorIn.A

        Dim red As Integer = colorIn.R + CInt(((255 - colorIn.R) / 100.0) * percent)
        Dim green As Integer = colorIn.G + CInt(((255 - colorIn.G) / 100.0) * percent)
        Dim blue As Integer = colorIn.B + CInt(((255 - colorIn.B) / 100.0) * percent)
        Return Color.FromArgb(CInt(currentAlpha), red, green, blue)
    End Function
End Class
