' Extension methods that expose multiple-choice members on any question. Each one checks the base
' question type and casts only single-response questions to the multiple-choice type. Other
' questions get a neutral default: 0, Nothing, False or NUMERIC.
Imports Lorvonia.TTSessionLibrary

Module TTQuestionExtensions
    ''' <summary>
    ''' Any other type reports 0. A Nothing question throws NullReferenceException when
    ''' BaseQuestionType is read.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AnswerCount(ByVal oQuestion As TTQuestion) As Integer
        If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            Return CType(oQuestion, MultiChoiceQuestion).AnswerCount
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Takes the ITTQuestion interface, so it checks the type through Base and casts to the
    ''' multiple-choice interface, not the concrete class.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Answers(ByVal oQuestion As ITTQuestion, ByVal Index As Integer) As TTAnswer
        If oQuestion.Base.BaseQuestionType = TTQuestionType.SingleResponse Then
            Return CType(oQuestion, ITTMultiChoiceQuestion).Answers(Index)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing rather than an empty sequence for other types, so test for Nothing before
    ''' iterating.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Answers(ByVal oQuestion As TTQuestion) As IEnumerable(Of TTAnswer)
        If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            Return CType(oQuestion, MultiChoiceQuestion).Answers
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Does nothing for questions that are not single-response.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub RemoveAnswer(ByVal oQuestion As TTQuestion, ByVal Index As Integer)
        If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            CType(oQuestion, MultiChoiceQuestion).RemoveAnswer(Index)
        End If
    End Sub
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ResponseLimit(ByVal oQuestion As TTQuestion) As Integer
        If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            Return CType(oQuestion, MultiChoiceQuestion).ResponseLimit
        Else
            Return 0
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AllowDuplicates(ByVal oQuestion As TTQuestion) As Boolean
        ' Essay is tested first, and against TPQuestionType rather than BaseQuestionType, so
        ' essays always allow duplicates.
        If oQuestion.TPQuestionType = TTQuestionType.Essay Then
            Return True
        ElseIf oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            Return CType(oQuestion, MultiChoiceQuestion).AllowDuplicates
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns TTBulletStyle.NUMERIC for a question that is not multiple-choice.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function BulletStyle(ByVal oQuestion As TTQuestion) As TTBulletStyle
        If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            Return CType(oQuestion, MultiChoiceQuestion).BulletStyle
        Else
            Return TTBulletStyle.NUMERIC
        End If
    End Function
End Module
