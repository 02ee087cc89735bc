''' <summary>
''' Event bundling one device's SelfPacedResponse list with a finalResponse flag (default False),
''' classified as SelfPacedResponse (1001).
''' </summary>
Class SelfPacedResponseMessage
    Inherits TurningCommEvent

    Public deviceId As String
    Public listOfResponses As List(Of SelfPacedResponse)
    Public finalResponse As Boolean = False

    Public Overrides ReadOnly Property GeneralType() As TurningCommEvent.MessageType
        Get
            Return TurningCommEvent.MessageType.SelfPacedResponse
        End Get
    End Property
End Class
