' The Manage tab's page: the course and session tree (CourseView) and what its commands do.
Imports System.IO
Imports System.Windows.Forms.Integration
Imports CYVIRO
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports TTParticipantEditor

''' <summary>
''' Commands reach this page in two ways: from the WPF tree, through the handlers CourseViewHost
''' wires to the oCourseView_ methods, and from the button panel. Every change to the repository
''' ends with UpdateDisplay, so the tree shows the change.
''' </summary>
Public Class frmCourseListView
    Inherits Form
    Implements iTTPhoenixChild

    Public Event CloseMe() Implements iTTPhoenixChild.CloseMe
    Public ReadOnly Property HasHelpLink As Boolean Implements iTTPhoenixChild.HasHelpLink
    Public ReadOnly Property HelpLink As String Implements iTTPhoenixChild.HelpLink
    Public ReadOnly Property HelpLinkText As String Implements iTTPhoenixChild.HelpLinkText
    Public Event ShowAltForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements iTTPhoenixChild.ShowAltForm
    Public Event ShowSubForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements iTTPhoenixChild.ShowSubForm
    Public Event StatusChange(ByVal StateType As iTTPhoenixChild.eTTStateType, ByVal StateText As String) Implements iTTPhoenixChild.StatusChange

    ''' <summary>The WPF tree (a CourseViewHost); Nothing where WPF cannot load (under Mono), and the page keeps its buttons.</summary>
    Private _host As Object
    Private ReadOnly pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}

    Public Sub New()
        Text = "DraleZa"
        FormBorderStyle = FormBorderStyle.None
        ' If the WPF tree cannot be built, the error is only logged and _host stays Nothing.
        ' UpdateDisplay then does nothing, and the page works through its buttons alone.
        Try
            CreateCourseView()
        Catch ex As Exception
            TTLog.LogMessage("frmCourseListView: " & ex.Message)
        End Try
        ' The buttons panel is added after the host, so it sits behind the host in z-order and
        ' docks first, taking the top edge. The Fill-docked tree gets the rest.
        Controls.Add(pnlButtons)
        AddButton("New course", AddressOf oCourseView_CreateCourseClicked)
        AddButton("Import sessions", AddressOf ImportSessionHandler)
        AddButton("Import participant list", AddressOf ImportParticipantListHandler)
        AddButton("Merge sessions", AddressOf MergeSessions)
    End Sub

    ''' <summary>
    ''' Because this code is kept out of New, CourseViewHost and the WPF types are resolved only
    ''' when this method is compiled, which happens inside New's Try. A load failure therefore lands
    ''' in that Catch.
    ''' </summary>
    Private Sub CreateCourseView()
        Dim oHost As New CourseViewHost(Me)
        Controls.Add(oHost.Host)
        ' _host is set last, so a failure while building or adding the host leaves it Nothing.
        _host = oHost
    End Sub

    ''' <summary>Redraws the tree (and selects the course, when given).</summary>
    Private Sub UpdateDisplay(Optional ByVal oCourse As TTCourseInfo = Nothing)
        If _host IsNot Nothing Then UpdateCourseView(oCourse)
    End Sub

    ''' <summary>
    ''' Called only when _host is set, and kept separate for the same reason as CreateCourseView.
    ''' Nothing redraws the whole tree, while a course refreshes just that course.
    ''' </summary>
    Private Sub UpdateCourseView(ByVal oCourse As TTCourseInfo)
        If oCourse Is Nothing Then DirectCast(_host, CourseViewHost).View.UpdateDisplay() Else DirectCast(_host, CourseViewHost).View.UpdateCourse(oCourse)
    End Sub

    Private Sub AddButton(ByVal sText As String, ByVal oAction As Action)
        Dim btn As New Button With {.Text = sText, .AutoSize = True}
        ' The lambda adapts the parameterless Action to the Click event's signature.
        AddHandler btn.Click, Sub() oAction()
        pnlButtons.Controls.Add(btn)
    End Sub

    Private Sub frmCourseListView_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Syncing on load makes session files already in the folder appear before the user acts.
        Sync()
    End Sub

    ''' <summary>Adds session files found in the session folder that the repository does not know yet, then redraws the tree.</summary>
    Public Sub Sync()
        FileIO.SyncFiles()
        UpdateDisplay()
    End Sub

#Region "iTTPhoenixChild"
    Public Function RequestClose() As Boolean Implements iTTPhoenixChild.RequestClose
        ' The page never blocks closing.
        Return True
    End Function

    Public Sub StateChange(ByVal stateChange As iTTPhoenixChild.eTTStateType) Implements iTTPhoenixChild.StateChange
    End Sub

    Public Sub ShowingAgain() Implements iTTPhoenixChild.ShowingAgain
        ' Redrawing here shows repository changes made while another page was in front.
        UpdateDisplay()
    End Sub

    Public Sub DisplayHelp() Implements iTTPhoenixChild.DisplayHelp
        TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.Manage_NothingSelected)
    End Sub
#End Region

#Region "Import"
    Public Sub ImportSessionHandler()
        Using oDialog As New OpenFileDialog With {.Multiselect = True, .Filter = "Sessions (*.tpzx;*.tpz;*.tkz)|*.tpzx;*.tpz;*.tkz"}
            ' Several files can be picked at once. The tree's own ImportSessions event ends in the
            ' same ImportSessions method.
            If oDialog.ShowDialog() = DialogResult.OK Then ImportSessions(oDialog.FileNames.ToList())
        End Using
    End Sub

    Friend Sub ImportSessions(ByVal oFiles As List(Of String))
        FileIO.ImportFiles(oFiles, True)
        UpdateDisplay()
    End Sub

    ''' <summary>A participant list file (.tplx) becomes a new course.</summary>
    Public Sub ImportParticipantListHandler()
        Using oDialog As New OpenFileDialog With {.Filter = "Participant lists (*.tplx)|*.tplx"}
            If oDialog.ShowDialog() = DialogResult.OK Then Common.OpenFileHandler(oDialog.FileName, False)
        End Using
    End Sub
