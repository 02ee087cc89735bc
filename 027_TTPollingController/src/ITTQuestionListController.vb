' Question-list controller contract: the active list is exposed as a TTSession. Questions and
' versions can be inserted or removed one at a time, or the whole list can be replaced. Each
' change has a matching event and viewer callback.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTQuestionListController

    ReadOnly Property ActiveQuestionList() As TTSession

    Event QuestionListChanged()
    Event QuestionInserted(ByVal question As ITTQuestion)
    Event QuestionRemoved(ByVal question As ITTQuestion)
    Event VersionInserted(ByVal version As TTVersion)
    Event VersionRemoved(ByVal version As TTVersion)

    Sub AttachQuestionListViewer(ByRef viewer As ITTQuestionListViewer)
    Sub DetachQuestionListViewer(ByRef viewer As ITTQuestionListViewer)

    Sub ChangeQuestionList(ByVal newQuestionList As TTSession)

    Sub InsertQuestion(ByVal question As ITTQuestion)
    Sub RemoveQuestion(ByVal question As ITTQuestion)
    Sub InsertVersion(ByVal version As TTVersion)
    Sub RemoveVersion(ByVal version As TTVersion)

End Interface
