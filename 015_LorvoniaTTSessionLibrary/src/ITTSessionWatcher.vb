''' <summary>
''' Callbacks for session observers: new questions and participants, plus error, warning and
''' progress messages, each a TTSessionCode with a data string.
''' </summary>
Public Interface ITTSessionWatcher
    Sub NewQuestion(ByVal question As TTQuestion)
    Sub NewParticipant(ByVal participant As TTParticipant)
    Sub ErrorMessage(ByVal message As TTSessionCode, ByVal data As String)
    Sub WarningMessage(ByVal message As TTSessionCode, ByVal data As String)
    Sub ProgressMessage(ByVal message As TTSessionCode, ByVal data As String)
End Interface
