''' <summary>
''' Modal dialog that reports its choice through DialogResult: No for remove, Yes for delete, Cancel
''' for abort.
''' </summary>
Public Class frmRemoveSession

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' With neither option checked, DialogResult stays unset and Close ends the dialog as
        ' Cancel.
        If Me.optRemoveSession.Checked Then
            Me.DialogResult = DialogResult.No
        ElseIf Me.optDeleteSession.Checked Then
            Me.DialogResult = DialogResult.Yes
        End If

        Me.Close()

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel

        Me.Close()
    End Sub
End Class
