' Chat panel view model: the messages exchanged with one device (or shown under All Chat / Everyone), with its draft and scroll place.
Imports System.ComponentModel

Public Class Conversation
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Shared ReadOnly _lookup As New Dictionary(Of String, Conversation)
    Private _hasNewMessage As Boolean

    Public ReadOnly Property Messages As New BindingList(Of Message)
    Public Property UnsentMessageInConversation As String = ""
    Public Property ScrollToBottomWhenNextSelected As Boolean
    Public Property VerticalScrollOffset As Double

    ''' <summary>A conversation with a device ID is filed under it (FindConversation); its recipient is told.</summary>
    Public Sub New(ByVal deviceId As String)
        If Not String.IsNullOrEmpty(deviceId) Then
            _lookup(deviceId) = Me
            Dim recipient As Recipient = Recipient.FindRecipient(deviceId)
            If recipient IsNot Nothing Then recipient.UpdateProperties()
        End If
    End Sub

    Public Shared Function FindConversation(ByVal deviceId As String) As Conversation
        Dim found As Conversation = Nothing
        If Not String.IsNullOrEmpty(deviceId) Then _lookup.TryGetValue(deviceId, found)
        Return found
    End Function

    Public Shared Sub ClearLookUp()
        _lookup.Clear()
    End Sub

    ''' <summary>A message from a device marks the conversation unread; the presenter's own do not.</summary>
    Public Sub AddMessage(ByVal message As Message)
        Messages.Add(message)
        If Not String.IsNullOrEmpty(message.SourceDeviceID) Then HasNewMessage = True
    End Sub

    Public Property HasNewMessage As Boolean
        Get
            Return _hasNewMessage
        End Get
        Set(ByVal value As Boolean)
            _hasNewMessage = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("HasNewMessage"))
        End Set
    End Property
End Class
