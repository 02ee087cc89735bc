''' <summary>
''' Form that connects the presenter to a ResponseWare session and then shows that session's live
''' status. On load it signs in with the stored cookies and loads reserved sessions, license,
''' participant data and session options in that order. It then shows either the start-session panel
''' or the status panel. The panels are swapped only through ShowConnecting, ShowStartSession and
''' ShowStatus. Whether pnlStatus is visible decides if the server health check runs and if closing
''' the form logs out. Each server call returns a ResponseWareResult whose Failure code picks a
''' localized message; TIME_OUT also logs out and closes the form. While connected, a timer
''' refreshes the status labels.
''' </summary>
Public Class frmResponseWareLogin

    Private Const MANAGE_ACCOUNT_URI As String = "/responseware/participant/manageAccount"
    Private Const FORGOT_PASSWORD_URI As String = "/responseware/participant/forgotPassword"

    'New Crypto Tool
    Private baAES_Key As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    Private baAES_IV As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    ''' <summary>
    ''' Field initializers run in declaration order, so both 16-byte arrays exist before this
    ''' instance is built; Friend scope lets other code in the assembly share it.
    ''' </summary>
    Friend MasterCrypto As New AESEncryption(baAES_Key, baAES_IV)

    ''' <summary>
    ''' Holds the server object used by every handler; the constructor stores its argument here, but
    ''' Load replaces it with the singleton from GetInstance.
    ''' </summary>
    Private WithEvents _responseWareServer As Lorvonia.MelveRen.ResponseWareServer
    ''' <summary>
    ''' Set once in FormClosing and never reset, so IsClosing stays True for the rest of this
    ''' instance's life.
    ''' </summary>
    Private _closing As Boolean = False
    ''' <summary>
    ''' Carries up to five of the newest message statuses from one timer tick to the next, oldest at
    ''' index 0.
    ''' </summary>
    Private latestMessages As New List(Of Lorvonia.MelveRen.RWStatus.MessageStatus)

    Public lastAddress As String = String.Empty

    Public ReadOnly Property IsClosing() As Boolean
        Get
            Return _closing
        End Get
    End Property

    ''' <summary>
    ''' The ByRef argument is only copied into the field; the caller's variable is never reassigned.
    ''' </summary>
    Sub New(ByRef responseWareServer As Lorvonia.MelveRen.ResponseWareServer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = Application.ProductName

        _responseWareServer = responseWareServer

    End Sub

    Private Sub frmResponseWareLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every later call uses the singleton, even when the constructor received a different
        ' object.
        _responseWareServer = Lorvonia.MelveRen.ResponseWareServer.GetInstance
        ' The form is shown before the blocking sign-in so the connecting panel can paint while
        ' Authenticate runs on the UI thread.
        Me.Show()

        ' The server is already connected, for example when the form is reopened during a running
        ' session, so sign-in is skipped and live status is shown.
        If _responseWareServer.IsConnected Then
            ' We have been disconnected,, either due to inactivity, or the URL was finally found.
            ' We want to either automatically reconnect to the Teacher account, or let the user
            '  login again

            ShowStatus()
            Exit Sub
        End If

        ' Forces the connecting panel to paint before Authenticate blocks the UI thread.
        ShowConnecting()

        ' Authenticate may already have shown the status panel after a reconnect dialog, so
        ' connection is checked again to pick the final panel.
        If Authenticate() Then
            If _responseWareServer.IsConnected Then
                ShowStatus()
            Else
                ShowStartSession()
            End If
        Else
            ' A failed sign-in has already shown its own message box, so the form simply closes.
            Me.Close()
        End If

    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Me.Cursor = Cursors.WaitCursor
        Dim rwResult As Lorvonia.MelveRen.ResponseWareResult

        ' Index 0 is the localized placeholder that FillSessionList always puts first; passing
        ' Nothing lets the server pick the session id.
        If cboSessionIDs.SelectedIndex = 0 Then
            rwResult = _responseWareServer.GenerateSession(Nothing)
            If rwResult.Success Then
                ' Clearing the stored id makes the next FillSessionList default back to the
                ' placeholder.
                Repository.Repository.Settings.LastResponseWareSessionId = Nothing
            End If
        Else
            rwResult = _responseWareServer.GenerateSession(cboSessionIDs.SelectedItem.ToString)
            If rwResult.Success Then
                Repository.Repository.Settings.LastResponseWareSessionId = cboSessionIDs.SelectedItem.ToString
            End If
        End If
        Me.Cursor = Cursors.Default

        If rwResult.Success Then
            ' Settings are saved only on success, so a failed attempt leaves the stored id
            ' unchanged.
            Repository.Repository.Settings.Save()
            ShowStatus()
        Else
            Select Case rwResult.Failure
                Case Lorvonia.MelveRen.ErrorCodes.TIME_OUT
                    ' A timeout ends the whole login: the user is logged out and the form closes.
                    ' The other failures below keep the start panel open for another try.
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly _
                                     , Application.ProductName, Me, "OK")
                    _responseWareServer.Logout()
                    Me.Close()
                Case Lorvonia.MelveRen.ErrorCodes.INTERNAL_ERROR, Lorvonia.MelveRen.ErrorCodes.BAD_GATEWAY
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                                     , My.Resources.Localization.ServerErrorTitle, Me, "OK")
                Case Lorvonia.MelveRen.ErrorCodes.VALIDATION_ERROR
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidIdMessage, MsgBoxStyle.OkOnly _
                                     , My.Resources.Localization.InvalidIdTitle, Me, "OK")
                Case Lorvonia.MelveRen.ErrorCodes.SESSION_IN_USE
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.UnavailableIDMessage, MsgBoxStyle.OkOnly _
                                     , My.Resources.Localization.UnavailableIDTitle, Me, "OK")
                ' These codes all point to network or proxy trouble rather than a server fault, so
                ' they share the connection error message.
                Case Lorvonia.MelveRen.ErrorCodes.NAME_RESOLUTION_FAILED, Lorvonia.MelveRen.ErrorCodes.PROXY_RESOLUTION_FAILED _
                    , Lorvonia.MelveRen.ErrorCodes.PROXY_AUTHENTICATION_FAILED _
                    , Lorvonia.MelveRen.ErrorCodes.NOT_RESPONSE_WARE_SERVER
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ConnectionErrorMessage, MsgBoxStyle.OkOnly _
                                     , My.Resources.Localization.ConnectionErrorTitle, Me, "OK")
                Case Else
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                                     , My.Resources.Localization.ServerErrorTitle, Me, "OK")
            End Select
        End If

    End Sub

    Private Sub btnReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReserve.Click
        Dim reserveSessionForm As New frmReserveSession(_responseWareServer)
        Dim result = reserveSessionForm.ShowDialog()

        ' OK means a session was reserved: the list is rebuilt and the new id selected. Abort is
        ' treated as a lost login.
        If result = Windows.Forms.DialogResult.OK Then
            FillSessionList()

            ' Starts at 1 to skip the placeholder. This overrides whatever selection
            ' FillSessionList restored.
            For i = 1 To cboSessionIDs.Items.Count - 1
                If cboSessionIDs.Items(i) = reserveSessionForm.SessionID Then
                    cboSessionIDs.SelectedIndex = i
                    Exit For
                End If
            Next
        ElseIf result = Windows.Forms.DialogResult.Abort Then
            _responseWareServer.Logout()
            Me.Close()
        End If
    End Sub

    Private Sub cboSessionIDs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSessionIDs.SelectedIndexChanged
        ' The placeholder stands for no reserved session, so there is nothing to delete while it
        ' is selected. FillSessionList setting SelectedIndex also raises this event.
        If cboSessionIDs.SelectedIndex = 0 Then
            btnRemove.Enabled = False
        Else
            btnRemove.Enabled = True
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim sessionId As String = cboSessionIDs.SelectedItem.ToString
        Dim rwResult As Lorvonia.MelveRen.ResponseWareResult
        Me.Cursor = Cursors.WaitCursor
        rwResult = _responseWareServer.DeleteReservedSession(sessionId)
        Me.Cursor = Cursors.Default

        If rwResult.Success Then
            ' The local list is updated only after the server confirms. The refill then finds the
            ' removed id missing and falls back to index 0.
            _responseWareServer.ReservedSessions.Remove(sessionId)
            FillSessionList()
        Else
            Select Case rwResult.Failure
                Case Lorvonia.MelveRen.ErrorCodes.TIME_OUT
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly _
                                     , Application.ProductName, Me, "OK")
                    _responseWareServer.Logout()
                    Me.Close()
                Case Lorvonia.MelveRen.ErrorCodes.INTERNAL_ERROR, Lorvonia.MelveRen.ErrorCodes.BAD_GATEWAY
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                    , My.Resources.Localization.ServerErrorTitle, Me, "OK")
                ' The server no longer has the id, so it is dropped from the local list with no
                ' message and the handler returns.
                Case Lorvonia.MelveRen.ErrorCodes.SESSION_NOT_FOUND
                    _responseWareServer.ReservedSessions.Remove(sessionId)
                    Exit Sub
                Case Lorvonia.MelveRen.ErrorCodes.NAME_RESOLUTION_FAILED, Lorvonia.MelveRen.ErrorCodes.PROXY_RESOLUTION_FAILED _
                    , Lorvonia.MelveRen.ErrorCodes.PROXY_AUTHENTICATION_FAILED _
                    , Lorvonia.MelveRen.ErrorCodes.NOT_RESPONSE_WARE_SERVER
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ConnectionErrorMessage, MsgBoxStyle.OkOnly _
                    , My.Resources.Localization.ConnectionErrorTitle, Me, "OK")
                Case Else
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                    , My.Resources.Localization.ServerErrorTitle, Me, "OK")
            End Select
        End If
    End Sub

    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        Dim sessionOptionsForm As New frmSessionOptions(_responseWareServer)
        ' Abort from the options dialog is handled like an expired login: log out and close.
        If sessionOptionsForm.ShowDialog() = Windows.Forms.DialogResult.Abort Then
            _responseWareServer.Logout()
            Me.Close()
        End If
    End Sub

    Private Sub btnEndSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndSession.Click
        Dim rwResult As Lorvonia.MelveRen.ResponseWareResult
        Me.Cursor = Cursors.WaitCursor
        rwResult = _responseWareServer.DestroySession()
        Me.Cursor = Cursors.Default

        If rwResult.Success Then
            ' Returning to the start panel also stops the duration timer, so no further status
            ' refreshes run for the ended session.
            ShowStartSession()
        Else
            Select Case rwResult.Failure
                Case Lorvonia.MelveRen.ErrorCodes.TIME_OUT
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly _
                                     , Application.ProductName, Me, "OK")
                    _responseWareServer.Logout()
                    Me.Close()
                Case Lorvonia.MelveRen.ErrorCodes.BAD_GATEWAY, Lorvonia.MelveRen.ErrorCodes.INTERNAL_ERROR
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                    , My.Resources.Localization.ServerErrorTitle, Me, "OK")
                Case Else
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                    , My.Resources.Localization.ServerErrorTitle, Me, "OK")
            End Select
        End If

    End Sub

    Private Sub frmResponseWareLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _closing = True
        ' Logout happens only when the status panel is hidden. Closing while a session is shown
        ' leaves that session running on the server.
        If pnlStatus.Visible = False AndAlso _responseWareServer IsNot Nothing AndAlso _responseWareServer.IsLoggedIn Then
            _responseWareServer.Logout()
        End If
        ' The health check is stopped on every close path, whichever panel was showing.
        _responseWareServer.StopHealthCheck()
    End Sub

    Private Sub btnCloseStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseStatus.Click
        Me.Close()
    End Sub

    Private Sub tmrSessionDuration_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSessionDuration.Tick
        ' Each tick redraws the status labels. The tick handler itself may switch back to the
        ' start panel if the connection dropped.
        UpdateStatusText()
    End Sub

    Private Sub ShowStartSession()
        ' Stopping the timer keeps UpdateStatusText from running while the status labels are
        ' hidden.
        If tmrSessionDuration.Enabled Then
            tmrSessionDuration.Stop()
        End If

        pnlConnecting.Visible = False
        pnlStatus.Visible = False
        pnlStatus2.Visible = False
        pnlStartSession.Visible = True
        ' Enter starts a session and Esc closes the form while this panel is shown.
        Me.AcceptButton = btnStart
        Me.CancelButton = btnClose

        ' Draws btnStart with the default-button border so Enter visibly maps to it.
        btnStart.NotifyDefault(True)
        btnStart.Focus()

        FillSessionList()
        Me.Refresh()

    End Sub

    Private Sub ShowStatus()
        pnlConnecting.Visible = False
        pnlStartSession.Visible = False
        ' Making pnlStatus visible raises its VisibleChanged event, which calls HealthCheck and
        ' starts the health check if the form is visible.
        pnlStatus.Visible = True
        ' The second status panel appears only in debug mode.
        pnlStatus2.Visible = Repository.TTConfig.DebugMode
        ' Enter must not trigger a leftover default button from the start panel.
        Me.AcceptButton = Nothing


        SetStatusText()
        ' Setting Checked raises CheckedChanged, which writes the same value back to the shared
        ' settings.
        chkAlwaysReconnectOnAddressChange.Checked = _
            Lorvonia.MelveRen.ResponseWareServer.Settings.AlwaysDisconnectOnNetworkChange
        chkPreferOriginalWebsockets.Checked = _
            Lorvonia.MelveRen.ResponseWareServer.Settings.PreferOriginalWebsockets

        ' The responder list is filled once each time this panel is shown; timer ticks do not
        ' refresh it.
        cboResponder.Items.Clear()
        For Each participant In Lorvonia.MelveRen.ResponseWareServer.GetInstance.ActiveParticipants.Keys
            cboResponder.Items.Add(participant)
        Next
        ' Timer ticks then keep these labels current through UpdateStatusText.
        tmrSessionDuration.Start()

        Me.CancelButton = btnCloseStatus
        btnCloseStatus.Focus()
    End Sub

    Private Sub ShowConnecting()
        If tmrSessionDuration.Enabled Then
            tmrSessionDuration.Stop()
        End If

        pnlStartSession.Visible = False
        pnlStatus.Visible = False
        pnlStatus2.Visible = False
        pnlConnecting.Visible = True
        ' Refresh paints the panel at once; the caller next blocks the UI thread in Authenticate,
        ' so no normal paint would run.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Sets the first values shown before the first timer tick: connections 0 and signal "Unknown"
    ''' until UpdateStatusText replaces them.
    ''' </summary>
    Private Sub SetStatusText()
        lblActiveSessionIDValue.Text = _responseWareServer.SessionId
        lblUserIdValue.Text = DisplayString(My.Resources.Localization.PresenterName _
                                                , _responseWareServer.FirstName, _responseWareServer.LastName)

        ' Only the Hours, Minutes and Seconds parts are shown, so Days are dropped. For example,
        ' 1:05:07 shows 1, "05", "07", but 25 hours shows as 1 hour.
        Dim sessionTime As TimeSpan = Now.Subtract(_responseWareServer.SessionStartTime)
        lblDurationValue.Text = DisplayString(My.Resources.Localization.DurationFormat _
                                                , sessionTime.Hours, sessionTime.Minutes.ToString("00") _
                                                , sessionTime.Seconds.ToString("00"))

        lblConnectionsValue.Text = (0)
        lblSignalValue.Text = "Unknown"
    End Sub

    ''' <summary>
    ''' Puts one value per line. For example, {3, 0, 12} gives "3", "0", "12" on three lines. An
    ''' empty array throws at items(0) because the first element is read without a check.
    ''' </summary>
    Private Function JoinBuckets(ByVal items() As Long) As String
        Dim sLines As String = items(0)
        For i As Integer = 1 To items.Length - 1
            sLines &= vbNewLine & items(i)
        Next

        Return sLines
    End Function

    Private Sub UpdateStatusText()
        ' When the connection is gone, the else branch returns to the start panel, which also
        ' stops this timer.
        If _responseWareServer.IsConnected Then
            lblConnectionsValue.Text = _responseWareServer.ParticipantCount
            Dim sessionTime As TimeSpan = Now.Subtract(_responseWareServer.SessionStartTime)
            lblDurationValue.Text = DisplayString(My.Resources.Localization.DurationFormat _
                                                    , sessionTime.Hours, sessionTime.Minutes.ToString("00") _
                                                    , sessionTime.Seconds.ToString("00"))
            lblSignalValue.Text = DisplayString(My.Resources.Localization.SignalStrength _
                                                    , _responseWareServer.SignalStrength _
                                                    , _responseWareServer.TransportType)
            ' One value per line, in this order: average HTTP time, maximum HTTP time, total
            ' calls, each call bucket, pending test assignments, pending alerts.
            lblStatus.Text = CLng(_responseWareServer.Status.AvgResponseTime_HTTP) & vbNewLine _
                                    & CLng(_responseWareServer.Status.MaxResponseTime_HTTP) & vbNewLine _
                                    & _responseWareServer.Status.TotalCalls_HTTP & vbNewLine _
                                    & JoinBuckets(_responseWareServer.Status.CallBucket) & vbNewLine _
                                    & _responseWareServer.Status.TestAssignmentsPending & vbNewLine _
                                    & _responseWareServer.Status.AlertsPending
            ' The three leading blank lines move the first bundle bucket down to the same row as
            ' the first CallBucket value in lblStatus.
            lblBundleCounts.Text = vbNewLine & vbNewLine & vbNewLine _
                                    & JoinBuckets(_responseWareServer.Status.BundleOffsetBuckets)

            ' Messages need to be displayed FIFO, not FILO
            While _responseWareServer.Status.MessageQueue.Count > 0
                ' Dequeued items go to the end of the list, so the oldest stays at index 0.
                latestMessages.Add(_responseWareServer.Status.MessageQueue.Dequeue)
            End While

            ' Any messages over the last 5 are displayed in the TextBox
            Dim newMessageStr As String = ""
            Dim msg As Lorvonia.MelveRen.RWStatus.MessageStatus

            ' Only the five newest stay on the label. With seven items, the two oldest are
            ' formatted, appended to txtOldMessages and removed.
            While latestMessages.Count > 5
                msg = latestMessages(0)
                ' A Nothing entry is removed without adding any text.
                If msg IsNot Nothing Then
                    newMessageStr = msg.Message
                    ' An equal StartTime and EndTime is read as not yet finished, so no duration
                    ' is shown.
                    If msg.StartTime = msg.EndTime Then
                        newMessageStr &= "  sending..." & vbNewLine
                        newMessageStr &= "  Sent at " & msg.StartTime.ToShortTimeString & vbNewLine
                    Else
                        If msg.Success Then
                            newMessageStr &= "  succeeded" & vbNewLine
                        Else
                            newMessageStr &= "  failed!" & vbNewLine
                        End If
                        ' Duration is EndTime minus StartTime in whole milliseconds; for example,
                        ' a 1.2 second call shows "took 1200ms".
                        newMessageStr &= "  Sent at " & msg.StartTime.ToLongTimeString _
                                            & " and took " & CLng((msg.EndTime - msg.StartTime).TotalMilliseconds) & "ms" & vbNewLine
                    End If

                    txtOldMessages.AppendText(newMessageStr)
                End If
                latestMessages.RemoveAt(0)
            End While

            ' Display the recent messages
            newMessageStr = ""
            For i As Integer = 0 To latestMessages.Count - 1
                msg = latestMessages(i)
                newMessageStr &= msg.Message
                If msg.StartTime = msg.EndTime Then
                    newMessageStr &= "  sending..." & vbNewLine
                    newMessageStr &= "  Sent at " & msg.StartTime.ToShortTimeString & vbNewLine
                Else
                    If msg.Success Then
                        newMessageStr &= "  succeeded" & vbNewLine
                    Else
                        newMessageStr &= "  failed!" & vbNewLine
                    End If
                    newMessageStr &= "  Sent at " & msg.StartTime.ToLongTimeString _
                                        & " and took " & CLng((msg.EndTime - msg.StartTime).TotalMilliseconds) & "ms" & vbNewLine
                End If
            Next
            ' The label text is rebuilt in full on every tick from the five or fewer newest
            ' messages.
            lblMessages.Text = newMessageStr

            ' First line is the whole seconds since the last atmosphere message; the next lines
            ' are the atmosphere counters from Status.
            lblAtmosphere.Text = CLng((Now - _responseWareServer.LastAtmosphereMessage).TotalSeconds) & "s" & vbNewLine _
                                & _responseWareServer.Status.AtmosphereMessageCount & vbNewLine _
                                & _responseWareServer.Status.AtmosphereBundleCount & vbNewLine _
                                & _responseWareServer.Status.AtmosphereBundleResends & vbNewLine _
                                & _responseWareServer.Status.AtmosphereBundleFaults & vbNewLine _
                                & _responseWareServer.Status.CountOf502s

            lblCriticalCount.Text = "Pending Messages: " _
                                & _responseWareServer.Status.CriticalPendingMessages _
                                & " critical and " _
                                & _responseWareServer.Status.NonCriticalPendingMessages _
                                & " non-critical"
        Else
            ShowStartSession()
        End If
    End Sub

    Private Sub FillSessionList()
        Dim selectedItem = cboSessionIDs.SelectedItem
        ' When nothing is selected (-1) or the placeholder is selected (0), the persisted last
        ' session id is the one to restore.
        If cboSessionIDs.SelectedIndex <= 0 Then
            selectedItem = Repository.Repository.Settings.LastResponseWareSessionId
        End If

        cboSessionIDs.Items.Clear()
        ' The placeholder always sits at index 0, so reserved ids start at index 1.
        cboSessionIDs.Items.Add(My.Resources.Localization.RandomItem)

        ' Sorting a copy leaves the server's ReservedSessions order untouched.
        Dim sorted As New List(Of String)(_responseWareServer.ReservedSessions)
        sorted.Sort(StringComparer.CurrentCultureIgnoreCase)
        For Each sessionId In sorted
            cboSessionIDs.Items.Add(sessionId)
        Next

        If selectedItem IsNot Nothing AndAlso sorted.Contains(selectedItem) = True Then
            ' Adds 1 for the placeholder. For example, with sorted {"abc", "Xyz"} and "Xyz"
            ' selected, the index is 2.
            cboSessionIDs.SelectedIndex = sorted.IndexOf(selectedItem) + 1
        Else
            cboSessionIDs.SelectedIndex = 0
        End If

        cboSessionIDs.Select()
    End Sub

    Private Function Authenticate() As Boolean
        ' The result starts as False; only the path where every call succeeds returns True.
        Authenticate = False

        If _responseWareServer Is Nothing Then
            _responseWareServer = Lorvonia.MelveRen.ResponseWareServer.GetInstance
        End If

        ' A configured proxy address replaces the main ResponseWare address; the old address is
        ' passed in both cases.
        Dim externalProxy As String = Common.m_oSettings.ResponseWareProxyUrl
        If String.IsNullOrEmpty(externalProxy) Then
            _responseWareServer.SetURL(Repository.TTConfig.ResponsewareUrl, Repository.TTConfig.OldResponsewareUrl)
        Else
            _responseWareServer.SetURL(Common.m_oSettings.ResponseWareProxyUrl, Repository.TTConfig.OldResponsewareUrl)
        End If

        Dim resultAuthenicate As Lorvonia.MelveRen.ResponseWareResult

        Me.Cursor = Cursors.WaitCursor
        resultAuthenicate = DirectCast(_responseWareServer.Authenticate(VelviTra.LorviLor.AuthCookie, _
                                                                        VelviTra.LorviLor.IdentCookie), Lorvonia.MelveRen.ResponseWareResult)

        If resultAuthenicate.Success Then
            ' Each later call runs only if the one before it succeeded, so rwResult holds the
            ' first failure, or success if all of them worked.
            Dim rwResult As Lorvonia.MelveRen.ResponseWareResult = _responseWareServer.GetReservedSessions()

            If rwResult.Success Then
                rwResult = _responseWareServer.GetLicenseInformation()
            End If

            If rwResult.Success Then
                rwResult = _responseWareServer.GetParticipantInformation()
            End If

            If rwResult.Success Then
                rwResult = _responseWareServer.GetSessionOptions()
            End If

            ' The cursor is reset here and at the start of the failure branch, so both outcomes
            ' restore it.
            Me.Cursor = Cursors.Default

            If rwResult.Success Then
                ' This result is not checked; ActiveSessions is tested for Nothing and emptiness
                ' below.
                _responseWareServer.GetActiveSessions()

                ' For example, an expiry 20 hours away gives Days = 0. An expiry already passed
                ' gives a negative value, so both trigger the warning below.
                Dim expireDuration As TimeSpan = TimeSpan.FromTicks(_responseWareServer.LicenseExpiration.Ticks - Now.Ticks)
                'show the form after the login
                ShowStartSession()

                ' The warning appears only for a licensed account, after the start panel is
                ' already showing.
                If _responseWareServer.IsLicensed AndAlso expireDuration.Days < 1 Then
                    CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.LicenseExpireMessage _
                                                    , _responseWareServer.LicenseExpiration.ToString) _
                                                    , MsgBoxStyle.OkOnly, My.Resources.Localization.LicenseExpireTitle _
                                                    , Me, "OK")
                End If

                If _responseWareServer.ActiveSessions IsNot Nothing _
                AndAlso _responseWareServer.ActiveSessions.Count > 0 Then
                    Dim orphanedSessions As New List(Of Lorvonia.MelveRen.ActiveSessionInfo)
                    For Each session In _responseWareServer.ActiveSessions
                        ' Only orphaned sessions are offered for reconnection; other active
                        ' sessions are ignored here.
                        If session.isOrphaned Then
                            orphanedSessions.Add(session)
                        End If
                    Next

                    If orphanedSessions.Count > 0 Then
                        ' We have at least one session that we can reconnect to
                        If (New frmReconnectSession(orphanedSessions)).ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ShowStatus()
                        End If
                    End If
                End If

                Return True
            Else
                ' One of the follow-up calls failed after a good sign-in, so False is returned and
                ' Load closes the form.
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                                 , My.Resources.Localization.ServerErrorTitle, Me, "OK")
            End If
        Else
            Me.Cursor = Cursors.Default
            ' These codes are the sign-in failures. UNAUTHORIZED gets its own message, and
            ' INVALID_API puts the product name into both text and title.
            Select Case resultAuthenicate.Failure
                Case Lorvonia.MelveRen.ErrorCodes.TIME_OUT
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly _
                                     , Application.ProductName, Me, "OK")
                Case Lorvonia.MelveRen.ErrorCodes.UNAUTHORIZED
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidCredentialsMessage, MsgBoxStyle.OkOnly _
                                     , My.Resources.Localization.InvalidCredentialsTitle, Me, "OK")
                Case Lorvonia.MelveRen.ErrorCodes.INTERNAL_ERROR, Lorvonia.MelveRen.ErrorCodes.BAD_GATEWAY
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                                     , My.Resources.Localization.ServerErrorTitle, Me, "OK")
                Case Lorvonia.MelveRen.ErrorCodes.INVALID_API
                    CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.InvalidApiAlertMessage, My.Application.Info.ProductName) _
                                           , MsgBoxStyle.OkOnly _
                                           , DisplayString(My.Resources.Localization.InvalidApiAlertTitle, My.Application.Info.ProductName) _
                                           , Me, "OK")
                Case Lorvonia.MelveRen.ErrorCodes.NAME_RESOLUTION_FAILED, Lorvonia.MelveRen.ErrorCodes.PROXY_RESOLUTION_FAILED _
                    , Lorvonia.MelveRen.ErrorCodes.PROXY_AUTHENTICATION_FAILED _
                    , Lorvonia.MelveRen.ErrorCodes.NOT_RESPONSE_WARE_SERVER
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ConnectionErrorMessage, MsgBoxStyle.OkOnly _
                                     , My.Resources.Localization.ConnectionErrorTitle, Me, "OK")
                Case Else
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly _
                                         , My.Resources.Localization.ServerErrorTitle, Me, "OK")
            End Select
        End If
    End Function

    ''' <summary>
    ''' Public, so outside code can apply the same rule again. The health check runs only while the
    ''' status panel shows on a visible form.
    ''' </summary>
    Public Sub HealthCheck()
        If _responseWareServer IsNot Nothing Then
            If pnlStatus.Visible AndAlso Me.Visible Then
                _responseWareServer.StartHealthCheck()
            Else
                _responseWareServer.StopHealthCheck()
            End If
        End If
    End Sub

    Private Sub pnlStatus_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlStatus.VisibleChanged
        HealthCheck()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Tells the server to drop its connection. If IsConnected becomes false, the next tick
        ' returns to the start panel.
        _responseWareServer.AbortConnection()
    End Sub

    Private Sub nudReconnectFactor_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudReconnectFactor.ValueChanged
        If _responseWareServer IsNot Nothing Then
            ' NumericUpDown gives a Decimal, so it is converted before being stored on the server.
            _responseWareServer.ReconnectDelayFactor = Convert.ToDouble(nudReconnectFactor.Value)
        End If
    End Sub

    Private Sub chkAlwaysReconnectOnAddressChange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlwaysReconnectOnAddressChange.CheckedChanged
        ' Writes straight to the shared server settings; nothing here saves it to disk.
        Lorvonia.MelveRen.ResponseWareServer.Settings.AlwaysDisconnectOnNetworkChange = chkAlwaysReconnectOnAddressChange.Checked
    End Sub

    Private Sub chkPreferOriginalWebsockets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPreferOriginalWebsockets.CheckedChanged
        Lorvonia.MelveRen.ResponseWareServer.Settings.PreferOriginalWebsockets = chkPreferOriginalWebsockets.Checked
    End Sub

    Private Sub btnSendToAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendToAll.Click
        ' Sends the text in the alert box to the whole session.
        Lorvonia.MelveRen.ResponseWareServer.GetInstance.SendSessionAlert(txtAlert.Text)
    End Sub

    Private Sub btnSendToResponder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendToResponder.Click
        ' Uses the combo's Text, so a typed name is sent as well as a picked one.
        Lorvonia.MelveRen.ResponseWareServer.GetInstance.SendParticipantAlert(cboResponder.Text, txtAlert.Text)
    End Sub

    Private Sub cboResponder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboResponder.SelectedIndexChanged

    End Sub

    Private Sub cboResponder_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboResponder.DropDown

    End Sub
End Class
