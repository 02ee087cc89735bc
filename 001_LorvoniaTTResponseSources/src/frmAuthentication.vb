' A modal dialog asks for a four-digit code, one digit per dropdown, and compares it with the code
' held by the TTPresenterWare instance passed in. The constructor fills each dropdown with 0 to 9
' and stores the first four characters of AuthenticationCode as numbers. Key and selection events
' go through ValidateCode, which moves focus forward and enables Accept only when all four digits
' match. btnAccept_Click checks again before marking the client authenticated. Any other way of
' closing leaves the flag False, so FormClosing clears the client's flag and disconnects.
Imports TurningControls

Public Class frmAuthentication

#Region " Class Variables "

    ''' <summary>
    ''' Expected digits at indices 0 to 3; they keep their defaults when AuthenticationCode is
    ''' missing or shorter than four characters.
    ''' </summary>
    Private m_sAuthentication(3) As Integer
    ''' <summary>
    ''' Set True only in btnAccept_Click; FormClosing reads it to decide whether to disconnect.
    ''' </summary>
    Private m_bAuthenticated As Boolean = False

#End Region

#Region " ControlVariables "

    Private oPresenterWare As TTPresenterWare

#End Region


    Public Sub New(ByRef PresenterWare As TTPresenterWare)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oPresenterWare = PresenterWare

        ' Accept stays unavailable until the entered code matches.
        btnAccept.Enabled = False

        ' Add all the allowable values to the dropdowns.
        For i As Integer = 0 To 9
            cmbCode1.Items.Add(i)
            cmbCode2.Items.Add(i)
            cmbCode3.Items.Add(i)
            cmbCode4.Items.Add(i)
        Next

        ' Lastly load our code array.
        If Not oPresenterWare.AuthenticationCode Is Nothing AndAlso oPresenterWare.AuthenticationCode.Length > 3 Then

            ' Val on a single character gives its digit, e.g. "7" becomes 7; characters past index
            ' 3 are ignored.
            m_sAuthentication(0) = Val(oPresenterWare.AuthenticationCode(0))
            m_sAuthentication(1) = Val(oPresenterWare.AuthenticationCode(1))
            m_sAuthentication(2) = Val(oPresenterWare.AuthenticationCode(2))
            m_sAuthentication(3) = Val(oPresenterWare.AuthenticationCode(3))

        End If

    End Sub

    Private Sub frmAuthentication_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        cmbCode1.Select()

    End Sub

    Private Sub btnDeny_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeny.Click

        ' Setting DialogResult before Close lets the caller of ShowDialog see No.
        Me.DialogResult = Windows.Forms.DialogResult.No

        m_bAuthenticated = False

        Me.Close()

    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        ' Digits can be edited after ValidateCode enabled Accept, so the match is checked again;
        ' on a mismatch the button is disabled and the dialog stays open.
        If Not CodeMatches() Then

            btnAccept.TabStop = False

            btnAccept.Enabled = False

            Return

        End If

        m_bAuthenticated = True

        Me.DialogResult = Windows.Forms.DialogResult.Yes

        ' The client flag and m_bAuthenticated must be set before Close, because FormClosing runs
        ' inside Close and disconnects when m_bAuthenticated is False.
        oPresenterWare.oClient.Authenticated = True

        Me.Close()

    End Sub

    Private Function CodeMatches() As Boolean

        ' Blank dropdowns are rejected first, because Val("") returns 0 and could equal a stored
        ' digit.
        If cmbCode1.Text = "" OrElse cmbCode2.Text = "" OrElse cmbCode3.Text = "" OrElse cmbCode4.Text = "" Then Return False

        Return Val(cmbCode1.Text) = Val(m_sAuthentication(0)) AndAlso Val(cmbCode2.Text) = Val(m_sAuthentication(1)) AndAlso Val(cmbCode3.Text) = Val(m_sAuthentication(2)) AndAlso Val(cmbCode4.Text) = Val(m_sAuthentication(3))

    End Function

    ''' <summary>
    ''' SenderName is the control's Name and picks which control gets focus next. The result is True
    ''' only on a full match; the callers shown discard it.
    ''' </summary>
    Private Function ValidateCode(ByVal SenderName As String) As Boolean

        Dim bReturnValue As Boolean = False


        ' Check if we have all four digits entered.
        If cmbCode1.Text = "" OrElse cmbCode2.Text = "" OrElse cmbCode3.Text = "" OrElse cmbCode4.Text = "" Then

            ' No? Shift to the next dropdown.
            Select Case SenderName.ToUpper

                ' Focus moves to the next digit, and from the last digit to Deny.
                Case "CMBCODE1"

                    cmbCode2.Focus()

                Case "CMBCODE2"

                    cmbCode3.Focus()

                Case "CMBCODE3"

                    cmbCode4.Focus()

                Case "CMBCODE4"

                    btnDeny.Focus()

            End Select

            Return bReturnValue

        End If

        ' All four digits are entered. If the code matches, perfect. Otherwise reset.
        If Val(cmbCode1.Text) = Val(m_sAuthentication(0)) AndAlso Val(cmbCode2.Text) = Val(m_sAuthentication(1)) AndAlso Val(cmbCode3.Text) = Val(m_sAuthentication(2)) AndAlso Val(cmbCode4.Text) = Val(m_sAuthentication(3)) Then

            ' Enabling Accept, restoring its tab stop and focusing it lets the user confirm with
            ' one key press.
            btnAccept.Enabled = True

            btnAccept.TabStop = True

            btnAccept.Focus()

            bReturnValue = True

        Else

            ' On a mismatch Accept is disabled again and focus advances the same way as for
            ' incomplete input.
            btnAccept.TabStop = False

            btnAccept.Enabled = False

            Select Case SenderName.ToUpper

                Case "CMBCODE1"

                    cmbCode2.Focus()

                Case "CMBCODE2"

                    cmbCode3.Focus()

                Case "CMBCODE3"

                    cmbCode4.Focus()

                Case "CMBCODE4"

                    btnDeny.Focus()

            End Select

        End If

        Return bReturnValue

    End Function

    Private Sub frmAuthentication_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' This runs for Deny and for closing the window directly.
        If m_bAuthenticated = False Then

            oPresenterWare.oClient.Authenticated = False

            oPresenterWare.Disconnect()

        End If

    End Sub

    ''' <summary>
    ''' The four dropdowns share this handler; any non-numeric character, including backspace, is
    ''' discarded before it reaches the text.
    ''' </summary>
    Private Sub cmbCode1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbCode1.KeyPress, cmbCode2.KeyPress, cmbCode3.KeyPress, cmbCode4.KeyPress

        ' make sure it's a number.
        If Char.IsNumber(e.KeyChar) = False Then e.Handled = True

    End Sub

    Private Sub cmbCode1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbCode1.KeyUp, cmbCode2.KeyUp, cmbCode3.KeyUp, cmbCode4.KeyUp

        Select Case e.KeyCode

            Case Keys.Tab

                ' Selecting the whole text on Tab lets the next digit typed replace the old one.
                sender.selectall()

            Case Else

                ' Validate the code only if a number was entered.
                Select Case e.KeyValue

                    ' KeyValue 48 to 57 are the top-row digit keys and 96 to 105 are the keypad
                    ' digits; other keys skip validation.
                    Case 48 To 57

                        ValidateCode(sender.name.ToString)

                    Case 96 To 105

                        ValidateCode(sender.name.ToString)

                End Select

        End Select

    End Sub

    Private Sub cmbCode1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCode1.SelectedIndexChanged, cmbCode2.SelectedIndexChanged, cmbCode3.SelectedIndexChanged, cmbCode4.SelectedIndexChanged

        ' Picking a digit from the list validates it just like typing one.
        ValidateCode(sender.name.ToString)

    End Sub

End Class
