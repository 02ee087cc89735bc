''' <summary>
''' Asks for a password twice and exposes the first entry through Password once the form closes with
''' OK. Both change handlers enable OK only when each entry is long enough. The click handler closes
''' with OK when the entries match; otherwise it shows a mismatch message, clears both boxes and
''' refocuses the first.
''' </summary>
Public NotInheritable Class frmCreatePassword
    ReadOnly Property Password As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        ' Greater than 7 means at least eight characters, so a seven-character entry keeps OK
        ' disabled.
        If txtPassword.Text.Length > 7 AndAlso txtVerification.Text.Length > 7 Then
            btnOk.Enabled = True
        Else
            btnOk.Enabled = False
        End If
    End Sub

    Private Sub txtVerification_TextChanged(sender As Object, e As EventArgs) Handles txtVerification.TextChanged
        If txtPassword.Text.Length > 7 AndAlso txtVerification.Text.Length > 7 Then
            btnOk.Enabled = True
        Else
            btnOk.Enabled = False
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If btnOk.Enabled Then
            If txtPassword.Text = txtVerification.Text Then
                DialogResult = DialogResult.OK
            Else
                TTMsgBox.ShowForm(My.Resources.Localization.PasswordMismatch, MsgBoxStyle.OkOnly, My.Resources.Localization.PasswordMismatch_Title, Nothing, "OK")
                ' Clearing the boxes fires both TextChanged handlers, which disable OK until new
                ' entries are long enough.
                txtPassword.Clear()
                txtVerification.Clear()
                txtPassword.Select()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
