''' <summary>
''' Sends presenter chat text to the whole session through /messageApi/presenterToSession and sets
''' RaiseErrorOnFailure. Unlike the status messages, the text has no localized fallback and is
''' stored as it is.
''' </summary>
Public Class SessionChatMessage
    Inherits TurningCommMessage

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SESSION_CHAT_MESSAGE
        End Get
    End Property

    Public Overrides ReadOnly Property RaiseErrorOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/messageApi/presenterToSession"
        End Get
    End Property


    Public Sub New(sessionId As String, text As String)
        MyBase.New(sessionId)
        Me.message = text
    End Sub
    Public message As String


End Class
