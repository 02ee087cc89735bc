''' <summary>
''' Event holding a participant's device id, message text, display name and timestamp, classified as
''' ParticipantFeedbackMessage.
''' </summary>
Class ParticipantFeedback
    Inherits TurningCommEvent

    Public deviceId As String
    Public message As String
    Public displayName As String
    Public timeStamp As DateTime

    Public Overrides ReadOnly Property GeneralType() As TurningCommEvent.MessageType
        Get
            Return TurningCommEvent.MessageType.ParticipantFeedbackMessage
        End Get
    End Property

End Class
