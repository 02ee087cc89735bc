' Shows a question's HTML in an embedded web browser, scaled to the form's width. SetQuestion
' loads the markup. The DocumentCompleted handler then paints the page background and applies the
' zoom, and resizing applies it again.
Imports Lorvonia.TTSessionLibrary
Public Class frmQuestionPreview
    Const OLECMDID_OPTICAL_ZOOM As Integer = 63
    Const OLECMDEXECOPT_DONTPROMPTUSER As Integer = 2

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        brwPreview.Navigate("about:blank")
        brwPreview.Document.Write(String.Empty)
    End Sub

    Public Sub SetQuestion(ByVal question As ITTQuestion)
        brwPreview.DocumentText = question.GetQuestionHTML(True)
    End Sub

    Private Sub Zoom(ByVal zoomLevel As Integer)
        ' Zoom is skipped until the page has finished loading; the DocumentCompleted handler
        ' applies it once loading ends.
        If brwPreview.ReadyState = WebBrowserReadyState.Complete Then
            Dim nativeWebBrowser As Object = brwPreview.ActiveXInstance
            nativeWebBrowser.ExecWB(OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT_DONTPROMPTUSER, zoomLevel, IntPtr.Zero)
            brwPreview.Document.Body.ScrollIntoView(True)
        End If
    End Sub


    Private Sub brwPreview_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles brwPreview.DocumentCompleted
        brwPreview.Document.BackColor = Color.FromArgb(238, 238, 238)
        ' A 900-pixel-wide form gives (900 / 600) * 100 = 150, a 150% zoom, and a 600-pixel form
        ' gives 100%.
        Zoom((Me.Width / 600) * 100)
    End Sub

    Private Sub brwPreview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles brwPreview.Resize
        Zoom((Me.Width / 600) * 100)
    End Sub
End Class
