Imports System.IO
Imports System.Threading
Imports TTReports

''' <summary>
''' Library screen shown as an iTTPhoenixChild. The WPF directory listing on the left decides which
''' right-hand panel shows: tips, a question list or presentation overview, or the file-not-found
''' panel.
''' </summary>
Public Class frmQuestionListView
    Implements CYVIRO.iTTPhoenixChild

#Region "Variables"
    ''' <summary>
    ''' Picks what ShowOverview displays; DIRECTORY_OVERVIEW shows the tips.
    ''' </summary>
    Private Enum QuestionView
        QUESTION_LIST_OVERVIEW
        DIRECTORY_OVERVIEW
        PPT_FILE_OVERVIEW
    End Enum
    Private _questionList As Lorvonia.TTSessionLibrary.TTSession ' The currently selected Question List
    Private _questionPreviewIndex As Integer = 0 ' The index of the current question to preview
    Private _currentOverview As QuestionView = QuestionView.DIRECTORY_OVERVIEW
    ''' <summary>
    ''' Folder path as selected, or the file's folder with a trailing backslash, or Nothing after a
    ''' deselect.
    ''' </summary>
    Private _currentDirectory As String = ""
    Private _currentSelected As SelectionInfo = Nothing
    Private _currentQuestionTipNumber As Integer = 0

    ''' <summary>
    ''' Zoom passes this command to ExecWB.
    ''' </summary>
    Private Const OLECMDID_OPTICAL_ZOOM As Integer = 63 ' zoom value
    ''' <summary>
    ''' Passed to ExecWB so the zoom runs without prompting the user.
    ''' </summary>
    Private Const OLECMDEXECOPT_DONTPROMPTUSER As Integer = 2 ' prevents an alert box...?

