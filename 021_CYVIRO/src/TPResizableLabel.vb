Imports System
Imports System.Drawing.Drawing2D

''' <summary>
''' A control that retains its aspect ratio when its resized, this will also resize the font
''' when the control is resized.
''' </summary>
Partial Public Class TPResizableLabel
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The aspect ration of the control, greater than 1 is
    ''' width to height.  Less than 1 is Height to width, exactly
    ''' 1 is the perfect square.
    ''' </summary>
    Dim aspect_ratio As Double = 0.3

    Dim sText As String
    Dim oColor As Color
    Dim fontBrush As Brush
    Dim sTemplate As String
    Dim eAlignment As LabelTextAlignment
    ''' <summary>
    ''' Last font size in pixels computed by the Resize handler, clamped to 12..96.
    ''' </summary>
    Dim iSize As Integer = 30

    ''' <summary>
    ''' Default font
    ''' </summary>
    Dim oFont As New Font("Segoe UI", iSize, FontStyle.Regular, GraphicsUnit.Pixel)

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Default Double buffering ON
        DoubleBuffered = True

        ' Default label text
        sText = "TPResizeableLabel"

        ' Color
        oColor = Color.Black

        'Alignment
        eAlignment = LabelTextAlignment.MiddleCenter

    End Sub

    ''' <summary>
    ''' The text
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("The text of the label.")> _
   Public Property LabelText() As String
        Get
            Return Me.sText
        End Get

        Set(ByVal value As String)
            ' VB string comparison treats Nothing as "", so setting "" on a label with no text
            ' does not repaint.
            If value <> Me.sText Then
                Me.sText = value
                If Trim(value) <> String.Empty Then Me.Visible = True
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The text
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("String representing max width.")> _
   Public Property LabelTemplate() As String
        Get
            Return Me.sTemplate
        End Get

        Set(ByVal value As String)
            If value <> Me.sTemplate Then
                Me.sTemplate = value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The font
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("Font style of the label.")> _
   Public Property LabelFont() As Font
        Get
            Return Me.oFont
        End Get

        Set(ByVal value As Font)
            ' Compared by reference, so a different Font object with identical settings still
            ' repaints.
            If Not value Is Me.oFont Then
                Me.oFont = value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The color of the font
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), _
  System.ComponentModel.Description("The color of the text.")> _
    Public Property LabelColor() As Color
        Get
            Return Me.oColor
        End Get

        Set(ByVal value As Color)
            If Not value = Me.oColor Then
                Me.oColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The alignment of the text.
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), _
  System.ComponentModel.Description("The alignment of the text.")> _
    Public Property LabelAlignment() As LabelTextAlignment
        Get
            Return Me.eAlignment
        End Get

        Set(ByVal value As LabelTextAlignment)
            If Not Me.eAlignment = value Then
                Me.eAlignment = value
                Me.Invalidate()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Paints the label
    ''' </summary>
    Private Sub TPResizableLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' First calculate the reactangle in which to plot the label
        Dim sf As New StringFormat
        Dim PlotSize As SizeF
        ' If we haven't set up any text then hide the control and bug out
        If (Me.sText Is Nothing) OrElse (Trim(Me.sText) = String.Empty) Then
            ' Visibility follows the text: blank or whitespace-only text hides the control on the
            ' next paint.
            Me.Visible = False
        Else
            Me.Visible = True
        End If

        'Set Up Alignment
        sf.Alignment = StringAlignment.Center
        If eAlignment = LabelTextAlignment.MiddleLeft Then
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
        Else
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
        End If

        'Set Up String to Measure
        Dim sMeasureText As String
        ' When a template is set, the font is sized to fit the template, while sText is what gets
        ' drawn.
        If (Me.sTemplate Is Nothing) OrElse (Me.sTemplate = String.Empty) Then
            sMeasureText = Me.sText
        Else
            sMeasureText = sTemplate
        End If

        If Me.fontBrush IsNot Nothing Then Me.fontBrush.Dispose()
        Me.fontBrush = New SolidBrush(Me.oColor)

        If eAlignment = LabelTextAlignment.MiddleLeft Then
            PlotSize = e.Graphics.MeasureString(sMeasureText, Me.oFont, New PointF(0, 1000), sf)
        Else
            PlotSize = e.Graphics.MeasureString(sMeasureText, Me.oFont, New PointF(1000, 1000), sf)
        End If

        'if the label is less than 80% of the available width or Height then grow the font
        While PlotSize.Width > 0 AndAlso (PlotSize.Width / Me.Width < 0.8 Or PlotSize.Height / Me.Height < 0.8)
            ' The new font is in points while Resize creates one in pixels. A 24 px font therefore
            ' becomes 25 pt here, about 33 px at 96 DPI.
            Me.oFont = New Font(Me.oFont.FontFamily, Me.oFont.Size + 1, Me.oFont.Style, GraphicsUnit.Point)
            PlotSize = e.Graphics.MeasureString(sMeasureText, Me.oFont, New SizeF(1000, 1000))
        End While
        'if the label is greater than 100% of the available width then shrink the font
        While Me.oFont.Size > 1 AndAlso (PlotSize.Width / Me.Width > 1.0! Or PlotSize.Height / Me.Height > 1.0!)
            Me.oFont = New Font(Me.oFont.FontFamily, Me.oFont.Size - 1, Me.oFont.Style, GraphicsUnit.Point)
            PlotSize = e.Graphics.MeasureString(sMeasureText, Me.oFont, New SizeF(1000, 1000))
        End While

        'plot the label
        If eAlignment = LabelTextAlignment.MiddleLeft Then
            ' Anchored 5 px from the left for MiddleLeft, otherwise at the horizontal center minus
            ' 5. Vertically it sits at half the height, and LineAlignment Center centers the text
            ' on that point.
            e.Graphics.DrawString(Me.sText, Me.oFont, fontBrush, CType(5, Single), CType(CInt(Me.Height / 2), Single), sf)
        Else
            e.Graphics.DrawString(Me.sText, Me.oFont, fontBrush, CType(CInt(Me.Width / 2 - 5), Single), CType(CInt(Me.Height / 2), Single), sf)
        End If
        sf.Dispose()
    End Sub


    Private Sub TPResizableLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        SuspendLayout()
        ' The font size works out to Width * 0.0864 px, clamped to 12..96. A width of 200 gives
        ' 17.28 px. Widths below about 139 hit the 12 px floor, and widths above about 1111 hit
        ' the 96 px ceiling.
        Dim missingRatio As Double = Width * 0.3 / 100
        Dim fontSize = 24 * missingRatio * 1.2
        If fontSize < 12 Then
            fontSize = 12
        ElseIf fontSize > 96 Then
            fontSize = 96
        End If
        Dim newFont As New Font(oFont.FontFamily, CSng(fontSize), oFont.Style, GraphicsUnit.Pixel)
        iSize = CInt(fontSize)
        oFont = newFont
        ResumeLayout()

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The WM_SIZING message ID
        Const WM_SIZING As Long = &H214
        Static HasBeenSet As Boolean = True

        ' WM_SIZING carries the proposed window rectangle at LParam. It is rewritten in place so
        ' height stays aspect_ratio times width, and the base WndProc is not called.
        If (m.Msg = WM_SIZING) And m.HWnd.Equals(Me.Handle) Then
            'we are being resized!
            Dim rc As Rect = System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, GetType(Rect))
            Dim w As Double = rc.right - rc.left
            Dim h As Double = rc.bottom - rc.top

            ' Too tall for the ratio widens the rectangle; otherwise the height follows the width.
            ' With a ratio of 0.3, 300x120 becomes 400x120 and 300x60 becomes 300x90.
            If h / w > aspect_ratio Then
                w = h / aspect_ratio
            Else
                h = w * aspect_ratio
            End If

            ' parameter is the resize edge (corner, etc).
            If m.WParam.ToInt32 = 3 Or m.WParam.ToInt32 = 4 Or m.WParam.ToInt32 = 5 Then
                rc.top = rc.bottom - CInt(h)
            Else
                rc.bottom = rc.top + CInt(h)
            End If

            ' WMSZ_LEFT (1), TOPLEFT (4) and BOTTOMLEFT (7) mean the left edge is being dragged,
            ' so the left moves and the right stays fixed.
            If m.WParam.ToInt32 = 1 Or m.WParam.ToInt32 = 4 Or m.WParam.ToInt32 = 7 Then
                rc.left = rc.right - CInt(w)
            Else
                rc.right = rc.left + CInt(w)
            End If

            ' Writing back to LParam makes Windows use the adjusted rectangle.
            System.Runtime.InteropServices.Marshal.StructureToPtr(rc, m.LParam, True)
        Else
            MyBase.WndProc(m)
        End If

    End Sub

    ''' <summary>
    ''' Must match the Win32 RECT layout (four 32-bit integers in the order left, top, right,
    ''' bottom) because it is marshalled to and from LParam.
    ''' </summary>
    Public Structure Rect
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

End Class
