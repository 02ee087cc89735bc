' Runs a chat panel in which the presenter exchanges messages with participants, with a recipient
' list and a search box over recipients. Incoming and sent messages arrive through the viewer
' callbacks and pass through AddMessage. AddMessage copies every message into the All Chat
' conversation, and also into the Everyone conversation or the per-device conversation, then moves
' the latest individual sender to the top of the list. Every change of shown recipient ends in
' RecipientChanged. That method rebinds the message list, restores the saved draft and scroll
' position, and sets up the input box. Recipient.Recipients, the recipient and conversation
' lookups, and messageSettings are class-level state, so the session methods must clear and
' rebuild them. Initialize has to supply the controller and settings before anyone sends or
' changes settings.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Globalization
Imports Lorvonia.TTSessionLibrary
Imports TTPollingController

Partial Public Class TTMessageControl
    Implements ITTMessagingViewer, ITTParticipantListViewer, IMessagePanel

    ''' <summary>
    ''' Shared, so every instance of the control reads and writes one settings object. Initialize
    ''' replaces it, and the column-width, zoom and show-events handlers write back into it.
    ''' </summary>
    Public Shared messageSettings As iTTMessageSettings


    ''' <summary>
    ''' Set by Initialize and cleared by Cleanup. btnSendMessage_Click calls it directly, so
    ''' Initialize must run before any send.
    ''' </summary>
    Private _messagingController As ITTMessagingController

    Public ReadOnly Property MessagingController() As ITTMessagingController
        Get
            Return _messagingController
        End Get
    End Property

    Private _responseWareSessionActive As Boolean = False

    ''' <summary>
    ''' Setting this makes each recipient recompute its properties and re-runs RecipientChanged on
    ''' the shown recipient, so the input box and placeholder reflect the new state. It also decides
    ''' whether a saved draft is restored when a recipient is selected.
    ''' </summary>
    Public Property ResponseWareSessionIsActive As Boolean Implements IMessagePanel.ResponseWareSessionIsActive
        Get
            Return _responseWareSessionActive
        End Get
        Set(ByVal value As Boolean)
            _responseWareSessionActive = value
            For Each recipient As Recipient In Recipient.Recipients
                recipient.UpdateProperties()
            Next
            RecipientChanged(_currentRecipient)
        End Set
    End Property

    ''' <summary>
    ''' Set in the PreviewGotKeyboardFocus handlers of txtSearch and lstSearch. WPF raises the new
    ''' element's preview event before the old element's LostFocus, so moving between the two keeps
    ''' the results open. The new element's GotFocus then clears the flag.
    ''' </summary>
    Private searchKeepingFocus As Boolean = False

    ''' <summary>
    ''' The recipient whose conversation is shown. It is assigned only in FilterMessageList, and
    ''' many handlers dereference it without a check.
    ''' </summary>
    Friend _currentRecipient As Recipient = Nothing
    ''' <summary>
    ''' Group entries shown in itemAllChat and itemEveryone. AddMessage puts every message into
    ''' _allChat but only presenter-to-all messages into _everyone.
    ''' </summary>
    Friend _allChat As Recipient = New AllChat(Me)
    Friend _everyone As Recipient = New Everyone(Me)

    Private _pList As TTParticipantList
    Private _session As TTSession
    ''' <summary>
    ''' True while RecipientChanged runs. The text, scroll and selection events it triggers then
    ''' leave the saved draft and scroll offset alone and do not snap the selection to Everyone.
    ''' </summary>
    Private _updatingSelection As Boolean = False
    ''' <summary>
    ''' True while Recipient.Recipients is reordered or replaced, so a briefly empty selection in
    ''' lstRecipients does not select Everyone.
    ''' </summary>
    Private _sorting As Boolean = False
    ''' <summary>
    ''' The Copy command binding is added on the first GotFocus, and this flag keeps later focus
    ''' events from adding it again.
    ''' </summary>
    Private _copyBindingAdded As Boolean = False

    Public Event ShowAlert(ByVal message As String, ByVal title As String)

    Public Sub New()
        InitializeComponent()
        ' SelectionChanged is reached through the Recipient type, not an instance, so Cleanup
        ' removes this handler again.
        AddHandler Recipient.SelectionChanged, AddressOf RecipientChanged
        itemEveryone.Content = _everyone
        itemAllChat.Content = _allChat
        _allChat.IsSelected = True
        If CYVIRO.TTStyle.IsNewUI Then
            Me.btnSendMessage.Style = FindResource("DarkButton")
        End If
        lstRecipients.ItemsSource = Recipient.Recipients
        ' The list starts bound to the Everyone conversation. FilterMessageList rebinds it
        ' whenever a recipient is shown.
        lstMessages.ItemsSource = _everyone.Conversation.Messages
    End Sub

    ''' <summary>
    ''' Applies the same style choice as the constructor so a later style switch takes effect.
    ''' Setting Nothing returns the button to its default look.
    ''' </summary>
    Public Sub UpdateUI()
        If CYVIRO.TTStyle.IsNewUI Then
            Me.btnSendMessage.Style = FindResource("DarkButton")
        Else
            Me.btnSendMessage.Style = Nothing
        End If
    End Sub

    ''' <summary>
    ''' session must not be Nothing, because its ParticipantList is read before any check. A saved
    ''' column width is applied only when it is above 0. The recipients are then sorted, active ones
    ''' first.
    ''' </summary>
    Public Sub Initialize(ByVal session As TTSession, ByRef messagingController As ITTMessagingController, ByVal settings As iTTMessageSettings)
        _session = session
        _pList = session.ParticipantList
        _messagingController = messagingController
        messageSettings = settings

        chkShowEvents.IsChecked = messageSettings.ShowParticipantEvents

        If _session IsNot Nothing AndAlso _session.ParticipantList IsNot Nothing Then
            For Each participant In session.ParticipantList.Participants
                Recipient.CreateWithParticipant(participant, Me)
            Next
        End If

        If messageSettings.RecipientColumnWidth > 0 Then
            colLeft.Width = New System.Windows.GridLength(messageSettings.RecipientColumnWidth, GridUnitType.Pixel)
        End If
        uiScaleSlider.Value = messageSettings.ZoomLevel
        RecipientSort()
    End Sub


    ''' <summary>
    ''' Routes one message into the conversations it belongs to. For example,
    ''' INDIVIDUAL_TO_PRESENTER from device "A" goes to All Chat and to A's conversation, creates
    ''' A's conversation or recipient if missing, and moves A to the top. A PRESENTER_TO_INDIVIDUAL
    ''' message goes to All Chat and the destination's conversation. Any other type reaches only All
    ''' Chat.
    ''' </summary>
    Private Sub AddMessage(ByVal senderDeviceId As String, ByVal Text As String, ByVal TimeStamp As Date, ByVal type As TTMessage.MessageType, Optional ByVal destination As String = "")
        Dim m = New Message(type, Text, senderDeviceId, destination)
        m.TimeStamp = TimeStamp

        Dim updateChatPosition = False

        ' Each message lands in All Chat first, whatever its type. The auto-scroll check runs only
        ' when the affected conversation is the visible one.
        _allChat.Conversation.AddMessage(m)
        If _currentRecipient Is _allChat AndAlso Me.Visibility = Windows.Visibility.Visible Then
            updateChatPosition = ScrollIfAtBottom()
        End If


        Select Case type
            Case TTMessage.MessageType.PRESENTER_TO_ALL
                _everyone.Conversation.AddMessage(m)
                If _currentRecipient Is _everyone AndAlso Me.Visibility = Windows.Visibility.Visible Then
                    updateChatPosition = ScrollIfAtBottom()
                End If

            Case TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, TTMessage.MessageType.INDIVIDUAL_TO_ALL
                ' The conversation and the recipient are looked up separately, so either can
                ' already exist while the other is created here.
                Dim conversation As Conversation = Conversation.FindConversation(m.SourceDeviceID)
                If conversation Is Nothing Then
                    conversation = New Conversation(m.SourceDeviceID)
                End If
                conversation.AddMessage(m)

                'Keep the list of conversations sorted, newest at top.
                Dim recipient As Recipient = Recipient.FindRecipient(m.SourceDeviceID)
                If recipient Is Nothing Then
                    ' A sender that has no participant entry still gets a recipient built from its
                    ' device id.
                    recipient = Recipient.CreateWithDeviceId(m.SourceDeviceID, Me)
                End If
                If _currentRecipient Is recipient AndAlso Me.Visibility = Windows.Visibility.Visible Then
                    updateChatPosition = ScrollIfAtBottom()
                End If
                ' If the moved sender is the shown recipient, PlaceNewestSenderAtTop re-runs
                ' RecipientChanged.
                PlaceNewestSenderAtTop(recipient)

            Case TTMessage.MessageType.PRESENTER_TO_INDIVIDUAL
                Dim conversation As Conversation = Conversation.FindConversation(m.RecipientDeviceID)
                If conversation Is Nothing Then
                    conversation = New Conversation(m.RecipientDeviceID)
                End If
                conversation.AddMessage(m)

                Dim recipient As Recipient = Recipient.FindRecipient(m.RecipientDeviceID)
                If recipient Is Nothing Then
                    recipient = Recipient.CreateWithDeviceId(m.RecipientDeviceID, Me)
                End If
                ' If the shown recipient had no conversation, FilterMessageList bound a throwaway
                ' empty list. Now that the conversation exists, the message list is pointed at the
                ' real one.
                If _currentRecipient Is recipient AndAlso lstMessages.ItemsSource IsNot _currentRecipient.Conversation.Messages Then
                    lstMessages.ItemsSource = _currentRecipient.Conversation.Messages
                End If
                If _currentRecipient Is recipient AndAlso Me.Visibility = Windows.Visibility.Visible Then
                    updateChatPosition = ScrollIfAtBottom()
                End If

        End Select

        ' ScrollIfAtBottom scrolled before the new item was laid out. UpdateLayout measures the
        ' new item so this second ScrollToBottom reaches the true end of the list.
        If updateChatPosition Then
            Me.UpdateLayout()
            scrMessages.ScrollToBottom()
        End If
    End Sub

    ''' <summary>
    ''' Applies a new selection. An individual that can receive messages gets an enabled input box.
    ''' One that cannot gets a hidden box and the cannot-receive placeholder. A group entry that
    ''' cannot receive gets the no-group-messaging placeholder.
    ''' </summary>
    Private Sub RecipientChanged(ByVal current As Recipient)
        ' Clearing txtMessage.Text below raises TextChanged. Without this flag that event would
        ' erase the conversation's draft before it is restored.
        _updatingSelection = True

        FilterMessageList(current)

        If current IsNot Nothing AndAlso (Not current Is _everyone) And (Not current Is _allChat) Then
            lstRecipients.ScrollIntoView(current)
            If current.CanReceiveMessages Then
                txtMessage.IsEnabled = True
                txtMessage.Text = ""
                txtMessage.Visibility = Windows.Visibility.Visible
                txtMessagePlaceholder.Text = My.Resources.Localization.EnterMessagePlaceHolderText
            Else
                txtMessage.IsEnabled = False
                txtMessage.Text = ""
                txtMessage.Visibility = Windows.Visibility.Hidden
                txtMessagePlaceholder.Text = My.Resources.Localization.DeviceCannotReceiveMessage
            End If
        Else
            If current IsNot Nothing Then
                If current Is _everyone OrElse current Is _allChat Then
                    ' Clearing the list selection raises lstRecipients_SelectionChanged with no
                    ' item. _updatingSelection keeps that event from switching to Everyone.
                    lstRecipients.SelectedIndex = -1

                    If current.CanReceiveMessages Then
                        txtMessage.IsEnabled = True
                        txtMessage.Text = ""
                        txtMessage.Visibility = Windows.Visibility.Visible
                        txtMessagePlaceholder.Text = My.Resources.Localization.EnterMessagePlaceHolderText
                    Else
                        txtMessage.IsEnabled = False
                        txtMessage.Text = ""
                        txtMessage.Visibility = Windows.Visibility.Hidden
                        txtMessagePlaceholder.Text = My.Resources.Localization.NoGroupMessaging
                    End If
                End If
            End If


        End If

        ' Runs after the text was cleared above, so a saved draft replaces the empty text.
        UpdateMessageTextAndScrollPositionOnRecipientSelection(current)

        ' The send button is enabled only when a draft was restored and the recipient can receive
        ' messages.
        If Not String.IsNullOrEmpty(txtMessage.Text) AndAlso current.CanReceiveMessages Then
            btnSendMessage.IsEnabled = True
        Else
            btnSendMessage.IsEnabled = False
        End If

        _updatingSelection = False
    End Sub

    ''' <summary>
    ''' The draft is restored only while ResponseWareSessionIsActive is True. For scrolling, take an
    ''' extent of 900 and a viewport of 400, so the maximum offset is 500. A saved offset of 0
    ''' scrolls to the top, 500 or more scrolls to the bottom, and 200 is restored exactly.
    ''' </summary>
    Private Sub UpdateMessageTextAndScrollPositionOnRecipientSelection(recipient As Recipient)
        If recipient IsNot Nothing AndAlso recipient.Conversation IsNot Nothing Then
            If Not String.IsNullOrEmpty(recipient.Conversation.UnsentMessageInConversation) AndAlso ResponseWareSessionIsActive Then
                txtMessage.Text = recipient.Conversation.UnsentMessageInConversation
                txtMessage.Visibility = Windows.Visibility.Visible
            End If
            ' A one-shot flag: it is used here and then reset, so the next selection restores the
            ' saved offset instead.
            If recipient.Conversation.ScrollToBottomWhenNextSelected Then
                scrMessages.ScrollToBottom()
                recipient.Conversation.ScrollToBottomWhenNextSelected = False
            Else
                'Make sure scroll bar is updated before restoring scroll position
                Me.UpdateLayout()
                If recipient.Conversation.VerticalScrollOffset <= 0 Then
                    scrMessages.ScrollToTop()
                ElseIf recipient.Conversation.VerticalScrollOffset >= scrMessages.ExtentHeight - scrMessages.ViewportHeight Then
                    scrMessages.ScrollToBottom()
                Else
                    scrMessages.ScrollToVerticalOffset(recipient.Conversation.VerticalScrollOffset)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Group entries send a broadcast and any other recipient gets a direct send to its DeviceId.
    ''' Clear then raises TextChanged, which empties the draft and disables the button.
    ''' </summary>
    Private Sub btnSendMessage_Click(sender As Object, e As RoutedEventArgs) Handles btnSendMessage.Click
        If _currentRecipient Is _everyone OrElse _currentRecipient Is _allChat Then
            _messagingController.BroadcastMessage(Nothing, txtMessage.Text)
        Else
            _messagingController.SendMessage(Nothing, _currentRecipient.DeviceId, txtMessage.Text)
        End If

        txtMessage.Clear()
    End Sub

    ''' <summary>
    ''' Copies the command parameter string, not the current text selection.
    ''' </summary>
    Private Sub CopyExecuted(sender As Object, e As ExecutedRoutedEventArgs)
        Clipboard.SetText(CType(e.Parameter, String))
    End Sub

    Private Sub CanCopy(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' GotFocus is a bubbling routed event, so this runs whenever focus enters any child of the
    ''' control.
    ''' </summary>
    Private Sub TTMessageControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        _currentRecipient.HasNewMessage = False
        If Not _copyBindingAdded Then
            Me.CommandBindings.Add(New CommandBinding(ApplicationCommands.Copy, New ExecutedRoutedEventHandler(AddressOf CopyExecuted), New CanExecuteRoutedEventHandler(AddressOf CanCopy)))
            _copyBindingAdded = True
        End If
    End Sub

    ''' <summary>
    ''' Empties the class-level recipient list and both lookups and drops the group entries. After
    ''' this the session methods and AddMessage cannot be used on this instance, since they
    ''' dereference _everyone and _allChat.
    ''' </summary>
    Public Sub Cleanup()
        _messagingController = Nothing
        Recipient.ClearLookUp()
        RemoveHandler Recipient.SelectionChanged, AddressOf RecipientChanged

        If Recipient.Recipients IsNot Nothing AndAlso Recipient.Recipients.Count > 0 Then
            Recipient.Recipients.Clear()
        End If

        Conversation.ClearLookUp()

        If _currentRecipient IsNot Nothing Then
            _currentRecipient = Nothing
        End If

        If _everyone IsNot Nothing Then
            _everyone = Nothing
        End If

        If _allChat IsNot Nothing Then
            _allChat = Nothing
        End If

        If _pList Is Nothing Then

        Else
            _pList = Nothing
        End If

        If _session Is Nothing Then

        Else
            _session = Nothing
        End If
    End Sub

    Private Sub itemAllChat_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles itemAllChat.MouseDown
        _allChat.IsSelected = True
    End Sub

    Private Sub itemEveryone_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles itemEveryone.MouseDown
        _everyone.IsSelected = True
    End Sub

    ''' <summary>
    ''' SelectedItem is typed Object, so setting IsSelected is late bound. An empty selection falls
    ''' back to Everyone unless RecipientChanged or a sort caused it.
    ''' </summary>
    Private Sub lstRecipients_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles lstRecipients.SelectionChanged
        If lstRecipients.SelectedItem IsNot Nothing Then
            lstRecipients.SelectedItem.IsSelected = True
        Else
            If Not _updatingSelection AndAlso Not _sorting Then
                _everyone.IsSelected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the scroll offset of each conversation for the next time it is selected. Offsets
    ''' produced while RecipientChanged rebinds and repositions the list are skipped, so they cannot
    ''' overwrite the offset being restored.
    ''' </summary>
    Private Sub scrMessages_Scrolled(sender As Object, e As System.Windows.Controls.ScrollChangedEventArgs) Handles scrMessages.ScrollChanged
        If Not _updatingSelection AndAlso _currentRecipient IsNot Nothing AndAlso _currentRecipient.Conversation IsNot Nothing Then
            _currentRecipient.Conversation.VerticalScrollOffset = e.VerticalOffset
        End If
    End Sub

    ''' <summary>
    ''' Keeps the draft of each conversation in step with the box. The button is enabled only when
    ''' there is text and the recipient can receive messages.
    ''' </summary>
    Private Sub txtMessages_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtMessage.TextChanged
        If Not _updatingSelection Then
            If String.IsNullOrEmpty(txtMessage.Text) Then
                If _currentRecipient.Conversation IsNot Nothing Then
                    _currentRecipient.Conversation.UnsentMessageInConversation = ""
                End If
                btnSendMessage.IsEnabled = False
            Else
                If _currentRecipient.Conversation IsNot Nothing Then
                    _currentRecipient.Conversation.UnsentMessageInConversation = txtMessage.Text
                End If

                If _currentRecipient.CanReceiveMessages Then btnSendMessage.IsEnabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Modifiers must equal Shift exactly. Shift+Enter turns on AcceptsReturn for this keypress so
    ''' the box inserts a line break. Plain Enter, or Ctrl+Shift+Enter, sends if the button is
    ''' enabled.
    ''' </summary>
    Private Sub txtMessages_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles txtMessage.PreviewKeyDown
        If e.KeyboardDevice.Modifiers = ModifierKeys.Shift Then
            If e.Key = Key.Enter Or e.Key = Key.Return Then
                txtMessage.AcceptsReturn = True
            End If
        Else
            If e.Key = Key.Enter Or e.Key = Key.Return Then
                If btnSendMessage.IsEnabled Then btnSendMessage_Click(sender, New RoutedEventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turning AcceptsReturn off on Enter release limits multi-line input to the Shift+Enter press
    ''' itself.
    ''' </summary>
    Private Sub txtMessages_KeyUP(sender As Object, e As KeyEventArgs) Handles txtMessage.KeyUp
        If e.Key = Key.Enter Or e.Key = Key.Return Then
            txtMessage.AcceptsReturn = False
        End If
    End Sub

    ''' <summary>
    ''' Called from outside when the hosting form gains focus. It clears the shown recipient's
    ''' unread marker and the search focus flag.
    ''' </summary>
    Public Sub ClearHasNewMessageIndicatorOnFormFocused()
        _currentRecipient.HasNewMessage = False
        searchKeepingFocus = False
    End Sub

    ''' <summary>
    ''' Does nothing for Nothing. Otherwise it resets any earlier alert, makes recipient the shown
    ''' one, and binds its messages, or a new empty list if it has none. Only an individual
    ''' recipient with no messages and an empty DeviceId gets the unable-to-message alert in place
    ''' of the message list.
    ''' </summary>
    Private Sub FilterMessageList(recipient As Recipient)
        If recipient Is Nothing Then Return

        txtAlert.Visibility = Windows.Visibility.Hidden
        txtAlert.Height = 0
        txtAlert.Margin = New Thickness(0)
        scrMessages.Visibility = Windows.Visibility.Visible

        _currentRecipient = recipient

        If _currentRecipient.Conversation IsNot Nothing AndAlso _currentRecipient.Conversation.Messages IsNot Nothing Then
            lstMessages.ItemsSource = _currentRecipient.Conversation.Messages
        Else
            lstMessages.ItemsSource = New BindingList(Of Message)
        End If
        txtMessageHeader.Text = _currentRecipient.Name
        txtButtonSendMessageText.Text = _currentRecipient.SendText

        If _currentRecipient IsNot _everyone AndAlso _currentRecipient IsNot _allChat Then
            If _currentRecipient.Conversation Is Nothing _
                OrElse (_currentRecipient.Conversation IsNot Nothing _
                AndAlso (_currentRecipient.Conversation.Messages.Count < 1)) Then

                If lstMessages.Items.Count < 1 AndAlso String.IsNullOrEmpty(recipient.DeviceId) Then
                    scrMessages.Visibility = Windows.Visibility.Hidden
                    txtAlert.Margin = New Thickness(3)
                    txtAlert.Text = Common.DisplayString(My.Resources.Localization.UnableToMessageMessage, recipient.Name)
                    txtAlert.Visibility = Windows.Visibility.Visible
                    ' Sizes the alert area to ten text lines.
                    txtAlert.Height = txtAlert.LineHeight * 10
                End If
            End If
        End If

    End Sub

    Private Sub PlaceNewestSenderAtTop(newestSender As Recipient)
        ' Remove and Insert briefly leave the list with no selected item. _sorting stops
        ' lstRecipients_SelectionChanged from jumping to Everyone, and the panel is reapplied
        ' afterwards if the moved sender is the one shown.
        _sorting = True
        ' If newestSender is not yet in the list, Remove finds nothing and the Insert simply adds
        ' it at the top.
        Recipient.Recipients.Remove(newestSender)
        Recipient.Recipients.Insert(0, newestSender)
        lstRecipients.ItemsSource = Recipient.Recipients
        _sorting = False
        If newestSender Is _currentRecipient Then
            RecipientChanged(_currentRecipient)
        End If
    End Sub

    ''' <summary>
    ''' A stable partition: active recipients first, then inactive ones, each group keeping its
    ''' order. For example, [A inactive, B active, C active] becomes [B, C, A]. The list is replaced
    ''' only when the order differs.
    ''' </summary>
    Private Sub RecipientSort()
        _sorting = True

        Dim listActive = New List(Of Recipient)
        Dim listInactive = New List(Of Recipient)
        For Each recipient As Recipient In Recipient.Recipients
            If recipient.IsActive Then
                listActive.Add(recipient)
            Else
                listInactive.Add(recipient)
            End If
        Next

        Dim listSorted = New List(Of Recipient)

        For Each recipient In listActive
            listSorted.Add(recipient)
        Next

        For Each recipient In listInactive
            listSorted.Add(recipient)
        Next

        Dim Changed = False

        If listSorted.Count <> Recipient.Recipients.Count Then
            Changed = True
        Else
            ' Compares by reference, so a recipient with the same data at another index still
            ' counts as a change.
            For j = 0 To listSorted.Count - 1
                If listSorted(j) IsNot Recipient.Recipients(j) Then
                    Changed = True
                    Exit For
                End If
            Next
        End If

        If Changed Then
            ' The old list is emptied before it is replaced, so anything still bound to it shows
            ' nothing rather than stale entries.
            Recipient.Recipients.Clear()
            Recipient.Recipients = New BindingList(Of Recipient)(listSorted)
            lstRecipients.ItemsSource = Recipient.Recipients
        End If

        _sorting = False
    End Sub

    ''' <summary>
    ''' Walks up the visual tree, starting with current itself. It returns Nothing when no ancestor
    ''' of type T exists.
    ''' </summary>
    Private Shared Function FindAncestor(Of T As {DependencyObject})(current As DependencyObject) As T
        Do
            If TypeOf current Is T Then
                Return CType(current, T)
            End If
            current = VisualTreeHelper.GetParent(current)
        Loop While current IsNot Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' "At bottom" means VerticalOffset equals ScrollableHeight exactly, so an empty or
    ''' non-scrolling list counts as at bottom. Returning True makes AddMessage scroll again once
    ''' the new item is laid out.
    ''' </summary>
    Private Function ScrollIfAtBottom() As Boolean
        Dim updateChatPosition As Boolean
        If scrMessages.VerticalOffset = scrMessages.ScrollableHeight Then
            scrMessages.ScrollToBottom()
            updateChatPosition = True
        Else
            updateChatPosition = False
        End If
        Return updateChatPosition
    End Function

    ''' <summary>
    ''' Always closes the search, even when nothing is selected.
    ''' </summary>
    Private Sub SelectSearchItem()
        If lstSearch.SelectedItem IsNot Nothing Then
            ' Selecting in lstRecipients goes through lstRecipients_SelectionChanged, so a
            ' search pick switches the conversation the same way a click does.
            lstRecipients.SelectedItem = lstSearch.SelectedItem
        End If
        ' Clearing the text raises txtSearch_TextChanged, which also hides the list and resets
        ' searchKeepingFocus.
        txtSearch.Text = ""
        lstSearch.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub lstSearch_GotFocus(sender As Object, e As RoutedEventArgs) Handles lstSearch.GotFocus
        searchKeepingFocus = False
    End Sub

    ''' <summary>
    ''' Closes the search when focus goes somewhere other than txtSearch.
    ''' </summary>
    Private Sub lstSearch_LostFocus(sender As Object, e As RoutedEventArgs) Handles lstSearch.LostFocus
        If Not searchKeepingFocus Then
            txtSearch.Text = ""
            lstSearch.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Fires after the mouse-down has selected the item, so a click picks the item under the
    ''' pointer.
    ''' </summary>
    Private Sub lstSearch_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles lstSearch.PreviewMouseUp
        If lstSearch.SelectedIndex > -1 Then
            SelectSearchItem()
        End If
    End Sub

    Private Sub lstSearch_PreviewGotKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs) Handles lstSearch.PreviewGotKeyboardFocus
        searchKeepingFocus = True
    End Sub

    ''' <summary>
    ''' Up on the first result returns focus to the search box. Enter picks the selected result.
    ''' </summary>
    Private Sub lstSearch_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles lstSearch.PreviewKeyDown
        If e.Key = Key.Up AndAlso lstSearch.SelectedIndex = 0 Then
            txtSearch.Focus()
        ElseIf e.Key = Key.Enter Or e.Key = Key.Return Then
            SelectSearchItem()
        End If
    End Sub

    Private Sub txtSearch_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtSearch.GotFocus
        searchKeepingFocus = False
    End Sub

    ''' <summary>
    ''' Closes the search when focus goes somewhere other than lstSearch.
    ''' </summary>
    Private Sub txtSearch_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtSearch.LostFocus
        If Not searchKeepingFocus Then
            txtSearch.Text = ""
            lstSearch.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub txtSearch_PreviewGotKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs) Handles txtSearch.PreviewGotKeyboardFocus
        searchKeepingFocus = True
    End Sub

    ''' <summary>
    ''' Down moves into the results with the first one selected. Escape clears the text, which hides
    ''' the list through TextChanged.
    ''' </summary>
    Private Sub txtSearch_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.PreviewKeyDown
        If e.Key = Key.Down AndAlso lstSearch.Items.Count > 0 Then
            lstSearch.SelectedIndex = 0
            lstSearch.Focus()
        ElseIf e.Key = Key.Enter Or e.Key = Key.Return Then
            SelectSearchItem()
        ElseIf e.Key = Key.Escape Then
            txtSearch.Text = ""
            searchKeepingFocus = False
        End If
    End Sub

    ''' <summary>
    ''' Matches the text, ignoring case, as a substring of Name, DeviceId or UserId under the
    ''' current UI culture. Each recipient is added at most once, and the results are sorted by
    ''' name. If exactly one recipient matches, for example only "Joanna" for "ann", it is
    ''' preselected so Enter opens it.
    ''' </summary>
    Private Sub txtSearch_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtSearch.TextChanged
        If Not String.IsNullOrEmpty(txtSearch.Text) Then
            Dim filtered = New BindingList(Of Recipient)

            For Each recipient As Recipient In Recipient.Recipients
                If CultureInfo.CurrentUICulture.CompareInfo.IndexOf(recipient.Name, txtSearch.Text, CompareOptions.IgnoreCase) >= 0 Then
                    filtered.Add(recipient)
                End If
                If CultureInfo.CurrentUICulture.CompareInfo.IndexOf(recipient.DeviceId, txtSearch.Text, CompareOptions.IgnoreCase) >= 0 AndAlso Not filtered.Contains(recipient) Then
                    filtered.Add(recipient)
                End If
                If CultureInfo.CurrentUICulture.CompareInfo.IndexOf(recipient.UserId, txtSearch.Text, CompareOptions.IgnoreCase) >= 0 AndAlso Not filtered.Contains(recipient) Then
                    filtered.Add(recipient)
                End If
            Next

            Dim recipients = New List(Of Recipient)(filtered)
            recipients.Sort(New RecipientNameComparer)
            filtered = New BindingList(Of Recipient)(recipients)
            lstSearch.ItemsSource = filtered
            If filtered.Count > 0 Then
                lstSearch.Visibility = Windows.Visibility.Visible
                If filtered.Count = 1 Then
                    lstSearch.SelectedIndex = 0
                Else
                    lstSearch.SelectedIndex = -1
                End If
            Else
                lstSearch.Visibility = Windows.Visibility.Hidden
            End If
        Else
            lstSearch.Visibility = Windows.Visibility.Hidden
            searchKeepingFocus = False
        End If
    End Sub

