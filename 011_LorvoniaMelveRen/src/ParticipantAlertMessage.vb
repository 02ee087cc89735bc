''' <summary>
''' Session-scoped message carrying a list of per-device alert texts. It reports the
''' PARTICIPANT_ALERTS type and the /messageApi/participantAlert path, and returns True for
''' RaiseErrorOnFailure. The alerts list starts empty, and callers append ParticipantAlert entries,
''' each pairing a device id with its message text.
''' </summary>
Class ParticipantAlertMessage : Inherits TurningCommMessage

    Public Sub New(sessionId As String)
        MyBase.New(sessionId)
    End Sub
    Public Overrides ReadOnly Property type As String
        Get
            Return PARTICIPANT_ALERTS
        End Get
    End Property

    Public Overrides ReadOnly Property RaiseErrorOnFailure As Boolean
        Get
            Return True ' at least for now
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/messageApi/participantAlert"
        End Get
    End Property
    Public alerts As List(Of ParticipantAlert) = New List(Of ParticipantAlert)
    Public Class ParticipantAlert
        Public Sub New(receipiant As String, text As String)
            deviceId = receipiant
            message = text
        End Sub
        Public deviceId As String
        Public message As String
    End Class
End Class
