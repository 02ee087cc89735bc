' Chat panel view model: one entry of the recipient list (a participant or a device), or All Chat / Everyone.
Imports System.ComponentModel
Imports Lorvonia.TTSessionLibrary

Public Class Recipient
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' This is the shared list the panel binds to. CreateWithDeviceId inserts at the top and
    ''' CreateWithParticipant appends. AllChat and Everyone are never added to it here.
    ''' </summary>
    Public Shared Property Recipients As New BindingList(Of Recipient)
    Public Shared Event SelectionChanged(ByVal current As Recipient)
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Maps a device ID to its recipient. It is filled by CreateWithDeviceId and SetParticipant and
    ''' read by FindRecipient(String), and only ClearLookUp removes entries.
    ''' </summary>
    Private Shared ReadOnly _lookup As New Dictionary(Of String, Recipient)
    ''' <summary>
    ''' Shared across all instances, so at most one recipient is selected at a time.
    ''' </summary>
    Private Shared _selected As Recipient

    Protected ReadOnly _owner As IMessagePanel
    Protected _conversation As Conversation
    Private _participant As TTParticipant
    Private _deviceId As String = ""

    Protected Sub New(ByVal owner As IMessagePanel, Optional ByVal deviceId As String = "")
        _owner = owner
        _deviceId = If(deviceId, "")
    End Sub

    ''' <summary>Adds a recipient for the participant; when one already stands for its device, that one takes the participant and Nothing is returned.</summary>
    Public Shared Function CreateWithParticipant(ByVal participant As TTParticipant, ByVal owner As IMessagePanel) As Recipient
        ' Looks first for a recipient holding the same participant key, then for one filed under
        ' the participant's device. For example, a device-only entry for "A1" takes over a new
        ' participant assigned to "A1". The participant must not be Nothing.
        Dim existing As Recipient = If(FindRecipient(participant.Key), FindRecipient(participant.AssignedDeviceID))
        If existing IsNot Nothing Then
            existing.SetParticipant(participant)
            ' Nothing tells the caller that no new row was added.
            Return Nothing
        End If
        ' Created without a device ID; SetParticipant supplies it and files the recipient.
        Dim recipient As New Recipient(owner)
        recipient.SetParticipant(participant)
        Recipients.Add(recipient)
        Return recipient
    End Function

    Public Shared Function CreateWithDeviceId(ByVal deviceId As String, ByVal owner As IMessagePanel) As Recipient
        Dim recipient As New Recipient(owner, deviceId)
        _lookup(recipient.DeviceId) = recipient
        ' Recipients known only by their device go to the top of the list.
        Recipients.Insert(0, recipient)
        Return recipient
    End Function

    Public Shared Function FindRecipient(ByVal deviceId As String) As Recipient
        Dim found As Recipient = Nothing
        If Not String.IsNullOrEmpty(deviceId) Then _lookup.TryGetValue(deviceId, found)
        Return found
    End Function

    Public Shared Function FindRecipient(ByVal participantKey As Integer) As Recipient
        ' A linear scan that considers only recipients that hold a participant; the first match
        ' wins.
        Return Recipients.FirstOrDefault(Function(r) r._participant IsNot Nothing AndAlso r._participant.Key = participantKey)
    End Function

    Public Shared Sub ClearLookUp()
        _lookup.Clear()
    End Sub

    ''' <summary>The participant may be Nothing: the recipient then stays, inactive, under its device.</summary>
    Public Sub SetParticipant(ByVal participant As TTParticipant)
        _participant = participant
        ' When the participant is Nothing or has no device, the old device ID is kept. The
        ' recipient therefore stays filed and still finds its conversation.
        If participant IsNot Nothing AndAlso Not String.IsNullOrEmpty(participant.AssignedDeviceID) Then _deviceId = participant.AssignedDeviceID
        ' Overwrites whatever recipient was previously filed under this device.
        If Not String.IsNullOrEmpty(DeviceId) Then _lookup(DeviceId) = Me
        UpdateProperties()
    End Sub

    Public Sub UpdateProperties()
        ' An empty property name tells bindings that every property changed, so Name, IsActive,
        ' IsSelected and HasNewMessage all refresh together.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Empty))
    End Sub

    Public ReadOnly Property DeviceId As String
        Get
            ' The participant's device wins; the stored ID serves only when there is no
            ' participant or it has no device.
            If _participant IsNot Nothing AndAlso Not String.IsNullOrEmpty(_participant.AssignedDeviceID) Then Return _participant.AssignedDeviceID
            Return _deviceId
        End Get
    End Property

    Public ReadOnly Property UserId As String
        Get
            Return If(_participant Is Nothing, "", If(_participant.Userinfo, ""))
        End Get
    End Property

    Public Overridable ReadOnly Property Name As String
        Get
            Return If(_participant Is Nothing, DeviceId, _participant.DisplayName)
        End Get
    End Property

    Public Overridable ReadOnly Property SendText As String
        Get
            ' DisplayString replaces {1} in the resource text with Name.
            Return Common.DisplayString(My.Resources.Localization.SendToRecipient, Name)
        End Get
    End Property

    ''' <summary>A participant of the current list; a recipient known only by its device is inactive.</summary>
    Public Overridable ReadOnly Property IsActive As Boolean
        Get
            Return _participant IsNot Nothing
        End Get
    End Property

    ''' <summary>Messages reach devices only through an active web session, and a device only with an ID.</summary>
    Public Overridable ReadOnly Property CanReceiveMessages As Boolean
        Get
            Return _owner IsNot Nothing AndAlso _owner.ResponseWareSessionIsActive AndAlso Not String.IsNullOrEmpty(DeviceId)
        End Get
    End Property

    Public Overridable ReadOnly Property Conversation As Conversation
        Get
            ' The conversation is looked up by device on every read, so one created later for this
            ' device is found without relinking. An empty device ID gives Nothing.
            Return Conversation.FindConversation(DeviceId)
        End Get
    End Property

    Public Property HasNewMessage As Boolean
        Get
            Return Conversation IsNot Nothing AndAlso Conversation.HasNewMessage
        End Get
        Set(ByVal value As Boolean)
            ' With no conversation, reading gives False and setting does nothing.
            If Conversation IsNot Nothing Then Conversation.HasNewMessage = value
        End Set
    End Property

    ''' <summary>Selecting a recipient shows its conversation (SelectionChanged) and marks it read.</summary>
    Public Property IsSelected As Boolean
        Get
            Return _selected Is Me
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Dim previous As Recipient = _selected
                _selected = Me
                ' The previous recipient is refreshed so that its bound IsSelected turns off.
                If previous IsNot Nothing AndAlso previous IsNot Me Then previous.UpdateProperties()
                ' The conversation is marked read before the refresh below, so the refresh already
                ' shows it as read.
                HasNewMessage = False
                UpdateProperties()
                ' Raised last, once _selected and the flags are settled.
                RaiseEvent SelectionChanged(Me)
            ElseIf _selected Is Me Then
                _selected = Nothing
                UpdateProperties()
            End If
        End Set
    End Property
