''' <summary>
''' Shows a modal information dialog titled with the application name, whose link label opens a link
''' taken from localized resources through the shell.
''' </summary>
Public Class frmPDFErrorPrompt
    Public Shared Sub DisplayPrompt(Optional ByVal owner As IWin32Window = Nothing)
        Using frm As New frmPDFErrorPrompt()
            frm.ShowDialog(owner)
            ' Load creates a new bitmap from the system icon on each display, so it is disposed
            ' here once the dialog has closed.
            If frm.pbIcon.Image IsNot Nothing Then frm.pbIcon.Image.Dispose()
        End Using
    End Sub

    Private Sub frmPDFErrorPrompt_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = Application.ProductName
        pbIcon.Image = SystemIcons.Information.ToBitmap
    End Sub

    Private Sub llURL_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles llURL.LinkClicked
        Process.Start(My.Resources.Localization.AdobeReaderDownloadLink)
    End Sub
End Class
