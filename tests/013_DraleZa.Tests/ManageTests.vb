' Tests of the Manage tab (013): the course page's commands, the results manager and their dialogs.
Public Class ManageTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets a folder of its own under the temp path. xUnit builds a new instance
    ''' of the class for every Fact, and the 32 hex digits of the "N" format keep concurrent or
    ''' leftover folders from colliding. UseProgramFolder creates the folder and Dispose deletes it.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "manage013_" & Guid.NewGuid().ToString("N"))
    ''' <summary>What a person does in each dialog, by its type; a dialog with no answer here is closed.</summary>
    Private ReadOnly _answers As New Dictionary(Of Type, Action(Of Form))
    ''' <summary>
    ''' Modal dialogs already given their answer. Application.Idle fires again and again while a
    ''' dialog waits, so without this list the same answer would be queued on each idle pass, for
    ''' example a second OK click on a dialog that is already closing.
    ''' </summary>
    Private ReadOnly _seen As New List(Of Form)

    ''' <summary>
    ''' The order matters here. Repository and settings are pointed at this instance's folder first.
    ''' Response devices are built only when no source is left over from an earlier test or main
    ''' window. The Idle hook is added last, so any dialog the code under test opens is answered
    ''' from _answers.
    ''' </summary>
    Public Sub New()
        UseProgramFolder(_dir)
        If ResponseDevices.m_oResponseSource Is Nothing Then ResponseDevices.Initialize()
        ' A modal dialog runs its own message loop, which raises Application.Idle whenever its
        ' queue empties. That is how AnswerDialogs gets to run while ShowDialog is still blocking
        ' the test's call.
        AddHandler Application.Idle, AddressOf AnswerDialogs
    End Sub

    ''' <summary>
    ''' The Idle handler is removed first, so this instance's answers cannot reach a later test's
    ''' dialogs. Any failure deleting the folder, such as a file still held open, is swallowed so
    ''' that cleanup never fails the test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf AnswerDialogs
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The forms are copied with ToList before looping, because closing a form while enumerating
    ''' Application.OpenForms would change the collection. Non-modal forms and dialogs seen before
    ''' are skipped.
    ''' </summary>
    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse _seen.Contains(f) Then Continue For
            _seen.Add(f)
            Dim oAnswer As Action(Of Form) = Nothing
            ' The answer is looked up by the form's exact runtime type, so an answer registered
            ' for a base class will not match a derived dialog. Closing a modal form that has no
            ' answer makes its ShowDialog return DialogResult.Cancel.
            If Not _answers.TryGetValue(f.GetType(), oAnswer) Then oAnswer = Sub(x) x.Close()
            ' BeginInvoke posts the answer to the dialog's message queue instead of running it
            ' inside the Idle event. Clicks and closes therefore happen from within the dialog's
            ' own modal loop, once the handler has returned.
            f.BeginInvoke(Sub() oAnswer(f))
        Next
    End Sub

    ''' <summary>
    ''' Builds a one-question session whose name gets six hex characters of a new GUID, e.g. "Week 1
    ''' 3fa2b9", so names in a run do not clash. The file name is joined with backslashes, and any
    ''' forward slashes in _dir are turned into backslashes too. The save is asserted, so a failure
    ''' shows up here rather than later. The session is not added to any course; callers do that.
    ''' </summary>
    Private Function NewSession(ByVal sName As String, Optional ByVal oList As TTParticipantList = Nothing) As TTSession
        Dim oSession As New TTSession(TTSessionType.DraleZa)
        oSession.AddQuestion(TTQuestionType.SingleResponse).Text = "Capital?"
        oSession.Name = sName & " " & Guid.NewGuid().ToString("N").Substring(0, 6)
        If oList IsNot Nothing Then oSession.ApplyParticipantList(oList, Nothing)
        oSession.FileName = _dir.Replace("/", "\") & "\" & oSession.Name & ".tpzx"
        Assert.True(Repository.SaveSessionFile(oSession, Nothing, oSession.FileName, False))
        Return oSession
    End Function

    ''' <summary>
    ''' Each name becomes a participant that has a fresh GUID as its ID and a first name only, under
    ''' the single FIRST_NAME header. Calling it with no names gives a course with no participants.
    ''' </summary>
    Private Function NewCourse(ParamArray ByVal sNames As String()) As TTCourse
        Dim oList As New TTParticipantList()
        oList.Name = "Course " & Guid.NewGuid().ToString("N").Substring(0, 6)
        oList.AddHeader(TTParticipantList.FIRST_NAME)
        For Each sName In sNames
            Dim oPart As TTParticipant = oList.AddParticipant()
            oPart.ID = Guid.NewGuid().ToString()
            oPart.FirstName = sName
        Next
        Return Repository.CreateCourse(oList, False)
    End Function

    <Fact>
    Public Sub DeleteCourse_MovesItsSessionsToTheAutomaticCourse()
        Dim oCourse As TTCourse = NewCourse("Ann")
        Dim oInfo As TTSessionInfo = oCourse.Info.AddSession(NewSession("Week 1"))
        ' The answer is registered before the call, because the dialog opens modally inside that
        ' call and is answered while it waits.
        _answers(GetType(frmRemoveCourse)) = Sub(f) DirectCast(f, frmRemoveCourse).btnOk.PerformClick()
        Using oPage As New frmCourseListView
            oPage.oCourseView_DeleteCourse(oCourse.Info)
        End Using
        Assert.DoesNotContain(oCourse.Info, Repository.Courses)
        ' The session is looked for in the automatic course by RepositoryID, not by the info
        ' object added to the deleted course.
        Assert.Contains(Repository.Auto.Sessions, Function(s) s.RepositoryID = oInfo.RepositoryID)
    End Sub

    <Fact>
    Public Sub DeleteSession_DeleteChosen_RemovesTheFileToo()
        Dim oSession As TTSession = NewSession("Doomed")
        Dim oInfo As TTSessionInfo = Repository.Auto.AddSession(oSession)
        ' Choosing the delete option before OK is what makes the file itself go, not only its
        ' entry in the automatic course.
        _answers(GetType(frmRemoveSession)) = Sub(f)
                                                   DirectCast(f, frmRemoveSession).optDeleteSession.Checked = True
                                                   DirectCast(f, frmRemoveSession).btnOk.PerformClick()
                                               End Sub
        Using oPage As New frmCourseListView
            oPage.oCourseView_DeleteSession(oInfo)
        End Using
        Assert.DoesNotContain(oInfo, Repository.Auto.Sessions)
        Assert.False(File.Exists(oSession.FileName))
    End Sub

    <Fact>
    Public Sub ExportCourse_WritesEachSessionUnderTheCourseFolder()
        Dim oCourse As TTCourse = NewCourse("Ann")
        Dim oSession As TTSession = NewSession("Week 2")
        oCourse.Info.AddSession(oSession)
        _answers(GetType(frmExportSession)) = Sub(f)
                                                   ' The export is pointed at this test's folder, so
                                                   ' the expected path below is _dir, then the course
                                                   ' name, then the session name plus ".tpzx". Close
                                                   ' ends the dialog's modal loop whatever Export did
                                                   ' to it.
                                                   DirectCast(f, frmExportSession).txtOutputDirectory.Text = _dir
                                                   DirectCast(f, frmExportSession).btnExport.PerformClick()
                                                   f.Close()
                                               End Sub
        Using oPage As New frmCourseListView
            oPage.oCourseView_ExportCourse(oCourse.Info)
        End Using
        Assert.True(File.Exists(Path.Combine(_dir, oCourse.Name, oSession.Name & ".tpzx")))
    End Sub

    <Fact>
    Public Sub ExportSession_FileGoneMeanwhile_RetryAsksAgainUntilCancelled()
        Dim oSession As TTSession = NewSession("Gone")
        Dim oInfo As TTSessionInfo = Repository.Auto.AddSession(oSession)
        Dim nAsked As Integer = 0
        _answers(GetType(frmExportSession)) = Sub(f)
                                                   ' The source file is removed and checkfile is called
                                                   ' before Export is clicked, so the session info sees
                                                   ' the file as gone when the export runs.
                                                   File.Delete(oSession.FileName)
                                                   oInfo.checkfile()
                                                   DirectCast(f, frmExportSession).txtOutputDirectory.Text = _dir
                                                   DirectCast(f, frmExportSession).btnExport.PerformClick()
                                                   f.Close()
                                               End Sub
        _answers(GetType(frmRetryDialog)) = Sub(f)
                                                 nAsked += 1
                                                 ' On the first ask nAsked becomes 1 and the answer
                                                 ' is Retry; on the second it becomes 2 and the
                                                 ' answer is Cancel, which is why exactly 2 asks are
                                                 ' expected. Setting DialogResult on a modal form
                                                 ' closes it and returns that value from ShowDialog.
                                                 f.DialogResult = If(nAsked = 1, DialogResult.Retry, DialogResult.Cancel)
                                             End Sub
        Using oPage As New frmCourseListView
            oPage.oCourseView_ExportSession(oInfo)
        End Using
        Assert.Equal(2, nAsked)
        ' The only .tpzx file this test wrote into _dir was deleted above, so any file found at
        ' any depth could only have come from the export.
        Assert.Empty(Directory.GetFiles(_dir, "*.tpzx", SearchOption.AllDirectories))
    End Sub

    ''' <summary>
    ''' The form is shown before the course is loaded into it, and callers dispose it with Using.
    ''' </summary>
    Private Function ShowResults(ByVal oCourse As TTCourse) As frmResultsManager
        Dim oForm As New frmResultsManager
        oForm.Show()
        oForm.ShowCourse(oCourse)
        Return oForm
    End Function

    ''' <summary>
    ''' Only rows tagged with a TTParticipant are searched, so section rows are skipped. Single
    ''' throws when no participant, or more than one, has that first name, which is why the tests
    ''' give each participant a distinct name.
    ''' </summary>
    Private Shared Function RowOf(ByVal oForm As frmResultsManager, ByVal sName As String) As DataGridViewRow
        Return oForm.oRMGrid.Rows.Cast(Of DataGridViewRow).Single(Function(r) TypeOf r.Tag Is TTParticipant AndAlso DirectCast(r.Tag, TTParticipant).FirstName = sName)
    End Function

    <Fact>
    Public Sub ResultsManager_TypedPointsAndAttendanceOverrideTheEntry()
        Dim oCourse As TTCourse = NewCourse("Ann")
        ' With one session in the course, the grid names that session's score column s1 and its
        ' attendance column sa1.
        oCourse.Info.AddManual("Quiz", "", 10, 2, Now)
        Using oForm As frmResultsManager = ShowResults(oCourse)
            Dim oRow As DataGridViewRow = RowOf(oForm, "Ann")
            oRow.Cells("s1").Value = 7.0
            oRow.Cells("sa1").Value = 1.0
            ' The score cell's Tag holds the grade entry that is edited through the grid. The
            ' total expected below is 7 points plus 1 attendance point, which is 8.
            Dim ge As TTGradeEntry = DirectCast(oRow.Cells("s1").Tag, TTGradeEntry)
            Assert.Equal(7.0, ge.Score)
            Assert.Equal(1.0, ge.ParticipationPoints)
            Assert.Equal(8.0, CDbl(oRow.Cells("colTotal").Value))
        End Using
    End Sub

    <Fact>
    Public Sub ResultsManager_AddManualSession_KeepsPointsAndAttendanceAsTyped()
        Dim oCourse As TTCourse = NewCourse("Ann")
        _answers(GetType(frmAddManualSession)) = Sub(f)
                                                      ' The dialog's boxes are found by layout: the
                                                      ' NumericUpDowns of its single TableLayoutPanel, in
                                                      ' control order. The first sets points and the
                                                      ' second attendance, as the asserts on Points 10 and
                                                      ' ParticipationPoints 2 show. If the layout changes,
                                                      ' this lookup throws.
                                                      Dim oBoxes = f.Controls.OfType(Of TableLayoutPanel).Single().Controls.OfType(Of NumericUpDown).ToList()
                                                      oBoxes(0).Value = 10
                                                      oBoxes(1).Value = 2
                                                      f.AcceptButton.PerformClick()
                                                  End Sub
        Using oForm As frmResultsManager = ShowResults(oCourse)
            oForm.AddManualColumnToolStripMenuItem.PerformClick()
        End Using
        Dim oMeta As TTSessionMetaData = oCourse.Sessions.Single()
        Assert.Equal(10.0, oMeta.Points)
        Assert.Equal(2.0, oMeta.ParticipationPoints)
    End Sub

    <Fact>
    Public Sub ResultsManager_BenchmarkAndPerformanceScale_MarkEachParticipant()
        Dim oCourse As TTCourse = NewCourse("Ann", "Bob")
        ' Out of 10 points, Ann's 9 is 90% and Bob's 5 is 50%. Against a benchmark of 70 that
        ' gives +20.00% and -20.00%, the differences in percentage points that are asserted.
        oCourse.Info.AddManual("Quiz", "", 10, 0, Now)
        _answers(GetType(frmPerformanceScale)) = Sub(f) DirectCast(f, frmPerformanceScale).btnOk.PerformClick()
        Using oForm As frmResultsManager = ShowResults(oCourse)
            RowOf(oForm, "Ann").Cells("s1").Value = 9.0
            RowOf(oForm, "Bob").Cells("s1").Value = 5.0
            oForm.oRMPane.txtBenchmark.Text = "70"
            ' The benchmark text is typed with no real focus change, so the protected OnLostFocus
            ' is called through reflection. This raises LostFocus, and the course then holds the
            ' 70 that is asserted.
            GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oForm.oRMPane.txtBenchmark, {EventArgs.Empty})
            ' The performance scale dialog is accepted with OK as it opens. The asserts then
            ' expect 6 ranges, with Ann at 90% marked A and Bob at 50% marked F.
            oForm.oRMPane.btnPerformanceScale.PerformClick()
            Assert.Equal(70.0, oCourse.Benchmark)
            Assert.Equal(6, oCourse.Ranges.Count)
            Assert.Equal("+20.00%", RowOf(oForm, "Ann").Cells("colBenchmark").Value)
            Assert.Equal("-20.00%", RowOf(oForm, "Bob").Cells("colBenchmark").Value)
            Assert.Equal("A", RowOf(oForm, "Ann").Cells("colIndex").Value)
            Assert.Equal("F", RowOf(oForm, "Bob").Cells("colIndex").Value)
        End Using
    End Sub

    <Fact>
    Public Sub ResultsManager_ShowRemovedTickedWithNoRowShown_ShowsTheRemovedList()
        ' A course with no participants, so the grid shows no participant row.
        Dim oCourse As TTCourse = NewCourse()
        ' The shared setting is set to False both before and after the test, so ticking the box
        ' here does not carry into later tests.
        Common.g_oSettings.ShowRemovedList = False
        Using oForm As frmResultsManager = ShowResults(oCourse)
            ' With no row shown nothing is selected (Mono selects the hidden section row, so the selection is cleared here).
            oForm.oRMGrid.ClearSelection()
            oForm.chkRemoved.Checked = True
            Assert.True(oForm.btnDeleteAll.Visible)
        End Using
        Common.g_oSettings.ShowRemovedList = False
    End Sub

    ''' <summary>The main window (never shown) that the page hands its pages to: one per process, as in the program.</summary>
    Private Shared Function MainWindow() As frmMain
        ' Constructing frmMain is what sets Common.g_frmMainNew, and the window is reached through
        ' that global rather than through the local. The window is never shown, and it is built
        ' only once per process.
        If Common.g_frmMainNew Is Nothing Then
            ' Its start makes the response source again (001's tables take one build per process).
            DropResponseSource()
            Dim oMain As New frmMain
        End If
        Return Common.g_frmMainNew
    End Function

    <Fact>
    Public Sub DoubleClick_CourseOpensResults_SessionOpensReports()
        Dim oCourse As TTCourse = NewCourse("Ann")
        Dim oInfo As TTSessionInfo = oCourse.Info.AddSession(NewSession("Week 3"))
        Dim oMain As frmMain = MainWindow()
        Using oPage As New frmCourseListView
            oPage.oCourseView_ShowResultsView(oCourse.Info)
            ' The page hands the results manager to the main window, so it is found as the single
            ' frmResultsManager in tpDataManager.
            Dim oResults As frmResultsManager = oMain.tpDataManager.Controls.OfType(Of frmResultsManager).Single()
            Assert.Equal(oCourse.Name, oResults.lblCourse.Text)
            oPage.oCourseView_ShowReports(oInfo)
            ' The report is checked for "Capital?", the question that NewSession puts in every
            ' session.
            Assert.Contains("Capital?", oMain.tpDataManager.Controls.OfType(Of frmReportsViewer).Single().ucTTReports.ReportHTML)
        End Using
    End Sub

    <Fact>
    Public Sub CreateParticipantList_FromASession_MakesACourseOfItsParticipants()
        Dim oList As New TTParticipantList()
        oList.AddHeader(TTParticipantList.FIRST_NAME)
        Dim oPart As TTParticipant = oList.AddParticipant()
        oPart.ID = "P1"
        oPart.FirstName = "Cleo"
        Dim oSession As TTSession = NewSession("Roster", oList)
        Dim oInfo As TTSessionInfo = Repository.Auto.AddSession(oSession)
        Dim nBefore As Integer = Repository.Courses.Count
        ' This makes sure the one main window exists before the page runs, even though the test
        ' reads nothing from it.
        Dim oMain As frmMain = MainWindow()
        Using oPage As New frmCourseListView
            oPage.oCourseView_CreateNewPList(oInfo)
        End Using
        Assert.Equal(nBefore + 1, Repository.Courses.Count)
        Assert.Equal("Cleo", Repository.Courses.Last().OpenCourse.MasterList.Participants.Single().FirstName)
    End Sub

    ''' <summary>Types the file name into the (Mono) save dialog and clicks Save.</summary>
    Private Sub AnswerSaveAs(ByVal sFile As String)
        ' The answer is registered under the nested non-public DialogForm type that hosts
        ' CommonDialog. The owner field of that form leads to the FileDialog, where the file name
        ' box is filled and the open/save button is clicked.
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        _answers(GetType(CommonDialog).GetNestedType("DialogForm", Reflection.BindingFlags.NonPublic)) =
            Sub(f)
                Dim oDialog As Object = f.GetType().GetField("owner", flags).GetValue(f)
                DirectCast(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(oDialog), Control).Text = sFile
                DirectCast(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(oDialog), Button).PerformClick()
            End Sub
        ' A do-nothing answer marks the CSV export dialog as seen without closing it, unlike the
        ' default for unanswered dialogs.
        _answers(GetType(frmExportToCSV)) = Sub(f) Return
    End Sub

    <Fact>
    Public Sub ResultsManager_OverviewExport_WritesTheGridAsCsv()
        Dim oCourse As TTCourse = NewCourse("Ann", "Bob")
        oCourse.Info.AddManual("Quiz 9", "", 10, 0, Now)
        Dim sFile As String = Path.Combine(_dir, "overview.csv")
        AnswerSaveAs(sFile)
        Using oForm As frmResultsManager = ShowResults(oCourse)
            ' Only Bob is given a score; 4 out of 10 is why his row ends in "40.00%".
            RowOf(oForm, "Bob").Cells("s1").Value = 4.0
            oForm.OverviewToolStripMenuItem.PerformClick()
        End Using
        Dim sLines As String() = File.ReadAllLines(sFile)
        ' The CSV fields are quoted, so the first line is the course name in double quotes, and
        ' the header row starts with "Name".
        Assert.Equal("""" & oCourse.Name & """", sLines(0))
        Assert.Contains(sLines, Function(l) l.StartsWith("""Name"","))
        Assert.Contains(sLines, Function(l) l.StartsWith("""Bob"",""4""") AndAlso l.EndsWith("""40.00%"""))
    End Sub

    <Fact>
    Public Sub MergeSessions_OfOneCourse_PromptFilesTheResultUnderTheCourse()
        Dim oCourse As TTCourse = NewCourse("Ann")
        ' Both sessions share the course's master list and are filed under the course, which is
        ' what makes the merge prompt offer to file the result under that course.
        Dim oInfos = {"Part A", "Part B"}.Select(Function(n) oCourse.Info.AddSession(NewSession(n, oCourse.MasterList))).ToList()
        Dim sFile As String = Path.Combine(_dir, "merged.tpzx")
        Dim bAsked As Boolean = False
        AnswerSaveAs(sFile)
        _answers(GetType(frmMergeSessions)) = Sub(f)
                                                   For Each oItem As ListViewItem In DirectCast(f, frmMergeSessions).lstvSessions.Items
                                                       ' Only the two sessions made here are ticked, and
                                                       ' any other sessions the list shows are unticked.
                                                       oItem.Checked = oInfos.Contains(DirectCast(oItem.Tag, TTSessionInfo))
                                                   Next
                                                   DirectCast(f, frmMergeSessions).optParticipant.Checked = True
                                                   DirectCast(f, frmMergeSessions).btnMerge.PerformClick()
                                                   ' The merge may already have closed the dialog, so
                                                   ' it is closed here only if it is still open.
                                                   If f.Visible Then f.Close()
                                               End Sub
        _answers(GetType(frmMergePrompt)) = Sub(f)
                                                 bAsked = True
                                                 ' Answering Yes files the merged result under the
                                                 ' course, and the test looks it up there by its file
                                                 ' path.
                                                 f.DialogResult = DialogResult.Yes
                                             End Sub
        Using oPage As New frmCourseListView
            oPage.Show()
            ' The page is shown so its controls exist. The merge command is reached as the button
            ' with that text in the page's single FlowLayoutPanel, and that lookup throws if the
            ' text changes.
            oPage.Controls.OfType(Of FlowLayoutPanel).Single().Controls.Cast(Of Button).Single(Function(b) b.Text = "Merge sessions").PerformClick()
        End Using
        Assert.True(bAsked)
        Assert.True(File.Exists(sFile))
        Dim oMerged As TTSessionInfo = oCourse.Info.Sessions.Single(Function(s) s.FilePath = sFile)
        Assert.False(oMerged.Session.Merged)
        ' Each of the two sessions brings its one question, so the merged session has 2.
        Assert.Equal(2, oMerged.Session.QuestionCount)
    End Sub

    <Fact>
    Public Sub MergeSessions_SaveCancelledThenMergedAgain_KeepsTheImagesAndNoTempCopy()
        Dim oSessions = {"Part A", "Part B"}.Select(Function(n) NewSession(n)).ToList()
        ' Only session A has a working directory, given with a trailing separator, and its images
        ' folder holds the file that must survive into the merged session.
        oSessions(0).WorkingDirectory = Path.Combine(_dir, "work A") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Path.Combine(_dir, "work A", "images"))
        File.WriteAllText(Path.Combine(_dir, "work A", "images", "pic.png"), "png")
        Dim oInfos = oSessions.Select(Function(o) Repository.Auto.AddSession(o)).ToList()
        Dim sFile As String = Path.Combine(_dir, "merged again.tpzx")
        Dim sTempPaths As New List(Of String)
        AnswerSaveAs(sFile)
        ' The real save answer is captured before its entry is replaced. Without this, the wrapper
        ' below would find itself in the dictionary instead of the save answer.
        Dim oSave As Action(Of Form) = _answers(GetType(CommonDialog).GetNestedType("DialogForm", Reflection.BindingFlags.NonPublic))
        Dim nSaves As Integer = 0
        _answers(GetType(CommonDialog).GetNestedType("DialogForm", Reflection.BindingFlags.NonPublic)) = Sub(f)
                                                                                                              nSaves += 1
                                                                                                              ' The first save dialog is closed, which cancels it,
                                                                                                              ' and the second gets the real answer. That makes 2
                                                                                                              ' save dialogs in all, as asserted.
                                                                                                              If nSaves = 1 Then f.Close() Else oSave(f)
                                                                                                          End Sub
        _answers(GetType(frmMergeSessions)) = Sub(f)
                                                   For Each oItem As ListViewItem In DirectCast(f, frmMergeSessions).lstvSessions.Items
                                                       oItem.Checked = oInfos.Contains(DirectCast(oItem.Tag, TTSessionInfo))
                                                   Next
                                                   DirectCast(f, frmMergeSessions).optQuestion.Checked = True
                                                   For n As Integer = 1 To 2
                                                       DirectCast(f, frmMergeSessions).btnMerge.PerformClick()
                                                       ' _tempPath is read after each Merge click, so the
                                                       ' temp folders of both the cancelled attempt and the
                                                       ' saved one are checked below.
                                                       sTempPaths.Add(CStr(GetType(frmMergeSessions).GetField("_tempPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                                   Next
                                                   If f.Visible Then f.Close()
                                               End Sub
        Using oPage As New frmCourseListView
            oPage.Show()
            oPage.Controls.OfType(Of FlowLayoutPanel).Single().Controls.Cast(Of Button).Single(Function(b) b.Text = "Merge sessions").PerformClick()
        End Using
        Assert.Equal(2, nSaves)
        ' These sessions belong to no course, so the result is looked for in Repository.Merged by
        ' its file path.
        Dim oMerged As TTSessionInfo = Repository.Merged.Sessions.Single(Function(s) s.FilePath = sFile)
        Assert.True(File.Exists(Path.Combine(oMerged.Session.WorkingDirectory, "images", "pic.png")))
        Assert.All(sTempPaths, Sub(sTemp) Assert.False(Directory.Exists(sTemp)))
    End Sub
    <Fact>
    Public Sub ResultsManager_ExportSessionByScheme_WritesTheSchemeFile()
        Dim oCourse As TTCourse = NewCourse("Ann")
        Dim oInfo As TTSessionInfo = oCourse.Info.AddSession(NewSession("Week 5", oCourse.MasterList))
        Directory.CreateDirectory(Repository.SchemesDirectory)
        Dim sScheme As String = Path.Combine(Repository.SchemesDirectory, "manage-test.tpex")
        ' The scheme file has a constant header column "Who" and one TotalPointsPossible column,
        ' so the exported file must start with "Who".
        File.WriteAllText(sScheme, "<scheme version='1.2'><export include='true'><guid>55555555555555555555555555555555</guid>" &
                          "<delimiter>,</delimiter><extension>csv</extension><headercolumns><column type='ConstantString' value='Who'/></headercolumns>" &
                          "<columns><column type='TotalPointsPossible'/></columns></export></scheme>")
        Dim sFile As String = Path.Combine(_dir, "scheme.csv")
        AnswerSaveAs(sFile)
        _answers(GetType(frmExportSessionByScheme)) = Sub(f)
                                                           DirectCast(f, frmExportSessionByScheme).btnExport.PerformClick()
                                                           If f.Visible Then f.Close()
                                                       End Sub
        Using oForm As frmResultsManager = ShowResults(oCourse)
            oForm.SelectSession(oInfo.RepositoryID, False)
            oForm.SessionToolStripMenuItem.PerformClick()
        End Using
        ' The scheme file is removed before the assert, so it is gone from the schemes folder even
        ' when the assert fails.
        File.Delete(sScheme)
        Assert.StartsWith("Who", File.ReadAllText(sFile))
    End Sub

    <Fact>
    Public Sub ResultsManager_DatawiseExportAgainAfterAFailedWrite_HeadersOnce()
        Dim oCourse As TTCourse = NewCourse("Ann")
        Dim oSession As TTSession = NewSession("Week 6", oCourse.MasterList)
        ' NewSession already saved the file without this entry, so the session is saved again for
        ' the file to carry it.
        oSession.QuestionListSource("testid") = "T6"
        Assert.True(Repository.SaveSessionFile(oSession, Nothing, oSession.FileName, False))
        Dim oInfo As TTSessionInfo = oCourse.Info.AddSession(oSession)
        Directory.CreateDirectory(Repository.SchemesDirectory)
        Dim sScheme As String = Path.Combine(Repository.SchemesDirectory, "datawise-test.tpex")
        File.WriteAllText(sScheme, "<scheme version='1.2'><export include='true'><guid>C9677E09AD72445497B62C96451B33FC</guid>" &
                          "<extension>csv</extension><hardcoded>true</hardcoded></export></scheme>")
        Dim sFile As String = Path.Combine(_dir, "datawise.csv")
        ' The first file can't be written (/proc takes no new files); Export is clicked again for the second.
        AnswerSaveAs("/proc/datawise.csv")
        _answers(GetType(frmExportSessionByScheme)) = Sub(f)
                                                           DirectCast(f, frmExportSessionByScheme).btnExport.PerformClick()
                                                           ' The save answer is swapped while this answer runs.
                                                           ' Each save dialog is looked up only when it
                                                           ' appears, so the second Export's dialog gets the
                                                           ' writable path.
                                                           AnswerSaveAs(sFile)
                                                           DirectCast(f, frmExportSessionByScheme).btnExport.PerformClick()
                                                           If f.Visible Then f.Close()
                                                       End Sub
        Using oForm As frmResultsManager = ShowResults(oCourse)
            oForm.SelectSession(oInfo.RepositoryID, False)
            oForm.SessionToolStripMenuItem.PerformClick()
        End Using
        File.Delete(sScheme)
        ' The header row is expected as the third line of the output, once, even though the first
        ' Export failed.
        Assert.Equal("First Name,Last Name,ID,Q1", File.ReadAllLines(sFile)(2))
    End Sub

    <Fact>
    Public Sub ResultsManager_OtherSchemeAfterAFailedDatawiseExport_RowsEndPlain()
        Dim oCourse As TTCourse = NewCourse("Ann")
        Dim oSession As TTSession = NewSession("Week 7", oCourse.MasterList)
        oSession.QuestionListSource("testid") = "T7"
        Assert.True(Repository.SaveSessionFile(oSession, Nothing, oSession.FileName, False))
        Dim oInfo As TTSessionInfo = oCourse.Info.AddSession(oSession)
        Directory.CreateDirectory(Repository.SchemesDirectory)
        ' Datawise needs every field, and Ann has no last name: its export fails.
        Dim sSchemes As String() = {Path.Combine(Repository.SchemesDirectory, "a-datawise.tpex"), Path.Combine(Repository.SchemesDirectory, "b-points.tpex")}
        File.WriteAllText(sSchemes(0), "<scheme version='1.2'><export include='true'><guid>C9677E09AD72445497B62C96451B33FC</guid>" &
                          "<allexportfieldsrequired>true</allexportfieldsrequired><extension>csv</extension><hardcoded>true</hardcoded></export></scheme>")
        File.WriteAllText(sSchemes(1), "<scheme version='1.2'><export include='true'><guid>77777777777777777777777777777777</guid>" &
                          "<delimiter>,</delimiter><extension>csv</extension><columns><column type='TotalPointsPossible'/></columns></export></scheme>")
        Dim sFile As String = Path.Combine(_dir, "points.csv")
        AnswerSaveAs(sFile)
        _answers(GetType(frmExportSessionByScheme)) = Sub(f)
                                                           Dim oDialog = DirectCast(f, frmExportSessionByScheme)
                                                           ' The scheme items are read late-bound by their
                                                           ' Name, and Single throws unless exactly one scheme
                                                           ' has that name.
                                                           oDialog.cboExportScheme.SelectedItem = oDialog.cboExportScheme.Items.Cast(Of Object).Single(Function(o) o.Name = "a-datawise")
                                                           oDialog.btnExport.PerformClick()
                                                           oDialog.cboExportScheme.SelectedItem = oDialog.cboExportScheme.Items.Cast(Of Object).Single(Function(o) o.Name = "b-points")
                                                           oDialog.btnExport.PerformClick()
                                                           If f.Visible Then f.Close()
                                                       End Sub
        Using oForm As frmResultsManager = ShowResults(oCourse)
            oForm.SelectSession(oInfo.RepositoryID, False)
            oForm.SessionToolStripMenuItem.PerformClick()
        End Using
        Array.ForEach(sSchemes, AddressOf File.Delete)
        ' The points export comes after a failed datawise export on the same dialog, and its file
        ' must hold no run of three commas.
        Assert.DoesNotContain(",,,", File.ReadAllText(sFile))
    End Sub

    ''' <summary>Answers the import prompt with the button of that text, noting the prompt's text; the summary's rows are kept.</summary>
    Private Function AnswerImport(ByVal sChoice As String, ByVal oPrompts As List(Of String)) As List(Of String)
        ' The rows list is filled only when the summary dialog appears during the import, so
        ' callers read it after the import has run. Prompt texts go into the list the caller
        ' passes in.
        Dim oRows As New List(Of String)
        _answers(GetType(frmSessionImport)) = Sub(f)
                                                   oPrompts.Add(f.Controls.OfType(Of Label).Single().Text)
                                                   ' The choice is the button whose text matches
                                                   ' exactly, in the prompt's single FlowLayoutPanel.
                                                   f.Controls.OfType(Of FlowLayoutPanel).Single().Controls.Cast(Of Button).Single(Function(b) b.Text = sChoice).PerformClick()
                                               End Sub
        _answers(GetType(frmSessionImportSummary)) = Sub(f)
                                                          ' The second column of each summary row holds the
                                                          ' outcome, e.g. "Skipped".
                                                          oRows.AddRange(DirectCast(f, frmSessionImportSummary).lstvSummary.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                                                          f.Close()
                                                      End Sub
        Return oRows
    End Function

    <Fact>
    Public Sub ImportSessions_SettingLeave_FilesTheSessionWhereItIs()
        Dim oSession As TTSession = NewSession("Leave")
        Common.g_oSettings.DefaultImportAction = TCSettings.ImportAction.Leave
        Dim oPrompts As New List(Of String)
        Dim oRows As List(Of String) = AnswerImport("Skip", oPrompts)
        Using oPage As New frmCourseListView
            oPage.ImportSessions(New List(Of String) From {oSession.FileName})
        End Using
        ' Under the Leave setting no prompt is shown, the file stays where it is, and the session
        ' is recorded with that path.
        Assert.Empty(oPrompts)
        Assert.True(File.Exists(oSession.FileName))
        Assert.Equal(oSession.FileName, Repository.Auto.Sessions.Single(Function(s) s.RepositoryID = oSession.RepositoryID).FilePath)
        Assert.Single(oRows)
    End Sub

    <Fact>
    Public Sub ImportSessions_SettingPrompt_SkipRecordsTheFileUnderNoCourse()
        Dim oSession As TTSession = NewSession("Asked")
        Common.g_oSettings.DefaultImportAction = TCSettings.ImportAction.Prompt
        Dim oPrompts As New List(Of String)
        Dim oRows As List(Of String) = AnswerImport("Skip", oPrompts)
        Using oPage As New frmCourseListView
            oPage.ImportSessions(New List(Of String) From {oSession.FileName})
        End Using
        Assert.Contains("outside the session folder", oPrompts.Single())
        Assert.Null(Repository.FindSessionInfoByRepositoryID(oSession.RepositoryID))
        ' A skipped file is still known to the repository by its path, but with an empty
        ' RepositoryID, and no session info exists for it.
        Assert.Equal(Guid.Empty, Repository.FindRepositoryFileByPath(oSession.FileName).RepositoryID)
        Assert.Equal({"Skipped"}, oRows)
    End Sub

    <Fact>
    Public Sub ImportSessions_SameFileAgain_AskedAsDuplicate_SkipKeepsOneSession()
        Dim oSession As TTSession = NewSession("Twice")
        Common.g_oSettings.DefaultImportAction = TCSettings.ImportAction.Leave
        Dim oPrompts As New List(Of String)
        Dim oRows As List(Of String) = AnswerImport("Skip", oPrompts)
        Using oPage As New frmCourseListView
            oPage.ImportSessions(New List(Of String) From {oSession.FileName})
            oPage.ImportSessions(New List(Of String) From {oSession.FileName})
        End Using
        ' Only the second import prompts, so Single proves the first import asked nothing.
        Assert.Contains("already in the repository", oPrompts.Single())
        Assert.Single(Repository.Auto.Sessions, Function(s) s.RepositoryID = oSession.RepositoryID)
        Assert.Equal("Skipped", oRows.Last())
    End Sub

    <Fact>
    Public Sub ImportSessions_CopyOfAnImportedSession_CopyAndAddWritesItIntoTheSessionFolder()
        Dim oSession As TTSession = NewSession("Copied")
        Common.g_oSettings.DefaultImportAction = TCSettings.ImportAction.Move
        Dim oPrompts As New List(Of String)
        Dim oRows As List(Of String) = AnswerImport("Copy and add", oPrompts)
        ' The copy is saved from the same session object, so it carries the same RepositoryID as
        ' the original.
        Dim sCopy As String = _dir.Replace("/", "\") & "\copy.tpzx"
        Assert.True(Repository.SaveSessionFile(oSession, Nothing, sCopy, False))
        Using oPage As New frmCourseListView
            oPage.ImportSessions(New List(Of String) From {oSession.FileName})
            oPage.ImportSessions(New List(Of String) From {sCopy})
        End Using
        Assert.Contains("A copy of", oPrompts.Single())
        Dim oPaths = Repository.Auto.Sessions.Where(Function(s) s.RepositoryID = oSession.RepositoryID).Select(Function(s) s.FilePath).ToList()
        ' Copy and add leaves two sessions with the same RepositoryID but distinct paths, both
        ' existing files, and the copy outside the session folder stays in place.
        Assert.Equal(2, oPaths.Count)
        Assert.NotEqual(oPaths(0), oPaths(1))
        Assert.All(oPaths, Sub(p) Assert.True(File.Exists(p), p))
        Assert.True(File.Exists(sCopy))
    End Sub

    <Fact>
    Public Sub ImportSessions_MissingFile_ToldAndSkipped()
        Dim sFile As String = _dir.Replace("/", "\") & "\none.tpzx"
        Dim oPrompts As New List(Of String)
        Dim oRows As List(Of String) = AnswerImport("Skip", oPrompts)
        Dim oTold As New List(Of String)
        ' This forces TTMsgBox's shared constructor to run now, so whatever it sets up is done
        ' before the display handler is saved and replaced.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(CYVIRO.TTMsgBox).TypeHandle)
        Dim oHandler = TTMessageBox.DisplayHandler
        ' The handler records each message box's title instead of showing it. The old handler is
        ' restored in Finally, even if the import throws.
        TTMessageBox.DisplayHandler = Function(d, o)
                                          oTold.Add(d.Title)
                                          Return MsgBoxResult.Ok
                                      End Function
        Dim nBefore As Integer = Repository.Auto.Sessions.Count
        Try
            Using oPage As New frmCourseListView
                oPage.ImportSessions(New List(Of String) From {sFile})
            End Using
        Finally
            TTMessageBox.DisplayHandler = oHandler
        End Try
        ' A missing file gets exactly one message titled "File DNE". No import prompt is shown, no
        ' session is added, and the summary reads "Skipped".
        Assert.Equal({"File DNE"}, oTold)
        Assert.Empty(oPrompts)
        Assert.Equal(nBefore, Repository.Auto.Sessions.Count)
        Assert.Equal({"Skipped"}, oRows)
    End Sub

    ''' <summary>Runs the course tree's Archive on the course, saving to sFile; returns the messages told.</summary>
    Private Function Archive(ByVal oCourse As TTCourse, ByVal sFile As String) As List(Of String)
        AnswerSaveAs(sFile)
        Dim oTold As New List(Of String)
        ' As in the missing-file test, the shared constructor runs first. Here the handler records
        ' each message's text rather than its title, and the old handler is restored in Finally.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(CYVIRO.TTMsgBox).TypeHandle)
        Dim oHandler = TTMessageBox.DisplayHandler
        TTMessageBox.DisplayHandler = Function(d, o)
                                          oTold.Add(d.Message)
                                          Return MsgBoxResult.Ok
                                      End Function
        Try
            Using oPage As New frmCourseListView
                oPage.oCourseView_ArchiveCourse(oCourse.Info)
            End Using
        Finally
            TTMessageBox.DisplayHandler = oHandler
        End Try
        Return oTold
    End Function

    <Fact>
    Public Sub ArchiveCourse_WritesTheCourseWithBothSessionsAndItsParticipantList()
        Dim oCourse As TTCourse = NewCourse("Ann", "Bob")
        Dim oSessions = {"Week 1", "Week 2"}.Select(Function(n) NewSession(n, oCourse.MasterList)).ToList()
        oSessions.ForEach(Sub(x) oCourse.Info.AddSession(x))
        Dim sFile As String = Path.Combine(_dir, "course.tprx")
        ' A successful archive shows exactly one message, the success text.
        Assert.Equal({DraleZa.My.Resources.Localization.ArchiveSuccess_0}, Archive(oCourse, sFile))
        Dim sOut As String = Path.Combine(_dir, "read")
        ' The archive is a zip file; it is extracted so its parts can be read back.
        IO.Compression.ZipFile.ExtractToDirectory(sFile, sOut)
        ' Each archived session is loaded with a working folder of its own, named "w" plus the
        ' file name. The RepositoryIDs are then compared in sorted order against the two sessions
        ' saved.
        Dim oRead = Directory.GetFiles(Path.Combine(sOut, "Sessions")).Select(Function(f) Repository.LoadSessionFile(f, Path.Combine(sOut, "w" & Path.GetFileName(f)))).ToList()
        Assert.Equal(oSessions.Select(Function(x) x.RepositoryID).OrderBy(Function(g) g), oRead.Select(Function(x) x.RepositoryID).OrderBy(Function(g) g))
        Dim oDoc As New Xml.XmlDocument()
        ' The course file is named after the CourseID with a .tpcx extension.
        oDoc.Load(Path.Combine(sOut, oCourse.CourseID.ToString() & ".tpcx"))
        Dim oList As New TTParticipantList()
        ' The participantlist element's XML is read back through TTParticipantList.Load, so Ann
        ' and Bob are expected in first-name order.
        oList.Load(Xml.XmlReader.Create(New StringReader(oDoc.DocumentElement("participantlist").OuterXml)))
        Assert.Equal({"Ann", "Bob"}, oList.Participants.Select(Function(p) p.FirstName).OrderBy(Function(n) n))
        ' Both sessions must appear as metadata under sessions in the course file.
        Assert.Equal(2, oDoc.DocumentElement.SelectNodes("sessions/sessionmetadata").Count)
    End Sub

    <Fact>
    Public Sub ArchiveCourse_UnwritablePath_ToldArchiveFailed()
        Dim oCourse As TTCourse = NewCourse("Ann")
        oCourse.Info.AddSession(NewSession("Week 1", oCourse.MasterList))
        ' /proc takes no new files, even for root.
        Assert.Equal({DraleZa.My.Resources.Localization.ArchiveFailed}, Archive(oCourse, "/proc/course.tprx"))
    End Sub
End Class
