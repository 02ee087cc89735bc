''' <summary>
''' Lets the user choose between an auto-detected and a manually entered HTTP proxy, test it, and
''' save the choice into Common.m_oSettings.ProxyInfo. On load, DisplayProxySettings fills the
''' controls from the saved settings, decrypting stored credentials with MasterCrypto. SetProxyMode
''' is the central step: it builds the shared oProxy from the manual fields, or fills those fields
''' from the system default proxy in auto mode. btnTest_Click and btnDone_Click both call it before
''' testing or saving. btnDone_Click writes the fields back, encrypting the credential string with
''' the same MasterCrypto key and IV, so both must stay fixed for saved values to decrypt.
''' </summary>
Public Class frmProxySettings
    Inherits CYVIRO.TTForm

    ''' <summary>
    ''' Shared by SetProxyMode, which configures it, and TestPage, which sends requests through it;
    ''' the test button sets it to Nothing afterwards, and SetProxyMode recreates it when needed.
    ''' </summary>
    Public oProxy As New System.Net.WebProxy

    Private baAES_Key() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    Private baAES_IV() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    Friend MasterCrypto As New AESEncryption(baAES_Key, baAES_IV)

    Public Sub New()
        Me.InitializeComponent()
    End Sub
    Public Sub DisplayProxySettings()
        If Common.m_oSettings.ProxyInfo.Autodetect = "True" Then
            radAuto.Checked = True
            radManual.Checked = False
            ' Called directly because setting Checked to a value it already holds raises no
            ' CheckedChanged event, and this call disables the groups and runs auto-detection.
            radAuto_CheckedChanged(radAuto, New System.EventArgs)
        Else
            radAuto.Checked = False
            radManual.Checked = True
            Me.txtAddress.Text = Common.m_oSettings.ProxyInfo.Address
            Me.txtPort.Text = Common.m_oSettings.ProxyInfo.Port
            If Common.m_oSettings.ProxyInfo.Auth <> "" Then
                ' The decrypted text is user, password and domain joined by "||", in the order
                ' btnDone_Click builds it.
                Dim sCredentials As String = Me.MasterCrypto.Decrypt(Common.m_oSettings.ProxyInfo.Auth)
                Me.chkAuth.Checked = True
                Dim sCredentialParts() As String = Split(sCredentials, "||")
                Me.txtuser.Text = sCredentialParts(0)
                Me.txtpass.Text = sCredentialParts(1)
                Me.txtdomain.Text = sCredentialParts(2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sends one request through oProxy with a timeout in milliseconds and returns False on any
    ''' exception, such as a timeout, DNS failure or proxy authentication error. The response is
    ''' closed on every path so the connection is released.
    ''' </summary>
    Private Function TestPage(ByVal sAddress As String, Optional ByVal ms As Int32 = 500) As Boolean
        Dim oRequest As System.Net.WebRequest = Nothing
        Dim oWebresponse As System.Net.WebResponse = Nothing
        Try

            oRequest = System.Net.WebRequest.Create(sAddress)
            oRequest.Timeout = ms
            oRequest.Proxy = oProxy
            oWebresponse = oRequest.GetResponse
            If oWebresponse.GetResponseStream IsNot Nothing Then
                oWebresponse.Close()
                oWebresponse = Nothing
                GC.Collect()
                Return True
            Else
                oWebresponse.Close()
            End If
        Catch
            If oWebresponse IsNot Nothing Then
                oWebresponse.Close()
            End If
            oWebresponse = Nothing
            GC.Collect()
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Builds the proxy first; a False result means the manual address could not form a valid Uri.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTest.Click
        If Me.SetProxyMode = False Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Proxy_MsgTestFailed, MsgBoxStyle.OkOnly, "DraleZa", DirectCast(Nothing, Form), "OK")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim bResult As Boolean = False

        For i As Integer = 1 To 2
            If i < 3 Then
                If Me.TestPage("http://www.poll.example", 2000) Then
                    bResult = True
                End If
            End If
            If i > 2 And i < 5 Then
                If Me.TestPage("http://www.google.com", 2000) Then
                    bResult = True
                End If
            End If
            If i > 4 Then
                If Me.TestPage("http://www.msn.com", 2000) Then
                    bResult = True
                End If
            End If
            If bResult = True Then
                Me.Cursor = Cursors.Default
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Proxy_MsgTestSuccess, MsgBoxStyle.OkOnly, "DraleZa", DirectCast(Nothing, Form), "OK")
                oProxy = Nothing
                GC.Collect()
                Exit Sub
            End If
        Next
        Me.Cursor = Cursors.Default
        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Proxy_MsgTestFailed, MsgBoxStyle.OkOnly, "DraleZa", DirectCast(Nothing, Form), "OK")
        oProxy = Nothing
        GC.Collect()
    End Sub
    Public Function SetProxyMode() As Boolean
        If Me.radManual.Checked = True Then
            Try
                If oProxy Is Nothing Then
                    oProxy = New Net.WebProxy
                End If

                Dim sConnection As String = Trim(Me.txtAddress.Text)
                If sConnection.StartsWith("http://") = False And sConnection.StartsWith("https://") = False Then
                    Me.txtAddress.Text = "http://" & sConnection
                    sConnection = Trim(Me.txtAddress.Text)
                End If
                If Me.txtPort.Text = "" Then
                    Me.txtPort.Text = "80"
                Else
                    If IsNumeric(Me.txtPort.Text) = False Then
                        Me.txtPort.Text = "80"
                    End If
                End If
                Dim proxyAddress As New Uri(sConnection & ":" & Me.txtPort.Text)
                oProxy.Address = proxyAddress
                ' Cleared first so credentials from an earlier call do not carry over when
                ' authentication is switched off.
                oProxy.Credentials = Nothing

                oProxy.BypassProxyOnLocal = True
                If Me.chkAuth.Checked = True Then
                    Dim myCredentials As New System.Net.NetworkCredential(Me.txtuser.Text, Me.txtpass.Text, Me.txtdomain.Text)
                    oProxy.Credentials = myCredentials
                Else
                    oProxy.UseDefaultCredentials = True

                End If
            Catch ex As Exception
                Return False
            End Try

        Else

            If oProxy Is Nothing Then
                oProxy = New Net.WebProxy
            End If
            oProxy.Credentials = Nothing
            Me.txtAddress.Text = ""
            Me.txtPort.Text = ""
            Me.txtuser.Text = ""
            Me.txtpass.Text = ""
            Me.txtdomain.Text = ""
            ' GetProxy returns the destination Uri itself when no proxy applies to it, so getting
            ' the same address back means no system proxy is configured.
            If System.Net.WebRequest.DefaultWebProxy.GetProxy(New System.Uri("http://www.vendor.example/")).AbsoluteUri = "http://www.vendor.example/" Then
                'default proxy not found
            Else
                oProxy.Address = System.Net.WebRequest.DefaultWebProxy.GetProxy(New System.Uri("http://www.vendor.example"))
            End If
            If oProxy.Address Is Nothing = False Then
                Dim sproxy As String = oProxy.Address.ToString
                Dim sResults(2) As String
                If sproxy.LastIndexOf(":") > -1 Then
                    If sproxy.Substring(sproxy.LastIndexOf(":"), 2) = ":/" Then
                        Me.txtAddress.Text = sproxy
                    Else
                        sResults(0) = sproxy.Substring(0, sproxy.LastIndexOf(":"))
                        sResults(1) = sproxy.Substring(sproxy.LastIndexOf(":") + 1, sproxy.Length - 1 - sproxy.LastIndexOf(":")).Replace("/", "")
                        Me.txtAddress.Text = sResults(0)
                        Me.txtPort.Text = sResults(1)
                    End If
                End If
            End If

        End If
        Return True
    End Function
    Private Sub radAuto_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radAuto.CheckedChanged
        If Me.radAuto.Checked = True Then
            Me.grpSettings.Enabled = False
            Me.grpAuth.Enabled = False
            ' Runs auto-detection at once so the greyed-out fields show the detected proxy.
            Me.SetProxyMode()
        Else
            Me.grpSettings.Enabled = True
            If Me.chkAuth.Checked = True Then
                Me.grpAuth.Enabled = True
            End If
        End If
    End Sub
    Private Sub chkAuth_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAuth.CheckedChanged
        If Me.chkAuth.Checked = True Then
            Me.grpAuth.Enabled = True
        Else
            Me.grpAuth.Enabled = False
        End If
    End Sub
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
        ' Only manual mode is checked here; in auto mode the fields already hold whatever
        ' auto-detection filled in and are saved as is.
        If Me.radManual.Checked = True Then

            If Me.SetProxyMode() = False Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Proxy_MsgTestFailed, MsgBoxStyle.OkOnly, "DraleZa", DirectCast(Nothing, Form), "OK")
                Exit Sub
            End If
        End If

        If Me.radAuto.Checked = True Then
            Common.m_oSettings.ProxyInfo.Autodetect = "True"
        Else
            Common.m_oSettings.ProxyInfo.Autodetect = "False"
        End If
        Common.m_oSettings.ProxyInfo.Address = Me.txtAddress.Text
        Common.m_oSettings.ProxyInfo.Port = Me.txtPort.Text


        If Me.chkAuth.Checked = True Then
            ' When all three fields are empty, an empty Auth is stored, so DisplayProxySettings
            ' skips decryption on the next load.
            If Me.txtuser.Text = "" And Me.txtpass.Text = "" And Me.txtdomain.Text = "" Then
                Common.m_oSettings.ProxyInfo.Auth = ""
            Else
                Common.m_oSettings.ProxyInfo.Auth = Me.MasterCrypto.Encrypt(Me.txtuser.Text & "||" & Me.txtpass.Text & "||" & Me.txtdomain.Text)
            End If
        Else
            Common.m_oSettings.ProxyInfo.Auth = ""
        End If
        Me.Close()
    End Sub
    Private Sub _MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radAuto.MouseDown, radManual.MouseDown
        radManual.Checked = True
        radAuto.Checked = False

    End Sub

    Private Sub frmProxySettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.DisplayProxySettings()
    End Sub
    ''' <summary>
    ''' Blocks every typed character that is neither a digit nor a control key such as Backspace;
    ''' SetProxyMode still checks the text with IsNumeric.
    ''' </summary>
    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtPort.KeyPress
        If Char.IsControl(e.KeyChar) = False And Char.IsDigit(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

End Class
