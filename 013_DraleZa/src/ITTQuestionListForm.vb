' A view that shows a question list (the editor's QuestionListView); frmStandards refreshes it after standards change.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTQuestionListForm
    Sub ShowQuestionList(ByVal questionList As ITTQuestionList, ByVal bSelectFirst As Boolean)
End Interface
