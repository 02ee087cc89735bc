''' <summary>
''' Removes leading zeros from a value and uppercases it, and fills numbered placeholders {1} to {3}
''' in a message by plain text replacement.
''' </summary>
Module Common

  Public Function LTrimZeros(ByVal CurString As String) As String
    If CurString Is Nothing Then Return Nothing

    ' A numeric string made only of zeros is kept whole, so "000" stays "000" instead of becoming
    ' empty, while "0042" falls through to become "42".
    If IsNumeric(CurString) AndAlso CurString.IndexOf("e", StringComparison.OrdinalIgnoreCase) = -1 AndAlso Replace(CurString, "0", "") = "" Then
      Return CurString.ToUpper()
    End If

    For i As Integer = 0 To CurString.Length - 1
      If CurString.Substring(i, 1) <> "0" Then
        Return CurString.Substring(i).ToUpper()
      End If
    Next i

    ' Reached only for an empty string.
    Return ""
  End Function


  Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
    Return Message.Replace("{1}", Param1)
  End Function

  Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String) As String
    ' Replacements run in order, so a "{2}" inside Param1 is replaced too.
    Return Message.Replace("{1}", Param1).Replace("{2}", Param2)
  End Function

  Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String) As String
    Return Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3)
  End Function

End Module
