''' <summary>
''' Paints a panel with a two-color linear gradient and an optional border, using one outline path
''' for both. The Paint handler builds that path from the client area and Radius, then calls
''' DrawBorder and then PaintGradientBackground, each reading the shared m_ fields. Only some
''' setters call Invalidate, so the others take effect at the next repaint. The blend arrays and
''' border-edge array are stored as the references passed in.
''' </summary>
Public Class TTGradientPanel

    Sub New()
        InitializeComponent()
        ' The control paints everything in its own double-buffered pass and redraws fully on
        ' resize; UpdateStyles applies these flags right away.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        UpdateStyles()

    End Sub

#Region "Constants And Variables"

    Dim m_UseGradient As Boolean = True

    Dim m_Color1 As Color = Color.Gray
    Dim m_Color2 As Color = Color.Gray
    Dim m_GradientMode As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Vertical

    Dim m_Blend As Boolean = False
    ''' <summary>
    ''' With Blend on, the default arrays ramp from Color1 to 30% over the first half, jump to 70%
    ''' at the midpoint, then ramp to Color2, giving a hard step across the middle.
    ''' </summary>
    Dim m_BlendFactors As Single() = New Single() {0.0F, 0.3F, 0.7F, 1.0F}
    Dim m_BlendPositions As Single() = New Single() {0.0F, 0.5F, 0.5F, 1.0F}

    Dim m_Border As Boolean = False
    ''' <summary>
    ''' The entries are read as top, right, bottom, left. DrawBorder reads all four indexes when
    ''' corners are square, so a shorter array throws there.
    ''' </summary>
    Dim m_BorderEdges As Boolean() = New Boolean() {True, True, True, True}
    Dim m_BorderColor As Color = Color.Black
    Dim m_BorderThickness As Integer = 1
    Dim m_Radius As Integer = 0
#End Region

#Region "Properties"

    ''' <summary>
    ''' Changes here take effect at the next repaint because this setter does not call Invalidate.
    ''' The same holds for GradientMode, Blend, the blend arrays, Border, BorderColor,
    ''' BorderThickness and Radius.
    ''' </summary>
    Public Property UseGradient() As Boolean
        Get
            Return m_UseGradient
        End Get
        Set(ByVal Value As Boolean)
            m_UseGradient = Value
        End Set
    End Property

    Public Property Color1() As Color
        Get
            Return m_Color1
        End Get
        Set(ByVal Value As Color)
            m_Color1 = Value
            Invalidate()
        End Set
    End Property

    Public Property Color2() As Color
        Get
            Return m_Color2
        End Get
        Set(ByVal Value As Color)
            m_Color2 = Value
            Invalidate()
        End Set
    End Property

    Public Property GradientMode() As Drawing2D.LinearGradientMode
        Get
            Return m_GradientMode
        End Get
        Set(ByVal Value As Drawing2D.LinearGradientMode)
            m_GradientMode = Value
        End Set
    End Property

    Public Property Blend() As Boolean
        Get
            Return m_Blend
        End Get
        Set(ByVal Value As Boolean)
            m_Blend = Value
        End Set
    End Property

    ''' <summary>
    ''' These arrays are used only when Blend is true, where they become the brush's Blend. GDI+
    ''' expects them to have equal lengths, with positions running from 0 to 1.
    ''' </summary>
    Public Property BlendFactors() As Single()
        Get
            Return m_BlendFactors
        End Get
        Set(ByVal Value As Single())
            m_BlendFactors = Value
        End Set
    End Property

    Public Property BlendPositions() As Single()
        Get
            Return m_BlendPositions
        End Get
        Set(ByVal Value As Single())
            m_BlendPositions = Value
        End Set
    End Property


    Public Property Border() As Boolean
        Get
            Return m_Border
        End Get
        Set(ByVal Value As Boolean)
            m_Border = Value
        End Set
    End Property

    Public Property BorderEdges() As Boolean()
        Get
            Return m_BorderEdges
        End Get
        Set(ByVal Value As Boolean())
            m_BorderEdges = Value
            Invalidate()
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal Value As Color)
            m_BorderColor = Value
        End Set
    End Property

    Public Property BorderThickness() As Integer
        Get
            Return m_BorderThickness
        End Get
        Set(ByVal Value As Integer)
            m_BorderThickness = Value
        End Set
    End Property

    Public Property Radius() As Integer
        Get
            Return m_Radius
        End Get
        Set(ByVal Value As Integer)
            m_Radius = Value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' The border is drawn before the fill, so wherever the path fill overlaps the inner part of
    ''' the border stroke, the gradient shows over it.
    ''' </summary>
    Private Sub TTGradientPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim panelPath As Drawing2D.GraphicsPath = RoundRectangle(Me.ClientRectangle, m_Radius)

        DrawBorder(e, panelPath)
        PaintGradientBackground(e, panelPath)

        panelPath.Dispose()

    End Sub

    Private Sub DrawBorder(ByVal e As PaintEventArgs, ByVal borderPath As System.Drawing.Drawing2D.GraphicsPath)

        If Not m_Border Then
            Exit Sub
        End If

        Dim borderPen As New Pen(m_BorderColor, m_BorderThickness)

        ' Rounded corners need the path, so the per-edge switches are ignored and the full outline
        ' is stroked.
        If m_Radius > 0 Then
            e.Graphics.DrawPath(borderPen, borderPath)
        Else
            ' Square corners use ControlPaint.DrawBorder, where a thickness of 0 leaves out that
            ' edge; for example, BorderEdges {True, False, True, False} draws only the top and
            ' bottom.
            Dim topThickness As Integer = m_BorderThickness
            Dim rightThickness As Integer = m_BorderThickness
            Dim bottomThickness As Integer = m_BorderThickness
            Dim leftThickness As Integer = m_BorderThickness

            If Not m_BorderEdges(0) Then
                topThickness = 0
            End If

            If Not m_BorderEdges(1) Then
                rightThickness = 0
            End If

            If Not m_BorderEdges(2) Then
                bottomThickness = 0
            End If

            If Not m_BorderEdges(3) Then
                leftThickness = 0
            End If

            ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, m_BorderColor, topThickness, ButtonBorderStyle.Solid, m_BorderColor, rightThickness, ButtonBorderStyle.Solid, m_BorderColor, bottomThickness, ButtonBorderStyle.Solid, m_BorderColor, leftThickness, ButtonBorderStyle.Solid)
        End If

        borderPen.Dispose()
    End Sub

    Private Sub PaintGradientBackground(ByVal e As PaintEventArgs, ByVal panelPath As System.Drawing.Drawing2D.GraphicsPath)

        ' Nothing is filled when the gradient is off or the client area has no width or height,
        ' since LinearGradientBrush rejects a zero-size rectangle.
        If Not m_UseGradient OrElse Me.ClientRectangle.Width <= 0 OrElse Me.ClientRectangle.Height <= 0 Then
            Exit Sub
        End If

        ' The brush spans the whole client rectangle, so the gradient runs edge to edge whichever
        ' shape is filled.
        Dim backBrush As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, m_Color1, m_Color2, m_GradientMode)

        If m_Blend Then
            Dim backBlend As New Drawing2D.Blend
            backBlend.Factors = m_BlendFactors
            backBlend.Positions = m_BlendPositions
            backBrush.Blend = backBlend

        End If

        ' A border or a positive radius fills the path, which stops one pixel short of the right
        ' and bottom edges; otherwise the whole client rectangle is filled.
        If m_Border OrElse Not m_Radius <= 0 Then
            e.Graphics.FillPath(backBrush, panelPath)
        Else
            e.Graphics.FillRectangle(backBrush, ClientRectangle)
        End If


        backBrush.Dispose()

    End Sub


    ''' <summary>
    ''' Trims width and height by one pixel so a stroke on the right and bottom edges stays visible,
    ''' and clamps the radius to the trimmed size. The radius is the arc box size, so the visible
    ''' curve radius is half of it. Zero or less gives a plain rectangle; otherwise four clockwise
    ''' corner arcs are closed into one figure.
    ''' </summary>
    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer) As Drawing2D.GraphicsPath
        r.Width -= 1
        r.Height -= 1
        'make sure that the radius not greather than the rectangle
        If radius > r.Width Then radius = r.Width
        If radius > r.Height Then radius = r.Height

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

End Class
