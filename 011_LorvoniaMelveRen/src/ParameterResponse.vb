''' <summary>
''' Event holding a device id, a field id and a value, classified under the Parameter message type
''' (1000).
''' </summary>
Class ParameterResponse
    Inherits TurningCommEvent


    Public deviceId As String
    Public fieldId As String
    Public value As String

    Public Overrides ReadOnly Property GeneralType() As TurningCommEvent.MessageType
        Get
            Return TurningCommEvent.MessageType.Parameter
        End Get
    End Property
End Class
