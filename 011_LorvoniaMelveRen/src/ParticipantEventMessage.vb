''' <summary>
''' Participant event holding a device id and a timestamp, classified as ParticipantEventMessage;
''' ParticipantConnectedMessage extends it.
''' </summary>
Class ParticipantEventMessage
    Inherits TurningCommEvent

    Public deviceId As String
    Public timeStamp As DateTime

    Public Overrides ReadOnly Property GeneralType() As TurningCommEvent.MessageType
        Get
            Return TurningCommEvent.MessageType.ParticipantEventMessage
        End Get
    End Property

End Class