#Region "ITTMessagingViewer Members"

    Public Sub OnMessageReceived(ByVal sender As String, ByVal message As String, ByVal timeStamp As Date, ByVal type As TTMessage.MessageType) Implements ITTMessagingViewer.OnMessageReceived
        ' A received message carries no destination, so AddMessage uses its default.
        AddMessage(sender, message, timeStamp, type)
    End Sub

    Public Sub OnMessagesCleared() Implements ITTMessagingViewer.OnMessagesCleared
    End Sub

    Public Sub OnMessageSent(ByVal destination As String, ByVal message As String, ByVal timeStamp As Date) Implements ITTMessagingViewer.OnMessageSent
        ' An empty or missing destination is treated as a broadcast. Any other value is a message
        ' to that device.
        If String.IsNullOrEmpty(destination) Then
            AddMessage(Nothing, message, timeStamp, TTMessage.MessageType.PRESENTER_TO_ALL)
        Else
            AddMessage(Nothing, message, timeStamp, TTMessage.MessageType.PRESENTER_TO_INDIVIDUAL, destination)
        End If
    End Sub

    ''' <summary>
    ''' Only the three handled error codes raise ShowAlert. In the failure text the two characters
    ''' backslash and n are replaced by real line breaks.
    ''' </summary>
    Public Sub OnFailedChatSend(ByVal errorCode As ITTMessagingController.ChatErrorCode, messageText As String) Implements ITTMessagingViewer.OnFailedChatSend
        Select Case errorCode
            Case ITTMessagingController.ChatErrorCode.ParticipantNotInSession
                RaiseEvent ShowAlert(My.Resources.Localization.DeviceLeftSessionAlertMessage, My.Resources.Localization.DeviceLeftSessionAlertTitle)

            Case ITTMessagingController.ChatErrorCode.MessageTooLong, ITTMessagingController.ChatErrorCode.UnknownMessageError
                RaiseEvent ShowAlert(Common.DisplayString(My.Resources.Localization.MessageFailedAlertMessage, messageText).Replace("\n", vbNewLine), My.Resources.Localization.MessageFailedAlertTitle)
        End Select
    End Sub

