' Hosts child forms inside the three tab pages of tcMain. For each tab it tracks the child now
' shown and a stack of the children it replaced, so that when a child raises CloseMe the one
' before it comes back. Showing a form has two steps: PreShowFormOnTab asks the current child to
' close, then pushes and removes it, and PostShowFormOnTab records and embeds the new form;
' ShowResultsManager calls the two halves itself so it can load data between them. The constructor
' reads the command line, runs common initialization and gives every tab an entry in both maps;
' Load then creates the pipe server, shows the three views and runs startup tasks. Device window
' messages trigger a delayed check through a timer, and closing writes or deletes the add-in
' registry key and asks each child to close.
Imports Microsoft.Win32
Imports CYVIRO
Imports TTParticipantEditor
Imports Turning.Repository
Imports Turning.TTNamedPipe

Public Class frmMain

#Region "Declarations"
    'Forms
    Private _courseViewer As frmCourseListView
    Private _resultsManager As frmResultsManager
    ''' <summary>
    ''' Same form type as _questionListEditor, but this one is built with True and named
    ''' "frmSessionEditor", so name lookups keep the two apart.
    ''' </summary>
    Private _sessionEditor As frmQuestionListEditor
    Private _reportsViewer As frmReportsViewer
    Private _participantEditor As frmParticipantEditor
    Private _questionListEditor As frmQuestionListEditor
    ''' <summary>
    ''' Friend, so code elsewhere in the assembly can reach the question list view directly.
    ''' </summary>
    Friend _questionListView As frmQuestionListView
    Private _pollingManager As frmPollingManager
    ''' <summary>
    ''' Panel animated by TransitionShow and TransitionHide; its size and position are derived from
    ''' tcMain and its first tab page.
    ''' </summary>
    Private _pnlTransition As Panel
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Steps run in order: InitializeComponent must create tcMain before its tab pages are
    ''' enumerated to fill the maps.
    ''' </summary>
    Public Sub New()
        TTLog.LogTrace("frmMainNew.New started", Nothing)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Global reference set before Load, which hands it to the pipe server.
        g_frmMainNew = Me

        ' Check the command line for app parameters
        For Each CommandLine In Environment.GetCommandLineArgs()
            ' Arguments are compared exactly, so only the literal "servermode" matches, in any
            ' position; server mode starts minimized and skips the startup tasks in Load.
            Select Case CommandLine
                Case "servermode"
                    g_bServerMode = True
                    WindowState = FormWindowState.Minimized
            End Select
        Next

        ' Do all the initialization
        Common.Initialize()

        ' Associate file extensions
        AssociateFileExtensions()

        ' populate the MFC map for each tab 
        For Each tab As TabPage In tcMain.TabPages
            ' Every tab needs a key in both maps before any form is shown, because the Dictionary
            ' indexer throws for a missing key; Nothing marks a tab with no child yet.
            _currentChildFormMap.Add(tab.Name, Nothing)
            _previousChildFormMap.Add(tab.Name, New Stack(Of iTTPhoenixChild))
        Next

        ' Runs after the maps are filled; it pairs each tab with the image at the same index.
        InitializeTabControlImages()

        ' Removes the per-user add-in key at startup; a failure, such as the key not existing, is
        ' swallowed. FormClosing recreates the key when AddInAlwaysLoaded is set.
        Try
            Registry.CurrentUser.DeleteSubKey("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa6.Connect")
        Catch ex As Exception
        End Try

        TTLog.LogTrace("frmMainNew.New ended", Nothing)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' get the current child node that has the focus of the mainform
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property CurrentChild() As Form
        Get
            ' Holds whichever child PostShowFormOnTab or tcMain_SelectedIndexChanged last made
            ' current for the selected tab; Nothing until one is shown.
            Return _currentChildForm
        End Get
    End Property
#End Region

#Region "Events"
    ''' <summary>
    ''' WithEvents, so phoenixChild_CloseMe hears CloseMe only from the form held here; assigning
    ''' another form moves the handler to it.
    ''' </summary>
    Private WithEvents _currentChildForm As iTTPhoenixChild
    ''' <summary>
    ''' Keyed by tab page Name; the value is the child now embedded on that tab.
    ''' </summary>
    Private WithEvents _currentChildFormMap As New Dictionary(Of String, iTTPhoenixChild)
    ''' <summary>
    ''' Per-tab stack of children replaced while rememberCurrentForm was True; phoenixChild_CloseMe
    ''' pops it to restore the last one.
    ''' </summary>
    Private _previousChildFormMap As New Dictionary(Of String, Stack(Of iTTPhoenixChild))

    ''' <summary>
    ''' Moves device handling out of WndProc. Start on a timer that is already running leaves it
    ''' running, so a burst of messages gives one tick.
    ''' </summary>
    Private WithEvents _usbTimer As New Timer

