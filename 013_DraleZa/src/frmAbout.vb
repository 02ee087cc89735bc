Public Class frmAbout
    Private Const ALVATRA_URL As String = "http://www.vendor.example"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = Common.DisplayString(My.Resources.Localization.AboutX, Me.ProductName)
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = Common.DisplayString(My.Resources.Localization.VersionX, Me.ProductVersion)
        lblLanguage.Text = Common.DisplayString(My.Resources.Localization.LanguageX, System.Threading.Thread.CurrentThread.CurrentUICulture.NativeName)
        lblCopyright.Text = My.Resources.Localization.CopyrightNotice
        lblAcknowledgments.Text = ""
    End Sub

    Private Sub btnCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckForUpdates.Click
        ' The update check runs only when frmUpdates.HasFile reports true; otherwise a localized
        ' message with a single OK button is shown instead.
        If frmUpdates.HasFile() Then
            frmUpdates.CheckForUpdates()
        Else
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.MissingClientWYC, MsgBoxStyle.OkOnly, Me.ProductName, Nothing, "OK")
        End If
    End Sub

    Private Sub btnLicenseAgreement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLicenseAgreement.Click
        ' Using disposes each modal form once ShowDialog returns.
        Using eula As New CYVIRO.frmEULA(False)
            eula.ShowDialog()
        End Using
    End Sub

    Private Sub llAlvaTra_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llAlvaTra.LinkClicked
        ' Any exception from Process.Start, such as no registered handler for the address, is
        ' caught and ignored so the link click never surfaces an error.
        Try
            System.Diagnostics.Process.Start(ALVATRA_URL)
        Catch
        End Try
    End Sub

    Private Sub btnAnalytics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnalytics.Click
        Using AnalyticsForm As New frmAnalytics
            AnalyticsForm.ShowDialog()
        End Using
    End Sub
End Class
