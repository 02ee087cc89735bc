''' <summary>
''' Lets the user connect a shared response source to a web service, watch the live session, and
''' disconnect it again. The constructor keeps the passed-in source and fills the login fields from
''' the global settings. On Load the form shows either the login panel or, if the source is already
''' connected, the welcome panel with session details. Login calls RWWLogin, may show a license
''' dialog, then calls RWWStart, and only swaps panels and saves settings when both calls succeed.
''' While connected, a timer refreshes the session statistics, and logout stops the source and
''' restores the login panel.
''' </summary>
Friend Class frmResponseWareWeb

    ''' <summary>
    ''' Response source supplied by the caller. Every login, restart, stop and status read on this
    ''' form goes through it, and the form neither creates nor disposes it.
    ''' </summary>
    Private oRS As TTResponseSource
    ''' <summary>
    ''' License dialog created once in the constructor and reused for every login that needs an
    ''' agreement, so it is shown modally but not disposed after each showing.
    ''' </summary>
    Private oRWWLicense As frmRWWLicense
    Public Sub New(ByVal oResponseSources As TTResponseSource)

        ' SetFormText is called only after InitializeComponent because it writes to controls that
        ' exist only once that call has run.
        oRS = oResponseSources
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        SetFormText()

        oRWWLicense = New frmRWWLicense

    End Sub

    ''' <summary>
    ''' A non-empty saved username is treated as the sign that "remember me" was on. Only then are
    ''' the password, event code and skip-user-info flag restored; otherwise those fields start
    ''' blank. The URL is restored in both cases because Login saves it whether or not remember me
    ''' is checked.
    ''' </summary>
    Private Sub SetFormText()
        txtURL.Text = m_oSettings.RWWURL
        lblURL.Text = txtURL.Text
        lblName.Text = ""

        If Not m_oSettings.RWWUsername = "" Then
            txtUserName.Text = m_oSettings.RWWUsername
            txtPassword.Text = m_oSettings.RWWPassword
            txtEventCode.Text = m_oSettings.RWWSessionID
            chkRememberMe.Checked = True
            chkSkipUserinfo.Checked = m_oSettings.RWWSkipUserInfo
        Else
            txtUserName.Text = ""
            txtPassword.Text = ""
            txtEventCode.Text = ""
            chkRememberMe.Checked = False
            chkSkipUserinfo.Checked = False
        End If

        ' When this changes the box's state, chkProxy_CheckedChanged runs and enables or disables
        ' btnProxy to match.
        chkProxy.Checked = m_oSettings.ProxyInfo.UseProxy


    End Sub

    Private Sub btnChangeURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeURL.Click
        ' The label's visibility shows the current mode. A visible label means switching to
        ' editing; a hidden label means committing the typed URL back into the label.
        ToggleURLLabel(lblURL.Visible)
    End Sub

    ''' <summary>
    ''' Copies the text in the direction of the switch, so the label and the text box hold the same
    ''' URL after every toggle. This is why Login can always read txtURL.Text.
    ''' </summary>
    Private Sub ToggleURLLabel(ByVal bIsLabel As Boolean)
        If bIsLabel Then
            txtURL.Text = lblURL.Text
            txtURL.Visible = True
            lblURL.Visible = False
            txtURL.Focus()
        Else
            lblURL.Text = txtURL.Text
            lblURL.Visible = True
            txtURL.Visible = False
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the connected view. The statistics are reset to zero before being filled from oRS, so
    ''' values from an earlier session are not shown before the next timer tick. The URL is locked
    ''' into its label, and the Close caption replaces the Cancel caption that logout sets.
    ''' </summary>
    Private Sub ShowLogin()
        ToggleURLLabel(False)

        If oRS(eSessionFlags.BasicMode) Then
            lblBasic.Text = My.Resources.Localization.TrueText
        Else
            lblBasic.Text = My.Resources.Localization.FalseText
        End If

        lblSessionID.Text = ""
        lblCurConnect.Text = "0"
        lblAvgRespTime.Text = Common.DisplayString(My.Resources.Localization.Milliseconds, "0")
        lblErrorRate.Text = Common.DisplayString(My.Resources.Localization.Number_Percent, "0")
        ssRWSite.TestSignal = 0

        btnClose.Text = My.Resources.Localization.Close
        pnlLogin.Visible = False
        btnLogin.Visible = False
        pnlWelcome.Visible = True
        lblName.Text = oRS.RWWLoginName
        ' An empty SessionID means there is no session yet. In that case None is shown and the
        ' signal stays at zero.
        If Not oRS.SessionID = "" Then
            lblSessionID.Text = oRS.SessionID
            ssRWSite.SetSignal(oRS.RWWStrength)
        Else
            lblSessionID.Text = My.Resources.Localization.None
        End If

    End Sub

    ''' <summary>
    ''' Hides both the login panel and the welcome panel, leaving neither visible.
    ''' </summary>
    Private Sub ShowEventCode()
        pnlLogin.Visible = False
        pnlWelcome.Visible = False
    End Sub

    ''' <summary>
    ''' Maps a result code to a localized message. NoResponseSources is reported as a general
    ''' communication failure. Any code not listed, including Success, gives UnknownError.
    ''' </summary>
    Private Function LookupError(ByVal iResult As TTResponseSourceCodes) As String
        Dim strMessage As String

        Select Case iResult
            Case TTResponseSourceCodes.BadURL
                strMessage = My.Resources.Localization.RWW_BadURL
            Case TTResponseSourceCodes.EventRequired
                strMessage = My.Resources.Localization.RWW_EventRequired
            Case TTResponseSourceCodes.EventOver
                strMessage = My.Resources.Localization.RWW_EventOver
            Case TTResponseSourceCodes.EventNotStarted
                strMessage = My.Resources.Localization.RWW_EventNotStarted
            Case TTResponseSourceCodes.EventInvalid
                strMessage = My.Resources.Localization.RWW_EventInvalid
            Case TTResponseSourceCodes.EventUnlicensed
                strMessage = My.Resources.Localization.RWW_EventUnlicensed
            Case TTResponseSourceCodes.LoginInvalid
                strMessage = My.Resources.Localization.RWW_LoginInvalid
            Case TTResponseSourceCodes.LoginDisabled
                strMessage = My.Resources.Localization.RWW_LoginDisabled
            Case TTResponseSourceCodes.LoginNoHost
                strMessage = My.Resources.Localization.RWW_LoginNoHost
            Case TTResponseSourceCodes.AccountDisabled
                strMessage = My.Resources.Localization.RWW_AccountDisabled
            Case TTResponseSourceCodes.AccountNotLicensed
                strMessage = My.Resources.Localization.RWW_AccountNotLicensed
            Case TTResponseSourceCodes.NoResponseSources
                strMessage = My.Resources.Localization.CommFailure
            Case Else
                strMessage = My.Resources.Localization.UnknownError
        End Select

        Return strMessage
    End Function

    ''' <summary>
    ''' Login is enabled only when all of these hold: the URL in whichever control is visible is
    ''' non-empty, both the username and password are filled in, and a guest option is chosen. For
    ''' example, with the URL label showing "x", both credentials filled and neither option checked,
    ''' Login stays disabled and the option message appears. lblError reports only the missing
    ''' option, never the missing fields.
    ''' </summary>
    Private Sub CheckEnableLogin()
        Dim bEnable As Boolean

        bEnable = True

        If txtURL.Visible AndAlso txtURL.Text = "" Then
            bEnable = False
        ElseIf Not txtURL.Visible AndAlso lblURL.Text = "" Then
            bEnable = False
        End If
        If txtUserName.Text = "" OrElse txtPassword.Text = "" Then bEnable = False

        If (optAllowGuests.Checked = False AndAlso optForceLogin.Checked = False) Then
            bEnable = False
            lblError.Text = My.Resources.Localization.RWW_SelectPartOpt
        Else
            lblError.Text = ""
        End If

        btnLogin.Enabled = bEnable
    End Sub

    ''' <summary>
    ''' The flags are set on oRS before RWWLogin so that both the login and start calls see the
    ''' current guest and skip-user-info choices. A failure at either call shows the mapped message
    ''' and leaves the login panel in place.
    ''' </summary>
    Private Sub Login()

        oRS(eSessionFlags.MustLogin) = optForceLogin.Checked
        oRS(eSessionFlags.SkipUserinfo) = chkSkipUserinfo.Checked

        Dim iResult As TTResponseSourceCodes = oRS.RWWLogin(txtURL.Text, txtUserName.Text, txtPassword.Text, txtEventCode.Text)
        If iResult <> TTResponseSourceCodes.Success Then
            CYVIRO.TTMsgBox.ShowForm(LookupError(iResult), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Exit Sub
        End If

        ' The agreement is tracked per username. Cancelling the license dialog returns before
        ' RWWStart is called, so no session is started.
        If Not m_oSettings.Agreement.Contains(txtUserName.Text) Then
            If oRWWLicense.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                lblError.Text = ""
                Exit Sub
            Else
                m_oSettings.Agreement = txtUserName.Text
            End If
        End If


        iResult = oRS.RWWStart(txtURL.Text, txtUserName.Text, txtPassword.Text, txtEventCode.Text)
        If iResult <> TTResponseSourceCodes.Success Then
            CYVIRO.TTMsgBox.ShowForm(LookupError(iResult), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Exit Sub
        End If

        pnlLogin.Visible = False
        btnLogin.Visible = False
        ShowLogin()

        lblURL.Text = txtURL.Text
        txtURL.Visible = False
        lblError.Text = ""
        ' Without remember me, the credentials and event code are cleared but the URL is still
        ' saved, so SetFormText restores only the URL next time.
        If chkRememberMe.Checked Then
            m_oSettings.RWWUsername = txtUserName.Text
            m_oSettings.RWWPassword = txtPassword.Text
            m_oSettings.RWWSessionID = txtEventCode.Text
            m_oSettings.RWWURL = txtURL.Text
            m_oSettings.RWWSkipUserInfo = chkSkipUserinfo.Checked
        Else
            m_oSettings.RWWUsername = ""
            m_oSettings.RWWPassword = ""
            m_oSettings.RWWSessionID = ""
            m_oSettings.RWWURL = txtURL.Text

        End If


    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        ' Assigning the trimmed text raises TextChanged, which runs CheckEnableLogin again before
        ' Login is called.
        txtUserName.Text = Trim(txtUserName.Text)
        txtPassword.Text = Trim(txtPassword.Text)
        Login()
    End Sub

    ''' <summary>
    ''' The panel and button are disabled for the duration of the restart call, so a second click
    ''' cannot start another restart. If a session is connected, its statistics are cleared first so
    ''' old numbers are not shown beside the new session.
    ''' </summary>
    Private Sub btnGenerateID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateID.Click
        Dim iResult As TTResponseSourceCodes

        pnlWelcome.Enabled = False
        btnGenerateID.Enabled = False

        If oRS.RWWConnected = True Then
            lblSessionID.Text = My.Resources.Localization.None
            lblSessionID.Text = ""
            lblCurConnect.Text = "0"
            lblAvgRespTime.Text = Common.DisplayString(My.Resources.Localization.Milliseconds, "0")
            lblErrorRate.Text = Common.DisplayString(My.Resources.Localization.Number_Percent, "0")
            ssRWSite.TestSignal = 0
        End If

        ' The guest choice may have changed since login, so it is pushed to oRS before RWWRestart.
        oRS(eSessionFlags.MustLogin) = optForceLogin.Checked

        iResult = oRS.RWWRestart()
        If iResult = TTResponseSourceCodes.Success Then
            lblSessionID.Text = oRS.SessionID
        Else
            CYVIRO.TTMsgBox.ShowForm(LookupError(iResult), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End If
        btnGenerateID.Enabled = True
        pnlWelcome.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops the source and then brings back the login panel. The guest option is restored from
    ''' settings, and lblError is shown only when neither option is stored. Setting Checked in code
    ''' does not raise the options' Click handlers, so the settings are not written back here.
    ''' </summary>
    Private Sub btnLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogout.Click

        pnlWelcome.Enabled = False
        oRS.RWWStop()
        pnlWelcome.Visible = False

        pnlLogin.Visible = True
        btnLogin.Visible = True
        btnClose.Text = My.Resources.Localization.Cancel
        pnlWelcome.Enabled = True


        If m_oSettings.GuestAccounts = ITTResponseSourceSettings.GuestAccountType.AllowGuests Then
            lblError.Visible = False
            optAllowGuests.Checked = True
            optForceLogin.Checked = False
        ElseIf m_oSettings.GuestAccounts = ITTResponseSourceSettings.GuestAccountType.DontAllowGuests Then
            lblError.Visible = False
            optAllowGuests.Checked = False
            optForceLogin.Checked = True
        Else
            lblError.Visible = True
            optAllowGuests.Checked = False
            optForceLogin.Checked = False
        End If

        ' Repeats the CheckEnableLogin conditions, but accepts a URL from either control,
        ' whichever is visible.
        If txtUserName.Text <> "" AndAlso txtPassword.Text <> "" AndAlso (optAllowGuests.Checked = True OrElse optForceLogin.Checked = True) AndAlso (txtURL.Text <> "" OrElse lblURL.Text <> "") Then
            btnLogin.Enabled = True
        Else
            btnLogin.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Runs only while connected. CInt rounds the average read time to a whole number of
    ''' milliseconds, so 12.5 becomes 12. The error rate is errors divided by reads times 100, so 3
    ''' errors in 200 reads shows 1.50. The zero-read branch avoids dividing by zero.
    ''' </summary>
    Private Sub tmrUpdateSignalStrength_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdateSignalStrength.Tick
        If oRS.RWWConnected Then
            ssRWSite.SetSignal(oRS.RWWStrength)

            lblAvgRespTime.Text = Common.DisplayString(My.Resources.Localization.Milliseconds, CStr(CInt(oRS.RWWAvgReadTime)))
            If oRS.RWWReadCount = 0 Then
                lblErrorRate.Text = Common.DisplayString(My.Resources.Localization.Number_Percent, "0")
            Else
                lblErrorRate.Text = Common.DisplayString(My.Resources.Localization.Number_Percent, FormatNumber(oRS.RWWReadErrors / oRS.RWWReadCount * 100, 2))
            End If
            lblCurConnect.Text = oRS.RWWUserCount
        End If
    End Sub

    ''' <summary>
    ''' When not connected, a guest option is pre-selected only if one is stored in settings.
    ''' Otherwise both stay unchecked, and CheckEnableLogin disables Login and shows the option
    ''' message.
    ''' </summary>
    Private Sub frmResponseWareWeb_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblEventCode.Visible = True
        txtEventCode.Visible = True
        lblOptional.Visible = True
        lblEventWhat.Visible = False

        If oRS.RWWConnected = False Then
            pnlWelcome.Visible = False
            pnlLogin.Visible = True
            btnLogin.Visible = True

            If m_oSettings.GuestAccounts = ITTResponseSourceSettings.GuestAccountType.AllowGuests Then
                optAllowGuests.Checked = True
            ElseIf m_oSettings.GuestAccounts = ITTResponseSourceSettings.GuestAccountType.DontAllowGuests Then
                optForceLogin.Checked = True
            End If
            CheckEnableLogin()
        Else
            ShowLogin()
        End If

        txtUserName.Select()

    End Sub

    ''' <summary>
    ''' Shared handler for the three login text boxes, so editing any of them re-checks whether
    ''' Login can be enabled.
    ''' </summary>
    Private Sub LoginTextBoxes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserName.TextChanged, txtPassword.TextChanged, txtURL.TextChanged
        CheckEnableLogin()
    End Sub

    ''' <summary>
    ''' The choice is written to settings at once, so it persists even if the login is later
    ''' cancelled.
    ''' </summary>
    Private Sub optAllowGuests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllowGuests.Click
        CheckEnableLogin()
        If optAllowGuests.Checked = True Then
            m_oSettings.GuestAccounts = ITTResponseSourceSettings.GuestAccountType.AllowGuests
        End If
    End Sub

    ''' <summary>
    ''' Same as optAllowGuests_Click, but stores DontAllowGuests.
    ''' </summary>
    Private Sub optForceLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optForceLogin.Click
        CheckEnableLogin()
        If optForceLogin.Checked = True Then
            m_oSettings.GuestAccounts = ITTResponseSourceSettings.GuestAccountType.DontAllowGuests
        End If
    End Sub

    ''' <summary>
    ''' The proxy choice goes straight into settings, and btnProxy is usable only while the box is
    ''' checked.
    ''' </summary>
    Private Sub chkProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProxy.CheckedChanged
        If chkProxy.Checked = True Then
            btnProxy.Enabled = True
            m_oSettings.ProxyInfo.UseProxy = True
        Else
            btnProxy.Enabled = False
            m_oSettings.ProxyInfo.UseProxy = False
        End If
    End Sub

    ''' <summary>
    ''' A new proxy dialog is created on each click, shown modally, and disposed as soon as it
    ''' closes.
    ''' </summary>
    Private Sub btnProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProxy.Click
        Dim oProxySetting As New frmProxySettings
        oProxySetting.ShowDialog()
        oProxySetting.Dispose()
    End Sub

End Class
