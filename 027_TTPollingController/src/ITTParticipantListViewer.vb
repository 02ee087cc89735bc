' Callback contract for participant-list views. Beyond the controller's events, it also receives
' moves between positions and filter changes.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTParticipantListViewer

    Sub OnParticipantListChanged()
    Sub OnParticipantInserted(ByVal newParticipant As TTParticipant)
    Sub OnParticipantRemoved(ByVal oldParticipant As TTParticipant)
    Sub OnParticipantMoved(ByVal participant As TTParticipant, ByVal oldPosition As Integer, ByVal newPosition As Integer)
    Sub OnFilterChanged()
    Sub OnParticipantInfoChanged(ByVal participant As TTParticipant)

End Interface
