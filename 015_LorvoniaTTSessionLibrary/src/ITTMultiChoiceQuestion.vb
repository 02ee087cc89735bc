' Extends the question contract for questions that hold answers: count, randomizing, grading and
' advanced points, the bullet for each answer, reordering by index, and access to the
' MultiChoiceQuestion base.
Imports System.ComponentModel

Public Interface ITTMultiChoiceQuestion
    Inherits ITTQuestion

    ReadOnly Property AnswerCount As Integer
    ReadOnly Property IsRandomized As Boolean
    ReadOnly Property IsGraded As Boolean
    ReadOnly Property HasAdvancedPoints As Boolean
    ReadOnly Property MultichoiceBase As MultiChoiceQuestion

    Function GetBullet(ByVal oAnswer As TTAnswer) As String
    Sub MoveAnswer(ByVal oldIndex As Integer, ByVal newIndex As Integer)
End Interface
