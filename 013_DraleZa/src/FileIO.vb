' Loads, imports and names session and question-list files for a repository of courses.
' LoadSession opens .tpz zip archives, passes .tpzx files to LoadSessionFile and reads other files
' as plain XML, then hands the parsed document to a format-specific importer. ImportSession
' classifies one file by extension and by repository matches on path or GUID, gets an action from
' a prompt or the settings, then picks a course, gives the session unique file and session names,
' saves it and adds it to the course. ImportFiles and SyncFiles run ImportSession over many files
' and collect FileImportResult objects for one summary dialog. ImportQuestionList,
' LoadQuestionPointFile and LoadDatawiseXML choose a loader by extension in the same way for
' question lists, and archive entries are extracted only when IsInsideFolder places them inside
' the working folder.
Imports System.IO
Imports Ionic.Zip
Imports System.Xml
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports Lorvonia.TTCore.TTImport
Imports CYVIRO

Module FileIO
    ''' <summary>
    ''' ImportSession compares these names with the session's QuestionListSource("lmsname") value to
    ''' send sessions to the Acuity or IGOR course instead of one chosen by participant list.
    ''' </summary>
    Public Const ACUITYNAME = "Acuity"
    Public Const IGORNAME = "IGOR"

    ''' <summary>
    ''' Returns Nothing when a .tpz archive has no TPSession.xml entry. Malformed XML throws to the
    ''' caller, and ImportSession turns that into an InvalidSession result. WorkingPath is joined to
    ''' "Screenshots\" by plain concatenation, so it must end with a separator.
    ''' </summary>
    Public Function LoadSession(sFile As String, WorkingPath As String) As TTSession
        Dim strXML As String = ""

        ' Load Session from file
        If sFile.EndsWith(".tpzx", StringComparison.CurrentCultureIgnoreCase) Then Return LoadSessionFile(sFile, WorkingPath)

        Dim SessionXMLMemStream As MemoryStream
        Dim XMLDoc As XmlDocument = Nothing
        Dim oSession As TTSession

        ' The working folder is deleted and recreated before anything is extracted. This stops
        ' screenshots left by an earlier session from being picked up by the rename loop below.
        DeleteIfExists(WorkingPath)
        Directory.CreateDirectory(WorkingPath)

        If sFile.EndsWith(".tpz", StringComparison.CurrentCultureIgnoreCase) Then

            Dim oZip As New ZipFile
            ' ZipFile.Read replaces the instance made by New, and the Finally disposes the archive
            ' returned by Read.
            oZip = ZipFile.Read(sFile)
            Try
                For Each entry As ZipEntry In oZip
                    ' The name test is an exact match, so only a top-level TPSession.xml counts,
                    ' and the first match ends the scan.
                    If entry.FileName = "TPSession.xml" Then
                        SessionXMLMemStream = New MemoryStream
                        entry.Extract(SessionXMLMemStream)
                        ' Extract leaves the stream positioned at its end, so it is rewound for
                        ' XmlDocument.Load to read from the first byte.
                        SessionXMLMemStream.Seek(0, SeekOrigin.Begin)
                        Exit For
                    End If
                Next

                ' Screenshots and other media are extracted to WorkingPath. Entries that would land
                ' outside it are skipped.
                For Each entry As ZipEntry In oZip
                    If entry.FileName <> "TPSession.xml" AndAlso IsInsideFolder(WorkingPath, entry.FileName) Then entry.Extract(WorkingPath)
                Next

                If SessionXMLMemStream IsNot Nothing Then
                    XMLDoc = New XmlDocument
                    ' With no resolver, the document does not fetch external DTDs or entities
                    ' while it loads.
                    XMLDoc.XmlResolver = Nothing
                    XMLDoc.Load(SessionXMLMemStream)
                End If
            Finally
                oZip.Dispose()
            End Try
        Else
            ' Every extension other than .tpz and .tpzx, such as .tkz, is read here as a single
            ' XML text file with no archive or media.
            strXML = File.ReadAllText(sFile)
            XMLDoc = New XmlDocument
            XMLDoc.XmlResolver = Nothing
            XMLDoc.LoadXml(strXML)
        End If

        ' Only the .tpz branch can leave XMLDoc empty, which happens when the archive has no
        ' session entry.
        If XMLDoc Is Nothing Then Return Nothing

        If sFile.EndsWith(".tpz", StringComparison.CurrentCultureIgnoreCase) Then
            Dim TTImport = New TTImportTPZ
            oSession = TTImport.LoadSessionXML(XMLDoc)
            For Each q As Lorvonia.TTSessionLibrary.TTQuestion In oSession.Questions
                ' Screenshots extracted from a .tpz are named by each question's SourceID. Each
                ' one is renamed to the ShowGUID form of the question's GUID, for example
                ' Screenshots\17.jpg becomes Screenshots\<ShowGUID(q.GUID)>.jpg. Questions without
                ' a screenshot are skipped.
                If File.Exists($"{WorkingPath}Screenshots\{q.SourceID}.jpg") Then
                    File.Move($"{WorkingPath}Screenshots\{q.SourceID}.jpg", $"{WorkingPath}Screenshots\{PublicMethods.ShowGUID(q.GUID)}.jpg")
                End If
            Next
        Else
            Dim TTImportTKZ = New TTImportTKZ
            ' ModifiedDate is set before LoadSessionXML runs, so the importer already has the
            ' file's creation time while it builds the session.
            TTImportTKZ.ModifiedDate = New FileInfo(sFile).CreationTime
            oSession = TTImportTKZ.LoadSessionXML(XMLDoc)
        End If

        ' FileName keeps the source path. ImportSession later changes the location and extension
        ' through this session object, while still deleting moved originals through its own sFile.
        oSession.FileName = sFile
        oSession.WorkingDirectory = WorkingPath

        ' In Visual Basic, comparing a string with Nothing is true for both Nothing and "", so the
        ' name is either normalised to "" or trimmed.
        If oSession.Name = Nothing Then oSession.Name = "" Else oSession.Name = Trim(oSession.Name)

        Return oSession
    End Function

    ''' <summary>
    ''' A name is free only if no file exists on disk and the repository has no record for the path
    ''' with a non-empty RepositoryID. A record whose RepositoryID is Guid.Empty does not block the
    ''' name.
    ''' </summary>
    Public Function IsFileNameFree(sFilename As String) As Boolean
        If File.Exists(sFilename) Then Return False

        Dim oFile As TTRepositoryFile = FindRepositoryFileByPath(sFilename)
        If oFile IsNot Nothing AndAlso Not oFile.RepositoryID = Guid.Empty Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Returns the name unchanged when it is already free. Otherwise it adds " (n)" before the
    ''' extension, counting up from any number the name already ends with. Example: if "C:\S\Quiz
    ''' (2).tpzx" is taken, the stem becomes "Quiz" with nIndex 2, and "C:\S\Quiz (3).tpzx" is tried
    ''' next. For "C:\S\Quiz.tpzx" the first candidate is "Quiz (1).tpzx". The path must use
    ''' backslashes and contain a dot for the extension.
    ''' </summary>
    Public Function FreeFileName(sFilename As String) As String
        Dim sPath As String = sFilename.Substring(0, sFilename.LastIndexOf("\") + 1)
        Dim sExt As String = sFilename.Substring(sFilename.LastIndexOf("."))

        Dim nIndex As Integer = 0
        Dim nPos As Integer = sFilename.LastIndexOf("\") + 1

        Dim sShortFileName As String = sFilename.Substring(nPos, sFilename.LastIndexOf(".") - nPos)
        If sShortFileName.EndsWith(")") Then
            nPos = sShortFileName.LastIndexOf("(")
            ' This takes the text between "(" and the final ")". For "Quiz (2)", nPos is 5 and the
            ' length is 8, so Substring(6, 1) gives "2". Text that is not numeric, as in "Quiz
            ' (draft)", is left as part of the stem.
            If IsNumeric(sShortFileName.Substring(nPos + 1, sShortFileName.Length - nPos - 2)) Then
                ' The numeric string is converted implicitly to Integer. Trim then removes the
                ' space that came before the bracket.
                nIndex = sShortFileName.Substring(nPos + 1, sShortFileName.Length - nPos - 2)
                sShortFileName = Trim(sShortFileName.Substring(0, nPos))
            End If
        End If
        ' Each failed candidate is checked against both the disk and the repository again, so gaps
        ' in the numbering are never filled in.
        Do While IsFileNameFree(sFilename) = False
            nIndex += 1
            sFilename = sPath & sShortFileName & " (" & nIndex & ")" & sExt
        Loop

        Return sFilename
    End Function

    ''' <summary>
    ''' The test is a linear scan of the course's sessions that compares names with the = operator.
    ''' </summary>
    Public Function SessionNameExists(sSessionName As String, oCourse As TTCourseInfo) As Boolean
        For Each oSess As TTSessionInfo In oCourse.Sessions
            If oSess.Name = sSessionName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Unlike FreeFileName, this does not parse an existing suffix. Example: for "Quiz", when
    ''' "Quiz" and "Quiz (1)" exist, the result is "Quiz (2)", while a base name of "Quiz (1)" gives
    ''' "Quiz (1) (1)".
    ''' </summary>
    Public Function FreeSessionName(sSessionName As String, oCourse As TTCourseInfo) As String
        Dim nIndex As Integer = 0
        Dim sCandidateName As String = sSessionName

        Do While SessionNameExists(sCandidateName, oCourse)
            nIndex = nIndex + 1
            sCandidateName = sSessionName & " (" & nIndex & ")"
        Loop

        Return sCandidateName
    End Function

    Public Function ImportParticipantList(sFile As String) As FileImportResult
        Dim oResult As New FileImportResult(sFile)
        Return oResult
    End Function

    ''' <summary>
    ''' Works in two phases. Inside the Try, the file is loaded and classified, and an action is
    ''' chosen; any exception there gives an Ignore result with InvalidSession. After the Try, the
    ''' action is applied: location and name are adjusted, a course is chosen, names are made
    ''' unique, the file is saved and added to the course, and the original is deleted when it was
    ''' moved.
    ''' </summary>
    Public Function ImportSession(sFile As String) As FileImportResult
        ' Import a session into the repository
        Dim oResult As New FileImportResult(sFile)
        Dim oSession As TTSession = Nothing
        Dim oCourse As TTCourseInfo = Nothing
        ' Ignore is the fallback when no branch below assigns an action, for example when
        ' DefaultImportAction holds a value other than the three listed.
        Dim nAction As frmSessionImport.ImportOptions = frmSessionImport.ImportOptions.Ignore

        'boolean flags
        Dim bMissingOrig = False
        Dim bPathExternal = False
        Dim bMove = False
        Dim oMatchSession As TTRepositoryFile = Nothing
        Dim bPopup As Boolean = False

        Try
            If Not File.Exists(sFile) Then
                TTMsgBox.ShowForm(My.Resources.Localization.FileNotFoundAtLocation, vbOKOnly, My.Resources.Localization.FileDNE)
                oResult.ImportCondition = frmSessionImport.ImportConditions.FileDoesNotExist
                oResult.ImportAction = frmSessionImport.ImportOptions.Ignore
                Return oResult
            End If

            ' The extension is upper-cased so matching does not depend on case. A name with no dot
            ' makes Substring(-1) throw, and the Catch reports it as InvalidSession.
            Select Case UCase(sFile.Substring(sFile.LastIndexOf(".")))
                Case ".TPZ"
                    oSession = LoadSession(sFile, WorkingSessionPath)
                    oResult.ImportCondition = frmSessionImport.ImportConditions.LegacySession
                    nAction = frmSessionImport.Prompt(sFile, frmSessionImport.ImportConditions.LegacySession)
                    oCourse = Repository.Auto
                Case ".TKZ"
                    oSession = LoadSession(sFile, WorkingSessionPath)
                    oResult.ImportCondition = frmSessionImport.ImportConditions.LegacySession
                    nAction = frmSessionImport.Prompt(sFile, frmSessionImport.ImportConditions.LegacySession)
                    oCourse = Repository.Auto
                Case ".TPZX"
                    ' Load the session from file
                    oSession = LoadSession(sFile, WorkingSessionPath)

                    ' check if file path already matches
                    oMatchSession = FindRepositoryFileByPath(sFile)
                    ' A path already known with a non-empty RepositoryID goes straight to the
                    ' path-match prompt, and no GUID lookup is done.
                    If oMatchSession IsNot Nothing AndAlso Not oMatchSession.RepositoryID = Guid.Empty Then
                        ' filename matches, skip prompting or checking GUID
                        oResult.ImportCondition = frmSessionImport.ImportConditions.FilePathMatchWithGUID
                        nAction = frmSessionImport.Prompt(sFile, frmSessionImport.ImportConditions.FilePathMatchWithGUID)
                    Else
                        ' file path is new, check GUID
                        bPathExternal = Not sFile.StartsWith(SessionDirectory)
                        ' When the GUID matches, the prompt condition comes from two flags:
                        ' whether the matched record's file still exists, and whether the new file
                        ' is outside SessionDirectory. That gives four conditions.
                        oMatchSession = FindRepositoryFileByGUID(oSession.RepositoryID)

                        If oMatchSession IsNot Nothing Then
                            If Not IO.File.Exists(oMatchSession.Path) Then bMissingOrig = True

                            If bMissingOrig = False AndAlso Not bPathExternal Then
                                oResult.ImportCondition = frmSessionImport.ImportConditions.GUIDMatchOriginalExistsInternal
                                nAction = frmSessionImport.Prompt(sFile, frmSessionImport.ImportConditions.GUIDMatchOriginalExistsInternal)
                            ElseIf bMissingOrig AndAlso Not bPathExternal Then
                                oResult.ImportCondition = frmSessionImport.ImportConditions.GUIDMatchOriginalNotFoundInternal
                                nAction = frmSessionImport.Prompt(sFile, frmSessionImport.ImportConditions.GUIDMatchOriginalNotFoundInternal)
                            ElseIf bMissingOrig AndAlso bPathExternal Then
                                oResult.ImportCondition = frmSessionImport.ImportConditions.GUIDMatchOriginalNotFoundExternal
                                nAction = frmSessionImport.Prompt(sFile, frmSessionImport.ImportConditions.GUIDMatchOriginalNotFoundExternal)
                            Else
                                oResult.ImportCondition = frmSessionImport.ImportConditions.GUIDMatchOriginalExistsExternal
                                nAction = frmSessionImport.Prompt(sFile, frmSessionImport.ImportConditions.GUIDMatchOriginalExistsExternal)
                            End If
                        Else
                            ' When nothing matches, external files follow the DefaultImportAction
                            ' setting, while files already inside SessionDirectory are left where
                            ' they are without a prompt.
                            If bPathExternal Then
                                oResult.ImportCondition = frmSessionImport.ImportConditions.NewSessionExternal
                                Select Case g_oSettings.DefaultImportAction
                                    Case TCSettings.ImportAction.Prompt
                                        nAction = frmSessionImport.Prompt(sFile, frmSessionImport.ImportConditions.NewSessionExternal)
                                    Case TCSettings.ImportAction.Leave
                                        nAction = frmSessionImport.ImportOptions.LeaveAtLocation
                                    Case TCSettings.ImportAction.Move
                                        nAction = frmSessionImport.ImportOptions.MoveToRepository
                                End Select
                            Else
                                oResult.ImportCondition = frmSessionImport.ImportConditions.NewSessionInternal
                                nAction = frmSessionImport.ImportOptions.LeaveAtLocation
                            End If

                        End If
                    End If

                Case Else
                    oResult.ImportAction = frmSessionImport.ImportOptions.Ignore
                    oResult.ImportCondition = frmSessionImport.ImportConditions.InvalidFileType
                    Return oResult
            End Select

            ' LoadSession returns Nothing for a .tpz archive without a session entry. Throwing
            ' here sends that case to the Catch, so it is reported as InvalidSession.
            If oSession Is Nothing Then Throw New Exception("Invalid Session")
            ' ImportAction is recorded only on this path, so a Cancel from the prompt reaches
            ' ImportFiles, which uses it to stop the batch.
            oResult.ImportAction = nAction

        Catch ex As Exception 'other error
            oResult.ImportAction = frmSessionImport.ImportOptions.Ignore
            oResult.ImportCondition = frmSessionImport.ImportConditions.InvalidSession
            Return oResult
        End Try

        ' IMPORTANT session file paths have been updated, sFile is no longer accurate

        ' Do Nothing
        Select Case nAction
            Case frmSessionImport.ImportOptions.Cancel
                Return oResult
            Case frmSessionImport.ImportOptions.Ignore
                Return oResult
            ' ConvertReplace keeps the folder, switches to .tpzx, wraps the plain name with the
            ' ConvertedX text, and deletes the source through bMove. ConvertKeepOriginal writes
            ' the converted copy into SessionDirectory and leaves the source in place.
            Case frmSessionImport.ImportOptions.ConvertReplace
                oSession.Extension = ".tpzx"
                oSession.PlainFileName = DisplayString(My.Resources.Localization.ConvertedX, oSession.PlainFileName)
                bMove = True
            Case frmSessionImport.ImportOptions.ConvertKeepOriginal
                oSession.Path = SessionDirectory
                oSession.Extension = ".tpzx"
                oSession.PlainFileName = DisplayString(My.Resources.Localization.ConvertedX, oSession.PlainFileName)
            Case frmSessionImport.ImportOptions.MoveToRepository
                oSession.Path = SessionDirectory
                bMove = True
            ' Only the existing repository record found earlier is pointed at the new file.
            ' Nothing is saved, no course is changed, and no session is added.
            Case frmSessionImport.ImportOptions.UpdateLocation
                ChangePath(oMatchSession, oSession.FileName)
                oResult.ImportAction = frmSessionImport.ImportOptions.UpdateLocation
                MakeDirty()
                Return oResult
            ' bPopup means the file stays as it is: its file name is not made unique and it is not
            ' re-saved, though it is still added to a course.
            Case frmSessionImport.ImportOptions.LeaveAtLocation
                bPopup = True
            Case frmSessionImport.ImportOptions.AddAgain
                bPopup = True
            Case frmSessionImport.ImportOptions.CopyAndAdd
                oSession.Path = SessionDirectory
                bPopup = False
        End Select

        ' The course is chosen by the first test that matches, in this order: merged, Acuity,
        ' IGOR, simulated, anonymous, auto list, participant-list GUID, then Auto. For example, a
        ' merged session whose lmsname is Acuity goes to Merged.
        If oSession.Merged Then
            oCourse = Repository.Merged
        ElseIf oSession.QuestionListSource("lmsname") = ACUITYNAME Then
            oCourse = Repository.Acuity
        ElseIf oSession.QuestionListSource("lmsname") = IGORNAME Then
            oCourse = Repository.IGOR
        ElseIf oSession.Simulated Then
            oCourse = Repository.Simulated
        ElseIf oSession.IsAnonymous Then
            oCourse = Repository.Anonymous
        ElseIf oSession.IsAutoList Then
            oCourse = Repository.Auto
        ElseIf Not oSession.ParticipantList.GUID = Guid.Empty Then
            ' If no course matches the participant list's GUID, a course is created from that list
            ' and looked up again. NewCourse then makes the summary use the "added to new"
            ' wording.
            oCourse = Repository.FindCourse(oSession.ParticipantList.GUID)
            If oCourse Is Nothing Then
                ' Create new course
                CreateCourse(oSession.ParticipantList, True)
                oCourse = Repository.FindCourse(oSession.ParticipantList.GUID)
                oResult.NewCourse = True
            End If
        Else
            oCourse = Repository.Auto
        End If
        oResult.Course = oCourse.Name

        ' Checking validiity of filename
        If Not bPopup Then
            ' Sessions that are written to a new file get a free file name first, so the save
            ' below does not overwrite an existing file or reuse a repository path.
            oSession.FileName = FreeFileName(oSession.FileName)
        End If

        ' The session name comes from the plain file name and is made unique within the chosen
        ' course only.
        oSession.Name = FreeSessionName(oSession.PlainFileName, oCourse)

        ' A moved, copied or converted session is written to its new file (the original may be deleted below).
        If Not bPopup Then Repository.SaveSessionFile(oSession, Nothing, oSession.FileName, False)
        ' MakeDirty is called after the session is added. NewFile is recorded so the summary's
        ' WasRenamed check can compare it with the original name.
        oCourse.AddSession(oSession)
        MakeDirty()
        oResult.NewFile = oSession.FileName

        'Delete original file if selected to move
        If bMove = True Then
            Try
                ' sFile still holds the source path, so the original is deleted even though the
                ' session now points elsewhere. A failed delete is ignored and the import is still
                ' reported.
                File.Delete(sFile)
            Catch

            End Try
        End If

        Return oResult
    End Function

    ''' <summary>
    ''' Paths are first normalised through JoinedPath. Unless bOverridePrompt is set, the user is
    ''' asked once for the whole list. OK imports each file until one returns Cancel, Ignore records
    ''' every file as skipped without opening it, and any other answer does nothing.
    ''' </summary>
    Public Sub ImportFiles(oList As List(Of String), Optional bOverridePrompt As Boolean = False)
        Dim oResults As New List(Of FileImportResult)
        Dim oResult As FileImportResult
        Dim dResult As System.Windows.Forms.DialogResult
        oList = oList.ConvertAll(AddressOf JoinedPath)
        If Not bOverridePrompt Then dResult = frmFilesDetected.DisplayMessage(DisplayString(My.Resources.Localization.XNewSessionFilesDetected, CStr(oList.Count)))

        If bOverridePrompt OrElse dResult = System.Windows.Forms.DialogResult.OK Then
            ' MultiImport is set only for the length of the loop and reset before the summary is
            ' shown.
            frmSessionImport.MultiImport = True
            Dim bCancelImport As Boolean = False

            For Each sFile In oList
                If Not bCancelImport Then
                    oResult = ImportSession(sFile)

                    If oResult IsNot Nothing Then
                        ' A cancelled file is not added to the summary, and the files after it are
                        ' not touched.
                        If oResult.ImportAction = frmSessionImport.ImportOptions.Cancel Then
                            bCancelImport = True
                        Else
                            oResults.Add(oResult)
                            Dim g As Guid

                            'update repository
                            If oResult.ImportAction = frmSessionImport.ImportOptions.Ignore Then
                                AddFile(oResult.OriginalFile, g)
                            ElseIf oResult.ImportAction = frmSessionImport.ImportOptions.ConvertKeepOriginal Then
                                AddFile(oResult.OriginalFile, g)
                            End If
                        End If
                    End If
                End If
            Next
            frmSessionImport.MultiImport = False
            DisplaySummary(oResults)

        ElseIf dResult = System.Windows.Forms.DialogResult.Ignore Then
            ' No file is loaded here. Each path only gets an Ignore result and is passed to
            ' AddFile.
            For Each sFile In oList
                oResult = New FileImportResult(sFile)
                oResult.ImportAction = frmSessionImport.ImportOptions.Ignore
                oResults.Add(oResult)
                Dim g As Guid

                'update repository
                If oResult.ImportAction = frmSessionImport.ImportOptions.Ignore Then AddFile(oResult.OriginalFile, g)
            Next
            DisplaySummary(oResults)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing for an empty list. Each row shows the file name after the last backslash,
    ''' together with the result's ActionDescription.
    ''' </summary>
    Public Sub DisplaySummary(oResults As List(Of FileImportResult))
        If oResults.Count = 0 Then Exit Sub

        ' Display popup
        Dim frmSumm As New frmSessionImportSummary
        frmSumm.Clear(My.Resources.Localization.ImportSummary, My.Resources.Localization.Filename, My.Resources.Localization.Status)
        Dim sFilename As String
        For Each oResult In oResults
            sFilename = oResult.OriginalFile
            sFilename = sFilename.Substring(sFilename.LastIndexOf("\") + 1)
            frmSumm.AddItem(sFilename, oResult.ActionDescription)
        Next
        frmSumm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Creates SessionDirectory if it is missing and scans it recursively. Any I/O error during
    ''' creation or listing ends the sync without a message. Only .tpz, .tkz and .tpzx files with no
    ''' repository record for their path are offered to ImportFiles, which shows its prompt.
    ''' </summary>
    Public Sub SyncFiles()
        ' Check for sessions outside of repository folder, add them
        Dim oList As New List(Of String)
        Dim sFiles() As String

        Try
            If Not Directory.Exists(SessionDirectory) Then Directory.CreateDirectory(SessionDirectory)
            sFiles = Directory.GetFiles(SessionDirectory, "*.*", SearchOption.AllDirectories)
        Catch ex As Exception
            Exit Sub
        End Try

        For Each sFile In sFiles
            If (sFile.EndsWith(".tpz", StringComparison.CurrentCultureIgnoreCase) OrElse
                sFile.EndsWith(".tkz", StringComparison.CurrentCultureIgnoreCase) OrElse
                sFile.EndsWith(".tpzx", StringComparison.CurrentCultureIgnoreCase)) AndAlso
               FindRepositoryFileByPath(sFile) Is Nothing Then
                oList.Add(sFile)
            End If
        Next
        If oList.Count = 0 Then Exit Sub

        ImportFiles(oList)
    End Sub

    ''' <summary>
    ''' Chooses a loader by extension. Unlisted extensions, and loaders that return Nothing, lead to
    ''' the corrupted-file message. A loaded list is given a free .tpqx name in sDirectory and is
    ''' saved when bSaveFile is set.
    ''' </summary>
    Public Function ImportQuestionList(sFile As String, sDirectory As String, Optional bSaveFile As Boolean = True, Optional sWorkingDirectory As String = "", Optional DisplayMessages As Boolean = True) As Lorvonia.TTSessionLibrary.TTSession
        ' Create working qxt directory with file contents (unzip if nec)
        'Return tmp.tqz or tmp.qxt without guid/courseid (not yet in repository)
        Dim oSession As TTSession = Nothing
        Dim sList As String
        Dim XMLDoc As XmlDocument

        If sDirectory Is Nothing Or sDirectory = "" Then sDirectory = Repository.QuestionListDirectory
        If Not sDirectory.EndsWith("\") Then sDirectory = sDirectory & "\"
        If DisplayMessages AndAlso Not File.Exists(sFile) Then
            TTMsgBox.ShowForm(My.Resources.Localization.FileNotFoundAtLocation, vbOKOnly, My.Resources.Localization.FileDNE)
            Return Nothing
        End If

        ' A working folder passed in is always cleared. The default folder is cleared only when
        ' bSaveFile is set, and in that case a folder passed in is cleared a second time.
        If sWorkingDirectory <> "" Then
            DeleteIfExists(sWorkingDirectory)
            Directory.CreateDirectory(sWorkingDirectory)
        Else
            sWorkingDirectory = Repository.WorkingQuestionListPath
        End If

        If bSaveFile Then
            DeleteIfExists(sWorkingDirectory)
            Directory.CreateDirectory(sWorkingDirectory)
        End If

        Try

            'Determine QList filetype
            Select Case UCase(sFile.Substring(sFile.LastIndexOf(".")))
                Case ".RTF"
                    Dim importrtf As New TTImportRTF()
                    oSession = importrtf.LoadExamviewRTF(sFile)
                Case ".TPQX"
                    oSession = LoadQuestionListFile(sFile, sWorkingDirectory, True)
                Case ".TQZ"
                    oSession = LoadQuestionPointFile(sFile, sWorkingDirectory)
                Case ".TPQ"
                    Dim bLoadedFromSession = False
                    sList = File.ReadAllText(sFile)
                    XMLDoc = New XmlDocument
                    XMLDoc.XmlResolver = Nothing
                    Try
                        ' A .tpq file that is not valid XML is tried as a zip archive. If it holds
                        ' TPSession.xml, the list is built by the importer that reads from a
                        ' session document. If the zip read also fails, the error goes to the
                        ' outer Catch.
                        XMLDoc.LoadXml(sList)
                    Catch ex As Exception
                        ' Maybe it's a session file in disguise
                        Dim oZip As New ZipFile
                        oZip = ZipFile.Read(sFile)
                        Try
                            Dim memstream As MemoryStream
                            For Each entry As ZipEntry In oZip
                                If entry.FileName = "TPSession.xml" Then
                                    memstream = New MemoryStream
                                    entry.Extract(memstream)
                                    memstream.Seek(0, SeekOrigin.Begin)
                                    Exit For
                                End If
                            Next
                            If memstream IsNot Nothing Then
                                XMLDoc = New XmlDocument
                                XMLDoc.XmlResolver = Nothing
                                XMLDoc.Load(memstream)
                                bLoadedFromSession = True
                                ' Removes any TPSession.xml left in the working folder, because
                                ' the entry was read into memory rather than to disk.
                                DeleteIfExists(sWorkingDirectory & "TPSession.xml")
                            End If
                        Finally
                            oZip.Dispose()
                        End Try
                    End Try

                    Dim TPQImport As TTImportTPQ = New TTImportTPQ
                    If bLoadedFromSession Then
                        oSession = TPQImport.LoadQuestionListXMLFromSession(XMLDoc)
                    Else
                        oSession = TPQImport.LoadQuestionListXML(XMLDoc)
                    End If

                    ' Exit Try skips setting the working directory. The Nothing result is then
                    ' reported by the check after the Try.
                    If oSession Is Nothing Then Exit Try
                    oSession.WorkingDirectory = sWorkingDirectory
                Case ".TKY"
                    sList = File.ReadAllText(sFile)
                    XMLDoc = New XmlDocument
                    XMLDoc.XmlResolver = Nothing
                    ' Parse errors are swallowed here, so the answer-key importer receives the
                    ' document in whatever state LoadXml left it.
                    Try
                        XMLDoc.LoadXml(sList)
                    Catch ex As Exception
                    End Try

                    If XMLDoc Is Nothing Then Exit Try
                    Dim TKYImport As TTImportTKY = New TTImportTKY
                    oSession = TKYImport.LoadAnswerKeyXML(XMLDoc)
                Case ".XML"
                    ' Datawise XML
                    oSession = LoadDatawiseXML(sFile, sWorkingDirectory, DisplayMessages)
            End Select

        Catch
            TTMsgBox.ShowForm(My.Resources.Localization.UnknowErrorQuestionList, vbOKOnly, My.Resources.Localization.UnknownError)
            Return Nothing
        End Try

        If oSession Is Nothing Then
            If DisplayMessages Then Repository.DisplayCorruptedFileMessage(sFile)
            Return Nothing 'invalid selection, try again
        End If

        ' FileName is set to the source first, so that the Path and Extension assignments apply to
        ' it. FreeFileName then checks that final target against the disk and the repository.
        oSession.FileName = sFile
        oSession.Path = sDirectory
        oSession.Extension = ".tpqx"
        oSession.FileName = FreeFileName(oSession.FileName)
        oSession.Name = oSession.PlainFileName
        oSession.WorkingDirectory = sWorkingDirectory

        If bSaveFile Then
            Repository.SaveQuestionListFile(oSession, oSession.FileName)
        End If

        Return oSession

    End Function

    ''' <summary>
    ''' Copies the file unchanged into sDirectory under a free name and returns the new full path.
    ''' It returns Nothing when the source is missing or the copy fails. The working folder is
    ''' cleared under the same rules as in ImportQuestionList.
    ''' </summary>
    Public Function ImportPowerPointFile(sFile As String, sDirectory As String, Optional ByVal bSaveFile As Boolean = True, Optional ByVal sWorkingDirectory As String = "") As String
        ' Create working qxt directory with file contents (unzip if nec)
        'Return tmp.tqz or tmp.qxt without guid/courseid (not yet in repository)

        If sDirectory Is Nothing Or sDirectory = "" Then sDirectory = Repository.QuestionListDirectory
        If Not sDirectory.EndsWith("\") Then sDirectory = sDirectory & "\"
        If Not Directory.Exists(sDirectory) Then
            Try
                Directory.CreateDirectory(sDirectory)
            Catch ex As Exception

            End Try
        End If

        If Not File.Exists(sFile) Then
            TTMsgBox.ShowForm(My.Resources.Localization.FileNotFoundAtLocation, vbOKOnly, My.Resources.Localization.FileDNE)
            Return Nothing
        End If

        If sWorkingDirectory <> "" Then
            DeleteIfExists(sWorkingDirectory)
            Directory.CreateDirectory(sWorkingDirectory)
        Else
            sWorkingDirectory = Repository.WorkingQuestionListPath
        End If

        If bSaveFile Then
            DeleteIfExists(sWorkingDirectory)
            Directory.CreateDirectory(sWorkingDirectory)
        End If

        Try
            ' The copy keeps the source's file name after its last backslash, and FreeFileName
            ' adds " (n)" if that name is taken in sDirectory.
            Dim newfilename As String = FreeFileName(sDirectory & sFile.Substring(sFile.LastIndexOf("\") + 1))
            File.Copy(sFile, newfilename)
            Return newfilename
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing for a file not ending in .tqz, for an archive without QuestionData.xml, and
    ''' when the securefile type is not "DraleZa Question File". Every entry inside WorkingPath is
    ''' extracted, including QuestionData.xml, whose extracted copy is deleted after parsing.
    ''' </summary>
    Public Function LoadQuestionPointFile(sFile As String, WorkingPath As String) As TTSession
        ' Extract tqz file to working directory and load Question Point XML object
        Dim oSession As TTSession = Nothing

        If Not sFile.EndsWith(".tqz", StringComparison.CurrentCultureIgnoreCase) Then Return Nothing

        Dim XMLDoc As XmlDocument = Nothing
        Dim oZip As New ZipFile
        oZip = ZipFile.Read(sFile)
        Try

            Dim SessionXMLMemStream As MemoryStream
            For Each entry As ZipEntry In oZip
                If entry.FileName = "QuestionData.xml" Then
                    SessionXMLMemStream = New MemoryStream
                    entry.Extract(SessionXMLMemStream)
                    SessionXMLMemStream.Seek(0, SeekOrigin.Begin)
                    Exit For
                End If
            Next

            ' Extract all to WorkingPath
            If Not Directory.Exists(Directory.GetParent(WorkingPath).FullName) Then
                Directory.CreateDirectory(Directory.GetParent(WorkingPath).FullName)
            End If
            For Each entry As ZipEntry In oZip
                If IsInsideFolder(WorkingPath, entry.FileName) Then entry.Extract(WorkingPath)
            Next

            If SessionXMLMemStream IsNot Nothing Then
                'Process data into TTSession object
                XMLDoc = New XmlDocument
                XMLDoc.XmlResolver = Nothing
                XMLDoc.Load(SessionXMLMemStream)

                ' The XPath "securefile" matches only a root element with that name, so any other
                ' root leaves oSession as Nothing.
                Dim securefilenode As XmlElement = XMLDoc.SelectSingleNode("securefile")
                If securefilenode IsNot Nothing Then
                    ' A securefile element without a type attribute makes .Value throw, and that
                    ' exception reaches the caller after the archive is disposed.
                    Dim importSourceName As String = securefilenode.Attributes("type").Value
                    Select Case importSourceName
                        Case "DraleZa Question File"
                            Dim tqzImport As New TTImportTQZ
                            ' The same XmlDocument is reloaded from the decrypted text, so the
                            ' importer reads the inner question data and not the wrapper.
                            XMLDoc.LoadXml(tqzImport.DecryptSecureFile(securefilenode.InnerText))
                            oSession = tqzImport.LoadQuestionListXML(XMLDoc)
                    End Select
                End If
                DeleteIfExists(WorkingPath & "QuestionData.xml")
            End If

        Finally
            oZip.Dispose()
        End Try
        If oSession IsNot Nothing Then oSession.WorkingDirectory = WorkingPath
        Return oSession

    End Function

    ''' <summary>
    ''' Resolves the entry name against the base folder, with ".." collapsed, and accepts it only if
    ''' the result starts with the base plus a trailing separator. Example: base C:\W with
    ''' "Screenshots/1.jpg" gives C:\W\Screenshots\1.jpg, which is accepted, while "../x.jpg" gives
    ''' C:\x.jpg, which is rejected. The trailing separator stops C:\W2\a from passing as inside
    ''' C:\W.
    ''' </summary>
    Private Function IsInsideFolder(sBase As String, sEntryName As String) As Boolean
        Dim sRoot As String = Path.GetFullPath(sBase)
        If Not sRoot.EndsWith(Path.DirectorySeparatorChar.ToString()) Then sRoot &= Path.DirectorySeparatorChar
        Dim sTarget As String = Path.GetFullPath(Path.Combine(sRoot, sEntryName.Replace("/"c, Path.DirectorySeparatorChar)))
        Return sTarget.StartsWith(sRoot, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The parameter named File hides System.IO.File inside this function, so File here is the path
    ''' string.
    ''' </summary>
    Private Function LoadDatawiseXML(File As String, WorkingPath As String, Optional DisplayMessages As Boolean = True) As TTSession
        ' Read Datawise XML into a questions object
        Dim oSession As TTSession = Nothing

        If Not File.EndsWith(".xml", StringComparison.CurrentCultureIgnoreCase) Then Return Nothing

        Dim XMLDoc As New XmlDocument
        XMLDoc.XmlResolver = Nothing
        Dim import As New TTImportXML
        Try
            ' When loading fails, the document is set to Nothing and the importer is still called.
            ' The importer's ErrorMessage, if set, is the only report shown.
            XMLDoc.Load(File)
        Catch ex As Exception
            XMLDoc = Nothing
        End Try
        oSession = import.LoadQuestionListXML(XMLDoc)

        If DisplayMessages AndAlso Not IsNothing(import.ErrorMessage) Then TTMsgBox.ShowForm(import.ErrorMessage, vbOKOnly, "DraleZa")

        If oSession IsNot Nothing Then oSession.WorkingDirectory = WorkingPath
        Return oSession
    End Function

    ''' <summary>
    ''' Holds one import outcome per file for the summary dialog. OriginalFile is set in the
    ''' constructor, and NewFile only once ImportSession has added a session.
    ''' </summary>
    Friend Class FileImportResult
        Public Property OriginalFile As String
        Public Property NewFile As String
        Public Property Course As String
        Public Property Session As String
        Public Property ImportCondition As frmSessionImport.ImportConditions
        Public Property ImportAction As frmSessionImport.ImportOptions
        Public Property NewCourse As Boolean = False

        Public ReadOnly Property WasRenamed As Boolean
            Get
                ' Only the parts after the last backslash are compared, so a move to another
                ' folder under the same name is not a rename. Example: C:\A\Quiz.tpzx becoming
                ' D:\S\Quiz (1).tpzx gives True. This reads NewFile, so it needs a completed add.
                Return Not _OriginalFile.Substring(_OriginalFile.LastIndexOf("\") + 1) = _NewFile.Substring(_NewFile.LastIndexOf("\") + 1)
            End Get
        End Property

        Public Sub New(sFile As String)
            _OriginalFile = sFile
        End Sub

        Public ReadOnly Property ActionDescription As String
            Get
                ' Cancel, Ignore and UpdateLocation get fixed texts, and Ignore picks its text
                ' from the condition. Every other action is worded by condition first, then by
                ' rename and new-course flags. Example: not renamed with NewCourse True gives the
                ' AddedToNewY text with the course name.
                Select Case ImportAction
                    Case frmSessionImport.ImportOptions.Cancel
                        Return My.Resources.Localization.Canceled
                    Case frmSessionImport.ImportOptions.Ignore
                        If ImportCondition = frmSessionImport.ImportConditions.InvalidSession Then Return My.Resources.Localization.ErrorNotImported
                        If ImportCondition = frmSessionImport.ImportConditions.InvalidFileType Then Return My.Resources.Localization.UnsupportedFileType
                        Return My.Resources.Localization.Skipped
                    Case frmSessionImport.ImportOptions.UpdateLocation
                        Return My.Resources.Localization.UpdatedLocation
                    Case Else
                        ' This branch is reached only for actions that ImportSession carries
                        ' through to setting NewFile, so _NewFile holds the saved path here.
                        Dim NewFilename As String = _NewFile.Substring(_NewFile.LastIndexOf("\") + 1)

                        If ImportCondition = frmSessionImport.ImportConditions.LegacySession Then Return DisplayString(My.Resources.Localization.ConvertedXAddedToY, NewFilename, Course)

                        If ImportCondition = frmSessionImport.ImportConditions.FileDoesNotExist Then Return My.Resources.Localization.ErrorNotImported

                        If WasRenamed Then
                            If _NewCourse Then
                                Return DisplayString(My.Resources.Localization.RenameXAddedToNewY, NewFilename, Course)
                            Else
                                Return DisplayString(My.Resources.Localization.RenameXAddedToY, NewFilename, Course)
                            End If
                        Else
                            If _NewCourse Then
                                Return DisplayString(My.Resources.Localization.AddedToNewY, Course)
                            Else
                                Return DisplayString(My.Resources.Localization.AddedToY, Course)
                            End If
                        End If

                End Select

            End Get

        End Property

    End Class


End Module
