' Tells that session files not yet in the repository were found: import them (OK), skip them for good (Ignore) or not now (Cancel).
Public Class frmFilesDetected
    Inherits TTChoiceForm

    Public Shared Function DisplayMessage(ByVal sMessage As String) As DialogResult
        Using oForm As New frmFilesDetected
            oForm.lblMessage.Text = sMessage
            oForm.CancelButton = oForm.AddChoice("Not now", DialogResult.Cancel)
            oForm.AddChoice("Ignore", DialogResult.Ignore)
            oForm.AcceptButton = oForm.AddChoice("Import", DialogResult.OK)
            Return oForm.ShowDialog()
        End Using
    End Function
End Class
