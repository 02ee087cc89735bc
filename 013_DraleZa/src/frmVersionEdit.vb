Imports System.Collections.Generic
Imports CYVIRO

''' <summary>
''' Modal editor for one version's questions. The version list holds the questions in the version,
''' and the master list holds the session questions that are not in it. Both lists store each
''' question's Guid in the item Tag.
''' </summary>
Public Class frmVersionEdit

    Private _questionList As TTSessionLibrary.TTSession
    Private _imgAddRemove As System.Windows.Forms.ImageList = Nothing
    Private _imgUpDown As System.Windows.Forms.ImageList = Nothing
    Private _sourceListView As System.Windows.Forms.ListView = Nothing

    ''' <summary>
    ''' Main method to call and display what the user needs.
    ''' The version specified with versionId will be modified by the user and have the 
    ''' questions moved to the new (PSEUDO) ID '$$' + originalVersionID
    ''' Questions that do not appear in the version can be moved from the interface to the version
    ''' </summary>
    ''' <param name="questionList">TTSession that contains the questions.</param>
    ''' <param name="versionId">The id of the version.</param>
    ''' <returns>Dialog result</returns>
    ''' <remarks></remarks>
    Public Shared Function Display(ByVal questionList As TTSessionLibrary.TTSession, _
                                   ByVal versionId As String) As System.Windows.Forms.DialogResult

        Using dialog As New frmVersionEdit

            ' Store the question list
            dialog._questionList = questionList
            dialog.lblEditVersion.Text = Common.DisplayString(My.Resources.Localization.EditVersionX, versionId)

            ' Initialize to show a list of the questions for the version
            dialog.lstvVersionList.Items.Clear()
            dialog.lstvVersionList.Columns.Clear()
            dialog.lstvVersionList.Columns.Add(My.Resources.Localization.Text)

            ' Make the column take the whole client width of the listview
            With dialog.lstvVersionList.Columns(0)
                ' Set from the width at this moment; the single column has its header hidden.
                .Width = dialog.lstvVersionList.ClientSize.Width
            End With

            ' May be Nothing, in which case the version list starts empty and every session question
            ' appears in the master list.
            Dim version As TTSessionLibrary.TTVersion = questionList.Version(versionId)

            If version Is Nothing = False Then

                Dim i As Integer
                For i = 0 To version.QuestionCount - 1

                    Dim strText As String = Common.ReplaceSpecialChars(version.Questions(i).Text)

                    If strText = "" Then
                        strText = My.Resources.Localization.EnterQuestionText
                    End If

                    Dim lvi As System.Windows.Forms.ListViewItem = dialog.lstvVersionList.Items.Add(strText)

                    ' Items are identified only by this Guid, since the shown text may be the
                    ' placeholder or altered by ReplaceSpecialChars. A versioned question is matched
                    ' through its Base question's Guid, the same value the master list uses.
                    lvi.Tag = version.Questions(i).Base.GUID

                Next i

            End If

            '
            ' Populate a listview with the questions not included in the version
            '
            PopulateMasterList(dialog.lstvMasterList, dialog.lstvVersionList, dialog._questionList)

            ' Display the form to the user
            If dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Add/replace the version with the version containing all the questions desired

                Dim versionNew As TTSessionLibrary.TTVersion = questionList.AddVersion("$$" & versionId)

                ' The new version was built under "$$" & versionId while the old version is still read
                ' in the loop below. ReplaceVersion then puts it in place under versionId.
                Dim i As Integer
                For i = 0 To dialog.lstvVersionList.Items.Count - 1
                    ' Add the questions to the new version

                    Dim questionId As Guid = dialog.lstvVersionList.Items(i).Tag

                    ' The order of the version list becomes the order of the new version. A question
                    ' found in the old version is reused as that versioned question; otherwise the
                    ' master question is added. A Guid found in neither is skipped.
                    Dim questionFromVersion As TTSessionLibrary.TTVersionedQuestion = GetQuestionFromVersion(version, questionId)

                    If questionFromVersion Is Nothing = False Then
                        versionNew.AddQuestion(questionFromVersion)
                    Else
                        ' The question did not come from the version parameter
                        Dim questionFromMaster As TTSessionLibrary.TTQuestion = GetQuestionFromMasterList(questionList, questionId)
                        If questionFromMaster Is Nothing = False Then
                            versionNew.AddQuestion(questionFromMaster)
                        End If
                    End If

                Next

                ' Now replace the old with the new; with no old version the new one takes its code
                If version Is Nothing Then
                    questionList.RenameVersion(versionNew, versionId)
                Else
                    questionList.ReplaceVersion(version, versionNew, versionId)
                End If

                ' Make sure that the session gets saved
                questionList.MakeDirty()

                ' Return the fact that the user selected OK
                Return DialogResult.OK
            End If

            ' Return results cancel
            Return DialogResult.Cancel
        End Using
    End Function

    ' List contains questions from other versions too
    ' This list contains questions that do NOT exist in the current version
    Private Shared Sub PopulateMasterList(ByRef lstvMaster As System.Windows.Forms.ListView, ByRef lstvVersion As System.Windows.Forms.ListView, ByRef questionList As TTSessionLibrary.TTSession)
        ' Must run after the version list is filled, since it leaves out every question whose Guid
        ' is already there. Each session question is checked against every version item, so the
        ' cost grows with the product of both counts.
        lstvMaster.Items.Clear()
        lstvMaster.Columns.Clear()
        lstvMaster.Columns.Add(My.Resources.Localization.Text)

        ' Make the column take the whole client width of the listview
        lstvMaster.Columns(0).Width = lstvMaster.ClientSize.Width

        Dim i As Integer
        For i = 0 To questionList.QuestionCount - 1

            ' Only add if not in visible version
            If QuestionExistsInList(lstvVersion, questionList.Question(i).GUID) = False Then

                Dim strText As String = Common.ReplaceSpecialChars(questionList.Question(i).Text)

                If strText = "" Then
                    strText = My.Resources.Localization.EnterQuestionText
                End If

                Dim lvi As System.Windows.Forms.ListViewItem = lstvMaster.Items.Add(strText)

                lvi.Tag = questionList.Question(i).GUID

            End If

        Next i

    End Sub

    ''' <summary>
    ''' Determines if a Guid of a question is in a listview
    ''' </summary>
    ''' <param name="lstvQuestionList">listbox</param>
    ''' <param name="id">Guid to find</param>
    ''' <returns>True if exists</returns>
    ''' <remarks></remarks>
    Private Shared Function QuestionExistsInList(ByRef lstvQuestionList As System.Windows.Forms.ListView, ByVal id As Guid) As Boolean
        Dim i As Integer
        For i = 0 To lstvQuestionList.Items.Count - 1
            ' Every item's Tag must hold a Guid; both lists set one whenever an item is created.
            Dim questionId As Guid = lstvQuestionList.Items(i).Tag
            If questionId = id Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Get a question with a given Guid id questions within a certain version
    ''' </summary>
    ''' <param name="version">Version of questions to search</param>
    ''' <param name="id">Guid Id to find</param>
    ''' <returns>Null if not id not found otherwise the question with that id</returns>
    ''' <remarks></remarks>
    Private Shared Function GetQuestionFromVersion(ByVal version As TTSessionLibrary.TTVersion, ByVal id As Guid) As TTSessionLibrary.TTVersionedQuestion

        If version Is Nothing Then
            Return Nothing
        End If

        Dim i As Integer
        For i = 0 To version.QuestionCount - 1
            If version.Questions(i).Base.GUID = id Then
                Return version.Questions(i)
            End If
        Next

        ' Didn't find the question, so return null
        Return Nothing
    End Function

    ''' <summary>
    ''' Get a question in Master list
    ''' </summary>
    ''' <param name="questionList">Master list</param>
    ''' <param name="id">Guid Id to find</param>
    ''' <returns>Null if id is not found otherwise the question with that id</returns>
    ''' <remarks></remarks>
    Private Shared Function GetQuestionFromMasterList(ByVal questionList As TTSessionLibrary.TTSession, ByVal id As Guid) As TTSessionLibrary.TTQuestion

        Dim i As Integer
        For i = 0 To questionList.QuestionCount - 1
            If questionList.Question(i).GUID = id Then
                Return questionList.Question(i)
            End If
        Next

        ' Didn't find the question, so return null
        Return Nothing
    End Function

    Private Sub frmVersionEdit_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If _imgAddRemove IsNot Nothing Then
            _imgAddRemove.Dispose()
            _imgAddRemove = Nothing
        End If
        If _imgUpDown IsNot Nothing Then
            _imgUpDown.Dispose()
            _imgUpDown = Nothing
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Exit the dialog with the parent form
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Display applies the edits only when ShowDialog returns OK. Closing the form any other way
    ''' leaves the session unchanged.
    ''' </summary>
    Private Sub btnSaveEdits_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveEdits.Click
        ' Exit the dialog with the parent form
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmVersionEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Initialize the images of the toolbars used to move questions
        ' between the version and the questions not in the version (Master List)
        If _imgAddRemove Is Nothing Then
            _imgAddRemove = New Windows.Forms.ImageList

            Dim img As Image = My.Resources.LeftArrow
            ' The order of these Add calls fixes each image's index in the list.
            _imgAddRemove.Images.Add(img)

            img = My.Resources.RightArrow
            _imgAddRemove.Images.Add(img)

            Me.tbrAddRemove.ImageList = _imgAddRemove

        End If

        If _imgUpDown Is Nothing Then
            _imgUpDown = New Windows.Forms.ImageList

            Dim img As Image = My.Resources.UpArrow
            _imgUpDown.Images.Add(img)

            img = My.Resources.DownArrow
            _imgUpDown.Images.Add(img)

            Me.tbrUpDown.ImageList = _imgUpDown

        End If
    End Sub

    Private Sub tbrAddRemove_ButtonClick(sender As Object, e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrAddRemove.ButtonClick
        ' Cases follow the order of the buttons in AddRange: Add, then Remove.
        Select Case tbrAddRemove.Buttons.IndexOf(e.Button)
            Case 0
                ' Add
                If Me.lstvMasterList.SelectedItems.Count = 1 Then
                    Me.AddQuestionToVersion(Me.lstvMasterList.SelectedItems(0))
                End If

            Case 1
                ' Remove
                If Me.lstvVersionList.SelectedItems.Count = 1 Then
                    Me.RemoveQuestionFromVersion(Me.lstvVersionList.SelectedItems(0))
                End If

        End Select
    End Sub

    Private Sub tbrUpDown_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrUpDown.ButtonClick
        Select Case tbrUpDown.Buttons.IndexOf(e.Button)

            Case 0
                ' Up
                MoveQuestionUp()

            Case 1
                ' Down
                MoveQuestionDown()

        End Select

    End Sub

    ''' <summary>
    ''' Move a question from the master list to the list of questions part of the version
    ''' </summary>
    ''' <param name="lvQuestion">Listview item</param>
    ''' <remarks></remarks>
    Private Sub AddQuestionToVersion(ByVal lvQuestion As System.Windows.Forms.ListViewItem, Optional ByVal index As Integer = -1)

        If lvQuestion Is Nothing = True Then
            Exit Sub
        End If

        ' Taken before the removal below, after which lvQuestion no longer has a position in the
        ' list. Selection then falls on the item that slid into that slot, or on the last one.
        ' Removing index 4 of 5 leaves 4 items, so index 3 is selected.
        Dim vIndex As Integer = lvQuestion.Index
        ' -1 is the toolbar path: insert just after the selected version item, or at the end if
        ' none is selected. Drag and drop passes the index of the item dropped on.
        If index = -1 Then
            index = lstvVersionList.Items.Count
            ' Add the question after the last one selected
            If Me.lstvVersionList.SelectedIndices.Count = 1 Then
                index = lstvVersionList.SelectedIndices(0) + 1
            End If
        End If

        ' Add the question
        Dim lvi As System.Windows.Forms.ListViewItem = Me.lstvVersionList.Items.Insert(index, lvQuestion.Text)

        ' Also need to set the metadata
        lvi.Tag = lvQuestion.Tag

        ' Now remove from the master list
        Me.lstvMasterList.Items.RemoveAt(lvQuestion.Index)

        ' Select next item (makes repetitive adding easier)
        If Me.lstvMasterList.Items.Count > 0 Then
            If vIndex >= Me.lstvMasterList.Items.Count Then
                vIndex = Me.lstvMasterList.Items.Count - 1
            End If
            Me.lstvMasterList.Items(vIndex).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Move item from version to list.
    ''' </summary>
    ''' <param name="lvQuestion">Listview item</param>
    ''' <remarks></remarks>
    Private Sub RemoveQuestionFromVersion(ByVal lvQuestion As System.Windows.Forms.ListViewItem)
        If lvQuestion Is Nothing = True Then
            Exit Sub
        End If

        Dim currIndex As Integer = lvQuestion.Index

        ' Remove the question from version
        Me.lstvVersionList.Items.RemoveAt(lvQuestion.Index)

        ' Update master list
        PopulateMasterList(Me.lstvMasterList, Me.lstvVersionList, Me._questionList)

        ' Select next item (makes repetitive removing easier)
        If Me.lstvVersionList.Items.Count > 0 Then
            ' Clamp to the new last index when the removed item was the last one.
            If currIndex >= Me.lstvVersionList.Items.Count Then
                currIndex = Me.lstvVersionList.Items.Count - 1
            End If

            Me.lstvVersionList.Items(currIndex).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Move an item up inside the listview control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MoveQuestionUp()

        If Me.lstvVersionList.SelectedItems.Count = 1 Then
            Dim lvSelected As System.Windows.Forms.ListViewItem = Me.lstvVersionList.SelectedItems(0)
            Dim index As Integer = lvSelected.Index

            ' The first item cannot move up.
            If index > 0 Then
                Me.lstvVersionList.Items.RemoveAt(index)
                Me.lstvVersionList.Items.Insert(index - 1, lvSelected)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Move an item down inside the listview control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MoveQuestionDown()

        If Me.lstvVersionList.SelectedItems.Count = 1 Then
            Dim lvSelected As System.Windows.Forms.ListViewItem = Me.lstvVersionList.SelectedItems(0)
            Dim index As Integer = lvSelected.Index

            ' The last item cannot move down.
            If Me.lstvVersionList.Items.Count <> index + 1 Then
                Me.lstvVersionList.Items.RemoveAt(index)
                Me.lstvVersionList.Items.Insert(index + 1, lvSelected)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Move item to a certain index
    ''' Drag drop uses this
    ''' </summary>
    ''' <param name="lvQuestion">Listview item</param>
    ''' <param name="index">Index within listview to move to</param>
    ''' <remarks></remarks>
    Private Sub MoveQuestionToIndex(ByVal lvQuestion As System.Windows.Forms.ListViewItem, ByVal index As Integer)

        If lvQuestion Is Nothing = False And index >= 0 And index <= Me.lstvVersionList.Items.Count Then

            ' Removal must come before Insert, since a ListViewItem still in a ListView cannot be
            ' inserted again. The target index then applies to the shortened list, so an item
            ' dragged downward lands after the drop target. With A B C D, dropping A on C (index
            ' 2) gives B C A D, while dropping D on B gives A D B C.
            Me.lstvVersionList.Items.RemoveAt(lvQuestion.Index)
            Me.lstvVersionList.Items.Insert(index, lvQuestion)

        End If

    End Sub

    ''' <summary>
    ''' DoDragDrop returns only when the drag ends, so the drop handlers see the source set here.
    ''' </summary>
    Private Sub lstvVersionList_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles lstvVersionList.ItemDrag

        ' Save the source ListView for later (if moving item inside same list view)
        _sourceListView = sender

        ' Can only drag items
        Me.lstvVersionList.DoDragDrop(e.Item, DragDropEffects.Move)

    End Sub

    ''' <summary>
    ''' Any ListViewItem is accepted; the drop handler decides by source list what to do.
    ''' </summary>
    Private Sub lstvVersionList_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles lstvVersionList.DragEnter
        ' Can only drop ListViewItems
        If e.Data.GetDataPresent(GetType(System.Windows.Forms.ListViewItem)) Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Reordering and adding both end here. They are told apart by _sourceListView, because the
    ''' drag data carries only the ListViewItem and not the list it came from.
    ''' </summary>
    Private Sub lstvVersionList_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles lstvVersionList.DragDrop

        ' Can only drop ListViewItems
        If e.Data.GetDataPresent(GetType(System.Windows.Forms.ListViewItem)) Then

            ' Get the drop point for the drop
            Dim pntDrop As Point = Me.lstvVersionList.PointToClient(Control.MousePosition)

            If _sourceListView IsNot Nothing AndAlso _sourceListView Is Me.lstvVersionList Then
                ' Get the Version ListViewItem selected
                Dim item As System.Windows.Forms.ListViewItem = CType(e.Data.GetData(GetType(System.Windows.Forms.ListViewItem)), System.Windows.Forms.ListViewItem)

                ' Identify the drop on stop for the drop
                Dim itemDropOn As System.Windows.Forms.ListViewItem = Me.lstvVersionList.GetItemAt(pntDrop.X, pntDrop.Y)

                ' A drop within the version list on empty space leaves the order unchanged.
                If itemDropOn Is Nothing = False Then

                    ' Get the target index
                    Dim index As Integer = itemDropOn.Index

                    ' Move the item to the appropriate location
                    MoveQuestionToIndex(item, index)

                End If
            ElseIf _sourceListView IsNot Nothing AndAlso _sourceListView Is Me.lstvMasterList Then

                ' Get the Master ListViewItem selected
                Dim itemNew As System.Windows.Forms.ListViewItem = CType(e.Data.GetData(GetType(System.Windows.Forms.ListViewItem)), System.Windows.Forms.ListViewItem)

                ' Identify the drop on stop for the drop
                Dim index As Integer = Me.lstvVersionList.Items.Count
                Dim itemDropOn As System.Windows.Forms.ListViewItem = Me.lstvVersionList.GetItemAt(pntDrop.X, pntDrop.Y)

                ' A master item dropped on empty space is appended. Dropped on an item, it takes
                ' that item's position and pushes it down.
                If itemDropOn Is Nothing = False Then
                    index = itemDropOn.Index
                End If

                ' Move the item to the appropriate location
                Me.AddQuestionToVersion(itemNew, index)
            End If
        End If

    End Sub

    Private Sub lstvMasterList_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles lstvMasterList.ItemDrag

        ' Save the source ListView for later (if moving item inside same list view)
        _sourceListView = sender

        ' Can only drag items
        Me.lstvMasterList.DoDragDrop(e.Item, DragDropEffects.Move)

    End Sub

    ''' <summary>
    ''' Only drags started in the version list are accepted here, so the master list cannot be
    ''' reordered and master items dropped on it do nothing.
    ''' </summary>
    Private Sub lstvMasterList_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles lstvMasterList.DragEnter
        ' Can only drop ListViewItems
        If e.Data.GetDataPresent(GetType(System.Windows.Forms.ListViewItem)) AndAlso _sourceListView IsNot Nothing AndAlso _sourceListView Is Me.lstvVersionList Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub lstvMasterList_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles lstvMasterList.DragDrop
        ' Can only drop ListViewItems
        If e.Data.GetDataPresent(GetType(System.Windows.Forms.ListViewItem)) AndAlso _sourceListView IsNot Nothing AndAlso _sourceListView Is Me.lstvVersionList Then
            ' The drop position is ignored, since the master list is rebuilt in session order.
            Dim item As System.Windows.Forms.ListViewItem = CType(e.Data.GetData(GetType(System.Windows.Forms.ListViewItem)), System.Windows.Forms.ListViewItem)

            Me.RemoveQuestionFromVersion(item)
        End If
    End Sub

End Class
