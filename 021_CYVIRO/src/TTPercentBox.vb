Imports System.Windows.Forms

''' <summary>
''' Code basically copied from and updated from TTNumericCombo to work on a textbox.
'''   - No decimal point ability, always integer values
''' </summary>
''' <remarks></remarks>
Public Class TTPercentBox
  Inherits TextBox

  Private dMin As Double = 0
  Private dMax As Double = 100

#Region " Properties "

  ''' <summary>
  ''' Get or set the minimum value allowed
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <System.ComponentModel.Category("TT Settings")> _
  <System.ComponentModel.Description("Minimum Value allowed")> _
  <System.ComponentModel.DefaultValue(0)> _
  Public Property Minimum() As Double
    Get
      Return Me.dMin
    End Get
    Set(ByVal Value As Double)
      ' Ignored when above the current maximum, so Minimum never exceeds Maxiumum; when raising
      ' both, set Maxiumum first.
      If (Value <= Me.dMax) Then Me.dMin = Value
    End Set
  End Property

  ''' <summary>
  ''' Get or Set the Maximum value allowed
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <System.ComponentModel.Category("TT Settings")> _
  <System.ComponentModel.Description("Maximum Value Allowed")> _
  <System.ComponentModel.DefaultValue(100)> _
  Public Property Maxiumum() As Double
    Get
      Return Me.dMax
    End Get
    Set(ByVal Value As Double)
      ' Ignored when below the current minimum; when lowering both, set Minimum first.
      If (Value >= Me.dMin) Then Me.dMax = Value
    End Set
  End Property

#End Region

#Region " Methods "

  Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
    'If the textbox is empty, then default to 0.
    If Me.Text = String.Empty Then
      ' Setting Text re-enters this method, which now sees "0" and stops; selecting all lets the
      ' next digit replace the zero.
      Me.Text = 0
      Me.SelectAll()
    End If
    MyBase.OnTextChanged(e)
  End Sub
  ''' <summary>
  ''' Override the key down method to allow us to first confirm the keypress is actually a number
  ''' and then to handle and increments up or down by 1 and deals with the up and down arrow keys
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    ' AndAlso binds tighter than OrElse, so this accepts either the top-row digit range or the
    ' numpad range.
    If e.KeyCode >= Windows.Forms.Keys.D0 AndAlso e.KeyCode <= Windows.Forms.Keys.D9 OrElse _
       e.KeyCode >= Windows.Forms.Keys.NumPad0 AndAlso e.KeyCode <= Windows.Forms.Keys.NumPad9 Then
      ' Digits with Ctrl or Alt jump past MyBase.OnKeyDown, so KeyDown handlers never see them.
      If e.Control OrElse e.Alt Then GoTo SetInvalidCharacter
      MyBase.OnKeyDown(e)
    ElseIf e.KeyCode = Windows.Forms.Keys.Home Then
      GoTo SetInvalidCharacter
    ElseIf e.KeyCode = Windows.Forms.Keys.PageUp Then 'Used as though up key for general consistency between Percent and Numeric combo boxes
      ' Val reads the leading number, e.g. "45" becomes "55".
      Me.Text = Val(Me.Text) + 10
      Me.SelectAll()
    ElseIf e.KeyCode = Windows.Forms.Keys.PageDown Then 'Used as though down key for general consistency between Percent and Numeric combo boxes
      Me.Text = Val(Me.Text) - 10
      Me.SelectAll()
    ElseIf e.KeyCode = Windows.Forms.Keys.Delete Then
      Me.Text = 0
      Me.SelectAll()
    ElseIf e.KeyCode = Windows.Forms.Keys.Tab Then
      MyBase.OnKeyDown(e)
    ElseIf e.KeyCode = Keys.Up Then
      Me.Text = Val(Me.Text) + 1
      Me.SelectAll()
    ElseIf e.KeyCode = Keys.Down Then
      Me.Text = Val(Me.Text) - 1
      Me.SelectAll()
    ElseIf e.KeyCode = Keys.Left Then
      Me.Text = Val(Me.Text) - 10
      Me.SelectAll()
    ElseIf e.KeyCode = Keys.Right Then
      Me.Text = Val(Me.Text) + 10
      Me.SelectAll()
    ElseIf e.KeyCode <> Windows.Forms.Keys.End AndAlso e.KeyCode <> Windows.Forms.Keys.Home Then
      ' Numpad plus strips a leading minus only while Maxiumum is non-negative; numpad minus
      ' inserts one only while Minimum is zero or less.
      If e.KeyCode = Keys.Add AndAlso Me.Maxiumum >= 0 AndAlso Me.Text.StartsWith("-") Then
        Me.SelectionStart = 0
        Me.SelectionLength = 1
        Me.SelectedText = String.Empty
      ElseIf e.KeyCode = Keys.Subtract AndAlso Me.Minimum <= 0 AndAlso Not Me.Text.StartsWith("-") Then
        Me.SelectionStart = 0
        Me.SelectionLength = 0
        Me.SelectedText = "-"
      ElseIf e.KeyCode <> Windows.Forms.Keys.Back AndAlso Not (e.Control OrElse e.Alt) Then
' Keys reaching here return without calling MyBase.OnKeyDown. Backspace and shortcuts held with
' Ctrl or Alt are not suppressed; Home still moves the caret.
SetInvalidCharacter:
        If e.KeyCode <> Windows.Forms.Keys.Home Then e.SuppressKeyPress = True
      End If
    End If
  End Sub


  Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
    MyBase.OnLeave(e)
  End Sub

#End Region

End Class
