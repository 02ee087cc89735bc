''' <summary>
''' Event giving a device id and an elapsed time kept as a string, classified as
''' ClearResponseEventMessage.
''' </summary>
Class ParticipantClearResponse
    Inherits TurningCommEvent

    Public deviceId As String
    Public elapsedTime As String

    Public Overrides ReadOnly Property GeneralType() As TurningCommEvent.MessageType
        Get
            Return TurningCommEvent.MessageType.ClearResponseEventMessage
        End Get
    End Property
End Class
