' The viewer half of ResponseDisplayBridge: hands the bridge's events to the response display.
Imports TTPollingController

Namespace Bridges
Partial Public Class ResponseDisplayBridge

    ''' <summary>
    ''' Subscribes the viewer's four polling handlers. With no detach in between, a second attach of
    ''' the same viewer delivers each polling event to it twice.
    ''' </summary>
    Public Sub AttachPollingViewer(ByRef viewer As ITTPollingViewer) Implements ITTPollingController.AttachPollingViewer
        AddHandler PollingStateChanged, AddressOf viewer.OnPollingStateChanged
        AddHandler ResponseReceived, AddressOf viewer.OnResponseReceived
        AddHandler ResponseCleared, AddressOf viewer.OnResponseCleared
        AddHandler DevicesChanged, AddressOf viewer.OnDevicesChanged
    End Sub

    ''' <summary>
    ''' The handlers are removed by matching the same viewer instance and method; an unsubscribed
    ''' viewer is ignored rather than rejected.
    ''' </summary>
    Public Sub DetachPollingViewer(ByRef viewer As ITTPollingViewer) Implements ITTPollingController.DetachPollingViewer
        RemoveHandler PollingStateChanged, AddressOf viewer.OnPollingStateChanged
        RemoveHandler ResponseReceived, AddressOf viewer.OnResponseReceived
        RemoveHandler ResponseCleared, AddressOf viewer.OnResponseCleared
        RemoveHandler DevicesChanged, AddressOf viewer.OnDevicesChanged
    End Sub

    ''' <summary>
    ''' The participant-list wiring matches MessagingBridge's: the same four events, with
    ''' OnParticipantMoved and OnFilterChanged left unsubscribed.
    ''' </summary>
    Public Sub AttachParticipantListViewer(ByRef viewer As ITTParticipantListViewer) Implements ITTParticipantListController.AttachParticipantListViewer
        AddHandler ParticipantListChanged, AddressOf viewer.OnParticipantListChanged
        AddHandler ParticipantInserted, AddressOf viewer.OnParticipantInserted
        AddHandler ParticipantRemoved, AddressOf viewer.OnParticipantRemoved
        AddHandler ParticipantInfoChanged, AddressOf viewer.OnParticipantInfoChanged
    End Sub

    ''' <summary>
    ''' Call this before the viewer is disposed, since until then the bridge's events keep a
    ''' reference to it and keep calling it.
    ''' </summary>
    Public Sub DetachParticipantListViewer(ByRef viewer As ITTParticipantListViewer) Implements ITTParticipantListController.DetachParticipantListViewer
        RemoveHandler ParticipantListChanged, AddressOf viewer.OnParticipantListChanged
        RemoveHandler ParticipantInserted, AddressOf viewer.OnParticipantInserted
        RemoveHandler ParticipantRemoved, AddressOf viewer.OnParticipantRemoved
        RemoveHandler ParticipantInfoChanged, AddressOf viewer.OnParticipantInfoChanged
    End Sub

End Class
End Namespace