#End Region

#Region "Functions"
    Private Sub frmMainNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TTLog.LogTrace("frmMainNew_Load started", Nothing)

        Dim CommandLineArgs() As String = Environment.GetCommandLineArgs()

        ' The pipe server is given the main form set in the constructor.
        g_oPipeServer = New Turning.TTNamedPipe.TTPipeServer(g_frmMainNew)

        ' show the views; a view whose WPF control cannot be loaded (as under Mono) leaves its tab page empty
        For Each showView As Action In New Action() {AddressOf ShowCourseView, AddressOf ShowQuestionListView, AddressOf ShowPollingManager}
            ' Each view is tried on its own, so a failure in one is logged and the later views are
            ' still shown; the order fills the data, content and polling tabs.
            Try
                showView()
            Catch ex As Exception
                TTLog.LogMessage("frmMainNew_Load: " & ex.Message, ex.StackTrace)
            End Try
        Next

        ' Selects the polling tab once all three views are in place.
        ShowPollingManagerTab()

        If Not g_bServerMode Then
            'Application specific commands
            Repository.ProcessUpdates()

            Recovery.CheckForRecoveryData()

            'process opening file
            If CommandLineArgs.Length = 2 Then
                OpenFileHandler(CommandLineArgs(1), False)
            End If

            ' Short-circuit order: HasFile is only checked when auto update is on and the next
            ' check time has passed.
            If g_oSettings.AutoUpdate AndAlso Now > g_oSettings.NextVersionCheck AndAlso frmUpdates.HasFile() Then
                frmUpdates.ShowSilentUpdate()
            End If
        End If

        TTLog.LogTrace("frmMainNew_Load ended", Nothing)
    End Sub

    ''' <summary>
    ''' Builds the tab icons; tab i gets image i, so the image order Polling, Content, Manage must
    ''' match the tab order.
    ''' </summary>
    Private Sub InitializeTabControlImages()
        Dim oImageList As New ImageList

        oImageList.Images.Add(My.Resources.Polling)
        oImageList.Images.Add(My.Resources.Content)
        oImageList.Images.Add(My.Resources.Manage)
        ' Images are 23x23 at 32-bit depth.
        oImageList.ImageSize = New Size(23, 23)
        oImageList.ColorDepth = ColorDepth.Depth32Bit

        tcMain.ImageList = oImageList

        For i As Integer = 0 To tcMain.TabCount - 1
            tcMain.TabPages(i).ImageIndex = i
        Next
    End Sub

    ''' <summary>
    ''' Returns False when the form is already current (it is only shown again) or when the current
    ''' child refuses RequestClose; True means the caller may embed the form. An empty tab returns
    ''' True at once.
    ''' </summary>
    Private Function PreShowFormOnTab(ByVal childform As Form, ByVal tab As TabPage, Optional ByVal rememberCurrentForm As Boolean = True)
        Dim currentchildform As iTTPhoenixChild = _currentChildFormMap(tab.Name)

        If Not IsNothing(currentchildform) Then
            'The form is already there
            If childform Is currentchildform Then
                childform.Show()
                Return False
            End If

            'Close form
            Dim close As Boolean = currentchildform.RequestClose
            If close = False Then
                Return False
            Else
                If rememberCurrentForm Then
                    ' Pushed only when remembering; a form restored from the stack calls with
                    ' False, so the closing form is not pushed back.
                    _previousChildFormMap(tab.Name).Push(currentchildform)
                End If
                ' DirectCast throws unless the tab is a TTDoubleBufferedTabPage.
                Dim maintab As TTDoubleBufferedTabPage = DirectCast(tab, TTDoubleBufferedTabPage)
                maintab.TakePicture()
                maintab.Removal = Not rememberCurrentForm
                ' The old form is removed before the new one is added, so one child sits on each
                ' tab.
                RemoveFormFromTab(currentchildform, tab)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Records the form in the map first. _currentChildForm changes only if this tab is selected;
    ''' otherwise tcMain_SelectedIndexChanged reads the map when the tab is chosen.
    ''' </summary>
    Private Function PostShowFormOnTab(ByVal childform As Form, ByVal tab As TabPage)
        _currentChildFormMap(tab.Name) = childform

        If tab Is tcMain.SelectedTab Then
            _currentChildForm = childform
        End If


        If childform IsNot Nothing AndAlso Not childform.IsDisposed Then
            ' The form is hidden before it is re-parented and shown again inside the tab.
            childform.Hide()
        End If

        ' TopLevel must be False before a Form can be added to another control's Controls, or
        ' Windows Forms throws.
        childform.TopLevel = False
        childform.FormBorderStyle = FormBorderStyle.None
        tab.Controls.Add(childform)
        childform.Show()
        childform.Focus()
        Return True
    End Function

    ''' <summary>
    ''' Returns whether the form was placed; callers such as ShowStandardsView use this to decide
    ''' what to do next.
    ''' </summary>
    Public Function ShowFormOnTab(ByVal childForm As Form, ByVal tab As TabPage, Optional ByVal rememberCurrentForm As Boolean = True) As Boolean
        If PreShowFormOnTab(childForm, tab, rememberCurrentForm) = False Then
            Return False
        End If

        PostShowFormOnTab(childForm, tab)

        Return True
    End Function

    ''' <summary>
    ''' RemoveByKey matches on Name, which is why every child gets a Name on creation; with no match
    ''' it does nothing. The form is not disposed, so it can be pushed and added again later.
    ''' </summary>
    Public Sub RemoveFormFromTab(ByVal childForm As Form, ByVal tab As TabPage)
        tab.Controls.RemoveByKey(childForm.Name)
    End Sub

#Region "Editors"
    ''' <summary>
    ''' IS the mainform told by the child form when it closes.
    ''' then we remove the child node from the MFD and unload it.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub phoenixChild_CloseMe() Handles _currentChildForm.CloseMe
        ' Restores the top form from the selected tab's stack, since the handler is tied to the
        ' selected tab's current child. With False the closing form is not pushed;
        ' PreShowFormOnTab still calls its RequestClose before removing it. An empty stack
        ' restores nothing.
        Dim item As iTTPhoenixChild = Nothing

        If Not _previousChildFormMap(tcMain.SelectedTab.Name).Count <= 0 Then
            item = _previousChildFormMap(tcMain.SelectedTab.Name).Pop()
        End If

        If Not item Is Nothing Then
            ShowFormOnTab(item, tcMain.SelectedTab, False)
            ' Tells the restored form it is visible again after being stacked.
            item.ShowingAgain()
        End If
    End Sub

    ''' <summary>
    ''' Display the form as the mdi child.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ShowResultsManager(ByVal oCourse As TTCourse)
        Dim oProgressBar As frmProgress = frmProgress.GetForm

        ' Checking if the viewer is open.
        If _resultsManager Is Nothing OrElse _resultsManager.IsDisposed() Then
            _resultsManager = New frmResultsManager
            _resultsManager.Name = "frmResultsManager"
        End If

        ' The split call lets results load after the old child is removed but before the manager
        ' is embedded.
        Dim bPlaceOnTab As Boolean = PreShowFormOnTab(_resultsManager, Me.tpDataManager, True)
        ' Goes on when placement is allowed, or when the results manager is already current
        ' (PreShowFormOnTab returned False for it); returns when another child refused to close.
        If Not bPlaceOnTab AndAlso _currentChildFormMap(tpDataManager.Name) IsNot _resultsManager Then Return

        Dim lngTaskNumber As Integer = oProgressBar.StartProgress(My.Resources.Localization.LoadingResults, False, False)
        ' Disabled while results load and enabled again only after any embedding.
        _resultsManager.Enabled = False
        _resultsManager.ShowCourse(oCourse)
        oProgressBar.StopProgress(lngTaskNumber)

        ' An already-current manager is reloaded in place and not embedded again.
        If bPlaceOnTab Then PostShowFormOnTab(_resultsManager, tpDataManager)
        _resultsManager.Enabled = True
    End Sub

    Friend Sub ShowCourseView()

        ' The view is reused across calls and rebuilt only once disposed; the Name lets
        ' RemoveByKey find it.
        If _courseViewer Is Nothing OrElse _courseViewer.IsDisposed() Then
            _courseViewer = New frmCourseListView
            _courseViewer.Name = "frmCourseListView"
        End If

        ShowFormOnTab(_courseViewer, tpDataManager, True)

        _courseViewer.Show()
    End Sub

    Public Sub RefreshCourseView()
        If _courseViewer IsNot Nothing Then
            ' Only syncs a view that has been created.
            _courseViewer.Sync()
        End If
    End Sub

    Friend Sub ShowQuestionListView()
        If _questionListView Is Nothing OrElse _questionListView.IsDisposed() Then
            _questionListView = New frmQuestionListView
            _questionListView.Name = "frmQuestionListView"
        End If

        ' The directory listing is refreshed before the view is shown.
        _questionListView.oTTDirectoryListing.Update()
        ShowFormOnTab(_questionListView, tpContentManager, True)
    End Sub

    ''' <summary>
    ''' Check if the editing current questionlist behind
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EditingQuestionList() As Boolean
        If _currentChildFormMap IsNot Nothing Then
            ' Compares by Name, so only the form named "frmQuestionListEditor" counts; the session
            ' editor has another name and does not.
            Dim currentFrm As Form = _currentChildFormMap(tpContentManager.Name)
            If currentFrm IsNot Nothing Then
                If currentFrm.Name = "frmQuestionListEditor" Then Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Display the form as the mdi child.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ShowQuestionListEditor(ByVal questionList As Lorvonia.TTSessionLibrary.TTSession)
        If _questionListEditor Is Nothing OrElse _questionListEditor.IsDisposed() Then
            _questionListEditor = New frmQuestionListEditor(False)
            _questionListEditor.Name = "frmQuestionListEditor"
        End If

        ' A Nothing list returns after the editor is created but without showing it.
        If questionList Is Nothing Then Return

        _questionListEditor.ShowQuestionList(questionList)
        ShowFormOnTab(_questionListEditor, Me.tpContentManager, True)
    End Sub

    ''' <summary>
    ''' Display the form as the mdi child.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ShowSessionEditor(ByVal session As Lorvonia.TTSessionLibrary.TTSession, ByVal course As TTCourseInfo)
        If _sessionEditor Is Nothing OrElse _sessionEditor.IsDisposed() Then
            _sessionEditor = New frmQuestionListEditor(True)
            _sessionEditor.Name = "frmSessionEditor"
        End If

        If session Is Nothing Then Return
        _sessionEditor.ShowQuestionList(session)
        ShowFormOnTab(_sessionEditor, Me.tpDataManager, True)
    End Sub

    ''' <summary>
    ''' Display the form as the mdi child.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ShowReportsView(Optional ByVal session As Lorvonia.TTSessionLibrary.TTSession = Nothing, Optional ByVal sessionInfo As TTSessionInfo = Nothing)

        ' A new viewer is made on every call, replacing the previous reference.
        _reportsViewer = New frmReportsViewer
        _reportsViewer.Name = "frmReportsViewer"

        If session Is Nothing Then Return
        _reportsViewer.InitializeForm(session, sessionInfo)
        ShowFormOnTab(_reportsViewer, Me.tpDataManager, True)

    End Sub

    ''' <summary>
    ''' Display the form as the mdi child.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ShowParticipantEditor(Optional ByVal course As TTCourse = Nothing, _
                                     Optional ByVal handler As frmParticipantEditor.HandleParticipantList = Nothing)


        ' A course opens its master list for editing; without one a new list is created.
        If course IsNot Nothing Then
            DisplayCurrentParticipantList(course.MasterList, course, handler)
        Else
            CreateParticipantList(handler)
        End If

    End Sub

    Friend Sub ShowStandardsView(ByRef qList As ITTQuestionListForm, ByRef questionList As Lorvonia.TTSessionLibrary.ITTQuestionList, Optional ByVal isSessionEditor As Boolean = False)
        ' A new standards form is made each call and stays disabled while it initializes.
        Dim _frmStandards As frmStandards = New frmStandards
        Dim oProgressBar As frmProgress = frmProgress.GetForm
        Dim lngTaskNumber As Integer = oProgressBar.StartProgress(My.Resources.Localization.LoadingStandards, False, False)
        Dim bShowOnTab As Boolean
        _frmStandards.Name = "frmStandards"
        _frmStandards.Enabled = False
        _frmStandards.InitializeForm(qList, questionList)
        If isSessionEditor = False Then
            bShowOnTab = ShowFormOnTab(_frmStandards, tpContentManager, True)
        Else
            bShowOnTab = ShowFormOnTab(_frmStandards, tpDataManager, True)
        End If
        ' Progress stops whether or not the form was placed; the form is enabled only if it
        ' reached the tab.
        oProgressBar.StopProgress(lngTaskNumber)
        If bShowOnTab Then
            _frmStandards.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Checking if the participant list is editing
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EditingParticipantList() As Boolean
        If _currentChildFormMap IsNot Nothing Then
            Dim currentFrm As Form = _currentChildFormMap(tpDataManager.Name)
            If currentFrm IsNot Nothing Then
                If currentFrm.Name = "frmParticipantEditor" Then Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Display the form as the mdi child.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayCurrentParticipantList(ByVal pList As Lorvonia.TTSessionLibrary.TTParticipantList, _
                                              ByVal course As TTCourse, _
                                              ByVal handler As frmParticipantEditor.HandleParticipantList)

        If _participantEditor Is Nothing OrElse _participantEditor.IsDisposed() Then
            _participantEditor = New frmParticipantEditor
        Else
            ' Here a dirty existing list is saved without asking, while CreateParticipantList asks
            ' first.
            If _participantEditor.oTTParticipantEditor.IsDirty Then
                _participantEditor.oTTParticipantEditor.SaveParticipantList("", False)
            End If
        End If

        ' The name, list metadata and tab placement are applied only when ShowParticipantList
        ' returns True.
        If _participantEditor.ShowParticipantList(pList, course, handler) Then
            _participantEditor.Name = "frmParticipantEditor"
            _participantEditor.oTTParticipantEditor.ParticipantListName = pList.Name
            _participantEditor.oTTParticipantEditor.ParticipantListCreationDate = pList.CreationDate
            ShowFormOnTab(_participantEditor, Me.tpDataManager, True)
        End If
    End Sub

    ''' <summary>
    ''' Display the form as the mdi child.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateParticipantList(ByVal handler As frmParticipantEditor.HandleParticipantList)

        If _participantEditor Is Nothing OrElse _participantEditor.IsDisposed() Then
            _participantEditor = New frmParticipantEditor
        Else
            If _participantEditor.oTTParticipantEditor.IsDirty Then
                ' Yes saves the current list; any other answer discards its changes before a new
                ' list is started.
                If TTMsgBox.ShowForm(My.Resources.Localization.SaveChangesPrompt, MsgBoxStyle.YesNo, "DraleZa", Nothing, "OK") = DialogResult.Yes Then
                    _participantEditor.oTTParticipantEditor.SaveParticipantList("", False)
                End If
                ' Else do not save the existing list. 
                ' The user has elected not to save the current list.
            End If
        End If

        If _participantEditor.CreateParticipantList(handler) Then
            _participantEditor.Name = "frmParticipantEditor"
            ShowFormOnTab(_participantEditor, Me.tpDataManager, True)
        End If
    End Sub


    Friend Sub ShowPollingManager()

        If _pollingManager Is Nothing OrElse _pollingManager.IsDisposed() Then
            _pollingManager = New frmPollingManager()
            _pollingManager.Name = "frmPollingManager"
        End If

        ShowFormOnTab(_pollingManager, Me.tpPollingManager, True)
    End Sub

    Private Sub ShowPollingManagerTab()
        ' TabPages is indexed by key here, so the tab's Name must be "tpPollingManager".
        ShowTabPage(tcMain.TabPages("tpPollingManager"))
    End Sub

    Public Sub ShowDataManagerTab(Optional ByVal displayWizard As Boolean = False, Optional ByVal sessionInfo As TTSessionInfo = Nothing)
        ShowTabPage(tcMain.TabPages("tpDataManager"))
        ' The create-course wizard opens only when the course view exists.
        If displayWizard AndAlso _courseViewer IsNot Nothing Then
            _courseViewer.oCourseView_CreateCourseClicked()
        End If
        ' This overload and the next differ only in which info object is marked selected.
        If sessionInfo IsNot Nothing Then sessionInfo.IsSelected = True
    End Sub

    Public Sub ShowDataManagerTab(ByVal displayWizard As Boolean, ByVal courseInfo As TTCourseInfo)
        ShowTabPage(tcMain.TabPages("tpDataManager"))
        If displayWizard AndAlso _courseViewer IsNot Nothing Then
            _courseViewer.oCourseView_CreateCourseClicked()
        End If
        If courseInfo IsNot Nothing Then courseInfo.IsSelected = True
    End Sub

    Public Sub ShowContentManagerTab(Optional ByVal displayWizard As Boolean = False)
        ShowTabPage(tcMain.TabPages("tpContentManager"))
        If displayWizard AndAlso _questionListView IsNot Nothing Then
            ' The new-question-list action runs only when the question list view exists.
            _questionListView.oTTDirectoryList_NewQuestionListClicked()
        End If
    End Sub

    Private Sub ShowTabPage(ByVal tabPage As TabPage)
        ' Changing SelectedTab raises SelectedIndexChanged, which runs the per-tab refresh.
        tcMain.SelectedTab = tabPage
    End Sub