#Region "Complex Filter not Implemented Here"
    Public Sub OnFilterChanged() Implements ITTParticipantListViewer.OnFilterChanged
    End Sub
#End Region

#End Region

#Region "ITTParticipantListViewer Members"

    Public Sub OnParticipantInserted(ByVal newParticipant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantInserted
        ' The sort runs only when CreateWithParticipant returns Nothing.
        If Recipient.CreateWithParticipant(newParticipant, Me) Is Nothing Then
            RecipientSort()
        End If
    End Sub

    Public Sub OnParticipantMoved(ByVal participant As TTParticipant, ByVal oldPosition As Integer, ByVal newPosition As Integer) Implements ITTParticipantListViewer.OnParticipantMoved

    End Sub

    Public Sub OnParticipantRemoved(ByVal oldParticipant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantRemoved
        ' The recipient and its conversation are kept and only detached from the participant, then
        ' the list is re-sorted.
        Dim recipient As Recipient = Recipient.FindRecipient(oldParticipant.Key)
        If recipient IsNot Nothing Then
            recipient.SetParticipant(Nothing)
            RecipientSort()
        End If
    End Sub

    Public Sub OnParticipantInfoChanged(ByVal participant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantInfoChanged
        Dim recipient As Recipient = Recipient.FindRecipient(participant.Key)
        If recipient IsNot Nothing Then
            ' RecipientChanged runs last, so the header and input box show the updated
            ' participant.
            recipient.SetParticipant(participant)
            RecipientSort()
            RecipientChanged(_currentRecipient)
        End If
    End Sub

    ''' <summary>
    ''' OnResetSession runs first, and it also sets _session. The session's stored feedback is then
    ''' replayed in order through AddMessage. After that, every new-message marker is cleared and
    ''' each conversation is set to scroll to the bottom when next selected.
    ''' </summary>
    Public Sub OnContinueSession(ByRef session As TTSession)
        OnResetSession(session)
        txtMessage.Clear()

        If _session.UserFeedBack IsNot Nothing AndAlso _session.UserSubmittedFeedbackCount > 0 Then
            For Each m As TTMessage In _session.UserFeedBack
                AddMessage(m.SourceDeviceID, m.Text, m.TimeStamp, m.Type, m.RecipientDeviceID)
            Next
            _everyone.HasNewMessage = False
            _everyone.Conversation.ScrollToBottomWhenNextSelected = True
            _allChat.HasNewMessage = False
            _allChat.Conversation.ScrollToBottomWhenNextSelected = True

            For Each recipient As Recipient In Recipient.Recipients
                If Not recipient.Conversation Is Nothing Then
                    recipient.HasNewMessage = False
                    recipient.Conversation.ScrollToBottomWhenNextSelected = True
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Empties the group conversations in place and drops the per-device conversations and
    ''' recipients, then rebuilds recipients from the new session. Unlike SetSession, it marks the
    ''' group chats to scroll to the bottom and sorts only when a participant list exists.
    ''' </summary>
    Public Sub OnResetSession(ByRef session As TTSession)

        If Recipient.Recipients IsNot Nothing AndAlso Recipient.Recipients.Count > 0 Then
            Recipient.Recipients.Clear()
            Recipient.ClearLookUp()
        End If

        Conversation.ClearLookUp()

        txtMessage.Clear()

        If _everyone.Conversation.Messages.Count > 0 Then
            _everyone.Conversation.Messages.Clear()
        End If
        _everyone.Conversation.UnsentMessageInConversation = ""
        _everyone.Conversation.ScrollToBottomWhenNextSelected = True 'Empty chat, so scroll doesn't matter
        _everyone.HasNewMessage = False

        If _allChat.Conversation.Messages.Count > 0 Then
            _allChat.Conversation.Messages.Clear()
        End If
        _allChat.Conversation.UnsentMessageInConversation = "" 'not used with this allchat
        _allChat.Conversation.ScrollToBottomWhenNextSelected = True 'Empty chat, so scroll doesn't matter
        _allChat.HasNewMessage = False
        ' All Chat is selected after the clearing, so the emptied group conversation is what is
        ' shown.
        _allChat.IsSelected = True

        _session = session

        If _session IsNot Nothing AndAlso _session.ParticipantList IsNot Nothing Then
            _pList = _session.ParticipantList
            For Each participant In _pList.Participants
                Recipient.CreateWithParticipant(participant, Me)
            Next
            RecipientSort()
        End If
    End Sub

    ''' <summary>
    ''' Performs the same clearing as OnResetSession, but sets each group conversation's saved
    ''' offset to 0 with no scroll-to-bottom flag, and always sorts.
    ''' </summary>
    Public Sub SetSession(ByRef session As TTSession)

        If Recipient.Recipients IsNot Nothing AndAlso Recipient.Recipients.Count > 0 Then
            Recipient.Recipients.Clear()
            Recipient.ClearLookUp()
        End If

        Conversation.ClearLookUp()

        txtMessage.Clear()

        If _everyone.Conversation.Messages.Count > 0 Then
            _everyone.Conversation.Messages.Clear()
        End If

        _everyone.Conversation.UnsentMessageInConversation = ""
        _everyone.Conversation.ScrollToBottomWhenNextSelected = False
        _everyone.Conversation.VerticalScrollOffset = 0

        If _allChat.Conversation.Messages.Count > 0 Then
            _allChat.Conversation.Messages.Clear()
        End If

        _allChat.Conversation.UnsentMessageInConversation = "" 'not used with this allchat
        _allChat.Conversation.ScrollToBottomWhenNextSelected = False
        _allChat.Conversation.VerticalScrollOffset = 0
        _allChat.IsSelected = True

        _session = session

        If _session IsNot Nothing AndAlso _session.ParticipantList IsNot Nothing Then
            _pList = _session.ParticipantList
            For Each participant In _pList.Participants
                Recipient.CreateWithParticipant(participant, Me)
            Next
        End If

        RecipientSort()
    End Sub

    ''' <summary>
    ''' Rebuilds the recipient list but keeps the conversation lookup and the group messages. Only
    ''' drafts, unread markers and scroll positions are reset.
    ''' </summary>
    Public Sub OnParticipantListChanged() Implements ITTParticipantListViewer.OnParticipantListChanged

        txtMessage.Text = ""

        If Recipient.Recipients IsNot Nothing AndAlso Recipient.Recipients.Count > 0 Then
            Recipient.Recipients.Clear()
            Recipient.ClearLookUp()
        End If

        _everyone.Conversation.UnsentMessageInConversation = ""
        _everyone.Conversation.ScrollToBottomWhenNextSelected = True

        _allChat.Conversation.UnsentMessageInConversation = "" 'not used with this allchat
        _allChat.Conversation.ScrollToBottomWhenNextSelected = True
        _allChat.IsSelected = True

        ' With no session, _pList becomes Nothing and the recipient list stays empty.
        _pList = If(_session Is Nothing, Nothing, _session.ParticipantList)

        If _pList IsNot Nothing Then
            For Each participant In _pList.Participants
                Recipient.CreateWithParticipant(participant, Me)
            Next
            RecipientSort()
        End If

        For Each recipient As Recipient In Recipient.Recipients
            If recipient.Conversation IsNot Nothing Then recipient.HasNewMessage = False
            If recipient.Conversation IsNot Nothing Then recipient.Conversation.ScrollToBottomWhenNextSelected = True
            If recipient.Conversation IsNot Nothing Then recipient.Conversation.UnsentMessageInConversation = ""
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Below 500 px the recipient column and splitter collapse to zero width and All Chat is
    ''' selected. At 400 px, for example, colRight.MinWidth becomes 380.
    ''' </summary>
    Private Sub TTMessageControl_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        If e.NewSize.Width < 500 Then
            colLeft.MinWidth = 0
            colLeft.Width = New System.Windows.GridLength(0)
            colLeft.IsEnabled = False
            colSpliter.Width = New System.Windows.GridLength(0)
            colSpliter.IsEnabled = False
            _allChat.IsSelected = True
            If e.NewSize.Width > 20 Then
                colRight.MinWidth = e.NewSize.Width - 20
            End If

            Return
        Else

            ' A MinWidth of 0 marks the collapsed state, which is undone once. After that, the
            ' left column is capped at half the width, for example 400 at 800 px.
            If colLeft.MinWidth = 0 Then
                colLeft.MinWidth = 150
                colLeft.Width = New GridLength(1, GridUnitType.Star)
                colLeft.IsEnabled = True
                colSpliter.Width = New GridLength(1, GridUnitType.Auto)
                colSpliter.IsEnabled = True
                colRight.MinWidth = 340
            Else
                colRight.MinWidth = 100
                colLeft.MaxWidth = e.NewSize.Width / 2
            End If
        End If
    End Sub

    Private Sub lstRecipients_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles lstRecipients.SizeChanged
        If colLeft.ActualWidth > 0 Then
            ' Saves the recipient column width whenever the list is resized, for example by the
            ' splitter. CInt rounds the width, and a collapsed width of 0 is not saved.
            messageSettings.RecipientColumnWidth = CInt(colLeft.ActualWidth)
        End If
    End Sub

    Private Sub uiScaleSlider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles uiScaleSlider.ValueChanged
        ' The check skips any change made before Initialize has set messageSettings.
        If messageSettings IsNot Nothing Then
            messageSettings.ZoomLevel = uiScaleSlider.Value
        End If
    End Sub

    Private Sub chkShowEvents_Checked(sender As Object, e As RoutedEventArgs) Handles chkShowEvents.Checked, chkShowEvents.Unchecked
        ' Handles both Checked and Unchecked. Items.Refresh regenerates the message items so they
        ' reflect the new setting.
        messageSettings.ShowParticipantEvents = chkShowEvents.IsChecked.Value
        lstMessages.Items.Refresh()
    End Sub

    Friend Class RecipientNameComparer
        Implements IComparer(Of Recipient)

        ''' <summary>
        ''' String.Compare is culture-sensitive, and a Nothing name sorts before any text.
        ''' </summary>
        Public Function Compare(x As Recipient, y As Recipient) As Integer Implements IComparer(Of Recipient).Compare
            Return String.Compare(x.Name, y.Name)
        End Function
    End Class

End Class
