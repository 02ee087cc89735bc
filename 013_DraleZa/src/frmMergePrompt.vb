' Asks where a merged session goes: into the course its sessions came from, or among the merged sessions.
Public Class frmMergePrompt
    Inherits TTChoiceForm

    Public Enum EMergePromptResult
        MERGED
        COURSE
    End Enum

    Public Shared Function ShowMergePrompt(ByVal sCourseName As String) As EMergePromptResult
        Using oForm As New frmMergePrompt
            oForm.lblMessage.Text = Common.DisplayString("Add the merged session to the course ""{1}""? Otherwise it is kept with the merged sessions.", sCourseName)
            oForm.AddChoice("Merged sessions", DialogResult.No)
            oForm.AcceptButton = oForm.AddChoice(sCourseName, DialogResult.Yes)
            Return If(oForm.ShowDialog() = DialogResult.Yes, EMergePromptResult.COURSE, EMergePromptResult.MERGED)
        End Using
    End Function
End Class