#End Region

#Region "Button Clicks"
    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        Dim oform As frmSettings = New frmSettings
        oform.SelectedSection = frmSettings.SettingSection.SOFTWARE
        oform.ShowDialog()
        ' The dialog is disposed once it closes.
        oform.Dispose()
    End Sub

    Private Sub tcMain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcMain.SelectedIndexChanged
        ' Updates the custom tab panels, then takes the current child for the new tab from the
        ' map.
        SelectTab(tcMain.SelectedIndex)

        _currentChildForm = _currentChildFormMap(tcMain.SelectedTab.Name)

        If tcMain.SelectedTab.Name = "tpContentManager" Then
            ' The listing is refreshed only when the question list view itself is in front, not
            ' when an editor has replaced it.
            If _questionListView IsNot Nothing AndAlso Object.ReferenceEquals(_currentChildForm, _questionListView) Then
                RefreshContentListing()
            End If
        ElseIf tcMain.SelectedTab.Name = "tpPollingManager" Then
            If _pollingManager IsNot Nothing Then
                ' The polling listing is refreshed only when the question list directory exists.
                If IO.Directory.Exists(Repository.QuestionListDirectory) Then
                    RefreshPollingListing()
                End If
            End If
        ElseIf tcMain.SelectedTab.Name = "tpDataManager" Then
            If _courseViewer IsNot Nothing Then
                _courseViewer.Sync()
            End If
        End If
    End Sub

    ' The two listings are WPF controls; they are refreshed in methods of their own, so the tab change works where
    ' WPF cannot load (Mono) and those views were never made.
    Private Sub RefreshContentListing()
        ' The selection is saved before Update and restored after, so a refresh keeps the user's
        ' choice.
        Dim selItem As SelectionInfo = _questionListView.oTTDirectoryListing.SelectedItem
        _questionListView.oTTDirectoryListing.Update()
        _questionListView.oTTDirectoryListing.SetSelectedItem(selItem)
    End Sub

    Private Sub RefreshPollingListing()
        Dim SelectedItem As SelectionInfo = _pollingManager.oTtDirectoryListing.SelectedItem
        _pollingManager.oTtDirectoryListing.Update()
        _pollingManager.oTtDirectoryListing.SetSelectedItem(SelectedItem)
        ' After the listing, the course list in the polling manager is filled again.
        _pollingManager.PopulateCourses()
    End Sub
