''' <summary>
''' Sends an END_TEST request to /sessionApi/finishSelfPacedPolling, carrying a message that
''' defaults to the localized end-test text and is replaced by any non-Nothing caller text.
''' </summary>
Class EndTestMessage
    Inherits TurningCommMessage


    Public Sub New(sessionId As String, text As String)
        MyBase.New(sessionId)
        message = My.Resources.Localization.ResponseWare_EndTestMessage
        ' Only Nothing keeps the default, so an empty string replaces the localized text.
        If (text IsNot Nothing) Then
            message = text
        End If
    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SP_END_TEST
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/finishSelfPacedPolling"
        End Get
    End Property

    Public message As String

End Class
