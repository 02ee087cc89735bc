' An entry of the content tree (TTDirectoryListing): a folder, a question list or a presentation file.
Public Class SelectionInfo
    Public Enum eQuestionView
        None
        DirectoryOverview
        QuestionListOverview
        PPTFileOverview
    End Enum

    Public Property Name As String = ""
    Public Property ParentDirectory As String = ""
    Public Property IsDirectory As Boolean
    Public Property IsPPTFile As Boolean
    Public Property IsReadOnly As Boolean
    Public Property Children As New MySelectionList

    Private _path As String = Nothing
    ''' <summary>Full path; when not set it is made from the parent folder and the name (a question list gets .tpqx).</summary>
    Public Property Path As String
        Get
            If _path IsNot Nothing Then Return _path
            Return ParentDirectory.TrimEnd("\"c) & "\" & Name & If(IsDirectory OrElse IsPPTFile, "", ".tpqx")
        End Get
        Set(ByVal value As String)
            _path = value
        End Set
    End Property

    Public ReadOnly Property QuestionView As eQuestionView
        Get
            If IsDirectory Then Return eQuestionView.DirectoryOverview
            If IsPPTFile Then Return eQuestionView.PPTFileOverview
            Return eQuestionView.QuestionListOverview
        End Get
    End Property

    ''' <summary>Same entry: same kind, same folder and same name (case does not matter).</summary>
    Public Function SameAs(ByVal other As SelectionInfo) As Boolean
        Return other IsNot Nothing AndAlso other.IsDirectory = IsDirectory AndAlso other.IsPPTFile = IsPPTFile AndAlso
            String.Equals(other.Name, Name, StringComparison.OrdinalIgnoreCase) AndAlso
            String.Equals(other.ParentDirectory.TrimEnd("\"c), ParentDirectory.TrimEnd("\"c), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>The entries of one level of the content tree.</summary>
Public Class MySelectionList
    Inherits List(Of SelectionInfo)
End Class
