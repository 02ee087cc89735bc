''' <summary>
''' Sends an alert to the whole session through /messageApi/sessionAlert and sets
''' RaiseErrorOnFailure. The text is used as given, with no localized default, so Nothing stays
''' Nothing.
''' </summary>
Public Class SessionAlertMessage
    Inherits TurningCommMessage

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SESSION_ALERT
        End Get
    End Property

    Public Overrides ReadOnly Property RaiseErrorOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/messageApi/sessionAlert"
        End Get
    End Property

    Public Sub New(sessionId As String, text As String)
        MyBase.New(sessionId)
        Me.message = text
    End Sub
    Public message As String


End Class
