''' <summary>
''' Holds one shared set of UI colors, font family and flat-versus-rounded flags, and applies them
''' to WinForms controls. GetInstance hands out a lazily created object whose properties other code
''' reads. StyleControl and UpdateFont push those values onto a given control, while the shared
''' helpers derive shades, pick a readable text color and recolor images. Setting FormBackColor
''' raises BackColorChanged and setting FlatStyle raises StyleChanged, so listeners can restyle.
''' TTTaskPanePanel sizes itself to its visible children and re-measures whenever one of them
''' resizes, shows or hides.
''' </summary>
Public Class TTStyle
    ''' <summary>
    ''' Filled on the first GetInstance call; the public constructor still allows separate instances
    ''' that do not share this state.
    ''' </summary>
    Private Shared m_Instance As TTStyle

#Region " Style Settings "

    ' Form Styling
    Private m_UseDefaults As Boolean = True ' Default to "on"
    Private m_BackColor As Color = Color.LightGray
    Private m_ButtonBackColor As Color = Color.FromArgb(250, 250, 250)  ' Default color to match buttons/groupbox from off the form
    Private m_FontFamily As String = "Segoe UI"


    ' FlatStyle Settings

    ' ShowBar Settings
    Private Const SB_ROUND As Integer = 50
    Private Const SB_SQUARE As Integer = 8
    ''' <summary>
    ''' Only the flag is initialized here; the radius and gradient fields below keep their non-flat
    ''' values until FlatStyle is assigned through its setter.
    ''' </summary>
    Private m_FlatStyle As Boolean = True
    Private m_ShowbarCornerRadius As Integer = SB_ROUND
    Private m_ShowbarDrawGradient As Boolean = True
    Private m_LoginDarkGradient As Boolean = False
    Private m_ControlBackground As Color
    Private m_ControlForeground As Color


#End Region

    ' Event that allows other objects to know when the BackColor has changed.
    Public Event BackColorChanged(ByVal newColor As Color)

    ' event to notify other objects when style changes
    Public Event StyleChanged()


    Public Shared DEFAULT_BG_COLOR = Color.FromArgb(50, 50, 50)
    Public Shared IsNewUI As Boolean = False

    ''' <summary>
    ''' Creates the shared instance on the first call and returns that same object on every later
    ''' call.
    ''' </summary>
    Public Shared Function GetInstance() As TTStyle

        If m_Instance Is Nothing Then
            m_Instance = New TTStyle
        End If

        Return m_Instance
    End Function

    ''' <summary>
    ''' Overrides the field defaults. FormBackColor goes through its setter, so the value must be
    ''' opaque, and the setter raises BackColorChanged. The control background is then derived from
    ''' it: each channel of 20, lightened 25%, becomes 20 + CInt(58.75) = 79, giving (79, 79, 79).
    ''' </summary>
    Public Sub New()
        DrawGradiant = False
        RoundedButtons = True
        FormBackColor = Color.FromArgb(255, 20, 20, 20)
        m_ControlBackground = LightenColor(FormBackColor, 25)
        m_ControlForeground = Color.White
    End Sub


    Public ReadOnly Property SystemBackgroundColor() As Color
        Get
            ' Uses SB_ROUND (50) as the percentage, so each ActiveCaption channel is halved; for
            ' example, a channel of 200 becomes 100.
            Return DarkenColor(SystemColors.ActiveCaption, SB_ROUND)
        End Get
    End Property

    Public Property UseDefaults() As Boolean
        Get
            Return m_UseDefaults
        End Get
        Set(ByVal Value As Boolean)
            m_UseDefaults = Value
            ' Turning defaults on immediately replaces the form and control colors with
            ' system-derived ones. Turning them off restores nothing, so the current colors stay.
            If m_UseDefaults = True Then
                FormBackColor = SystemBackgroundColor
                ControlBackColor = SystemColors.Control
                ControlForeColor = SystemColors.ControlText
            End If
        End Set
    End Property

    Public Property DefaultFontFamily() As String
        Get
            Return m_FontFamily
        End Get
        Set(ByVal value As String)
            m_FontFamily = value
        End Set
    End Property

    Private _DrawGradiant As Boolean
    Public Property DrawGradiant() As Boolean
        Get
            Return _DrawGradiant
        End Get
        Set(ByVal value As Boolean)
            _DrawGradiant = value
        End Set
    End Property

    Public Property FormBackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As Color)
            ' Only fully opaque colors are accepted; any other value is dropped silently and no
            ' event is raised. The event fires on every accepted assignment, even when the color
            ' is unchanged.
            If Value.A >= 255 Then
                m_BackColor = Value
                RaiseEvent BackColorChanged(Value)
            End If
        End Set
    End Property


    Public Property ControlBackColor() As Color
        Get
            Return m_ControlBackground
        End Get
        Set(ByVal Value As Color)
            ' Same opacity rule as FormBackColor, but no event is raised.
            If Value.A >= 255 Then
                m_ControlBackground = Value
            End If
        End Set
    End Property

    Public Property ControlForeColor() As Color
        Get
            Return m_ControlForeground
        End Get
        Set(ByVal Value As Color)
            If Value.A >= 255 Then
                m_ControlForeground = Value
            End If
        End Set
    End Property

    Public Property ButtonBackColor() As Color
        Get
            Return m_ButtonBackColor
        End Get
        Set(ByVal Value As Color)
            If Value.A >= 255 Then
                m_ButtonBackColor = Value
            End If

        End Set
    End Property


    ' Accepts a ARGB value of a color and determines whether the background color is better served by a White or Black
    ' foreground color. ARGB >= -8000000 is the threshold where Semi-Transparent Black is better than White.
    '
    ' Return a transparent black for the fronground if the background is "light" and otherwise just return white.
    Public Shared Function TextColor(ByVal NewColor As Color) As Color

        ' Opaque white has ToArgb -1, which is above the threshold, so it gets black at alpha 240.
        ' Opaque black (-16777216) is below the threshold and gets White. An ARGB value of exactly
        ' 0 is excluded explicitly, so it also gets White.
        If NewColor.ToArgb >= -8000000 AndAlso NewColor.ToArgb <> 0 Then
            Return Color.FromArgb(240, 0, 0, 0)
        Else
            Return Color.White
        End If

    End Function

    ''' <summary>
    ''' Returns Nothing unchanged. Otherwise it paints every pixel of a copy white while keeping
    ''' each pixel's alpha, giving a white silhouette of the image. The copy can be disposed on
    ''' leaving the Using block because BitmapToHue2 returns a further new Bitmap.
    ''' </summary>
    Public Shared Function LightenImage(ByVal oldImage As Image) As Image
        If oldImage Is Nothing Then
            Return oldImage
        End If

        Using copy As New Bitmap(oldImage)
            Return BitmapToHue2(copy, Color.White)
        End Using
    End Function

    ''' <summary>
    ''' Same as LightenImage, but produces a black silhouette.
    ''' </summary>
    Public Shared Function DarkenImage(ByVal oldImage As Image) As Image
        If oldImage Is Nothing Then
            Return oldImage
        End If
        Using copy As New Bitmap(oldImage)
            Return BitmapToHue2(copy, Color.Black)
        End Using
    End Function

    ' Accepts a ARGB value of a color and determines whether the background color is better served by a White or Black
    ' foreground color. ARGB >= -8000000 is the threshold where Semi-Transparent Black is better than White
    Public Shared Function IsDarkBackground(ByVal NewColor As Color) As Boolean

        ' Mirrors the test in TextColor: it returns True exactly when TextColor would return
        ' White, so the two must change together.
        If NewColor.ToArgb >= -8000000 AndAlso NewColor.ToArgb <> 0 Then
            Return False
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' Casts the argument to Control, so any other object throws InvalidCastException. Without
    ''' bgColor, the control takes ControlBackColor and ControlForeColor. With bgColor, which must
    ''' be a Color, both colors come from TextColor. Later type checks then override parts of this
    ''' per control type.
    ''' </summary>
    Public Sub StyleControl(ByRef targetControl As Object, Optional ByVal bgColor As Object = Nothing)
        Dim control As Control
        Dim button As TTButton
        Dim label As Label

        control = CType(targetControl, Control)

        Dim noBgColor As Boolean = bgColor Is Nothing
        If bgColor Is Nothing Then
            bgColor = FormBackColor

            ' let's set up sensible defaults to start with.. these can be overruled further down.
            control.BackColor = ControlBackColor
            control.ForeColor = ControlForeColor

        Else
            ' Have classes that are based on TTControlEx2 that dont call it background color by default, we need
            ' to provide an override to indicate they need a certain color
            control.ForeColor = TextColor(CType(bgColor, Color))
            ' Applying TextColor twice gives the opposite contrast color. For a light bgColor, the
            ' fore is black at alpha 240 and the back becomes White, because that fore's ARGB
            ' value is below the threshold. For a dark bgColor, the fore is White and the back is
            ' black at alpha 240.
            control.BackColor = TextColor(control.ForeColor)
        End If

        ' special handling for the label used to separate sections in the UI
        If TypeOf control Is TTTitleSeparator Then
            ' Runs only when no bgColor was given. The title gets bold 9.75 text, shaded 90%
            ' toward white on dark form backgrounds or toward black on light ones. UpdateFont
            ' afterwards keeps that size and style but switches the family.
            If noBgColor Then
                control.Font = New Font(control.Font.FontFamily, 9.75F, FontStyle.Bold, control.Font.Unit)
                If (TextColor(FormBackColor) = Color.White) Then
                    control.ForeColor = LightenColor(FormBackColor, 90)
                Else
                    control.ForeColor = DarkenColor(FormBackColor, 90)
                End If
                UpdateFont(control)
            End If
        End If

        ' special handling for buttons
        If TypeOf control Is TTButton Then
            button = CType(control, TTButton)
            ' Every TTButton gets corner radius 0 with all corners selected.
            button.CornerRadius = 0
            button.RoundCorners = Common.Corners.All
        End If

        ' Both branches make labels and check boxes transparent and apply the default font family
        ' to them and to the input controls. Only the non-flat branch also gives input controls a
        ' background 25% lighter than the form.
        If Not FlatStyle Then

            If TypeOf control Is Label Or TypeOf control Is CheckBox Then
                control.BackColor = Color.Transparent
                UpdateFont(control)
            End If

            If TypeOf control Is TTNumericBox Or TypeOf control Is TextBox Or TypeOf control Is ListView Or TypeOf control Is ListBox Then
                control.BackColor = LightenColor(FormBackColor, 25)
                UpdateFont(control)
            End If

        Else

            If TypeOf control Is TTNumericBox Or TypeOf control Is TextBox Or TypeOf control Is ListView Or TypeOf control Is ListBox Then
                UpdateFont(control)
            End If

            If TypeOf control Is Label Or TypeOf control Is CheckBox Then
                control.BackColor = Color.Transparent
                label = TryCast(control, Label)

                UpdateFont(control)

            End If
        End If
    End Sub

    Public Sub UpdateFont(ByRef control As Control)

        ' Get the current font.
        Dim oldFont As Font = control.Font

        ' Swaps only the font family, keeping size, style, unit and GDI charset; no font is
        ' created when the family already matches.
        If oldFont.FontFamily.Name <> DefaultFontFamily Then

            ' Create a new font, based on the existing one.
            Dim newFont As New Font(DefaultFontFamily, oldFont.Size, _
               oldFont.Style, oldFont.Unit, oldFont.GdiCharSet)

            ' Assign the new font to the control.
            control.Font = newFont
        End If

    End Sub


    Public Property FlatStyle() As Boolean
        Get
            Return m_FlatStyle
        End Get
        Set(ByVal Value As Boolean)
            m_FlatStyle = Value

            ' Either value rewrites the showbar, login-gradient and control color fields directly.
            ' This bypasses the opacity checks and discards any ControlBackColor or
            ' ControlForeColor set earlier, and StyleChanged is raised after every assignment.
            If m_FlatStyle = True Then
                m_ShowbarCornerRadius = SB_SQUARE
                m_LoginDarkGradient = True
                m_ShowbarDrawGradient = False
                m_ControlBackground = SystemColors.ActiveCaption
                m_ControlForeground = Color.White
            Else
                m_ShowbarCornerRadius = SB_ROUND
                m_LoginDarkGradient = False
                m_ShowbarDrawGradient = True
                m_ControlBackground = SystemColors.ControlLightLight
                m_ControlForeground = SystemColors.ControlText
            End If

            RaiseEvent StyleChanged()
        End Set
    End Property

    Private _RoundedButtons As Boolean
    Public Property RoundedButtons() As Boolean
        Get
            Return _RoundedButtons
        End Get
        Set(ByVal value As Boolean)
            _RoundedButtons = value
        End Set
    End Property

    Public ReadOnly Property ShowbarCornerRadius() As Integer
        Get
            Return m_ShowbarCornerRadius
        End Get
    End Property


    Public ReadOnly Property ShowbarDrawGradient() As Integer
        Get
            ' The Boolean field converts to Integer here, so callers get -1 for True and 0 for
            ' False.
            Return m_ShowbarDrawGradient
        End Get
    End Property


    Public ReadOnly Property LoginInfoUseDarkGradient() As Boolean
        Get
            Return m_LoginDarkGradient
        End Get
    End Property

    ' Darkens a given color by the given percentage
    Public Shared Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color

        ' Percent must be 0 to 100. Each channel then moves by at most its distance to 0, so
        ' results stay within 0 to 255 and FromArgb does not throw.
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        Dim transparency As Byte = colorIn.A
        ' Each channel loses percent of itself, rounded by CInt, and alpha is kept; for example,
        ' (200, 100, 0) at 25 becomes (150, 75, 0).
        Dim r As Integer = colorIn.R - CInt((colorIn.R / 100) * percent)
        Dim g As Integer = colorIn.G - CInt((colorIn.G / 100) * percent)
        Dim b As Integer = colorIn.B - CInt((colorIn.B / 100) * percent)

        Return Color.FromArgb(transparency, r, g, b)
    End Function

    ' Lightens a given color by the given percentage
    Public Shared Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color

        ' Same 0 to 100 rule. Each channel moves by at most its distance to 255, so the result
        ' stays in range.
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        Dim transparency As Byte = colorIn.A
        ' Each channel moves percent of the way toward 255; for example, 20 at 25 gains
        ' CInt(58.75) = 59 and becomes 79, while 255 stays 255.
        Dim r As Integer = colorIn.R + CInt(((255 - colorIn.R) / 100) * percent)
        Dim g As Integer = colorIn.G + CInt(((255 - colorIn.G) / 100) * percent)
        Dim b As Integer = colorIn.B + CInt(((255 - colorIn.B) / 100) * percent)

        Return Color.FromArgb(transparency, r, g, b)
    End Function

    ' these are too slow for our needs in most cases. 
    Private Shared Function BitmapToHue(ByVal oBitmap As Bitmap, ByVal oHue As Color) As Bitmap

        Dim r As Integer
        Dim c As Integer
        Dim Lum As Double
        Dim p As Color
        Dim r_ As Byte
        Dim g_ As Byte
        Dim b_ As Byte

        For c = 0 To oBitmap.Width - 1
            For r = 0 To oBitmap.Height - 1
                p = oBitmap.GetPixel(c, r)
                Lum = CDbl(CInt(p.R) + p.R + p.G) / 3 / 255
                r_ = CByte(CDbl(oHue.R) * Lum)
                g_ = CByte(CDbl(oHue.G) * Lum)
                b_ = CByte(CDbl(oHue.B) * Lum)
                oBitmap.SetPixel(c, r, Color.FromArgb(p.A, r_, g_, b_))
            Next
        Next

        Return New Bitmap(oBitmap)
    End Function

    ''' <summary>
    ''' Works in place on the passed bitmap with GetPixel and SetPixel. Every pixel takes oHue's RGB
    ''' and keeps its own alpha; for example, (128, 255, 0, 0) with Black becomes (128, 0, 0, 0). It
    ''' returns a new Bitmap copy, so the caller may dispose the one it passed in.
    ''' </summary>
    Private Shared Function BitmapToHue2(ByVal oBitmap As Bitmap, ByVal oHue As Color) As Bitmap

        Dim r As Integer
        Dim c As Integer
        Dim Lum As Double
        Dim p As Color
        Dim r_ As Byte
        Dim g_ As Byte
        Dim b_ As Byte

        For c = 0 To oBitmap.Width - 1
            For r = 0 To oBitmap.Height - 1
                p = oBitmap.GetPixel(c, r)
                Lum = CDbl(CInt(p.R) + p.R + p.G) / 3 / 255
                r_ = oHue.R
                g_ = oHue.G
                b_ = oHue.B
                oBitmap.SetPixel(c, r, Color.FromArgb(p.A, r_, g_, b_))
            Next
        Next

        Return New Bitmap(oBitmap)
    End Function

End Class

Public Class TTTaskPanePanel
    Inherits TTDoubleBufferedPanel

    Public Sub New()

    End Sub

    Private Sub TTTaskPanePanel_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated

        Dim c As Control
        For Each c In Me.Controls
            ' Reading each child's Handle forces its window handle to be created once the panel's
            ' own handle exists; the value itself is discarded.
            Dim handle As IntPtr = c.Handle
        Next c

    End Sub

    Public Overrides ReadOnly Property LayoutEngine As System.Windows.Forms.Layout.LayoutEngine
        Get
            ' A new layout engine object is built on every access.
            Return New TTExpandingPanelLayout()
        End Get
    End Property

    ' Calculate height needed based on controls added to the panel
    Public Overrides Function GetPreferredSize(ByVal proposedSize As System.Drawing.Size) As System.Drawing.Size
        ' Starts with a 5-pixel margin and walks the children in collection order. A visible child
        ' whose right edge lies left of the previous visible child's left edge counts as sharing
        ' its row and adds only its extra height. Any other visible child adds its height plus the
        ' separator. An invisible child breaks the chain. Two stacked visible children of height
        ' 20 give 5 + 2 × (20 + Seperator), and the proposed width is passed back unchanged.
        Dim height As Integer = 5
        Dim lastControl As Control = Nothing
        Dim c As Control

        For Each c In Controls
            If c.Visible Then
                If lastControl IsNot Nothing Then
                    If c.Left + c.Width < lastControl.Left Then
                        If lastControl.Height < c.Height Then
                            height += (c.Height - lastControl.Height)
                        End If
                    Else
                        height += (c.Height + TTExpandingPanelLayout.Seperator)
                    End If
                Else
                    height += (c.Height + TTExpandingPanelLayout.Seperator)
                End If
                lastControl = c
            Else
                lastControl = Nothing
            End If
        Next

        Return New Size(proposedSize.Width, height)

    End Function


    Private Sub ControlSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Keeps the panel's height equal to the measured height of its children whenever one of
        ' them resizes.
        Height = PreferredSize.Height
    End Sub

    Private Sub ControlVisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        Height = PreferredSize.Height
        Refresh()
    End Sub

    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        ' Subscribing here and unsubscribing in OnControlRemoved stops removed children from
        ' resizing the panel later.
        AddHandler e.Control.SizeChanged, AddressOf ControlSizeChanged
        AddHandler e.Control.VisibleChanged, AddressOf ControlVisibleChanged
        MyBase.OnControlAdded(e)
    End Sub

    Protected Overrides Sub OnControlRemoved(ByVal e As System.Windows.Forms.ControlEventArgs)
        RemoveHandler e.Control.SizeChanged, AddressOf ControlSizeChanged
        RemoveHandler e.Control.VisibleChanged, AddressOf ControlVisibleChanged
        MyBase.OnControlRemoved(e)
    End Sub

End Class
