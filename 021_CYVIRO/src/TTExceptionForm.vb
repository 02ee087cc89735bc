''' <summary>
''' Shows exception or error details in a modal dialog through shared entry points that each create
''' the single instance held in oForm, fill its message label and details box, show it, then dispose
''' it and clear the field. Details for an exception come from RecursiveExceptionText, which walks
''' the inner-exception chain. The Details button switches between a compact and an expanded height
''' scaled by the factor captured in ScaleControl. The Continue button returns Cancel and the Exit
''' button returns OK, which is what callers receive.
''' </summary>
Public Class TTExceptionForm
    Private Shared oForm As TTExceptionForm
    Private scaleFactor As SizeF = New SizeF(1.0F, 1.0F)

    Public Shared Function Display(ByVal oEx As Exception, Optional Message As String = Nothing) As DialogResult
        ' A live instance means a dialog is already showing, so a second call returns Cancel at
        ' once instead of opening another dialog.
        If oForm Is Nothing OrElse oForm.IsDisposed Then
            oForm = New TTExceptionForm()
        Else
            Return DialogResult.Cancel
        End If
        oForm.lblError.Text = Message
        oForm.txtDetails.Text = RecursiveExceptionText(oEx, 0)
        Dim result = oForm.ShowDialog()
        ' Disposing and clearing oForm after the modal dialog returns lets the next call build a
        ' fresh form.
        oForm.Dispose()
        oForm = Nothing
        Return result
    End Function

    Public Shared Function DisplayError(ByVal oEx As Exception, Optional Message As String = Nothing, Optional title As String = Nothing) As DialogResult
        If oForm Is Nothing OrElse oForm.IsDisposed Then
            oForm = New TTExceptionForm()
        Else
            Return DialogResult.Cancel
        End If
        oForm.lblError.Text = Message
        oForm.txtDetails.Text = RecursiveExceptionText(oEx, 0)
        If title IsNot Nothing Then
            oForm.Text = title
        End If
        ' With Continue hidden, the only remaining button is the one that returns OK.
        oForm.btnContinue.Visible = False
        oForm.btnExit.Text = My.Resources.Localization._Ok
        Dim result = oForm.ShowDialog()
        oForm.Dispose()
        oForm = Nothing
        Return result
    End Function

    ''' <summary>
    ''' Appends the message, HResult, Data entries and stack trace of ex, then recurses into its
    ''' inner exception; recursion stops at depth 5, so at most six exceptions are listed.
    ''' </summary>
    Public Shared Function RecursiveExceptionText(ByVal ex As Exception, ByVal depth As Integer) As String
        Dim msg As String = ex.Message & vbCrLf
        If ex.HResult <> 0 Then
            ' Hex prints a negative HResult as eight hex digits in two's complement.
            msg &= "HResult = " & Hex(ex.HResult) & vbCrLf
        End If
        If ex.Data IsNot Nothing AndAlso ex.Data.Count > 0 Then
            For Each kvp As DictionaryEntry In ex.Data
                msg &= kvp.Key & " = " & kvp.Value & vbCrLf
            Next
        End If
        msg &= My.Resources.Localization.TTExceptionForm_OccuredAt & vbCrLf & ex.StackTrace
        If ex.InnerException IsNot Nothing AndAlso depth < 5 Then
            msg &= vbCrLf & My.Resources.Localization.TTExceptionForm_CausedBy & vbCrLf & RecursiveExceptionText(ex.InnerException, depth + 1)
        End If
        Return msg
    End Function

    Public Shared Function DisplayExitError(ByVal message As String, ByVal details As String) As DialogResult
        If oForm Is Nothing OrElse oForm.IsDisposed Then
            oForm = New TTExceptionForm()
        Else
            Return DialogResult.Cancel
        End If
        oForm.lblError.Text = message
        oForm.txtDetails.Text = details
        oForm.btnContinue.Visible = False
        oForm.btnExit.Text = My.Resources.Localization._Exit
        Dim result = oForm.ShowDialog()
        oForm.Dispose()
        oForm = Nothing
        Return result
    End Function

    Private Sub btnDetails_Click(sender As Object, e As EventArgs) Handles btnDetails.Click
        If Not txtDetails.Visible Then
            txtDetails.Visible = True
            ' 376 and 147 are unscaled heights; multiplying them by the last factor from
            ' ScaleControl keeps the toggle consistent under DPI scaling.
            Me.Height = CInt(376 * scaleFactor.Height)
        Else
            txtDetails.Visible = False
            Me.Height = CInt(147 * scaleFactor.Height)
        End If
        Me.Refresh()
    End Sub

    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        ' Stored so that btnDetails_Click can scale its fixed heights.
        scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    Private Sub btnContinue_Click(sender As Object, e As EventArgs) Handles btnContinue.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Private, so the form is created only by the shared Display methods.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
    End Sub

    Private Sub lnkCopyDetails_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkCopyDetails.LinkClicked
        System.Windows.Forms.Clipboard.SetText(lblError.Text & vbCrLf & "==================================" & vbCrLf & txtDetails.Text)
    End Sub
End Class
