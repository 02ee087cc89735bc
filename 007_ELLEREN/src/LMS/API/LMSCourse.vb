' Holds one course for ILMSCourse callers as a mutable record of id, name, building id and student
' count, each read-write property backed by one private field.
Namespace LMS.API
Public Class LMSCourse
    Implements ILMSCourse
    Private iId As String
    Private iName As String
    Private iBuildingId As String
    Private iStudentCount As String

    ''' <summary>
    ''' Sets only id and name, so BuildingId and StudentCount read Nothing until assigned.
    ''' </summary>
    Public Sub New(ByVal newId As String, ByVal newName As String)
        iId = newId
        iName = newName
    End Sub

    Public Property Id() As String Implements ILMSCourse.Id
        Get
            Return iId
        End Get
        Set(ByVal value As String)
            iId = value
        End Set
    End Property

    Public Property Name() As String Implements ILMSCourse.Name
        Get
            Return iName
        End Get
        Set(ByVal value As String)
            iName = value
        End Set
    End Property

    Public Property BuildingId() As String Implements ILMSCourse.BuildingId
        Get
            Return iBuildingId
        End Get
        Set(ByVal value As String)
            iBuildingId = value
        End Set
    End Property

    ''' <summary>
    ''' The count is kept as text, with no numeric check.
    ''' </summary>
    Public Property StudentCount() As String Implements ILMSCourse.StudentCount
        Get
            Return Me.iStudentCount
        End Get
        Set(ByVal value As String)
            Me.iStudentCount = value
        End Set
    End Property
End Class
End Namespace
