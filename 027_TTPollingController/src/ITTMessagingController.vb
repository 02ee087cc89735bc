' Chat controller contract: callers send to one destination, broadcast to all, or clear the
' history, and results come back as events. Viewers attached through AttachMessagingViewer
' implement methods that mirror each event. ChatErrorCode gives the reason a send failed.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTMessagingController

    Enum ChatErrorCode
        MessageTooLong
        ParticipantNotInSession
        UnknownMessageError
        LostCommunications
        UnknownDevice
        InvalidDevice
    End Enum

    Event MessageReceived(ByVal sender As String, _
        ByVal message As String, _
        ByVal timeStamp As Date, _
        ByVal type As TTMessage.MessageType)
    Event MessageSent(ByVal destination As String, _
        ByVal message As String, _
        ByVal timeStamp As Date)

    Event MessagesCleared()
    ''' <summary>
    ''' Carries the text that could not be sent along with the reason code.
    ''' </summary>
    Event FailedChatSend(ByVal errorCode As ChatErrorCode, ByVal messageText As String)

    Sub SendMessage(ByVal sender As String, ByVal destination As String, ByVal message As String)
    Sub BroadcastMessage(ByVal sender As String, ByVal message As String)
    Sub ClearMessages()

    Sub AttachMessagingViewer(ByRef viewer As ITTMessagingViewer)
    Sub DetachMessagingViewer(ByRef viewer As ITTMessagingViewer)

End Interface
