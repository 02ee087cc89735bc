' Tools, Word cloud: picks the short-answer slide whose responses a new slide shows as a word cloud.
Public Class frmAddWordCloud
    Inherits System.Windows.Forms.Form

    Public ReadOnly Property Primary As TPPollingSlide
    ''' <summary>
    ''' DisplayMember makes the list show each slide's DisplayTitle. DropDownList forbids typed
    ''' entries, so SelectedItem is either one of the slides added below or Nothing.
    ''' </summary>
    Private ReadOnly cboPrimary As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 12), .Size = New Size(380, 24), .DisplayMember = "DisplayTitle"}
    ''' <summary>
    ''' OK starts disabled and is enabled only by the SelectedIndexChanged handler, so it cannot be
    ''' pressed before a slide is chosen.
    ''' </summary>
    Private WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(236, 48), .Enabled = False}
    Private ReadOnly btnCancel As New Button With {.Text = My.Resources.Localization.Cancel, .Location = New Point(317, 48), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = My.Resources.Localization.WordCloud
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(404, 84)
        ' With no presentation open, ActivePresentation is never read. The list then stays empty
        ' and OK stays disabled.
        If PPApp.Presentations.Count > 0 Then
            ' PowerPoint numbers its slides from 1.
            For i As Integer = 1 To PPApp.ActivePresentation.Slides.Count
                Dim oSlide As ITPSlide = TPSlides.LoadSlide(PPApp.ActivePresentation.Slides(i), False)
                ' A slide that LoadSlide returns as Nothing is skipped. Only short-answer and word
                ' cloud (V2) slides are offered.
                If oSlide IsNot Nothing AndAlso (oSlide.SlideType = ITPSlide.TPSlideType.ShortAnswerSlide OrElse oSlide.SlideType = ITPSlide.TPSlideType.WordCloudSlideV2) Then cboPrimary.Items.Add(oSlide)
            Next
        End If
        AddHandler cboPrimary.SelectedIndexChanged, Sub() btnOK.Enabled = cboPrimary.SelectedItem IsNot Nothing
        CancelButton = btnCancel
        Controls.AddRange({cboPrimary, btnOK, btnCancel})
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Fills the backing field of the read-only Primary before closing, so Primary stays
        ' Nothing whenever the dialog is cancelled.
        _Primary = CType(cboPrimary.SelectedItem, TPPollingSlide)
        DialogResult = DialogResult.OK
    End Sub
End Class
