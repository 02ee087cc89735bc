' Lets the user tick sessions from the repository's active courses, choose an output folder, and
' write each ticked session to a file in a subfolder named after its course. On load, the list
' view gets one group per course that has sessions, and each item carries its TTSessionInfo in
' Tag. The session in SelectedSession is pre-checked, so it must be set before the form loads.
' Export checks the folder and the selection, then calls SaveSessionFile for each checked session,
' repeating while it returns Retry and abandoning the rest on Cancel. DialogResult is set to OK
' when the loop ends, even if some sessions were skipped.
Imports System
Imports System.Collections.Generic
Imports Turning.Repository
Imports System.IO

Public Class frmExportSession

#Region " Properties "

    'Properties
    Private _SelectedSession As TTSessionInfo
    ''' <summary>
    ''' Appended to the cleaned session name to form each exported file name.
    ''' </summary>
    Const SESSION_FILE_EXTENSION As String = ".tpzx"

    ''' <summary>
    ''' InitializeListViewSessions compares this with Is, so only this exact object instance is
    ''' pre-checked, not another object with equal content.
    ''' </summary>
    Public Property SelectedSession() As TTSessionInfo
        Get
            Return _SelectedSession
        End Get
        Set(ByVal value As TTSessionInfo)
            _SelectedSession = value
        End Set
    End Property

#End Region

#Region " Loading and Closing Form "

    ' Prepare to select sessions to export.
    Private Sub frmExportSession_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeListViewSessions()
    End Sub

    ' Quit.
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region

#Region " Select Sessions "

    ' Fill the list view with the active sessions and their courses.
    Private Sub InitializeListViewSessions()
        Dim litem As ListViewItem
        Dim column As ColumnHeader
        Dim activeCourse As TTCourseInfo
        Dim activeSession As TTSessionInfo

        lvwSessions.Clear()
        lvwSessions.Groups.Clear()
        lvwSessions.Columns.Clear()
        lvwSessions.View = View.Details
        lvwSessions.HeaderStyle = ColumnHeaderStyle.None
        column = lvwSessions.Columns.Add(My.Resources.Localization.Sessions)
        column.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)

        ' Fill the listview with the active sessions and their courses.
        For Each activeCourse In Repository.ActiveCourses
            ' Courses without sessions get no group and contribute no items.
            If activeCourse.SessionCount > 0 Then

                ' Regular courses are keyed by CourseID and special courses by name, and the group
                ' lookup for items below must use the same key.
                If (Not (activeCourse.IsSpecialCourse)) Then
                    lvwSessions.Groups.Add(activeCourse.CourseID.ToString(), activeCourse.Name)
                Else
                    lvwSessions.Groups.Add(activeCourse.Name, activeCourse.Name)
                End If

                For Each activeSession In activeCourse.ActiveSessions

                    ' Sessions of undefined type are never listed, so they cannot be exported.
                    If activeSession.SessionType <> DocumentType.Undefined Then
                        litem = New ListViewItem(activeSession.Name)
                        ' The session object stored here is read back by btnExport_Click to build
                        ' the export list.
                        litem.Tag = activeSession

                        If Not (activeCourse.IsSpecialCourse) Then
                            litem.Group = lvwSessions.Groups(activeCourse.CourseID.ToString())
                        Else
                            litem.Group = lvwSessions.Groups(activeCourse.Name)
                        End If
                        lvwSessions.Items.Add(litem)

                        ' Pre-select the item in SelectedSession.
                        If activeSession Is _SelectedSession Then
                            litem.Checked = True
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ' Select all items in the list view.
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim lvItem As ListViewItem
        For Each lvItem In lvwSessions.Items
            lvItem.Checked = True
        Next
    End Sub

#End Region

#Region " Export "

    ' Browse for directory
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim FolderBrowser As New FolderBrowserDialog
        If FolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtOutputDirectory.Text = FolderBrowser.SelectedPath
        End If
    End Sub

    ' Verify fields and begin exporting.
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim outputDirectory As String = Trim(txtOutputDirectory.Text)

        ' Whitespace-only input counts as empty because of the Trim above, and the form stays
        ' open.
        If outputDirectory = "" Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ChooseExportDirectory, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")

            Return
        End If

        Dim lvItem As ListViewItem
        Dim dlgResult As DialogResult

        ' Turn selected sessions into a list.
        Dim lstSessions As New List(Of TTSessionInfo)
        For Each lvItem In lvwSessions.Items
            If lvItem.Checked = True Then
                lstSessions.Add(CType(lvItem.Tag, TTSessionInfo))
            End If
        Next
        ' Selection is checked before the directory, so with neither set only the select-one
        ' message appears.
        If lstSessions.Count = 0 Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Sesions_SelectOne, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return
        ElseIf System.IO.Directory.Exists(outputDirectory) = False Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.OutputDirectoryDNE, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return
        End If

        dlgResult = DialogResult.None
        ' Try to export all sessions.
        For Each sessInfo As TTSessionInfo In lstSessions
            ' The same session is attempted again for as long as the user picks Retry in the
            ' failure dialog.
            Do
                dlgResult = SaveSessionFile(sessInfo)
            Loop While dlgResult = DialogResult.Retry
            ' Cancel drops every remaining session, while Ignore or OK moves on to the next one.
            If dlgResult = Windows.Forms.DialogResult.Cancel Then
                Exit For
            Else
                dlgResult = DialogResult.None
            End If
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    ' Try exporting a session file to the specified directory.
    ' If the session file already exists, then ask if it should be overwritten.
    ' If the directory isn't accessible, then return to ask the user if they want to try again.
    Private Function SaveSessionFile(ByVal sessionInfo As TTSessionInfo) As DialogResult
        ' A missing Session object is reported through the retry dialog, and its result goes back
        ' to the caller's loop.
        If IsNothing(sessionInfo.Session) = True Then
            Dim dlg As New frmRetryDialog
            Dim msg As String
            dlg.Text = My.Resources.Localization.FileNotFound
            msg = Common.DisplayString(My.Resources.Localization.Session_DeletedOrMoved, sessionInfo.Name)
            Return dlg.ShowDialog(msg)
        End If
        Dim sessionName As String = sessionInfo.Name
        ' Each pass replaces every copy of the first invalid character with an underscore, so
        ' "A/B:C" becomes "A_B:C" and then "A_B_C".
        Do While sessionName.IndexOfAny(Path.GetInvalidFileNameChars) <> -1
            sessionName = sessionName.Replace(sessionName.Substring(sessionName.IndexOfAny(Path.GetInvalidFileNameChars), 1), "_")
        Loop
        Dim courseName As String = sessionInfo.Course.Name
        Do While courseName.IndexOfAny(Path.GetInvalidFileNameChars) <> -1
            courseName = courseName.Replace(courseName.Substring(courseName.IndexOfAny(Path.GetInvalidFileNameChars), 1), "_")
        Loop
        ' The text box is read again here rather than reusing the value checked in
        ' btnExport_Click.
        Dim outputDirectory As String = Trim(txtOutputDirectory.Text)
        Dim courseFolderPath As String = Path.Combine(outputDirectory, courseName)
        ' For example, folder C:\Out, course Bio and session Quiz 1 give C:\Out\Bio\Quiz 1.tpzx.
        Dim sessionFilePath As String = Path.Combine(courseFolderPath, sessionName) & SESSION_FILE_EXTENSION
        ' AndAlso means the overwrite prompt appears only when the file exists, and any answer
        ' other than Yes skips this session without retrying.
        If File.Exists(sessionFilePath) AndAlso CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.FileXExists_Overwrite, Path.GetFileName(sessionFilePath)), MsgBoxStyle.YesNo, My.Resources.Localization.FileAlreadyExists, Me, "OK") <> Windows.Forms.DialogResult.Yes Then
            Return Windows.Forms.DialogResult.Ignore
        ElseIf Directory.Exists(outputDirectory) = False OrElse Repository.SaveSessionFile(sessionInfo.Session, sessionInfo.Session.MetaData, sessionFilePath, False) = False Then
            Dim dlg As New frmRetryDialog
            Dim msg As String
            dlg.Text = My.Resources.Localization.UnableToSave
            msg = Common.DisplayString(My.Resources.Localization.FailedExport_CheckPermissions, sessionInfo.Name)
            Return dlg.ShowDialog(msg)
        End If
        ' OK tells the caller the file was written.
        Return System.Windows.Forms.DialogResult.OK
    End Function

#End Region

End Class
