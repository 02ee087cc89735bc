''' <summary>
''' Event carrying an id and a message count (default zero), classified under the General message
''' type.
''' </summary>
Class BundleAckEvent
    Inherits TurningCommEvent

    Public id As String
    Public numberOfMessages As Integer = 0
    Public Overrides ReadOnly Property GeneralType() As TurningCommEvent.MessageType
        Get
            Return TurningCommEvent.MessageType.General
        End Get
    End Property

End Class
