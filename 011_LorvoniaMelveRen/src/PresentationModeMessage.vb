''' <summary>
''' Tells the session that polling is closed, with type POLLING_CLOSED, through
''' /sessionApi/pollingClosed. The message defaults to the localized polling-closed text.
''' </summary>
Class PresentationModeMessage
    Inherits TurningCommMessage

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.POLLING_CLOSED
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/pollingClosed"
        End Get
    End Property


    Public Sub New(sessionId As String, text As String)
        MyBase.New(sessionId)
        Me.message = My.Resources.Localization.ResponseWare_PollingClosedMessage
        ' The default survives only when text is Nothing; an empty string replaces it.
        If (text IsNot Nothing) Then
            Me.message = text
        End If
    End Sub
    Public message As String


End Class
