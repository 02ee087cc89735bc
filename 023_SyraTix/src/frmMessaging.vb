' Runs the messaging window, which sends text to every device, to one registered recipient, or to
' a participant looked up from typed text. The recipient drop-down is bound to a list with an "all
' devices" entry first, a "specific device" entry last, and registered recipients between them;
' AddRecipient rebuilds that middle part. The participant-information drop-down decides which
' RecipientDisplay property the recipient list shows and how typed text is matched to a
' participant. Sending is enabled only while the response source reports its wireless connection;
' the flag is refreshed on load and whenever the shared channel manager reports a device change.
Imports System.ComponentModel
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTResponseSources.Devices

Public Class frmMessaging

#Region "Private Local Variables"
    ''' <summary>
    ''' Binding list for cboRecipient: index 0 is the all-devices entry and the last index is the
    ''' specific-device entry. Send and selection logic depend on these two positions.
    ''' </summary>
    Private oRecipientComboData As ArrayList
    ''' <summary>
    ''' Registered recipients keyed by device ID; the key blocks duplicates and the values fill the
    ''' middle of the combo list.
    ''' </summary>
    Private oRecipientDisplay As Dictionary(Of String, RecipientDisplay)
    ''' <summary>
    ''' Bound to the shared channel manager when the form is built, so DevicesChanged reaches this
    ''' form.
    ''' </summary>
    Private WithEvents oChannelManager As Lorvonia.TTResponseSources.TTChannelManager = ResponseDevices.m_oChannelManager

    'Local flag to keep track of the state of the RWWConnnection
    Private m_RWWConnected As Boolean = False
