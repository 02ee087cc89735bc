#Region " Imports "

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

#End Region

''' <summary>
''' Shared theme settings: colours, font family and flat-style flags. Each setter applies its own
''' rules, so the final look depends on the order in which they are set.
''' </summary>
Friend Class TPStyle
    Private Shared m_Instance As TPStyle

    ''' <summary>
    ''' Singleton class; use this to get the instance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetInstance() As TPStyle
        ' The first call creates the instance and later calls return the same one. The constructor
        ' is public, so a New elsewhere makes a separate style that GetInstance callers never see.
        If m_Instance Is Nothing Then m_Instance = New TPStyle
        Return m_Instance
    End Function

    ''' <summary>
    ''' Field initializers run before this body, so the ActiveCaption-based default backcolor is
    ''' replaced here. The control background is near-black lightened 25 percent: each channel is 20
    ''' + CInt(235 / 100 * 25) = 79, giving (79, 79, 79).
    ''' </summary>
    Public Sub New()
        FormBackColor = Color.FromArgb(255, 20, 20, 20)
        m_ControlBackground = LightenColor(FormBackColor, 25)
        m_ControlForeground = Color.White
    End Sub

    ''' <summary>
    ''' Returns the color that should be used for the form background color
    ''' when showing on TP
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SystemBackgroundColor() As Color
        Get
            ' SB_ROUND (50) is used here as a percent, so each channel is halved: a channel of 200
            ' becomes 100. Changing that corner-radius constant changes this colour too.
            Return DarkenColor(SystemColors.ActiveCaption, SB_ROUND)
        End Get
    End Property

    Private m_UseDefaults As Boolean = True
    ''' <summary>
    ''' Flag to tell if the program is using default styling.
    ''' No other settings from this class should be used if this flag is true.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseDefaults() As Boolean
        Get
            Return m_UseDefaults
        End Get
        Set(ByVal value As Boolean)
            m_UseDefaults = value
            ' Only switching defaults on resets the colours. Switching them off keeps whatever
            ' colours are current. The resets go through the setters, so a non-opaque system
            ' colour would be dropped silently.
            If m_UseDefaults = True Then
                FormBackColor = SystemBackgroundColor
                ControlBackColor = SystemColors.Control
                ControlForeColor = SystemColors.ControlText
            End If
        End Set
    End Property

    Private m_FontFamily As String = "Segoe UI"
    ''' <summary>
    ''' Specifies the font for any form, etc.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultFontFamily() As String
        Get
            Return m_FontFamily
        End Get
        Set(ByVal value As String)
            m_FontFamily = value
        End Set
    End Property

    ''' <summary>
    ''' Same value as SystemBackgroundColor; the constructor overwrites it.
    ''' </summary>
    Private m_BackColor As Color = DarkenColor(SystemColors.ActiveCaption, SB_ROUND)
    Public Event BackColorChanged(ByVal newColor As Color)
    ''' <summary>
    ''' Specifies the system backcolor for the program.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FormBackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As Color)
            ' Don't allow non-opaque background colors
            If Value.A < 255 Then
                ' A rejected colour keeps the old value and raises no event.
                Exit Property
            End If

            m_BackColor = Value

            ' Raised on every accepted assignment, even when the colour is unchanged.
            RaiseEvent BackColorChanged(Value)
        End Set
    End Property

    Private m_ControlBackground As Color
    ''' <summary>
    ''' Specifies the default background color for controls
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ControlBackColor() As Color
        Get
            Return m_ControlBackground
        End Get
        Set(ByVal value As Color)
            ' Don't allow non-opaque background colors
            If value.A < 255 Then
                Exit Property
            End If

            m_ControlBackground = value
        End Set
    End Property

    Private m_ControlForeground As Color
    ''' <summary>
    ''' Specifies the default foreground color for controls
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ControlForeColor() As Color
        Get
            Return m_ControlForeground
        End Get
        Set(ByVal value As Color)
            ' Don't allow non-opaque background colors
            If value.A < 255 Then
                Exit Property
            End If

            m_ControlForeground = value
        End Set
    End Property

    ''' <summary>
    ''' Starts fully transparent, a value this setter rejects, so the starting value cannot be
    ''' restored once it is replaced. Its packed ARGB is 0, which TextColor and IsDarkBackground
    ''' count as dark.
    ''' </summary>
    Private m_ButtonBackColor As Color = Color.FromArgb(0, 0, 0, 0)
    ''' <summary>
    ''' Specifies the system backcolor for buttons.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ButtonBackColor() As Color
        Get
            Return m_ButtonBackColor
        End Get
        Set(ByVal Value As Color)
            ' Don't allow non-opaque background colors
            If Value.A < 255 Then
                Exit Property
            End If

            m_ButtonBackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Compares the colour as a signed packed ARGB integer, so the alpha byte sets the sign and
    ''' counts along with the channels. Low values and 0 (transparent black) get white, everything
    ''' else gets black. White (-1) gives black, and black gives white.
    ''' </summary>
    Public Shared Function TextColor(ByVal NewColor As Color) As Color
        If NewColor.ToArgb < -8000000 OrElse NewColor.ToArgb = 0 Then
            Return Color.White
        End If
        Return Color.Black
    End Function

    ''' <summary>
    ''' Lightens an image
    ''' </summary>
    ''' <param name="oldImage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LightenImage(ByVal oldImage As Image) As Image
        If oldImage Is Nothing Then
            Return oldImage
        Else
            ' Works on a copy, so the caller's image is not modified.
            Using copy As New Bitmap(oldImage)
                Return BitmapToHue2(copy, Color.White)
            End Using
        End If
    End Function

    ''' <summary>
    ''' Darkens an image
    ''' </summary>
    ''' <param name="oldImage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DarkenImage(ByVal oldImage As Image) As Image
        If oldImage Is Nothing Then
            Return oldImage
        Else
            Using copy As New Bitmap(oldImage)
                Return BitmapToHue2(copy, Color.Black)
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same test as TextColor. Keep the two in step so the text colour matches the dark/light
    ''' decision.
    ''' </summary>
    Public Shared Function IsDarkBackground(ByVal NewColor As Color) As Boolean
        If NewColor.ToArgb < -8000000 OrElse NewColor.ToArgb = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sets a control to the current system style
    ''' </summary>
    ''' <param name="targetControl">The control to style</param>
    ''' <remarks></remarks>
    Public Sub StyleControl(ByRef targetControl As Object, Optional ByVal bgColor As Object = Nothing)
        ' An object that is not a Control fails this conversion at run time.
        Dim cntrl As Windows.Forms.Control = targetControl
        Dim bDefaultBg As Boolean = bgColor Is Nothing
        If bgColor Is Nothing Then
            bgColor = FormBackColor

            ' Standard styling for controls on control-colored background
            cntrl.BackColor = ControlBackColor
            cntrl.ForeColor = ControlForeColor
        Else
            ' Make sure control stands out on off-color backgrounds
            cntrl.ForeColor = TextColor(CType(bgColor, Color))
            ' The back colour is the contrast of the fore colour, so the control is always
            ' white-on-black or black-on-white. A bgColor that gets black text gets a white back.
            cntrl.BackColor = TextColor(cntrl.ForeColor)
        End If

        If TypeOf cntrl Is TPTitleSeparator AndAlso bDefaultBg Then
            cntrl.Font = New Font(cntrl.Font.FontFamily, 9.75!, FontStyle.Bold, cntrl.Font.Unit)
            If TextColor(FormBackColor) = Color.White Then
                cntrl.ForeColor = LightenColor(FormBackColor, 90)
            Else
                cntrl.ForeColor = DarkenColor(FormBackColor, 90)
            End If

            UpdateFont(cntrl)
        End If

        If TypeOf cntrl Is CYVIRO.TTButton Then
            ' Rounded ends
            Dim oButton As CYVIRO.TTButton = cntrl
            oButton.CornerRadius = 0
            oButton.RoundCorners = CYVIRO.Common.Corners.RoundAll
        End If

        ' customize flat style
        If Not FlatStyle Then
            ' transparent standard backgrounds
            If TypeOf cntrl Is System.Windows.Forms.Label Or TypeOf cntrl Is System.Windows.Forms.CheckBox Then
                cntrl.BackColor = Color.Transparent
                UpdateFont(cntrl)
            End If

            If TypeOf cntrl Is TTNumericBox Or TypeOf cntrl Is System.Windows.Forms.TextBox Or TypeOf cntrl Is System.Windows.Forms.ListView Or TypeOf cntrl Is ListBox Then
                ' Late-bound through Object because these types share no base class that exposes
                ' BorderStyle. Any type added to this list needs its own BorderStyle property, or
                ' the call fails at run time.
                With CType(cntrl, Object)
                    ' Standard textbox styling
                    .BorderStyle = BorderStyle.Fixed3D

                    ' Keeps backgrounds from being too dark
                    .BackColor = LightenColor(FormBackColor, 25)
                    UpdateFont(cntrl)

                    Exit Sub
                End With
            End If
        Else
            ' customize flat style
            If TypeOf cntrl Is TTNumericBox Or TypeOf cntrl Is System.Windows.Forms.TextBox Or TypeOf cntrl Is System.Windows.Forms.ListView Or TypeOf cntrl Is ListBox Then
                CType(cntrl, Object).BorderStyle = BorderStyle.Fixed3D
                UpdateFont(cntrl)
            End If

            ' transparent standard backgrounds
            If TypeOf cntrl Is System.Windows.Forms.Label Or TypeOf cntrl Is System.Windows.Forms.CheckBox Then
                With CType(cntrl, Object)
                    cntrl.BackColor = Color.Transparent

                    ' The type test comes first, so the late-bound BorderStyle is never read on a
                    ' CheckBox, which has none.
                    If TypeOf cntrl Is Windows.Forms.Label AndAlso .BorderStyle = BorderStyle.FixedSingle Then
                        .BorderStyle = BorderStyle.Fixed3D
                    End If

                    UpdateFont(cntrl)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the font only when the family differs and keeps size, style, unit and character
    ''' set, so repeated calls do not build new fonts.
    ''' </summary>
    Public Sub UpdateFont(ByRef control As System.Windows.Forms.Control)
        Dim fntNewFont As Font = control.Font

        If fntNewFont.FontFamily.Name <> DefaultFontFamily Then
            fntNewFont = New Font(DefaultFontFamily, fntNewFont.Size, fntNewFont.Style, fntNewFont.Unit, fntNewFont.GdiCharSet)
            control.Font = fntNewFont
        End If
    End Sub

    Private m_FlatStyle As Boolean = True
    Public Event StyleChanged()
    ''' <summary>
    ''' Specifies whether to use "flat" style controls
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FlatStyle() As Boolean
        Get
            Return m_FlatStyle
        End Get
        Set(ByVal Value As Boolean)
            ' Both branches write the backing fields directly. This skips the opacity checks and
            ' overwrites any ControlBackColor or ControlForeColor set earlier, so set FlatStyle
            ' before the colours. The starting True value never ran this branch, so the initial
            ' colours differ from those that assigning True produces.
            m_FlatStyle = Value

            If m_FlatStyle Then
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

    ''' <summary>
    ''' SB_ROUND also serves as the darkening percent for the default backcolor.
    ''' </summary>
    Private Const SB_ROUND As Integer = 50, SB_SQUARE As Integer = 8
    Private m_ShowbarCornerRadius As Integer = SB_ROUND
    ''' <summary>
    ''' Specifies the corner radius for Showbars
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ShowbarCornerRadius() As Integer
        Get
            Return m_ShowbarCornerRadius
        End Get
    End Property

    Private m_ShowbarDrawGradient As Boolean = True
    ''' <summary>
    ''' Specifies if the showbar should use a light gradient
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ShowbarDrawGradient() As Integer
        Get
            ' The property is declared Integer, so the Boolean converts: True reads as -1 and
            ' False as 0.
            Return m_ShowbarDrawGradient
        End Get
    End Property

    Private m_LoginDarkGradient As Boolean = False
    ''' <summary>
    ''' Specifies if a gradient should be used for the Login Info Box instead of a solid dark background
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LoginInfoUseDarkGradient() As Boolean
        Get
            Return m_LoginDarkGradient
        End Get
    End Property

    ''' <summary>
    ''' Returns a color that is a given percent darker.
    ''' </summary>
    ''' <param name="colorIn"></param>
    ''' <param name="percent"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        'Check input
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        'Setup
        Dim alpha As Byte = colorIn.A
        ' Each channel loses the given percent of itself and alpha is kept. Example: 200 at 25
        ' percent becomes 200 - 50 = 150. CInt rounds halves to even, so 10 at 25 percent loses 2
        ' (2.5 rounds to 2). Results stay within 0 to 255.
        Dim r As Integer = colorIn.R
        Dim g As Integer = colorIn.G
        Dim b As Integer = colorIn.B

        'Lighten/darken
        r -= CInt(r / 100 * percent)
        g -= CInt(g / 100 * percent)
        b -= CInt(b / 100 * percent)

        Return Color.FromArgb(CInt(alpha), r, g, b)
    End Function

    ''' <summary>
    ''' Each channel gains the given percent of its distance to 255 and alpha is kept. Example: 20
    ''' at 25 percent gains CInt(58.75) = 59 and becomes 79. At 100 percent every channel becomes
    ''' 255. A percent outside 0 to 100 throws.
    ''' </summary>
    Public Shared Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        'Check input
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        'Setup
        Dim alpha As Byte = colorIn.A
        Dim r As Integer = colorIn.R
        Dim g As Integer = colorIn.G
        Dim b As Integer = colorIn.B

        'Lighten/darken
        r += CInt((255 - r) / 100 * percent)
        g += CInt((255 - g) / 100 * percent)
        b += CInt((255 - b) / 100 * percent)

        Return Color.FromArgb(CInt(alpha), r, g, b)
    End Function

    Private Shared Function BitmapToHue(ByVal oBitmap As Bitmap, ByVal oHue As Color) As Bitmap
        With oBitmap
            'LoopThru every pixel on the image
            Dim oCurrent As Color
            Dim dHueFactor As Double
            Dim bR, bG, bB As Byte
            For x As Integer = 0 To .Width - 1
                For y As Integer = 0 To .Height - 1
                    'get the current pixel
                    oCurrent = oBitmap.GetPixel(x, y)
                    'get the greyscale factor/hue factor
                    dHueFactor = CDbl(CInt(oCurrent.R) + oCurrent.R + oCurrent.G) / 3 / 255
                    'Apply the Hue to the current color
                    bR = CByte(oHue.R * dHueFactor)
                    bG = CByte(oHue.G * dHueFactor)
                    bB = CByte(oHue.B * dHueFactor)
                    'Set the color of the current pixel to the new value
                    oBitmap.SetPixel(x, y, Color.FromArgb(CInt(oCurrent.A), CInt(bR), CInt(bG), CInt(bB)))
                Next
            Next
        End With
        Return New Bitmap(oBitmap)
    End Function

    ''' <summary>
    ''' Keeps each pixel's alpha but replaces its RGB with the hue, so the result is a flat
    ''' one-colour silhouette of the image. Every pixel goes through GetPixel and SetPixel.
    ''' </summary>
    Private Shared Function BitmapToHue2(ByVal oBitmap As Bitmap, ByVal oHue As Color) As Bitmap
        With oBitmap
            'LoopThru every pixel on the image
            Dim oCurrent As Color
            Dim dHueFactor As Double
            Dim bR, bG, bB As Byte
            For x As Integer = 0 To .Width - 1
                For y As Integer = 0 To .Height - 1
                    'get the current pixel
                    oCurrent = oBitmap.GetPixel(x, y)
                    'get the greyscale factor/hue factor
                    dHueFactor = CDbl(CInt(oCurrent.R) + oCurrent.R + oCurrent.G) / 3 / 255
                    'Apply the Hue to the current color
                    bR = oHue.R
                    bG = oHue.G
                    bB = oHue.B
                    'Set the color of the current pixel to the new value
                    oBitmap.SetPixel(x, y, Color.FromArgb(CInt(oCurrent.A), CInt(bR), CInt(bG), CInt(bB)))
                Next
            Next
        End With
        ' Returns a further copy of the recoloured bitmap.
        Return New Bitmap(oBitmap)
    End Function
