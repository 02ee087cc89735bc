' Holds one institution for ILMSInstitution callers as a mutable record of id, name and type, each
' property backed by one private field.
Namespace LMS.API
Public Class LMSInstitution
    Implements ILMSInstitution
    Private iId As String
    Private iName As String
    Private iType As String

    ''' <summary>
    ''' Argument order is id first, then name.
    ''' </summary>
    Public Sub New(ByVal newId As String, ByVal newName As String)
        iId = newId
        iName = newName
    End Sub

    ''' <summary>
    ''' Leaves all three values Nothing, so every property reads Nothing until set.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property Name() As String Implements ILMSInstitution.Name
        Get
            Return iName
        End Get
        Set(ByVal value As String)
            iName = value
        End Set
    End Property

    Public Property Id() As String Implements ILMSInstitution.Id
        Get
            Return iId
        End Get
        Set(ByVal value As String)
            iId = value
        End Set
    End Property

    Public Property Type() As String Implements ILMSInstitution.Type
        Get
            Return Me.iType
        End Get
        Set(ByVal value As String)
            Me.iType = value
        End Set
    End Property
End Class
End Namespace
