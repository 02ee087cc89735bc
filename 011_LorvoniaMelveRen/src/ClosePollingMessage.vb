''' <summary>
''' Sends a REVIEW-type request to /sessionApi/review that carries only the session id, and sets
''' DisconnectOnFailure so a failed send is flagged for disconnect.
''' </summary>
Class ClosePollingMessage
    Inherits TurningCommMessage

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.REVIEW
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/review"
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property


    Public Sub New(sessionId As String)
        MyBase.New(sessionId)
    End Sub

End Class
