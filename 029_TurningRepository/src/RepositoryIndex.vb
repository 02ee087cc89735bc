' The repository's index: courses, the sessions filed under them and the other session files it knows (Repository.xml).
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Partial Public Module Repository

    ''' <summary>
    ''' Update stores the member's name in the index and LoadIndex reads it back with Enum.TryParse.
    ''' If a stored name no longer matches a member, TryParse yields the enum default, so SortedBy
    ''' becomes Name.
    ''' </summary>
    Public Enum RepositorySortType
        Name
        DateCreated
    End Enum

    ''' <summary>
    ''' Sets the order of the user's courses in ActiveCourses only; the special courses keep their
    ''' fixed places whatever this is.
    ''' </summary>
    Public Property SortedBy As RepositorySortType = RepositorySortType.Name

    ''' <summary>
    ''' The special courses use the name-only constructor, so they have Guid.Empty as CourseID and
    ''' no course file, and the index refers to them by name through Key.
    ''' </summary>
    Public ReadOnly Auto As New TTCourseInfo("Auto")
    Public ReadOnly Anonymous As New TTCourseInfo("Anonymous")
    Public ReadOnly Merged As New TTCourseInfo("Merged")
    Public ReadOnly Simulated As New TTCourseInfo("Simulated")
    Public ReadOnly Acuity As New TTCourseInfo("Acuity")
    Public ReadOnly IGOR As New TTCourseInfo("IGOR")
    ''' <summary>
    ''' Auto must stay at position 0, because ActiveCourses puts Auto first itself and then skips
    ''' element 0. Lookups walk this array before _courses, so a special course is found before any
    ''' user course.
    ''' </summary>
    Private ReadOnly _special As TTCourseInfo() = {Auto, Anonymous, Merged, Simulated, Acuity, IGOR}
    ''' <summary>
    ''' Holds the user's courses only, in load or creation order; Update writes them to the index in
    ''' this order.
    ''' </summary>
    Private ReadOnly _courses As New List(Of TTCourseInfo)
    ''' <summary>
    ''' Holds every file the index records, filed or not. A TTSessionInfo is also in its course's
    ''' Sessions, so both lists have to change together. Manual columns sit in Sessions but never
    ''' here.
    ''' </summary>
    Private ReadOnly _files As New List(Of TTRepositoryFile)
    ''' <summary>
    ''' A case-insensitive substring read by ActiveCourses and TTCourseInfo.ActiveSessions; "" means
    ''' no filtering.
    ''' </summary>
    Private _filter As String = ""
    ''' <summary>
    ''' MakeDirty sets this; Update writes the index only while it is True and clears it afterwards.
    ''' </summary>
    Private _dirty As Boolean = False

    ''' <summary>The user's courses.</summary>
    Public ReadOnly Property Courses As List(Of TTCourseInfo)
        Get
            Return _courses
        End Get
    End Property
    Public ReadOnly Property CourseCount As Integer
        Get
            Return _courses.Count
        End Get
    End Property
    Public ReadOnly Property Course(ByVal index As Integer) As TTCourse
        Get
            ' The index counts _courses, so it reaches only the user's courses; the course data is
            ' loaded from its file on first use.
            Return _courses(index).OpenCourse
        End Get
    End Property

    ''' <summary>Auto first, then the courses that pass the filter in SortedBy order, then the other special courses holding sessions.</summary>
    Public ReadOnly Property ActiveCourses As List(Of TTCourseInfo)
        Get
            Dim result As New List(Of TTCourseInfo) From {Auto}
            ' A course passes when the filter is empty, its name contains the filter, or any of
            ' its session names does. Example: with filter "bio", "Biology 1" passes by its name,
            ' and "Chemistry" passes by holding a session named "bio quiz".
            Dim shown = _courses.Where(Function(c) _filter = "" OrElse c.Name.IndexOf(_filter, StringComparison.CurrentCultureIgnoreCase) >= 0 OrElse c.ActiveSessions.Count > 0)
            If SortedBy = RepositorySortType.Name Then
                result.AddRange(shown.OrderBy(Function(c) c.Name, StringComparer.CurrentCultureIgnoreCase))
            Else
                ' Sorting by date reads DateCreated, which opens every shown course's file through
                ' OpenCourse.
                result.AddRange(shown.OrderBy(Function(c) c.DateCreated))
            End If
            ' Skip(1) drops Auto, which is already first. The other special courses show only
            ' while they hold at least one session, and the filter does not apply to them.
            result.AddRange(_special.Skip(1).Where(Function(c) c.SessionCount > 0))
            Return result
        End Get
    End Property
    Public ReadOnly Property ActiveCourse(ByVal index As Integer) As TTCourseInfo
        Get
            ' ActiveCourses rebuilds the whole list on each call, so an index refers to the same
            ' course only while filter, sort order and sessions stay unchanged.
            Return ActiveCourses(index)
        End Get
    End Property

    ''' <summary>Limits ActiveSessions (and the courses shown) to names containing the text; "" shows all.</summary>
    Public Sub Filter(ByVal sText As String)
        ' Nothing is stored as "", so the filter comparisons never meet a null.
        _filter = If(sText, "")
    End Sub
    Friend ReadOnly Property FilterText As String
        Get
            Return _filter
        End Get
    End Property

    Public Function FindCourse(ByVal courseID As Guid) As TTCourseInfo
        ' Only user courses are searched; the special courses, all with Guid.Empty, are never
        ' returned here.
        Return _courses.FirstOrDefault(Function(c) c.CourseID = courseID)
    End Function

    Private Function SamePath(ByVal a As String, ByVal b As String) As Boolean
        ' Empty paths never match, so manual columns, which have no file, are never found,
        ' replaced or removed by path.
        If String.IsNullOrEmpty(a) OrElse String.IsNullOrEmpty(b) Then Return False
        ' Both paths are made absolute first, so a relative and an absolute spelling of the same
        ' file compare equal; case is ignored.
        Return String.Equals(Path.GetFullPath(a), Path.GetFullPath(b), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function FindRepositoryFileByPath(ByVal sPath As String) As TTRepositoryFile
        ' Register keeps at most one entry for each full path, so the first match is the only one.
        Return _files.FirstOrDefault(Function(f) SamePath(f.Path, sPath))
    End Function

    Public Function FindRepositoryFileByGUID(ByVal repositoryID As Guid) As TTRepositoryFile
        Return _files.FirstOrDefault(Function(f) f.RepositoryID = repositoryID)
    End Function

    Public Function FindSessionInfoByRepositoryID(ByVal repositoryID As Guid) As TTSessionInfo
        ' Only the Sessions lists are walked, special courses first, so a file filed under no
        ' course is never returned here.
        For Each c In _special.Concat(_courses)
            Dim info As TTSessionInfo = c.Session(repositoryID)
            If info IsNot Nothing Then Return info
        Next
        Return Nothing
    End Function

    ''' <summary>Records a file the repository knows but files under no course (such as a skipped import).</summary>
    Public Sub AddFile(ByVal sPath As String, ByRef repositoryID As Guid)
        ' The ID is only read here; ByRef lets callers pass their own variable.
        Register(New TTRepositoryFile(repositoryID, sPath))
    End Sub

    Friend Sub Register(ByVal oFile As TTRepositoryFile)
        ' Drops any other entry with the same full path, so the newest record for a file wins. An
        ' entry that is already listed is kept in place and not added twice.
        _files.RemoveAll(Function(f) f IsNot oFile AndAlso SamePath(f.Path, oFile.Path))
        If Not _files.Contains(oFile) Then _files.Add(oFile)
        MakeDirty()
    End Sub

    Friend Sub RemoveFile(ByVal sPath As String)
        ' ToList copies the matches first, because _files changes inside the loop. A removed
        ' session also leaves its course, which drops its data from the course and saves the
        ' course file.
        For Each oFile In _files.Where(Function(f) SamePath(f.Path, sPath)).ToList
            _files.Remove(oFile)
            Dim info = TryCast(oFile, TTSessionInfo)
            If info IsNot Nothing AndAlso info.Course IsNot Nothing Then info.Course.RemoveSession(info)
        Next
        ' Here only RemoveSession marks the index dirty, so the file is written when a filed
        ' session was among the matches or an earlier change is still pending.
        Update()
    End Sub

    Public Sub ChangePath(ByVal oFile As TTRepositoryFile, ByVal sNewPath As String)
        ' Neither checks for duplicates nor writes anything; the new path reaches disk at the next
        ' Update.
        oFile.Path = sNewPath
        MakeDirty()
    End Sub

    ''' <summary>
    ''' Makes a course whose master list is a copy of oList. The course takes the list's GUID unless
    ''' bKeepGUID is False or a course already has it.
    ''' </summary>
    Public Function CreateCourse(ByVal oList As TTParticipantList, Optional ByVal bKeepGUID As Boolean = True) As TTCourse
        Dim courseID As Guid = oList.GUID
        ' A fresh GUID is used when it is asked for, when the list has none, or when a course
        ' already owns that GUID. Example: a second course from a list with GUID G gets a new
        ' GUID. So no two courses share an ID and none has Guid.Empty.
        If Not bKeepGUID OrElse courseID = Guid.Empty OrElse FindCourse(courseID) IsNot Nothing Then courseID = Guid.NewGuid
        ' The course owns a copy of the list, so later edits to oList do not reach it.
        Dim oCourse As New TTLiveCourse(courseID, oList.MakeCopy(True))
        ' Grade entries are keyed by participant ID; an imported roster comes without IDs.
        For Each oPart In oCourse.MasterList.Participants.Where(Function(p) String.IsNullOrEmpty(p.ID))
            oPart.ID = Guid.NewGuid.ToString
        Next
        ' This constructor also sets oCourse.Info to the new entry, which CourseFor returns
        ' through .Info.
        Dim info As New TTCourseInfo(oCourse)
        _courses.Add(info)
        ' The course file is saved before the index is written, so the index written next names a
        ' course whose file already exists.
        oCourse.SaveFile()
        MakeDirty()
        Update()
        Return oCourse
    End Function

    Public Sub MakeDirty()
        _dirty = True
    End Sub

    ''' <summary>Writes the index when it has changed.</summary>
    Public Sub Update()
        ' When nothing has changed, no disk access happens at all.
        If Not _dirty Then Return
        ' MasterDirectory is joined to the file name by plain concatenation, so it has to end with
        ' a directory separator.
        Directory.CreateDirectory(MasterDirectory)
        ' The whole file is rewritten each time. The Using block closes it before _dirty is
        ' cleared, so an exception leaves the index marked dirty for the next call.
        Using w As XmlWriter = XmlWriter.Create(MasterDirectory & "Repository.xml", New XmlWriterSettings With {.Indent = True})
            w.WriteStartElement("repository")
            w.WriteAttributeString("sortedby", SortedBy.ToString)
            ' A course keeps only its ID and name here; everything else is in its own file, which
            ' OpenCourse loads.
            For Each c In _courses
                w.WriteStartElement("course")
                w.WriteAttributeString("id", c.CourseID.ToString)
                w.WriteAttributeString("name", c.Name)
                w.WriteEndElement()
            Next
            For Each f In _files
                w.WriteStartElement("file")
                w.WriteAttributeString("id", f.RepositoryID.ToString)
                w.WriteAttributeString("path", f.Path)
                Dim info = TryCast(f, TTSessionInfo)
                ' A filed session also gets its course's Key and its display name. An unfiled file
                ' has only id and path, and LoadIndex tells the two kinds apart by this.
                If info IsNot Nothing AndAlso info.Course IsNot Nothing Then
                    w.WriteAttributeString("course", info.Course.Key)
                    w.WriteAttributeString("name", info.Name)
                End If
                w.WriteEndElement()
            Next
            w.WriteEndElement()
        End Using
        ' Cleared only after the file was written without an exception.
        _dirty = False
    End Sub

    ''' <summary>
    ''' Replaces all in-memory state from Repository.xml. The special courses are shared objects, so
    ''' their session lists are emptied rather than recreated.
    ''' </summary>
    Private Sub LoadIndex()
        _courses.Clear()
        _files.Clear()
        For Each c In _special
            c.Sessions.Clear()
        Next
        Dim sFile As String = MasterDirectory & "Repository.xml"
        If File.Exists(sFile) Then
            ' With no XmlResolver, loading does not fetch external DTDs or entities.
            Dim doc As New XmlDocument With {.XmlResolver = Nothing}
            doc.Load(sFile)
            [Enum].TryParse(doc.DocumentElement.GetAttribute("sortedby"), SortedBy)
            For Each node As XmlElement In doc.DocumentElement.SelectNodes("course")
                ' A malformed id attribute makes the Guid constructor throw and stops the load.
                _courses.Add(New TTCourseInfo(New Guid(node.GetAttribute("id")), node.GetAttribute("name")))
            Next
            For Each node As XmlElement In doc.DocumentElement.SelectNodes("file")
                Dim id As New Guid(node.GetAttribute("id"))
                Dim sKey As String = node.GetAttribute("course")
                ' Keys are either special names or GUID text, so one search covers both kinds. An
                ' empty or unknown course attribute leaves owner Nothing, and the entry becomes an
                ' unfiled file.
                Dim owner As TTCourseInfo = _special.Concat(_courses).FirstOrDefault(Function(c) c.Key = sKey)
                If owner Is Nothing Then
                    _files.Add(New TTRepositoryFile(id, node.GetAttribute("path")))
                Else
                    ' Only the entry is created here; the session itself loads when
                    ' TTSessionInfo.Session is first read.
                    Dim info As New TTSessionInfo(owner, id, node.GetAttribute("path"), node.GetAttribute("name"))
                    owner.Sessions.Add(info)
                    _files.Add(info)
                End If
            Next
        End If
        ' Manual columns have no file; they are listed from the course's own data.
        For Each c In _courses
            ' Opens every user course's file, so loading the index reads each course file once.
            c.AddManualSessions()
        Next
        ' Rebuilding from disk is not a change, so nothing is written back until something calls
        ' MakeDirty.
        _dirty = False
    End Sub

    ''' <summary>The course a session belongs to, from its flags, question list source and participant list.</summary>
    Private Function CourseFor(ByVal oSession As TTSession) As TTCourseInfo
        ' The checks run in this order. A merged session goes to Merged even if it is also
        ' simulated or anonymous, and only a session that fails every check is matched to a user
        ' course by its participant list's GUID.
        If oSession.Merged Then Return Merged
        If oSession.QuestionListSource("lmsname") = "Acuity" Then Return Acuity
        If oSession.QuestionListSource("lmsname") = "IGOR" Then Return IGOR
        If oSession.Simulated Then Return Simulated
        If oSession.IsAnonymous Then Return Anonymous
        ' An auto list, or a list without a GUID, has no course to match, so the session is filed
        ' under Auto.
        If oSession.IsAutoList OrElse oSession.ParticipantList.GUID = Guid.Empty Then Return Auto
        Dim info As TTCourseInfo = FindCourse(oSession.ParticipantList.GUID)
        ' An unknown list GUID makes a new course that keeps that GUID, so later sessions using
        ' the same list land in it.
        If info Is Nothing Then info = CreateCourse(oSession.ParticipantList, True).Info
        Return info
    End Function

    ''' <summary>
    ''' Brings the repository up to date with a saved session: a session it files already is
    ''' renamed and regraded, a new one is filed under oCourse or the course CourseFor picks.
    ''' </summary>
    Public Function UpdateSession(ByVal oSession As TTSession, ByVal oCourse As TTCourse) As TTSessionInfo
        ' Looks up by repository ID first, then by file path, so a renamed session and a re-saved
        ' known file both reach their existing entry.
        Dim info As TTSessionInfo = FindSessionInfoByRepositoryID(oSession.RepositoryID)
        ' TryCast treats an unfiled entry at this path as not found, so the session is filed as
        ' new; Register then replaces that unfiled entry because the paths match.
        If info Is Nothing Then info = TryCast(FindRepositoryFileByPath(oSession.FileName), TTSessionInfo)
        If info Is Nothing Then
            ' An explicit oCourse takes precedence over the course CourseFor would pick.
            info = If(oCourse IsNot Nothing, oCourse.Info, CourseFor(oSession)).AddSession(oSession)
        Else
            ' Both branches mark the index dirty, through Register or Refresh, so the Update below
            ' writes the file.
            info.Refresh(oSession)
        End If
        Update()
        Return info
    End Function

    Friend ReadOnly Property UpdatesFile As String
        Get
            Return MasterDirectory & "Updates.txt"
        End Get
    End Property

    ''' <summary>Files the sessions saved by the polling parts since the last call; returns the last one.</summary>
    Public Function ProcessUpdates() As TTSessionInfo
        If Not File.Exists(UpdatesFile) Then Return Nothing
        ' The file is deleted straight after reading, so each listed path is handled once, even if
        ' loading it fails.
        Dim lines As String() = File.ReadAllLines(UpdatesFile)
        File.Delete(UpdatesFile)
        Dim result As TTSessionInfo = Nothing
        ' Blank lines are skipped. Distinct drops exact repeats of a path, so a session saved
        ' several times is filed once.
        For Each sFile In lines.Where(Function(l) l <> "").Distinct
            ' Each load gets a fresh working folder named by a new GUID, unlike
            ' TTSessionInfo.Session, which names the folder by the repository ID.
            Dim oSession As TTSession = LoadSessionFile(sFile, OpenSessionsPath & Guid.NewGuid.ToString & Path.DirectorySeparatorChar)
            ' A file that fails to load gives Nothing and is skipped; result ends up as the last
            ' session filed.
            If oSession IsNot Nothing Then result = UpdateSession(oSession, Nothing)
        Next
        Return result
    End Function

    ''' <summary>A session file the repository knows.</summary>
    Public Class TTRepositoryFile
        ''' <summary>
        ''' The identity the index and FindRepositoryFileByGUID use; Path can change through
        ''' ChangePath or Refresh.
        ''' </summary>
        Public Property RepositoryID As Guid
        Public Property Path As String

        Public Sub New(ByVal id As Guid, ByVal sPath As String)
            RepositoryID = id
            Path = sPath
        End Sub
    End Class

    Public Enum DocumentType
        Undefined
        Session
        LegacySession
    End Enum

    ''' <summary>A session filed under a course; the session itself is loaded when first asked for.</summary>
    Public Class TTSessionInfo
        Inherits TTRepositoryFile
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Private _session As TTSession
        Private _isSelected As Boolean

        Public Property Course As TTCourseInfo
        Public Property Name As String

        Public Sub New(ByVal oCourse As TTCourseInfo, ByVal id As Guid, ByVal sPath As String, ByVal sName As String)
            MyBase.New(id, sPath)
            Course = oCourse
            Name = sName
        End Sub

        Public ReadOnly Property FilePath As String
            Get
                Return Path
            End Get
        End Property

        ''' <summary>Every session the course tree has selected.</summary>
        Public Shared ReadOnly Property AllSelected As List(Of TTSessionInfo)
            Get
                ' Walks the Sessions of every course, special ones included, so unfiled files
                ' never appear here.
                Return _special.Concat(_courses).SelectMany(Function(c) c.Sessions).Where(Function(s) s.IsSelected).ToList
            End Get
        End Property

        Public Property IsSelected As Boolean
            Get
                Return _isSelected
            End Get
            Set(value As Boolean)
                _isSelected = value
                ' Raised on every set, even when the value does not change.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsSelected"))
            End Set
        End Property

        Public ReadOnly Property SessionType As DocumentType
            Get
                ' A blank path, as manual columns have, or a file that no longer exists counts as
                ' Undefined.
                If String.IsNullOrEmpty(Path) OrElse Not IO.File.Exists(Path) Then Return DocumentType.Undefined
                ' Example: "quiz.TPZX" is a Session. Any other existing file is a LegacySession,
                ' which the Session property never loads.
                If Path.EndsWith(".tpzx", StringComparison.OrdinalIgnoreCase) Then Return DocumentType.Session
                Return DocumentType.LegacySession
            End Get
        End Property

        ''' <summary>The session, loaded from its file into its own working folder; Nothing when the file is gone.</summary>
        Public ReadOnly Property Session As TTSession
            Get
                ' Only .tpzx files are loaded. Legacy and missing files give Nothing on every
                ' read, while a successful load is cached until checkfile or Refresh replaces it.
                If _session Is Nothing AndAlso SessionType = DocumentType.Session Then
                    ' The working folder is named by RepositoryID, so reopening the same session
                    ' uses the same folder.
                    _session = Repository.LoadSessionFile(Path, Repository.OpenSessionsPath & RepositoryID.ToString & IO.Path.DirectorySeparatorChar)
                End If
                Return _session
            End Get
        End Property

        Friend ReadOnly Property LoadedSession As TTSession
            Get
                Return _session
            End Get
        End Property

        ''' <summary>Forgets the loaded session when its file has gone or changed on disk.</summary>
        Public Sub checkfile()
            ' Compares the loaded session's own file name with Path, so after a rename or
            ' ChangePath the next read of Session loads the file again.
            If _session IsNot Nothing AndAlso (Not IO.File.Exists(Path) OrElse Not String.Equals(_session.FileName, Path, StringComparison.OrdinalIgnoreCase)) Then _session = Nothing
        End Sub

        Friend Sub Refresh(ByVal oSession As TTSession)
            ' Caches the caller's session object, so Session returns it without loading from disk.
            _session = oSession
            If Not String.IsNullOrEmpty(oSession.FileName) Then Path = oSession.FileName
            If Not String.IsNullOrEmpty(oSession.Name) Then Name = oSession.Name
            ' Course must be set. A special course's OpenCourse is Nothing, so only user courses
            ' rebuild this session's metadata and save their file.
            If Course.OpenCourse IsNot Nothing Then
                Course.OpenCourse.BuildNewMetadata(oSession, Nothing)
                Course.OpenCourse.SaveFile()
            End If
            Repository.MakeDirty()
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>A course in the repository's lists: its name, its sessions and, for the user's courses, its data (OpenCourse).</summary>
    Public Class TTCourseInfo
        Implements INotifyPropertyChanged

        Public Enum TTCourseType
            Standard
            Live
            Soffront
            LTI
        End Enum

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Private _course As TTCourse
        Private _name As String
        Private _isSelected, _isExpanded As Boolean
        ''' <summary>
        ''' Holds the columns whose totals still have to be sent. As a set, it keeps a column once
        ''' however often it is marked, and it lives in memory only.
        ''' </summary>
        Private ReadOnly _requiresUpload As New HashSet(Of GradebookServer.TotalColumnEnum)

        ''' <summary>
        ''' Stays Guid.Empty for the special courses, whose constructor sets no ID.
        ''' </summary>
        Public ReadOnly Property CourseID As Guid
        Public ReadOnly Property IsSpecialCourse As Boolean
        Public ReadOnly Property Sessions As New List(Of TTSessionInfo)

        ''' <summary>A special course (Auto, Anonymous, Merged, Simulated, Acuity, IGOR).</summary>
        Friend Sub New(ByVal sName As String)
            _name = sName
            IsSpecialCourse = True
        End Sub

        Friend Sub New(ByVal id As Guid, ByVal sName As String)
            CourseID = id
            _name = sName
        End Sub

        Friend Sub New(ByVal oCourse As TTCourse)
            Me.New(oCourse.CourseID, oCourse.Name)
            _course = oCourse
            oCourse.Info = Me
        End Sub

        ''' <summary>How the index refers to the course: the GUID, or the special course's name.</summary>
        Friend ReadOnly Property Key As String
            Get
                ' Example: a user course gives its GUID as text and Merged gives "Merged";
                ' LoadIndex matches each file's course attribute against this.
                Return If(IsSpecialCourse, _name, CourseID.ToString)
            End Get
        End Property

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                ' A rename marks the index dirty, so the next Update writes the new name.
                Repository.MakeDirty()
            End Set
        End Property

        ''' <summary>The course's data, read from its file on first use; Nothing for a special course.</summary>
        Public ReadOnly Property OpenCourse As TTCourse
            Get
                ' Loaded once and cached; a special course always returns Nothing.
                If _course Is Nothing AndAlso Not IsSpecialCourse Then
                    _course = TTCourse.LoadFile(CourseID)
                    _course.Info = Me
                End If
                Return _course
            End Get
        End Property

        Public ReadOnly Property CourseType As TTCourseType
            Get
                ' For a user course this and DateCreated open the course file; a special course
                ' gives Standard and Date.MinValue.
                Return If(IsSpecialCourse, TTCourseType.Standard, OpenCourse.CourseType)
            End Get
        End Property

        Public ReadOnly Property DateCreated As Date
            Get
                Return If(IsSpecialCourse, Date.MinValue, OpenCourse.DateCreated)
            End Get
        End Property

        Public ReadOnly Property ActiveSessions As List(Of TTSessionInfo)
            Get
                ' Reads the module's filter on every call; Sessions itself is never filtered.
                Return Sessions.Where(Function(s) Repository.FilterText = "" OrElse s.Name.IndexOf(Repository.FilterText, StringComparison.CurrentCultureIgnoreCase) >= 0).ToList
            End Get
        End Property

        Public ReadOnly Property SessionCount As Integer
            Get
                Return Sessions.Count
            End Get
        End Property

        Public ReadOnly Property Session(ByVal repositoryID As Guid) As TTSessionInfo
            Get
                Return Sessions.FirstOrDefault(Function(s) s.RepositoryID = repositoryID)
            End Get
        End Property

        Public Property IsSelected As Boolean
            Get
                Return _isSelected
            End Get
            Set(value As Boolean)
                _isSelected = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsSelected"))
            End Set
        End Property

        Public Property IsExpanded As Boolean
            Get
                Return _isExpanded
            End Get
            Set(value As Boolean)
                _isExpanded = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsExpanded"))
            End Set
        End Property

        ''' <summary>Set when a course total has changed since it was last sent to the gradebook.</summary>
        Public Property TotalColumnRequiresUpload(ByVal column As GradebookServer.TotalColumnEnum) As Boolean
            Get
                Return _requiresUpload.Contains(column)
            End Get
            Set(value As Boolean)
                ' Setting False on an unmarked column, or True on a marked one, changes nothing.
                If value Then _requiresUpload.Add(column) Else _requiresUpload.Remove(column)
            End Set
        End Property

        ''' <summary>Files a saved session under this course and grades it in the course.</summary>
        Public Function AddSession(ByVal oSession As TTSession) As TTSessionInfo
            ' A session without a name takes its file name without the extension; for example
            ' "C:\x\Week 3.tpzx" gives "Week 3".
            Dim sName As String = If(String.IsNullOrEmpty(oSession.Name), Path.GetFileNameWithoutExtension(oSession.FileName), oSession.Name)
            Dim info As New TTSessionInfo(Me, oSession.RepositoryID, oSession.FileName, sName)
            Sessions.Add(info)
            ' Register lists the entry in _files, replacing any entry with the same path, and
            ' marks the index dirty. Refresh then adds the session's data to this course.
            Repository.Register(info)
            info.Refresh(oSession)
            ' Adding a session can change all three totals, so each is flagged for upload.
            For Each c In {GradebookServer.TotalColumnEnum.Performance, GradebookServer.TotalColumnEnum.Participation, GradebookServer.TotalColumnEnum.Points}
                TotalColumnRequiresUpload(c) = True
            Next
            Return info
        End Function

        ''' <summary>Takes a session out of this course (its file stays) and returns it.</summary>
        Public Function RemoveSession(ByVal info As TTSessionInfo) As TTSession
            ' Reading Session loads the file if needed, so the caller still gets the session after
            ' removal. It gets Nothing for a legacy or missing file.
            Dim oSession As TTSession = info.Session
            ' Only the course's list changes here; the entry stays in _files, which RemoveFile
            ' handles.
            Sessions.Remove(info)
            If OpenCourse IsNot Nothing Then
                OpenCourse.RemoveMetaData(info.RepositoryID)
                OpenCourse.SaveFile()
            End If
            Repository.MakeDirty()
            Return oSession
        End Function

        ''' <summary>Adds a grade column with no session file, worth dPoints.</summary>
        Public Function AddManual(ByVal sName As String, ByVal sDescription As String, ByVal dPoints As Double, ByVal dAttendance As Double, ByVal dDate As Date) As TTSessionInfo
            ' OpenCourse is Nothing for a special course, so manual columns belong to user courses
            ' only.
            Dim oMeta As TTSessionMetaData = OpenCourse.AddManualMetaData(sName, sDescription, dPoints, dAttendance, dDate)
            ' With an empty path the entry is never registered, loaded or written to the index;
            ' LoadIndex rebuilds it from the course data through AddManualSessions.
            Dim info As New TTSessionInfo(Me, oMeta.RepositoryGUID, "", sName)
            Sessions.Add(info)
            OpenCourse.SaveFile()
            Return info
        End Function

        Friend Sub AddManualSessions()
            ' The Session(...) check skips columns that are already listed, so running this again
            ' adds no duplicates.
            For Each oMeta In OpenCourse.Sessions.Where(Function(m) m.SessionType = TTSessionType.Manual AndAlso Session(m.RepositoryGUID) Is Nothing)
                Sessions.Add(New TTSessionInfo(Me, oMeta.RepositoryGUID, "", oMeta.Name))
            Next
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

End Module
