''' <summary>
''' Modal notice that shows a caller-supplied message and opens the localized Java download link in
''' the default handler when the link is clicked.
''' </summary>
Public Class frmJavaDownload

    Public Property Message As String
        Get
            Return lblMessage.Text
        End Get
        Set(value As String)
            lblMessage.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Using disposes the form once the modal dialog returns, so callers never hold the instance.
    ''' </summary>
    Public Shared Sub Display(message As String)
        Using f As New frmJavaDownload
            f.Message = message
            f.ShowDialog()
        End Using
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lnkJava_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkJava.LinkClicked
        Process.Start(My.Resources.Localization.JavaDownloadLink)
    End Sub
End Class
