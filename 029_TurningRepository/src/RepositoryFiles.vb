' Question list (.tpqx) and session (.tpzx) files, course archives (.tprx), backups, recycling and question list templates.
Imports System.IO
Imports System.IO.Compression
Imports System.Text

Partial Public Module Repository

    ' A .tpqx is a zip of QuestionList.xml (TTSession.SaveQuestionList) and the list's working folder
    ' (images, passages). A .tpzx is a zip of TTSession.xml (TTSession.Save), TTSession.dat (the
    ' repository ID as ASCII), Metadata.xml (TTSessionMetaData) and the session's working folder.
    Friend Const QUESTIONLIST_ENTRY As String = "QuestionList.xml"
    Friend Const SESSION_ENTRY As String = "TTSession.xml"
    Friend Const REPOSITORYID_ENTRY As String = "TTSession.dat"
    Friend Const METADATA_ENTRY As String = "Metadata.xml"
    ''' <summary>
    ''' These names are never copied from a working folder on save. On load they are read into
    ''' memory instead of extracted. TPSession.xml is in the list as well.
    ''' </summary>
    Private ReadOnly ControlEntries As String() = {QUESTIONLIST_ENTRY, SESSION_ENTRY, REPOSITORYID_ENTRY, METADATA_ENTRY, "TPSession.xml"}

    Public ReadOnly Property QuestionListTemplates As New List(Of TTQuestionListTemplate)

    Private Function RelativeName(ByVal root As String, ByVal sFile As String) As String
        Dim sRoot As String = WithSeparator(Path.GetFullPath(root))
        ' Gives the path after root, using "/" as zip entry names do. Root C:\W and file
        ' C:\W\Img\a.png give Img/a.png. sFile must lie under root.
        Return Path.GetFullPath(sFile).Substring(sRoot.Length).Replace(Path.DirectorySeparatorChar, "/"c)
    End Function

    Private Sub WriteArchive(ByVal sFile As String, ByVal entries As Dictionary(Of String, Byte()), ByVal sourceDirectory As String, ByVal skipScreenshots As Boolean)
        ' The archive is first written to a .tmp beside the target, and the target is replaced
        ' only once the zip is complete. A failure part way leaves the previous file untouched;
        ' File.Create overwrites any old .tmp.
        Dim sTemp As String = sFile & ".tmp"
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(sFile)))
        Using fs As FileStream = File.Create(sTemp), zip As New ZipArchive(fs, ZipArchiveMode.Create)
            For Each entry In entries
                Using s As Stream = zip.CreateEntry(entry.Key).Open()
                    s.Write(entry.Value, 0, entry.Value.Length)
                End Using
            Next
            If Not String.IsNullOrEmpty(sourceDirectory) AndAlso Directory.Exists(sourceDirectory) Then
                For Each f In Directory.GetFiles(sourceDirectory, "*", SearchOption.AllDirectories)
                    Dim name As String = RelativeName(sourceDirectory, f)
                    ' Working-folder files named like control entries are left out, so the entries
                    ' written above are the only copies. Backups can also leave out the
                    ' Screenshots folder.
                    If Array.IndexOf(ControlEntries, name) >= 0 OrElse (skipScreenshots AndAlso name.StartsWith("Screenshots/")) Then Continue For
                    zip.CreateEntryFromFile(f, name)
                Next
            End If
        End Using
        ' File.Move will not overwrite a file, so the old one is deleted first.
        If File.Exists(sFile) Then File.Delete(sFile)
        File.Move(sTemp, sFile)
    End Sub

    ''' <summary>Clears the working folder, extracts the files into it and returns the control entries.</summary>
    Private Function ReadArchive(ByVal sFile As String, ByVal sWorkingPath As String) As Dictionary(Of String, Byte())
        Dim result As New Dictionary(Of String, Byte())
        ' Files from an earlier load are removed before extracting.
        TTDirectory.ClearFolder(sWorkingPath)
        Dim sRoot As String = WithSeparator(Path.GetFullPath(sWorkingPath))
        Using zip As ZipArchive = ZipFile.OpenRead(sFile)
            For Each entry In zip.Entries
                ' Entries are matched by full name, so only entries at the zip's top level count
                ' as control entries.
                If Array.IndexOf(ControlEntries, entry.FullName) >= 0 Then
                    Using s = entry.Open(), ms As New MemoryStream
                        s.CopyTo(ms)
                        result(entry.FullName) = ms.ToArray
                    End Using
                ElseIf entry.Name <> "" Then
                    Dim sTarget As String = Path.GetFullPath(Path.Combine(sRoot, entry.FullName.Replace("/"c, Path.DirectorySeparatorChar)))
                    ' Entries that would land outside the working folder are skipped.
                    If Not sTarget.StartsWith(sRoot, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Directory.CreateDirectory(Path.GetDirectoryName(sTarget))
                    entry.ExtractToFile(sTarget, True)
                End If
            Next
        End Using
        Return result
    End Function

    Public Function SaveQuestionListFile(ByVal oSession As TTSession, ByVal sFileName As String) As Boolean
        Try
            Dim entries As New Dictionary(Of String, Byte()) From {{QUESTIONLIST_ENTRY, oSession.SaveQuestionList().ToArray}}
            WriteArchive(sFileName, entries, oSession.WorkingDirectory, False)
            ' A FileName that is already set is kept, so saving to another path does not change
            ' it.
            If String.IsNullOrEmpty(oSession.FileName) Then oSession.FileName = sFileName
            ' Clean is reached only after the archive was written.
            oSession.Clean()
            Return True
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "SaveQuestionListFile " & sFileName, ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>Nothing when the file is missing or not a question list.</summary>
    Public Function LoadQuestionListFile(ByVal sFile As String, ByVal sWorkingPath As String, Optional ByVal allowAnonymousQuestions As Boolean = True) As TTSession
        Try
            If String.IsNullOrEmpty(sFile) OrElse Not File.Exists(sFile) Then Return Nothing
            Dim entries = ReadArchive(sFile, sWorkingPath)
            ' A zip without QuestionList.xml, such as a session file, gives Nothing, but its files
            ' have already been extracted into sWorkingPath.
            If Not entries.ContainsKey(QUESTIONLIST_ENTRY) Then Return Nothing
            Dim oSession As New TTSession(TTSessionType.QuestionList)
            oSession.LoadQuestionList(New MemoryStream(entries(QUESTIONLIST_ENTRY)), Nothing, allowAnonymousQuestions)
            oSession.FileName = sFile
            oSession.WorkingDirectory = WithSeparator(sWorkingPath)
            Return oSession
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "LoadQuestionListFile " & sFile, ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>Writes the session (with oMetaData, else its own metadata) to sFileName; False on failure.</summary>
    Public Function SaveSessionFile(ByVal oSession As TTSession, ByVal oMetaData As TTSessionMetaData, ByVal sFileName As String, Optional ByVal bPrompt As Boolean = False) As Boolean
        Try
            ' Metadata passed in takes precedence over the session's own. When there is neither,
            ' no Metadata.xml is written.
            WriteArchive(sFileName, SessionEntries(oSession, If(oMetaData, oSession.MetaData)), oSession.WorkingDirectory, False)
            If String.IsNullOrEmpty(oSession.FileName) Then oSession.FileName = sFileName
            oSession.Clean()
            Return True
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "SaveSessionFile " & sFileName, ex.ToString)
            ' The failure is always logged; the user sees a message only when bPrompt is set.
            If bPrompt Then RaiseDisplayMessage("The session could not be saved to " & sFileName & ".", MsgBoxStyle.OkOnly, "Save Session")
            Return False
        End Try
    End Function

    Private Function SessionEntries(ByVal oSession As TTSession, ByVal oMetaData As TTSessionMetaData) As Dictionary(Of String, Byte())
        Dim entries As New Dictionary(Of String, Byte()) From {
            {SESSION_ENTRY, oSession.Save().ToArray},
            {REPOSITORYID_ENTRY, Encoding.ASCII.GetBytes(oSession.RepositoryID.ToString)}}
        If oMetaData IsNot Nothing Then entries(METADATA_ENTRY) = oMetaData.Save().ToArray
        Return entries
    End Function

    ''' <summary>Nothing when the file is missing or not a session.</summary>
    Public Function LoadSessionFile(ByVal sFile As String, ByVal sWorkingPath As String, Optional ByVal oCounts As QuestionTypeCounts = Nothing) As TTSession
        Try
            If String.IsNullOrEmpty(sFile) OrElse Not File.Exists(sFile) Then Return Nothing
            Dim entries = ReadArchive(sFile, sWorkingPath)
            If Not entries.ContainsKey(SESSION_ENTRY) Then Return Nothing
            Dim oSession As New TTSession()
            ' Load returning False rejects the whole file.
            If Not oSession.Load(New MemoryStream(entries(SESSION_ENTRY)), oCounts) Then Return Nothing
            If entries.ContainsKey(METADATA_ENTRY) Then
                Dim oMeta As New TTSessionMetaData
                ' Metadata that fails to load is dropped, and the session still opens without it.
                If oMeta.LoadFile(New MemoryStream(entries(METADATA_ENTRY))) Then oSession.MetaData = oMeta
            End If
            ' Trim removes surrounding whitespace before parsing. A malformed id throws, is caught
            ' below, and makes the whole load return Nothing.
            If entries.ContainsKey(REPOSITORYID_ENTRY) Then oSession.RepositoryID = New Guid(Encoding.ASCII.GetString(entries(REPOSITORYID_ENTRY)).Trim)
            oSession.FileName = sFile
            oSession.WorkingDirectory = WithSeparator(sWorkingPath)
            ' Cleaned after FileName and WorkingDirectory are set, so a freshly loaded session
            ' starts unchanged.
            oSession.Clean()
            Return oSession
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "LoadSessionFile " & sFile, ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes a course archive (.tprx): a zip of the course's file as kept under Courses (its participant lists and
    ''' grade columns; a special course has none) and each of its session files under Sessions/. False on failure.
    ''' </summary>
    Public Function ArchiveCourse(ByVal oCourse As TTCourseInfo, ByVal sFileName As String) As Boolean
        Try
            Dim entries As New Dictionary(Of String, Byte())
            ' The course file is stored at the archive's top level under its own name.
            If Not oCourse.IsSpecialCourse Then entries(Path.GetFileName(oCourse.OpenCourse.CourseFile)) = File.ReadAllBytes(oCourse.OpenCourse.CourseFile)
            ' A manual grade column has no file; it is in the course's file.
            For Each oInfo In oCourse.Sessions.Where(Function(s) s.FilePath <> "")
                Dim sName As String = "Sessions/" & Path.GetFileName(oInfo.FilePath)
                ' When two sessions share a file name, the later one is stored as Sessions/ plus
                ' its repository ID and the original extension.
                If entries.ContainsKey(sName) Then sName = "Sessions/" & oInfo.RepositoryID.ToString & Path.GetExtension(oInfo.FilePath)
                entries(sName) = File.ReadAllBytes(oInfo.FilePath)
            Next
            ' With no source folder, only these entries go into the archive.
            WriteArchive(sFileName, entries, Nothing, False)
            Return True
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "ArchiveCourse " & sFileName, ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>Copies a saved file into the secondary save location, when one is set.</summary>
    Public Function SecondarySave(ByVal sFile As String) As Boolean
        Dim sFolder As String = Settings.SecondarySaveLocation
        ' Returns False and copies nothing when no location is set or the file is missing.
        If String.IsNullOrEmpty(sFolder) OrElse Not File.Exists(sFile) Then Return False
        Try
            Directory.CreateDirectory(sFolder)
            ' The copy keeps the file name and overwrites an earlier copy in that folder.
            File.Copy(sFile, Path.Combine(sFolder, Path.GetFileName(sFile)), True)
            Return True
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "SecondarySave " & sFile, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Saves a dated copy of the session into the backup folder; returns its path, or Nothing.</summary>
    Public Function SaveBackupSessionFile(ByVal oSession As TTSession, ByVal oMetaData As TTSessionMetaData) As String
        Dim sName As String = If(String.IsNullOrEmpty(oSession.FileName), "Session", Path.GetFileNameWithoutExtension(oSession.FileName))
        ' A time stamp to the second plus FreeFileName keeps repeated backups of the same session
        ' from colliding. A session without a file name is backed up as "Session".
        Dim sFile As String = TTDirectory.FreeFileName(RepositoryBackupDirectory & sName & " " & Now.ToString("yyyy-MM-dd HH-mm-ss") & ".tpzx")
        Try
            ' Backups leave out the Screenshots folder.
            WriteArchive(sFile, SessionEntries(oSession, If(oMetaData, oSession.MetaData)), oSession.WorkingDirectory, True)
            Return sFile
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "SaveBackupSessionFile " & sFile, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>Deletes the backups last written before dOlderThan.</summary>
    Public Sub DeleteBackupData(ByVal dOlderThan As Date)
        If Not Directory.Exists(RepositoryBackupDirectory) Then Return
        For Each f In Directory.GetFiles(RepositoryBackupDirectory)
            ' Age is judged by the file's last write time, not by the time stamp in its name.
            If File.GetLastWriteTime(f) < dOlderThan Then TTDirectory.DeleteIfExists(f)
        Next
    End Sub

    ''' <summary>Sends a file to the recycle bin and drops it from the repository.</summary>
    Public Sub RecycleFile(ByVal sFile As String)
        ' The file goes to the recycle bin first. If that throws, RemoveFile is not reached.
        FileIO.FileSystem.DeleteFile(sFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        RemoveFile(sFile)
    End Sub

    Public Sub RecycleDirectory(ByVal sDirectory As String)
        ' Unlike RecycleFile, this drops nothing from the repository.
        FileIO.FileSystem.DeleteDirectory(sDirectory, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
    End Sub

    Public Sub LoadQuestionListTemplates()
        ' The list is cleared first, so a missing file leaves it empty.
        QuestionListTemplates.Clear()
        Dim sFile As String = MasterDirectory & "QuestionListTemplates.xml"
        If Not File.Exists(sFile) Then Return
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(sFile, New Xml.XmlReaderSettings With {.IgnoreWhitespace = True})
            ' Load leaves the reader past the template's end element, so the loop reads on only otherwise.
            While Not reader.EOF
                If reader.NodeType = Xml.XmlNodeType.Element AndAlso reader.Name = "questionlisttemplate" Then
                    Dim oTemplate As New TTQuestionListTemplate
                    oTemplate.Load(reader)
                    QuestionListTemplates.Add(oTemplate)
                Else
                    ' Any node other than a template start element is stepped over.
                    reader.Read()
                End If
            End While
        End Using
    End Sub

    Public Sub SaveQuestionListTemplates()
        Directory.CreateDirectory(MasterDirectory)
        ' Rewrites the whole file from the current list; an empty list gives an empty root
        ' element.
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(MasterDirectory & "QuestionListTemplates.xml", New Xml.XmlWriterSettings With {.Indent = True})
            writer.WriteStartElement("questionlisttemplates")
            For Each oTemplate In QuestionListTemplates
                oTemplate.Save(writer, True)
            Next
            writer.WriteEndElement()
        End Using
    End Sub

End Module
