''' <summary>
''' Shows a modal dialog with the ResponseWare upload progress. DisplayDialog is the only way to
''' open it, because the constructor is private, and it disposes the form once closed. The timer
''' polls ResponseWare on each tick and refreshes the label and bar until ReadyToStart, then shows
''' the finished texts.
''' </summary>
Public Class frmContentWarning

    Public Shared Sub DisplayDialog()
        Dim oForm As New frmContentWarning
        oForm.ShowDialog()
        oForm.Dispose()
    End Sub
    Private Sub New()
        InitializeComponent()

        lblProgress.Text = DisplayString(My.Resources.Localization.RW_UploadProgress, ResponseWare.UploadProgress)
        pgbUpload.Value = ResponseWare.UploadProgress
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub


    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        If ResponseWare.ReadyToStart = True Then
            lblProgress.Text = My.Resources.Localization.RW_UploadProgressDone
            lblWarningText.Text = My.Resources.Localization.RW_UploadDone
            btnClose.Text = My.Resources.Localization.OK
            pgbUpload.Value = 100
            ' Stopping the timer keeps later ticks from overwriting the finished texts with
            ' progress text.
            tmrUpdate.Enabled = False
        Else
            lblProgress.Text = DisplayString(My.Resources.Localization.RW_UploadProgress, ResponseWare.UploadProgress)
            pgbUpload.Value = ResponseWare.UploadProgress
        End If
    End Sub

End Class
