' Text box that removes every character not found in ValidCharacters, both when the text changes
' and when the valid set changes; an empty set turns filtering off. ValidateText rebuilds the
' string, assigns it back and shifts the caret left by the number of characters removed.
Imports System.ComponentModel

'Inherits standard textbox but allows setting valid characters content. Any characters not listed in the
'valid characters text are pulled before update
Public Class TTRestrictedTextBox
  Inherits TextBox

  Private _ValidCharacters As String = String.Empty

  <Category("Data"), DefaultValue(""), Description("Set the valid characters that can be typed or pasted into this textbox. If left blank, all characters will be accepted.")>
  Public Property ValidCharacters() As String
    Get
      Return _ValidCharacters
    End Get
    Set(ByVal value As String)
      If _ValidCharacters <> value Then
        _ValidCharacters = value
        ValidateText()
      End If
    End Set
  End Property

  Private Sub TTRestrictedTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles Me.TextChanged
    ValidateText()
  End Sub

  Private Sub ValidateText()
    If _ValidCharacters <> String.Empty Then
      Dim line As String = Text
      Dim linePos As Integer = SelectionStart
      Dim charactersDeleted As Integer = 0
      For Each ch As Char In Text
        If _ValidCharacters.Contains(ch.ToString) = False Then
          ' IndexOf finds the character being visited, because earlier copies of it were already
          ' removed.
          line = line.Remove(line.IndexOf(ch), 1) : charactersDeleted += 1
        End If
      Next
      Text = line
      If charactersDeleted > 0 Then SelectionStart = Math.Max(0, linePos - charactersDeleted)
    End If
  End Sub
End Class
