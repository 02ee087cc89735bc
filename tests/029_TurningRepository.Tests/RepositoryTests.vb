Imports System.IO.Compression

''' <summary>The repository library as its callers use it, in portable mode (data beside the test assembly).</summary>
Public Class RepositoryTests

    ''' <summary>Portable mode with an empty repository, as the program starts from a removable drive.</summary>
    Private Shared Sub FreshRepository()
        ' SetRelativePaths must come first, so the delete removes the portable master directory
        ' and Initialize recreates it empty. Every test that calls this starts with no files.
        Repository.SetRelativePaths()
        TTDirectory.DeleteIfExists(Repository.MasterDirectory)
        Repository.Initialize()
    End Sub

    Private Shared Function NewSession(ByVal sName As String) As TTSession
        Dim oSession As New TTSession(TTSessionType.DraleZa) With {.Name = sName, .WorkingDirectory = Repository.WorkingSessionPath}
        ' One question is added so a loaded copy can be checked by QuestionCount, as the restart
        ' test does.
        oSession.AddQuestion(TTQuestionType.SingleResponse).Text = "Which cell part holds the DNA?"
        Return oSession
    End Function

    Private Shared Function NewList(ByVal sName As String) As TTParticipantList
        Dim oList As New TTParticipantList With {.Name = sName}
        oList.AddHeader("firstname")
        Dim oPart As TTParticipant = oList.AddParticipant()
        ' The ID s1 is what the restart test uses to look the participant up.
        oPart.ID = "s1"
        oPart.FirstName = "Ada"
        Return oList
    End Function

    <Fact>
    Public Sub QuestionListSavedAndLoadedBackWithItsImages()
        FreshRepository()
        Dim oList As New TTSession(TTSessionType.QuestionList) With {.WorkingDirectory = Repository.WorkingQuestionListPath}
        oList.AddQuestion(TTQuestionType.SingleResponse).Text = "Capital of France?"
        ' The image is written into the working question-list folder. After save and load it is
        ' read back from the import folder, so the tpqx file carries the images directory.
        Directory.CreateDirectory(Repository.WorkingQuestionListPath & "images")
        File.WriteAllText(Repository.WorkingQuestionListPath & "images" & Path.DirectorySeparatorChar & "map.png", "png")
        Dim sFile As String = Repository.QuestionListDirectory & "Geography.tpqx"

        Assert.True(Repository.SaveQuestionListFile(oList, sFile))
        Dim oLoaded As TTSession = Repository.LoadQuestionListFile(sFile, Repository.WorkingQuestionListImportPath, True)

        Assert.Equal(1, oLoaded.QuestionCount)
        Assert.Equal("Capital of France?", oLoaded.Questions.First.Text)
        Assert.Equal("png", File.ReadAllText(Path.Combine(Repository.WorkingQuestionListImportPath, "images", "map.png")))
    End Sub

    <Fact>
    Public Sub SessionSavedAndLoadedBackWithItsRepositoryIDAndMetadata()
        FreshRepository()
        Dim oSession As TTSession = NewSession("Week 1")
        oSession.MetaData = New TTSessionMetaData With {.Name = "Week 1"}
        Dim sFile As String = Repository.SessionDirectory & "Week 1.tpzx"

        ' The metadata argument is Nothing, yet the loaded session has the name Week 1 from the
        ' session's own MetaData. The loaded FileName is the path it was loaded from.
        Assert.True(Repository.SaveSessionFile(oSession, Nothing, sFile, False))
        Dim oLoaded As TTSession = Repository.LoadSessionFile(sFile, Repository.WorkingSessionPath)

        Assert.Equal(oSession.SessionID, oLoaded.SessionID)
        Assert.Equal(oSession.RepositoryID, oLoaded.RepositoryID)
        Assert.Equal("Week 1", oLoaded.MetaData.Name)
        Assert.Equal(sFile, oLoaded.FileName)
    End Sub

    <Fact>
    Public Sub FileThatIsNotAnArchiveLoadsAsNothing()
        FreshRepository()
        Dim sFile As String = Repository.QuestionListDirectory & "Broken.tpqx"
        File.WriteAllText(sFile, "<questionlist/>")
        ' Plain text is not a zip archive, so both loaders return Nothing rather than throwing.
        Assert.Null(Repository.LoadQuestionListFile(sFile, Repository.WorkingQuestionListPath))
        Assert.Null(Repository.LoadSessionFile(sFile, Repository.WorkingSessionPath))
    End Sub

    <Fact>
    Public Sub CourseCreatedListsItsSessionsAfterRestart()
        FreshRepository()
        Dim oList As TTParticipantList = NewList("Biology")
        Dim oCourse As TTCourse = Repository.CreateCourse(oList)
        ' The first course takes the list's GUID as its CourseID.
        Assert.Equal(oList.GUID, oCourse.CourseID)
        ' A second course from the same list may not share the GUID.
        Assert.NotEqual(oList.GUID, Repository.CreateCourse(oList).CourseID)
        Dim oSession As TTSession = NewSession("Lab 1")
        oSession.FileName = Repository.SessionDirectory & "Lab 1.tpzx"
        Repository.SaveSessionFile(oSession, Nothing, oSession.FileName)
        oCourse.Info.AddSession(oSession)
        ' Update writes the course data before Initialize reloads the repository from disk, as a
        ' restart would. The course then lists Lab 1, and its session loads with one question.
        Repository.Update()

        Repository.Initialize()
        Dim oInfo As TTCourseInfo = Repository.FindCourse(oCourse.CourseID)

        Assert.Contains(oInfo, Repository.ActiveCourses)
        Assert.Equal({"Lab 1"}, oInfo.Sessions.Select(Function(s) s.Name))
        Assert.Equal(1, oInfo.OpenCourse.SessionCount)
        Assert.Equal("Ada", oInfo.OpenCourse.MasterList.FindParticipantByID("s1").FirstName)
        Assert.Equal(1, oInfo.Sessions(0).Session.QuestionCount)
    End Sub

    <Fact>
    Public Sub PerformanceIsTheBandOfTheHighestMinimumReached()
        Dim oCourse As New TTCourse
        ' Ranges are added out of order. 89.9 falls to B because 80 is the highest minimum at or
        ' below it, 90 reaches A exactly at its minimum, 0 gives F, and a course with no ranges
        ' gives an empty string.
        oCourse.Ranges.AddRange({New TTCourse.Range(0, "F"), New TTCourse.Range(90, "A"), New TTCourse.Range(80, "B")})
        Assert.Equal("B", oCourse.GetPerformance(89.9))
        Assert.Equal("A", oCourse.GetPerformance(90))
        Assert.Equal("F", oCourse.GetPerformance(0))
        Assert.Equal("", New TTCourse().GetPerformance(50))
    End Sub

    <Fact>
    Public Sub SessionMovedBetweenCoursesTakesItsGradeColumnAlong()
        FreshRepository()
        Dim oFrom As TTCourseInfo = Repository.CreateCourse(NewList("Biology")).Info
        Dim oTo As TTCourseInfo = Repository.CreateCourse(NewList("Chemistry")).Info
        Dim oSession As TTSession = NewSession("Quiz")
        oSession.FileName = Repository.SessionDirectory & "Quiz.tpzx"
        Repository.SaveSessionFile(oSession, Nothing, oSession.FileName)
        Dim oItem As TTSessionInfo = oFrom.AddSession(oSession)

        ' As the course tree moves a dropped session.
        oTo.AddSession(oItem.Course.RemoveSession(oItem))
        Repository.Update()
        Repository.MakeDirty()
        ' After Update, MakeDirty and Initialize, the move survives the reload. The old course has
        ' no sessions, and the new one holds Quiz under the same RepositoryID.
        Repository.Initialize()

        Assert.Empty(Repository.FindCourse(oFrom.CourseID).Sessions)
        Assert.Equal(0, Repository.FindCourse(oFrom.CourseID).OpenCourse.SessionCount)
        Assert.Equal("Quiz", Repository.FindCourse(oTo.CourseID).Sessions.Single.Name)
        Assert.Equal(oSession.RepositoryID, Repository.FindCourse(oTo.CourseID).OpenCourse.Sessions.Single.RepositoryGUID)
    End Sub

    <Fact>
    Public Sub PollingSaveIsFiledUnderItsCourseByProcessUpdates()
        FreshRepository()
        Dim oCourse As TTCourse = Repository.CreateCourse(NewList("Physics"))
        Dim oSession As TTSession = NewSession("Live")
        ' The session gets a copy of the course's master list. After the auto-save, ProcessUpdates
        ' files it under that course and returns its info once, then gives Nothing on the next
        ' call.
        oSession.ApplyParticipantList(oCourse.MasterList.MakeCopy(True), New SortedList(Of String, String), False)

        Assert.Equal(DialogResult.OK, TurningFileIO.AutoSaveSessionFile(oSession, Nothing, False))
        Dim oInfo As TTSessionInfo = Repository.ProcessUpdates()

        Assert.Same(oCourse.Info, oInfo.Course)
        Assert.True(File.Exists(oInfo.FilePath))
        Assert.Null(Repository.ProcessUpdates())
    End Sub

    <Fact>
    Public Sub RecycledSessionFileLeavesFolderAndCourse()
        FreshRepository()
        Dim oSession As TTSession = NewSession("Old")
        oSession.FileName = Repository.SessionDirectory & "Old.tpzx"
        Repository.SaveSessionFile(oSession, Nothing, oSession.FileName)
        Repository.Auto.AddSession(oSession)

        ' Recycling removes the file, takes the session out of Auto and leaves no repository entry
        ' for the path.
        Repository.RecycleFile(oSession.FileName)

        Assert.False(File.Exists(oSession.FileName))
        Assert.Empty(Repository.Auto.Sessions)
        Assert.Null(Repository.FindRepositoryFileByPath(oSession.FileName))
    End Sub

    <Fact>
    Public Sub BackupsOlderThanThePurgeAgeAreDeleted()
        FreshRepository()
        Dim oSession As TTSession = NewSession("Backed up")
        ' Two backups of the same session go to different paths. Only the one dated 40 days back
        ' is older than the 30-day cutoff, so only it is deleted.
        Dim sOld As String = Repository.SaveBackupSessionFile(oSession, Nothing)
        Dim sNew As String = Repository.SaveBackupSessionFile(oSession, Nothing)
        File.SetLastWriteTime(sOld, Now.AddDays(-40))

        Repository.DeleteBackupData(Now.AddDays(-30))

        Assert.False(File.Exists(sOld))
        Assert.True(File.Exists(sNew))
    End Sub

    <Fact>
    Public Sub RecoveryDataFoundAtStartIsSavedAndFiled()
        FreshRepository()
        Dim oSession As TTSession = NewSession("Interrupted")
        oSession.FileName = Repository.SessionDirectory & "Interrupted.tpzx"
        ' Writes recovery data for the session, which the Initialize below then finds.
        Recovery.BackupSessionData(oSession)

        ' The next start: the user answers Yes to the recovery question.
        Repository.Initialize()
        ' Answers Yes through the ByRef result. The handler is removed in Finally because
        ' DisplayMessage is shared and would otherwise answer for later tests.
        Dim answer As Repository.DisplayMessageEventHandler = Sub(m As String, s As MsgBoxStyle, t As String, ByRef r As MsgBoxResult) r = MsgBoxResult.Yes
        AddHandler Repository.DisplayMessage, answer
        Dim oInfo As TTSessionInfo
        Try
            Assert.True(Recovery.HasRecoveryData)
            oInfo = Recovery.CheckForRecoveryData()
        Finally
            RemoveHandler Repository.DisplayMessage, answer
        End Try

        Assert.False(Recovery.HasRecoveryData)
        ' Answering Yes saves the session to its own FileName, files it under Auto and clears the
        ' recovery data.
        Assert.Equal(oSession.FileName, oInfo.FilePath)
        Assert.Same(Repository.Auto, oInfo.Course)
        Assert.Equal(oSession.SessionID, oInfo.Session.SessionID)
    End Sub

    <Fact>
    Public Sub PortablePathsSitBesideTheProgramAndIgnoreASavedLocation()
        Dim sOther As String = Path.Combine(Path.GetTempPath, "tt-other-save")
        Directory.CreateDirectory(sOther)

        Repository.SetInstallPaths()
        ' Install mode puts the master directory under ApplicationData. It accepts another folder
        ' as a settings path, but not the default master directory.
        Assert.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Repository.MasterDirectory)
        Assert.True(Repository.IsSettingsPathValid(sOther))
        Assert.False(Repository.IsSettingsPathValid(Repository.DefaultMasterDirectory))

        Repository.SetRelativePaths()
        Assert.StartsWith(AppDomain.CurrentDomain.BaseDirectory, Repository.MasterDirectory)
        Assert.StartsWith(Path.GetFullPath(Repository.MasterDirectory), Path.GetFullPath(Repository.QuestionListDirectory))
        ' In portable mode the paths sit under the program's base directory, and another folder is
        ' refused as a settings path.
        Assert.False(Repository.IsSettingsPathValid(sOther))

        ' ChangeSavePath moves only SessionDirectory; the working folders stay beside the program.
        Repository.ChangeSavePath(sOther)
        Assert.StartsWith(sOther, Repository.SessionDirectory)
        Assert.StartsWith(AppDomain.CurrentDomain.BaseDirectory, Repository.WorkingSessionPath)
        TTDirectory.DeleteIfExists(sOther)
    End Sub

    <Fact>
    Public Sub ShortcutStringsParseAndPressesMatch()
        ' Parsing ignores case, and KeyString gives the normalized form Ctrl+Shift+F5. A single 0
        ' parses to Keys.D0.
        Dim oKey As New TTKeystrokes.TPKeyShortCuts("ctrl+SHIFT+F5")
        Assert.Equal(Keys.F5, oKey.Key)
        Assert.True(oKey.CTRL AndAlso oKey.SHIFT AndAlso Not oKey.ALT)
        Assert.Equal("Ctrl+Shift+F5", oKey.KeyString)
        ' The match with True, False, True and the mismatch with True, True, True show that the
        ' middle flag is ALT, the one this shortcut lacks.
        Assert.True(oKey.SameShortcutAs(New TTKeystrokes.TPKeyShortCuts(Keys.F5, True, False, True)))
        Assert.False(oKey.SameShortcutAs(New TTKeystrokes.TPKeyShortCuts(Keys.F5, True, True, True)))
        Assert.Equal(Keys.D0, New TTKeystrokes.TPKeyShortCuts("0").Key)

        Dim pressed As New List(Of String)
        Dim oStrokes As TTKeystrokes = TTKeystrokes.Keystrokes
        ' Keystrokes is one shared instance, so it is cleared before and after the test.
        oStrokes.Clear()
        Dim oDigit As New TTKeystrokes.TPKeyShortCuts("3")
        AddHandler oKey.ShortCutPressed, Sub(s) pressed.Add(s.KeyString)
        AddHandler oDigit.ShortCutPressed, Sub(s) pressed.Add(s.KeyString)
        oStrokes.AddShortCut(oKey)
        oStrokes.AddShortCut(oDigit)

        ' Of the four inputs only two fire: the string Ctrl+Shift+F5, and NumPad3, which matches
        ' the digit 3 shortcut. Ctrl+F5 lacks Shift, and the final 3 comes after the digit
        ' shortcut was removed.
        oStrokes.ProcessKey(oKey.KeyString)
        oStrokes.HandleKeyDown(New KeyEventArgs(Keys.NumPad3))
        oStrokes.HandleKeyDown(New KeyEventArgs(Keys.F5 Or Keys.Control))
        oDigit.Remove()
        oStrokes.ProcessKey("3")

        Assert.Equal({"Ctrl+Shift+F5", "3"}, pressed)
        oStrokes.Clear()
    End Sub

    <Fact>
    Public Sub LogFileHoldsMessagesAndTracesOnlyWhenTracing()
        FreshRepository()
        TTLog.Initialize()
        ' The detail is written tab-separated after the event type and text. The trace line is not
        ' written because tracing is never enabled, and nothing logged after Terminate is written,
        ' though Terminate's own CLOSED text is.
        TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Import failed", "line 3")
        TTLog.LogTrace("Trace line")
        TTLog.Terminate("CLOSED")
        TTLog.LogMessage("After terminate")

        ' Single requires exactly one file in the Logs folder, which holds because FreshRepository
        ' emptied the master directory.
        Dim text As String = File.ReadAllText(Directory.GetFiles(Path.Combine(Repository.MasterDirectory, "Logs")).Single)
        Assert.Contains("ErrorEvent" & vbTab & "Import failed" & vbTab & "line 3", text)
        Assert.Contains("CLOSED", text)
        Assert.DoesNotContain("Trace line", text)
        Assert.DoesNotContain("After terminate", text)
    End Sub

End Class
