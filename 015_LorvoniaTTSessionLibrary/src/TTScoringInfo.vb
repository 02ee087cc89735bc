''' <summary> Contains the scoring information for this Question. </summary>
Public Class TTScoringInfo

    ''' <summary>
    ''' Owning question. Each setter calls its Parent.RaiseQuestionChanged when a value actually
    ''' changes, so it must have a parent.
    ''' </summary>
    Private _question As TTQuestion
    ''' <summary>
    ''' Default point values of 100 for correct and 0 for incorrect. TTAnswer.Points returns these
    ''' for answers that are not overridden.
    ''' </summary>
    Private _correct As Double = 100
    Private _incorrect As Double = 0
    Private _speedscoring As Boolean = False 'holds value of whether session questions should generate points based speed of selection

    'columns for keywords in mixed keyword/choice answers
    Private _keywordValueType As TTValueType = TTValueType.NoValue
    Private _keywordValue As Double = 100 '100 is na flag for when it is not valid

    Public Property Correct() As Double
        Get
            Return _correct
        End Get
        Set(ByVal value As Double)
            ' Assigning the current value returns early without notifying. Every property in this
            ' class follows that pattern.
            If value = _correct Then Return

            _correct = value
            _question.Parent.RaiseQuestionChanged(_question)
        End Set
    End Property

    Public Property Incorrect() As Double
        Get
            Return _incorrect
        End Get
        Set(ByVal value As Double)
            If value = _incorrect Then Return

            _incorrect = value
            _question.Parent.RaiseQuestionChanged(_question)
        End Set
    End Property

    Public Property SpeedScoring() As Boolean
        Get
            Return _speedscoring
        End Get
        Set(ByVal value As Boolean)
            If value = _speedscoring Then Return

            _speedscoring = value
            _question.Parent.RaiseQuestionChanged(_question)
        End Set
    End Property

    Public Property KeywordValueType() As TTValueType
        Get
            Return _keywordValueType
        End Get
        Set(ByVal value As TTValueType)
            If value = _keywordValueType Then Return

            _keywordValueType = value
            _question.Parent.RaiseQuestionChanged(_question)
        End Set
    End Property

    Public Property KeywordValue() As Double
        Get
            Return _keywordValue
        End Get
        Set(ByVal value As Double)
            If value = _keywordValue Then Return

            _keywordValue = value
            _question.Parent.RaiseQuestionChanged(_question)
        End Set
    End Property

    ''' <summary>
    ''' The question is stored, not validated. Its Parent is only dereferenced when a setter changes
    ''' a value.
    ''' </summary>
    Public Sub New(ByVal question As TTQuestion)
        _question = question
    End Sub

End Class
