' Holds the settings for one learning-management-system connection and exposes them through
' ILMSDescriptor. The settings are identity values (id, name, version, description, service),
' login credentials, a URL and a few behaviour flags. Each property reads and writes its own
' private field with no checks, so any value, including Nothing, is stored and returned as given.
' The constructor fills only the identity fields. Credentials, URL and language stay Nothing, and
' the flags stay False until set, except ShowPreview, which starts True.
Imports TorleVia.LMS.API

Namespace LMS
Friend Class LMSDescriptor
    Implements TorleVia.LMS.API.ILMSDescriptor
    Private lmsName As String
    Private lmsVersion As String
    Private lmsDescription As String
    Private lmsService As String
    Private lmsId As String
    Private lmsUserName As String
    Private lmsPassword As String
    Private lmsUrl As String
    Private lmsChangeUrl As Boolean
    ''' <summary>
    ''' This is the only flag with an explicit default; the other Boolean fields start False.
    ''' </summary>
    Private lmsShowPreview As Boolean = True
    Private lmsLanguageExt As String
    Private lmsAllowInvalidSSL As Boolean

    ''' <summary>
    ''' The description and service arguments land in Description and Service. UserName, Password,
    ''' URL, LanguageID and the flags are left for the caller to set afterwards.
    ''' </summary>
    Public Sub New(lmsId As String, lmsName As String, lmsVersion As String, description As String, service As String)
        lmsDescription = description
        Me.lmsId = lmsId
        Me.lmsName = lmsName
        Me.lmsVersion = lmsVersion
        lmsService = service
    End Sub


    Public Property Description() As String Implements TorleVia.LMS.API.ILMSDescriptor.Description
        Get
            Return lmsDescription
        End Get
        Set(value As String)
            lmsDescription = value
        End Set
    End Property


    Public Property Id() As String Implements TorleVia.LMS.API.ILMSDescriptor.Id
        Get
            Return lmsId
        End Get
        Set(value As String)
            lmsId = value
        End Set
    End Property

    Public Property Service() As String Implements TorleVia.LMS.API.ILMSDescriptor.Service
        Get
            Return lmsService
        End Get
        Set(value As String)
            lmsService = value
        End Set
    End Property


    Public Property Name() As String Implements TorleVia.LMS.API.ILMSDescriptor.Name
        Get
            Return lmsName
        End Get
        Set(value As String)
            lmsName = value
        End Set
    End Property

    Public Property Version() As String Implements TorleVia.LMS.API.ILMSDescriptor.Version
        Get
            Return lmsVersion
        End Get
        Set(value As String)
            lmsVersion = value
        End Set
    End Property

    Public Property UserName() As String Implements ILMSDescriptor.UserName
        Get
            Return lmsUserName
        End Get
        Set(value As String)
            lmsUserName = value
        End Set
    End Property


    Public Property Password() As String Implements ILMSDescriptor.Password
        Get
            Return lmsPassword
        End Get
        Set(value As String)
            lmsPassword = value
        End Set
    End Property

    Public Property URL() As String Implements ILMSDescriptor.URL
        Get
            Return lmsUrl
        End Get
        Set(value As String)
            lmsUrl = value
        End Set
    End Property

    Public Property CanChangeURL() As Boolean Implements ILMSDescriptor.CanChangeURL
        Get
            Return lmsChangeUrl
        End Get
        Set(value As Boolean)
            lmsChangeUrl = value
        End Set
    End Property

    ''' <summary>
    ''' LanguageID is backed by the field lmsLanguageExt, so a search for the property name will not
    ''' find its storage.
    ''' </summary>
    Public Property LanguageID() As String Implements ILMSDescriptor.LanguageID
        Get
            Return lmsLanguageExt
        End Get
        Set(value As String)
            lmsLanguageExt = value
        End Set
    End Property

    Public Property ShowPreview() As Boolean Implements ILMSDescriptor.ShowPreview
        Get
            Return lmsShowPreview
        End Get
        Set(value As Boolean)
            lmsShowPreview = value
        End Set
    End Property


    ''' <summary>
    ''' This only records the flag; no member of this class acts on it.
    ''' </summary>
    Public Property AllowInvalidSSL() As Boolean Implements ILMSDescriptor.AllowInvalidSSL
        Get
            Return lmsAllowInvalidSSL
        End Get
        Set(value As Boolean)
            lmsAllowInvalidSSL = value
        End Set
    End Property

End Class
End Namespace
