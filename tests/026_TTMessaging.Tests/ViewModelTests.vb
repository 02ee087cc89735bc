' The chat panel's view models (026) as TTMessageControl drives them: conversations, unread marks, recipients, who can be written to.
Imports Lorvonia.TTSessionLibrary
Imports TTMessaging

''' <summary>
''' Implementing IMessagePanel lets the test pass Me wherever a Recipient or Everyone needs its
''' panel. Setting ResponseWareSessionIsActive on this instance is what turns CanReceiveMessages on
''' in the third test.
''' </summary>
Public Class ViewModelTests
    Implements IMessagePanel

    ''' <summary>
    ''' Starts False in each test, so every recipient reports CanReceiveMessages False until a test
    ''' sets it True.
    ''' </summary>
    Public Property ResponseWareSessionIsActive As Boolean Implements IMessagePanel.ResponseWareSessionIsActive

    ''' <summary>The panel empties the shared lists on a new session; each test starts so.</summary>
    Public Sub New()
        ' Recipients and both lookups are shared, and xunit builds a new instance for each test.
        ' Clearing them here is what lets Recipients(0) and the count of 2 below see only the
        ' recipients made by the running test.
        Recipient.Recipients.Clear()
        Recipient.ClearLookUp()
        Conversation.ClearLookUp()
    End Sub

    ''' <summary>
    ''' Adds the participant to the given list. Without a device argument it gets no device ID, and
    ''' its recipient then cannot receive messages even in an active web session.
    ''' </summary>
    Private Shared Function Participant(list As TTParticipantList, first As String, last As String, Optional device As String = Nothing) As TTParticipant
        Dim p = list.AddParticipant()
        p.FirstName = first
        p.LastName = last
        If device IsNot Nothing Then p.AssignDeviceID(device)
        Return p
    End Function

    <Fact>
    Public Sub DeviceMessageIsFiledUnderItsConversationAndUnreadUntilSelected()
        Dim shown As Recipient = Nothing
        ' Kept in a variable so the very same delegate can be removed in Finally. SelectionChanged
        ' is shared, so a handler left attached would keep writing into this test's local during
        ' later tests.
        Dim handler As Recipient.SelectionChangedEventHandler = Sub(r) shown = r
        AddHandler Recipient.SelectionChanged, handler
        Try
            ' As the panel's AddMessage files a message from a device it has not heard from.
            Dim sender = Recipient.CreateWithDeviceId("1A2B3C", Me)
            ' The conversation is never assigned to sender. It reaches sender.Conversation only by
            ' sharing the device ID 1A2B3C, which is what the Assert.Same below checks.
            Dim conversation As New Conversation("1A2B3C")
            ' The third argument is the sending device and the fourth the receiving one. The
            ' student's question has 1A2B3C third, the reply has it fourth, and both land in the
            ' same conversation.
            conversation.AddMessage(New Message(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, "Can you repeat that?", "1A2B3C", ""))
            conversation.AddMessage(New Message(TTMessage.MessageType.PRESENTER_TO_INDIVIDUAL, "Sure", "", "1A2B3C"))

            Assert.Same(conversation, sender.Conversation)
            Assert.Equal(2, sender.Conversation.Messages.Count)
            ' The unread mark stays True until the recipient is selected. Setting IsSelected both
            ' raises SelectionChanged with the recipient and clears the mark.
            Assert.True(sender.HasNewMessage)
            Assert.Same(sender, Recipient.Recipients(0))

            sender.IsSelected = True
            Assert.Same(sender, shown)
            Assert.False(sender.HasNewMessage)
        Finally
            RemoveHandler Recipient.SelectionChanged, handler
        End Try
    End Sub

    <Fact>
    Public Sub RecipientsFollowTheirParticipantsAndKeepTheirDevice()
        Dim list As New TTParticipantList
        Dim byDevice = Recipient.CreateWithDeviceId("1A2B3C", Me)
        Assert.False(byDevice.IsActive)

        ' Returns Nothing because a recipient for device 1A2B3C already exists. That recipient
        ' takes the participant instead, becomes active and is named last-comma-first, so the list
        ' holds 2 recipients, not 3.
        Assert.Null(Recipient.CreateWithParticipant(Participant(list, "Grace", "Hopper", "1A2B3C"), Me))
        Dim alan = Participant(list, "Alan", "Turing")
        Dim added = Recipient.CreateWithParticipant(alan, Me)

        Assert.True(byDevice.IsActive)
        Assert.Equal("Hopper, Grace", byDevice.Name)
        Assert.Equal(2, Recipient.Recipients.Count)
        ' A recipient without a device is found by its participant's Key; one made from a device
        ' is found by the device ID.
        Assert.Same(added, Recipient.FindRecipient(alan.Key))
        Assert.Same(byDevice, Recipient.FindRecipient("1A2B3C"))

        ' A participant leaves the list (the panel's OnParticipantRemoved): its conversation stays.
        Dim ada = Recipient.CreateWithParticipant(Participant(list, "Ada", "Lovelace", "4D5E6F"), Me)
        Dim talk As New Conversation("4D5E6F")
        ' Clearing the participant makes the recipient inactive but keeps its conversation with
        ' 4D5E6F reachable through it.
        ada.SetParticipant(Nothing)
        Assert.False(ada.IsActive)
        Assert.Same(talk, ada.Conversation)
    End Sub

    <Fact>
    Public Sub OnlyAnActiveWebSessionCarriesMessagesAndOnlyToADevice()
        Dim list As New TTParticipantList
        Dim everyone As New Everyone(Me)
        Dim withDevice = Recipient.CreateWithParticipant(Participant(list, "Grace", "Hopper", "1A2B3C"), Me)
        Dim withoutDevice = Recipient.CreateWithParticipant(Participant(list, "Alan", "Turing"), Me)

        ' With the web session off, neither Everyone nor a recipient with a device can receive.
        ' Once it is on, both can, yet a recipient whose participant has no device still cannot.
        Assert.False(everyone.CanReceiveMessages)
        Assert.False(withDevice.CanReceiveMessages)
        ResponseWareSessionIsActive = True
        Assert.True(everyone.CanReceiveMessages)
        Assert.True(withDevice.CanReceiveMessages)
        Assert.False(withoutDevice.CanReceiveMessages)
        Assert.Equal("Send to Hopper, Grace", withDevice.SendText)
        Assert.Equal("Send to Everyone", everyone.SendText)
    End Sub

    <Fact>
    Public Sub MessageNamesItsSenderAndTellsParticipantEventsApart()
        Dim list As New TTParticipantList
        Recipient.CreateWithParticipant(Participant(list, "Grace", "Hopper", "1A2B3C"), Me)

        Dim joined As New Message(TTMessage.MessageType.JOIN_EVENT, "joined", "1A2B3C", "")
        Dim fromUnknown As New Message(TTMessage.MessageType.INDIVIDUAL_TO_ALL, "hi", "4D5E6F", "")
        Dim fromPresenter As New Message(TTMessage.MessageType.PRESENTER_TO_ALL, "Quiz now", Nothing, Nothing)

        ' From maps a known device ID to its recipient's name and falls back to the raw device ID
        ' for an unknown one. It gives Me when the sender is Nothing.
        Assert.Equal("Hopper, Grace", joined.From)
        Assert.True(joined.IsEvent)
        Assert.Equal("4D5E6F", fromUnknown.From)
        Assert.False(fromUnknown.IsEvent)
        Assert.Equal("Me", fromPresenter.From)
    End Sub
End Class
