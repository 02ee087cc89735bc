''' <summary>
''' Shows a small message window whose title is the application's product name and whose icon is the
''' system information icon, and opens a download web page when its link is clicked.
''' </summary>
Public Class RENRENOErrorPrompt

  Private Sub RENRENOErrorPrompt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Me.Text = My.Application.Info.ProductName
    Me.pbIcon.Image = SystemIcons.Information.ToBitmap
  End Sub

  Private Sub llURL_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llURL.LinkClicked
    System.Diagnostics.Process.Start("http://get.adobe.com/reader/")
  End Sub

End Class