End Class

''' <summary>Every message of the session, whoever sent it; sending from here goes to everyone.</summary>
Public Class AllChat
    Inherits Recipient

    Public Sub New(ByVal owner As IMessagePanel)
        MyBase.New(owner)
        ' A conversation created with Nothing is not filed for lookup, so it is kept in the field
        ' and returned by the Conversation override.
        _conversation = New Conversation(Nothing)
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return My.Resources.Localization.AllChatName
        End Get
    End Property

    Public Overrides ReadOnly Property SendText As String
        Get
            Return My.Resources.Localization.SendToEveryone
        End Get
    End Property

    Public Overrides ReadOnly Property IsActive As Boolean
        Get
            ' Always active, even though it has no participant.
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanReceiveMessages As Boolean
        Get
            ' Unlike the base class, no device ID is required.
            Return _owner IsNot Nothing AndAlso _owner.ResponseWareSessionIsActive
        End Get
    End Property

    Public Overrides ReadOnly Property Conversation As Conversation
        Get
            Return _conversation
        End Get
    End Property
End Class

''' <summary>The messages sent to everyone.</summary>
Public Class Everyone
    Inherits AllChat

    Public Sub New(ByVal owner As IMessagePanel)
        ' AllChat's constructor gives it a separate, unfiled conversation of its own.
        MyBase.New(owner)
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return My.Resources.Localization.EveryoneName
        End Get
    End Property
End Class

''' <summary>What the view models ask of the panel that shows them (TTMessageControl), so that they need no WPF.</summary>
Public Interface IMessagePanel
    ''' <summary>
    ''' Read on every CanReceiveMessages call; a change raises no notification.
    ''' </summary>
    ReadOnly Property ResponseWareSessionIsActive As Boolean
End Interface
