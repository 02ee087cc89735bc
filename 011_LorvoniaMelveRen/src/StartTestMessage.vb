''' <summary>
''' Starts a self-paced test through /sessionApi/selfPacedStart, carrying the end message and the
''' late-join message. Neither has a localized default, so Nothing values stay Nothing.
''' </summary>
Public Class StartTestMessage
    Inherits TurningCommMessage

    Public Sub New(sessionId As String, endingMessage As String, lateJoiningMessage As String)
        MyBase.New(sessionId)
        endMessage = endingMessage
        lateJoinMessage = lateJoiningMessage
    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SP_START_TEST
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/selfPacedStart"
        End Get
    End Property


    Public endMessage As String
    Public lateJoinMessage As String
End Class
