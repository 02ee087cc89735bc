''' <summary>
''' Shows a license dialog that starts compact and grows to show an embedded browser with a privacy
''' or terms page when the user ticks one of those two checkboxes. The two document checkboxes act
''' as mutually exclusive toggles: ticking one clears the other, and clearing both collapses the
''' form again. The Accept button follows the agree checkbox, and accepting closes the dialog with
''' an OK result, while declining only clears all three checkboxes and leaves the dialog open.
''' </summary>
Public Class frmRWWLicense

    Private Sub frmRWWLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The form always opens in its small state, with the browser hidden.
        Call Me.ResizeForm(True)
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Call Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' True gives 542x214 with a fixed border and no browser, and False gives 542x571, resizable,
    ''' with the browser shown. The minimum size is set before the size, so the form snaps to
    ''' exactly that minimum either way.
    ''' </summary>
    Private Sub ResizeForm(ByVal bMakeSmall As Boolean)
        If bMakeSmall Then
            Me.MinimumSize = New Size(542, 214)
            Me.Size = Me.MinimumSize
            Me.pnlBrowser.Visible = False
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Else
            Me.MinimumSize = New Size(542, 571)
            Me.Size = Me.MinimumSize
            Me.pnlBrowser.Visible = True
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        End If
    End Sub

#Region "Events"
    Private Sub chkPrivacy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrivacy.CheckedChanged
        ' Clearing the terms box raises its handler, which collapses the form. That is why the
        ' expand call comes after the uncheck, so the form ends up large.
        If Me.chkPrivacy.Checked Then
            'Le's uncheck the terms checkbox.
            Me.chkTerms.Checked = False

            'Let's resize the form
            Call Me.ResizeForm(False)

            'Let's display the correct webpage depending on the users language.
            Dim currentCultureName As String = System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
            ' The page is chosen by the UI language, for example "de" loads privacy.de.htm, and
            ' any language other than de, es or fr falls back to privacy.htm.
            Select Case currentCultureName
                Case "de"
                    Me.webBrowser.Navigate("http://survey.example/privacy.de.htm")
                Case "es"
                    Me.webBrowser.Navigate("http://survey.example/privacy.es.htm")
                Case "fr"
                    Me.webBrowser.Navigate("http://survey.example/privacy.fr.htm")
                Case Else
                    Me.webBrowser.Navigate("http://survey.example/privacy.htm")
            End Select
        Else
            Call Me.ResizeForm(True)
        End If

        Call Me.CheckBothUnChecked()

    End Sub

    Private Sub chkTerms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTerms.CheckedChanged
        If Me.chkTerms.Checked Then
            'Le's uncheck the privacy checkbox.
            Me.chkPrivacy.Checked = False
            Call Me.ResizeForm(False)

            'Let's display the correct webpage depending on the users language.
            Dim currentCultureName As String = System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
            Select Case currentCultureName
                Case "de"
                    Me.webBrowser.Navigate("http://survey.example/terms.de.htm")
                Case "es"
                    Me.webBrowser.Navigate("http://survey.example/terms.es.htm")
                Case "fr"
                    Me.webBrowser.Navigate("http://survey.example/terms.fr.htm")
                Case Else
                    Me.webBrowser.Navigate("http://survey.example/terms.htm")
            End Select
        Else
            Call Me.ResizeForm(True)
        End If

        Call Me.CheckBothUnChecked()
    End Sub

    Private Sub CheckBothUnChecked()
        ' Collapses the form only when neither document box is ticked.
        If Me.chkPrivacy.Checked = False And Me.chkTerms.Checked = False Then Call Me.ResizeForm(True)
        Exit Sub
    End Sub

    Private Sub chkAgree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAgree.CheckedChanged
        ' Accept is usable only while the agree box is ticked.
        Me.btnAccept.Enabled = Me.chkAgree.Checked
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Call Me.Close()
    End Sub

    Private Sub btnDecline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecline.Click
        ' Clearing these boxes fires their handlers, which disables Accept and collapses the form.
        Me.chkAgree.Checked = False
        Me.chkPrivacy.Checked = False
        Me.chkTerms.Checked = False
    End Sub

    Private Sub webBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles webBrowser.Navigating
        ' Only this exact site-root address opens in the system browser, and its navigation inside
        ' the form is cancelled.
        If e.Url.OriginalString = "http://www.survey.example/" Then
            System.Diagnostics.Process.Start(e.Url.OriginalString)
            e.Cancel = True
        Else
            'Do nothing - let the user use the hyperlinks in the privacy/terms documents.
        End If
    End Sub

#End Region

End Class
