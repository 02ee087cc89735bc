' The part's shared helpers, as its sister parts (010, 027) have them.
Module Common
    ''' <summary>
    ''' Placeholders start at {1}, not {0} as in String.Format. Message must not be Nothing.
    ''' </summary>
    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
        Return Message.Replace("{1}", Param1)
    End Function
End Module