#End Region

#Region "General Form Functions"

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim oRegKey As RegistryKey

        ' Starts from not cancelled; the checks below may set it.
        e.Cancel = False

        'If there is still a presentation running, cancel close operation
        If g_oPPTProcess IsNot Nothing AndAlso Not g_oPPTProcess.HasExited Then
            e.Cancel = True
            Return
        End If

        If g_oSettings.AddInAlwaysLoaded Then
            'Force add-in on start in registry
            Try
                ' Writes the add-in key with LoadBehavior 3; failures are thrown away.
                oRegKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa6.Connect")
                oRegKey.SetValue("Description", "DraleZa")
                oRegKey.SetValue("FriendlyName", "DraleZa")
                oRegKey.SetValue("LoadBehavior", 3)
                oRegKey.Close()
            Catch ex As Exception
                'Throw away
            End Try
        Else
            Try
                Registry.CurrentUser.DeleteSubKey("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa6.Connect")
            Catch ex As Exception

            End Try
        End If

        'save all editing content before closing
        For Each item As KeyValuePair(Of String, iTTPhoenixChild) In _currentChildFormMap
            If Not IsNothing(item.Value) Then
                If Not item.Value.RequestClose = True Then
                    e.Cancel = True
                End If
            End If
        Next

        Common.Terminate()
    End Sub

