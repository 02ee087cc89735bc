' Draws a label whose text is followed by a horizontal line at half the control's height, running
' to its right edge. The line is either solid in ForeColor or fading from ForeColor to
' transparent. Painting happens in OnPaintBackground, so the LineThickness and Gradient setters
' call Refresh to redraw with the new value.
Partial Public Class TTTitleSeparator
    Inherits TTLabel


    Private _LineThickness As Double = 1
    Private _Gradient As Boolean = False

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Defines the thickness of the line that follows the title. Valid values between 0 and 20."), _
     System.ComponentModel.DefaultValue(1.0R)> _
    Public Property LineThickness() As Double
        Get
            Return _LineThickness
        End Get
        Set(ByVal value As Double)
            ' Only values above 0 and up to 20 are kept; others are ignored, and no repaint
            ' happens.
            If value > 0 AndAlso value <= 20 Then
                _LineThickness = value
                Refresh()
            End If
        End Set
    End Property


    ' default gradient to false
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Defines whether the control is drawn with a solid line or a gradient."), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property Gradient() As Boolean
        Get
            Return _Gradient
        End Get
        Set(ByVal value As Boolean)
            _Gradient = value
            Refresh()
        End Set
    End Property


    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim _lineColor As Color
        Dim _lineColorHilite As Color

        ' A transparent background and left-middle alignment are forced on every paint, overriding
        ' whatever was set before.
        BackColor = Color.Transparent
        Me.TextAlign = ContentAlignment.MiddleLeft

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        _lineColor = TTStyle.DarkenColor(TTStyle.GetInstance.FormBackColor, 10)
        _lineColorHilite = TTStyle.DarkenColor(TTStyle.GetInstance.FormBackColor, 25)

        _lineColor = TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 25)
        _lineColorHilite = TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 60)

        MyBase.OnPaintBackground(e)

        Dim rightTextPadding As Integer = 3
        Dim lineMargin As Integer = 0

        ' how wide is the text?
        Dim stringSize As SizeF = e.Graphics.MeasureString(Text, Me.Font)
        ' The line spans from 3 pixels after the text to the right edge. With Width 200 and text
        ' 50 wide, pt1.X is 53 and pt2.X is 53 + 147 = 200.
        lineMargin = Me.Width - stringSize.Width - rightTextPadding

        Dim pt2 As PointF
        ' Create two points that represent the 
        ' starting and ending locations of the line.
        Dim pt1 As New PointF((stringSize.Width + rightTextPadding), Me.Height / 2)
        pt2 = New PointF(pt1.X + lineMargin, pt1.Y)


        If _Gradient = False Then
            Dim myPen As New Pen(ForeColor)
            myPen.Width = CSng(_LineThickness)
            e.Graphics.DrawLine(myPen, pt1, pt2)
            myPen.Dispose()
        Else
            ' A gradient brush cannot be built from two identical points, so the gradient line is
            ' skipped when they coincide.
            If pt1 <> pt2 Then
                Dim fadeBrush As New Drawing2D.LinearGradientBrush(pt1, pt2, ForeColor, Color.Transparent)

                Dim myPen As New Pen(fadeBrush)
                myPen.Width = CSng(_LineThickness)

                ' Draw a line to the screen.
                e.Graphics.DrawLine(myPen, pt1, pt2)
                myPen.Dispose()
                fadeBrush.Dispose()
            End If
        End If
    End Sub

End Class
