' Asks whether to try a failed export again (Retry) or stop (Cancel).
Public Class frmRetryDialog
    Inherits TTChoiceForm

    Public Sub New()
        CancelButton = AddChoice(My.Resources.Localization.Cancel, DialogResult.Cancel)
        AcceptButton = AddChoice("Retry", DialogResult.Retry)
    End Sub

    Public Overloads Function ShowDialog(ByVal sMessage As String) As DialogResult
        lblMessage.Text = sMessage
        Return MyBase.ShowDialog()
    End Function
End Class
