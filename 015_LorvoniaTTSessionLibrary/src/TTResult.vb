''' <summary>
''' Holds one named result with a numeric count, an optional bullet label, a value type and a key,
''' plus a nested comparer that sorts lists of results by count, largest first.
''' </summary>
Public Class TTResult

    Public Class TTResultComparer
        Implements IComparer(Of TTResult)
        ''' <summary>
        ''' Orders by Count, highest first. Equal counts fall back to StrComp on Name.
        ''' </summary>
        Public Function Compare(x As TTResult, y As TTResult) As Integer Implements IComparer(Of TTResult).Compare
            ' Both arguments must be non-null; for example, counts 5 and 3 return -1, so the 5
            ' sorts ahead.
            If x.Count > y.Count Then Return -1
            If x.Count < y.Count Then Return 1
            ' With no compare argument, StrComp follows the project's Option Compare setting.
            Return StrComp(x.Name, y.Name)
        End Function
    End Class

    Public Property Name As String = String.Empty
    Public Property Bullet As String = Nothing
    Public Property SecondaryName As String = String.Empty
    Public Count As Double = 0
    Private _ValueType As TTValueType = TTValueType.NoValue
    Private _Key As String = String.Empty
    ''' <summary>
    ''' The constructor never creates this list, so callers must assign one before adding responses.
    ''' </summary>
    Public PointResponses As List(Of PointResponse) = Nothing
    Public Property ValueType As TTValueType
        Get
            Return _ValueType
        End Get
        Set(value As TTValueType)
            _ValueType = value
        End Set
    End Property
    Public Property Key As String
        Get
            Return _Key
        End Get
        Set(value As String)
            _Key = value
        End Set
    End Property
    Public Sub New(sName As String, Optional sBullet As String = Nothing, Optional dCount As Double = 0)
        Name = sName
        ' When no bullet is given, the bullet is the name.
        If sBullet Is Nothing Then
            ' For example, New("Yes") gives Bullet "Yes" and Count 0.
            Bullet = Name
        Else
            Bullet = sBullet
        End If
        Count = dCount
    End Sub

End Class
