''' <summary>
''' Participant event carrying device details and a list of name/value fields. GetValue returns the
''' value of the first field whose name matches, or Nothing when the list is absent, empty or has no
''' match. BuildParticipantInformation calls it with the FIRST_NAME, LAST_NAME, EMAIL and USER_ID
''' keys and adds the inherited device id to fill a ParticipantInfo.
''' </summary>
Class ParticipantConnectedMessage
    Inherits ParticipantEventMessage
    Public Const FIRST_NAME As String = "FIRST_NAME"
    Public Const LAST_NAME As String = "LAST_NAME"
    Public Const USER_ID As String = "USER_ID"
    Public Const EMAIL As String = "EMAIL"
    Public deviceType As String
    Public deviceOsVersion As String
    Public appVersion As String
    Friend Class Field
        Public name As String
        Public value As String
    End Class
    Public fields As List(Of Field)

    Public Function GetValue(name As String) As String

        If fields Is Nothing OrElse fields.Count = 0 Then Return Nothing

        For Each f In fields
            If f.name = name Then Return f.value
        Next
        Return Nothing
    End Function

    Public Function BuildParticipantInformation() As ParticipantInfo
        Dim pInfo = New ParticipantInfo With {
            .deviceId = Me.deviceId,
            .firstName = Me.GetValue(FIRST_NAME),
            .lastName = Me.GetValue(LAST_NAME),
            .email = Me.GetValue(EMAIL),
            .userId = Me.GetValue(USER_ID)
        }
        Return pInfo

    End Function
End Class
