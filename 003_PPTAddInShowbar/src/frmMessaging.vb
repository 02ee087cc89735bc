' The showbar's messaging window: hosts TTMessaging's message panel (WPF) and hands it what the bridge sends its viewers.
Imports System.Windows.Forms.Integration
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports TTPollingController
Imports TTMessaging

''' <summary>
''' Every viewer callback, public or through the interfaces, passes straight to the hosted panel and
''' does nothing when no panel was made.
''' </summary>
Public Class frmMessaging
    Inherits Form
    Implements ITTMessagingViewer, ITTParticipantListViewer

    ''' <summary>
    ''' Raised each time the window is activated, after the panel's new-message indicator is
    ''' cleared.
    ''' </summary>
    Public Event ClearBadge()

    Private ReadOnly _settings As iTTMessageSettings
    ''' <summary>The TTMessageControl, reached late-bound so that the window is also made where WPF is missing
    ''' (Mono): there it stays empty and the session still records the messages.</summary>
    Private _panel As Object

    Public Sub New(ByVal session As TTSession, ByVal controller As ITTMessagingController, ByVal settings As iTTMessageSettings)
        _settings = settings
        Text = My.Resources.Localization.Messaging
        ShowInTaskbar = False
        Size = New Size(600, 450)
        ' If building the panel throws, the warning is logged and the form still opens with _panel
        ' left Nothing.
        Try
            _panel = AddPanel(session, controller, settings)
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.Warning, "Messaging panel", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The panel is initialized and its alert handler attached before it goes into the ElementHost,
    ''' which docks it to fill the whole window.
    ''' </summary>
    Private Function AddPanel(ByVal session As TTSession, ByVal controller As ITTMessagingController, ByVal settings As iTTMessageSettings) As Object
        Dim panel As New TTMessageControl()
        panel.Initialize(session, controller, settings)
        AddHandler panel.ShowAlert, AddressOf Panel_ShowAlert
        Controls.Add(New ElementHost With {.Dock = DockStyle.Fill, .Child = panel})
        Return panel
    End Function

    ''' <summary>
    ''' Both properties return the form itself, typed as the interface, since the interface methods
    ''' below are Private and reachable only through that type.
    ''' </summary>
    Public ReadOnly Property MessagingViewer As ITTMessagingViewer
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property ParticipantListViewer As ITTParticipantListViewer
        Get
            Return Me
        End Get
    End Property

    ''' <summary>Redraws the recipients, whose messaging ability depends on the devices.</summary>
    Public Sub DevicesChanged()
        ' Writing the property back with its own value leaves the session state unchanged and only
        ' makes the panel react to the assignment.
        If _panel IsNot Nothing Then _panel.ResponseWareSessionIsActive = _panel.ResponseWareSessionIsActive
    End Sub

    Public Sub UpdateResponseWareSessionIsActive(ByVal isActive As Boolean)
        If _panel IsNot Nothing Then _panel.ResponseWareSessionIsActive = isActive
    End Sub

    Public Sub Cleanup()
        If _panel IsNot Nothing Then _panel.Cleanup()
    End Sub

    ''' <summary>
    ''' The participant list argument is not passed on; the panel's handler takes none.
    ''' </summary>
    Public Sub OnParticipantListChanged(ByVal participantList As TTParticipantList)
        If _panel IsNot Nothing Then _panel.OnParticipantListChanged()
    End Sub

    Public Sub SetSession(ByVal session As TTSession)
        If _panel IsNot Nothing Then _panel.SetSession(session)
    End Sub

    Public Sub OnResetSession(ByVal session As TTSession)
        If _panel IsNot Nothing Then _panel.OnResetSession(session)
    End Sub

    Public Sub OnContinueSession(ByVal session As TTSession)
        If _panel IsNot Nothing Then _panel.OnContinueSession(session)
    End Sub

    ''' <summary>
    ''' The message callbacks arrive from MessagingBridge's events; the panel receives the same
    ''' arguments in the same order.
    ''' </summary>
    Private Sub OnMessageReceived(ByVal sender As String, ByVal message As String, ByVal timeStamp As Date, ByVal type As TTMessage.MessageType) Implements ITTMessagingViewer.OnMessageReceived
        If _panel IsNot Nothing Then _panel.OnMessageReceived(sender, message, timeStamp, type)
    End Sub

    Private Sub OnMessageSent(ByVal destination As String, ByVal message As String, ByVal timeStamp As Date) Implements ITTMessagingViewer.OnMessageSent
        If _panel IsNot Nothing Then _panel.OnMessageSent(destination, message, timeStamp)
    End Sub

    Private Sub OnMessagesCleared() Implements ITTMessagingViewer.OnMessagesCleared
        If _panel IsNot Nothing Then _panel.OnMessagesCleared()
    End Sub

    Private Sub OnFailedChatSend(ByVal errorCode As ITTMessagingController.ChatErrorCode, ByVal messageText As String) Implements ITTMessagingViewer.OnFailedChatSend
        If _panel IsNot Nothing Then _panel.OnFailedChatSend(errorCode, messageText)
    End Sub

    Private Sub OnParticipantListChanged() Implements ITTParticipantListViewer.OnParticipantListChanged
        If _panel IsNot Nothing Then _panel.OnParticipantListChanged()
    End Sub

    Private Sub OnParticipantInserted(ByVal newParticipant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantInserted
        If _panel IsNot Nothing Then _panel.OnParticipantInserted(newParticipant)
    End Sub

    Private Sub OnParticipantRemoved(ByVal oldParticipant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantRemoved
        If _panel IsNot Nothing Then _panel.OnParticipantRemoved(oldParticipant)
    End Sub

    ''' <summary>
    ''' Neither MessagingBridge nor ResponseDisplayBridge subscribes OnParticipantMoved or
    ''' OnFilterChanged; they reach the panel only when called through the interface.
    ''' </summary>
    Private Sub OnParticipantMoved(ByVal participant As TTParticipant, ByVal oldPosition As Integer, ByVal newPosition As Integer) Implements ITTParticipantListViewer.OnParticipantMoved
        If _panel IsNot Nothing Then _panel.OnParticipantMoved(participant, oldPosition, newPosition)
    End Sub

    Private Sub OnFilterChanged() Implements ITTParticipantListViewer.OnFilterChanged
        If _panel IsNot Nothing Then _panel.OnFilterChanged()
    End Sub

    Private Sub OnParticipantInfoChanged(ByVal participant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantInfoChanged
        If _panel IsNot Nothing Then _panel.OnParticipantInfoChanged(participant)
    End Sub

    Private Sub frmMessaging_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The saved location is restored on Load, so it applies every time the form is created.
        _settings.LoadFormLocation(Me)
    End Sub

    Private Sub frmMessaging_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If _panel IsNot Nothing Then _panel.ClearHasNewMessageIndicatorOnFormFocused()
        RaiseEvent ClearBadge()
    End Sub

    ''' <summary>The showbar shows and hides this window; closing it only hides it.</summary>
    Private Sub frmMessaging_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The location is saved on every close attempt, including the user's, which is cancelled
        ' below.
        _settings.SaveFormLocation(Me)
        ' Only a user's close is turned into Hide, which keeps the form and its panel alive for
        ' the next show. Closes for other reasons, such as application exit, go ahead and dispose
        ' the form.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub

    Private Sub Panel_ShowAlert(message As String, title As String)
        ' The alert is shown with this window as owner, so it opens over the messaging window.
        CYVIRO.TTMsgBox.ShowForm(message, MsgBoxStyle.OkOnly, title, Me, "OK")
    End Sub
End Class
