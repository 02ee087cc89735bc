Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Combo box that takes only numeric keystrokes and pulls out-of-range text back to Minimum or
''' Maximum.
''' </summary>
Public Class TTNumericCombo
  Inherits ComboBox

  Private dMin As Double = Double.MinValue
  Private dMax As Double = Double.MaxValue
  Private bDecimal As Boolean = False
  Private bAllowNoValue As Boolean = False
  Private bValidateOnTextChange As Boolean = True
  ''' <summary>
  ''' Set just before a programmatic Text change so the next OnTextChanged is skipped, including the
  ''' base call and TextChanged event.
  ''' </summary>
  Private bIgnoreChange As Boolean = False
  ''' <summary>
  ''' Set by NumbersOnly when it toggled the sign itself, so OnKeyPress raises TextUpdate for that
  ''' change.
  ''' </summary>
  Private bRaiseTextChangeAnyway As Boolean = False

#Region " Properties "

  ''' <summary>
  ''' Get or set whether to allow decimal values
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <System.ComponentModel.Category("TT Settings")> _
  <System.ComponentModel.Description("Decimal Values allowed")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property AllowDecimal() As Boolean
    Get
      Return bDecimal
    End Get
    Set(ByVal Value As Boolean)
      bDecimal = Value
    End Set
  End Property

  <System.ComponentModel.Category("TT Settings")> _
  <System.ComponentModel.Description("Validate on Text Change")> _
  <System.ComponentModel.DefaultValue(True)> _
  Public Property ValidateOnTextChange() As Boolean
    Get
      Return bValidateOnTextChange
    End Get
    Set(ByVal Value As Boolean)
      bValidateOnTextChange = Value
    End Set
  End Property

  <System.ComponentModel.Category("TT Settings")> _
  <System.ComponentModel.Description("Minimum Value allowed")> _
  <System.ComponentModel.DefaultValue(Double.MinValue)> _
  Public Property Minimum() As Double
    Get
      Return dMin
    End Get
    Set(ByVal Value As Double)
      ' Ignored when above the current maximum; when raising both limits, set Maximum first.
      If (Value <= dMax) Then dMin = Value
    End Set
  End Property

  <System.ComponentModel.Category("TT Settings")> _
  <System.ComponentModel.Description("Maximum Value Allowed")> _
  <System.ComponentModel.DefaultValue(Double.MaxValue)> _
  Public Property Maximum() As Double
    Get
      Return dMax
    End Get
    Set(ByVal Value As Double)
      ' Ignored when below the current minimum; when lowering both limits, set Minimum first.
      If (Value >= dMin) Then dMax = Value
    End Set
  End Property

  <System.ComponentModel.Category("TT Settings")> _
  <System.ComponentModel.Description("No Value (Blank) allowed")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property AllowNoValue() As Boolean
    Get
      Return bAllowNoValue
    End Get
    Set(ByVal Value As Boolean)
      bAllowNoValue = Value
    End Set
  End Property

  Public ReadOnly Property Value() As Double
    Get
      If (IsNumeric(Me.Text)) Then
        ' Val reads the leading number, e.g. "12.5" gives 12.5; blank or non-numeric text reads as
        ' 0, so use NoValue to tell blank from zero.
        Value = Val(Me.Text)
      Else
        Value = 0
      End If
    End Get
  End Property

  Public ReadOnly Property NoValue() As Boolean
    Get
      ' Blank counts as no value only when AllowNoValue is set.
      If (bAllowNoValue AndAlso Trim(Me.Text) = String.Empty) Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property

#End Region

