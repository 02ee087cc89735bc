' Sends a slide for presentation polling with PUT, using UseLegacy False and API version "01".
' This differs from the POST defaults of the other messages. The path embeds the session id read
' from the ResponseWareServer instance. The sessionId constructor argument is not used.
Imports Newtonsoft.Json

Public Class ShowSlideMessage
    Inherits TurningCommMessage
    Public question As RWBaseSlide

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.PRESENTATION_POLLING
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            ' The session id is read from the server instance each time Uri is read, so it
            ' reflects that instance at send time, not at construction.
            Return $"/instructor-polling/session/{ResponseWareServer.GetInstance().SessionId}/presentation/polling"
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property UseLegacy As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Method As String
        Get
            Return "PUT"
        End Get
    End Property

    Public Overrides ReadOnly Property APIVersion As String
        Get
            Return "01"
        End Get
    End Property


    Public Sub New(sessionId As String, slide As RWBaseSlide)
        ' The base id is set to Nothing, so the body carries no session id; the session id travels
        ' only in the path.
        MyBase.New(Nothing)
        ' A Nothing slide leaves question as Nothing.
        If (slide IsNot Nothing) Then
            Me.question = slide
        End If
    End Sub
End Class
