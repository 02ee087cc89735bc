' Shared state of the response sources (settings, the one response source, language entries) and packet/text helpers.
Friend Module Common
    Friend m_oSettings As ITTResponseSourceSettings
    Friend m_oResponseSource As TTResponseSource
    Friend m_oLanguageEntries As SortedList(Of String, String)

    ''' <summary>A packet is good when its device ID is hexadecimal and no text it carries holds a control character.</summary>
    Friend Function VerifyPacket(ByVal DeviceID As String, ByVal Response As String, ByVal UserInfo As String, ByVal Feedback As String) As Boolean
        If String.IsNullOrEmpty(DeviceID) OrElse Not DeviceID.All(AddressOf Uri.IsHexDigit) Then Return False
        For Each text As String In {Response, UserInfo, Feedback}
            If text IsNot Nothing AndAlso text.Any(AddressOf Char.IsControl) Then Return False
        Next
        Return True
    End Function

    Friend Function DisplayString(ByVal Message As String, ByVal Param1 As String, Optional ByVal Param2 As String = "", Optional ByVal Param3 As String = "") As String
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3)
    End Function

    ''' <summary>The digits of a licence field: " 250/" gives "250".</summary>
    Friend Function GetValue(ByVal Field As String) As String
        Return New String(Field.Where(AddressOf Char.IsDigit).ToArray())
    End Function
End Module
