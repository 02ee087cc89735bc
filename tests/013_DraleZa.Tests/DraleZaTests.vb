' Tests of the main program (013): its settings file, settings sections, new-list wizard, Manage page and equation images.
Imports System.Reflection

Public Class DraleZaTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so every test gets its own uniquely
    ''' named temporary folder, which Dispose deletes afterwards.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Each test's folder is passed to UseProgramFolder before any other call in the test, so
        ' every test starts from a fresh folder.
        UseProgramFolder(_dir)
        ' The response source is shared and outlives test instances, so it is initialized only by
        ' the first test that finds it empty.
        If ResponseDevices.m_oResponseSource Is Nothing Then ResponseDevices.Initialize()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the Manage page test adds this handler; RemoveHandler does nothing when the handler
        ' was never added, so every test can run this.
        RemoveHandler Application.Idle, AddressOf CloseDialogs
        ' Files still held open can make the delete throw; the failure is ignored so cleanup never
        ' fails a test.
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub Settings_FreshFolderThenExistingFile_ReadBack()
        ' The TTRepository folder does not exist yet, so the first Load starts from defaults.
        Dim sFile As String = Path.Combine(_dir, "TTRepository", ".settings")
        Dim oFirst As New TCSettings()
        oFirst.Load(sFile)
        Assert.Equal(41, oFirst(3))
        oFirst.DefaultImportAction = TCSettings.ImportAction.Move
        oFirst(3) = 7
        oFirst.TPChartColors(1) = 20
        oFirst.TPCellColor1 = Color.Red
        oFirst.ShortcutKey_RepollSlide = "Ctrl+R"
        oFirst.AcceptedEULA = True
        ' Manual start position keeps the given Bounds, so SaveFormLocation stores exactly (20,
        ' 30, 300, 200).
        Using oForm As New Form With {.Name = "frmProbe", .StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(20, 30, 300, 200)}
            oFirst.SaveFormLocation(oForm)
        End Using
        oFirst.Save()
        Assert.True(File.Exists(sFile))

        Dim oNext As New TCSettings()
        oNext.Load(sFile)
        Assert.Equal(TCSettings.ImportAction.Move, oNext.DefaultImportAction)
        Assert.Equal(7, oNext.ReceiverChannels(3))
        Assert.Equal(20, oNext.TPChartColors(1))
        ' Colors are compared by ARGB value, because Color.Red and a color read back from a number
        ' are not Equal even when their channels match.
        Assert.Equal(Color.Red.ToArgb(), oNext.TPCellColor1.ToArgb())
        Assert.Equal("Ctrl+R", oNext.ShortcutKey_RepollSlide)
        Assert.True(oNext.AcceptedEULA)
        ' A different form with the same Name gets the saved bounds back, so stored locations are
        ' looked up by form name.
        Using oForm As New Form With {.Name = "frmProbe"}
            oNext.LoadFormLocation(oForm)
            Assert.Equal(New Rectangle(20, 30, 300, 200), oForm.Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub Settings_UnreadableFile_KeepsDefaults()
        Dim sFile As String = Path.Combine(_dir, "broken.settings")
        ' The file is not XML, so Load cannot parse it.
        File.WriteAllText(sFile, "not xml")
        Dim oSettings As New TCSettings()
        oSettings.Load(sFile)
        ' After the failed parse, every value is still its default, so the import action stays
        ' Prompt.
        Assert.Equal(TCSettings.ImportAction.Prompt, oSettings.DefaultImportAction)
        ' The path is kept even though reading failed, so a later Save would write to the same
        ' file.
        Assert.Equal(sFile, oSettings._SettingsPath)
    End Sub

    <Fact>
    Public Sub SettingsDialog_SectionsSavedAndReadBack()
        Using oDialog As New frmSettings
            oDialog.Show()
            ' Choosing a section places that section's control in pnlMain; Single also checks that
            ' exactly one such control is there.
            oDialog.SelectedSection = frmSettings.SettingSection.SOFTWARE
            Dim oSoftware As TTSoftwareSettings = oDialog.pnlMain.Controls.OfType(Of TTSoftwareSettings).Single()
            oSoftware.cboSessionImportBehavior.SelectedIndex = 1
            ' The box is flipped rather than set, so the saved value differs from the start value
            ' whatever that was.
            oSoftware.chkAutoSaveSessions.Checked = Not oSoftware.chkAutoSaveSessions.Checked
            Dim bAutoSave As Boolean = oSoftware.chkAutoSaveSessions.Checked
            oDialog.SelectedSection = frmSettings.SettingSection.ANYWHERE
            ' The flag is cleared first so that RestoreDefaults visibly sets it back to True.
            Common.g_oSettings.ShowBalloonTip = False
            oDialog.pnlMain.Controls.OfType(Of TTTPAWSettings).Single().RestoreDefaults()
            Assert.True(Common.g_oSettings.ShowBalloonTip)
            ' Closing the dialog writes the settings to g_oSettings._SettingsPath; a separate
            ' TCSettings then reads that file back.
            oDialog.Close()

            Dim oRead As New TCSettings()
            oRead.Load(Common.g_oSettings._SettingsPath)
            Assert.Equal(TCSettings.ImportAction.Leave, oRead.DefaultImportAction)
            Assert.Equal(bAutoSave, oRead.AutoSaveSessions)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionSettings_RestoreDefaults_ResetsTheStoredRemotePollPorts()
        Using oDialog As New frmSettings
            oDialog.Show()
            oDialog.SelectedSection = frmSettings.SettingSection.CONNECTIONS
            ' As when ports were typed earlier (their boxes store them on losing focus).
            Common.g_oSettings.RemotePollPort = 3000
            Common.g_oSettings.RemotePollMonitorPort = 3001
            oDialog.pnlMain.Controls.OfType(Of TTConnectionSettings).Single().RestoreDefaults()
            ' RestoreDefaults writes the default ports, 2048 and 2049, into the stored settings,
            ' not just into the boxes.
            Assert.Equal(2048, Common.g_oSettings.RemotePollPort)
            Assert.Equal(2049, Common.g_oSettings.RemotePollMonitorPort)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsDialog_EverySectionsControlsCanBeReached()
        Using oDialog As New frmSettings
            oDialog.Show()
            ' Every value of the enum is visited, so a newly added section is checked without
            ' changing this test.
            For Each eSection As frmSettings.SettingSection In [Enum].GetValues(GetType(frmSettings.SettingSection))
                oDialog.SelectedSection = eSection
                ' Pending layout runs before bounds are read; without it the children could still
                ' have their designer positions.
                Application.DoEvents()
                AssertInsideReach(oDialog.pnlMain, eSection.ToString())
            Next
        End Using
    End Sub

    ''' <summary>Each shown control lies in its container's client area, or in the whole area it scrolls over.</summary>
    Private Shared Sub AssertInsideReach(ByVal oParent As Control, ByVal sSection As String)
        ' An AutoScroll container may place children beyond its client area and reach them by
        ' scrolling, so for such a container its DisplayRectangle is the allowed area.
        Dim bScrolls As Boolean = TypeOf oParent Is ScrollableControl AndAlso CType(oParent, ScrollableControl).AutoScroll
        Dim oArea As Rectangle = If(bScrolls, oParent.DisplayRectangle, oParent.ClientRectangle)
        For Each oChild As Control In oParent.Controls
            ' Hidden controls and everything inside them are skipped, since the user cannot reach
            ' them anyway.
            If Not oChild.Visible Then Continue For
            Assert.True(oArea.Contains(oChild.Bounds), sSection & ": " & oChild.Name & " " & oChild.Bounds.ToString() & " outside " & oParent.Name & " " & oArea.ToString())
            AssertInsideReach(oChild, sSection)
        Next
    End Sub

    <Fact>
    Public Sub ManagePage_ImportsSessionAndExtractsItsQuestions()
        ' The session file is saved in the test folder, outside the repository, so ImportSessions
        ' has to bring it in.
        Dim oSession As New TTSession(TTSessionType.DraleZa)
        oSession.AddQuestion(TTQuestionType.SingleResponse).Text = "Capital?"
        ' The random suffix makes the name unique, so the Single lookups below match only this
        ' session.
        oSession.Name = "Imported " & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim sFile As String = Path.Combine(_dir, oSession.Name & ".tpzx")
        oSession.FileName = sFile
        Assert.True(Repository.SaveSessionFile(oSession, Nothing, sFile, False))
        ' With Move as the default action, the import does not ask what to do with the file.
        Common.g_oSettings.DefaultImportAction = TCSettings.ImportAction.Move
        ' CloseDialogs runs whenever the message loop is idle, for any dialog the import or
        ' extraction shows; Dispose removes it again.
        AddHandler Application.Idle, AddressOf CloseDialogs

        Using oPage As New frmCourseListView
            oPage.ImportSessions(New List(Of String) From {sFile})
            Dim oInfo As TTSessionInfo = Repository.Auto.Sessions.Single(Function(s) s.Name = oSession.Name)
            oPage.oCourseView_ExtractSession(oInfo)
        End Using
        ' Extraction writes a .tpqx question list whose file name contains the session name;
        ' Single also checks that only one such list was made.
        Dim sList As String = Directory.GetFiles(Repository.QuestionListDirectory, "*" & oSession.Name & "*.tpqx").Single()
        Assert.Equal("Capital?", Repository.LoadQuestionListFile(sList, Repository.WorkingQuestionListPath, True).Question(0).Text)
    End Sub

    <Fact>
    Public Sub HtmlEditor_ConvertEquationsToImages_ReplacesMathWithPng()
        Dim oSession As New TTSession(TTSessionType.QuestionList)
        oSession.WorkingDirectory = _dir
        Dim oQuestion As TTQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
        ' The editor's constructor reaches the browser's ActiveX instance, which Mono has not; the conversion needs only the question.
        Dim oEditor As TTHTMLEditor = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(TTHTMLEditor)), TTHTMLEditor)
        ' The constructor was skipped, so the question the conversion works on is put into the
        ' private field directly.
        GetType(TTHTMLEditor).GetField("_question", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oEditor, oQuestion)
        ' The MathML sits inside an IFRAME, the form in which equations reach
        ' ConvertEquationsToImages.
        Dim sHtml As String = "<p>x <IFRAME><math><mi>a</mi><mo>+</mo><mn>1</mn></math></IFRAME> y</p>"
        Dim sResult As String = CStr(GetType(TTHTMLEditor).GetMethod("ConvertEquationsToImages", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oEditor, {sHtml, oQuestion}))
        Assert.DoesNotContain("<math", sResult)
        Assert.Contains("<img alt='equation'", sResult)
        ' The image is written to the images folder under the session's WorkingDirectory, here the
        ' test folder.
        Dim oPng As String = Directory.GetFiles(Path.Combine(_dir, "images"), "*.png").Single()
        ' These four bytes are the start of the standard PNG signature, so the file really holds a
        ' PNG.
        Assert.Equal({&H89, &H50, &H4E, &H47}, File.ReadAllBytes(oPng).Take(4).Select(Function(b) CInt(b)).ToArray())
    End Sub

    ''' <summary>An editor made without its browser, as above, holding oQuestion.</summary>
    Private Shared Function EditorFor(ByVal oQuestion As ITTQuestion) As TTHTMLEditor
        ' GetUninitializedObject runs no constructor and no field initializer, so every field
        ' stays at its default except the one set next.
        Dim oEditor As TTHTMLEditor = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(TTHTMLEditor)), TTHTMLEditor)
        GetType(TTHTMLEditor).GetField("_question", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oEditor, oQuestion)
        Return oEditor
    End Function

    <Fact>
    Public Sub HtmlEditor_MoveAnswer_TellsTheAnswersChanged()
        Dim oSession As New TTSession(TTSessionType.QuestionList)
        Dim oQuestion As MultiChoiceQuestion = CType(oSession.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        Dim oRed As TTAnswer = oQuestion.AddAnswer("Red")
        oQuestion.AddAnswer("Blue")
        Dim oEditor As TTHTMLEditor = EditorFor(oQuestion)
        Dim nChanged As Integer = 0
        AddHandler oEditor.AnswersChanged, Sub() nChanged += 1
        ' MoveAnswer takes the answer ID as text and a step; moving Red by 1 puts Blue first, and
        ' the event must fire exactly once.
        GetType(TTHTMLEditor).GetMethod("MoveAnswer", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oEditor, {oRed.ID.ToString(), 1})
        Assert.Equal("Blue", oQuestion.Answers(0).Text)
        Assert.Equal(1, nChanged)
    End Sub

    <Fact>
    Public Sub HtmlEditor_PlainText_KeepsApostrophes()
        Dim oStrip As MethodInfo = GetType(TTHTMLEditor).GetMethod("StripHTML", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' StripHTML does not use the question, so an editor holding Nothing is enough; the &apos;
        ' entity has to come out as a real apostrophe.
        Assert.Equal("It's blue", CStr(oStrip.Invoke(EditorFor(Nothing), {"<p>It&apos;s blue</p>"})))
    End Sub

    <Fact>
    Public Sub LegacySession_ScreenshotsComeAlong()
        Dim sSource As String = Path.Combine(_dir, "tpz")
        Directory.CreateDirectory(Path.Combine(sSource, "Screenshots"))
        File.WriteAllText(Path.Combine(sSource, "TPSession.xml"),
            "<session id='6F9619FF-8B86-D011-B42D-00C04FC964FF' xmlversion='3' name='Week 1' application='TurningPoint' tpversion='4.2' simulated='false'>" &
            "<questions><question type='Q' slideid='A1B2C3D4-0000-0000-0000-000000000001'><text>2 + 2?</text>" &
            "<answers><answer value='incorrect'><text>3</text></answer><answer value='correct'><text>4</text></answer></answers></question></questions></session>")
        ' The screenshot is named after the question's slideid with the hyphens removed; its bytes
        ' are only the JPEG start marker.
        File.WriteAllBytes(Path.Combine(sSource, "Screenshots", "A1B2C3D4000000000000000000000001.jpg"), {&HFF, &HD8, &HFF})
        Dim sFile As String = Path.Combine(_dir, "Week 1.tpz")
        ' The folder is zipped into a .tpz archive, the form LoadSession reads.
        IO.Compression.ZipFile.CreateFromDirectory(sSource, sFile)
        Dim oSession As TTSession = DraleZa.FileIO.LoadSession(sFile, Repository.WorkingSessionPath)
        ' The loaded question must be linked to the screenshot found in the archive.
        Assert.True(oSession.ContainsScreenshots(oSession.Questions(0)))
    End Sub
    <Fact>
    Public Sub ResultsManager_GridHasParticipantsAndSessions()
        Dim oList As New TTParticipantList()
        ' The random suffix keeps the course name unique within the shared repository.
        oList.Name = "Course " & Guid.NewGuid().ToString("N").Substring(0, 6)
        For Each sName In {"Ann", "Bob"}
            Dim oPart As TTParticipant = oList.AddParticipant()
            oPart.ID = Guid.NewGuid().ToString()
            oPart.FirstName = sName
        Next
        Dim oCourse As TTCourse = Repository.CreateCourse(oList, False)
        ' A manual entry named Quiz 1 is expected to appear as a grid column of the same name.
        oCourse.Info.AddManual("Quiz 1", "", 10, 1, Now)
        Using oForm As New frmResultsManager
            oForm.ShowCourse(oCourse)
            ' Only rows tagged with a participant are counted, so any other rows in the grid do
            ' not change the count of 2.
            Assert.Equal(2, oForm.oRMGrid.Rows.Cast(Of DataGridViewRow).Count(Function(r) TypeOf r.Tag Is TTParticipant))
            Assert.Contains(oForm.oRMGrid.Columns.Cast(Of DataGridViewColumn), Function(c) c.HeaderText = "Quiz 1")
        End Using
    End Sub

    <Fact>
    Public Sub ReportsViewer_ShowsTheSessionReport()
        Dim oSession As New TTSession(TTSessionType.DraleZa)
        oSession.Name = "Report session"
        oSession.AddQuestion(TTQuestionType.SingleResponse).Text = "Which river?"
        Using oForm As New frmReportsViewer
            oForm.InitializeForm(oSession, Nothing)
            ' The generated report HTML must contain the question's text.
            Assert.Contains("Which river?", oForm.ucTTReports.ReportHTML)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheck_SilentWithoutUpdate_WaitsADay()
        ' With no update available, the silent check has nothing to offer.
        Kjs.AppLife.Update.Controller.UpdateController.AvailableUpdate = Nothing
        ' A non-empty SkipVersion lets the test see that the check clears it.
        Common.g_oSettings.SkipVersion = "1.0"
        frmUpdates.ShowSilentUpdate()
        ' The check may finish on later turns of the message loop, so messages are pumped until
        ' NextVersionCheck moves to tomorrow or five seconds pass.
        Dim dEnd As Date = Now.AddSeconds(5)
        While Common.g_oSettings.NextVersionCheck <> Today.AddDays(1) AndAlso Now < dEnd
            Application.DoEvents()
        End While
        Assert.Equal(Today.AddDays(1), Common.g_oSettings.NextVersionCheck)
        Assert.Equal("", Common.g_oSettings.SkipVersion)
        ' A silent check with no update must leave no visible update window.
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is frmUpdates AndAlso f.Visible)
    End Sub
End Class
