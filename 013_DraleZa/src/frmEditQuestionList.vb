' Edits a question list's name and description; a new name renames its file too.
Imports System.IO
Imports Lorvonia.TTSessionLibrary

Public Class frmEditQuestionList
    Inherits TTChoiceForm

    Private ReadOnly _questionList As TTSession
    Private ReadOnly txtName As New TextBox With {.Width = 260}, txtDescription As New TextBox With {.Width = 260, .Multiline = True, .Height = 60}

    Public Sub New(ByVal questionList As TTSession)
        _questionList = questionList
        Text = My.Resources.Localization.EditQuestionList
        ClientSize = New Size(400, 200)
        lblMessage.Dock = DockStyle.None
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        grid.Controls.Add(New Label With {.Text = "Name", .AutoSize = True})
        grid.Controls.Add(txtName)
        grid.Controls.Add(New Label With {.Text = "Description", .AutoSize = True})
        grid.Controls.Add(txtDescription)
        Controls.Add(grid)
        grid.BringToFront()
        txtName.Text = questionList.Name
        txtDescription.Text = questionList.Description
        ' A read-only list shows its name and description in boxes that cannot be edited.
        txtName.ReadOnly = questionList.IsReadOnly
        txtDescription.ReadOnly = questionList.IsReadOnly
        CancelButton = AddChoice(My.Resources.Localization.Cancel, DialogResult.Cancel)
        ' OK carries DialogResult.None so that btnOK_Click can refuse bad input and keep the form
        ' open.
        Dim btnOK As Button = AddChoice(My.Resources.Localization.OK, DialogResult.None)
        AcceptButton = btnOK
        AddHandler btnOK.Click, AddressOf btnOK_Click
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim sName As String = txtName.Text.Trim()
        ' The name becomes the file name, so it must be non-blank and free of characters that are
        ' invalid in file names.
        If sName = "" OrElse Common.FilenameHasInvalidChars(sName) Then
            CYVIRO.TTMsgBox.ShowForm("Enter a name that can be a file name.", MsgBoxStyle.OkOnly, "DraleZa", Me, "OK")
            Return
        End If
        Dim sOldFile As String = _questionList.FileName
        ' The new path is built by plain concatenation of Path, name and Extension, so Path must
        ' already end with a separator. For example, a folder path ending in "\", "Week 2" and
        ' ".tpqx" give "...\Week 2.tpqx".
        Dim sNewFile As String = _questionList.Path & sName & _questionList.Extension
        ' The comparison ignores case, so a case-only rename such as "quiz" to "Quiz" counts as
        ' the same file and skips the existence check.
        If Not String.Equals(sOldFile, sNewFile, StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(sNewFile) Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.FileAlreadyExists, MsgBoxStyle.OkOnly, "DraleZa", Me, "OK")
            Return
        End If
        ' The new values are set before saving because SaveQuestionListFile writes the list
        ' object.
        _questionList.Name = sName
        _questionList.Description = txtDescription.Text
        _questionList.FileName = sNewFile
        If Turning.Repository.Repository.SaveQuestionListFile(_questionList, sNewFile) Then
            ' The old file is removed only after the new one is saved, and only when the paths
            ' really differ.
            If Not String.Equals(sOldFile, sNewFile, StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(sOldFile) Then File.Delete(sOldFile)
            DialogResult = DialogResult.OK
        Else
            ' If saving fails, only FileName is restored; Name and Description keep the new text.
            ' The form stays open because DialogResult is not set.
            _questionList.FileName = sOldFile
        End If
    End Sub
End Class
