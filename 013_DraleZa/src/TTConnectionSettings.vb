' Shows and edits the connection settings page: receiver channels, presenter card button actions,
' PresenterWare, remote poll ports and the admin channel lock. The constructor takes the shared
' device objects from ResponseDevices and fills the drop-down lists. Load then copies g_oSettings
' into the controls and lists the receivers. After that, each control event writes its value
' straight back to g_oSettings or to the channel manager, so there is no separate save step.
' Channel manager and PresenterWare events keep the receiver list and the confirm button current,
' and RestoreDefaults sends a fresh TCSettings through the same LoadSettings path.
Imports Lorvonia.TTResponseSources
Imports TTUserControls
Imports CYVIRO

Partial Friend Class TTConnectionSettings
    Implements iTTSettingsControl

    ''' <summary>
    ''' These are the shared device objects assigned in the constructor; declaring them WithEvents
    ''' is what lets the Handles clauses below receive DevicesChanged, EnableUI and DisableUI.
    ''' </summary>
    Private WithEvents _channelManager As TTChannelManager
    Private WithEvents _presenterWare As TTPresenterWare
    Private WithEvents _remotePoll As RemotePoll
    Private WithEvents _remotePollMonitor As RemotePollMonitor

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Get objects
        _channelManager = ResponseDevices.m_oChannelManager
        _presenterWare = ResponseDevices.m_oResponseSource.PresenterWare
        _remotePoll = ResponseDevices.m_oResponseSource.RemotePoll
        _remotePollMonitor = ResponseDevices.m_oResponseSource.RemotePollMonitor
        ' The lists must be filled here, before Load runs LoadSettings and UpdateReceivers,
        ' because setting SelectedIndex on an empty ComboBox throws and setting SelectedItem would
        ' find nothing to select.
        InitializeChannelMenus()
        InitializeProgrammableButtonMenus()
    End Sub

    Private Sub TTConnectionSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Clicking blank space on the page moves focus to the page itself, taking it away from
        ' whichever child control held it.
        Me.Focus()
    End Sub

    Private Sub TTConnectionSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Settings come first, and UpdateReceivers follows, so the channel boxes end up showing
        ' the live channel manager values rather than anything stored.
        LoadSettings(g_oSettings)
        UpdateReceivers()
    End Sub

    ''' <summary>
    ''' Setting Checked or SelectedIndex raises the matching change handler only when the value
    ''' actually differs, and that handler writes it back to g_oSettings. Text boxes save only on
    ''' LostFocus, so their values are copied into g_oSettings explicitly here. When called from
    ''' RestoreDefaults, this is how the default device id, ports and Bonjour name reach
    ''' g_oSettings.
    ''' </summary>
    Private Sub LoadSettings(ByVal settings As TCSettings)
        chkForceChannelChange.Checked = settings.ForceChannelChange
        chkEnforcePList.Checked = settings.EnforceParticipantList
        chkInvalidResponseNotifications.Checked = settings.InvalidResponseNotification

        lblDeviceId.Text = settings.PresentationCardPairedDeviceId
        ' The label alone would not update the stored id when settings is a fresh default
        ' instance.
        g_oSettings.PresentationCardPairedDeviceId = settings.PresentationCardPairedDeviceId

        cboPPButton1.SelectedIndex = settings.PresentationCardProg1
        cboPPButton2.SelectedIndex = settings.PresentationCardProg2
        cboPPButton3.SelectedIndex = settings.PresentationCardProg3

        chkEnablePresenterWareSupport.Checked = settings.EnableiPadPresenter
        ' This sets the initial state only; from then on the PresenterWare EnableUI and DisableUI
        ' events toggle the button.
        If _presenterWare.WaitingForAuthentication Then
            btnConfirmPresenterWareConnection.Enabled = True
        Else
            btnConfirmPresenterWareConnection.Enabled = False
        End If
        ' The three IP boxes are filled from the same lookup, so they always show the same
        ' address, or an empty string if none was found.
        txtPresenterWareIP.Text = GetIPAddress()
        txtPresenterWarePort.Text = settings.IpadPresenterPort
        g_oSettings.IpadPresenterPort = settings.IpadPresenterPort
        txtBonjourName.Text = settings.BonjourName
        g_oSettings.BonjourName = settings.BonjourName

        chkEnableRemotePollSupport.Checked = settings.EnableRemotePoll
        txtRemotePollIP.Text = GetIPAddress()
        txtRemotePollPort.Text = settings.RemotePollPort
        g_oSettings.RemotePollPort = settings.RemotePollPort

        chkEnableRemotePollMonitorSupport.Checked = settings.EnableRemotePollMonitor
        txtRemotePollMonitorIP.Text = GetIPAddress()
        txtRemotePollMonitorPort.Text = settings.RemotePollMonitorPort
        g_oSettings.RemotePollMonitorPort = settings.RemotePollMonitorPort

        ShowLockState(g_oSettings.IsAdminLocked, g_oSettings.IsAdmin)
    End Sub

    Private Sub InitializeChannelMenus()
        ' Every ComboBox in pnlChannels gets the integers 1 to 82, so channel n sits at item index
        ' n - 1. Items are stored as Integer, so setting SelectedItem to an Integer channel
        ' matches by value.
        For Each oControl As Control In pnlChannels.Controls
            If TypeOf oControl Is ComboBox Then
                With CType(oControl, ComboBox)
                    For iChannel As Integer = 1 To 82
                        .Items.Add(iChannel)
                    Next
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' The position of each entry is what gets stored in PresentationCardProg1 to 3 (for example,
    ''' "None" is index 9), so reordering these lists would change what saved settings mean. All
    ''' three menus must stay in the same order.
    ''' </summary>
    Private Sub InitializeProgrammableButtonMenus()
        cboPPButton1.Items.Add(My.Resources.Localization.ShowPlayPauseCountdownTimer)
        cboPPButton1.Items.Add(My.Resources.Localization.ShowHideGrid)
        cboPPButton1.Items.Add(My.Resources.Localization.ShowHideChartAW)
        cboPPButton1.Items.Add(My.Resources.Localization.ShowHidePresentationAW)
        cboPPButton1.Items.Add(My.Resources.Localization.ShowHideConnInfo)
        cboPPButton1.Items.Add(My.Resources.Localization.MakeAnonymous)
        cboPPButton1.Items.Add(My.Resources.Localization.MarkCorrectAW)
        cboPPButton1.Items.Add(My.Resources.Localization.RepollPP)
        cboPPButton1.Items.Add(My.Resources.Localization.ToggleChartNumDisplay)
        cboPPButton1.Items.Add(My.Resources.Localization.None)

        cboPPButton2.Items.Add(My.Resources.Localization.ShowPlayPauseCountdownTimer)
        cboPPButton2.Items.Add(My.Resources.Localization.ShowHideGrid)
        cboPPButton2.Items.Add(My.Resources.Localization.ShowHideChartAW)
        cboPPButton2.Items.Add(My.Resources.Localization.ShowHidePresentationAW)
        cboPPButton2.Items.Add(My.Resources.Localization.ShowHideConnInfo)
        cboPPButton2.Items.Add(My.Resources.Localization.MakeAnonymous)
        cboPPButton2.Items.Add(My.Resources.Localization.MarkCorrectAW)
        cboPPButton2.Items.Add(My.Resources.Localization.RepollPP)
        cboPPButton2.Items.Add(My.Resources.Localization.ToggleChartNumDisplay)
        cboPPButton2.Items.Add(My.Resources.Localization.None)

        cboPPButton3.Items.Add(My.Resources.Localization.ShowPlayPauseCountdownTimer)
        cboPPButton3.Items.Add(My.Resources.Localization.ShowHideGrid)
        cboPPButton3.Items.Add(My.Resources.Localization.ShowHideChartAW)
        cboPPButton3.Items.Add(My.Resources.Localization.ShowHidePresentationAW)
        cboPPButton3.Items.Add(My.Resources.Localization.ShowHideConnInfo)
        cboPPButton3.Items.Add(My.Resources.Localization.MakeAnonymous)
        cboPPButton3.Items.Add(My.Resources.Localization.MarkCorrectAW)
        cboPPButton3.Items.Add(My.Resources.Localization.RepollPP)
        cboPPButton3.Items.Add(My.Resources.Localization.ToggleChartNumDisplay)
        cboPPButton3.Items.Add(My.Resources.Localization.None)
    End Sub

    Private Sub oChannelManager_DevicesChanged() Handles _channelManager.DevicesChanged
        ' Updates the receiver and channel listings
        UpdateReceivers()
        ' Repainting the channel panel as well lets it pick up the new device state.
        pnlResponseCardChannels.Invalidate()
    End Sub

    ''' <summary>
    ''' Receiver labels are filled by position in pnlReceivers.Controls. With 3 receivers, labels 0
    ''' to 2 get serial and version and labels 3 to 9 get Unknown. The channel boxes are then set by
    ''' position to the channel manager's Channels values.
    ''' </summary>
    Private Sub UpdateReceivers()
        ' Update the receiver listing
        For i As Integer = 0 To _channelManager.RFReceivers.Count - 1
            pnlReceivers.Controls(i).Text = DisplayString(My.Resources.Localization.ReceiverDisplay, _
                                                          _channelManager.RFReceivers(i).SerialNumber, _
                                                          _channelManager.RFReceivers(i).Version)
        Next

        If _channelManager.RFReceivers.Count < 10 Then
            ' Default unused receivers to Unknown
            For i As Integer = _channelManager.RFReceivers.Count To 9
                pnlReceivers.Controls(i).Text = My.Resources.Localization.Unknown
            Next
        End If

        ' Update the channel listing
        For i As Integer = 0 To 9
            Dim oComboBox As ComboBox = CType(pnlChannels.Controls.Item(i), ComboBox)
            ' Assigning SelectedItem in code does not raise SelectionChangeCommitted, so this
            ' refresh never writes back to the channel manager or triggers the high-channel
            ' prompt.
            oComboBox.SelectedItem = _channelManager.Channels(i)
        Next
    End Sub

    Private Sub btnEditDeviceId_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditDeviceId.Click
        'get the new paired presenter card
        Dim oPresenterCardDialog As New PresenterCardPair()
        ' The dialog is expected to store the pairing in g_oSettings itself; the label is
        ' refreshed from there once the dialog closes.
        oPresenterCardDialog.ShowDialog(Me)

        'update the device id label with the newly paired presenter card id
        lblDeviceId.Text = g_oSettings.PresentationCardPairedDeviceId
    End Sub

    Private Sub chkForceChannelChange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkForceChannelChange.CheckedChanged
        ' This writes to the channel manager rather than to g_oSettings.
        _channelManager.ForceChannelChange = chkForceChannelChange.Checked
    End Sub

    Private Sub chkEnforcePList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnforcePList.CheckedChanged
        g_oSettings.EnforceParticipantList = chkEnforcePList.Checked
    End Sub

    Private Sub chkInvalidResponseNotifications_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInvalidResponseNotifications.CheckedChanged
        g_oSettings.InvalidResponseNotification = chkInvalidResponseNotifications.Checked
    End Sub

    Private Sub cboPPButton1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPPButton1.SelectedIndexChanged
        g_oSettings.PresentationCardProg1 = cboPPButton1.SelectedIndex
    End Sub

    Private Sub cboPPButton2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPPButton2.SelectedIndexChanged
        g_oSettings.PresentationCardProg2 = cboPPButton2.SelectedIndex
    End Sub

    Private Sub cboPPButton3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPPButton3.SelectedIndexChanged
        g_oSettings.PresentationCardProg3 = cboPPButton3.SelectedIndex
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted is raised only for a selection the user makes, so programmatic
    ''' updates in UpdateReceivers do not re-enter UpdateReceiverChannel.
    ''' </summary>
    Private Sub cboChannel1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel1.SelectionChangeCommitted
        UpdateReceiverChannel(0, cboChannel1)
    End Sub

    Private Sub cboChannel2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel2.SelectionChangeCommitted
        UpdateReceiverChannel(1, cboChannel2)
    End Sub

    Private Sub cboChannel3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel3.SelectionChangeCommitted
        UpdateReceiverChannel(2, cboChannel3)
    End Sub

    Private Sub cboChannel4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel4.SelectionChangeCommitted
        UpdateReceiverChannel(3, cboChannel4)
    End Sub

    Private Sub cboChannel5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel5.SelectionChangeCommitted
        UpdateReceiverChannel(4, cboChannel5)
    End Sub

    Private Sub cboChannel6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel6.SelectionChangeCommitted
        UpdateReceiverChannel(5, cboChannel6)
    End Sub

    Private Sub cboChannel7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel7.SelectionChangeCommitted
        UpdateReceiverChannel(6, cboChannel7)
    End Sub

    Private Sub cboChannel8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel8.SelectionChangeCommitted
        UpdateReceiverChannel(7, cboChannel8)
    End Sub

    Private Sub cboChannel9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel9.SelectionChangeCommitted
        UpdateReceiverChannel(8, cboChannel9)
    End Sub

    Private Sub cboChannel10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel10.SelectionChangeCommitted
        UpdateReceiverChannel(9, cboChannel10)
    End Sub

    ''' <summary>
    ''' index is the zero-based receiver slot matching the combo box. For example, picking 80 is
    ''' above 74, so the user is asked to confirm. On anything but OK the box is reset to the
    ''' manager's current Channel(index) and nothing changes. Choosing 74 or lower, or confirming,
    ''' assigns the new channel.
    ''' </summary>
    Private Sub UpdateReceiverChannel(ByVal index As Integer, ByVal channelCombobox As ComboBox)
        Dim iChannel As Integer = channelCombobox.SelectedItem
        If iChannel > 74 Then
            ' Notify user that high channel responses might be missed
            If TTMsgBox.ShowForm(My.Resources.Localization.ChannelHighWarning, MsgBoxStyle.OkCancel, "", Me.ParentForm, My.Resources.Localization.SetChannel) <> Windows.Forms.DialogResult.OK Then
                channelCombobox.SelectedItem = _channelManager.Channel(index)
                Exit Sub
            End If
        End If
        _channelManager.Channel(index) = iChannel
    End Sub

    Private Sub btnTestPolling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestPolling.Click
        Using fPollingTest As New TTUserControls.frmPollingTest
            ' The test form is registered as the polling object only while it is shown modally.
            ' Finally clears the registration even if ShowDialog throws, and before Using disposes
            ' the form.
            ResponseDevices.m_oResponseSource.SetPollingObject(fPollingTest)
            Try
                fPollingTest.ShowDialog()
            Finally
                ResponseDevices.m_oResponseSource.SetPollingObject(Nothing)
            End Try
        End Using
    End Sub

    Private Sub chkEnablePresenterWareSupport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnablePresenterWareSupport.CheckedChanged
        g_oSettings.EnableiPadPresenter = chkEnablePresenterWareSupport.Checked
    End Sub

    Private Sub btnConfirmPresenterWareConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfirmPresenterWareConnection.Click
        ' The authentication dialog is opened modally with the main form as owner, not this page.
        Dim fAuthentication As New frmAuthentication(ResponseDevices.m_oResponseSource.PresenterWare)
        fAuthentication.ShowDialog(g_frmMainNew)
    End Sub

    Private Sub txtPresenterWarePort_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPresenterWarePort.LostFocus
        ' Ports and the Bonjour name are committed when the box loses focus, not on every
        ' keystroke.
        g_oSettings.IpadPresenterPort = txtPresenterWarePort.Value
    End Sub

    Private Sub txtBonjourName_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBonjourName.LostFocus
        g_oSettings.BonjourName = txtBonjourName.Text
    End Sub

    ''' <summary>
    ''' A new TCSettings holds the default values, so this resets the controls and, through
    ''' LoadSettings and the change handlers, the global settings too.
    ''' </summary>
    Public Sub RestoreDefaults() Implements iTTSettingsControl.RestoreDefaults
        ' Create new settings instance to read defaults from
        Dim oSettings As New TCSettings
        LoadSettings(oSettings)
    End Sub

#Region "Autoscroll"
    ''' <summary>
    ''' When a TTGroupBox becomes active, the current scroll position is returned so the page does
    ''' not jump. Other controls keep the default scroll-into-view behaviour.
    ''' </summary>
    Protected Overrides Function ScrollToControl(ByVal activeControl As System.Windows.Forms.Control) As System.Drawing.Point
        If TypeOf (activeControl) Is TTGroupBox Then
            Return Me.AutoScrollPosition
        Else
            Return MyBase.ScrollToControl(activeControl)
        End If
    End Function
#End Region

    ''' <summary>
    ''' This returns the first IPv4 unicast address on the first interface, in enumeration order,
    ''' that has IPv4 properties and a first gateway other than 0.0.0.0. It returns an empty string
    ''' when no interface qualifies. Only the first gateway of each interface is checked.
    ''' </summary>
    Private Function GetIPAddress() As String
        Dim nets() As Net.NetworkInformation.NetworkInterface = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        For Each oNetwork As Net.NetworkInformation.NetworkInterface In nets
            ' Make sure it has a network address
            If (Not oNetwork.GetIPProperties.GetIPv4Properties Is Nothing) And oNetwork.GetIPProperties.GatewayAddresses.Count > 0 Then
                ' Make sure the gateway is not 0.0.0.0
                If oNetwork.GetIPProperties.GatewayAddresses.Item(0).Address.ToString <> "0.0.0.0" Then
                    For Each oAddress As Net.NetworkInformation.UnicastIPAddressInformation In oNetwork.GetIPProperties.UnicastAddresses
                        ' Only want the IPv4 addresses (for now)
                        If oAddress.Address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                            Return oAddress.Address.ToString
                        End If
                    Next
                End If
            End If
        Next
        Return ""
    End Function

    Private Sub oPresenterWare_DisableUI() Handles _presenterWare.DisableUI
        btnConfirmPresenterWareConnection.Enabled = False
    End Sub

    Private Sub oPresenterWare_EnableUI() Handles _presenterWare.EnableUI
        btnConfirmPresenterWareConnection.Enabled = True
    End Sub

    Private Sub txtBonjourName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBonjourName.KeyPress
        ' Only letters, digits, hyphens and control characters such as Backspace get through; a
        ' space or underscore, for example, is swallowed by setting Handled.
        If Not Char.IsLetterOrDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" Then e.Handled = True
    End Sub

    Private Sub chkEnableRemotePollSupport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableRemotePollSupport.CheckedChanged
        g_oSettings.EnableRemotePoll = chkEnableRemotePollSupport.Checked
    End Sub

    Private Sub txtRemotePollPort_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRemotePollPort.LostFocus
        g_oSettings.RemotePollPort = txtRemotePollPort.Value
    End Sub

    Private Sub chkEnableRemotePollMonitorSupport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableRemotePollMonitorSupport.CheckedChanged
        g_oSettings.EnableRemotePollMonitor = chkEnableRemotePollMonitorSupport.Checked
    End Sub

    Private Sub txtRemotePollMonitorPort_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRemotePollMonitorPort.LostFocus
        g_oSettings.RemotePollMonitorPort = txtRemotePollMonitorPort.Value
    End Sub

    ''' <summary>
    ''' Locking disables the ten channel boxes and the force checkbox. The layout then switches
    ''' between a compact form (panel at 19, group at 460) and a lock-view form (panel at 55, group
    ''' at 496). Both differ by 36 pixels, which is the room the lock panel takes. This method is
    ''' public and is also called after each lock toggle.
    ''' </summary>
    Public Sub ShowLockState(ByVal IsLocked As Boolean, ByVal IsAdmin As Boolean)
        'set the enable state of the receiver channel combo boxes depending on whether the app is LOCKED or UNLOCKED
        cboChannel1.Enabled = Not IsLocked
        cboChannel2.Enabled = Not IsLocked
        cboChannel3.Enabled = Not IsLocked
        cboChannel4.Enabled = Not IsLocked
        cboChannel5.Enabled = Not IsLocked
        cboChannel6.Enabled = Not IsLocked
        cboChannel7.Enabled = Not IsLocked
        cboChannel8.Enabled = Not IsLocked
        cboChannel9.Enabled = Not IsLocked
        cboChannel10.Enabled = Not IsLocked
        'also disable the force channel change checkbox on lock
        chkForceChannelChange.Enabled = Not IsLocked

        ' Only an unlocked, non-admin user gets the compact layout; every other combination shows
        ' the lock panel.
        If Not IsLocked AndAlso Not IsAdmin Then
            '######################################################################################
            ' If we are currently UNLOCKED or signed OUT, user is not an admin and doesn't need to
            ' see the lock view
            '######################################################################################

            ' Hide the lock view
            pnlAdminLock.Visible = False

            ' Shift items on page up
            pnlResponseDevices.Top = 19

            ' Resize top level group box
            If gbxResponseDevices.Height <> 460 Then
                ' The height check skips re-stacking when the group is already at this size. When
                ' it does run, each box below is placed 20 pixels under the previous one's Bottom,
                ' and the page height follows the last box.
                gbxResponseDevices.Height = 460

                ' Shift items on page up
                gbxPresenterCard.Top = gbxResponseDevices.Bottom + 20
                gbxPresenterWare.Top = gbxPresenterCard.Bottom + 20
                gbxRemotePoll.Top = gbxPresenterWare.Bottom + 20
                gbxRemotePollMonitor.Top = gbxRemotePoll.Bottom + 20

                ' Resize Self
                Me.Height = gbxRemotePollMonitor.Bottom + 20
            End If
        Else
            '######################################################################################
            ' If we are currently LOCKED or signed IN, we may need to display the lock view depending
            ' on the role of the current user (admin or not) - done right after the else structure
            '######################################################################################

            ' Show the lock view
            pnlAdminLock.Visible = True

            ' Shift items down to make room for the lock view
            pnlResponseDevices.Top = 55

            ' Resize top level group box
            If gbxResponseDevices.Height <> 496 Then
                ' This mirrors the compact branch, except the group box is 36 pixels taller, so
                ' every box below it and the page itself move down by the same amount.
                gbxResponseDevices.Height = 496

                ' Shift items down
                gbxPresenterCard.Top = gbxResponseDevices.Bottom + 20
                gbxPresenterWare.Top = gbxPresenterCard.Bottom + 20
                gbxRemotePoll.Top = gbxPresenterWare.Bottom + 20
                gbxRemotePollMonitor.Top = gbxRemotePoll.Bottom + 20

                ' Resize Self
                Me.Height = gbxRemotePollMonitor.Bottom + 20
            End If

            '######################################################################################
            ' If we are displaying the lock view, we may need to display a different version
            ' of the lock view based on the role of the current user (admin or not)
            '######################################################################################

            If IsAdmin Then
                ' Only show the lock btn
                lblLocked.Visible = False
                ' Admins get the toggle button. Its text names the action the next click will
                ' take, the opposite of the current state.
                btnAdminLock.Visible = True

                ' Change the lock btn txt to the correct toggle
                If IsLocked Then
                    btnAdminLock.ButtonText = My.Resources.Localization.UnlockReceiverChannels
                Else
                    btnAdminLock.ButtonText = My.Resources.Localization.LockReceiverChannels
                End If
            Else
                ' Only show the lock txt
                btnAdminLock.Visible = False
                ' Non-admins only see the locked notice and cannot change the lock.
                lblLocked.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' After toggling, the UI is redrawn from the values g_oSettings reports, rather than from the
    ''' assumed result of the toggle.
    ''' </summary>
    Private Sub btnAdminLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdminLock.Click
        If g_oSettings.IsAdminLocked Then
            g_oSettings.AdminUnlock()
        Else
            g_oSettings.AdminLock()
        End If
        ShowLockState(g_oSettings.IsAdminLocked, g_oSettings.IsAdmin)
    End Sub
End Class