#Region "TRANSITIONS"
    ''' <summary>
    ''' Overrides the base Windows Message Procedure to look for USB device being arrived or removed. 
    ''' </summary>
    ''' <param name="m">The Windows message</param>
    ''' <remarks></remarks>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message 536 starts the timer only for WParam 7 or 8, and message 537 always starts it;
        ' every message still goes on to the base WndProc.
        Select Case m.Msg
            Case 536
                Select Case m.WParam
                    Case 7, 8
                        ' call in a delayed manner since it can cause blocking code in FTDI SDK
                        _usbTimer.Start()
                End Select

            Case 537
                _usbTimer.Start()
        End Select

        MyBase.WndProc(m)
    End Sub

    Private Sub oUSBTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _usbTimer.Tick

        ' Stopped first, so each Start gives one tick.
        _usbTimer.Stop()

        ' Static, so it keeps its value across ticks; once it is True, later ticks return at once.
        Static bEventInProgress As Boolean = False
        If bEventInProgress Then Return

        Try
            ' If the running executable's file no longer exists, or the check throws, the
            ' application shuts down; otherwise devices are read again.
            bEventInProgress = (Not System.IO.File.Exists(Application.ExecutablePath))
        Catch ex As Exception
            bEventInProgress = True
        End Try

        If bEventInProgress Then
            ' Sets the terminating flag and switches the unhandled exception mode to
            ' CatchException before Application.Exit, after showing the message.
            TTMsgBox.ShowForm(My.Resources.Localization.DiskRemovalMessage, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")

            'Tell appliaction it can exit
            My.Application.Terminating = True

            'Tell application to just exit, not ask questions, without an OS runtime error
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)

            'Close Application
            Application.Exit()

        Else
            ' read the new device if any
            ResponseDevices.ReadDevices()
        End If
    End Sub

    ''' <summary>
    ''' Check if the command in the mainform coming from the ribbon bar.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ImportSession()
        ' These forward only to a live course view; otherwise they do nothing.
        If _courseViewer IsNot Nothing AndAlso Not _courseViewer.IsDisposed() Then
            _courseViewer.ImportSessionHandler()
        End If
    End Sub

    Public Sub ImportPList()
        If _courseViewer IsNot Nothing AndAlso Not _courseViewer.IsDisposed() Then
            _courseViewer.ImportParticipantListHandler()
        End If
    End Sub

    ''' <summary>
    ''' Show the transition full
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TransitionShow()
        ' The panel starts at the top of the tab-page area with height 0 and grows down in 21
        ' frames (0, 5, ... 100 percent), with about 10 ms between frames. With a page height of
        ' 400 the heights run 0, 20, ... 400; the Double result of "/" is rounded on assignment,
        ' so for 333 at 5 percent, 16.65 becomes 17.
        _pnlTransition.Width = tcMain.Width
        _pnlTransition.Top = tcMain.Top + tcMain.Height - tcMain.TabPages(0).Height
        _pnlTransition.Height = 0
        _pnlTransition.Visible = True
        For frame As Integer = 0 To 100 Step 5
            _pnlTransition.Height = tcMain.TabPages(0).Height * frame / 100
            _pnlTransition.Invalidate()
            ' DoEvents lets the panel repaint on each frame, because the loop blocks the UI
            ' thread.
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>
    ''' Hide the transition
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TransitionHide()
        For frame As Integer = 100 To 0 Step -5
            _pnlTransition.Height = tcMain.TabPages(0).Height * frame / 100
            ' Top moves as the height shrinks, so the panel's bottom edge stays at tcMain's
            ' bottom.
            _pnlTransition.Top = tcMain.Height - _pnlTransition.Height + tcMain.Top
            _pnlTransition.Invalidate()
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Next
        _pnlTransition.Visible = False
    End Sub

    Private Sub pnlPollingTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPollingTab.Click, lblPolling.Click
        ' Indices 0, 1 and 2 are the polling, content and manager tabs; each label shares its
        ' panel's handler.
        tcMain.SelectedIndex = 0
    End Sub

    Private Sub pnlContentTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlContentTab.Click, lblContent.Click
        tcMain.SelectedIndex = 1
    End Sub

    Private Sub pnlManagerTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlManagerTab.Click, lblManager.Click
        tcMain.SelectedIndex = 2
    End Sub

    Private Sub SelectTab(ByVal index As Integer)
        ' The active panel gets the active image and is brought to front, and the others are sent
        ' back; any other index changes nothing.
        Select Case index
            Case 0
                pnlPollingTab.BackgroundImage = My.Resources.active_tab
                pnlPollingTab.BringToFront()
                pnlContentTab.BackgroundImage = My.Resources.inactive_tab
                pnlContentTab.SendToBack()
                pnlManagerTab.BackgroundImage = My.Resources.inactive_tab
                pnlManagerTab.SendToBack()
            Case 1
                pnlPollingTab.BackgroundImage = My.Resources.inactive_tab
                pnlPollingTab.SendToBack()
                pnlContentTab.BackgroundImage = My.Resources.active_tab
                pnlContentTab.BringToFront()
                pnlManagerTab.BackgroundImage = My.Resources.inactive_tab
                pnlManagerTab.SendToBack()
            Case 2
                pnlPollingTab.BackgroundImage = My.Resources.inactive_tab
                pnlPollingTab.SendToBack()
                pnlContentTab.BackgroundImage = My.Resources.inactive_tab
                pnlContentTab.SendToBack()
                pnlManagerTab.BackgroundImage = My.Resources.active_tab
                pnlManagerTab.BringToFront()
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Open the feedback page
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFeedback.Click
        ' Opens the feedback page with the system's default handler; any failure is ignored.
        Try
            Process.Start("http://www.feedback-portal.example/feedback")
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Check if the edit window is already opened
    ''' </summary>
    ''' <param name="tab"></param>
    ''' <param name="form"></param>
    ''' <param name="text"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckEditWindow(ByVal tab As TabPage, ByVal form As Form, ByVal text As String) As Boolean
        ' A form counts as open if it is stacked or current on that tab. The prompt switches to
        ' the tab only on OK, but the result is True either way.
        If _previousChildFormMap(tab.Name).Contains(form) OrElse _currentChildFormMap(tab.Name) Is form Then
            Dim sDisplay As String = DisplayString(My.Resources.Localization.EditWindowOpen, text)

            If TTMsgBox.ShowForm(sDisplay, MsgBoxStyle.OkCancel, My.Resources.Localization.OpenFileDetected, Nothing, "OK") = DialogResult.OK Then
                ShowTabPage(tab)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Check if the tab content is opened 
    ''' </summary>
    ''' <param name="checkContentManager"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsTabContentOpen(Optional ByVal checkContentManager As Boolean = True, Optional ByVal checkDataManager As Boolean = True) As Boolean
        ' The checks run only when at least one of the two stacks holds a form.
        If _previousChildFormMap(tpContentManager.Name).Count > 0 OrElse _previousChildFormMap(tpDataManager.Name).Count > 0 Then
            If checkContentManager Then
                ' Check the content tab

                If CheckEditWindow(tpContentManager, _questionListEditor, My.Resources.Localization.QuestionList) Then Return True
            End If
            If checkDataManager Then
                ' Check the data tab

                If CheckEditWindow(tpDataManager, _sessionEditor, My.Resources.Localization.Session) Then Return True
                If CheckEditWindow(tpDataManager, _resultsManager, My.Resources.Localization.ParticipantList) Then Return True
                If CheckEditWindow(tpDataManager, _participantEditor, My.Resources.Localization.ParticipantList) Then Return True
                If CheckEditWindow(tpDataManager, _reportsViewer, My.Resources.Localization.Report) Then Return True
            End If

            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' The response form is hidden on every visibility change; the current child is told it is
    ''' showing again only when the form becomes visible.
    ''' </summary>
    Private Sub frmMainNew_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        'hide the responseware form if it is shown.
        ResponseDevices.m_oResponseSource.HideResponseWareForm()

        If Me.Visible AndAlso _currentChildForm IsNot Nothing Then
            _currentChildForm.ShowingAgain()
        End If

    End Sub