End Class

#Region " TTNumericBox User Control "

''' <summary>
''' Text box that accepts only digits, a leading minus and at most one decimal point, and clamps
''' typed values to Minimum and Maximum. Blank text is handled on focus loss according to
''' BlankAction.
''' </summary>
Friend Class TTNumericBox
    Inherits System.Windows.Forms.TextBox

    ''' <summary>
    ''' Actions to take on Validation of Text when Numeric Value was not Valid
    ''' Zero - sets Text property to "0"
    ''' OnFocusValue - reverts to the Value obtained when the control obtained focus
    ''' LastValidValue - keeps last value that validated
    ''' LeaveBlank - leave text blank
    ''' </summary>
    Public Enum RevertType
        Zero = 0
        OnFocusValue = 1
        LastValidValue = 2
        LeaveBlank = 3
    End Enum

    Private dMin As Double      'Minimum Value allowed
    Private dMax As Double      'Maximum Value Allowed
    Private bDecimal As Boolean 'Decimal Values allowed
    Private eRevertAction As RevertType  'Action to take on Lost Focus when Text field is blank
    Private dFocusValue As Double       'Value when object got focus
    Private dLastValidValue As Double   'Value when text was validated
    Private bValidateOnTextChange As Boolean 'Validate on Text Change
    <Category("TT Settings"), DefaultValue(False), Description("Validate numeric value if user presses Enter")> _
    Private bValidateOnEnter As Boolean
    ''' <summary>
    ''' One-shot flag: the next OnTextChanged is swallowed, which skips validation and the
    ''' TextChanged event. It is set on focus loss and cleared by that next change or once the revert is done.
    ''' </summary>
    Private bIgnoreChange As Boolean

    ''' <summary>
    ''' Set when a sign key toggles the minus and cleared once TextChanged is raised, so OnKeyPress
    ''' raises TextChanged only if the toggle's own text change did not.
    ''' </summary>
    Private bRaiseTextChangeAnyway As Boolean

    Public Sub New()
        dMin = Double.MinValue
        dMax = Double.MaxValue
        bDecimal = False
        eRevertAction = RevertType.Zero
        dFocusValue = 0
        dLastValidValue = 0
        bValidateOnTextChange = True
        bValidateOnEnter = False
        bIgnoreChange = False
        bRaiseTextChangeAnyway = False
    End Sub

    <System.ComponentModel.Category("TT Settings"), _
    System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Action to take on Lost Focus when Text field is blank")> _
    Public Property BlankAction() As RevertType
        Get
            Return eRevertAction
        End Get
        Set(ByVal Value As RevertType)
            eRevertAction = Value
        End Set
    End Property

    <System.ComponentModel.Category("TT Settings"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Decimal Values allowed")> _
    Public Property AllowDecimal() As Boolean
        Get
            Return bDecimal
        End Get
        Set(ByVal Value As Boolean)
            bDecimal = Value
        End Set
    End Property

    <System.ComponentModel.Category("TT Settings"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Validate on Text Change")> _
    Public Property ValidateOnTextChange() As Boolean
        Get
            Return bValidateOnTextChange
        End Get
        Set(ByVal Value As Boolean)
            bValidateOnTextChange = Value
        End Set
    End Property

    <System.ComponentModel.Category("TT Settings"), _
    System.ComponentModel.DefaultValue(Double.MinValue), _
    System.ComponentModel.Description("Minimum Value allowed")> _
    Public Property Minimum() As Double
        Get
            Return dMin
        End Get
        Set(ByVal Value As Double)
            ' A minimum above the current maximum is ignored silently. To move both bounds up, for
            ' example from 0..10 to 20..30, set Maximum first.
            If Value <= dMax Then dMin = Value
        End Set
    End Property

    <System.ComponentModel.Category("TT Settings"), _
    System.ComponentModel.DefaultValue(Double.MaxValue), _
    System.ComponentModel.Description("Maximum Value Allowed")> _
    Public Property Maximum() As Double
        Get
            Return dMax
        End Get
        Set(ByVal Value As Double)
            ' A maximum below the current minimum is ignored silently. To move both bounds down,
            ' set Minimum first.
            If Value >= dMin Then dMax = Value
        End Set
    End Property

    Public Property ValidateOnEnter() As Boolean
        Get
            Return bValidateOnEnter
        End Get
        Set(ByVal Value As Boolean)
            bValidateOnEnter = Value
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            If Me.Focused Then
                ' IsNot compares string references, not contents, so an equal string in a
                ' different instance is still assigned.
                If Value IsNot MyBase.Text Then
                    MyBase.Text = Value
                Else
                    Exit Property
                End If
            Else
                MyBase.Text = Value
            End If
        End Set
    End Property

    ReadOnly Property Value() As Double
        Get
            If IsNumeric(Text) Then
                Return Val(Text)
            ElseIf Trim(Text) = "" Then
                Select Case eRevertAction
                    Case RevertType.Zero
                        Return 0
                    Case RevertType.LastValidValue
                        Return dLastValidValue
                    Case RevertType.OnFocusValue
                        Return dFocusValue
                    ' LeaveBlank reports 0. Use NoValue to tell a blank box from a real zero.
                    Case RevertType.LeaveBlank
                        Return 0
                    Case Else
                        Return 0
                End Select
            Else
                ' Text that is neither numeric nor blank, such as a lone "-", yields 0.
                Return 0
            End If
        End Get
    End Property

    ReadOnly Property NoValue() As Boolean
        Get
            ' Returns False in every other case, including a blank box with another BlankAction.
            If eRevertAction = RevertType.LeaveBlank AndAlso (Trim(Text) = "") Then
                Return True
            End If
        End Get
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        ' The swallowed change never reaches MyBase, so TextChanged handlers miss it.
        If bIgnoreChange Then
            bIgnoreChange = False
            Exit Sub
        End If

        If bValidateOnTextChange Then
            ValidateValue(Focused)
        End If
        MyBase.OnTextChanged(e)
        bRaiseTextChangeAnyway = False
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        ' Validation runs before the flag is set, so its own clamping still raises TextChanged
        ' normally.
        ValidateValue()
        ' Meant to swallow only the revert assignment below. The flag is cleared once the revert
        ' is done.
        bIgnoreChange = True

        ' Text made only of "-", "." or "-." counts as blank here and is reverted.
        If Trim(Text.Replace("-", "").Replace(".", "")) = "" Then
            Select Case eRevertAction
                Case RevertType.LeaveBlank
                    Exit Select
                Case RevertType.Zero
                    Text = CStr(0)
                Case RevertType.LastValidValue
                    Text = CStr(dLastValidValue)
                Case RevertType.OnFocusValue
                    Text = CStr(dFocusValue)
                Case Else
                    Text = CStr(0)
            End Select
        End If
        bIgnoreChange = False

        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' Non-numeric text leaves the previous focus value in place.
        If IsNumeric(Text) Then
            dFocusValue = Val(Text)
        End If
        bIgnoreChange = False
        MyBase.OnGotFocus(e)
    End Sub

    Protected Sub ValidateValue(Optional ByVal bAcceptTemporaryValues As Boolean = False)
        Try
            'Don't change if blank, empty or 0
            If Trim(Text) = "" Then Exit Sub
            ' Setting Text here re-enters OnTextChanged and this method once more. The second pass
            ' finds the value in range.
            If Val(Text) > dMax Then
                Text = CStr(dMax)
                SelectionStart = TextLength
            ElseIf Val(Text) < dMin Then
                ' While the user types, a positive partial entry below a positive minimum is kept
                ' (not as the last valid value), so that "1" can become "15" with Minimum 10.
                If bAcceptTemporaryValues AndAlso dMin > 0 AndAlso Val(Text) > 0 Then Exit Sub
                Text = CStr(dMin)
                SelectionStart = TextLength
            End If

            'Keep track of last Valid Value on Focus if LeaveBlank is selected
            dLastValidValue = Val(Text)
        Catch
            ' Any exception reverts the box to its state before the last edit.
            Undo()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True to mark the key handled, which discards it. False lets the TextBox insert it.
    ''' </summary>
    Private Function NumbersOnly(ByVal pstrChar As Char) As Boolean
        Dim iStart As Integer = SelectionStart
        Dim iLength As Integer = SelectionLength

        ' A read-only box discards every key.
        If Me.ReadOnly Then Return True

        bRaiseTextChangeAnyway = False

        Select Case Convert.ToString(pstrChar)
            Case "-"c, "+"c 'in the form of "-###" or "+###"
                ' "+" and "-" both toggle a leading minus, and only when negatives are allowed.
                ' The key character itself is never inserted. With Minimum at 0 or above, sign
                ' keys are dropped.
                If dMin < 0 Then
                    bRaiseTextChangeAnyway = True
                    If Not Text.StartsWith("-") Then
                        Text = Text.Insert(0, "-")
                        iStart += 1
                    Else
                        Text = Text.Remove(0, 1)
                        iStart -= 1
                    End If

                    ' -1 means the caret was at 0 when the minus was removed. The selection is
                    ' then left as the text assignment set it.
                    If iStart = -1 Then
                        Return True
                    Else
                        SelectionStart = iStart
                        SelectionLength = iLength
                        Return True
                    End If
                Else
                    Return True
                End If
            Case Else
                'No change in places, sometimes IME screws up and it will result in selecting the entire contents
                If Text.StartsWith("-") AndAlso iStart = 0 AndAlso iLength = 0 Then
                    SelectionStart = 1
                End If

                If pstrChar = CChar(".") Then
                    'Put check for decimal
                    If Not bDecimal Then
                        Return True
                    ElseIf InStr(Text, ".") Then    'if there is already a decimal don't allow another one
                        Return True
                    Else
                        Return False
                    End If
                ElseIf pstrChar <> ControlChars.Back Then
                    If IsNumeric(pstrChar) Then
                        'Get the new string value
                        Dim sTest As String = Text.Substring(0, Me.SelectionStart) & pstrChar & Text.Substring(SelectionStart + SelectionLength)
                        ' Example: with Maximum 100 and text "50" with the caret at the end,
                        ' typing "0" gives 500. The box becomes "100" and the key is dropped.
                        If Val(sTest) > Maximum Then 'if value is enetered after maximum set max value
                            Text = CStr(Maximum)
                            Return True
                        ElseIf Val(sTest) < Minimum AndAlso Not (Minimum > 0 AndAlso Val(sTest) > 0) Then
                            ' A positive partial entry below a positive minimum is kept: with
                            ' Minimum 10, "1" stays so that "15" can follow, and leaving the box
                            ' clamps it.
                            Text = CStr(Minimum)
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        ' Letters and other non-digit characters are dropped. Backspace falls
                        ' through to the branch below and is allowed.
                        Return True
                    End If
                Else
                    'For everything else return false
                    Return False
                End If
        End Select
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = NumbersOnly(e.KeyChar)
        If Not e.Handled Then
            MyBase.OnKeyPress(e)
        End If

        ' Runs even when the key was handled, because a sign toggle discards the key but changes
        ' the text.
        If bRaiseTextChangeAnyway Then
            MyBase.OnTextChanged(New EventArgs())
        End If
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)
    End Sub

    Private Sub TTNumericBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Keys.Return and Keys.Enter are the same value. With ValidateOnEnter, Enter clamps and
        ' reverts blank text as focus loss would, without moving focus.
        If e.KeyCode = Keys.Return OrElse e.KeyCode = Keys.Enter Then
            If bValidateOnEnter Then
                OnLostFocus(New EventArgs)
            End If
        End If
    End Sub

End Class

#End Region

''' <summary>
''' Text box that strips any character not listed in ValidCharacters, whether typed or pasted. An
''' empty list accepts everything.
''' </summary>
Friend Class TTRestrictedTextBox
    Inherits TextBox

    Private _ValidCharacters As String = ""

    <System.ComponentModel.Category("Data"), _
    System.ComponentModel.DefaultValue(""), System.ComponentModel.Description("Set the valid characters that can be typed or pasted into this textbox. If left blank, all characters will be accepted.")> _
    Public Property ValidCharacters() As String
        Get
            Return _ValidCharacters
        End Get
        Set(value As String)
            ' A new list is also applied to the text already present.
            If _ValidCharacters <> value Then
                _ValidCharacters = value
                ValidateText()
            End If
        End Set
    End Property

    Private Sub TTRestrictedTextBox_TextChanged(sender As Object, e As System.EventArgs) Handles MyBase.TextChanged
        ValidateText()
    End Sub

    Private Sub ValidateText()
        If _ValidCharacters = "" Then
            Return
        End If

        Dim FilteredText = Me.Text
        Dim CursorPos = Me.SelectionStart
        Dim RemovedChars = 0

        For Each TextChar As Char In Me.Text
            ' Contains is ordinal and case-sensitive, so "a" does not admit "A".
            If Not _ValidCharacters.Contains(TextChar.ToString) Then
                ' Removes the first remaining occurrence. Earlier copies of the same character
                ' were already removed in order, so this one matches the character being visited.
                FilteredText = FilteredText.Remove(FilteredText.IndexOf(TextChar), 1)
                RemovedChars += 1
            End If
        Next

        ' Assigning Text raises TextChanged and re-enters this method. That pass removes nothing.
        Me.Text = FilteredText
        If RemovedChars > 0 Then
            ' The caret moves back by every removed character, including ones after it, and never
            ' goes below 0. Example: "ab#c" with the caret at 4 becomes "abc" with the caret at 3.
            Me.SelectionStart = Math.Max(0, CursorPos - RemovedChars)
        End If
    End Sub

End Class
