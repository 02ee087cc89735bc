''' <summary>
''' Has the same fields as ParticipantFeedback (device id, message, display name, timestamp) but is
''' classified as ParticipantMessageMessage.
''' </summary>
Class ParticipantMessageMessage
    Inherits TurningCommEvent

    Public deviceId As String
    Public message As String
    Public displayName As String
    Public timeStamp As DateTime

    Public Overrides ReadOnly Property GeneralType() As TurningCommEvent.MessageType
        Get
            Return TurningCommEvent.MessageType.ParticipantMessageMessage
        End Get
    End Property

End Class
