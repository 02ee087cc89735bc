' Session view callbacks, combining the question-list and participant-list viewer contracts with
' session-level notifications.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTSessionViewer
    Inherits ITTQuestionListViewer, ITTParticipantListViewer

    Sub OnSessionChanged()
    Sub OnQuestionPollingCompleted(ByVal question As TTQuestion)
    Sub OnSessionSaved()

End Interface
