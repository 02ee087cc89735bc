' Base of the small prompt dialogs written in code (a message and a row of answer buttons).
Public Class TTChoiceForm
    Inherits Form

    Protected ReadOnly lblMessage As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(10)}
    Protected ReadOnly pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .Padding = New Padding(6)}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(440, 160)
        Text = "DraleZa"
        Controls.Add(lblMessage)
        Controls.Add(pnlButtons)
    End Sub

    ''' <summary>Adds an answer button that closes the dialog with the given result (buttons are laid right to left).</summary>
    Protected Function AddChoice(ByVal sText As String, ByVal eResult As DialogResult) As Button
        Dim btn As New Button With {.Text = sText, .DialogResult = eResult, .AutoSize = True, .MinimumSize = New Size(80, 26)}
        pnlButtons.Controls.Add(btn)
        Return btn
    End Function
End Class
