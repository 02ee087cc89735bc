Imports System.IO
Imports Turning.Repository

Public Class frmExportQuestionList

#Region " Private Members "

#End Region

#Region " Public Methods "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

#End Region

#Region " Event Handlers "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnSelectAll_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectAll.Click
        For x As Integer = 0 To lvwQuestionLists.Items.Count - 1
            lvwQuestionLists.Items(x).Checked = True
        Next
    End Sub

    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Dim FolderDialog As New FolderBrowserDialog
        If FolderDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return

        txtOutputDirectory.Text = FolderDialog.SelectedPath
    End Sub

    Private Sub btnShare_Click(sender As System.Object, e As System.EventArgs) Handles btnExport.Click
        Dim LastResponse As DialogResult
        Dim numSelected As Integer = 0

        If Trim(txtOutputDirectory.Text) <> "" Then
            If IO.Directory.Exists(Trim(txtOutputDirectory.Text)) Then
                LastResponse = Windows.Forms.DialogResult.None
                For x As Integer = 0 To lvwQuestionLists.Items.Count - 1
                    If lvwQuestionLists.Items(x).Checked Then
                        numSelected += 1

                        ' This is set as soon as any item is checked, before its save runs, so the
                        ' dialog returns OK even when that save is skipped or fails.
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        'this will allow someone to retry after a failed export
                        'it will also allow them to skip remaining files and cancel the rest of the exports.
RetryExport:
                        LastResponse = SaveQListFile(CStr(lvwQuestionLists.Items(x).Tag))
                        ' A Retry answer from the retry dialog runs the same item again, and this
                        ' repeats until some other answer comes back.
                        If LastResponse = Windows.Forms.DialogResult.Retry Then GoTo RetryExport

                        ' Cancel stops the remaining items. Ignore (a skipped overwrite) and OK
                        ' move on to the next checked item.
                        If LastResponse = Windows.Forms.DialogResult.Cancel Then
                            'break out of the save loop if cancel was hit because
                            'user chooses to stop trying after skiping at least one file.
                            Exit For
                        End If
                        LastResponse = Windows.Forms.DialogResult.None
                    End If
                Next
            Else
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.OutputDirectoryDNE, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                Return
            End If
        Else
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ChooseExportDirectory, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return
        End If

        ' This counts checked items, not successful copies.
        If numSelected > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.QuestionList_NoItems, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End If
    End Sub

    Private Function SaveQListFile(fileName As String) As DialogResult
        Dim RelativeFolder As String
        Dim justFileNameOnly As String = Path.GetFileName(fileName)
        Dim DoSave As Boolean = False
        Dim folderToSaveTo As String
        Dim backupPath As String = Nothing

        'check if file exists
        If File.Exists(fileName) Then
            'copy it to the output directory maintaining folder structure
            RelativeFolder = Path.GetDirectoryName(fileName)
            ' The trailing separator lets Replace strip the repository root and leave a relative
            ' path that ends in "\". For example, if QuestionListDirectory is C:\Lists\, then
            ' C:\Lists\Math\a.tpzx gives Math\. Both are compared in the form GetDirectoryName gives
            ' (under Mono with "/" throughout).
            If Not RelativeFolder.EndsWith(Path.DirectorySeparatorChar) Then RelativeFolder = RelativeFolder & Path.DirectorySeparatorChar
            RelativeFolder = Replace(RelativeFolder, Path.GetFullPath(Repository.QuestionListDirectory), "")
            ' Avoids a doubled separator when the chosen folder already ends with "\".
            If txtOutputDirectory.Text.EndsWith("\") Then
                folderToSaveTo = txtOutputDirectory.Text & RelativeFolder
            Else
                folderToSaveTo = txtOutputDirectory.Text & "\" & RelativeFolder
            End If

            If Not IO.Directory.Exists(folderToSaveTo) Then
                'create missing folders
                IO.Directory.CreateDirectory(folderToSaveTo)
            End If

            ' File.Copy without overwrite throws when the target exists, so the old file is
            ' deleted only after the user agrees.
            If File.Exists(folderToSaveTo & "\" & justFileNameOnly) Then
                If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.FileExists_OverwritePrompt, folderToSaveTo & justFileNameOnly), MsgBoxStyle.YesNo, "DraleZa", Nothing, "OK") = DialogResult.Yes Then
                    DoSave = True
                    backupPath = Path.GetTempFileName()
                    File.Copy(folderToSaveTo & "\" & justFileNameOnly, backupPath, True)
                    File.Delete(folderToSaveTo & "\" & justFileNameOnly)
                Else
                    ' Ignore tells the caller to skip this file and continue with the rest.
                    Return DialogResult.Ignore
                End If
            Else
                'file does not exist
                DoSave = True
            End If

            If DoSave Then
                Try
                    If chkReadOnly.Checked Then
                        'mark it read only anytime it is exported
                        Dim sess As Lorvonia.TTSessionLibrary.TTSession = Repository.LoadQuestionListFile(fileName, Repository.WorkingQuestionListPath, True)
                        sess.IsReadOnly = True
                        Repository.SaveQuestionListFile(sess, folderToSaveTo & "\" & justFileNameOnly)
                    Else
                        File.Copy(fileName, folderToSaveTo & "\" & justFileNameOnly)
                    End If
                    If backupPath IsNot Nothing Then File.Delete(backupPath)
                Catch ex As Exception
                    If backupPath IsNot Nothing Then
                        Try
                            File.Copy(backupPath, folderToSaveTo & "\" & justFileNameOnly, True)
                            File.Delete(backupPath)
                        Catch
                        End Try
                    End If
                    Dim resp As New frmRetryDialog()
                    resp.Text = My.Resources.Localization.UnableToSave
                    Dim msg As String = Common.DisplayString(My.Resources.Localization.FailedExport_CheckPermissions, justFileNameOnly)

                    ' The retry dialog's answer goes straight back to the export loop, which acts
                    ' on Retry or Cancel.
                    Return resp.ShowDialog(msg)
                End Try
            End If
        Else
            'give them the option to retry (if they forgot to uncheck a list)
            Dim resp As New frmRetryDialog()
            resp.Text = My.Resources.Localization.FileNotFound

            Dim msg As String = Common.DisplayString(My.Resources.Localization.QuestionList_CannotFindFile, justFileNameOnly)

            Return resp.ShowDialog(msg)
        End If

        Return DialogResult.OK
    End Function

    Private Sub lvwQuestionLists_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwQuestionLists.ItemChecked
        Dim anyItemsToExportChecked As Boolean = False

        'check if there are any powerpoints checked for export and disable the read-only option if yes
        For Each item As ListViewItem In lvwQuestionLists.CheckedItems
            ' The read-only path reloads the file as a question list session. So the option is
            ' cleared and disabled while any .ppt or .pptx item is checked.
            If item.Text.EndsWith(".ppt", StringComparison.CurrentCultureIgnoreCase) OrElse item.Text.EndsWith(".pptx", StringComparison.CurrentCultureIgnoreCase) Then
                anyItemsToExportChecked = True
                Exit For
            End If
        Next

        If anyItemsToExportChecked Then
            chkReadOnly.Checked = False
            chkReadOnly.Enabled = False
        Else
            chkReadOnly.Enabled = True
        End If
    End Sub

#End Region

End Class
