''' <summary>
''' Shared, stateless string helpers: trimming leading zeros from identifier-like strings, printing
''' a GUID compactly, and filling numbered {1} to {3} placeholders in message text.
''' </summary>
Module Common
    Public Function LTrimZeros(ByVal CurString As String) As String

        If CurString Is Nothing Then
            LTrimZeros = Nothing
        ElseIf IsNumeric(CurString) AndAlso CurString.IndexOf("e", StringComparison.OrdinalIgnoreCase) = -1 AndAlso Replace(CurString, "0", "") = "" Then
            LTrimZeros = CurString.ToUpper
        Else
            Dim iLoop As Integer
            ' Keeps everything from the first non-zero character, upper-cased, so "007ab" gives
            ' "7AB". Exit For leaves iLoop below Length.
            For iLoop = 0 To CurString.Length - 1
                If CurString.Substring(iLoop, 1) <> "0" Then
                    LTrimZeros = CurString.Substring(iLoop).ToUpper
                    Exit For
                End If
            Next
            ' iLoop reaches Length only when the loop ran to the end without finding a non-zero
            ' character, which in this branch means the empty string.
            If iLoop >= CurString.Length Then
                LTrimZeros = ""
            End If
        End If

    End Function

    Public Function ShowGUID(ByVal oGUID As Guid) As String
        ' Gives the 32 hex digits with no dashes, in upper case.
        Return oGUID.ToString().Replace("-", "").ToUpper()
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
        Return Message.Replace("{1}", Param1)
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String) As String
        ' {1} is replaced before {2}, so a "{2}" inside Param1 is itself substituted.
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2)
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String) As String
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3)
    End Function
End Module
