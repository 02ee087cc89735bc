' A course's data: its participant lists, the grade columns of its sessions, grading settings and LMS links (Courses\<id>.tpcx).
Imports System.IO
Imports System.Xml

Partial Public Module Repository

    ''' <summary>
    ''' How often a reminder is due. The value is saved by name and defaults to Never, which is also
    ''' what a failed parse restores.
    ''' </summary>
    Public Enum TTReminderWindow
        Never
        OneWeek
        TwoWeeks
        OneMonth
    End Enum

    Public Class TTCourse

        Public Enum Actions
            ''' <summary>
            ''' Only one action exists, and IsActionSupported checks it.
            ''' </summary>
            PostGradesApi
        End Enum

        ''' <summary>A performance band: percentages from Minimum up get Text.</summary>
        Public Class Range
            ''' <summary>
            ''' GetPerformance picks the band from these minimums. Bands need not be stored in
            ''' order.
            ''' </summary>
            Public Property Minimum As Double
            Public Property Text As String
            Public Sub New(ByVal dMinimum As Double, ByVal sText As String)
                Minimum = dMinimum
                Text = sText
            End Sub
        End Class

        ''' <summary>
        ''' The grade columns in display order, which MoveSession and ReorderSessions change.
        ''' _lmsProperties holds the course's LMS settings by name.
        ''' </summary>
        Private ReadOnly _sessions As New List(Of TTSessionMetaData)
        Private ReadOnly _lmsProperties As New SortedList(Of String, String)

        Public Property CourseID As Guid
        Public Property MasterList As TTParticipantList
        ''' <summary>
        ''' Unassigned holds participants that stand for unregistered devices. RemovedList keeps
        ''' participants dropped from the master list.
        ''' </summary>
        Public Property Unassigned As New TTParticipantList
        Public Property RemovedList As New TTParticipantList
        ''' <summary>
        ''' Set to the time of construction. Load overwrites it with the saved value.
        ''' </summary>
        Public Property DateCreated As Date = Now
        Public Property CourseType As TTCourseInfo.TTCourseType = TTCourseInfo.TTCourseType.Standard
        Public Property Benchmark As Double
        ''' <summary>
        ''' Copied into a new grade column by BuildNewMetadata when that column's own value is zero.
        ''' </summary>
        Public Property DefAttendancePoints As Double
        Public Property DefAttendanceThreshold As Double
        Public Property Ranges As New List(Of Range)
        Public Property LMSSource As String = ""
        Public Property LMSName As String = ""
        Public Property LMSUrl As String = ""
        ''' <summary>
        ''' Date.MinValue until set. Saved and read back in round-trip format.
        ''' </summary>
        Public Property LastLmsUpdate As Date
        Public Property LastReminder As Date
        Public Property ReminderWindow As TTReminderWindow = TTReminderWindow.Never
        Public Property Info As TTCourseInfo

        Public Sub New()
            ' A new course gets a fresh ID and an empty master list.
            Me.New(Guid.NewGuid, New TTParticipantList)
        End Sub

        Public Sub New(ByVal id As Guid, ByVal oMasterList As TTParticipantList)
            CourseID = id
            MasterList = oMasterList
            ' The master list carries the course ID as its GUID, so both are identified by the
            ' same value.
            MasterList.GUID = id
        End Sub

        Public Property Name As String
            Get
                ' The course name is kept on the master list, so it is saved inside the
                ' participantlist element, not as a course attribute.
                Return MasterList.Name
            End Get
            Set(value As String)
                MasterList.Name = value
            End Set
        End Property

        Friend ReadOnly Property CourseFile As String
            Get
                ' CourseDirectory is joined directly to the ID and extension to make the file
                ' path.
                Return Repository.CourseDirectory & CourseID.ToString & ".tpcx"
            End Get
        End Property

    #Region "Grade columns"

        ''' <summary>The grade columns, one per session (or manual column), in display order.</summary>
        Public ReadOnly Property Sessions As List(Of TTSessionMetaData)
            Get
                ' Returns the live list, so changes made by callers change the course itself.
                Return _sessions
            End Get
        End Property
        Public ReadOnly Property SessionCount As Integer
            Get
                Return _sessions.Count
            End Get
        End Property
        Public ReadOnly Property Session(ByVal index As Integer) As TTSessionMetaData
            Get
                Return _sessions(index)
            End Get
        End Property
        Public Function SessionIndex(ByVal oMeta As TTSessionMetaData) As Integer
            ' Returns -1 when the metadata is not one of this course's columns.
            Return _sessions.IndexOf(oMeta)
        End Function
        Public ReadOnly Property IncludedSessionCount As Integer
            Get
                Return _sessions.Where(Function(m) Not m.IsExcluded).Count
            End Get
        End Property

        Public Sub MoveSession(ByVal fromIndex As Integer, ByVal toIndex As Integer)
            Dim oMeta As TTSessionMetaData = _sessions(fromIndex)
            _sessions.RemoveAt(fromIndex)
            ' The target index counts positions after the removal, and anything past the end is
            ' clamped. Example: in four columns, moving 0 to 3 removes it, leaving three, then
            ' inserts at Min(3, 3) = 3, the end.
            _sessions.Insert(Math.Min(toIndex, _sessions.Count), oMeta)
        End Sub

        Public Sub ReorderSessions(ByVal order As List(Of Guid))
            ' A column listed in order takes its position there. Unlisted columns get MaxValue and
            ' go to the end, and because OrderBy is stable they keep their relative order.
            ' Example: order [B, A] on [A, C, B] gives [B, A, C].
            Dim sorted = _sessions.OrderBy(Function(m) If(order.Contains(m.RepositoryGUID), order.IndexOf(m.RepositoryGUID), Integer.MaxValue)).ToList
            ' The sorted copy is materialised with ToList before clearing, because the query reads
            ' _sessions.
            _sessions.Clear()
            _sessions.AddRange(sorted)
        End Sub

        ''' <summary>The session's grade column in this course, made (or brought up to date) from the session.</summary>
        Public Function BuildNewMetadata(ByVal oSession As TTSession, ByVal oMeta As TTSessionMetaData) As TTSessionMetaData
            ' Lookup order: the metadata passed in, then this course's column with the session's
            ' repository ID, then the session's own metadata, and finally a new column.
            If oMeta Is Nothing Then oMeta = _sessions.FirstOrDefault(Function(m) m.RepositoryGUID = oSession.RepositoryID)
            If oMeta Is Nothing Then oMeta = If(oSession.MetaData, New TTSessionMetaData With {.RepositoryGUID = oSession.RepositoryID})
            ' Only a column new to the course gets the course ID and the defaults. A nonzero value
            ' it already had is kept, because zero is taken to mean unset.
            If Not _sessions.Contains(oMeta) Then
                oMeta.CourseID = CourseID
                If oMeta.ParticipationPoints = 0 Then oMeta.ParticipationPoints = DefAttendancePoints
                If oMeta.ParticipationThreshold = 0 Then oMeta.ParticipationThreshold = DefAttendanceThreshold
                _sessions.Add(oMeta)
            End If
            ' Every path updates the column from the session and links the session back to it, so
            ' the session points at this course's copy.
            oMeta.Update(oSession)
            oSession.MetaData = oMeta
            Return oMeta
        End Function

        Friend Function AddManualMetaData(ByVal sName As String, ByVal sDescription As String, ByVal dPoints As Double, ByVal dAttendance As Double, ByVal dDate As Date) As TTSessionMetaData
            ' A manual column has no session behind it. Its maximum is set through
            ' OverrideMaxPoints.
            Dim oMeta As New TTSessionMetaData With {.Name = sName, .Description = sDescription, .DateCreated = dDate, .SessionType = TTSessionType.Manual, .CourseID = CourseID}
            oMeta.OverrideMaxPoints(dPoints)
            oMeta.ParticipationPoints = dAttendance
            ' Entries are made for the participants in the master list now. Participants added
            ' later get none from this method.
            For Each oPart In MasterList.Participants
                oMeta.AddGradeEntry(oPart)
            Next
            _sessions.Add(oMeta)
            Return oMeta
        End Function

        Friend Sub RemoveMetaData(ByVal repositoryID As Guid)
            ' Removes every column with that repository ID, not just the first.
            _sessions.RemoveAll(Function(m) m.RepositoryGUID = repositoryID)
        End Sub

        Public Property SessionColumnId(ByVal oMeta As TTSessionMetaData) As String
            Get
                ' The LMS column ID is stored on the column's own LMS properties under "columnId",
                ' so it is saved along with the column.
                Return oMeta.LMSProperty("columnId")
            End Get
            Set(value As String)
                oMeta.LMSProperty("columnId") = value
            End Set
        End Property

    #End Region

    #Region "Grades"

        Public ReadOnly Property TotalPoints As Double
            Get
                ' Excluded columns count neither here nor in MaxAttendancePoints,
                ' IncludedSessionCount or AverageScore.
                Return _sessions.Where(Function(m) Not m.IsExcluded).Sum(Function(m) m.TotalPoints)
            End Get
        End Property
        Public ReadOnly Property MaxAttendancePoints As Double
            Get
                Return _sessions.Where(Function(m) Not m.IsExcluded).Sum(Function(m) m.ParticipationPoints)
            End Get
        End Property
        ''' <summary>The mean of the included sessions' average scores.</summary>
        Public ReadOnly Property AverageScore As Double
            Get
                Dim included = _sessions.Where(Function(m) Not m.IsExcluded).ToList
                If included.Count = 0 Then Return 0
                ' An unweighted mean. Averages of 80 and 60 give 70 whatever each session's
                ' points.
                Return included.Average(Function(m) m.AverageScore)
            End Get
        End Property

        ''' <summary>The Text of the highest range whose Minimum the percentage reaches; "" when none.</summary>
        Public Function GetPerformance(ByVal dPercent As Double) As String
            ' Example: with bands 90 "A" and 80 "B", 85 gives "B", 95 gives "A" and 50 gives "".
            ' The band with the highest minimum reached is chosen, whatever order Ranges is in.
            Dim oRange As Range = Ranges.OrderByDescending(Function(r) r.Minimum).FirstOrDefault(Function(r) dPercent >= r.Minimum)
            Return If(oRange Is Nothing, "", oRange.Text)
        End Function

        Public Function FindParticipant(ByVal sID As String) As TTParticipant
            ' The master list is searched first, then the removed list, so former participants can
            ' still be found.
            Return If(MasterList.FindParticipantByID(sID), RemovedList.FindParticipantByID(sID))
        End Function

        ''' <summary>The participant's grade in each session: by ID, or by device for an unassigned one.</summary>
        Public Function GradeEntries(ByVal oPart As TTParticipant) As List(Of TTGradeEntry)
            Dim result As New List(Of TTGradeEntry)
            For Each oMeta In _sessions
                ' A participant without an ID is looked up by its assigned device in each column's
                ' unassigned entries.
                Dim oEntry As TTGradeEntry = If(String.IsNullOrEmpty(oPart.ID), oMeta.FindUnassignedGradeEntry(oPart.AssignedDeviceID), oMeta.GradeEntry(oPart.ID))
                If oEntry IsNot Nothing Then result.Add(oEntry)
            Next
            Return result
        End Function

        Public Function GradeEntriesByUnassignedDevice(ByVal sDeviceID As String) As List(Of TTGradeEntry)
            Return _sessions.Select(Function(m) m.FindUnassignedGradeEntry(sDeviceID)).Where(Function(g) g IsNot Nothing).ToList
        End Function

        ''' <summary>Registers the device to the participant and hands it the device's unassigned grades.</summary>
        Public Function AssignDevice(ByVal oPart As TTParticipant, ByVal sDeviceID As String) As Boolean
            ' Fails for an empty device, or when Register refuses a device the participant does
            ' not already have. A device already registered still passes, so its grades are
            ' collected again.
            If String.IsNullOrEmpty(sDeviceID) OrElse Not (oPart.Register(sDeviceID) OrElse oPart.HasDevice(sDeviceID)) Then Return False
            For Each oMeta In _sessions
                Dim oUnassigned As TTGradeEntry = oMeta.FindUnassignedGradeEntry(sDeviceID)
                If oUnassigned Is Nothing Then Continue For
                ' Uses the participant's existing entry, or adds one, to receive the device's
                ' unassigned grade.
                Dim oEntry As TTGradeEntry = If(oMeta.GradeEntry(oPart.ID), oMeta.AddGradeEntry(oPart))
                oMeta.AssignDeviceToParticipant(oUnassigned, oEntry)
            Next
            Dim oDevicePart As TTParticipant = Unassigned.Participants(sDeviceID)
            ' The placeholder found by indexing Unassigned.Participants with the device ID is
            ' removed once its grades have been handed over.
            If oDevicePart IsNot Nothing Then oDevicePart.Remove()
            Return True
        End Function

        Public Function UnassignDevice(ByVal oPart As TTParticipant, ByVal sDeviceID As String) As Boolean
            ' Only the registration is removed. Grade entries already handed over stay with the
            ' participant.
            If Not oPart.HasDevice(sDeviceID) Then Return False
            oPart.Unregister(sDeviceID)
            Return True
        End Function

        ''' <summary>Registers in the master list each device the session graded under a participant; returns how many.</summary>
        Public Function MakeAssignmentsPermanent(ByVal oMeta As TTSessionMetaData) As Integer
            Dim count As Integer = 0
            For Each oEntry In oMeta.GradeEntries
                ' Entries with no participant or no device give nothing to register.
                If String.IsNullOrEmpty(oEntry.ParticipantID) OrElse String.IsNullOrEmpty(oEntry.AssignedDevice) Then Continue For
                Dim oPart As TTParticipant = MasterList.FindParticipantByID(oEntry.ParticipantID)
                ' HasDevice is checked first, so devices already registered are not counted, and
                ' only a successful Register adds to the count.
                If oPart IsNot Nothing AndAlso Not oPart.HasDevice(oEntry.AssignedDevice) AndAlso oPart.Register(oEntry.AssignedDevice) Then count += 1
            Next
            Return count
        End Function

    #End Region

    #Region "Participant list updates"

        ''' <summary>
        ''' Brings the master list in line with oList: participants are matched by ID, new ones added;
        ''' with bReplace the list takes oList's name, with bRemoveMissing unmatched participants move to
        ''' the removed list. Returns how many participants were added or updated.
        ''' </summary>
        Public Function UpdateParticipantList(ByVal oList As TTParticipantList, ByVal bReplace As Boolean, ByVal bRemoveMissing As Boolean) As Integer
            Dim count As Integer = 0
            ' A snapshot of the source list, iterated while the master list changes.
            For Each oSource In oList.Participants.ToList
                ' With neither an ID nor an LMS ID nothing can be matched, so the participant is
                ' skipped and not counted.
                If String.IsNullOrEmpty(oSource.ID) AndAlso String.IsNullOrEmpty(oSource.Header("lmsid")) Then Continue For
                Dim oTarget As TTParticipant = FindMatch(MasterList, oSource)
                If oTarget Is Nothing Then oTarget = MasterList.AddParticipant()
                ' The target's own ID wins, then the source's ID, then a new GUID. Example: a new
                ' roster entry with only an LMS ID gets a fresh GUID.
                Dim sID As String = If(String.IsNullOrEmpty(oTarget.ID), If(String.IsNullOrEmpty(oSource.ID), Guid.NewGuid.ToString, oSource.ID), oTarget.ID)
                oSource.CopyInfoTo(oTarget)
                ' The ID is set after CopyInfoTo, so the value chosen above is the one kept
                ' whatever the copy wrote.
                oTarget.ID = sID
                count += 1
            Next
            If bRemoveMissing Then
                ' Matched against the incoming list. ToList is needed because participants are
                ' removed while looping.
                For Each oPart In MasterList.Participants.Where(Function(p) FindMatch(oList, p) Is Nothing).ToList
                    ' A copy goes to the removed list before the original leaves the master list,
                    ' so FindParticipant can still find it.
                    oPart.CopyInfoTo(RemovedList.AddParticipant())
                    oPart.Remove()
                Next
            End If
            If bReplace Then Name = oList.Name
            MasterList.ModifiedDate = Now
            ' Only the file is saved. The repository's lists are not updated here, unlike SaveAll.
            SaveFile()
            Return count
        End Function

        ''' <summary>The participant of oList that stands for oPart: same ID, or for an LMS roster (no IDs) the same LMS ID.</summary>
        Private Shared Function FindMatch(ByVal oList As TTParticipantList, ByVal oPart As TTParticipant) As TTParticipant
            ' An ID match is tried first. The LMS ID is the fallback for participants without an
            ' ID or with no match by ID.
            If Not String.IsNullOrEmpty(oPart.ID) Then
                Dim oFound As TTParticipant = oList.FindParticipantByID(oPart.ID)
                If oFound IsNot Nothing Then Return oFound
            End If
            Dim sLmsID As String = oPart.Header("lmsid")
            ' An empty LMS ID never matches, so participants who lack one are not paired with each
            ' other.
            If String.IsNullOrEmpty(sLmsID) Then Return Nothing
            Return oList.Participants.FirstOrDefault(Function(p) p.Header("lmsid") = sLmsID)
        End Function

        ''' <summary>An LMS list that the LMS owns: it replaces the participants' details and membership.</summary>
        Public Function UpdateParticipantListFromLockedLMS(ByVal oList As TTParticipantList) As Integer
            ' Keeps the course name and moves participants missing from the list to the removed
            ' list.
            Return UpdateParticipantList(oList, False, True)
        End Function

        ''' <summary>Registers the devices of WRT assignments (deviceid, userid) to the participants with that user ID.</summary>
        Public Function UpdateParticipantListFromWRT(ByVal assignments As XmlNodeList) As Integer
            Dim count As Integer = 0
            For Each oNode As XmlNode In assignments
                ' The ?. operator gives Nothing when a child element is missing. Such an
                ' assignment is then skipped, or matches no participant.
                Dim sDevice As String = oNode.SelectSingleNode("deviceid")?.InnerText
                Dim sUser As String = oNode.SelectSingleNode("userid")?.InnerText
                ' Only the first participant with that Userinfo gets the device.
                Dim oPart As TTParticipant = MasterList.Participants.FirstOrDefault(Function(p) p.Userinfo = sUser)
                If oPart IsNot Nothing AndAlso Not String.IsNullOrEmpty(sDevice) AndAlso oPart.Register(sDevice) Then count += 1
            Next
            ' The file is written only when at least one device was registered.
            If count > 0 Then SaveFile()
            Return count
        End Function

        ''' <summary>Copies the account server's licence state onto the participants with the same LMS ID.</summary>
        Public Sub UpdateActiveLicenseStatusOnly(ByVal lmsParticipants As List(Of VelviTra.ParticipantInfo))
            If lmsParticipants Is Nothing Then Return
            For Each oPart In MasterList.Participants
                ' Participants are matched by LMS ID. Those with no matching entry keep their
                ' current flag.
                Dim oInfo = lmsParticipants.FirstOrDefault(Function(i) i.lmsId = oPart.Header("lmsid"))
                If oInfo IsNot Nothing Then oPart.IsParticipantLicensed = oInfo.isLicensed
            Next
            SaveFile()
        End Sub

        Public Sub UpdateLMSInfo(ByVal sSource As String, ByVal sName As String, ByVal sUrl As String)
            LMSSource = sSource
            LMSName = sName
            LMSUrl = sUrl
            ' The source is also copied to the master list. The name and URL stay on the course
            ' only.
            MasterList.LMSSource = sSource
        End Sub

        Public Property LMSProperty(ByVal sName As String) As String
            Get
                ' A missing name gives Nothing. A Nothing value is saved as "", so after a reload
                ' it reads as "".
                Return If(_lmsProperties.ContainsKey(sName), _lmsProperties(sName), Nothing)
            End Get
            Set(value As String)
                _lmsProperties(sName) = value
            End Set
        End Property

        ''' <summary>Whether the course's LMS link allows the action: posting grades needs a live (or Soffront) course with an LMS address.</summary>
        Public Overridable Function IsActionSupported(ByVal action As Actions) As Boolean
            ' Overridable, so a subclass can allow other actions. Posting grades also needs a
            ' non-empty LMS URL.
            Return action = Actions.PostGradesApi AndAlso (CourseType = TTCourseInfo.TTCourseType.Live OrElse CourseType = TTCourseInfo.TTCourseType.Soffront) AndAlso LMSUrl <> ""
        End Function

    #End Region

    #Region "File"

        Public Sub SaveFile()
            Directory.CreateDirectory(Repository.CourseDirectory)
            ' XmlWriter.Create overwrites any previous file at the course path.
            Using w As XmlWriter = XmlWriter.Create(CourseFile, New XmlWriterSettings With {.Indent = True})
                w.WriteStartElement("course")
                ' Dates use the round-trip "o" format and doubles use XmlConvert's
                ' culture-independent form, which Load reads back.
                For Each a In {("id", CourseID.ToString), ("created", DateCreated.ToString("o")), ("type", CourseType.ToString),
                               ("benchmark", XmlConvert.ToString(Benchmark)), ("attendancepoints", XmlConvert.ToString(DefAttendancePoints)),
                               ("attendancethreshold", XmlConvert.ToString(DefAttendanceThreshold)), ("lmssource", LMSSource), ("lmsname", LMSName),
                               ("lmsurl", LMSUrl), ("lastlmsupdate", LastLmsUpdate.ToString("o")), ("lastreminder", LastReminder.ToString("o")),
                               ("reminderwindow", ReminderWindow.ToString)}
                    w.WriteAttributeString(a.Item1, a.Item2)
                Next
                ' The child elements are written in this order; Load finds them by name and path,
                ' not by position.
                MasterList.Save(w, "participantlist")
                Unassigned.Save(w, "unassigned")
                RemovedList.Save(w, "removed")
                w.WriteStartElement("ranges")
                For Each r In Ranges
                    w.WriteStartElement("range")
                    w.WriteAttributeString("minimum", XmlConvert.ToString(r.Minimum))
                    w.WriteAttributeString("text", r.Text)
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteStartElement("lmsproperties")
                For Each p In _lmsProperties
                    w.WriteStartElement("property")
                    w.WriteAttributeString("name", p.Key)
                    w.WriteAttributeString("value", If(p.Value, ""))
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteStartElement("sessions")
                For Each oMeta In _sessions
                    oMeta.Save(w)
                Next
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
        End Sub

        Friend Shared Function LoadFile(ByVal courseID As Guid) As TTCourse
            ' Always builds a TTLiveCourse. With no file it returns a fresh course with that ID,
            ' which is not saved until SaveFile.
            Dim oCourse As New TTLiveCourse(courseID, New TTParticipantList)
            If File.Exists(oCourse.CourseFile) Then oCourse.Load()
            Return oCourse
        End Function

        Private Shared Function Reader(ByVal oNode As XmlNode) As XmlReader
            ' Each part is parsed again from its own outer XML, so the list and metadata loaders
            ' see it as a standalone document.
            Return XmlReader.Create(New StringReader(oNode.OuterXml))
        End Function

        Private Sub Load()
            Dim doc As New XmlDocument With {.XmlResolver = Nothing}
            doc.Load(CourseFile)
            Dim root As XmlElement = doc.DocumentElement
            ' RoundtripKind restores the DateTimeKind that the "o" format recorded.
            DateCreated = Date.Parse(root.GetAttribute("created"), Nothing, Globalization.DateTimeStyles.RoundtripKind)
            ' On a failed parse the property receives the enum's zero value, since VB copies the
            ' ByRef result back.
            [Enum].TryParse(root.GetAttribute("type"), CourseType)
            Benchmark = XmlConvert.ToDouble(root.GetAttribute("benchmark"))
            DefAttendancePoints = XmlConvert.ToDouble(root.GetAttribute("attendancepoints"))
            DefAttendanceThreshold = XmlConvert.ToDouble(root.GetAttribute("attendancethreshold"))
            LMSSource = root.GetAttribute("lmssource")
            LMSName = root.GetAttribute("lmsname")
            LMSUrl = root.GetAttribute("lmsurl")
            LastLmsUpdate = Date.Parse(root.GetAttribute("lastlmsupdate"), Nothing, Globalization.DateTimeStyles.RoundtripKind)
            LastReminder = Date.Parse(root.GetAttribute("lastreminder"), Nothing, Globalization.DateTimeStyles.RoundtripKind)
            [Enum].TryParse(root.GetAttribute("reminderwindow"), ReminderWindow)
            ' New list objects replace the old ones, so references held elsewhere to the previous
            ' lists no longer follow the course.
            MasterList = New TTParticipantList
            MasterList.Load(Reader(root("participantlist")), "participantlist")
            Unassigned = New TTParticipantList
            Unassigned.Load(Reader(root("unassigned")), "unassigned")
            RemovedList = New TTParticipantList
            RemovedList.Load(Reader(root("removed")), "removed")
            Ranges.Clear()
            For Each r As XmlElement In root.SelectNodes("ranges/range")
                Ranges.Add(New Range(XmlConvert.ToDouble(r.GetAttribute("minimum")), r.GetAttribute("text")))
            Next
            _lmsProperties.Clear()
            For Each p As XmlElement In root.SelectNodes("lmsproperties/property")
                _lmsProperties(p.GetAttribute("name")) = p.GetAttribute("value")
            Next
            _sessions.Clear()
            For Each m As XmlNode In root.SelectNodes("sessions/sessionmetadata")
                Dim oMeta As New TTSessionMetaData
                ' Each column loads from the UTF-8 bytes of its own element.
                oMeta.LoadFile(New MemoryStream(Text.Encoding.UTF8.GetBytes(m.OuterXml)))
                _sessions.Add(oMeta)
            Next
        End Sub

        ''' <summary>
        ''' Re-reads the course file (dropping unsaved changes) when bFromFile is set, then regrades each
        ''' column whose session is open in the course's session list.
        ''' </summary>
        Public Sub Refresh(Optional ByVal bFromFile As Boolean = True)
            ' Without a course file, what is in memory is kept as it is.
            If bFromFile AndAlso File.Exists(CourseFile) Then Load()
            If Info Is Nothing Then Return
            For Each oMeta In _sessions
                Dim oSessionInfo As TTSessionInfo = Info.Session(oMeta.RepositoryGUID)
                ' Only columns whose session is loaded are regraded. The others keep their stored
                ' grades.
                If oSessionInfo IsNot Nothing AndAlso oSessionInfo.LoadedSession IsNot Nothing Then oMeta.Update(oSessionInfo.LoadedSession)
            Next
        End Sub

        ''' <summary>Saves the course and puts its name into the repository's lists.</summary>
        Public Sub SaveAll()
            SaveFile()
            UpdateInfo()
        End Sub

        Public Sub UpdateInfo()
            ' The repository's entry is renamed only when the name has changed.
            If Info IsNot Nothing AndAlso Info.Name <> Name Then Info.Name = Name
            Repository.Update()
        End Sub

    #End Region

    End Class

    ''' <summary>A course that can be linked to a live gradebook (the kind CreateCourse makes).</summary>
    Public Class TTLiveCourse
        Inherits TTCourse

        Public Sub New(ByVal id As Guid, ByVal oMasterList As TTParticipantList)
            ' Adds nothing to TTCourse beyond its type, which LoadFile always creates.
            MyBase.New(id, oMasterList)
        End Sub
    End Class

End Module
