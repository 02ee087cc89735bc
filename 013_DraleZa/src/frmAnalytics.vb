' Lets the user turn the anonymous usage counts (Analytics) on or off; takes effect at the next start.
Public Class frmAnalytics
    Inherits TTChoiceForm

    Private ReadOnly chkEnabled As New CheckBox With {.Text = "Send anonymous usage information", .AutoSize = True, .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Analytics"
        lblMessage.Text = "The program can count how its features are used (no names, answers or content) to help improve it."
        Controls.Add(chkEnabled)
        ' The box starts from the stored setting, so opening and pressing OK without a change
        ' keeps the setting as it was.
        chkEnabled.Checked = g_oSettings.AnalyticsEnabled
        CancelButton = AddChoice(My.Resources.Localization.Cancel, DialogResult.Cancel)
        AcceptButton = AddChoice(My.Resources.Localization.OK, DialogResult.OK)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' The setting is saved only on OK; Cancel or any other close leaves the stored value
        ' untouched.
        If DialogResult = DialogResult.OK Then
            g_oSettings.AnalyticsEnabled = chkEnabled.Checked
            g_oSettings.Save()
        End If
        MyBase.OnFormClosed(e)
    End Sub
End Class