#End Region

#Region " Help "
    ''' <summary>
    ''' Open the AboutBox form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        Dim about As New frmAbout()
        ' The About dialog is shown modally.
        about.ShowDialog()
    End Sub
#End Region

#Region " Tab Click Animations "
    Private Sub pnlPollingTab_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPollingTab.MouseDown, lblPolling.MouseDown
        ' Pressed look on MouseDown. Windows Forms raises Click before MouseUp, so by MouseUp
        ' SelectedIndex already reflects the click.
        pnlPollingTab.BackgroundImage = My.Resources.inactive_tab_down
    End Sub

    Private Sub pnlContentTab_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlContentTab.MouseDown, lblContent.MouseDown
        pnlContentTab.BackgroundImage = My.Resources.inactive_tab_down

    End Sub

    Private Sub pnlManageTab_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlManagerTab.MouseDown, lblManager.MouseDown
        pnlManagerTab.BackgroundImage = My.Resources.inactive_tab_down
    End Sub

    Private Sub pnlPollingTab_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPollingTab.MouseUp, lblPolling.MouseUp
        ' MouseUp restores the active image if this tab is selected, else the inactive one.
        If tcMain.SelectedIndex = 0 Then
            pnlPollingTab.BackgroundImage = My.Resources.active_tab
        Else
            pnlPollingTab.BackgroundImage = My.Resources.inactive_tab

        End If
    End Sub

    Private Sub pnlContentTab_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlContentTab.MouseUp, lblContent.MouseUp
        If tcMain.SelectedIndex = 1 Then
            pnlContentTab.BackgroundImage = My.Resources.active_tab
        Else
            pnlContentTab.BackgroundImage = My.Resources.inactive_tab
        End If

    End Sub

    Private Sub pnlManageTab_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlManagerTab.MouseUp, lblManager.MouseUp
        If tcMain.SelectedIndex = 2 Then
            pnlManagerTab.BackgroundImage = My.Resources.active_tab
        Else
            pnlManagerTab.BackgroundImage = My.Resources.inactive_tab
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Help button clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Help is passed to the child currently in front.
        _currentChildForm.DisplayHelp()
    End Sub

    Private Sub tmrUpdate_Tick(sender As Object, e As EventArgs) Handles tmrUpdate.Tick
        ' Disabled first, so the silent update check runs once; any failure is ignored.
        tmrUpdate.Enabled = False
        'Silently checking for updates
        Try
            frmUpdates.CheckForUpdates()
        Catch ex As Exception
            'do nothing if the updates fail.
        End Try
    End Sub

#End Region
End Class
