' Participant-list controller contract: ChangeParticipantList replaces the whole list. The events
' report replacement, insertion, removal and edits to single participants, and viewers register
' through Attach/DetachParticipantListViewer.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTParticipantListController

    ReadOnly Property ActiveParticipantList() As IEnumerable(Of TTParticipant)

    Event ParticipantListChanged()
    Event ParticipantInserted(ByVal participant As TTParticipant)
    Event ParticipantRemoved(ByVal participant As TTParticipant)
    Event ParticipantInfoChanged(ByVal participant As TTParticipant)

    Sub AttachParticipantListViewer(ByRef viewer As ITTParticipantListViewer)
    Sub DetachParticipantListViewer(ByRef viewer As ITTParticipantListViewer)
    Sub ChangeParticipantList( _
       ByVal newParticipantList As TTParticipantList)


End Interface
