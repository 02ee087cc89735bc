''' <summary>
''' Plain data classes describing a test's versions, each version mapping carrying a name, guid,
''' version id and question ids.
''' </summary>
Public Class TestMappings
    Public versions As List(Of VersionMapping)
End Class

Public Class VersionMapping
    Public name As String
    Public guid As String
    Public versionId As String
    ''' <summary>
    ''' id and questionIds are aliases, so reading or writing either one uses versionId or ids
    ''' directly.
    ''' </summary>
    Public Property id As String
        Get
            Return versionId
        End Get
        Set
            versionId = value
        End Set
    End Property
    Public ids As List(Of String)
    Public Property questionIds As List(Of String)
        Get
            Return ids
        End Get
        Set(value As List(Of String))
            ids = value
        End Set
    End Property
End Class
