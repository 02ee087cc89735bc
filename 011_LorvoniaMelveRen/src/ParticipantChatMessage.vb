''' <summary>
''' Sends presenter text to one device through /messageApi/presenterToParticipant. It sets
''' RaiseErrorOnFailure and keeps the base DisconnectOnFailure of False.
''' </summary>
Public Class ParticipantChatMessage
    Inherits TurningCommMessage

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.PARTICIPANT_CHAT_MESSAGE
        End Get
    End Property

    Public Overrides ReadOnly Property RaiseErrorOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/messageApi/presenterToParticipant"
        End Get
    End Property

    ''' <summary>
    ''' The destination is stored as deviceId next to message. Neither value is checked, so Nothing
    ''' is passed through unchanged.
    ''' </summary>
    Public Sub New(sessionId As String, destination As String, text As String)
        MyBase.New(sessionId)
        deviceId = destination
        message = text
    End Sub
    Public message As String
    Public deviceId As String

End Class
