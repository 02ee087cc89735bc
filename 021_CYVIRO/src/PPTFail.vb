Public Class PPTFail

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        lblMessage.Text = Common.DisplayString(lblMessage.Text, Turning.Repository.Repository.TurningPhoneNumber)

        ' Only the text from the final space to the end becomes the link, so the contact detail
        ' must stay the last word.
        Dim Start = lblMessage.Text.LastIndexOf(" ")
        lblMessage.LinkArea = New LinkArea(Start, lblMessage.Text.Length - Start)

    End Sub

    Private Sub lblMessage_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblMessage.LinkClicked
        ' Opens the default mail client addressed to support.
        Process.Start("mailto:support@helpdesk.example")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