#End Region

#Region "Courses"
    Friend Sub oCourseView_CreateCourseClicked()
        ' Opens the editor with no course. When the editor saves, it calls back
        ' ParticipantListSaved.
        g_frmMainNew.ShowParticipantEditor(Nothing, AddressOf ParticipantListSaved)
    End Sub

    ''' <summary>The participant editor hands back a saved list; a new one becomes a course.</summary>
    Private Sub ParticipantListSaved(ByVal bNewCourse As Boolean, ByVal oPList As TTParticipantList)
        Dim oCourse As TTCourse = Nothing
        ' Only a new list creates a course. After an edit, oCourse stays Nothing, so the whole
        ' tree is redrawn with no selection.
        If bNewCourse Then oCourse = Repository.CreateCourse(oPList)
        Repository.Update()
        UpdateDisplay(If(oCourse Is Nothing, Nothing, oCourse.Info))
    End Sub

    Friend Sub oCourseView_EditCourse(ByVal oCourse As TTCourseInfo)
        ' Courses marked IsSpecialCourse are ignored here without a message.
        If oCourse.IsSpecialCourse Then Return
        g_frmMainNew.ShowParticipantEditor(oCourse.OpenCourse, AddressOf ParticipantListSaved)
    End Sub

    Friend Sub oCourseView_ShowResultsView(ByVal oCourse As TTCourseInfo)
        g_frmMainNew.ShowResultsManager(oCourse.OpenCourse)
    End Sub

    ''' <summary>Removing a course: its sessions move to the automatic course, leave the repository, or go to the recycle bin.</summary>
    Friend Sub oCourseView_DeleteCourse(ByVal oCourse As TTCourseInfo)
        If oCourse.IsSpecialCourse Then Return
        Dim eAction As frmRemoveCourse.ERemoveCourseAction = frmRemoveCourse.ShowTTDialog()
        If eAction = frmRemoveCourse.ERemoveCourseAction.CANCELED Then Return
        ' Iterating a snapshot lets RemoveSession change oCourse.Sessions while the loop runs.
        For Each oInfo As TTSessionInfo In oCourse.Sessions.ToList()
            ' RemoveSession may return Nothing, and MOVE then skips that session. Any choice other
            ' than MOVE or DELETE only takes the session out of the course, leaving its file in
            ' place.
            Dim oSession As TTSession = oCourse.RemoveSession(oInfo)
            Select Case eAction
                Case frmRemoveCourse.ERemoveCourseAction.MOVE
                    If oSession IsNot Nothing Then Repository.Auto.AddSession(oSession)
                Case frmRemoveCourse.ERemoveCourseAction.DELETE
                    If File.Exists(oInfo.FilePath) Then Repository.RecycleFile(oInfo.FilePath)
            End Select
        Next
        ' The course leaves the list only after all its sessions are handled. The repository is
        ' then updated and marked dirty before the redraw.
        Repository.Courses.Remove(oCourse)
        Repository.Update()
        Repository.MakeDirty()
        UpdateDisplay()
    End Sub

    Friend Sub oCourseView_ExportCourse(ByVal oCourse As TTCourseInfo)
        Using oForm As New frmExportSession
            ' The dialog checks only its SelectedSession: the course's sessions are checked once it has listed them.
            AddHandler oForm.Shown, Sub() oForm.lvwSessions.Items.Cast(Of ListViewItem).Where(Function(i) DirectCast(i.Tag, TTSessionInfo).Course Is oCourse).ToList().ForEach(Sub(i) i.Checked = True)
            oForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>Asks where to save and writes the course with its sessions into one archive file (.tprx).</summary>
    Friend Sub oCourseView_ArchiveCourse(ByVal oCourse As TTCourseInfo)
        ' The suggested file name is the course name with unsafe characters handled by
        ' MakeFileNameSafe.
        Using oDialog As New SaveFileDialog With {.Title = My.Resources.Localization.SelectTPRXFile, .FileName = Common.MakeFileNameSafe(oCourse.Name),
                                                  .Filter = Common.DisplayString(My.Resources.Localization.GenericFileFilter, "Archive", "tprx")}
            If oDialog.ShowDialog() <> DialogResult.OK Then Return
            ' ArchiveCourse reports success as a Boolean, which picks the success or failure
            ' message.
            Dim bDone As Boolean = Repository.ArchiveCourse(oCourse, oDialog.FileName)
            TTMsgBox.ShowForm(If(bDone, My.Resources.Localization.ArchiveSuccess_0, My.Resources.Localization.ArchiveFailed), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End Using
    End Sub

    Private Sub MergeSessions()
        Using oForm As New frmMergeSessions
            oForm.Populate()
            ' The tree is redrawn only when the merge dialog returns OK.
            If oForm.ShowDialog() = DialogResult.OK Then UpdateDisplay()
        End Using
    End Sub
#End Region

#Region "Sessions"
    Friend Sub oCourseView_ShowReports(ByVal oInfo As TTSessionInfo)
        ' A TTSessionInfo whose Session is Nothing gets the repository's corrupted-session message
        ' instead of the reports view.
        If oInfo.Session Is Nothing Then
            Repository.DisplayCorruptedSessionMessage()
            Return
        End If
        g_frmMainNew.ShowReportsView(oInfo.Session, oInfo)
    End Sub

    Friend Sub oCourseView_EditSession(ByVal oInfo As TTSessionInfo)
        ' If the session could not be loaded, nothing happens and no message is shown.
        If oInfo.Session IsNot Nothing Then g_frmMainNew.ShowSessionEditor(oInfo.Session, oInfo.Course)
    End Sub

    ''' <summary>Removing a session takes it out of its course; Yes in the dialog also recycles its file.</summary>
    Friend Sub oCourseView_DeleteSession(ByVal oInfo As TTSessionInfo)
        Dim eResult As DialogResult
        Using oForm As New frmRemoveSession
            ' There are three outcomes: Cancel does nothing, Yes removes the session and recycles
            ' its file, and any other result only removes it from its course.
            eResult = oForm.ShowDialog()
        End Using
        If eResult = DialogResult.Cancel Then Return
        oInfo.Course.RemoveSession(oInfo)
        If eResult = DialogResult.Yes AndAlso File.Exists(oInfo.FilePath) Then Repository.RecycleFile(oInfo.FilePath)
        Repository.Update()
        Repository.MakeDirty()
        UpdateDisplay()
    End Sub

    Friend Sub oCourseView_ExportSession(ByVal oInfo As TTSessionInfo)
        Using oForm As New frmExportSession
            ' This preselects the clicked session in the export dialog.
            oForm.SelectedSession = oInfo
            oForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>Extracting saves the session's questions as a question list in the question-list folder.</summary>
    Friend Sub oCourseView_ExtractSession(ByVal oInfo As TTSessionInfo)
        If oInfo.Session Is Nothing Then Return
        ' If extraction returns Nothing, the method ends without a message.
        Dim oList As TTSession = oInfo.Session.ExtractQuestionList(Repository.WorkingQuestionListPath)
        If oList Is Nothing Then Return
        Dim sName As String = Common.MakeFileNameSafe(oInfo.Name)
        Dim sFile As String = Repository.QuestionListDirectory & sName & ".tpqx"
        Dim i As Integer = 1
        ' The loop picks the first free name. If "Quiz.tpqx" exists, it tries "Quiz (2).tpqx",
        ' then "Quiz (3).tpqx", and so on. There is never a "(1)", because i is raised before it
        ' is first used.
        While File.Exists(sFile)
            i += 1
            sFile = Repository.QuestionListDirectory & sName & " (" & i & ").tpqx"
        End While
        ' The list's name follows the chosen file, for example "Quiz (2)".
        oList.Name = Path.GetFileNameWithoutExtension(sFile)
        oList.FileName = sFile
        If Repository.SaveQuestionListFile(oList, sFile) Then
            TTMsgBox.ShowForm(Common.DisplayString("The questions were saved as the question list ""{1}"".", oList.Name), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End If
    End Sub

    ''' <summary>A new participant list from the participants of a session.</summary>
    Friend Sub oCourseView_CreateNewPList(ByVal oInfo As TTSessionInfo)
        If oInfo.Session Is Nothing Then Return
        ' The new list takes the session's name and copies four fields of each participant.
        Dim oList As New TTParticipantList()
        oList.Name = oInfo.Name
        ' A list keeps (and copies) only the fields it has headers for.
        oList.MergeHeaders(oInfo.Session.ParticipantList)
        For Each oPart As TTParticipant In oInfo.Session.Participants
            Dim oNew As TTParticipant = oList.AddParticipant()
            oNew.ID = oPart.ID
            oNew.FirstName = oPart.FirstName
            oNew.LastName = oPart.LastName
            oNew.Userinfo = oPart.Userinfo
        Next
        ' The course is created before the editor opens. Saving in the editor then calls
        ' ParticipantListSaved.
        g_frmMainNew.ShowParticipantEditor(Repository.CreateCourse(oList), AddressOf ParticipantListSaved)
    End Sub
#End Region
End Class

''' <summary>Hosts the WPF course tree on the page and hands its commands to the page.</summary>
Friend Class CourseViewHost
    Friend ReadOnly Host As New ElementHost With {.Dock = DockStyle.Fill}
    Friend ReadOnly View As New CourseView

    Public Sub New(ByVal oPage As frmCourseListView)
        Host.Child = View
        ' Each tree event is routed to the page's handler of matching name. The page keeps this
        ' host in _host, so the handlers live as long as the page.
        AddHandler View.ImportSessions, AddressOf oPage.ImportSessions
        AddHandler View.CreateCourseClicked, AddressOf oPage.oCourseView_CreateCourseClicked
        AddHandler View.EditCourse, AddressOf oPage.oCourseView_EditCourse
        AddHandler View.ShowResultsView, AddressOf oPage.oCourseView_ShowResultsView
        AddHandler View.DeleteCourse, AddressOf oPage.oCourseView_DeleteCourse
        AddHandler View.ExportCourse, AddressOf oPage.oCourseView_ExportCourse
        AddHandler View.ArchiveCourse, AddressOf oPage.oCourseView_ArchiveCourse
        AddHandler View.ShowReports, AddressOf oPage.oCourseView_ShowReports
        AddHandler View.EditSession, AddressOf oPage.oCourseView_EditSession
        AddHandler View.DeleteSession, AddressOf oPage.oCourseView_DeleteSession
        AddHandler View.ExportSession, AddressOf oPage.oCourseView_ExportSession
        AddHandler View.ExtractSession, AddressOf oPage.oCourseView_ExtractSession
        AddHandler View.CreateNewPList, AddressOf oPage.oCourseView_CreateNewPList
    End Sub
End Class
