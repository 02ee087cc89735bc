''' <summary>
''' A TextBox for numbers that filters keystrokes, clamps values to a Minimum to Maximum range, and
''' tidies or restores the text when focus is lost. Each key press goes through NumbersOnly, and
''' each text change runs ValidateValue, which clamps out-of-range numbers while typing. A grey
''' placeholder can stand in for an empty value: a flag makes Text report an empty string while it
''' shows, focus gain clears it and focus loss puts it back. Focus gain also records the starting
''' text so that RevertOnBlank can restore it.
''' </summary>
Public Class TTNumericBox
    Inherits TextBox

#Region "UI Props"

    Public Enum RevertType
        Zero
        OnFocusValue
        LastValidValue
        LeaveBlank
    End Enum

    ''' <summary>
    ''' Both bounds start at the full Double range; the Minimum and Maximum setters keep dMin at or
    ''' below dMax.
    ''' </summary>
    Dim dMin As Double = Double.MinValue
    Dim dMax As Double = Double.MaxValue
    Dim bDecimal As Boolean = False
    Dim bAllowNoValue As Boolean = False
    Dim bRevertOnBlank As Boolean = False
    ''' <summary>
    ''' Text at the last focus gain, put back by OnLostFocus when the box is left blank and
    ''' RevertOnBlank is set.
    ''' </summary>
    Dim sOriginal As String = String.Empty
    Dim sPlaceholder As String = String.Empty
    ''' <summary>
    ''' True while the base text holds the placeholder rather than user input; the Text getter then
    ''' returns an empty string.
    ''' </summary>
    Dim bPlaceholderValue As Boolean = False
    Dim bUsePlaceholder As Boolean = True
    Dim eRevertAction As RevertType = RevertType.Zero
    Dim bRemoveLeadingZeroes As Boolean = True

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.Description("RevertOnBlank")>
    <System.ComponentModel.DefaultValue(False)>
    Public Property RevertOnBlank As Boolean
        Set(value As Boolean)
            bRevertOnBlank = value
        End Set
        Get
            Return bRevertOnBlank
        End Get
    End Property

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.DefaultValue("")>
    <System.ComponentModel.Description("Placeholder Text")>
    Public Property PlaceHolderText As String
        Set(value As String)
            ' Clearing the placeholder removes one that is shown; a new one is shown only if the
            ' box is empty or already shows a placeholder, so typed input is never overwritten.
            sPlaceholder = value
            If sPlaceholder = String.Empty Then
                If bPlaceholderValue Then
                    MyBase.Text = String.Empty
                End If
                bPlaceholderValue = False
            Else
                If MyBase.Text = String.Empty OrElse bPlaceholderValue Then
                    MyBase.Text = sPlaceholder
                    bPlaceholderValue = True
                    Me.ForeColor = Color.Gray
                End If
            End If
        End Set
        Get
            Return sPlaceholder
        End Get
    End Property

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.Description("Use Placeholder Text")>
    Public Property UsePlaceHolder As Boolean
        Set(value As Boolean)
            bUsePlaceholder = value
        End Set
        Get
            Return bUsePlaceholder
        End Get
    End Property

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.DefaultValue(False)>
    <System.ComponentModel.Description("Validate numeric value if user presses Enter")>
    Private bValidateOnEnter As Boolean = False
    Public Property ValidateOnEnter As Boolean
        Set(value As Boolean)
            bValidateOnEnter = value
        End Set
        Get
            Return bValidateOnEnter
        End Get
    End Property

    Public Overrides Property Text As String
        Set(value As String)
            ' Setting the base text raises OnTextChanged and so runs validation; an empty value
            ' with UsePlaceHolder is then replaced by the grey placeholder.
            MyBase.Text = value
            If value = String.Empty And bUsePlaceholder Then
                bPlaceholderValue = True
                MyBase.Text = sPlaceholder
                MyBase.ForeColor = Color.Gray
            Else
                bPlaceholderValue = False
                MyBase.ForeColor = Color.Black
            End If
        End Set
        Get
            If bPlaceholderValue Then
                Return ""
            Else
                Return MyBase.Text
            End If
        End Get
    End Property

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.DefaultValue(False)>
    <System.ComponentModel.Description("Decimal Values allowed")>
    Public Property AllowDecimal As Boolean
        Set(value As Boolean)
            bDecimal = value
        End Set
        Get
            Return bDecimal
        End Get
    End Property

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.DefaultValue(RevertType.Zero)>
    <System.ComponentModel.Description("Action to take on Lost Focus when Text field is blank")>
    Public Property BlankAction As RevertType
        Set(value As RevertType)
            eRevertAction = value
        End Set
        Get
            Return eRevertAction
        End Get
    End Property

    Private bValidateOnTextChange As Boolean = True
    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.Description("Validate on Text Change")>
    Public Property ValidateOnTextChange As Boolean
        Set(value As Boolean)
            bValidateOnTextChange = value
        End Set
        Get
            Return bValidateOnTextChange
        End Get
    End Property

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.DefaultValue(Double.MinValue)>
    <System.ComponentModel.Description("Minimum Value allowed")>
    Public Property Minimum As Double
        Set(value As Double)
            ' A value above the current Maximum is dropped. Example: with a range of 0 to 10,
            ' setting Minimum to 20 has no effect until Maximum is raised first.
            If value <= dMax Then dMin = value
        End Set
        Get
            Return dMin
        End Get
    End Property

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.DefaultValue(Double.MaxValue)>
    <System.ComponentModel.Description("Maximum Value Allowed")>
    Public Property Maximum As Double
        Set(value As Double)
            If value >= dMin Then dMax = value
        End Set
        Get
            Return dMax
        End Get
    End Property

    <System.ComponentModel.Category("TT Settings")>
    <System.ComponentModel.DefaultValue(False)>
    <System.ComponentModel.Description("No Value (Blank) allowed")>
    Public Property AllowNoValue As Boolean
        Set(value As Boolean)
            bAllowNoValue = value
        End Set
        Get
            Return bAllowNoValue
        End Get
    End Property

    Public ReadOnly Property Value() As Double
        Get
            ' Reads the base text, so a shown placeholder or non-numeric text yields 0; parsing
            ' follows the current culture.
            If IsNumeric(MyBase.Text) Then
                Return CDbl(MyBase.Text)
            Else
                Return 0
            End If
        End Get
    End Property

    Public Property RemoveLeadingZeroes As Boolean
        Set(value As Boolean)
            bRemoveLeadingZeroes = value
        End Set
        Get
            Return bRemoveLeadingZeroes
        End Get
    End Property

    Dim bIgnoreChange As Boolean = False
    ''' <summary>
    ''' The flag makes the next OnTextChanged skip validation and the TextChanged event;
    ''' OnTextChanged clears it itself, so only that first change is skipped.
    ''' </summary>
    Public Sub StampText(sText As String)
        bIgnoreChange = True
        Me.Text = sText
        bIgnoreChange = False
    End Sub

    Public ReadOnly Property NoValue() As Boolean
        Get
            If bAllowNoValue AndAlso Trim(MyBase.Text = String.Empty) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        ' Returning without calling the base handler also keeps TextChanged subscribers from
        ' running for stamped text.
        If bIgnoreChange Then
            bIgnoreChange = False
        Else
            If bValidateOnTextChange Then ValidateValue(True)
            MyBase.OnTextChanged(e)
        End If
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        ' A lone negative sign is not a number, so it is treated as blank.
        If Trim(MyBase.Text) = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NegativeSign Then
            MyBase.Text = String.Empty
        End If
        ' With RevertOnBlank, blank text goes back to the value recorded at focus gain, without
        ' validation or placeholder handling.
        If Trim(MyBase.Text) = String.Empty AndAlso bRevertOnBlank Then
            bIgnoreChange = True
            MyBase.Text = sOriginal
            bIgnoreChange = False
            MyBase.OnLostFocus(e)
            Exit Sub
        End If

        ' Full validation here, without the temporary allowance, so a value still below Minimum is
        ' clamped now.
        ValidateValue()

        ' Blank stays blank when allowed, and the indeterminate marker is left untouched;
        ' otherwise blank becomes the culture's native zero digit.
        If Trim(MyBase.Text) = String.Empty AndAlso bAllowNoValue Then
            MyBase.Text = String.Empty
        ElseIf MyBase.Text = My.Resources.Localization.IndeterminateCharacter Then
        Else
            If MyBase.Text = String.Empty Then
                MyBase.Text = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NativeDigits(0)
            Else
                Try
                    ' Reparsing and writing back normalises the text, for example "007.50" becomes
                    ' "7.5" with a "." separator; without RemoveLeadingZeroes the parse only
                    ' checks the text, and unparsable text becomes zero in the Catch.
                    If bRemoveLeadingZeroes Then
                        MyBase.Text = CDbl(MyBase.Text)
                    Else
                        Dim dValue As Double = CDbl(MyBase.Text)
                    End If
                Catch
                    MyBase.Text = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NativeDigits(0)
                End Try
            End If
        End If

        ' The placeholder comes back only if one is set and enabled, and it also makes Text read
        ' as empty.
        If MyBase.Text = String.Empty AndAlso sPlaceholder <> String.Empty And bUsePlaceholder Then
            MyBase.Text = sPlaceholder
            bPlaceholderValue = True
            Me.ForeColor = Color.Gray
        End If

        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ' Read through Text, so a shown placeholder is captured as blank, and restored by RevertOnBlank.
        sOriginal = Me.Text
        If bPlaceholderValue Then
            bPlaceholderValue = False
            MyBase.Text = String.Empty
        End If
        Me.ForeColor = Color.Black
        MyBase.OnGotFocus(e)
    End Sub

    ''' <summary>
    ''' Clamps the typed number into the Minimum to Maximum range; setting the base text here
    ''' re-enters it through OnTextChanged, but the new value is then in range. Anything that throws
    ''' is undone with Undo.
    ''' </summary>
    Protected Sub ValidateValue(Optional ByVal bAcceptTemporaryValues As Boolean = False)

        Dim d As Double

        Try
            If MyBase.Text = String.Empty Then
                d = 0
            Else
                Try
                    d = CDbl(MyBase.Text)
                Catch ex As Exception
                    d = 0
                End Try
            End If
            ' Blank text is left for OnLostFocus to handle.
            If Trim(MyBase.Text) = String.Empty Then Exit Sub
            ' A lone decimal separator becomes a leading zero plus the separator, with the caret
            ' at the end so typing continues after it.
            If Trim(MyBase.Text) = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator Then
                MyBase.Text = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NativeDigits(0) + Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Me.SelectionStart = Me.TextLength
                Exit Sub
            End If
            If d > dMax Then
                MyBase.Text = CStr(dMax)
                Me.SelectionStart = Me.TextLength
            Else
                If d < dMin Then
                    ' With temporary values accepted, a positive number below a positive Minimum
                    ' is kept while typing. Example: with Minimum 10, typing "1" is kept because
                    ' it can still become "15".
                    If bAcceptTemporaryValues AndAlso dMin > 0 AndAlso Val(MyBase.Text) > 0 Then Exit Sub
                    MyBase.Text = CStr(dMin)
                    Me.SelectionStart = Me.TextLength
                End If
            End If
        Catch
            Me.Undo()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True to suppress the key. Enter is never suppressed here. The decimal separator is
    ''' cached in a Static variable on the first call from the current culture and shared by every
    ''' instance.
    ''' </summary>
    Public Shared Function NumbersOnly(Sender As TextBox, ByVal pstrChar As Char, ByVal Min As Double, ByVal Max As Double, ByVal AllowDecimal As Boolean) As Boolean

        If Asc(pstrChar) = 13 Then Return False

        Dim iSeparatorPos As Integer

        Static sDecimalSeparator As String = String.Empty

        If sDecimalSeparator = String.Empty Then
            sDecimalSeparator = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        End If

        ' Text that is not a number, other than a lone minus sign, is fully selected so the next
        ' accepted key replaces it.
        If Not IsNumeric(Sender.Text) AndAlso Trim(Sender.Text) <> Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NegativeSign Then
            Sender.SelectionStart = 0
            Sender.SelectionLength = Sender.Text.Length
        End If

        Dim iSelStart As Integer = Sender.SelectionStart
        Dim iSelLength As Integer = Sender.SelectionLength

        ' Sign keys are always suppressed; when Min is negative they toggle a leading minus
        ' instead. Example: "12" with the caret at 2 becomes "-12" with the caret at 3.
        If Convert.ToString(pstrChar) = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NegativeSign _
            OrElse Convert.ToString(pstrChar) = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.PositiveSign Then

            If Min < 0 Then
                If Not Sender.Text.StartsWith(Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NegativeSign) Then
                    Sender.Text = Sender.Text.Insert(0, Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NegativeSign)
                    iSelStart += 1
                Else
                    Sender.Text = Sender.Text.Remove(0, 1)
                    iSelStart -= 1
                End If

                ' Removing the sign with the caret at 0 gives -1, so the selection is not
                ' restored.
                If iSelStart = -1 Then
                    Return True
                Else
                    Sender.SelectionStart = iSelStart
                    Sender.SelectionLength = iSelLength
                    Return True
                End If
            Else
                Return True
            End If

        Else
            ' A caret before a leading minus is moved after it, so digits are never typed in front
            ' of the sign.
            If Sender.Text.StartsWith(Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NegativeSign) Then
                If iSelStart = 0 AndAlso iSelLength = 0 Then
                    Sender.SelectionStart = 1
                End If
            End If

            ' A separator is suppressed when decimals are off or the text already holds one.
            If Convert.ToString(pstrChar) = sDecimalSeparator Then
                If Not AllowDecimal Then Return True
                iSeparatorPos = InStr(Sender.Text, sDecimalSeparator)
                If iSeparatorPos <> 0 Then Return True
                Return False
            Else
                ' Backspace passes; any other key passes only if it is a digit.
                If CType(pstrChar, String) <> vbBack Then
                    Return IIf(IsNumeric(pstrChar), False, True)
                Else
                    Return False
                End If
            End If
        End If
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Suppressed keys never reach the base handler or the KeyPress event.
        e.Handled = NumbersOnly(Me, e.KeyChar, dMin, dMax, bDecimal)
        If Not e.Handled Then MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnLeave(e As EventArgs)
        MyBase.OnLeave(e)
    End Sub

#End Region

End Class
