' Imports System.ComponentModel is the first line of this form, which is drawn entirely by its own
' code. OnPaintBackground paints a gradient background, an optional rounded "pill" outline and
' border, and the title, and it also stores the pill's rectangle in contentRect. OnPaint then uses
' contentRect to place the pill text (through DrawText) and the resize grip. Every appearance
' property invalidates only when its value changes, so a repaint picks up the new value. The mouse
' handlers share m_Down to run a resize: a left press inside the bottom-right grip sets it, a move
' sets Width, and the release raises ResizeEnd and clears it.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D

Public Class PillBoxForm

#Region "Fields"
    ''' <summary>
    ''' The pill's bounds from the last background paint; DrawText, DrawGripperImage and DrawFocus
    ''' read it, so it stays empty until the first paint has run.
    ''' </summary>
    Private contentRect As Rectangle

    Private m_DrawGlossGradient As Boolean = True
    Private m_BorderWidth As Int32 = 1
    Private m_DisplayText As String
    Private m_CornerRadius As Int32 = 8
    ''' <summary>
    ''' FillArea overwrites this backing field during painting, so PillHeight keeps returning the
    ''' computed value even after FillArea is turned off.
    ''' </summary>
    Private m_PillHeight As Int32 = 8
    Private m_RoundCorners As PillBoxFormCorners
    Private m_TextAlign As ContentAlignment = ContentAlignment.MiddleRight
    Private m_DrawPill As Boolean = True
    Private m_DrawBorder As Boolean = False
    Private m_FillArea As Boolean = False
    ''' <summary>
    ''' Backing field for PillInset, the gap in pixels between the gloss area's edges and the pill
    ''' on the left, right and top.
    ''' </summary>
    Private m_BorderSize As Integer = 15
    ''' <summary>
    ''' Backing field for PillGradientOffset; it is added to the gloss band's height, which is half
    ''' the client height.
    ''' </summary>
    Private m_GradientOffset As Integer = 0
    Private m_Title As String = String.Empty
    Private m_TTStyle As TTStyle = TTStyle.GetInstance()
    Private m_titleFont As New Font("Segoe UI", 8, FontStyle.Bold)
    Private m_invertGradient As Boolean = False
    Private m_EnableGradient As Boolean = True
    Private m_darkGradient As Boolean = False
    Private m_Resizable As Boolean = False
    ''' <summary>
    ''' Grip image that DrawGripperImage draws at the pill's bottom-right corner when Resizable is
    ''' set.
    ''' </summary>
    Private m_ResizeImage As Image = My.Resources.resize_grip
    ''' <summary>
    ''' A 20x20 square measured from the outer Width and Height; for a 300x200 form it covers x
    ''' 280–299 and y 180–199. A new Region is built on each read, so callers own it and must
    ''' dispose it.
    ''' </summary>
    Private ReadOnly Property ResizeRegion() As Region
        Get
            Return New Region(New Rectangle(Width - 20, Height - 20, 20, 20))
        End Get
    End Property
    ''' <summary>
    ''' Holds Boolean values only: set by a valid grip press, cleared on mouse up, and read by
    ''' IsResizing and MouseMove.
    ''' </summary>
    Private m_Down = False
#End Region

#Region "Properties"

    <CategoryAttribute("Appearance")>
    <DefaultValue(1)>
    <Description("Defines thw border width of the PillBox.")>
    Public Property BorderWidth() As Int32
        Get
            Return m_BorderWidth
        End Get
        Set
            ' Each setter compares before it assigns, so a repaint is queued only on a real
            ' change; the same pattern holds for every property below.
            If m_BorderWidth <> Value Then
                m_BorderWidth = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(8)>
    <Description("Defines thw height of the PillBox.")>
    Public Property PillHeight() As Int32
        Get
            Return m_PillHeight
        End Get
        Set
            If m_PillHeight <> Value Then
                m_PillHeight = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(0)>
    <Description("Defines the X offset of the pill.")>
    Public Property PillGradientOffset() As Int32
        Get
            Return m_GradientOffset
        End Get
        Set
            If m_GradientOffset <> Value Then
                m_GradientOffset = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(15)>
    <Description("Defines the border around the PillBox.")>
    Public Property PillInset() As Int32
        Get
            Return m_BorderSize
        End Get
        Set
            If m_BorderSize <> Value Then
                m_BorderSize = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(True)>
    <Description("Draw the pill")>
    Public Property DrawPill() As Boolean
        Get
            Return m_DrawPill
        End Get
        Set
            If m_DrawPill <> Value Then
                m_DrawPill = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(False)>
    <Description("Draw the border")>
    Public Property DrawBorder() As Boolean
        Get
            Return m_DrawBorder
        End Get
        Set
            If m_DrawBorder <> Value Then
                m_DrawBorder = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Behavior")>
    <DefaultValue(False)>
    <Description("Resize form")>
    Public Property Resizable() As Boolean
        Get
            Return m_Resizable
        End Get
        Set
            If m_Resizable <> Value Then
                m_Resizable = Value
                Invalidate()
            End If
        End Set
    End Property
    <CategoryAttribute("Behavior")>
    <DefaultValue(False)>
    <Description("Is in the middle of Resizing form")>
    Public ReadOnly Property IsResizing() As Boolean
        Get
            ' True only between a left press inside the grip region and its release, and only
            ' while Resizable is on.
            Return (Resizable And m_Down)
        End Get
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(True)>
    <Description("Enable gradient fill")>
    Public Property EnableGradient() As Boolean
        Get
            Return m_EnableGradient
        End Get
        Set
            If m_EnableGradient <> Value Then
                m_EnableGradient = Value
                Invalidate()
            End If
        End Set
    End Property
    <CategoryAttribute("Appearance")>
    <DefaultValue(True)>
    <Description("Draw the gradient fill")>
    Public Property DrawGlossGradient() As Boolean
        Get
            Return m_DrawGlossGradient
        End Get
        Set
            If m_DrawGlossGradient <> Value Then
                m_DrawGlossGradient = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(False)>
    <Description("Draw the gradient fill")>
    Public Property DrawDarkGradient() As Boolean
        Get
            Return m_darkGradient
        End Get
        Set
            If m_darkGradient <> Value Then
                m_darkGradient = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(False)>
    <Description("Draw the gradient fill upsidedown")>
    Public Property InvertDrawGradientFill() As Boolean
        Get
            Return m_invertGradient
        End Get
        Set
            If m_invertGradient <> Value Then
                m_invertGradient = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(30)>
    <Description("Fill the entire form with the pill")>
    Public Property FillArea() As Boolean
        Get
            Return m_FillArea
        End Get
        Set
            If m_FillArea <> Value Then
                m_FillArea = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(8)>
    <Description("Defines the radius of the controls RoundedCorners.")>
    Public Property CornerRadius() As Int32
        Get
            Return m_CornerRadius
        End Get
        Set
            If m_CornerRadius <> Value Then
                m_CornerRadius = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <Description("Gets/sets the display text.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property PillText() As String
        Get
            Return m_DisplayText
        End Get
        Set
            ' VB string comparison treats Nothing as equal to an empty string, so changing Nothing
            ' to "" does not repaint.
            If m_DisplayText <> Value Then
                m_DisplayText = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <Description("Gets/sets the title text.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property FormTitle() As String
        Get
            Return m_Title
        End Get
        Set
            If m_Title <> Value Then
                m_Title = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(GetType(PillBoxFormCorners), "None")>
    <Description("Gets/sets the corners of the control to round.")>
    <Editor(GetType(RoundCornersEditor), GetType(UITypeEditor))>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property RoundCorners() As PillBoxFormCorners
        Get
            Return m_RoundCorners
        End Get
        Set
            If m_RoundCorners <> Value Then
                m_RoundCorners = Value
                Invalidate()
            End If
        End Set
    End Property

    <CategoryAttribute("Appearance")>
    <DefaultValue(GetType(ContentAlignment), "MiddleRight")>
    <Description("The alignment of the text that will be displayed in the face of the control.")>
    Public Property TextAlign() As ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set
            ' Undefined values, such as combining TopLeft with TopCenter to get 3, throw before
            ' any comparison, so m_TextAlign only ever holds one of the nine named alignments that
            ' DrawText's Select Case handles.
            If Not [Enum].IsDefined(GetType(ContentAlignment), Value) Then
                Throw New InvalidEnumArgumentException("value", CInt(Value), GetType(ContentAlignment))
            End If

            If m_TextAlign <> Value Then
                m_TextAlign = Value
                Invalidate()
            End If
        End Set
    End Property
#End Region
    <Flags>
    Public Enum PillBoxFormCorners As Integer
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = TopLeft Or TopRight Or BottomLeft Or BottomRight
    End Enum
#Region "Protected Methods"

    Public Sub New()
        InitializeComponent()
        ' UserPaint with AllPaintingInWmPaint makes both paint overrides run inside one
        ' double-buffered pass, and ResizeRedraw repaints on every size change so contentRect is
        ' recomputed.
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        ' UpdateStyles applies the style bits just set to the existing window handle.
        UpdateStyles()
    End Sub
    Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
        MyBase.OnPaintBackground(pevent)
        ' Zero-size rectangles stop painting early, because LinearGradientBrush throws on an empty
        ' rectangle.
        If ClientRectangle.Width = 0 Then Return
        If ClientRectangle.Height = 0 Then Return

        ' Both helpers scale each channel by a percentage. With BackColor R=200: darkColor gives
        ' 180, borderColor gives 150, glossLightColor gives 214 and glossDarkColor gives 228.
        Dim darkColor = DarkenColor(BackColor, 10)
        Dim borderColor = DarkenColor(BackColor, 25)
        Dim glossLightColor = LightenColor(BackColor, 25)
        Dim glossDarkColor = LightenColor(BackColor, 50)

        ' Corner AA
        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim baseColor As Color = glossLightColor
        Dim glossRect = ClientRectangle
        glossRect.X = glossRect.X - 1
        glossRect.Y = glossRect.Y - 1
        glossRect.Width = glossRect.Width + 2
        ' The upper gloss band, grown one pixel past each side. For a 300x200 client area with
        ' offset 0 it is (-1,-1,302,100); the Double result of the division is rounded by implicit
        ' conversion.
        glossRect.Height = ClientRectangle.Height / 2 + Me.PillGradientOffset

        Dim shadowRect = glossRect
        ' With the same numbers, this starts at -1+100-0-3 = 96.
        shadowRect.Y = shadowRect.Y + glossRect.Height - PillGradientOffset - 3
        shadowRect.Height = ClientRectangle.Height
        Dim glossPath = RoundRectangle(glossRect, 0, PillBoxFormCorners.All)
        RoundRectangle(shadowRect, 0, PillBoxFormCorners.All).Dispose()

        If Me.FillArea = True Then
            ' The pill stretches from the inset at the top to the same inset at the bottom: 200 -
            ' 2*15 = 170.
            Me.m_PillHeight = Me.ClientRectangle.Height - (2 * Me.PillInset)
        End If
        ' With the earlier numbers and the default inset of 15, this gives (14,14,272,8). It is
        ' kept in contentRect so OnPaint can place text and the grip inside it.
        Dim pillRect As Rectangle = New Rectangle(glossRect.X + PillInset, glossRect.Y + PillInset, glossRect.Width - PillInset * 2, m_PillHeight)
        contentRect = pillRect
        Dim pillPath As GraphicsPath = RoundRectangle(pillRect, CornerRadius, PillBoxFormCorners.All)

        Dim headerBrush As LinearGradientBrush = New LinearGradientBrush(ClientRectangle, BackColor, glossDarkColor, LinearGradientMode.Vertical)
        Dim reflectdBrush As LinearGradientBrush = New LinearGradientBrush(glossRect, glossDarkColor, glossLightColor, LinearGradientMode.Vertical)
        Dim shadowBrush As LinearGradientBrush = New LinearGradientBrush(shadowRect, BackColor, darkColor, LinearGradientMode.Vertical)

        Dim blend = New Blend()
        blend.Positions = New Single() {0.0F, 0.3F, 0.7F, 1.0F}
        ' The reflection brush stays at glossDarkColor for the first 30% of the band and ramps to
        ' glossLightColor by 70%.
        blend.Factors = New Single() {0.0F, 0.0F, 1.0F, 1.0F}

        reflectdBrush.Blend = blend

        If (m_EnableGradient = True) Then
            If (Me.DrawGlossGradient) Then
                blend = New Blend()
                blend.Positions = New Single() {0.0F, 0.1F, 0.2F, 0.5F, 0.8F, 1.0F}
                ' The header gradient rises to 90% of glossDarkColor by 10% of the height, holds
                ' until 20%, falls to 10% at the middle, holds to 80%, then reaches full
                ' glossDarkColor at the bottom.
                blend.Factors = New Single() {0.0F, 0.9F, 0.9F, 0.1F, 0.1F, 1.0F}
                headerBrush.Blend = blend

                pevent.Graphics.FillPath(headerBrush, RoundRectangle(ClientRectangle, 0, PillBoxFormCorners.All))
                pevent.Graphics.FillPath(reflectdBrush, glossPath)
            Else
                ' The gloss brush is replaced here, so the old one is disposed first and the
                ' single Dispose below releases whichever brush is current.
                headerBrush.Dispose()

                ' Dark gradient takes precedence over invert. Dark runs darkColor to baseColor
                ' (still glossLightColor at this point), invert runs darkColor to glossLightColor,
                ' and the default runs light to dark from the top.
                If (Me.DrawDarkGradient) Then
                    headerBrush = New LinearGradientBrush(ClientRectangle, darkColor, baseColor, LinearGradientMode.Vertical)
                ElseIf (Me.InvertDrawGradientFill = True) Then
                    headerBrush = New LinearGradientBrush(ClientRectangle, darkColor, glossLightColor, LinearGradientMode.Vertical)
                Else
                    headerBrush = New LinearGradientBrush(ClientRectangle, glossLightColor, darkColor, LinearGradientMode.Vertical)

                End If
                pevent.Graphics.FillPath(headerBrush, RoundRectangle(ClientRectangle, 0, PillBoxFormCorners.All))
            End If
        End If
        headerBrush.Dispose()
        reflectdBrush.Dispose()
        shadowBrush.Dispose()

        Dim borderBrush As LinearGradientBrush = New LinearGradientBrush(ClientRectangle, borderColor, darkColor, LinearGradientMode.Vertical)
        borderBrush.Blend = blend
        Dim borderPen As Pen = New Pen(borderBrush)
        borderBrush.Dispose()
        borderPen.Dispose()

        If (Me.DrawPill = True) Then

            ' The pill outline is stroked, not filled, with a vertical gradient from borderColor
            ' to glossDarkColor across the pill's own height, BorderWidth pixels wide.
            Dim fillBrush As LinearGradientBrush = New LinearGradientBrush(pillRect, borderColor, glossDarkColor, LinearGradientMode.Vertical)
            baseColor = Color.FromArgb(255, glossDarkColor.R, glossDarkColor.G, glossDarkColor.B)
            borderPen = New Pen(fillBrush)
            borderPen.Width = BorderWidth
            borderPen.Alignment = PenAlignment.Outset
            pevent.Graphics.DrawPath(borderPen, pillPath)
            fillBrush.Dispose()
            borderPen.Dispose()
        End If

        If (Me.DrawBorder = True) Then
            ' A 2-pixel white line traces the client edge, then a 1-pixel black line is drawn 2
            ' pixels inside it.
            borderPen = New Pen(Color.White)
            borderPen.Width = 2
            pevent.Graphics.DrawPath(borderPen, RoundRectangle(ClientRectangle, 0, PillBoxFormCorners.All))
            borderPen.Dispose()
            Dim innerRect As Rectangle = ClientRectangle
            innerRect.Inflate(-2, -2)
            borderPen = New Pen(Color.Black)
            borderPen.Width = 1
            pevent.Graphics.DrawPath(borderPen, RoundRectangle(innerRect, 0, PillBoxFormCorners.All))
            borderPen.Dispose()
        End If

        Dim titleColor As Color = Color.White
        Dim titleBrush As SolidBrush = New SolidBrush(titleColor)
        Dim drawFormat = New StringFormat(StringFormatFlags.NoClip Or StringFormatFlags.NoWrap)
        drawFormat.LineAlignment = StringAlignment.Center

        Dim titleRect As Rectangle = Me.ClientRectangle
        ' The title strip starts at (25,5) and is 15 pixels high; its width is the client width
        ' less 45, so 255 for a 300-wide form.
        titleRect.Width = Me.ClientRectangle.Width - 15 - 15 - 15
        titleRect.Height = 15
        titleRect.Y = Me.ClientRectangle.Y + 5
        titleRect.X = Me.ClientRectangle.X + 25
        Dim layoutRectangle As RectangleF = titleRect
        ' In right-to-left layout the title is drawn with TextRenderer at the strip's top-left
        ' point, which ignores drawFormat's alignment.
        If (Me.RightToLeft = Windows.Forms.RightToLeft.Yes) Then
            TextRenderer.DrawText(pevent.Graphics, Me.FormTitle, m_titleFont, New Point(layoutRectangle.X, layoutRectangle.Y), titleColor)
        Else
            pevent.Graphics.DrawString(Me.FormTitle, m_titleFont, titleBrush, layoutRectangle, drawFormat)
        End If
        titleBrush.Dispose()
        drawFormat.Dispose()
        glossPath.Dispose()
        pillPath.Dispose()
    End Sub
    ''' <summary>
    ''' Runs after OnPaintBackground in the same pass, so contentRect already holds the current pill
    ''' bounds when the grip and text are placed.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If Resizable Then
            DrawGripperImage(e.Graphics)
        End If

        ' The pill text is drawn before the title, and the base call comes last, so Paint event
        ' handlers draw over everything.
        DrawText(e.Graphics)

        Dim titleColor As Color = Color.White
        Dim titleBrush As SolidBrush = New SolidBrush(titleColor)
        Dim drawFormat = New StringFormat(StringFormatFlags.NoClip Or StringFormatFlags.NoWrap)
        drawFormat.Alignment = StringAlignment.Near
        drawFormat.LineAlignment = StringAlignment.Center

        Dim titleRect As Rectangle = Me.ClientRectangle
        titleRect.Width = Me.ClientRectangle.Width - 15 - 15 - 15
        titleRect.Height = 15
        titleRect.Y = 5
        titleRect.X = 25
        Dim layoutRectangle As RectangleF = titleRect
        If (Me.RightToLeft = Windows.Forms.RightToLeft.Yes) Then
            TextRenderer.DrawText(e.Graphics, Me.FormTitle, m_titleFont, New Point(layoutRectangle.X, layoutRectangle.Y), titleColor)
        Else
            e.Graphics.DrawString(Me.FormTitle, m_titleFont, titleBrush, layoutRectangle, drawFormat)
        End If
        titleBrush.Dispose()
        drawFormat.Dispose()
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        ' A repaint is queued because the disabled branch of DrawText draws Text.
        Invalidate()
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Draws PillText inside the pill. The colour comes from TTStyle.TextColor for the current
    ''' BackColor, and the font uses the form font's family at size 16.
    ''' </summary>
    Private Sub DrawText(g As Graphics)

        ' Get Back color and create solid brush for text.
        Dim textColor As Color = TTStyle.TextColor(BackColor)
        Dim textBrush As SolidBrush = New SolidBrush(textColor)

        Dim layoutRectangle As RectangleF = contentRect

        If Not Me.Enabled Then
            textBrush.Color = SystemColors.GrayText
        End If

        Dim drawFormat = New StringFormat(StringFormatFlags.NoClip Or StringFormatFlags.NoWrap)

        If Me.ShowKeyboardCues Then
            drawFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show
        Else
            drawFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Hide
        End If

        'Set the position where we will draw the text.
        Select Case Me.TextAlign
            Case ContentAlignment.TopLeft
                drawFormat.Alignment = StringAlignment.Near
                drawFormat.LineAlignment = StringAlignment.Near
            Case ContentAlignment.TopCenter
                drawFormat.Alignment = StringAlignment.Center
                drawFormat.LineAlignment = StringAlignment.Near
            Case ContentAlignment.TopRight
                drawFormat.Alignment = StringAlignment.Far
                drawFormat.LineAlignment = StringAlignment.Near
            Case ContentAlignment.MiddleLeft
                drawFormat.Alignment = StringAlignment.Near
                drawFormat.LineAlignment = StringAlignment.Center
            Case ContentAlignment.MiddleCenter
                drawFormat.Alignment = StringAlignment.Center
                drawFormat.LineAlignment = StringAlignment.Center
            Case ContentAlignment.MiddleRight
                drawFormat.Alignment = StringAlignment.Far
                drawFormat.LineAlignment = StringAlignment.Center
            Case ContentAlignment.BottomLeft
                drawFormat.Alignment = StringAlignment.Near
                drawFormat.LineAlignment = StringAlignment.Far
            Case ContentAlignment.BottomCenter
                drawFormat.Alignment = StringAlignment.Center
                drawFormat.LineAlignment = StringAlignment.Far
            Case ContentAlignment.BottomRight
                drawFormat.Alignment = StringAlignment.Far
                drawFormat.LineAlignment = StringAlignment.Far
        End Select

        ' Shink rectangle for text.
        Dim shrinkRect = contentRect
        ' The text gets 10 pixels of padding on each side; a pill from x 14 to 286 gives text
        ' bounds 24 to 276.
        shrinkRect.Width -= 20
        shrinkRect.X += 10

        ' Holds the text font.
        Dim f As Font = Me.Font
        f = New Font(f.FontFamily, 16)
        If Me.Enabled Then
            If (Me.RightToLeft = Windows.Forms.RightToLeft.Yes) Then
                ' In right-to-left layout the text is drawn at the padded rectangle's top-left
                ' point, so TextAlign does not apply there.
                TextRenderer.DrawText(g, m_DisplayText, f, New Point(shrinkRect.X, shrinkRect.Y), textColor)
            Else
                g.DrawString(m_DisplayText, f, textBrush, shrinkRect, drawFormat)
            End If

        Else
            ' When disabled, the Text property is drawn, not PillText, in the form's own font,
            ' over the unpadded contentRect, using the alignment chosen above.
            ControlPaint.DrawStringDisabled(g, Me.Text, Me.Font, Me.BackColor, layoutRectangle, drawFormat)
        End If
        textBrush.Dispose()
        f.Dispose()
    End Sub
    Private Sub DrawGripperImage(g As Graphics)
        Dim bmp As Image = Me.m_ResizeImage
        If bmp IsNot Nothing Then
            ' Position to draw grip bitmap.
            Dim pt As Point = New Point()

            ' The image's right edge sits 2 pixels inside the pill's right edge, and its bottom
            ' sits on the pill's bottom.
            pt.X = contentRect.Right - bmp.Width - 2
            pt.Y = contentRect.Bottom - bmp.Height

            ' Draw grip bitmap.
            g.DrawImage(m_ResizeImage, New Rectangle(pt.X, pt.Y, bmp.Width, m_ResizeImage.Height))
        End If
    End Sub
    ''' <summary>
    ''' Draws a focus rectangle one pixel outside the pill, only when the form is focused, focus
    ''' cues are shown and TabStop is set.
    ''' </summary>
    Private Sub DrawFocus(g As Graphics)
        ' Create focus rectangle.
        Dim rect = contentRect
        rect.Inflate(1, 1)

        ' Draw focus rectangle.
        If Me.Focused AndAlso Me.ShowFocusCues AndAlso Me.TabStop Then
            ControlPaint.DrawFocusRectangle(g, rect, Me.ForeColor, Me.BackColor)
        End If
    End Sub

    Private ReadOnly Property FormShape() As GraphicsPath
        Get
            ' The client area as a path with all four corners rounded at radius 8.
            Return RoundRectangle(ClientRectangle, 8, PillBoxFormCorners.All)
        End Get
    End Property

    ''' <summary>
    ''' Builds a closed path clockwise from the top-left. Each flagged corner gets a quarter arc,
    ''' and each unflagged corner gets a zero-length line so the outline meets there at a sharp
    ''' angle.
    ''' </summary>
    Private Function RoundRectangle(r As Rectangle, radius As Int32, corners As PillBoxFormCorners) As GraphicsPath
        ' Width and height shrink by one so the right and bottom edges land on the last pixel
        ' inside the rectangle rather than just past it.
        r.Width -= 1
        r.Height -= 1

        ' The radius is clamped to the shrunk width and height so arcs cannot go outside the
        ' rectangle. A radius of zero or less falls through to a plain rectangle, which is the
        ' case for every call with radius 0.
        If radius > r.Width Then
            radius = r.Width
        End If

        If radius > r.Height Then
            radius = r.Height
        End If

        Dim gp = New GraphicsPath()

        If radius <= 0 Then
            gp.AddRectangle(r)
        Else

            If (corners And PillBoxFormCorners.TopLeft) = PillBoxFormCorners.TopLeft Then
                ' The arc's bounding box is radius by radius, so the radius value acts as the
                ' corner's diameter; radius 8 gives a curve about 4 pixels deep.
                gp.AddArc(r.Left, r.Top, radius, radius, 180, 90)
            Else
                gp.AddLine(r.Left, r.Top, r.Left, r.Top)
            End If

            If (corners And PillBoxFormCorners.TopRight) = PillBoxFormCorners.TopRight Then
                gp.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
            Else
                gp.AddLine(r.Right, r.Top, r.Right, r.Top)
            End If
            If (corners And PillBoxFormCorners.BottomRight) = PillBoxFormCorners.BottomRight Then
                gp.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
            Else
                gp.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
            End If
            If (corners And PillBoxFormCorners.BottomLeft) = PillBoxFormCorners.BottomLeft Then
                gp.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
            Else
                gp.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
            End If
            gp.CloseFigure()
        End If

        Return gp
    End Function

    Private Function DarkenColor(colorIn As Color, percent As Int32) As Color
        ' Percent must lie between 0 and 100. Subtracting at most the channel's own value keeps
        ' each result between 0 and the input, and alpha is kept unchanged.
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        ' Each channel loses percent of itself. With R=200 and 25%, CInt(50.0) = 50, so R becomes
        ' 150.
        Dim a As Byte = colorIn.A, r As Int32 = colorIn.R - CInt(colorIn.R / 100.0 * percent), g As Int32 = colorIn.G - CInt(colorIn.G / 100.0 * percent), b As Int32 = colorIn.B - CInt(colorIn.B / 100.0 * percent)

        Return Color.FromArgb(a, r, g, b)
    End Function

    Private Function LightenColor(colorIn As Color, percent As Int32) As Color
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        ' Each channel moves percent of the way toward 255. With R=200 and 25%, (55/100)*25 =
        ' 13.75 rounds to 14, so R becomes 214 and never passes 255.
        Dim a As Byte = colorIn.A, r As Int32 = colorIn.R + CInt((255 - colorIn.R) / 100.0 * percent), g As Int32 = colorIn.G + CInt((255 - colorIn.G) / 100.0 * percent), b As Int32 = colorIn.B + CInt((255 - colorIn.B) / 100.0 * percent)

        Return Color.FromArgb(a, r, g, b)
    End Function

    Private Function IsInResizeRegion(x As Integer, y As Integer) As Boolean
        ' The Using block disposes the new Region that ResizeRegion builds on every call.
        Using rgn As Region = ResizeRegion
            Return rgn.IsVisible(x, y)
        End Using
    End Function
    Private Sub PillBoxForm_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        ' The resize starts only for a left-button press inside the grip square while Resizable is
        ' set; any other press leaves m_Down unchanged.
        If ((Not Me.Resizable) OrElse (e.Button <> Windows.Forms.MouseButtons.Left) OrElse (Not IsInResizeRegion(e.X, e.Y))) Then
            Return
        End If
        m_Down = True
    End Sub
    Private Sub PillBoxForm_MouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter
        Dim pos As Point = Me.PointToClient(MousePosition)


        ' The cursor is chosen once, when the pointer enters: a diagonal sizing cursor over the
        ' grip (NWSE for left-to-right, NESW for right-to-left), otherwise the arrow.
        If ((Not Resizable) OrElse (Not IsInResizeRegion(pos.X, pos.Y))) Then
            Me.Cursor = Cursors.Arrow
        Else
            If RightToLeft = Windows.Forms.RightToLeft.No Then
                Me.Cursor = Cursors.SizeNWSE

            Else
                Me.Cursor = Cursors.SizeNESW
            End If
        End If

    End Sub
    Private Sub PillBoxForm_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave
        ' Restores the arrow on leave so a sizing cursor set on entry does not persist.
        If (Me.Cursor IsNot System.Windows.Forms.Cursors.Arrow) Then
            Me.Cursor = Cursors.Arrow
        End If
    End Sub
    Private Sub PillBoxForm_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        ' The double negation means this block runs only while m_Down is set and Resizable is on.
        If Not ((m_Down = False Or (Not Resizable))) Then

            ' The new width is the screen distance from the form's left edge to the pointer;
            ' Location 100 and pointer 460 give 360. Right-to-left measures the same
            ' way.
            Dim delta As Integer = MousePosition.X - Me.Location.X
            If RightToLeft <> Windows.Forms.RightToLeft.No Then
                delta = MousePosition.X - Me.Location.X
            End If
            ' Only Width changes; Height stays the same during this drag.
            Me.Width = delta
        End If
    End Sub
    Private Sub PillBoxForm_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        If m_Down = True Then
            ' ResizeEnd is raised before m_Down is cleared, so IsResizing still reads True inside
            ' ResizeEnd handlers.
            Me.OnResizeEnd(New EventArgs())
            m_Down = False
        End If
    End Sub
#End Region
End Class
