' Provides extension methods that let callers read and edit multiple-choice details through the
' general question and results types. Each question helper checks whether the base question type
' is SingleResponse, casts to the multiple-choice type and forwards the call. Any other type gets
' a fixed default (0, Nothing, False or ALPHA_UPPER), or, for RemoveAnswer, no change. Denominator
' picks which count in a results object a chart divides by.
Imports Lorvonia.TTSessionLibrary

Module TTQuestionExtensions

    <Runtime.CompilerServices.Extension()> _
    Public Function AnswerCount(oQuestion As TTQuestion) As Integer

        ' Precondition: a SingleResponse question must really be a MultiChoiceQuestion, or
        ' DirectCast throws InvalidCastException.
        If oQuestion.BaseQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
            Dim oMCQ As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
            Return oMCQ.AnswerCount
        Else
            ' Returning Nothing from an Integer function gives 0.
            Return Nothing
        End If

    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Answers(oQuestion As ITTQuestion, Index As Integer) As TTAnswer
        ' Reads the type through Base because the parameter is the interface, then casts to the
        ' interface form of a multiple-choice question.
        If oQuestion.Base.BaseQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
            Dim oMCQ As ITTMultiChoiceQuestion = DirectCast(oQuestion, ITTMultiChoiceQuestion)
            Return oMCQ.Answers(Index)
        Else
            Return Nothing
        End If

    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function Answers(oQuestion As TTQuestion) As IEnumerable(Of TTAnswer)
        If oQuestion.BaseQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
            Dim oMCQ As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
            Return oMCQ.Answers
        Else
            ' For other question types callers get Nothing, not an empty sequence, and must check
            ' for it.
            Return Nothing
        End If
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Sub RemoveAnswer(oQuestion As TTQuestion, Index As Integer)
        If oQuestion.BaseQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
            Dim oMCQ As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
            ' Other question types are left unchanged and raise no error.
            oMCQ.RemoveAnswer(Index)

        End If
    End Sub
    <Runtime.CompilerServices.Extension()> _
    Public Function ResponseLimit(oQuestion As TTQuestion) As Integer
        If oQuestion.BaseQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
            Dim oMCQ As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
            Return oMCQ.ResponseLimit
        Else
            ' Gives 0 for question types that are not SingleResponse.
            Return Nothing
        End If
    End Function
        <Runtime.CompilerServices.Extension()> _
    Public Function AllowDuplicates(oQuestion As TTQuestion) As Boolean
        If oQuestion.BaseQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
            Dim oMCQ As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
            Return oMCQ.AllowDuplicates
        Else
            Return False
        End If
    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function BulletStyle(oQuestion As TTQuestion) As TTBulletStyle
        If oQuestion.BaseQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
            Dim oMCQ As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
            Return oMCQ.BulletStyle
        Else
            ' Non-multiple-choice questions report ALPHA_UPPER.
            Return TTBulletStyle.ALPHA_UPPER
        End If
    End Function

    ''' <summary>
    ''' Maps the chart's divisor choice to the matching count in the results; a value outside the
    ''' three cases returns 0, the Integer default.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function Denominator(oResults As TTResults, responseDivisor As TTChart.ITTChartSettings.TTResponseDivisor) As Integer
        Select Case responseDivisor
            Case TTChart.ITTChartSettings.TTResponseDivisor.Respondents
                Return oResults.Responders
            Case TTChart.ITTChartSettings.TTResponseDivisor.Responses
                Return oResults.Responses
            Case TTChart.ITTChartSettings.TTResponseDivisor.Participants
                Return oResults.Participants
        End Select
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function HighestResponse(oResults As TTResults) As Integer

    End Function
End Module
