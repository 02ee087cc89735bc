''' <summary>
''' Moves the session to the waiting state through /sessionApi/waiting with type WAITING. The
''' message defaults to the localized waiting-room text.
''' </summary>
Class WaitingStateMessage
    Inherits TurningCommMessage

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.WAITING
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/waiting"
        End Get
    End Property


    Public Sub New(sessionid As String, text As String)
        MyBase.new(sessionid)
        message = My.Resources.Localization.ResponseWare_WaitingRoomMessage
        ' Only Nothing keeps the localized text; an empty string replaces it.
        If (text IsNot Nothing) Then
            message = text
        End If
    End Sub
    Public message As String
End Class