#Region " Methods "

  ''' <summary>
  ''' Capture the textchanged event so that we can examine the values as needed.
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
    ' The flag swallows exactly one change and then clears itself.
    If bIgnoreChange = True Then
      bIgnoreChange = False
      Exit Sub
    End If
    ' While the user is typing, only the Maximum is enforced; the Minimum is applied on leaving.
    If bValidateOnTextChange = True AndAlso (Not Me.Focused OrElse Val(Me.Text) > dMax) Then
      ValidateValue()
    End If
    MyBase.OnTextChanged(e)
  End Sub

  ''' <summary>
  ''' Capture when the control losts focus and check whether the value in the textbox is within the set range.
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
    ValidateValue()
    ' Suppresses the TextChanged raised by the reformat below.
    bIgnoreChange = True
    If Trim(Me.Text) = String.Empty AndAlso bAllowNoValue Then
      Me.Text = String.Empty
    ElseIf IsNumeric(Me.Text) Then
      ' Normalises numeric text through Val, e.g. "007" becomes "7".
      Me.Text = Val(Me.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End If
    bIgnoreChange = False
    MyBase.OnLostFocus(e)
  End Sub

  Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
    MyBase.OnResize(e)
    ' Drops any text selection after a resize, but only when unfocused, so a user's own selection
    ' survives.
    If Not Me.Focused Then
      Me.SelectionLength = 0
    End If
  End Sub

  ''' <summary>
  ''' Validate the value in the combobox and check whether it is within the Max and Min values and reset it if not.
  ''' </summary>
  ''' <remarks></remarks>
  Protected Sub ValidateValue()
    Try
      'Don't try to check the value if this is blank and we allow a blank value
      If (Trim(Me.Text) <> String.Empty) Then
        ' Blank text is skipped whatever AllowNoValue says. Out-of-range text snaps to the nearest
        ' limit, e.g. "150" with Maximum 100 becomes "100", caret at the end; the re-entered check
        ' then finds it in range.
        If Val(Me.Text) > dMax Then
          Me.Text = dMax
          Me.SelectionStart = Me.Text.ToString.Length
        ElseIf Val(Me.Text) < dMin Then
          Me.Text = dMin
          Me.SelectionStart = Me.Text.ToString.Length
        End If
      End If
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Allow the use of numbers, minus first and decimal if flagged
  ''' </summary>
  ''' <param name="pstrChar"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function NumbersOnly(ByVal pstrChar As Char) As Boolean
    ' Returns True when the key should be swallowed (e.Handled), False to let it through.
    Dim nSelectStart As Integer = Me.SelectionStart
    Dim nSelectLen As Integer = Me.SelectionLength
    bRaiseTextChangeAnyway = False
    ' Either sign key toggles a leading minus, only when Minimum is below zero; the key itself is
    ' always swallowed.
    If Convert.ToString(pstrChar) = "-" OrElse Convert.ToString(pstrChar) = "+" Then
      If Me.Minimum < 0 Then
        If Not Me.Text.StartsWith("-") Then
          Me.Text = Me.Text.Insert(0, "-")
          ' Caret shifts with the text so it stays beside the same digit.
          nSelectStart += 1
        Else
          Me.Text = Me.Text.Remove(0, 1)
          nSelectStart -= 1
        End If
        bRaiseTextChangeAnyway = True
        ' Removing the minus with the caret at 0 gives -1; the caret is then left where the Text
        ' assignment put it.
        If nSelectStart = -1 Then
          Return True
        Else
          Me.SelectionStart = nSelectStart
          Me.SelectionLength = nSelectLen
          Return True
        End If
      Else
        Return True
      End If

    Else
      'work around stupid problem that Select in text shows negative but cursor is from +ve
      If Me.Text.StartsWith("-") AndAlso nSelectStart = 0 AndAlso nSelectLen = 0 Then
        ' With a minus present, a caret at 0 is moved past it so digits land after the sign.
        Me.SelectionStart = 1
      End If

      If Convert.ToString(pstrChar) = "." Then
        ' A point is swallowed unless AllowDecimal is set and the text has none yet.
        If Not bDecimal Then 'only allow if decimal flagged true
          Return True
        Else
          If InStr(Me.Text, ".") Then
            Return True
          Else
            Return False
          End If
        End If

      Else
        ' Backspace passes; other control characters fail IsNumeric and are swallowed.
        If pstrChar = vbBack Then
          Return False
        Else
          Return IIf(IsNumeric(pstrChar), False, True)
        End If

      End If
    End If
  End Function

  ''' <summary>
  ''' Handle the keypress event and then only accept the keypress if the character is allowed.
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
    e.Handled = NumbersOnly(e.KeyChar)

    If e.Handled = False Then
      MyBase.OnKeyPress(e)
    End If
    ' Raised after the key is processed, so listeners see the sign change made by NumbersOnly.
    If bRaiseTextChangeAnyway Then MyBase.OnTextUpdate(New EventArgs)
  End Sub

  Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
    MyBase.OnLeave(e)
  End Sub

#End Region

End Class
