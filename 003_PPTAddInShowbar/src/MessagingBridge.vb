' Links the messaging form to the current session and response source, and serves as both the
' messaging controller and the participant-list controller for the form's viewers. Outgoing
' messages go to the response source, are logged as session feedback, and then MessageSent is
' raised. Incoming messages and chat failures come in through the public Raise methods and are
' re-raised as interface events. Participant events are forwarded through WithEvents handlers, so
' replacing the session fields moves those subscriptions to the new objects.
' ControlModule.NewFeedbackDismissed is shared state: incoming messages clear it, while session
' changes, focus and badge clearing set it.
Imports Lorvonia.TTSessionLibrary
Imports TTPollingController
Imports TTMessaging
Imports System.ComponentModel
Imports Lorvonia.TTResponseSources

Namespace Bridges
Partial Public Class MessagingBridge
	Implements ITTMessagingController, ITTParticipantListController

	Public Delegate Sub DevicesChangedEventHandler()
	Public Delegate Sub RaiseNotificationEventHandler()

	''' <summary>
	''' These initializers read ControlModule globals while the object is being built, so the
	''' response source and session must already exist. Declaration order ensures _session is
	''' assigned before _sessionParticipants reads its ParticipantList.
	''' </summary>
	Private WithEvents _channelManager As TTChannelManager = ControlModule.g_oResponseSource.ChannelManager
	Private WithEvents _session As TTSession = ControlModule.m_oSession
	Private WithEvents _sessionParticipants As TTParticipantList = _session.ParticipantList
	Public Event RaiseNotification As RaiseNotificationEventHandler
	Private WithEvents _frmMessaging As frmMessaging

	Public ReadOnly Property MessagingForm() As frmMessaging
		Get
			Return _frmMessaging
		End Get
	End Property

	Public Sub New()

		' The form gets this bridge as its controller, and both viewers are attached to this
		' bridge before the form's active state is set from RWWConnected.
		_frmMessaging = New frmMessaging(_session, Me, CType(ControlModule.g_oSettings, TTMessaging.iTTMessageSettings))
		Me.AttachMessagingViewer(_frmMessaging.MessagingViewer)
		Me.AttachParticipantListViewer(_frmMessaging.ParticipantListViewer)
		AddHandler DevicesChanged, AddressOf _frmMessaging.DevicesChanged

		If g_oResponseSource.RWWConnected Then
			_frmMessaging.UpdateResponseWareSessionIsActive(True)
		Else
			_frmMessaging.UpdateResponseWareSessionIsActive(False)
		End If

	End Sub


	''' <summary>
	''' Nothing happens unless the form exists. Viewers are detached before the form is cleaned up
	''' and disposed. Setting the WithEvents fields to Nothing also drops their Handles
	''' subscriptions.
	''' </summary>
	Public Sub Dispose()
		If _frmMessaging IsNot Nothing Then
			Me.DetachMessagingViewer(_frmMessaging.MessagingViewer)
			Me.DetachParticipantListViewer(_frmMessaging.ParticipantListViewer)
			_frmMessaging.Cleanup()
			_frmMessaging.Dispose()
			If _channelManager IsNot Nothing Then _channelManager = Nothing
			If _session IsNot Nothing Then _session = Nothing
			If _sessionParticipants IsNot Nothing Then _sessionParticipants = Nothing
		End If
	End Sub

	''' <summary>
	''' Sends to every device, records PRESENTER_TO_ALL feedback, and raises MessageSent with an
	''' empty destination. The sender argument is not used.
	''' </summary>
	Public Sub BroadcastMessage(ByVal sender As String, ByVal message As String) Implements ITTMessagingController.BroadcastMessage
		g_oResponseSource.SendSessionMessage(message)
		m_oSession.AddFeedback(New TTMessage(TTMessage.MessageType.PRESENTER_TO_ALL, message, "", ""))
		RaiseEvent MessageSent("", message, Now())
	End Sub

	Public Sub ClearMessages() Implements ITTMessagingController.ClearMessages
	End Sub

	Public Event MessageReceived As ITTMessagingController.MessageReceivedEventHandler Implements ITTMessagingController.MessageReceived
	Public Event MessagesCleared As ITTMessagingController.MessagesClearedEventHandler Implements ITTMessagingController.MessagesCleared
	Public Event MessageSent As ITTMessagingController.MessageSentEventHandler Implements ITTMessagingController.MessageSent

	Public Event FailedChatSend As ITTMessagingController.FailedChatSendEventHandler Implements ITTMessagingController.FailedChatSend

	''' <summary>
	''' The timestamp is taken before sending, so MessageSent carries the time of the request.
	''' </summary>
	Public Sub SendMessage(ByVal sender As String, ByVal destination As String, ByVal message As String) Implements ITTMessagingController.SendMessage
		Dim timeStamp As Date = Now()
		' A null or empty destination sends nothing, records nothing and raises no event.
		If Not String.IsNullOrEmpty(destination) Then
			m_oSession.AddFeedback(New TTMessage(TTMessage.MessageType.PRESENTER_TO_INDIVIDUAL, message, String.Empty, destination))
			g_oResponseSource.SendDeviceMessage(destination, message)
			RaiseEvent MessageSent(destination, message, timeStamp)
		End If

	End Sub

	''' <summary>
	''' Returns TPShowBar's list, not _sessionParticipants.
	''' </summary>
	Public ReadOnly Property ActiveParticipantList() As IEnumerable(Of TTParticipant) Implements ITTParticipantListController.ActiveParticipantList
		Get
			Return TPShowBar.m_oParticipantList
		End Get
	End Property

	''' <summary>
	''' Assigning the WithEvents field moves the inserted, removed and info-changed handlers to the
	''' new list before the form is told.
	''' </summary>
	Public Sub ChangeParticipantList(ByVal newParticipantList As TTParticipantList) Implements ITTParticipantListController.ChangeParticipantList
		_sessionParticipants = newParticipantList
		_frmMessaging.OnParticipantListChanged(newParticipantList)
	End Sub

	Public Event ParticipantInserted As ITTParticipantListController.ParticipantInsertedEventHandler Implements ITTParticipantListController.ParticipantInserted

	Public Event ParticipantListChanged As ITTParticipantListController.ParticipantListChangedEventHandler Implements ITTParticipantListController.ParticipantListChanged

	Public Event ParticipantRemoved As ITTParticipantListController.ParticipantRemovedEventHandler Implements ITTParticipantListController.ParticipantRemoved

	Public Event ParticipantInfoChanged As ITTParticipantListController.ParticipantInfoChangedEventHandler Implements ITTParticipantListController.ParticipantInfoChanged


	Public Event DevicesChanged As DevicesChangedEventHandler

	''' <summary>
	''' Each device change rechecks RWWConnected, so the form's active state follows the connection.
	''' </summary>
	Private Sub ChannelManager_DevicesChanged() Handles _channelManager.DevicesChanged
		If g_oResponseSource.RWWConnected Then
			_frmMessaging.UpdateResponseWareSessionIsActive(True)
		Else
			_frmMessaging.UpdateResponseWareSessionIsActive(False)
		End If
	End Sub
	''' <summary>
	''' Listeners hear about the message before the dismissed flag is cleared, so the badge comes
	''' back for every incoming message.
	''' </summary>
	Public Sub RaiseMessageReceived(ByVal sender As String, ByVal message As String, ByVal timeStamp As Date, ByVal type As TTMessage.MessageType)
		RaiseEvent MessageReceived(sender, message, timeStamp, type)
		ControlModule.NewFeedbackDismissed = False
		If _frmMessaging IsNot Nothing Then
			' A notification is raised only when the form is hidden or does not have focus.
			If Not _frmMessaging.Visible OrElse Not _frmMessaging.ContainsFocus Then
				' Join and leave events raise a notification only when ShowParticipantEvents is
				' set. For example, a JOIN_EVENT while the form is hidden and the setting is False
				' raises nothing, but any other type does.
				If CType(ControlModule.g_oSettings, TTMessaging.iTTMessageSettings).ShowParticipantEvents OrElse (type <> TTMessage.MessageType.LEAVE_EVENT AndAlso type <> TTMessage.MessageType.JOIN_EVENT) Then
					RaiseEvent RaiseNotification()
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Translates response-source codes into chat error codes. Any other code raises nothing.
	''' </summary>
	Public Sub RaiseFailedChatSend(ByVal errorCode As TTResponseSourceCodes, ByVal messageText As String)
		Select Case errorCode
			Case TTResponseSourceCodes.ssrcLostCommunications
				RaiseEvent FailedChatSend(TTPollingController.ITTMessagingController.ChatErrorCode.LostCommunications, messageText)
			Case TTResponseSourceCodes.ssrcUnknownDevice
				RaiseEvent FailedChatSend(TTPollingController.ITTMessagingController.ChatErrorCode.UnknownDevice, messageText)
			Case TTResponseSourceCodes.ssrcInvalidDevice
				RaiseEvent FailedChatSend(TTPollingController.ITTMessagingController.ChatErrorCode.InvalidDevice, messageText)
		End Select
	End Sub

	''' <summary>
	''' Reassigning both WithEvents fields moves the participant handlers to the new session; the
	''' flag is then set so old feedback does not show as new.
	''' </summary>
	Public Sub SetSession(ByVal session As TTSession)
		_session = session
		_sessionParticipants = session.ParticipantList
		_frmMessaging.SetSession(session)
		ControlModule.NewFeedbackDismissed = True
	End Sub

	''' <summary>
	''' Subscribed to both the session and its list, so an insertion reported by both sources raises
	''' ParticipantInserted once for each.
	''' </summary>
	Public Sub SessionParticipantInserted(ByVal participant As TTParticipant) Handles _session.ParticipantAdded, _sessionParticipants.AddedParticipant
		RaiseEvent ParticipantInserted(participant)
	End Sub

	Private Sub SessionParticipantInfoChanged(ByVal participant As TTParticipant) Handles _sessionParticipants.ParticipantInfoChanged
		RaiseEvent ParticipantInfoChanged(participant)
	End Sub

	Private Sub SessionParticipantRemoved(ByVal participant As TTParticipant) Handles _sessionParticipants.RemovedParticipant
		RaiseEvent ParticipantRemoved(participant)
	End Sub

	''' <summary>
	''' Same field swap and flag reset as SetSession, but the form is told through OnResetSession.
	''' </summary>
	Public Sub ResetSession(ByVal session As TTSession)
		_session = session
		_sessionParticipants = session.ParticipantList
		_frmMessaging.OnResetSession(session)
		ControlModule.NewFeedbackDismissed = True
	End Sub

	''' <summary>
	''' Same as ResetSession except the form is notified through OnContinueSession.
	''' </summary>
	Public Sub ContinueSession(ByVal session As TTSession)
		_session = session
		_sessionParticipants = session.ParticipantList
		_frmMessaging.OnContinueSession(session)
		ControlModule.NewFeedbackDismissed = True
	End Sub

	''' <summary>
	''' Clearing the badge on the form marks pending feedback as seen.
	''' </summary>
	Private Sub frmMessaging_ClearBadge() Handles _frmMessaging.ClearBadge
		If ControlModule.NewFeedbackDismissed = False Then ControlModule.NewFeedbackDismissed = True
	End Sub

	''' <summary>
	''' The form gaining focus has the same effect as clearing the badge.
	''' </summary>
	Private Sub frmMessaging_GotFocus() Handles _frmMessaging.GotFocus
		If ControlModule.NewFeedbackDismissed = False Then ControlModule.NewFeedbackDismissed = True
	End Sub


End Class
End Namespace
