' Uploads HTML content items to /sessionApi/uploadHtml. It keeps the base DisconnectOnFailure of
' False. Callers add Content entries to questions, and each entry holds one HTML string and a list
' of uuids.
Imports System.Collections.Generic

Class UploadContentMessage
    Inherits TurningCommMessage
    Public questions As List(Of Content)


    Public Sub New(sessionId As String)
        MyBase.new(sessionId)
        questions = New List(Of Content)
    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.UPLOAD_CONTENT
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/uploadHtml"
        End Get
    End Property

End Class

Class Content

    ''' <summary>
    ''' uuids starts empty and is never filled here; only the HTML comes from the constructor.
    ''' </summary>
    Public Sub New(content As String)
        Me.uuids = New List(Of String)
        html = content
    End Sub

    Public uuids As List(Of String)
    Public html As String
End Class
