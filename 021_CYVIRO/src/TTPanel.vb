' Paints a Panel's background with layered gradients derived from its BackColor, plus an optional
' rounded "pill" outline and a rounded pill fill. The property setters store a field and call
' Invalidate, so the next OnPaintBackground recomputes every brush and path from the current
' settings. OnPaintBackground chooses between a plain background, a flat fill with a border, and
' the full gradient drawing. The last choice depends on the style object from TTStyle.GetInstance,
' this panel's OverrideDefaultStyle and its BackColor. RoundRectangle, FillRoundedRectangle,
' DarkenColor and LightenColor are the geometry and colour helpers shared by these paths.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Public Class TTPanel
    Inherits Panel
    ''' <summary>
    ''' A Flags enum, so corners combine bitwise. For example, TopLeft Or BottomRight is 9, and All
    ''' is 15.
    ''' </summary>
    <Flags()> Public Enum TTFormCorners As Integer
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = TopLeft Or TopRight Or BottomLeft Or BottomRight
    End Enum

    ''' <summary>
    ''' Declared but not read by the painting shown here. The pill's computed bounds go to PillRect
    ''' instead.
    ''' </summary>
    Dim contentRect As Rectangle

    Dim m_DisplayText As String
    ''' <summary>
    ''' Used as the width and height of each corner arc's bounding box, not as a true radius. A
    ''' value of 8 gives corner curves of radius 4.
    ''' </summary>
    Dim m_CornerRadius As Integer = 8
    ''' <summary>
    ''' Holds the pill's height in pixels. When FillArea is set, OnPaintBackground overwrites this
    ''' field, so the value set through PillHeight can be replaced during a paint.
    ''' </summary>
    Dim m_PillHeight As Integer = 8
    Dim m_RoundCorners As TTFormCorners
    Dim m_TextAlign As ContentAlignment = ContentAlignment.MiddleRight
    Dim m_DrawPill As Boolean = True
    Dim m_FillArea As Boolean = False
    Dim m_FillRectangle As Boolean = False
    ''' <summary>
    ''' The inset in pixels from the enlarged paint rectangle to the pill, applied on the left, top
    ''' and right.
    ''' </summary>
    Dim m_BorderSize As Integer = 15
    ''' <summary>
    ''' Added to half the paint height to size the highlight rectangle. A positive value makes that
    ''' rectangle taller and a negative one makes it shorter.
    ''' </summary>
    Dim m_GradientOffset As Integer = 0
    Dim m_DrawGlossGradient As Boolean = True
    Dim m_invertGradient As Boolean = False
    Dim m_darkGradient As Boolean = False
    Dim m_invertPillGradient As Boolean = False
    Dim m_drawSolidPill As Boolean = False
    Dim m_fillSolidPill As Boolean = False
    Dim m_PillFillColor As Color = Color.White
    Dim m_OverrideDefaultStyle As Boolean = False

    ''' <summary>
    ''' WithEvents lets tpstyleChanged handle StyleChanged raised by this object. OnPaintBackground
    ''' reads its DrawGradiant and FlatStyle members on each paint.
    ''' </summary>
    Dim WithEvents m_tpStyle As TTStyle = TTStyle.GetInstance

    Dim m_DrawCustomBorder As Boolean = False
    Dim m_BorderColor As Color = Color.Gray

    <Category("Appearance"), DefaultValue(8), Description("Defines thw height of the PillBox.")>
    Public Property PillHeight As Integer
        Get
            Return m_PillHeight
        End Get
        Set(ByVal value As Integer)
            ' Each setter below repaints only when the value actually changes, which avoids
            ' redundant repaints during designer serialisation and repeated assignment.
            If (Not (m_PillHeight = value)) Then
                m_PillHeight = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(0), Description("Defines the X offset of the pill.")>
    Public Property PillGradientOffset As Integer
        Get
            Return m_GradientOffset
        End Get
        Set(ByVal value As Integer)
            If (Not (m_GradientOffset = value)) Then
                m_GradientOffset = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(15), Description("Defines the border around the PillBox.")>
    Public Property PillInset As Integer
        Get
            Return m_BorderSize
        End Get
        Set(ByVal value As Integer)
            If (Not (m_BorderSize = value)) Then
                m_BorderSize = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance"), DefaultValue(30), Description("Draw the pill")>
    Public Property DrawPill As Boolean
        Get
            Return m_DrawPill
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_DrawPill = value)) Then
                m_DrawPill = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(False), Description("Invert the gradient of the pill")>
    Public Property InvertPillGradient As Boolean
        Get
            Return m_invertPillGradient
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the other setters, this one invalidates even when the new value equals the
            ' old one.
            m_invertPillGradient = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(True), Description("Draw the gradient fill")>
    Public Property DrawGlossGradient As Boolean
        Get
            Return m_DrawGlossGradient
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_DrawGlossGradient = value)) Then
                m_DrawGlossGradient = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(False), Description("Draws a fill on the rectangle")>
    Public Property FillRectangle As Boolean
        Get
            Return m_FillRectangle
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_FillRectangle = value)) Then
                m_FillRectangle = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(False), Description("Draws a fill on the rectangle")>
    Public Property FillSolidPill As Boolean
        Get
            Return m_fillSolidPill
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_fillSolidPill = value)) Then
                m_fillSolidPill = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), Description("The color of the filled pill.")>
    Public Property PillFillColor As Color
        Get
            Return m_PillFillColor
        End Get
        Set(ByVal value As Color)
            If (Not (m_PillFillColor = value)) Then
                m_PillFillColor = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(False), Description("Draw the gradient fill")>
    Public Property DrawDarkGradient As Boolean
        Get
            Return m_darkGradient
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_darkGradient = value)) Then
                m_darkGradient = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(False), Description("Draw the gradient fill upsidedown")>
    Public Property InvertDrawGradientFill As Boolean
        Get
            Return m_invertGradient
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_invertGradient = value)) Then
                m_invertGradient = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(False), Description("Draws the pill without a gradient.")>
    Public Property DrawSolidPill As Boolean
        Get
            Return m_drawSolidPill
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_drawSolidPill = value)) Then
                m_drawSolidPill = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(30), Description("Fill the entire form with the pill")>
    Public Property FillArea As Boolean
        Get
            Return m_FillArea
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_FillArea = value)) Then
                m_FillArea = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(False), Description("Ignore any TPStyle associated with this panel")>
    Public Property OverrideDefaultStyle As Boolean
        Get
            Return m_OverrideDefaultStyle
        End Get
        Set(ByVal value As Boolean)
            If (Not (m_OverrideDefaultStyle = value)) Then
                m_OverrideDefaultStyle = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(8), Description("Defines the radius of the controls RoundedCorners.")>
    Public Property CornerRadius() As Integer
        Get
            Return m_CornerRadius
        End Get
        Set(ByVal value As Integer)
            If (Not (m_CornerRadius = value)) Then
                m_CornerRadius = value
                Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance"), Description("Gets/sets the display text."), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property PillText() As String
        Get
            ' Return the string
            Return m_DisplayText
        End Get
        Set(ByVal value As String)
            ' VB string equality treats Nothing and "" as equal, so changing between them does not
            ' trigger a repaint.
            If (Not (m_DisplayText = value)) Then
                m_DisplayText = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(GetType(TTFormCorners), "None"),
     Description("Gets/sets the corners of the control to round."), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Editor(GetType(TTButtonRoundCornersEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property RoundCorners As TTFormCorners
        Get
            Return m_RoundCorners
        End Get
        Set(ByVal value As TTFormCorners)
            If (Not (m_RoundCorners = value)) Then
                m_RoundCorners = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(GetType(ContentAlignment), "MiddleRight"), Description("The alignment of the text that will be displayed in the face of the control.")>
    Public Property TextAlign As System.Drawing.ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            ' Verify that the "value" is a defined member of the ContentAlignment enumeration
            If Not [Enum].IsDefined(GetType(System.Drawing.ContentAlignment), value) Then
                Throw New InvalidEnumArgumentException("value", CInt(value), GetType(System.Drawing.ContentAlignment))
            End If

            If (Not (m_TextAlign = value)) Then
                ' Set the new value
                m_TextAlign = value

                ' Redraw the control (to have the text aligned in the new location)
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setters for this property and BorderColor store the value without calling Invalidate, so
    ''' the change appears at the next paint raised by something else.
    ''' </summary>
    Public Property DrawCustomBorder() As Boolean
        Get
            Return m_DrawCustomBorder
        End Get
        Set(ByVal value As Boolean)
            m_DrawCustomBorder = value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal value As Color)
            m_BorderColor = value
        End Set
    End Property

    ''' <summary>
    ''' Written during each gradient paint with the pill's bounds in client coordinates. Until the
    ''' first such paint it holds an empty Rectangle.
    ''' </summary>
    Public PillRect As Rectangle
    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' UserPaint with AllPaintingInWmPaint sends all background drawing through
        ' OnPaintBackground inside WM_PAINT. OptimizedDoubleBuffer avoids flicker from the
        ' multiple layered fills. ResizeRedraw forces a repaint on resize, because every gradient
        ' and path is sized from ClientRectangle.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.OptimizedDoubleBuffer Or _
            ControlStyles.ResizeRedraw Or _
            ControlStyles.Selectable Or _
            ControlStyles.StandardClick Or _
            ControlStyles.UserPaint, True)
        updateControlStyle()
    End Sub

    ''' <summary>
    ''' Does all of the panel's custom drawing. OnPaint adds nothing beyond the base call. Brushes
    ''' and paths are created per paint and disposed at the end of each branch.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
        ' When the style object does not ask for gradients, the base background is painted.
        ' Optionally a one-pixel solid border is drawn around the client area, and then the method
        ' returns.
        If Not m_tpStyle.DrawGradiant Then
            MyBase.OnPaintBackground(pevent)
            If m_DrawCustomBorder Then
                Dim p As New Pen(Me.m_BorderColor)
                ControlPaint.DrawBorder(pevent.Graphics, Me.ClientRectangle, m_BorderColor, ButtonBorderStyle.Solid)
                p.Dispose()
            End If
            Exit Sub
        End If
        ' A zero-width or zero-height client area skips all drawing. LinearGradientBrush throws
        ' when its rectangle has no area, and several brushes below are built from
        ' ClientRectangle.
        If (Not (Me.ClientRectangle.Width = 0)) AndAlso Me.ClientRectangle.Height <> 0 Then
            ' A transparent BackColor is left to the base implementation, because the gradient
            ' colours below are all derived from BackColor.
            If (Me.BackColor = Color.Transparent) Then
                MyBase.OnPaintBackground(pevent)
                Exit Sub
            End If

            If (Me.OverrideDefaultStyle = True) Then
                ' Under a flat style these appearance properties are forced. Each setter calls
                ' Invalidate when its value changes, so the first such paint requests one more
                ' repaint.
                If m_tpStyle.FlatStyle Then
                    Me.InvertDrawGradientFill = False
                    Me.DrawGlossGradient = False
                    Me.DrawDarkGradient = True
                End If

                Dim backBrush As New SolidBrush(Me.BackColor)
                pevent.Graphics.FillRectangle(backBrush, Me.ClientRectangle)
                backBrush.Dispose()

                Dim borderPen As New Pen(Me.m_BorderColor)
                borderPen.Width = 1
                borderPen.Alignment = Drawing2D.PenAlignment.Inset
                ' Inflating by (0, 1) moves the rectangle up one pixel and adds two to its height.
                ' For a 200x100 client, RoundRectangle then builds a path over x 0 to 199 and y -1
                ' to 100, which extends past the top and bottom of the client area.
                Dim topRect As Rectangle = Me.ClientRectangle
                topRect.Inflate(0, 1)
                Dim topPath As GraphicsPath = RoundRectangle(topRect, 0, TTFormCorners.All)
                pevent.Graphics.DrawPath(borderPen, topPath)

                borderPen.Dispose()
                topPath.Dispose()

            Else

                Dim backBrush As New SolidBrush(Me.BackColor)
                pevent.Graphics.Clear(Me.BackColor)
                backBrush.Dispose()
                pevent.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                ' Four shades are derived from BackColor. For BackColor R=200, darkColor has
                ' R=180, midColor R=150, lightColor R=214 and brightColor R=228, and the same rule
                ' applies to G and B.
                Dim darkColor As Color = DarkenColor(BackColor, 10)
                Dim midColor As Color = DarkenColor(BackColor, 25)
                Dim lightColor As Color = LightenColor(BackColor, 25)
                Dim brightColor As Color = LightenColor(BackColor, 50)
                Dim topColor As Color = lightColor
                ' The paint rectangle is grown by one pixel on every side. For a 200x100 client it
                ' becomes (-1, -1, 202, 102), which pushes the edges of the filled path just
                ' outside the visible area.
                Dim topRect As Rectangle = Me.ClientRectangle
                topRect.X = topRect.X - 1
                topRect.Y = topRect.Y - 1
                topRect.Width = topRect.Width + 2
                topRect.Height = topRect.Height + 2
                Dim topHRect As Rectangle = topRect
                ' Half the enlarged height plus the offset. With 102 and offset 0 the result is
                ' 51. Only highlightPath and highlightGradientBrush use this rectangle.
                topHRect.Height = CInt(topRect.Height / 2 + PillGradientOffset)

                Dim path As GraphicsPath = RoundRectangle(topRect, 0, TTFormCorners.All)
                Dim highlightPath As GraphicsPath = RoundRectangle(topHRect, 0, TTFormCorners.All)
                ' In fill-area mode the pill spans the client height minus the inset top and
                ' bottom. With height 100 and inset 15 the pill height becomes 70, and that value
                ' is stored back into m_PillHeight.
                If FillArea Then
                    m_PillHeight = (Me.ClientRectangle.Height) - (PillInset * 2)
                End If

                ' With the 202x102 example and inset 15, the bounds are (14, 14, 172, pill
                ' height). Math.Max keeps the width and height at least 1, so the gradient brush
                ' built from these bounds never receives an empty rectangle.
                Dim pillBounds As New Rectangle(topRect.X + PillInset, topRect.Y + PillInset, Math.Max(1, topRect.Width - PillInset * 2), Math.Max(1, m_PillHeight))
                Me.PillRect = pillBounds
                Dim pillPath As GraphicsPath = RoundRectangle(pillBounds, m_CornerRadius, TTFormCorners.All)

                Dim backGradientBrush As New LinearGradientBrush(Me.ClientRectangle, BackColor, brightColor, LinearGradientMode.Vertical)
                Dim topGradientBrush As New System.Drawing.Drawing2D.LinearGradientBrush(topRect, brightColor, topColor, LinearGradientMode.Vertical)
                Dim highlightGradientBrush As New System.Drawing.Drawing2D.LinearGradientBrush(topHRect, BackColor, darkColor, LinearGradientMode.Vertical)

                'This is the pill outline.
                Dim pillGradientBrush As LinearGradientBrush
                ' The pill brush is a vertical dark-to-bright gradient, or the reverse when
                ' InvertPillGradient is set. A solid pill uses the same colour at both ends,
                ' midColor darkened by a further 50 percent.
                If (DrawSolidPill = False) Then
                    If Not m_invertPillGradient Then
                        pillGradientBrush = New LinearGradientBrush(pillBounds, darkColor, brightColor, LinearGradientMode.Vertical)
                    Else
                        pillGradientBrush = New LinearGradientBrush(pillBounds, brightColor, darkColor, LinearGradientMode.Vertical)
                    End If
                Else
                    pillGradientBrush = New LinearGradientBrush(pillBounds, DarkenColor(midColor, 50), DarkenColor(midColor, 50), LinearGradientMode.Vertical)
                End If

                Dim backColors As Blend = New Blend()
                ' These factors give the top 30 percent pure brightColor and the bottom 30 percent
                ' pure topColor, with the blend happening between 30 and 70 percent of the height.
                backColors.Positions = {0.0F, 0.3F, 0.7F, 1.0F}
                backColors.Factors = {0F, 0F, 1.0F, 1.0F}
                topGradientBrush.Blend = backColors

                If DrawGlossGradient Then
                    Dim glossBlend As Blend = New Blend()
                    ' The gloss profile rises quickly to 90 percent brightColor near the top,
                    ' falls back to 10 percent through most of the body, and reaches full
                    ' brightColor at the bottom edge.
                    glossBlend.Positions = {0.0F, 0.1F, 0.2F, 0.3F, 0.8F, 1.0F}
                    glossBlend.Factors = {0F, 0.9F, 0.9F, 0.1F, 0.1F, 1.0F}
                    backGradientBrush.Blend = glossBlend
                    ' The gloss layer is filled over a path built from ClientRectangle itself, not
                    ' the enlarged rectangle, so it lies on top of the first fill within the
                    ' visible area.
                    pevent.Graphics.FillPath(topGradientBrush, path)
                    Using clientPath As GraphicsPath = RoundRectangle(ClientRectangle, 0, TTFormCorners.All)
                        pevent.Graphics.FillPath(backGradientBrush, clientPath)
                    End Using
                Else
                    ' Without gloss, the brush created earlier is replaced according to
                    ' DrawDarkGradient and InvertDrawGradientFill. The original must be disposed
                    ' first, because the variable is reassigned.
                    backGradientBrush.Dispose()
                    If (DrawDarkGradient) Then
                        If (InvertDrawGradientFill) Then
                            backGradientBrush = New LinearGradientBrush(Me.ClientRectangle, topColor, darkColor, LinearGradientMode.Vertical)
                        Else
                            backGradientBrush = New LinearGradientBrush(Me.ClientRectangle, darkColor, topColor, LinearGradientMode.Vertical)
                        End If
                    Else
                        If (InvertDrawGradientFill) Then
                            backGradientBrush = New LinearGradientBrush(Me.ClientRectangle, darkColor, lightColor, LinearGradientMode.Vertical)
                            ' Only this combination also replaces the pill brush, giving a
                            ' bright-to-mid pill gradient. The earlier pill brush is disposed
                            ' before the variable is reassigned.
                            pillGradientBrush.Dispose()
                            pillGradientBrush = New LinearGradientBrush(pillBounds, brightColor, midColor, LinearGradientMode.Vertical)
                        Else

                            backGradientBrush = New LinearGradientBrush(Me.ClientRectangle, brightColor, darkColor, LinearGradientMode.Vertical)
                        End If
                    End If
                    pevent.Graphics.FillPath(topGradientBrush, path)
                    pevent.Graphics.FillPath(backGradientBrush, path)
                End If
                If (DrawPill = True) Then
                    ' The pill is only outlined: a default-width pen takes its colours from the
                    ' pill gradient. Inset alignment keeps the stroke inside the rounded path.
                    Dim pillPen As New Pen(pillGradientBrush)
                    pillPen.Alignment = Drawing2D.PenAlignment.Inset
                    pevent.Graphics.DrawPath(pillPen, pillPath)
                    pillPen.Dispose()
                End If

                ' Adds a filled pill inside the outline. It uses either a flat PillFillColor or a
                ' seven-stop blend of increasingly light BackColor tints.
                If FillRectangle Then
                    Dim solidPillBrush As LinearGradientBrush
                    If m_fillSolidPill Then

                        solidPillBrush = New LinearGradientBrush(pillBounds, Me.m_PillFillColor, Me.m_PillFillColor, LinearGradientMode.Vertical)
                    Else
                        solidPillBrush = New LinearGradientBrush(pillBounds, Color.LightSkyBlue, Color.SteelBlue, Drawing2D.LinearGradientMode.Vertical)
                        ' ColorBlend requires Colors and Positions to have the same length.
                        ' GetPillColors returns exactly seven colours to match the seven positions
                        ' here.
                        Dim Blend As ColorBlend = New ColorBlend(7)
                        Blend.Colors = GetPillColors()
                        Blend.Positions = New Single() {0.0F, 0.2F, 0.4F, 0.5F, 0.6F, 0.8F, 1.0F}
                        solidPillBrush.InterpolationColors = Blend
                    End If
                    ' The fill area is inset 3 pixels on each side of the pill bounds. For pill
                    ' bounds (14, 14, 172, 70) it becomes (17, 17, 166, 64).
                    Dim smallRect As Rectangle = New Rectangle(pillBounds.X + 3, pillBounds.Y + 3, pillBounds.Width - 6, pillBounds.Height - 6)
                    ' The outline uses a corner size 6 smaller than the fill's. With the default
                    ' of 8 that is 2, and a value of 0 or below makes RoundRectangle return a
                    ' plain rectangle.
                    Dim smallPillPath As GraphicsPath = RoundRectangle(smallRect, m_CornerRadius - 6, TTFormCorners.All)
                    FillRoundedRectangle(pevent.Graphics, smallRect, m_CornerRadius, solidPillBrush)
                    Dim solidPillPen As Pen = New Pen(solidPillBrush)
                    solidPillPen.Width = 2
                    pevent.Graphics.DrawPath(solidPillPen, smallPillPath)
                    solidPillPen.Dispose()
                    smallPillPath.Dispose()
                    solidPillBrush.Dispose()
                End If
                backGradientBrush.Dispose()
                topGradientBrush.Dispose()
                highlightGradientBrush.Dispose()
                pillGradientBrush.Dispose()
                pillPath.Dispose()
                highlightPath.Dispose()
                path.Dispose()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills a rounded rectangle from four quarter pies at the corners and three rectangular bands;
    ''' d is the diameter of each corner. For r = (0, 0, 100, 40) and d = 8, the pies sit at (0, 0),
    ''' (92, 0), (0, 32) and (92, 32). A top band spans x 4 to 96 and y 0 to 4, the middle band
    ''' covers y 4 to 36, and a bottom band covers y 36 to 40.
    ''' </summary>
    Public Sub FillRoundedRectangle(ByVal g As Graphics, ByVal r As Rectangle, ByVal d As Integer, ByVal b As Brush)
        Dim SM As SmoothingMode = g.SmoothingMode
        ' The caller's smoothing mode is saved and restored on exit, so only these fills are drawn
        ' with HighSpeed.
        g.SmoothingMode = SmoothingMode.HighSpeed
        g.FillPie(b, r.X, r.Y, d, d, 180, 90)
        g.FillPie(b, r.X + r.Width - d, r.Y, d, d, 270, 90)
        g.FillPie(b, r.X, r.Y + r.Height - d, d, d, 90, 90)
        g.FillPie(b, r.X + r.Width - d, r.Y + r.Height - d, d, d, 0, 90)
        g.FillRectangle(b, CInt(r.X + (d / 2)), r.Y, r.Width - d, CInt(d / 2))
        g.FillRectangle(b, r.X, CInt(r.Y + (d / 2)), r.Width, r.Height - d)
        g.FillRectangle(b, CInt(r.X + (d / 2)), CInt(r.Y + r.Height - (d / 2)), r.Width - d, CInt(d / 2))
        g.SmoothingMode = SM
    End Sub

    ''' <summary>
    ''' Lightens BackColor by 90, 85, 80, 85, 90, 95 and 100 percent, so the darkest tint falls at
    ''' the 0.4 stop and the last stop is white. Alpha is kept from BackColor.
    ''' </summary>
    Private Function GetPillColors() As System.Drawing.Color()
        Dim stop1Color As System.Drawing.Color = LightenColor(BackColor, 90)
        Dim stop2Color As System.Drawing.Color = LightenColor(BackColor, 85)
        Dim stop3Color As System.Drawing.Color = LightenColor(BackColor, 80)
        Dim stop4Color As System.Drawing.Color = LightenColor(BackColor, 85)
        Dim stop5Color As System.Drawing.Color = LightenColor(BackColor, 90)
        Dim stop6Color As System.Drawing.Color = LightenColor(BackColor, 95)
        Dim stop7Color As System.Drawing.Color = LightenColor(BackColor, 100)
        Return New System.Drawing.Color() {stop1Color, stop2Color, stop3Color, stop4Color, stop5Color, _
                                           stop6Color, stop7Color}
    End Function

    ''' <summary>
    ''' Adds nothing to the base paint. All custom drawing happens in OnPaintBackground.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    Private Sub tpstyleChanged() Handles m_tpStyle.StyleChanged
        updateControlStyle()

    End Sub

    ''' <summary>
    ''' Walks only the direct child controls, trying each as a Panel. TryCast yields Nothing for
    ''' non-panels instead of throwing. Called from the constructor, on style changes and on
    ''' visibility changes.
    ''' </summary>
    Private Sub updateControlStyle()

        For Each c As Control In Me.Controls
            Dim p As Panel = TryCast(c, Panel)
        Next
    End Sub
    ''' <summary>
    ''' Builds a closed path around r, using radius as the size of each corner arc's bounding box.
    ''' Only corners flagged in the corners argument are rounded.
    ''' </summary>
    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer, ByVal corners As TTFormCorners) As GraphicsPath
        ' Shrinking by one pixel keeps the right and bottom edges inside the rectangle's pixels,
        ' because Rectangle.Right and Bottom equal X+Width and Y+Height.
        r.Width -= 1
        r.Height -= 1
        ' The corner size is clamped to the shrunken width and height. A large value therefore
        ' degrades to an elliptical or fully rounded shape instead of arcs that overrun the
        ' rectangle.
        If radius > r.Width Then
            radius = r.Width 'This ensures that the width will be reduced to allow everything to be drawn.
        End If
        If radius > r.Height Then
            radius = r.Height
        End If

        Dim path As New GraphicsPath()

        If radius <= 0 Then
            path.AddRectangle(r)
        Else

            If (corners And TTFormCorners.TopLeft) = TTFormCorners.TopLeft Then
                path.AddArc(r.Left, r.Top, radius, radius, 180, 90)
            Else
                ' An unrounded corner gets a zero-length line at the exact corner point. The
                ' figure still passes through that corner, and CloseFigure joins the segments with
                ' straight edges.
                path.AddLine(r.Left, r.Top, r.Left, r.Top)
            End If

            If (corners And TTFormCorners.TopRight) = TTFormCorners.TopRight Then
                path.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
            Else
                path.AddLine(r.Right, r.Top, r.Right, r.Top)
            End If

            If (corners And TTFormCorners.BottomRight) = TTFormCorners.BottomRight Then
                path.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
            Else
                path.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
            End If

            If (corners And TTFormCorners.BottomLeft) = TTFormCorners.BottomLeft Then
                path.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
            Else
                path.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
            End If

            path.CloseFigure()
        End If

        Return path
    End Function
    ''' <summary>
    ''' Subtracts percent of each channel from itself, keeping alpha. For R = 200 and percent 10,
    ''' 200 / 100 * 10 = 20, so R becomes 180. Percent from 0 to 100 keeps every channel between 0
    ''' and its original value.
    ''' </summary>
    Private Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color

        If (percent < 0 OrElse percent > 100) Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        Dim a As Byte = colorIn.A
        Dim r As Integer = colorIn.R - CInt((colorIn.R / 100) * percent)
        Dim g As Integer = colorIn.G - CInt((colorIn.G / 100) * percent)
        Dim b As Integer = colorIn.B - CInt((colorIn.B / 100) * percent)

        Return Color.FromArgb(a, r, g, b)

    End Function
    ''' <summary>
    ''' Moves each channel percent of the way towards 255, keeping alpha. For R = 200 and percent
    ''' 25, (55 / 100) * 25 = 13.75, which CInt rounds to 14, so R becomes 214. Percent 100 always
    ''' gives 255.
    ''' </summary>
    Private Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color

        If (percent < 0 OrElse percent > 100) Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        Dim a As Byte = colorIn.A
        Dim r As Integer = colorIn.R + CInt(((255 - colorIn.R) / 100) * percent)
        Dim g As Integer = colorIn.G + CInt(((255 - colorIn.G) / 100) * percent)
        Dim b As Integer = colorIn.B + CInt(((255 - colorIn.B) / 100) * percent)

        Return Color.FromArgb(a, r, g, b)


    End Function

    ''' <summary>
    ''' Re-runs the child style pass whenever the panel is shown or hidden.
    ''' </summary>
    Private Sub TPPanel_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        updateControlStyle()
    End Sub


End Class