#End Region

    Public Event CloseMe() Implements CYVIRO.iTTPhoenixChild.CloseMe 'Tells the main MDI form to close this child (and ask if you want to continue)
    Public ReadOnly Property HasHelpLink As Boolean Implements CYVIRO.iTTPhoenixChild.HasHelpLink
    Public ReadOnly Property HelpLink As String Implements CYVIRO.iTTPhoenixChild.HelpLink
    Public ReadOnly Property HelpLinkText As String Implements CYVIRO.iTTPhoenixChild.HelpLinkText
    Public Event ShowAltForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements CYVIRO.iTTPhoenixChild.ShowAltForm 'Shows a form on top of this form (can't be closed until the other form is closed)
    Public Event ShowSubForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements CYVIRO.iTTPhoenixChild.ShowSubForm 'Shows as form that is linked to this form.  When this form is selected/moved the sub form is too.
    Private Const SHARE_TIP_URL As String = "http://community.example/home/question_tips.cfm"
    Public Sub New()
        InitializeComponent()
        AddHandler Me.oTTDirectoryListing.QuestionListSelected, AddressOf oTTDirectoryListing_QuestionListSelected
        AddHandler Me.oTTDirectoryListing.DirectorySelected, AddressOf oTTDirectoryListing_DirectorySelected
        AddHandler Me.oTTDirectoryListing.PPTFileSelected, AddressOf oTTDirectoryListing_PPTFileSelected
        AddHandler Me.oTTDirectoryListing.ShareClicked, AddressOf oTTDirectoryListing_ShareClicked
        AddHandler Me.oTTDirectoryListing.NewFolderClicked, AddressOf oTTDirectoryList_NewFolderClicked
        AddHandler Me.oTTDirectoryListing.NewQuestionListClicked, AddressOf oTTDirectoryList_NewQuestionListClicked
        AddHandler Me.oTTDirectoryListing.NewPPTClicked, AddressOf oTTDirectoryList_NewPPTClicked
        AddHandler Me.oTTDirectoryListing.DeleteQuestionList, AddressOf oTTDirectoryList_DeleteQuestionList
        AddHandler Me.oTTDirectoryListing.DeleteDirectory, AddressOf oTTDirectoryList_DeleteDirectory
        AddHandler Me.oTTDirectoryListing.DeletePPTFile, AddressOf oTTDirectoryList_DeletePPTFile
        AddHandler Me.oTTDirectoryListing.Refresh, AddressOf oTTDirectoryListing_Refresh
        AddHandler Me.oTTDirectoryListing.EditQListClicked, AddressOf oTTDirectoryListing_EditQListClicked
        AddHandler Me.oTTDirectoryListing.EditPPTClicked, AddressOf oTTDirectoryListing_EditPPTClicked
        ' The listing also reloads whenever the repository's default save location changes.
        AddHandler Turning.Repository.Repository.DefaultSaveLocationChanged, AddressOf oTTDirectoryListing_Refresh

        ' Gives browserTips a loaded blank document before any tip or DocumentText is set.
        browserTips.Navigate("about:blank")
        browserTips.Document.Write(String.Empty)
        ' Tips are shown only for an English UI culture. pnlTips_VisibleChanged applies the same
        ' test each time the panel is shown again.
        If Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "en" Then
            gbxTips.Visible = True
        Else
            gbxTips.Visible = False
        End If
    End Sub

    Private Sub frmQuestionListView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' frmQuestionListView_Resize nudges the splitter whenever Panel2 sits at exactly this
        ' width.
        SplitContainer1.Panel2MinSize = 600
        oTTDirectoryListing.DisplayControls = False
        oTTDirectoryListing.AllowDeselect = True
        oTTDirectoryListing.DisplayPPTFiles = True
        ' Starts at the saved tip number and writes back the wrapped value.
        LoadQuestionTip(Common.g_oSettings.QuestionTipNumber, True)

        ' A new presentation is offered only with IsPPTInstalled and an enabled pipe server.
        If VallaNor.RegisterAddIn.IsPPTInstalled("") = False OrElse Common.g_oPipeServer.IsDisabled Then
            mnuNewPPT.Visible = False
        Else
            mnuNewPPT.Visible = True
        End If
    End Sub

    Private Sub LoadQuestionTip(ByVal questionTipNumber As Integer, Optional ByVal updateSetting As Boolean = False)
        If Not Directory.Exists(Turning.Repository.Repository.QuestionTipsDirectory) Then
            DisplayQuestionTipsNotFound()
            Return
        End If

        ' If there aren't any files in there, show that no tips are available
        Dim num As Integer = 0
        num = Directory.GetFiles(Turning.Repository.Repository.QuestionTipsDirectory, "question*.html").Length
        If num = 0 Then
            DisplayQuestionTipsNotFound()
            Return
        End If

        ' Tip numbers are 1-based and wrap within the file count: with 5 files, 6 becomes 1 and 0
        ' becomes 5. The count covers only the question files, not other files in the folder.
        If questionTipNumber > num Then 'if we are on the last tip, start over at the first one
            questionTipNumber = 1
        ElseIf questionTipNumber < 1 Then 'if we are back to less than 1, go to the last one
            questionTipNumber = num
        End If

        ' Tip files are named question<number>.html, e.g. question3.html.
        Dim tipPath As String = Path.Combine(Turning.Repository.Repository.QuestionTipsDirectory, "question" & questionTipNumber & ".html")

        ' A missing tip file leaves both the displayed tip and _currentQuestionTipNumber
        ' unchanged.
        If Not File.Exists(tipPath) Then Return
        browserTips.Navigate(tipPath)
        _currentQuestionTipNumber = questionTipNumber
        ' Only the call from Load persists the number. The prev and next buttons pass no flag, so
        ' paging is not saved.
        If updateSetting Then Common.g_oSettings.QuestionTipNumber = questionTipNumber
    End Sub

    Private Sub DisplayQuestionTipsNotFound()
        browserTips.DocumentText = "<html><body style='background-color: rgb(228, 228, 228); font-family: Tahoma;'><div style='width: 100%; text-align: center; padding-top: 200px;'>No Question Tips Available</div></body></html>"
        btnViewPrevTip.Enabled = False
        btnViewNextTip.Enabled = False
    End Sub

    Public Sub oTTDirectoryListing_Refresh()
        oTTDirectoryListing.Update()
    End Sub

    Private Sub oTTDirectoryListing_QuestionListSelected(ByVal filename As String)
        ' Keeps the trailing backslash: C:\Lists\Quiz.tpqx gives C:\Lists\. A path with no
        ' backslash gives an empty string.
        _currentDirectory = filename.Substring(0, filename.LastIndexOf("\") + 1)
        _currentOverview = QuestionView.QUESTION_LIST_OVERVIEW
        ' GET SELECTED QUESTION LIST
        If File.Exists(filename) Then
            _questionList = Turning.Repository.Repository.LoadQuestionListFile(filename, Turning.Repository.Repository.WorkingQuestionListPath, True)
            If _questionList Is Nothing Then
                'I'm not sure what condition causes us to come in here. That function should throw an exception on a corrupt qlist
                Turning.Repository.Repository.DisplayCorruptedFileMessage(Nothing)
                ' A load that returns Nothing shows the file-not-found panel blank, without its
                ' label or refresh button.
                ShowFileNotFound(True)
            Else
                ShowOverview(filename)
            End If
        Else
            _questionList = Nothing
            ShowFileNotFound()
        End If
        _currentSelected = oTTDirectoryListing.SelectedItem
        If _questionList IsNot Nothing Then
            If _questionList.IsReadOnly Then
                ' The selection's read-only flag mirrors the list just loaded; the edit menu and
                ' button follow it.
                _currentSelected.IsReadOnly = True
            Else
                _currentSelected.IsReadOnly = False
            End If
        End If
    End Sub

    Private Sub oTTDirectoryListing_DirectorySelected(ByVal folderPath As String)
        ' An empty path means the tree was deselected (AllowDeselect is set in Load). The
        ' selection state is cleared and tips are shown.
        If folderPath <> "" Then
            ' SET CURRENT DIRECTORY
            _currentDirectory = folderPath
            ' SET DIRECTORY OVERVIEW
            _currentOverview = QuestionView.DIRECTORY_OVERVIEW
            ShowOverview(folderPath)
        Else
            ' NULLIFY ANY CURRENT QUESTION INFORMATION
            _currentDirectory = Nothing
            _currentOverview = QuestionView.QUESTION_LIST_OVERVIEW
            _questionList = Nothing
            DisplayTips()
        End If
    End Sub

    Private Sub oTTDirectoryListing_PPTFileSelected(ByVal filename As String)
        _currentDirectory = filename.Substring(0, filename.LastIndexOf("\") + 1)
        _currentOverview = QuestionView.PPT_FILE_OVERVIEW
        If File.Exists(filename) Then ShowOverview(filename) Else ShowFileNotFound()
        _currentSelected = oTTDirectoryListing.SelectedItem
    End Sub

    ''' <summary>
    ''' Deletes a question list file
    ''' </summary>
    ''' <param name="filename">The full path to the question list to delete</param>
    Private Sub oTTDirectoryList_DeleteQuestionList(ByVal filename As String)
        Try
            ' Errors from the prompt or the recycle are shown to the user, and the listing is
            ' refreshed whatever happened.
            If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.QuestionList_DeleteConfirm, MsgBoxStyle.OkCancel, My.Resources.Localization.DeleteQuestionList, Nothing, My.Resources.Localization._Delete) = System.Windows.Forms.DialogResult.OK Then
                Turning.Repository.Repository.RecycleFile(filename)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        oTTDirectoryListing.Update()
        ' An empty tree leaves nothing to overview, so the tips are shown.
        If oTTDirectoryListing.tvwDirectoryListing.Items.Count = 0 Then
            DisplayTips()
        End If
    End Sub

    ''' <summary>
    ''' Deletes a directory
    ''' </summary>
    ''' <param name="folderPath">The full path to the directory to delete</param>
    Private Sub oTTDirectoryList_DeleteDirectory(ByVal folderPath As String)
        Try
            ' Same confirm, recycle and refresh steps as for question lists.
            If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Folder_DeleteConfirm, MsgBoxStyle.OkCancel, My.Resources.Localization.DeleteFolder, Nothing, My.Resources.Localization._Delete) = System.Windows.Forms.DialogResult.OK Then
                Turning.Repository.Repository.RecycleDirectory(folderPath)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        oTTDirectoryListing.Update()
        If oTTDirectoryListing.tvwDirectoryListing.Items.Count = 0 Then
            DisplayTips()
        End If
    End Sub

    Private Sub oTTDirectoryList_DeletePPTFile(ByVal filename As String)
        Try
            If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Presentation_DeleteConfirm, MsgBoxStyle.OkCancel, My.Resources.Localization.DeletePresentation, Nothing, My.Resources.Localization._Delete) = System.Windows.Forms.DialogResult.OK Then
                Turning.Repository.Repository.RecycleFile(filename)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        oTTDirectoryListing.Update()
        If oTTDirectoryListing.tvwDirectoryListing.Items.Count = 0 Then
            DisplayTips()
        End If
    End Sub

    ''' <summary>
    ''' Handles the share button being clicked on a SelectionListView
    ''' </summary>
    ''' <param name="selectionList">The selection list that generated the event</param>
    ''' <param name="selectedItem">The currently selected item that generated the event</param>
    Private Sub oTTDirectoryListing_ShareClicked(ByVal selectionList As MySelectionList, ByVal selectedItem As SelectionInfo)
        Export(selectionList, selectedItem)
    End Sub

    Private Sub Export(ByVal selectionList As MySelectionList, ByVal selectedItem As SelectionInfo)
        ' CREATE NEW FORM
        Dim frmShare As New frmExportQuestionList
        ' ITERATE THROUGH THE SELECTIONLIST ADDING DIRECTORY NODES AS WE GO
        Dim key As String = ""
        Dim data As String = ""
        Dim group As ListViewGroup = Nothing
        Dim isSelectedItemChecked As Boolean = False
        Dim i As Integer

        ' Reset the listview
        frmShare.lvwQuestionLists.Clear()
        frmShare.lvwQuestionLists.Groups.Clear()
        frmShare.lvwQuestionLists.Columns.Clear()
        frmShare.lvwQuestionLists.View = View.Details
        frmShare.lvwQuestionLists.HeaderStyle = ColumnHeaderStyle.None
        Dim column As ColumnHeader = frmShare.lvwQuestionLists.Columns.Add(My.Resources.Localization.QuestionLists)
        column.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)

        ' RECURSE THROUGH THE ROOT NODES OF THE SELECTIONLIST
        For i = 0 To selectionList.Count - 1
            isSelectedItemChecked = False
            ' IF THE CURRENT SELECTIONINFO IN THE LIST IS A DIRECTORY
            If selectionList.Item(i).IsDirectory Then
                ' Group keys are paths with the question list root removed. A list finds its group
                ' the same way, from its parent directory.
                key = Replace(selectionList(i).Path, Turning.Repository.Repository.QuestionListDirectory, "")  ' ADD A DIRECTORY NODE
                group = frmShare.lvwQuestionLists.Groups.Add(key, key)
                If selectedItem IsNot Nothing Then
                    If selectedItem.Path = selectionList(i).Path Then
                        isSelectedItemChecked = True
                    End If
                End If
                ' isSelectedItemChecked is true only when the selected item is this directory. It
                ' is passed down so every list beneath that directory starts checked.
                DirectoryRecursion(selectionList(i), frmShare, selectedItem, isSelectedItemChecked)
            Else ' IF THE CURRENT SELECTIONINFO IN THE LIST IS A QUESTION LIST
                Dim item As New ListViewItem 'create new list view item
                key = Replace(selectionList(i).ParentDirectory, Turning.Repository.Repository.QuestionListDirectory, "")  ' GET KEY DIRECTORY
                data = Path.GetFileName(selectionList(i).Path) 'get the file name (without .tpqx)
                ' Strips the .tpqx text from the name for display. The full path stays in Tag for
                ' the export form.
                data = Replace(data, ".tpqx", "")
                ' A list whose parent directory has no group is added ungrouped.
                group = frmShare.lvwQuestionLists.Groups(key) 'get the parent group
                If Not group Is Nothing Then item.Group = group 'if the parent group exists
                item.Text = data 'set text
                item.Tag = selectionList(i).Path 'set tag
                'if the currently selected item is the selected item
                If selectedItem Is Nothing OrElse selectedItem.Path <> selectionList(i).Path Then
                    item.Checked = False
                Else
                    item.Checked = True
                End If
                frmShare.lvwQuestionLists.Items.Add(item)
            End If
        Next
        ' SHOW FORM
        frmShare.ShowDialog()
    End Sub

    ''' <summary>
    ''' Recursive function that allows directories to be parsed through to an infinite depth
    ''' </summary>
    ''' <param name="selection">The selection information to parse through</param>
    ''' <param name="frmShare">The export form that the question lists are added to</param>
    Private Sub DirectoryRecursion(ByVal selection As SelectionInfo, ByRef frmShare As frmExportQuestionList, ByVal selectedItem As SelectionInfo, ByVal isChecked As Boolean)
        Dim key As String = ""
        Dim data As String = ""
        Dim group As ListViewGroup = Nothing
        Dim isSelectedItemChecked As Boolean = False

        ' FOR EACH NODE IN THE CHILDREN OF THE SELECTION LIST
        For Each child As SelectionInfo In selection.Children
            ' IF THE CURRENT SELECTIONINFO IN THE LIST IS A DIRECTORY
            If child.IsDirectory Then
                key = Replace(child.Path, Turning.Repository.Repository.QuestionListDirectory, "")  ' ADD A DIRECTORY NODE
                frmShare.lvwQuestionLists.Groups.Add(key, key)
                isSelectedItemChecked = isChecked
                If selectedItem IsNot Nothing AndAlso selectedItem.Path = child.Path Then
                    isSelectedItemChecked = True
                End If
                ' The flag for this directory is passed down without changing isChecked, so later
                ' siblings keep the inherited value.
                DirectoryRecursion(child, frmShare, selectedItem, isSelectedItemChecked)
            Else ' IF THE CURRENT SELECTIONINFO IN THE LIST IS A QUESTION LIST
                Dim item As New ListViewItem 'create new list view item
                key = Replace(child.ParentDirectory, Turning.Repository.Repository.QuestionListDirectory, "")  ' GET KEY DIRECTORY
                data = Path.GetFileName(child.Path) 'get the file name (without .tpqx)
                data = Replace(data, ".tpqx", "")
                group = frmShare.lvwQuestionLists.Groups(key) 'get the parent group
                If Not group Is Nothing Then item.Group = group 'if the parent group exists
                item.Text = data 'set text
                item.Tag = child.Path 'set tag
                ' Saves the inherited flag so that a match on this one list does not carry over to
                ' the lists after it. It is restored two lines down.
                isSelectedItemChecked = isChecked
                'if the currently selected item is the selected item
                If selectedItem IsNot Nothing AndAlso selectedItem.Path = child.Path Then
                    isChecked = True
                End If
                item.Checked = isChecked
                isChecked = isSelectedItemChecked
                frmShare.lvwQuestionLists.Items.Add(item)
            End If
        Next
    End Sub

    Private Sub oTTDirectoryListing_EditQListClicked(ByVal filePath As String)
        ' Read-only or unloaded lists ignore the edit request from the listing.
        If _questionList IsNot Nothing AndAlso _questionList.IsReadOnly = False Then
            EditQuestionList()
        End If
    End Sub

    Private Sub oTTDirectoryListing_EditPPTClicked(ByVal filePath As String)
        LaunchEditPPT(filePath)
    End Sub

    Private Sub oTTDirectoryList_NewFolderClicked(ByVal selection As SelectionInfo)
        AddNewFolder(selection)
    End Sub

    ''' <summary>
    ''' Handles when Add New Folder clicked in drop down menu
    ''' </summary>
    ''' <param name="sender">the mnuNewFolder Menu Item</param>
    ''' <param name="e">mouse event args</param>
    Private Sub mnuNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewFolder.Click
        Try
            Dim selectedItem As SelectionInfo = Nothing
            If Not Me.oTTDirectoryListing.SelectedItem Is Nothing Then
                selectedItem = Me.oTTDirectoryListing.SelectedItem
            End If
            AddNewFolder(selectedItem)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AddNewFolder(ByVal selection As SelectionInfo)
        ' CREATE NEW FOLDER AT CURRENTDIRECTORY
        Dim folderName As String
        'prompt for name of new folder
        folderName = CYVIRO.TTInputBox.ShowForm(My.Resources.Localization.NewFolder, _
                                       My.Resources.Localization.FolderName, _
                                       "", False, Nothing, Path.GetInvalidFileNameChars, _
                                       My.Resources.Localization.Save, Nothing, -1)
        ' Names are trimmed, and the input box already rejects invalid file name characters. A
        ' blank name skips both creation and the listing refresh.
        folderName = folderName.Trim
        If folderName <> "" Then
            If selection Is Nothing Then
                ' With no selection, the folder is created under the question list root.
                If Not Directory.Exists(Turning.Repository.Repository.QuestionListDirectory & "\" & folderName) Then
                    Directory.CreateDirectory(Turning.Repository.Repository.QuestionListDirectory & "\" & folderName)
                Else
                    ' An existing name only shows a message; nothing is created.
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.FolderExists, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                End If
            Else
                If selection.QuestionView = SelectionInfo.eQuestionView.DirectoryOverview Then
                    ' A selected directory gets the new folder inside it.
                    If Not Directory.Exists(selection.Path & "\" & folderName) Then
                        Directory.CreateDirectory(selection.Path & "\" & folderName)
                    Else
                        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.FolderExists, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                    End If
                ElseIf selection.QuestionView = SelectionInfo.eQuestionView.QuestionListOverview OrElse selection.QuestionView = SelectionInfo.eQuestionView.PPTFileOverview Then
                    ' For a question list or presentation, the new folder is made beside it in its
                    ' parent directory.
                    If Not Directory.Exists(selection.ParentDirectory & "\" & folderName) Then
                        Directory.CreateDirectory(selection.ParentDirectory & "\" & folderName)
                    Else
                        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.FolderExists, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                    End If

                End If
            End If

            oTTDirectoryListing.Update()
        End If
    End Sub

    Public Sub oTTDirectoryList_NewQuestionListClicked() Handles mnuNewQList.Click
        ' CREATE NEW QUESTION LIST ( launch question list editor and set CurrentDirectory as default location
        Dim wizard As New frmQuestionListWizard
        ' _currentDirectory may hold a trailing backslash, an empty string, or Nothing after a
        ' deselect.
        wizard.QuestionListDirectory = _currentDirectory
        wizard.ShowDialog()
        ' Focus returns to the current child once the wizard closes.
        Common.g_frmMainNew.CurrentChild.Focus()
    End Sub

    Public Sub oTTDirectoryList_NewPPTClicked() Handles mnuNewPPT.Click
        LaunchEditPPT()
    End Sub

    Private Sub LaunchEditPPT(Optional ByVal filename As String = Nothing)
        ' Static keeps the last launch time across calls. Its default Date is far in the past, so
        ' the first launch is never blocked.
        Static s_lastLaunch As Date
        ' Any launch within 5 seconds of the last successful one is ignored.
        If (Now - s_lastLaunch).TotalSeconds < 5 Then Exit Sub 'don't want to launch it twice.
        If Common.g_frmMainNew.IsTabContentOpen(True, True) Then Exit Sub
        VallaNor.RegisterAddIn.RegisterTP()
        ' The main form is hidden before launching and is shown again only if the launch fails.
        ' s_lastLaunch is stamped only on success, so a failed launch can be retried at once.
        Common.g_frmMainNew.Hide()
        If Common.LaunchPPT(filename, Nothing) Then
            s_lastLaunch = Now
        Else
            Common.g_frmMainNew.Show()
        End If
    End Sub

#Region "Display Overviews"
    ''' <summary>
    ''' Displays the appropriate overview
    ''' </summary>
    ''' <remarks>Requires Info about current file!</remarks>
    Private Sub ShowOverview(ByVal fileName As String)
        Select Case _currentOverview
            Case QuestionView.DIRECTORY_OVERVIEW
                DisplayTips()
            Case QuestionView.QUESTION_LIST_OVERVIEW
                ' Selecting a list or reactivating the form always restarts the preview at
                ' question 1.
                _questionPreviewIndex = 0
                PopulateQuestionListOverview()
            Case QuestionView.PPT_FILE_OVERVIEW
                PopulatePPTFileOverview(fileName)
        End Select

    End Sub

    ''' <summary>
    ''' Shows the file not found label on the question list view allowing the user to refresh the file 
    ''' </summary>
    ''' <param name="blank">When true, file not found label is hidden.  Used for when current directory deleted</param>
    Private Sub ShowFileNotFound(Optional ByVal blank As Boolean = False)
        pnlFileNotFound.Visible = True
        pnlQListOverview.Visible = False
        pnlTips.Visible = False
        If blank Then
            lblFileNotFound.Visible = False
            btnRefresh.Visible = False
        Else
            lblFileNotFound.Visible = True
            btnRefresh.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Returns to the tips
    ''' </summary>
    Private Sub DisplayTips()
        pnlFileNotFound.Visible = False
        pnlQListOverview.Visible = False
        pnlTips.Visible = True
    End Sub

    Private Sub PopulatePPTFileOverview(ByRef fileName As String)

        pnlFileNotFound.Visible = False   'hide file not found from refresh
        ' The question list overview panel is reused for presentations. The question preview,
        ' description and version controls are hidden below.
        pnlQListOverview.Visible = True   'if one of these turns false then hidden by other screen
        pnlTips.Visible = False           'hide tips
        pnlPreview.Visible = False
        lblDescription.Visible = False
        txtDescription.Visible = False
        btnEdit.Enabled = False

        gbxQuestionListOverview.Text = My.Resources.Localization.PresentationOverview
        ' Editing needs IsPPTInstalled and an enabled pipe server, the same test that hides
        ' mnuNewPPT in Load.
        If VallaNor.RegisterAddIn.IsPPTInstalled("") AndAlso Common.g_oPipeServer.IsDisabled = False Then
            btnEditContent.Text = My.Resources.Localization.EditPresentation
            btnEditContent.Enabled = True
            btnEditContent.Visible = True
            mnuEdit.Enabled = True
        Else
            btnEditContent.Enabled = False
            btnEditContent.Visible = False
            mnuEdit.Enabled = False
        End If

        lblPreview.Visible = False
        brwQuestionPreview.Visible = False
        btnBack.Visible = False
        btnForward.Visible = False
        lblQuestionNumber.Visible = False
        lblEditQListDisabled.Visible = False

        lblQListName.Text = Path.GetFileName(fileName)
        lblCreateDate.Text = File.GetCreationTime(fileName)
        lblLastUpdate.Text = File.GetLastWriteTime(fileName)
        lblNumQuestions.Text = My.Resources.Localization.NA
        lblNumVersions.Text = My.Resources.Localization.NA
        pnlQListOverview.Visible = True
    End Sub

    ''' <summary>
    ''' Shows the panel that contains the UI for displaying question list overview info
    ''' </summary>
    Private Sub PopulateQuestionListOverview(Optional ByVal previewOnly As Boolean = False)
        Dim setVisible As Boolean = False
        pnlFileNotFound.Visible = False
        pnlQListOverview.Visible = True 'make visible
        pnlPreview.Visible = True
        pnlTips.Visible = False
        ' The panels are switched before this check, so with no list loaded the overview panel
        ' stays visible with its previous contents.
        If IsNothing(_questionList) Then Exit Sub
        ' if we are editing a question fill in the detail information
        gbxQuestionListOverview.Text = My.Resources.Localization.QuestionListOverview
        ' Determine if we are not preview only
        If Not previewOnly Then
            ' SET OVERVIEW WITH QUESTION LIST INFO
            lblDescription.Visible = True
            txtDescription.Visible = True
            btnEdit.Visible = True
            btnEdit.Enabled = True
            btnEditContent.Text = My.Resources.Localization.EditQuestionList
            btnEditContent.Visible = True
            lblPreview.Visible = True
            brwQuestionPreview.Visible = True
            btnBack.Visible = True
            btnForward.Visible = True
            lblQuestionNumber.Visible = True

            lblQListName.Text = _questionList.PlainFileName
            lblCreateDate.Text = File.GetCreationTime(_questionList.FileName)
            lblLastUpdate.Text = File.GetLastWriteTime(_questionList.FileName)
            lblNumQuestions.Text = _questionList.QuestionCount
            ' A version count of 0 is shown as the NA string rather than 0.
            If _questionList.VersionCount = 0 Then
                lblNumVersions.Text = My.Resources.Localization.NA
            Else
                lblNumVersions.Text = _questionList.VersionCount
            End If
            txtDescription.Text = _questionList.Description
        End If

        If _questionList.QuestionCount > 0 Then
            ' A list with no questions leaves the previous preview page in place.
            brwQuestionPreview.DocumentText = _questionList.Question(_questionPreviewIndex).GetQuestionHTML(True)
        End If
        setVisible = True
        ' Shown 1-based, e.g. index 2 of 12 questions reads (3 / 12).
        lblQuestionNumber.Text = "(" & _questionPreviewIndex + 1 & " / " & _questionList.QuestionCount & ")"

        If Not _questionList.IsReadOnly Then
            btnEditContent.Enabled = True
            lblEditQListDisabled.Visible = False
        Else
            btnEditContent.Enabled = False
            ' With no lmsname source the generic read-only message is shown. Otherwise the message
            ' names that source.
            If String.IsNullOrEmpty(_questionList.QuestionListSource("lmsname")) Then
                lblEditQListDisabled.Text = My.Resources.Localization.ReadOnlyQuestionListsNotEditable
            Else
                lblEditQListDisabled.Text = Common.DisplayString(My.Resources.Localization.XQuestionListsNotEditable, _questionList.QuestionListSource("lmsname"))
            End If

            lblEditQListDisabled.Visible = True
        End If
        pnlQListOverview.Visible = setVisible
    End Sub

#End Region

#Region "iTTPhoenix"
    ''' <summary>
    ''' When state changes for this form (forms get maximized, minimized, higlighted, etc)
    ''' </summary>
    ''' <param name="state">What's changed</param>
    Public Sub StateChange(ByVal state As CYVIRO.iTTPhoenixChild.eTTStateType) Implements CYVIRO.iTTPhoenixChild.StateChange
    End Sub

    Public Event StatusChange(ByVal StateType As CYVIRO.iTTPhoenixChild.eTTStateType, ByVal StateText As String) Implements CYVIRO.iTTPhoenixChild.StatusChange

    ''' <summary>
    ''' Is called when form requests to be closed (exit)
    ''' </summary>
    ''' <returns>True: okay to close, False: deny request to close</returns>
    Public Function RequestClose() As Boolean Implements CYVIRO.iTTPhoenixChild.RequestClose
        Return True 'Always okay to close this form
    End Function

#End Region

    Private Sub btnEditContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnEditContent.Click, mnuEdit.Click
        If oTTDirectoryListing.SelectedItem IsNot Nothing Then
            Dim selected As SelectionInfo = oTTDirectoryListing.SelectedItem
            ' The menu item and the button share this handler and route by the selected item's
            ' type.
            If selected.IsPPTFile Then
                LaunchEditPPT(selected.Path)
            Else
                EditQuestionList()
            End If
        End If
    End Sub

    Private Sub EditQuestionList()
        If _questionList Is Nothing Then
            Turning.Repository.Repository.DisplayCorruptedFileMessage("")
        Else
            ' Refresh the file before editing it since we're going to save it right away.
            ' If we don't refresh it, the user can end up saving changes made since the last time they opened it.
            ' ordering is key. Just call select qlist and that will do all the work.
            oTTDirectoryListing_QuestionListSelected(_questionList.FileName)
            ' _questionList is read again here because the call above replaces it with the list
            ' freshly loaded from disk.
            If _questionList IsNot Nothing Then
                Common.g_frmMainNew.ShowQuestionListEditor(_questionList)
            End If
        End If
    End Sub
    Private Sub mnuImportQuestionList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportQList.Click
        ImportQuestionListHandler("Question List File|*.tpqx;*.tpq;*.tky;*.tqz;*.ppt;*.pptx;*.xml")
    End Sub

    Private Sub ImportQuestionListHandler(ByVal sFilter As String)
        Dim FileList As New List(Of Common.ImportFileInfo)
        Dim i As Integer

        FileList.Clear()
        dlgOpenQuestionList.Filter = sFilter
        Dim r As DialogResult = dlgOpenQuestionList.ShowDialog
        If r = Windows.Forms.DialogResult.OK Then

            If oTTDirectoryListing.tvwDirectoryListing.SelectedItem Is Nothing Then
                ' Imports go to the question list root when nothing is selected. Otherwise they go
                ' to the directory of the last selection.
                _currentDirectory = Turning.Repository.Repository.QuestionListDirectory
            End If

            For i = 0 To dlgOpenQuestionList.FileNames.Length - 1
                Dim oImportFileInfo As New Common.ImportFileInfo()

                oImportFileInfo.SourcePath = dlgOpenQuestionList.FileNames(i)
                ' Every file gets the same empty DestinationFolder; the target is the directory
                ' passed to ImportContent.
                oImportFileInfo.DestinationFolder = ""

                FileList.Add(oImportFileInfo)
            Next


            If FileList.Count > 0 Then
                Common.ImportContent(FileList, _currentDirectory)
            End If
            Dim currSelection As SelectionInfo
            If currSelection IsNot Nothing Then
                oTTDirectoryListing_Refresh()
                oTTDirectoryListing.SetSelectedItem(currSelection)
            End If
            oTTDirectoryListing_Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Displays the previous question preview on the question list overview screen
    ''' </summary>
    ''' <param name="sender">user control</param>
    ''' <param name="e">mouse event args</param>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If _questionList IsNot Nothing Then
            If _questionPreviewIndex > 0 Then
                _questionPreviewIndex -= 1
            Else
                ' Wraps around: with 5 questions, Back from the first shows the fifth.
                _questionPreviewIndex = _questionList.QuestionCount - 1
            End If
            PopulateQuestionListOverview()
        End If
    End Sub

    ''' <summary>
    ''' Displays the next question preview on the question list overview screen
    ''' </summary>
    ''' <param name="sender">user control</param>
    ''' <param name="e">mouse event args</param>
    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click
        If _questionList IsNot Nothing Then
            'CURRENTLY ONLY ALLOWS PREVIEW OF QUESTIONS BY INCREMENTING AND DECREMENTING ON A SINGLE FILE. 
            If _questionPreviewIndex < _questionList.QuestionCount - 1 Then
                _questionPreviewIndex += 1
            Else 'reset to beginning
                ' Forward from the last question returns to the first.
                _questionPreviewIndex = 0
            End If
            PopulateQuestionListOverview()
        End If
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If _questionList IsNot Nothing Then
            ' OPEN QUESTION EDIT FORM
            Dim oEditQuestionList As New frmEditQuestionList(_questionList)
            If (oEditQuestionList.ShowDialog() = DialogResult.OK) Then
                ' update the directory listing with the name that may have been updated
                Dim oSelection As SelectionInfo = oTTDirectoryListing.SelectedItem
                If oSelection IsNot Nothing Then
                    oSelection.Name = _questionList.Name
                End If
                oTTDirectoryListing.Update()
                ' The renamed selection is reselected after the listing is reloaded.
                oTTDirectoryListing.SetSelectedItem(oSelection)
                ' Update display with the updated info
                PopulateQuestionListOverview()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disables text selection on the browser that displays the question previews.  Zooms in on the question preview browser
    ''' </summary>
    ''' <param name="sender">user control</param>
    ''' <param name="e">mouse event args</param>
    ''' <remarks>Text selection is disabled after the document has completed loading, so the text cursor doesn't show in the preview</remarks>
    Private Sub brwQuestionPreview_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles brwQuestionPreview.DocumentCompleted
        ' zoom in on the question previews
        Zoom(((brwQuestionPreview.Width) / 400) * 100)
        ' disables text selection in the preview window (gets the text cursor to go away)
        DisableQuestionPreviewTextSelection()
    End Sub

    ''' <summary>
    ''' Disables text selection on the browser that displays the question previews.
    ''' </summary>
    Private Sub DisableQuestionPreviewTextSelection()
        ' disables textselection and dragging of questions
        Dim header As HtmlElement = brwQuestionPreview.Document.GetElementsByTagName("head")(0)
        ' Every DocumentText assignment replaces the page, so the script has to be injected into
        ' each new document. It is appended to the head and then invoked by name, so the function
        ' name here and in InvokeScript must match.
        Dim JSscript As HtmlElement = brwQuestionPreview.Document.CreateElement("script")
        Dim JScode As mshtml.IHTMLScriptElement = CType(JSscript.DomElement, mshtml.IHTMLScriptElement)
        JScode.text = _
        " function disableSelection()" & _
        "{document.body.onselectstart=function(){return false;}; document.body.ondragstart=function(){return false}}"
        header.AppendChild(JSscript)
        brwQuestionPreview.Document.InvokeScript("disableSelection")
    End Sub

    ''' <summary>
    ''' Zooms in on text in pnlPreview
    ''' </summary>
    ''' <param name="sender">user control</param>
    ''' <param name="e">mouse event args</param>
    Private Sub brwQuestionPreview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles brwQuestionPreview.Resize
        ' zoom in on the question previews
        Zoom(((brwQuestionPreview.Width) / 400) * 100)
    End Sub

#Region "Zoom"
    ''' <summary>
    ''' Used to zoom in and out on the question list view screen
    ''' </summary>
    ''' <param name="zoomLevel">Amount to zoom in on question list view screen</param>
    Private Sub Zoom(ByVal zoomLevel As Integer)
        ' ZOOM IN ON BROWSER DISPLAYING CURRENTLY SELECTED QUESTION
        If Me.brwQuestionPreview.ReadyState = WebBrowserReadyState.Complete Then
            ' Resize can fire while no document is loaded, so the zoom is sent only once loading
            ' is complete. The level is the preview width over a 400 pixel base: a 600 pixel wide
            ' preview gives 600 / 400 * 100 = 150 percent. The Double is rounded to Integer on the
            ' call.
            Dim ocx As Object = brwQuestionPreview.ActiveXInstance
            ' ExecWB is called late-bound on the ActiveX object. The level is a percentage, so 100
            ' is normal size.
            ocx.ExecWB(OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT_DONTPROMPTUSER, zoomLevel, IntPtr.Zero)
        End If
    End Sub
#End Region

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        oTTDirectoryListing.Update()
    End Sub

    Private Sub frmQuestionListView_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If _questionList IsNot Nothing Then
            If _questionList.IsDirty Then
                ' A dirty list is reloaded from its file, using its own working directory, before
                ' it is redisplayed.
                _questionList = Turning.Repository.Repository.LoadQuestionListFile(_questionList.FileName, _questionList.WorkingDirectory, True)
                If _questionList Is Nothing Then
                    ShowFileNotFound(True)
                    Exit Sub
                End If
            End If
            ' ShowOverview follows _currentOverview, so a question list overview restarts at the
            ' first question on every activation.
            ShowOverview(_questionList.FileName)
        End If
    End Sub

    Public Sub ShowingAgain() Implements CYVIRO.iTTPhoenixChild.ShowingAgain
        oTTDirectoryListing.Update()
        ' With no new list pending, the previous selection is restored.
        If IsNothing(Common.g_NewQuestionList) Then
            oTTDirectoryListing.SetSelectedItem(_currentSelected)
        Else
            Dim newSelection As New SelectionInfo
            ' The new selection is built from name and path alone, then selected after the listing
            ' is reloaded.
            newSelection.Name = Common.g_NewQuestionList.PlainFileName
            newSelection.ParentDirectory = Common.g_NewQuestionList.Path
            oTTDirectoryListing_Refresh()
            oTTDirectoryListing.SetSelectedItem(newSelection)
            ' Cleared so the next call falls back to restoring _currentSelected.
            Common.g_NewQuestionList = Nothing
        End If
    End Sub

    Private Sub mnuExportQList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportQList.Click
        Export(oTTDirectoryListing.RootOverview, oTTDirectoryListing.SelectedItem)
    End Sub

    Private Sub mnuDeleteQList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteQList.Click
        If oTTDirectoryListing.SelectedItem.IsPPTFile Then
            oTTDirectoryList_DeletePPTFile(oTTDirectoryListing.SelectedItem.Path)
        Else
            If _questionList Is Nothing Then
                oTTDirectoryList_DeleteQuestionList(oTTDirectoryListing.SelectedItem.Path)
            Else
                ' A loaded list is deleted by its own file name in preference to the tree
                ' selection's path.
                oTTDirectoryList_DeleteQuestionList(_questionList.FileName)
            End If
        End If
    End Sub

    Private Sub cmnuQuestionList_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnuQuestionList.Opening
        'enables/disables delete and edit on right click
        If IsNothing(oTTDirectoryListing.SelectedItem) OrElse oTTDirectoryListing.SelectedItem.isDirectory Then
            ' With nothing or a folder selected, neither delete nor edit applies.
            mnuDeleteQList.Enabled = False
            mnuEdit.Enabled = False
        ElseIf oTTDirectoryListing.SelectedItem.IsPPTFile Then
            mnuDeleteQList.Enabled = True
            If VallaNor.RegisterAddIn.IsPPTInstalled("") AndAlso Common.g_oPipeServer.IsDisabled = False Then
                mnuEdit.Enabled = True
                ' btnEditContent follows the same PPT test as the menu item.
                btnEditContent.Enabled = True
            Else
                mnuEdit.Enabled = False
                btnEditContent.Enabled = False
            End If
        Else
            If _questionList IsNot Nothing AndAlso _questionList.IsReadOnly Then
                ' For a read-only list only edit is disabled; mnuDeleteQList keeps whatever state
                ' it already had.
                mnuEdit.Enabled = False
            Else
                mnuDeleteQList.Enabled = True
                mnuEdit.Enabled = True
            End If
        End If
    End Sub

    Private Sub mnuDeleteFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteFolder.Click
        oTTDirectoryList_DeleteDirectory(_currentDirectory)
    End Sub

    Private Sub btnFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolder.Click
        'disables delete directory if a question list selected
        If IsNothing(oTTDirectoryListing.SelectedItem) OrElse Not oTTDirectoryListing.SelectedItem.isDirectory Then
            ' Folder delete is offered only when a directory is selected, because
            ' mnuDeleteFolder_Click deletes _currentDirectory.
            mnuDeleteFolder.Enabled = False
        Else
            mnuDeleteFolder.Enabled = True
        End If
    End Sub

    Private Sub btnViewPrevTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewPrevTip.Click
        LoadQuestionTip(_currentQuestionTipNumber - 1)
    End Sub

    Private Sub btnViewNextTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewNextTip.Click
        LoadQuestionTip(_currentQuestionTipNumber + 1)
    End Sub

    Public Sub DisplayHelp() Implements CYVIRO.iTTPhoenixChild.DisplayHelp
        TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.Content)
    End Sub

    Private Sub frmQuestionListView_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' HACK
        'FOR SOME REASON THE SPLITCONTAINER REFUSES TO BE SHOWN AT THE PANEL2MINSIZE. I'VE SET IT SUCH THAT IS IS FORCED
        'AFTER EVERY RESIZE.
        If SplitContainer1.Panel2.Width = SplitContainer1.Panel2MinSize Then
            SplitContainer1.SplitterDistance -= 1
        End If
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        oTTDirectoryListing_Refresh()
    End Sub

    Private Sub pnlTips_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlTips.VisibleChanged
        If pnlTips.Visible Then
            ' Repeats the constructor's English-only rule, because DisplayTips makes pnlTips
            ' visible without touching gbxTips.
            If Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "en" Then
                gbxTips.Visible = True
            Else
                gbxTips.Visible = False
            End If
        End If
    End Sub
End Class