#End Region
    ''' <summary>
    ''' Read-only combo row; its property names are used as DisplayMember and ValueMember strings,
    ''' so renaming a property breaks the binding silently.
    ''' </summary>
    Public Class RecipientDisplay
        Private _DeviceID As String
        Private _Name As String
        Private _UserID As String

        Public ReadOnly Property DeviceID As String
            Get
                Return _DeviceID
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property UserID As String
            Get
                Return _UserID
            End Get
        End Property
        Public Sub New(ByVal sDeviceID As String, ByVal sName As String, ByVal sUserID As String)
            _DeviceID = sDeviceID
            _Name = sName
            _UserID = sUserID
        End Sub
    End Class
    ''' <summary>
    ''' A device ID already present is ignored. The shown name is the participant's DisplayName only
    ''' when a first or last name exists, and the user data falls back to the device ID.
    ''' </summary>
    Public Sub AddRecipient(ByVal sDeviceID As String, ByVal oParticipant As TTParticipant)
        If oRecipientDisplay.ContainsKey(sDeviceID) Then
            Return
        End If
        'have to find device, if in wireless network 'name (assigned)' else just 'name'
        Dim sID As String = sDeviceID
        Dim sUserInfo As String = sDeviceID
        If oParticipant IsNot Nothing Then
            If (oParticipant.FirstName <> "") Or (oParticipant.LastName <> "") Then
                sID = oParticipant.DisplayName
            End If
            If oParticipant.Userinfo <> "" Then
                sUserInfo = oParticipant.Userinfo
            End If
        End If
        Dim oRD As New RecipientDisplay(sDeviceID, sID, sUserInfo)
        oRecipientDisplay.Add(sDeviceID, oRD)
        ' Removes every middle entry and keeps both ends, e.g. [All, A, B, Specific] has Count 4,
        ' so RemoveRange(1, 2) leaves [All, Specific] before the dictionary values are inserted at
        ' 1.
        If oRecipientComboData.Count > 2 Then
            oRecipientComboData.RemoveRange(1, oRecipientComboData.Count - 2)
        End If
        oRecipientComboData.InsertRange(1, oRecipientDisplay.Values)
        ' The current selection and any typed device ID are saved first, because rebinding can
        ' move the selection and the selection handler clears txtDevID when the last entry is not
        ' selected.
        oRD = DirectCast(cboRecipient.SelectedItem, RecipientDisplay)
        Dim sSelection As String = ""
        If cboRecipient.SelectedIndex = cboRecipient.Items.Count - 1 Then
            sSelection = txtDevID.Text
        End If
        ' Binding is suspended around the reassignment and the saved item and text are restored
        ' afterwards, so the user's choice survives the rebuild.
        cboRecipient.BindingContext(cboRecipient.DataSource).SuspendBinding()
        cboRecipient.DataSource = oRecipientComboData
        cboRecipient.BindingContext(cboRecipient.DataSource).ResumeBinding()
        cboRecipient.SelectedItem = oRD
        If sSelection <> "" Then
            txtDevID.Text = sSelection
        End If
    End Sub
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        CYVIRO.Common.RTLAlignForm(Me)
        ' Add any initialization after the InitializeComponent() call.
        txtDevID.Enabled = False
        ' Both collections must exist before InitializeRecipientCombo, which adds to the list.
        oRecipientComboData = New ArrayList
        oRecipientDisplay = New Dictionary(Of String, RecipientDisplay)
        InitializeParticipantInfo()
        InitializeRecipientCombo()
    End Sub
    ''' <summary>
    ''' Always offers device ID, and offers name or user data only when the session's participant
    ''' list has matching columns. For example, a saved index of 2 becomes 0 when only the device ID
    ''' option remains.
    ''' </summary>
    Public Sub InitializeParticipantInfo()
        Dim iIndex As Integer = 0
        ' On a repeat call, keep the previous choice if it is still offered. Device ID is always present at index 0.
        If cboParticipantInformation.Items.Count > 0 Then
            iIndex = cboParticipantInformation.SelectedIndex
            cboParticipantInformation.Items.Clear()
        End If
        cboParticipantInformation.Items.Add(My.Resources.Localization.FieldDevID)
        If m_oSession IsNot Nothing Then
            If (m_oSession.ParticipantList.HeaderExists("firstname")) Or _
            (m_oSession.ParticipantList.HeaderExists("lastname")) Then
                cboParticipantInformation.Items.Add(My.Resources.Localization.FieldUserName)
            End If
            If (m_oSession.ParticipantList.HeaderExists("userid")) Then
                cboParticipantInformation.Items.Add(My.Resources.Localization.FieldUserData)
            End If
        End If
        If iIndex >= cboParticipantInformation.Items.Count Then
            iIndex = 0
        End If
        cboParticipantInformation.SelectedIndex = iIndex
    End Sub
    Public Sub InitializeRecipientCombo()
        ' Each sentinel carries the same text in all three fields, so it shows the same label
        ' whatever DisplayMember is chosen.
        oRecipientComboData.Add(New RecipientDisplay(My.Resources.Localization.AllDevices, My.Resources.Localization.AllDevices, My.Resources.Localization.AllDevices))
        oRecipientComboData.Add(New RecipientDisplay(My.Resources.Localization.SpecificDev, My.Resources.Localization.SpecificDev, My.Resources.Localization.SpecificDev))
        ' Items are cleared before DataSource is set, because a data-bound combo does not allow
        ' direct item changes.
        cboRecipient.Items.Clear()
        cboRecipient.DataSource = oRecipientComboData
        cboRecipient.ValueMember = "DeviceID"
        cboRecipient.DisplayMember = "DeviceID"
    End Sub

    Private Sub cboRecipient_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboRecipient.SelectedIndexChanged
        'The last entry in the box gives the option of a specific Dev ID
        If cboRecipient.SelectedIndex = cboRecipient.Items.Count - 1 Then
            txtDevID.Enabled = True
        Else
            txtDevID.Enabled = False
            txtDevID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Cases without a match leave DisplayMember unchanged. The same selection also decides how
    ''' btnSendMsg matches the typed text.
    ''' </summary>
    Private Sub cboParticipantInformation_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboParticipantInformation.SelectedIndexChanged
        'Modify the display member of the cboRecipient drop down for easier recognition.
        Dim sItemSelection As String
        sItemSelection = CStr(cboParticipantInformation.SelectedItem)
        Select Case sItemSelection
            Case My.Resources.Localization.FieldDevID
                cboRecipient.DisplayMember = "DeviceID"
            Case My.Resources.Localization.FieldUserName
                cboRecipient.DisplayMember = "Name"
            Case My.Resources.Localization.FieldUserData
                cboRecipient.DisplayMember = "UserID"
        End Select
    End Sub

    ''' <summary>
    ''' Clear the messaging history
    ''' </summary>
    Private Sub btnClearHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearHistory.Click
        ' The session's stored user feedback is reset too, not just the text box.
        txtMsgHistory.Clear()
        If m_oSession IsNot Nothing Then
            m_oSession.ResetUserFeedback()
        End If
    End Sub

    ''' <summary>
    ''' Send a message to all registered devices or a selected device.
    ''' </summary>
    Private Sub btnSendMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendMsg.Click
        'Send the message to the selected device. The SD Method SendDeviceMessage handles an invalid selection.
        If cboRecipient.SelectedIndex = 0 AndAlso txtMessage.Text <> "" Then
            'Note that this is sending the session message to all devices
            ResponseDevices.SendSessionMessage(txtMessage.Text)
            ' At index 0 the selection handler has already emptied txtDevID, so this logs an empty
            ' device.
            MessagingForm.AddFeedback("", txtDevID.Text, txtMessage.Text)
        ElseIf cboRecipient.SelectedIndex = cboRecipient.Items.Count - 1 AndAlso txtDevID.Text <> "" AndAlso txtMessage.Text <> "" Then
            Dim oParticipant As TTParticipant = Nothing
            Dim sSearchType As String = CStr(cboParticipantInformation.SelectedItem)
            If m_oSession Is Nothing Then
                Exit Sub
            End If
            ' Typed text is matched as a device ID, a display name or a user ID, depending on the
            ' participant-information choice.
            Select Case sSearchType
                Case My.Resources.Localization.FieldDevID
                    oParticipant = m_oSession.ParticipantList.Participants(txtDevID.Text)
                Case My.Resources.Localization.FieldUserName
                    oParticipant = m_oSession.ParticipantList.FindParticipantByDisplayName(txtDevID.Text)
                Case My.Resources.Localization.FieldUserData
                    oParticipant = m_oSession.ParticipantList.FindParticipantByUserID(txtDevID.Text)
            End Select
            If oParticipant Is Nothing AndAlso sSearchType <> My.Resources.Localization.FieldDevID Then
                'Hmm, someone in the list could have an ID that exactly matches a full name
                'last name, first name or user data in other string - obscure case
                '...so just try one more time to use device ID to find a participant
                oParticipant = m_oSession.ParticipantList.Participants(txtDevID.Text)
            End If
            ' With no participant found, the method returns before the session feedback is
            ' recorded and before the message is cleared, so the text can be corrected.
            If oParticipant Is Nothing Then
                Exit Sub
            End If
            ' The assigned device is preferred and the participant's first device is the fallback.
            Dim sDeviceID As String = oParticipant.AssignedDeviceID
            If sDeviceID = "" AndAlso oParticipant.DeviceCount > 0 Then
                sDeviceID = oParticipant.Device(0)
            End If
            If sDeviceID <> "" Then
                ResponseDevices.SendDeviceMessage(sDeviceID, txtMessage.Text)
                MessagingForm.AddFeedback("", sDeviceID, txtMessage.Text)
            End If
        ElseIf cboRecipient.SelectedIndex > 0 AndAlso cboRecipient.SelectedIndex < cboRecipient.Items.Count - 1 AndAlso txtMessage.Text <> "" Then
            'Send the message to a device thaat has already been registered.
            Dim oRD As RecipientDisplay = DirectCast(cboRecipient.SelectedItem, RecipientDisplay)
            If oRD Is Nothing Then
                Exit Sub
            End If
            ResponseDevices.SendDeviceMessage(oRD.DeviceID, txtMessage.Text)
            MessagingForm.AddFeedback("", oRD.DeviceID, txtMessage.Text)
        Else
            Exit Sub
        End If
        ' Every branch that did not exit records the text in the session feedback as "P" with the
        ' current time.
        If m_oSession IsNot Nothing Then
            m_oSession.AddFeedback("P", txtMessage.Text, Now)
        End If
        ' Clearing the text fires txtMessage_TextChanged, which disables the send button again.
        txtMessage.Text = ""     'reset update control
    End Sub

    Private Sub frmMessaging_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Raised on every activation, so showing the form counts as reading the messages.
        MessagingForm.RaiseMessagesViewedEvent()
    End Sub
    Private Sub frmMessaging_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Assigning Nothing to a WithEvents field detaches its handlers, so the shared channel
        ' manager stops calling into a disposed form.
        oChannelManager = Nothing
    End Sub
    ''' <summary>
    ''' Handle the closing event
    ''' </summary>
    Private Sub frmFeedback_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'hide the form instead of closing
        Me.Hide()
        ' The close is cancelled so the same instance, with its history and recipients, is reused
        ' when the form is shown again.
        e.Cancel = True
        If IsNothing(m_ofrmMain) = False Then
            ' The main form's messaging button is deselected to match the hidden window.
            m_ofrmMain.btnMessaging.Selected = False
        End If

    End Sub
    Private Sub frmMessaging_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection state is read once on load; after that only DevicesChanged updates it.
        m_RWWConnected = ResponseDevices.m_oResponseSource.RWWConnected
        ToggleSendMessageOption(m_RWWConnected)
    End Sub
    Private Sub frmFeedback_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Refresh()
    End Sub
    Private Sub txtMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged
        ' Both a non-empty message and a live connection are required, so typing cannot enable
        ' sending while disconnected.
        If txtMessage.Text.Length > 0 AndAlso m_RWWConnected Then
            btnSendMsg.Enabled = True
        Else
            btnSendMsg.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Each device change re-reads the connection state and re-applies the control states.
    ''' </summary>
    Private Sub oChannelManager_DevicesChanged() Handles oChannelManager.DevicesChanged
        m_RWWConnected = ResponseDevices.m_oResponseSource.RWWConnected

        ToggleSendMessageOption(m_RWWConnected)
    End Sub
    ''' <summary>
    ''' The recipient choice follows the connection state alone, while the send button also needs
    ''' message text.
    ''' </summary>
    Private Sub ToggleSendMessageOption(ByVal enabled As Boolean)
        cboRecipient.Enabled = enabled
        btnSendMsg.Enabled = enabled AndAlso (txtMessage.Text.Length > 0)
    End Sub
End Class
