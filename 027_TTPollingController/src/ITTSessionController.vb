' Session lifecycle contract built on the participant-list controller: it exposes the current
' session and can continue, reset, back up, anonymise and save it. SaveSession takes an upload
' flag and returns a DialogResult.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTSessionController
    Inherits ITTParticipantListController

    ReadOnly Property CurrentSession() As TTSession
    ReadOnly Property LastBackup() As Date
    ReadOnly Property WasContinued() As Boolean

    Event SessionSaved()
    Event SessionChanged()
    Event QuestionPollingCompleted(ByVal question As TTQuestion)
    Event QuestionRemoved(ByVal question As TTQuestion)

    Sub AttachSessionViewer(ByRef viewer As ITTSessionViewer)
    Sub DetachSessionViewer(ByRef viewer As ITTSessionViewer)

    Sub ContinueSession()
    Sub ResetSession()
    Sub BackupData()
    Sub MakeSessionAnonymous()
    Function SaveSession(ByVal upload As Boolean) As DialogResult

End Interface
