' The viewer half of MessagingBridge: hands the bridge's events to the messaging window's viewers.
Imports TTPollingController

Namespace Bridges
Partial Public Class MessagingBridge

	''' <summary>
	''' Each call adds four more subscriptions, so attaching one viewer twice makes it receive every
	''' message event twice; pair each attach with one detach.
	''' </summary>
	Public Sub AttachMessagingViewer(ByRef viewer As ITTMessagingViewer) Implements ITTMessagingController.AttachMessagingViewer
		AddHandler MessageReceived, AddressOf viewer.OnMessageReceived
		AddHandler MessageSent, AddressOf viewer.OnMessageSent
		AddHandler MessagesCleared, AddressOf viewer.OnMessagesCleared
		AddHandler FailedChatSend, AddressOf viewer.OnFailedChatSend
	End Sub

	''' <summary>
	''' RemoveHandler matches on the viewer object and method, so the same viewer instance must be
	''' passed as at attach. Removing a handler that was never added does nothing.
	''' </summary>
	Public Sub DetachMessagingViewer(ByRef viewer As ITTMessagingViewer) Implements ITTMessagingController.DetachMessagingViewer
		RemoveHandler MessageReceived, AddressOf viewer.OnMessageReceived
		RemoveHandler MessageSent, AddressOf viewer.OnMessageSent
		RemoveHandler MessagesCleared, AddressOf viewer.OnMessagesCleared
		RemoveHandler FailedChatSend, AddressOf viewer.OnFailedChatSend
	End Sub

	''' <summary>
	''' Only these four participant-list handlers are subscribed; the viewer's moved and filter
	''' handlers get nothing from this bridge.
	''' </summary>
	Public Sub AttachParticipantListViewer(ByRef viewer As ITTParticipantListViewer) Implements ITTParticipantListController.AttachParticipantListViewer
		AddHandler ParticipantListChanged, AddressOf viewer.OnParticipantListChanged
		AddHandler ParticipantInserted, AddressOf viewer.OnParticipantInserted
		AddHandler ParticipantRemoved, AddressOf viewer.OnParticipantRemoved
		AddHandler ParticipantInfoChanged, AddressOf viewer.OnParticipantInfoChanged
	End Sub

	''' <summary>
	''' Detach mirrors the four subscriptions above one for one.
	''' </summary>
	Public Sub DetachParticipantListViewer(ByRef viewer As ITTParticipantListViewer) Implements ITTParticipantListController.DetachParticipantListViewer
		RemoveHandler ParticipantListChanged, AddressOf viewer.OnParticipantListChanged
		RemoveHandler ParticipantInserted, AddressOf viewer.OnParticipantInserted
		RemoveHandler ParticipantRemoved, AddressOf viewer.OnParticipantRemoved
		RemoveHandler ParticipantInfoChanged, AddressOf viewer.OnParticipantInfoChanged
	End Sub

End Class
End Namespace
