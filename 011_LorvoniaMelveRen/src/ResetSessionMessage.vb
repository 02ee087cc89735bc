''' <summary>
''' Resets the session state and disconnects on failure.
''' </summary>
Class ResetSessionMessage
    Inherits TurningCommMessage

    Public Sub New(sessionId As String, text As String)
        MyBase.New(sessionId)
        ' The default text is the closed-polling resource, and only a Nothing text replaces it.
        Me.message = My.Resources.Localization.ResponseWare_PollingClosedMessage
        If (text IsNot Nothing) Then
            Me.message = text
        End If
    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.RESET_SESSION
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/reset"
        End Get
    End Property

    Public message As String
End Class
