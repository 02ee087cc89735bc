' The question list a question belongs to and a multiple-choice answer by index, read through the question interfaces.
Imports Lorvonia.TTSessionLibrary

Module TTQuestionExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function Parent(ByVal oQuestion As ITTQuestion) As ITTQuestionList
        If TypeOf oQuestion Is TTVersionedQuestion Then Return CType(oQuestion, TTVersionedQuestion).Parent
        Return oQuestion.Base.Parent
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Answers(ByVal oQuestion As ITTMultiChoiceQuestion, ByVal Index As Integer) As TTAnswer
        If TypeOf oQuestion Is TTVersionedMultiChoiceQuestion Then Return CType(oQuestion, TTVersionedMultiChoiceQuestion).Answers(Index)
        Return oQuestion.MultichoiceBase.Answers(Index)
    End Function
End Module
