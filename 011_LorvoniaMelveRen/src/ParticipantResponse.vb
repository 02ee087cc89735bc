''' <summary>
''' Event holding a device id, an elapsed-time string, a list of response strings and an RWPoint,
''' classified as ResponseEventMessage.
''' </summary>
Class ParticipantResponse
    Inherits TurningCommEvent

    Public deviceId As String
    Public elapsedTime As String
    Public responses As List(Of String)
    Public pointResponse As RWPoint

    Public Overrides ReadOnly Property GeneralType() As TurningCommEvent.MessageType
        Get
            Return TurningCommEvent.MessageType.ResponseEventMessage
        End Get
    End Property
End Class
