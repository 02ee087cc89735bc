' Shows the application's message boxes through Turning.Repository.TTMessageBox, using the product
' name as the default title and button text supplied by the caller. ShowForm hides the progress
' window while the dialog is up, restores it afterwards and returns focus to the parent or the
' previously active form. ShowFormWithSuppression adds a suppression option and hands its state
' back to the caller. Both methods convert the dialog's result to a DialogResult.
Imports Turning
Public Class TTMsgBox
    Private Declare Auto Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Long

    ' Turning.Repository shows its message boxes through this part's themed dialog.
    Shared Sub New()
        ' A shared constructor runs once, before the first call to either method, so the handler
        ' is registered before Display is first used.
        Turning.Repository.TTMessageBox.DisplayHandler = AddressOf TTMessageBox.Display
    End Sub

    Public Shared Function ShowFormWithSuppression(ByRef SupressState As Boolean, Prompt As String, Optional Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional Title As String = "", Optional ParentForm As Form = Nothing, Optional OKText As String = "OK") As DialogResult
        If String.IsNullOrEmpty(Title) Then Title = My.Application.Info.ProductName

        Dim msgBoxDetails As New Turning.Repository.TTMessageBoxDetails(Buttons, Prompt, Title)
        msgBoxDetails.SetButtonText(MsgBoxResult.Ok, OKText)
        msgBoxDetails.SuppressMessage = Global.CYVIRO.My.Resources.Localization.TTMsgBox_ShowAgain
        Turning.Repository.TTMessageBox.Display(msgBoxDetails, ParentForm)
        ' The suppression choice is copied out through the ByRef argument after Display returns.
        SupressState = msgBoxDetails.SuppressState
        Return CType(msgBoxDetails.Result, DialogResult)
    End Function

    Public Shared Function ShowForm(Prompt As String, Optional Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional Title As String = "", Optional ParentForm As Form = Nothing, Optional OKText As String = "OK") As DialogResult
        If String.IsNullOrEmpty(Title) Then Title = My.Application.Info.ProductName

        If Prompt IsNot Nothing AndAlso Prompt <> String.Empty Then
            frmProgress.HideProgress()
            Dim msgBoxDetails As Turning.Repository.TTMessageBoxDetails
            ' RetryCancel is shown as OkCancel with relabelled buttons, so choosing Try Again
            ' returns OK rather than Retry, and the other button returns Cancel.
            If Buttons = MsgBoxStyle.RetryCancel Then
                msgBoxDetails = New Turning.Repository.TTMessageBoxDetails(MsgBoxStyle.OkCancel, Prompt, Title)
                msgBoxDetails.SetButtonText(MsgBoxResult.Ok, My.Resources.Localization.TryAgain)
                msgBoxDetails.SetButtonText(MsgBoxResult.Cancel, My.Resources.Localization.Ok)
            Else
                msgBoxDetails = New Turning.Repository.TTMessageBoxDetails(Buttons, Prompt, Title)
                msgBoxDetails.SetButtonText(MsgBoxResult.Ok, OKText)
            End If
            ' The active form is captured before the dialog opens, so focus can go back to it when
            ' no usable ParentForm was given.
            Dim activeForm As Form = Form.ActiveForm
            Turning.Repository.TTMessageBox.Display(msgBoxDetails, ParentForm)

            If ParentForm IsNot Nothing AndAlso Not ParentForm.IsDisposed Then
                ParentForm.Select()
            ElseIf activeForm IsNot Nothing AndAlso Not activeForm.IsDisposed Then
                activeForm.Select()
            End If
            frmProgress.RestoreProgress()
            Return CType(msgBoxDetails.Result, DialogResult)
        Else
            Return DialogResult.Cancel
        End If
    End Function

End Class
