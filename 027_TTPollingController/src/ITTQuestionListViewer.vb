' Callback contract for question-list views. It matches the controller's events and also receives
' question moves with their old and new indexes.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTQuestionListViewer

    Sub OnQuestionListChanged()

    Sub OnQuestionInserted(ByVal newQuestion As ITTQuestion)
    Sub OnQuestionRemoved(ByVal oldQuestion As ITTQuestion)
    Sub OnQuestionMoved(ByVal question As ITTQuestion, ByVal oldIndex As Integer, ByVal newIndex As Integer)
    Sub OnVersionInserted(ByVal newVersion As TTVersion)
    Sub OnVersionRemoved(ByVal newVersion As TTVersion)

End Interface
