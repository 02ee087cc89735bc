' The content tree (WPF): folders, question lists (.tpqx) and presentations under the question-list folder.
Imports System.IO
Imports System.Windows

Partial Public Class TTDirectoryListing
    ''' <summary>
    ''' These events only report paths or selections. The handlers in this class change no files;
    ''' creating, deleting, editing and sharing are left to whoever listens.
    ''' </summary>
    Public Event QuestionListSelected(ByVal filename As String)
    Public Event DirectorySelected(ByVal folderPath As String)
    Public Event PPTFileSelected(ByVal filename As String)
    Public Event ShareClicked(ByVal selectionList As MySelectionList, ByVal selectedItem As SelectionInfo)
    Public Event NewFolderClicked(ByVal selection As SelectionInfo)
    Public Event NewQuestionListClicked()
    Public Event NewPPTClicked()
    Public Event DeleteQuestionList(ByVal filename As String)
    Public Event DeleteDirectory(ByVal folderPath As String)
    Public Event DeletePPTFile(ByVal filename As String)
    Public Event Refresh()
    Public Event EditQListClicked(ByVal filePath As String)
    Public Event EditPPTClicked(ByVal filePath As String)

    ''' <summary>
    ''' DisplayPPTFiles and DisplayNone are read only inside Update, so changing them has no effect
    ''' until the next Update. AllowDeselect is read on each click, and DisplayControls and
    ''' CanModify are read each time the menu opens.
    ''' </summary>
    Public Property AllowDeselect As Boolean
    Public Property DisplayControls As Boolean = True
    Public Property DisplayPPTFiles As Boolean
    Public Property DisplayNone As Boolean
    Public Property CanModify As Boolean = True
    ''' <summary>The top level of the tree as last read by Update.</summary>
    Public ReadOnly Property RootOverview As New MySelectionList

    Public Sub New()
        InitializeComponent()
        ' NewValue is Nothing when the selection is cleared, so OnSelected then raises
        ' DirectorySelected with an empty path.
        AddHandler tvwDirectoryListing.SelectedItemChanged, Sub(s, e) OnSelected(TryCast(e.NewValue, SelectionInfo))
        AddHandler mnuNewQuestionList.Click, Sub(s, e) RaiseEvent NewQuestionListClicked()
        AddHandler mnuNewPPT.Click, Sub(s, e) RaiseEvent NewPPTClicked()
        ' SelectedItem can be Nothing here, because the New Folder entry does not require a
        ' selection.
        AddHandler mnuNewFolder.Click, Sub(s, e) RaiseEvent NewFolderClicked(SelectedItem)
        ' ShareClicked gets the whole top-level list as well as the current selection, which may
        ' be Nothing.
        AddHandler mnuShare.Click, Sub(s, e) RaiseEvent ShareClicked(RootOverview, SelectedItem)
        AddHandler mnuRefresh.Click, Sub(s, e) RaiseEvent Refresh()
        AddHandler mnuEdit.Click, AddressOf mnuEdit_Click
        AddHandler mnuDelete.Click, AddressOf mnuDelete_Click
        AddHandler mnuTree.Opened, Sub(s, e)
                                       ' The menu is checked again every time it opens. With
                                       ' DisplayControls False it closes at once. Edit stays
                                       ' disabled for folders, and that includes the bracketed
                                       ' "none" entry, because it is marked as a directory.
                                       mnuTree.IsOpen = mnuTree.IsOpen AndAlso DisplayControls
                                       mnuNewFolder.IsEnabled = CanModify
                                       mnuDelete.IsEnabled = CanModify AndAlso SelectedItem IsNot Nothing
                                       mnuEdit.IsEnabled = SelectedItem IsNot Nothing AndAlso Not SelectedItem.IsDirectory
                                   End Sub
        AddHandler tvwDirectoryListing.PreviewMouseLeftButtonDown, AddressOf tvw_PreviewMouseLeftButtonDown
    End Sub

    Public ReadOnly Property SelectedItem As SelectionInfo
        Get
            ' This is Nothing when no entry is selected or the selected item is not a
            ' SelectionInfo.
            Return TryCast(tvwDirectoryListing.SelectedItem, SelectionInfo)
        End Get
    End Property

    ''' <summary>Reads the question-list folder again and rebuilds the tree.</summary>
    Public Overloads Sub Update()
        ' The same list object is cleared and refilled, so RootOverview keeps the identity it has
        ' when handed out through ShareClicked.
        RootOverview.Clear()
        ' The "none" entry has an empty Path, so selecting it raises DirectorySelected(""), the
        ' same as clearing the selection.
        If DisplayNone Then RootOverview.Add(New SelectionInfo With {.Name = My.Resources.Localization.BracketedNone, .IsDirectory = True, .Path = ""})
        RootOverview.AddRange(ReadFolder(Turning.Repository.Repository.QuestionListDirectory))
        ' The source is set to Nothing and then back to the same list, so the tree builds its
        ' items again from the refilled list.
        tvwDirectoryListing.ItemsSource = Nothing
        tvwDirectoryListing.ItemsSource = RootOverview
    End Sub

    ''' <summary>
    ''' This works recursively. For each folder, its subfolders come first, sorted by full path, and
    ''' each carries its own subtree as Children. Matching files follow, also sorted. A folder that
    ''' does not exist gives an empty list instead of an error.
    ''' </summary>
    Private Function ReadFolder(ByVal sFolder As String) As MySelectionList
        Dim oList As New MySelectionList
        If Not Directory.Exists(sFolder) Then Return oList
        For Each sDir As String In Directory.GetDirectories(sFolder).OrderBy(Function(d) d)
            Dim oDir As New SelectionInfo With {.Name = Path.GetFileName(sDir), .ParentDirectory = sFolder, .IsDirectory = True, .Path = sDir}
            oDir.Children = ReadFolder(sDir)
            oList.Add(oDir)
        Next
        For Each sFile As String In Directory.GetFiles(sFolder).OrderBy(Function(f) f)
            ' The extension is lower-cased, so "Quiz.TPQX" is listed. Example: with
            ' DisplayPPTFiles False, a folder holding a.tpqx, b.pptx and c.txt yields one entry,
            ' "a", and the other two are skipped.
            Dim sExt As String = Path.GetExtension(sFile).ToLowerInvariant()
            Dim bPPT As Boolean = sExt = ".ppt" OrElse sExt = ".pptx"
            If sExt = ".tpqx" OrElse (bPPT AndAlso DisplayPPTFiles) Then
                oList.Add(New SelectionInfo With {.Name = Path.GetFileNameWithoutExtension(sFile), .ParentDirectory = sFolder, .IsPPTFile = bPPT, .Path = sFile})
            End If
        Next
        Return oList
    End Function

    ''' <summary>Selects the entry that is the same as oSelection (after Update the entries are new objects).</summary>
    Public Sub SetSelectedItem(ByVal oSelection As SelectionInfo)
        If oSelection Is Nothing Then Return
        SelectIn(tvwDirectoryListing, oSelection)
    End Sub

    ''' <summary>
    ''' This does a depth-first search over the generated tree containers and stops at the first
    ''' entry that SameAs reports as equal. It enters only folders whose path is a case-insensitive
    ''' text prefix of the target's path. Each such folder is expanded and laid out first, so its
    ''' child containers exist before ContainerFromItem asks for them.
    ''' </summary>
    Private Function SelectIn(ByVal oParent As Controls.ItemsControl, ByVal oSelection As SelectionInfo) As Boolean
        For Each oEntry As SelectionInfo In oParent.Items
            Dim oItem = TryCast(oParent.ItemContainerGenerator.ContainerFromItem(oEntry), Controls.TreeViewItem)
            If oEntry.SameAs(oSelection) Then
                ' If the match has no container yet, nothing is visibly selected, but listeners
                ' still receive the selection event.
                If oItem IsNot Nothing Then oItem.IsSelected = True Else OnSelected(oEntry)
                Return True
            End If
            If oEntry.IsDirectory AndAlso oItem IsNot Nothing AndAlso oSelection.Path.StartsWith(oEntry.Path, StringComparison.OrdinalIgnoreCase) Then
                oItem.IsExpanded = True
                oItem.UpdateLayout()
                If SelectIn(oItem, oSelection) Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Directory is tested before IsPPTFile, so an entry flagged as both is reported as a folder.
    ''' </summary>
    Private Sub OnSelected(ByVal oEntry As SelectionInfo)
        If oEntry Is Nothing Then
            RaiseEvent DirectorySelected("")
        ElseIf oEntry.IsDirectory Then
            RaiseEvent DirectorySelected(oEntry.Path)
        ElseIf oEntry.IsPPTFile Then
            RaiseEvent PPTFileSelected(oEntry.Path)
        Else
            RaiseEvent QuestionListSelected(oEntry.Path)
        End If
    End Sub

    ''' <summary>With AllowDeselect a click on the selected entry clears the selection.</summary>
    Private Sub tvw_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs)
        ' This handles the Preview event, so it runs before the tree acts on the click. Setting
        ' Handled stops the tree from selecting the item again. Clearing IsSelected raises
        ' SelectedItemChanged with Nothing, which leads to DirectorySelected("").
        If Not AllowDeselect Then Return
        Dim oItem = TryCast(tvwDirectoryListing.ItemContainerGenerator.ContainerFromItem(tvwDirectoryListing.SelectedItem), Controls.TreeViewItem)
        If oItem IsNot Nothing AndAlso oItem.IsMouseOver Then
            oItem.IsSelected = False
            e.Handled = True
        End If
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim oSel = SelectedItem
        ' Folders are rejected here as well as being disabled in the menu.
        If oSel Is Nothing OrElse oSel.IsDirectory Then Return
        If oSel.IsPPTFile Then RaiseEvent EditPPTClicked(oSel.Path) Else RaiseEvent EditQListClicked(oSel.Path)
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim oSel = SelectedItem
        If oSel Is Nothing Then Return
        ' Folders are checked first. A file is then sent to the PPT or question-list event by its
        ' IsPPTFile flag.
        If oSel.IsDirectory Then
            RaiseEvent DeleteDirectory(oSel.Path)
        ElseIf oSel.IsPPTFile Then
            RaiseEvent DeletePPTFile(oSel.Path)
        Else
            RaiseEvent DeleteQuestionList(oSel.Path)
        End If
    End Sub
End Class
