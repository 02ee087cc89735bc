' Uploads test versions to /sessionApi/versionUpload and writes the server's ids back onto them.
' Callers add versions with AddVersion. When the reply arrives, HandleBody reads a TestMappings
' object and assigns each returned id to the version and question at the same position.
Imports System.Collections.Generic
Imports Newtonsoft.Json

Public Class UploadTestMessage
    Inherits TurningCommMessage
    Public versions As List(Of RWTestDefinition)


    Public Sub New(sessionId As String)
        MyBase.New(sessionId)
        versions = New List(Of RWTestDefinition)
    End Sub

    ''' <summary>
    ''' Order matters, because the reply is matched to versions by index.
    ''' </summary>
    Public Sub AddVersion(test As RWTestDefinition)
        versions.Add(test)
    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SP_UPLOAD_TEST
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/versionUpload"
        End Get
    End Property

    Public Overrides ReadOnly Property CanHandleBody As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' This matching is by position only. For example, response.versions(1).ids(2) becomes the
    ''' responsewareGuid of Me.versions(1).questions(2). The reply must list no more versions, or
    ''' ids per version, than this message holds.
    ''' </summary>
    Public Overrides Sub HandleBody(body As String)
        Dim response = DirectCast(JsonConvert.DeserializeObject(body, GetType(TestMappings)), TestMappings)
        For i = 0 To response.versions.Count - 1
            Me.versions(i).responsewareGuid = response.versions(i).versionId
            For j = 0 To response.versions(i).ids.Count - 1
                Me.versions(i).questions(j).responsewareGuid = response.versions(i).ids(j)
            Next
        Next
    End Sub
End Class
