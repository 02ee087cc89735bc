' Draws a title with a horizontal rule after it that runs from just past the measured title text
' to the control's right edge at half the control's height. The rule is drawn in ForeColor, either
' solid or fading to transparent, and both setters repaint at once. TPStyle.StyleControl sets this
' control's bold font and a ForeColor derived from the form background.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Friend Class TPTitleSeparator

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private _LineThickness As Double = 1.0R
    ''' <summary>
    ''' Defines the thickness of the line that follows the title
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Appearance"), DefaultValue(1), Description("Defines the thickness of the line that follows the title. Valid values between 0 and 20.")> _
    Public Property LineThickness() As Double
        Get
            Return _LineThickness
        End Get
        Set(ByVal value As Double)
            ' Out-of-range values are dropped silently, so the accepted range is above 0 up to 20
            ' and the old thickness stays.
            If value <= 0 OrElse value > 20 Then
                Exit Property
            End If

            _LineThickness = value
            Refresh()
        End Set
    End Property

    Private _Gradient As Boolean = False
    <Category("Appearance"), DefaultValue(False), Description("Defines whether the control is drawn with a solid line or a gradient.")> _
    Public Property Gradient() As Boolean
        Get
            Return _Gradient
        End Get
        Set(ByVal value As Boolean)
            _Gradient = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' BackColor and TextAlign are forced on every paint, so values set elsewhere do not last past
    ''' the next repaint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.BackColor = Color.Transparent
        TextAlign = ContentAlignment.MiddleLeft

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim clrDark As Color = TPStyle.DarkenColor(TPStyle.GetInstance.FormBackColor, 10)
        Dim clrDarker As Color = TPStyle.DarkenColor(TPStyle.GetInstance.FormBackColor, 25)
        Dim clrLight As Color = TPStyle.LightenColor(TPStyle.GetInstance.FormBackColor, 25)
        Dim clrLighter As Color = TPStyle.LightenColor(TPStyle.GetInstance.FormBackColor, 60)

        ' The base background is painted first so the rule drawn below lands on top of it.
        MyBase.OnPaintBackground(e)

        Dim sizTextSize As SizeF = e.Graphics.MeasureString(Text, Font)

        Dim iMargin As Object = 3
        Dim iRightMargin As Object = 0
        ' The rule always ends at Width: with Width 200 and text 50 wide, it runs from X 53 to 53
        ' + 147 = 200.
        iRightMargin = Width - sizTextSize.Width - iMargin

        ' Get points
        Dim ptLineStart As New PointF(sizTextSize.Width + iMargin, Height / 2)
        Dim ptLineEnd As New PointF(ptLineStart.X + iRightMargin, ptLineStart.Y)

        If Not _Gradient Then
            Dim line As New Pen(ForeColor)
            line.Width = _LineThickness
            e.Graphics.DrawLine(line, ptLineStart, ptLineEnd)
            line.Dispose()

        Else
            ' The gradient runs from ForeColor at the text end to fully transparent at the right
            ' edge.
            Dim gradientBrush As New LinearGradientBrush(ptLineStart, ptLineEnd, ForeColor, Color.Transparent)
            Dim line As New Pen(gradientBrush)
            line.Width = _LineThickness
            e.Graphics.DrawLine(line, ptLineStart, ptLineEnd)
            line.Dispose()
            gradientBrush.Dispose()
        End If
    End Sub

End Class
