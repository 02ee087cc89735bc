''' <summary>
''' This class will hold session counts of questions and skipped questions
''' It is used in part to share data for the WarnMixedSessions function.
''' </summary>
Public Class QuestionTypeCounts

    ''' <summary>
    ''' Number of skipped questions per question type.
    ''' </summary>
    Private _skipped As SortedList(Of TTQuestionType, Integer)
    Private _accepted As SortedList(Of TTQuestionType, Integer)
    Private _questionCount As Integer
    ''' <summary>
    ''' Per type, a comma-separated list of the positions of skipped questions, such as "2, 5".
    ''' </summary>
    Private _skippedNumbers As SortedList(Of TTQuestionType, String)

    Public Sub New()
        _skipped = New SortedList(Of TTQuestionType, Integer)
        _accepted = New SortedList(Of TTQuestionType, Integer)
        _skippedNumbers = New SortedList(Of TTQuestionType, String)
    End Sub

    ''' <summary>
    ''' The position counter advances on both AddSkipped and AddAccepted, so each recorded number is
    ''' the question's position among all questions added. Example: AddAccepted, then AddSkipped(A)
    ''' twice, gives "2, 3" for A.
    ''' </summary>
    Public Sub AddSkipped(ByVal oType As TTQuestionType)
        _questionCount += 1
        If Not _skipped.ContainsKey(oType) Then
            _skipped.Add(oType, 1)
            _skippedNumbers.Add(oType, CStr(_questionCount))
        Else
            _skipped(oType) += 1
            _skippedNumbers(oType) &= ", " & CStr(_questionCount)
        End If
    End Sub

    Public Sub AddAccepted(ByVal oType As TTQuestionType)
        _questionCount += 1
        If Not _accepted.ContainsKey(oType) Then
            _accepted.Add(oType, 1)
        Else
            _accepted(oType) += 1
        End If
    End Sub

    ''' <summary>
    ''' Sum of accepted counts over all types; 0 when nothing has been accepted.
    ''' </summary>
    Public ReadOnly Property AllAccepted As Integer
        Get
            Dim iCount As Integer = 0
            For Each I As Integer In _accepted.Values
                iCount += I
            Next
            Return iCount
        End Get
    End Property

    Public ReadOnly Property AllSkipped As Integer
        Get
            Dim iCount As Integer = 0
            For Each I As Integer In _skipped.Values
                iCount += I
            Next
            Return iCount
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string for a type that was never skipped.
    ''' </summary>
    Default Public ReadOnly Property SkippedNumbers(ByVal oType As TTQuestionType) As String
        Get
            If _skippedNumbers.ContainsKey(oType) Then Return _skippedNumbers(oType)
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list itself, so callers that modify it change the stored counts.
    ''' </summary>
    Public ReadOnly Property Skipped() As SortedList(Of TTQuestionType, Integer)
        Get
            Return _skipped
        End Get
    End Property

    Public ReadOnly Property Accepted() As SortedList(Of TTQuestionType, Integer)
        Get
            Return _accepted
        End Get
    End Property
End Class
