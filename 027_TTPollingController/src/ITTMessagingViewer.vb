' Callback contract for chat views, with one method per ITTMessagingController event and matching
' parameters.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTMessagingViewer

    Sub OnMessageReceived(ByVal sender As String, ByVal message As String, ByVal timeStamp As Date, ByVal type As TTMessage.MessageType)
    Sub OnMessageSent(ByVal destination As String, ByVal message As String, ByVal timeStamp As Date)
    Sub OnMessagesCleared()
    Sub OnFailedChatSend(ByVal errorCode As ITTMessagingController.ChatErrorCode, ByVal messageText As String)

End Interface
