' Picks the questions to import from another question list (all checked at first), optionally into every version.
Public Class frmImportQuestionList
    Inherits TTChoiceForm

    Friend ReadOnly lbxQuestions As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .DisplayMember = "DisplayText"}
    Friend ReadOnly chkApplyAllVersions As New CheckBox With {.Text = "Add to all versions", .Dock = DockStyle.Bottom, .AutoSize = True}

    Public Sub New()
        Text = "Import questions"
        ClientSize = New Size(480, 360)
        Controls.Remove(lblMessage)
        Controls.Add(lbxQuestions)
        Controls.Add(chkApplyAllVersions)
        lbxQuestions.BringToFront()
        CancelButton = AddChoice(My.Resources.Localization.Cancel, DialogResult.Cancel)
        AcceptButton = AddChoice(My.Resources.Localization.OK, DialogResult.OK)
    End Sub
End Class
