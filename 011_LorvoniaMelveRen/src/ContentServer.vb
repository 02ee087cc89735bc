' The content store of the web response server: an image that the participants' view shows (the slide on screen) is
' uploaded for the running session, and the server answers with the URL the participants read it from.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class ContentServer

    Public Shared ReadOnly Property Instance As New ContentServer()

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Sends the image as a file part through the same request path as the other messages and returns its URL. With
    ''' uniqueName the file is stored under a name of its own, so a participant's view loads each new image rather than a
    ''' kept copy of one of the same name. A failed upload throws its ResponseWareException.
    ''' </summary>
    Public Function UploadImage(name As String, image As Byte(), uniqueName As Boolean) As String
        Dim message As New UploadImageMessage(If(uniqueName, Guid.NewGuid().ToString("N") & "-" & name, name), image)
        Dim failure As ResponseWareServer.ResponseWareException = New RWRequestObject(ResponseWareServer.GetInstance()).HandleMessage(message)
        If failure IsNot Nothing Then Throw failure
        Return message.Url
    End Function

End Class

''' <summary>
''' A multipart request: the JSON part names the file, the file part holds the image. The reply carries the image's URL.
''' </summary>
Class UploadImageMessage
    Inherits TurningCommMessage
    Public name As String
    Private ReadOnly _image As Byte()

    <JsonIgnore()>
    Public Property Url As String

    Public Sub New(name As String, image As Byte())
        MyBase.New(Nothing)
        Me.name = name
        _image = image
    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.UPLOAD_CONTENT
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return $"/instructor-polling/session/{ResponseWareServer.GetInstance().SessionId}/content/image"
        End Get
    End Property

    Public Overrides ReadOnly Property UseLegacy As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property APIVersion As String
        Get
            Return "01"
        End Get
    End Property

    Public Overrides ReadOnly Property IsMultiPartFileRequest As Boolean
        Get
            Return True
        End Get
    End Property

    <JsonIgnore()>
    Public Overrides ReadOnly Property GetMultiPartFileData As Dictionary(Of String, Byte())
        Get
            Return New Dictionary(Of String, Byte()) From {{"file", _image}}
        End Get
    End Property

    Public Overrides ReadOnly Property CanHandleBody As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' An error reply has no url, which leaves Url empty.
    ''' </summary>
    Public Overrides Sub HandleBody(body As String)
        If Not String.IsNullOrEmpty(body) Then Url = CStr(JObject.Parse(body)("url"))
    End Sub
End Class
