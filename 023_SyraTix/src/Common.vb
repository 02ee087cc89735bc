' This part's shared helpers: right-to-left layout flag, message formatting and display text clean-up.
Module Common

    ''' <summary>Set when the user interface reads right to left; charts and menus mirror their layout.</summary>
    Public m_bRightToLeft As Boolean = False

    ''' <summary>Placeholders start at {1}: DisplayString("Question {1}", "3") gives "Question 3".</summary>
    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
        Return Message.Replace("{1}", Param1)
    End Function

    ''' <summary>
    ''' Each control character becomes one space, so the length is kept ("a" Tab "b" gives "a b").
    ''' Nothing and "" give "".
    ''' </summary>
    Public Function ReplaceSpecialChars(ByVal SpecialCharString As String) As String
        If SpecialCharString = Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder
        For I As Integer = 0 To SpecialCharString.Length - 1
            If Char.IsControl(SpecialCharString.Chars(I)) Then
                sb.Append(" ")
            Else
                sb.Append(SpecialCharString.Chars(I))
            End If
        Next
        Return sb.ToString
    End Function

End Module
