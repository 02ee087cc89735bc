' Services the parts share: folders, the log, usage counters, recovery data, session file saving, server settings, the account and licensing.
Imports System.IO
Imports System.Text

Partial Public Module Repository

    Public NotInheritable Class TTDirectory
        ''' <summary>
        ''' Result of CheckFolderReadOnly: NotFound when the folder is absent, and ReadOnly when a
        ''' probe file could not be written or deleted there.
        ''' </summary>
        Public Enum PathMsg
            OK
            NotFound
            [ReadOnly]
        End Enum

        ''' <summary>Deletes a file, or a folder with everything in it, if it is there.</summary>
        Public Shared Sub DeleteIfExists(ByVal sPath As String)
            If String.IsNullOrEmpty(sPath) Then Return
            ' Both checks run. A path that names a file is deleted as a file, and a path that
            ' names a folder is deleted with everything under it. A path that is not there changes
            ' nothing.
            If File.Exists(sPath) Then File.Delete(sPath)
            If Directory.Exists(sPath) Then Directory.Delete(sPath, True)
        End Sub

        ''' <summary>Empties a folder, creating it when missing.</summary>
        Public Shared Sub ClearFolder(ByVal sFolder As String)
            If String.IsNullOrEmpty(sFolder) Then Return
            ' The folder is emptied by deleting it whole and creating it again. If the path named
            ' a file, that file is removed and a folder takes its place.
            DeleteIfExists(sFolder)
            Directory.CreateDirectory(sFolder)
        End Sub

        ''' <summary>
        ''' Copies files and subfolders recursively, and files of the same name in the target are
        ''' overwritten. Target files that the source lacks are kept. A missing source copies
        ''' nothing and does not create the target.
        ''' </summary>
        Public Shared Sub CopyFolder(ByVal sSource As String, ByVal sTarget As String)
            If Not Directory.Exists(sSource) Then Return
            ' CreateDirectory also succeeds when the target already exists, so copying into an
            ' existing folder merges into it.
            Directory.CreateDirectory(sTarget)
            For Each f In Directory.GetFiles(sSource)
                File.Copy(f, Path.Combine(sTarget, Path.GetFileName(f)), True)
            Next
            For Each d In Directory.GetDirectories(sSource)
                CopyFolder(d, Path.Combine(sTarget, Path.GetFileName(d)))
            Next
        End Sub

        ''' <summary>OK when a file can be written in the folder.</summary>
        Public Shared Function CheckFolderReadOnly(ByVal sFolder As String) As PathMsg
            If Not Directory.Exists(sFolder) Then Return PathMsg.NotFound
            Try
                ' A GUID file name keeps the probe from colliding with, or overwriting, a file
                ' already in the folder.
                Dim sProbe As String = Path.Combine(sFolder, Guid.NewGuid.ToString & ".tmp")
                File.WriteAllText(sProbe, "")
                File.Delete(sProbe)
                Return PathMsg.OK
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return PathMsg.ReadOnly
            End Try
        End Function

        ''' <summary>The name itself when free, else "name (1).ext", "name (2).ext", ...</summary>
        Public Shared Function FreeFileName(ByVal sFile As String) As String
            ' Each candidate is built from the original sFile, so suffixes never stack. For
            ' example, when a.tpzx and "a (1).tpzx" both exist, the loop tries "a (1)", then "a
            ' (2)", and returns "a (2).tpzx" in the same folder.
            Dim sResult As String = sFile
            Dim n As Integer = 0
            While File.Exists(sResult)
                n += 1
                sResult = Path.Combine(Path.GetDirectoryName(sFile), Path.GetFileNameWithoutExtension(sFile) & " (" & n & ")" & Path.GetExtension(sFile))
            End While
            Return sResult
        End Function
    End Class

    ''' <summary>The program's log file (Logs\DraleZa yyyy-MM-dd.log); written only after Initialize.</summary>
    Public NotInheritable Class TTLog
        Public Enum LogEventType
            Info
            Information
            Informational
            Log
            Method
            Startup
            ActionEvent
            DataEvent
            Debug
            Warning
            [Error]
            ErrorEvent
            ErrorMessage
            ErrorType
            Exception
            ParticipantProblem
            One
            Two
            Three
        End Enum

        ''' <summary>
        ''' Null until Initialize and again after Terminate. While it is null, Write drops every
        ''' line.
        ''' </summary>
        Private Shared _file As String
        Private Shared _trace As Boolean
        ''' <summary>
        ''' Serialises the appends so that lines written from different threads do not interleave in
        ''' the file.
        ''' </summary>
        Private Shared ReadOnly _lock As New Object

        Private Shared ReadOnly Property LogDirectory As String
            Get
                ' Initialize appends the file name directly to this value, with no separator added
                ' between them.
                Return FolderPath(MasterDirectory, "Logs")
            End Get
        End Property

        ''' <summary>Starts logging; with bTrace, LogTrace lines are written too.</summary>
        Public Shared Sub Initialize(Optional ByVal bTrace As Boolean = False)
            Directory.CreateDirectory(LogDirectory)
            ' The date is taken once, at Initialize. A run that goes past midnight keeps writing
            ' to the file of the day it started.
            _file = LogDirectory & "DraleZa " & Now.ToString("yyyy-MM-dd") & ".log"
            _trace = bTrace
            ' The first line shows whether trace mode is on. Its details column holds "trace", or
            ' is left out when tracing is off.
            Write("Log", "Started", If(bTrace, "trace", Nothing))
        End Sub

        Public Shared Sub Terminate(Optional ByVal sReason As String = Nothing)
            ' The closing line is written before _file is cleared, so it still reaches the file.
            Write("Log", "Ended", sReason)
            _file = Nothing
        End Sub

        Private Shared Sub Write(ByVal sType As String, ByVal sMessage As String, ByVal oDetails As Object)
            ' Read once: Terminate on another thread may clear _file between the check and the write.
            Dim sFile As String = _file
            If sFile Is Nothing Then Return
            ' One line per entry: the timestamp to milliseconds, then the type and the message,
            ' separated by tabs.
            Dim line As String = Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & vbTab & sType & vbTab & sMessage
            ' Line breaks in the details become " | " so each entry stays on one line. CRLF is
            ' replaced first so it turns into one separator; replacing LF first would leave a
            ' stray CR.
            If oDetails IsNot Nothing Then line &= vbTab & oDetails.ToString.Replace(vbCrLf, " | ").Replace(vbLf, " | ")
            SyncLock _lock
                Try
                    ' An IOException, such as another process holding the file, loses this line
                    ' instead of failing the caller.
                    File.AppendAllText(sFile, line & Environment.NewLine)
                Catch ex As IOException
                End Try
            End SyncLock
        End Sub

        Public Shared Sub LogMessage(ByVal eType As LogEventType, Optional ByVal sMessage As String = Nothing, Optional ByVal oDetails As Object = Nothing)
            ' The enum member's name becomes the type column of the line.
            Write(eType.ToString, sMessage, oDetails)
        End Sub

        Public Shared Sub LogMessage(ByVal sMessage As String, Optional ByVal oDetails As Object = Nothing)
            Write(LogEventType.Info.ToString, sMessage, oDetails)
        End Sub

        Public Shared Sub LogTrace(ByVal eType As LogEventType, Optional ByVal sMessage As String = Nothing, Optional ByVal oDetails As Object = Nothing)
            ' Trace lines are written only when Initialize was called with bTrace. Otherwise they
            ' are dropped before any formatting.
            If _trace Then Write(eType.ToString, sMessage, oDetails)
        End Sub

        Public Shared Sub LogTrace(ByVal sMessage As String, Optional ByVal oDetails As Object = Nothing)
            If _trace Then Write(LogEventType.Info.ToString, sMessage, oDetails)
        End Sub

        Public Shared Sub OpenLogFolder()
            Directory.CreateDirectory(LogDirectory)
            ' Passing a folder path to Process.Start opens it in the shell. The folder is created
            ' first, so this works before anything has been logged.
            Process.Start(LogDirectory)
        End Sub
    End Class

    ''' <summary>Usage counters, kept on this computer (Data\Analytics.xml) and only while IsEnabled.</summary>
    Public NotInheritable Class Analytics
        Public Enum LMSType
            Unknown
            Blackboard
            Moodle
            Canvas
            D2L
            Sakai
            Angel
            WRT
            PerformanceMatters
            Acuity
            IGOR
        End Enum

        ''' <summary>What the current polling session used; written out by EndPollingSession.</summary>
        Public Class PollingSessionData
            ''' <summary>
            ''' EndPollingSession reads these public fields by reflection. Each Boolean that is True
            ''' adds one to "polling.&lt;field name&gt;", and each other field adds its value
            ''' through CLng. A new field is therefore counted with no further code.
            ''' </summary>
            Public continued, performed_permanent_device_registration As Boolean
            Public usedLiveCharting, usedPresenterWare, usedRemotePoll, usedResponseGrid As Boolean
            Public used_comparative_links, used_conditional_branching, used_correct_answer_indicator, used_countdown_timer As Boolean
            Public used_fastest_responder, used_live_charting, used_participant_leaderboard, used_presenterware As Boolean
            Public used_racing_slide, used_real_time_registration, used_response_counter, used_response_grid As Boolean
            Public used_stat_object, used_team_scoring, used_wagers, used_word_cloud As Boolean
            Public delete_last_question_count, exceeded_seat_count As Integer
        End Class

        ''' <summary>
        ''' When False, Initialize leaves the counters empty, Terminate writes nothing, and Add
        ''' ignores every call.
        ''' </summary>
        Public Shared Property IsEnabled As Boolean
        Public Shared Property ResponseWareConnections As Integer
        Public Shared Property UsingRWWRemotePoll As Boolean
        Public Shared Property PollingSession As New PollingSessionData
        ''' <summary>
        ''' Counter totals by name, read from DataFile and written back by Terminate. The SortedList
        ''' keeps the saved counters in name order.
        ''' </summary>
        Private Shared ReadOnly _counters As New SortedList(Of String, Long)
        ''' <summary>
        ''' Receiver descriptions from AddReceiver. Terminate saves them, but Initialize does not
        ''' read them back.
        ''' </summary>
        Private Shared ReadOnly _receivers As New List(Of String)
        ''' <summary>
        ''' Start time of each mode currently entered, which Leave turns into seconds.
        ''' </summary>
        Private Shared ReadOnly _entered As New Dictionary(Of String, Date)

        Private Shared ReadOnly Property DataFile As String
            Get
                Return RepositoryDataDirectory & "Analytics.xml"
            End Get
        End Property

        Public Shared Sub Initialize()
            ' Cleared first, so counters never carry over from an earlier call, and a disabled or
            ' missing file leaves the list empty.
            _counters.Clear()
            If Not IsEnabled OrElse Not File.Exists(DataFile) Then Return
            Dim doc As XDocument = XDocument.Load(DataFile)
            For Each e In doc.Root.Elements("counter")
                ' When a name repeats in the file, the last value wins. A value CLng cannot
                ' convert throws and stops the load.
                _counters(e.@name) = CLng(e.@value)
            Next
        End Sub

        Public Shared Sub Terminate()
            If Not IsEnabled Then Return
            Directory.CreateDirectory(RepositoryDataDirectory)
            ' The root holds the counter elements and then the receiver lines, and Save overwrites
            ' the previous file.
            Dim root As New XElement("analytics", From c In _counters Select <counter name=<%= c.Key %> value=<%= c.Value %>/>)
            root.Add(From r In _receivers Select <receiver><%= r %></receiver>)
            root.Save(DataFile)
        End Sub

        Private Shared ReadOnly Property Counter(ByVal sName As String) As Long
            Get
                ' A counter that does not exist yet reads as 0, so Add can start it without first
                ' creating it.
                Return If(_counters.ContainsKey(sName), _counters(sName), 0)
            End Get
        End Property

        Private Shared Sub Add(ByVal sName As String, Optional ByVal nAmount As Long = 1)
            ' Example: on an empty list, Add("polling.sessions") stores 1 and a second call stores
            ' 2. Add("x.ms", 250) then adds 250 to that total.
            If IsEnabled Then _counters(sName) = Counter(sName) + nAmount
        End Sub

        Public Shared Sub AddQuestionListImport(ByVal sType As String, ByVal nMilliseconds As Integer, ByVal nQuestions As Integer)
            ' The type is upper-cased, so "csv" and "CSV" share counters. Each import adds to
            ' three totals: the number of imports, milliseconds and questions. An average per
            ' import can be worked out from them.
            Add("import." & UCase(sType))
            Add("import." & UCase(sType) & ".ms", nMilliseconds)
            Add("import." & UCase(sType) & ".questions", nQuestions)
        End Sub

        Public Shared Sub ClearReceivers()
            _receivers.Clear()
        End Sub

        Public Shared Sub AddReceiver(ByVal sSerial As String, ByVal sType As Object, ByVal bFTDI As Boolean, ByVal sVersion As String)
            ' Stored as "serial;type;FTDI;version", where the Boolean is written as True or False.
            _receivers.Add(String.Join(";", sSerial, sType, bFTDI, sVersion))
        End Sub

        Private Shared Sub Enter(ByVal sMode As String)
            ' Entering again before Leave restarts the clock, so the earlier stretch is never
            ' timed, but the count still goes up.
            _entered(sMode) = Now
            Add(sMode & ".count")
        End Sub

        Private Shared Sub Leave(ByVal sMode As String)
            ' A Leave with no matching Enter adds nothing. CLng rounds the elapsed time to whole
            ' seconds, so 90.6 seconds adds 91.
            If _entered.ContainsKey(sMode) Then Add(sMode & ".seconds", CLng((Now - _entered(sMode)).TotalSeconds))
            ' Removing the start time makes a second Leave add nothing.
            _entered.Remove(sMode)
        End Sub

        Public Shared Sub EnteringPowerPoint()
            Enter("powerpoint")
        End Sub
        Public Shared Sub LeavingPowerPoint()
            Leave("powerpoint")
        End Sub
        Public Shared Sub EnteringSelfPaced()
            Enter("selfpaced")
        End Sub
        Public Shared Sub LeavingSelfPaced()
            Leave("selfpaced")
        End Sub

        ''' <summary>Adds what the session used to the counters and starts a fresh record.</summary>
        Public Shared Sub EndPollingSession(ByVal oSession As TTSession)
            ' A missing session, or one with no questions, adds no counters, but the record is
            ' still reset below.
            If oSession IsNot Nothing AndAlso oSession.QuestionCount > 0 Then
                Add("polling.sessions")
                Add("polling.questions", oSession.QuestionCount)
                ' GetFields returns the class's public fields, which are the flags and counts
                ' declared in PollingSessionData.
                For Each f In GetType(PollingSessionData).GetFields
                    Dim value As Object = f.GetValue(PollingSession)
                    If TypeOf value Is Boolean Then
                        If CBool(value) Then Add("polling." & f.Name)
                    Else
                        ' Non-Boolean fields, here the two Integer counts, are added as amounts
                        ' rather than as a single hit.
                        Add("polling." & f.Name, CLng(value))
                    End If
                Next
                If UsingRWWRemotePoll Then Add("polling.rwwremotepoll")
                ' Added as an amount. This method does not reset ResponseWareConnections or
                ' UsingRWWRemotePoll.
                Add("polling.responsewareconnections", ResponseWareConnections)
            End If
            ' Replaced in every case, so the next session starts with all flags False and all
            ' counts at zero.
            PollingSession = New PollingSessionData
        End Sub

        Public Shared Function GetLMSType(ByVal sName As String) As LMSType
            Dim result As LMSType
            ' Spaces are removed and case is ignored, so a name written with spaces or in a
            ' different case matches the member without spaces. Null counts as empty and gives
            ' Unknown. Enum.TryParse also accepts numeric strings.
            If [Enum].TryParse(Replace(If(sName, ""), " ", ""), True, result) Then Return result
            Return LMSType.Unknown
        End Function

        Public Shared Sub LMSImport(ByVal eType As LMSType)
            ' The counter name ends with the enum member's name, for example "lms.import.Unknown".
            Add("lms.import." & eType.ToString)
        End Sub
        Public Shared Sub LMSExport(ByVal eType As LMSType)
            Add("lms.export." & eType.ToString)
        End Sub
        Public Shared Sub LMSUpdate(ByVal eType As LMSType)
            Add("lms.update." & eType.ToString)
        End Sub
    End Class

    ''' <summary>A copy of the session written while polling (Recovery\Recovery.tpzx), offered back at the next start.</summary>
    Public NotInheritable Class Recovery
        Private Shared ReadOnly Property RecoveryFile As String
            Get
                Return RecoveryDirectory & "Recovery.tpzx"
            End Get
        End Property
        Private Shared ReadOnly Property NameFile As String
            Get
                Return RecoveryDirectory & "Recovery.txt"
            End Get
        End Property

        Public Shared ReadOnly Property HasRecoveryData As Boolean
            Get
                ' Only the archive decides. The name file may be missing, and CheckForRecoveryData
                ' handles that.
                Return File.Exists(RecoveryFile)
            End Get
        End Property

        Public Shared Sub BackupSessionData(ByVal oSession As TTSession)
            If oSession Is Nothing Then Return
            Try
                ' The archive is written from the session's entries and its working folder. Any
                ' error is logged and swallowed, so the caller carries on without a backup.
                WriteArchive(RecoveryFile, SessionEntries(oSession, oSession.MetaData), oSession.WorkingDirectory, False)
                ' An unnamed session writes an empty name file. CheckForRecoveryData treats that
                ' as having no name.
                File.WriteAllText(NameFile, If(oSession.FileName, ""))
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "BackupSessionData", ex.Message)
            End Try
        End Sub

        Public Shared Sub DeleteRecoveryFiles()
            ' DeleteIfExists accepts missing files, so this can be called whether or not a backup
            ' exists.
            TTDirectory.DeleteIfExists(RecoveryFile)
            TTDirectory.DeleteIfExists(NameFile)
        End Sub

        ''' <summary>
        ''' When a polling session was left unsaved, asks whether to recover it; on Yes saves it (under
        ''' its own name, or a new one in the session folder) and files it. The recovery data is then removed.
        ''' </summary>
        Public Shared Function CheckForRecoveryData() As TTSessionInfo
            If Not HasRecoveryData Then Return Nothing
            Dim result As TTSessionInfo = Nothing
            If RaiseDisplayMessage("A polling session was not saved when the program last closed. Do you want to recover it?", MsgBoxStyle.YesNo, "Recover Session") = MsgBoxResult.Yes Then
                ' The archive is opened into a new GUID-named folder under OpenSessionsPath, so it
                ' cannot clash with the folder of a session that is already open.
                Dim oSession As TTSession = LoadSessionFile(RecoveryFile, OpenSessionsPath & Guid.NewGuid.ToString & Path.DirectorySeparatorChar)
                If oSession Is Nothing Then
                    DisplayCorruptedSessionMessage()
                Else
                    Dim sName As String = If(File.Exists(NameFile), File.ReadAllText(NameFile), "")
                    ' With no stored name, a default name for the current time in the session
                    ' folder is used instead.
                    If sName = "" Then sName = SessionDirectory & DefaultSessionName(Now)
                    ' FreeFileName keeps the recovered copy from overwriting an existing file, for
                    ' example by saving as "name (1)" when "name" exists.
                    oSession.FileName = TTDirectory.FreeFileName(sName)
                    ' result stays Nothing when the save fails, and the recovery data is still
                    ' removed below.
                    If SaveSessionFile(oSession, Nothing, oSession.FileName) Then result = UpdateSession(oSession, Nothing)
                End If
            End If
            ' Reached after a No, an unreadable archive, a failed save or a success. In each case
            ' the data is deleted, so the question is not asked again at the next start.
            DeleteRecoveryFiles()
            Return result
        End Function
    End Class

    ''' <summary>Saving and loading as the polling parts do it.</summary>
    Public NotInheritable Class TurningFileIO

        ''' <summary>Writes the session's data into its working folder, as polling goes on.</summary>
        Public Shared Function SaveSessionData(ByVal oSession As TTSession) As Boolean
            Try
                ' Each entry's key becomes a file name in the working folder and its value the
                ' file's bytes. Existing files of those names are overwritten.
                Directory.CreateDirectory(oSession.WorkingDirectory)
                For Each entry In SessionEntries(oSession, oSession.MetaData)
                    File.WriteAllBytes(Path.Combine(oSession.WorkingDirectory, entry.Key), entry.Value)
                Next
                Return True
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "SaveSessionData", ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Saves the session file and queues it for the repository (ProcessUpdates). When saving
        ''' fails and bPrompt is set, the user may retry; the result is OK, Cancel or Abort.
        ''' </summary>
        Public Shared Function SaveSessionFile(ByVal oSession As TTSession, ByVal oMetaData As TTSessionMetaData, ByVal sFileName As String, Optional ByVal bPrompt As Boolean = True) As DialogResult
            Do
                ' The module-level Repository.SaveSessionFile is named explicitly so that this
                ' method does not call itself.
                If Repository.SaveSessionFile(oSession, oMetaData, sFileName) Then
                    ' The path is appended to UpdatesFile, one per line, only after a successful
                    ' save. A failed save queues nothing.
                    File.AppendAllText(UpdatesFile, sFileName & Environment.NewLine)
                    Return DialogResult.OK
                End If
                ' Without prompting, a failure gives Abort at once and the user is not asked.
                If Not bPrompt Then Return DialogResult.Abort
            Loop While RaiseDisplayMessage("The session could not be saved to " & sFileName & ".", MsgBoxStyle.RetryCancel, "Save Session") = MsgBoxResult.Retry
            Return DialogResult.Cancel
        End Function

        ''' <summary>Saves without asking for a name: a session without one gets a free default name in the session folder.</summary>
        Public Shared Function AutoSaveSessionFile(ByVal oSession As TTSession, ByVal sFileName As String, Optional ByVal bPrompt As Boolean = True) As DialogResult
            ' Example: with no name and an existing default-named file, the session is saved as
            ' that name with " (1)".
            If String.IsNullOrEmpty(sFileName) Then sFileName = TTDirectory.FreeFileName(SessionDirectory & DefaultSessionName(Now))
            ' The name is stored on the session before saving, so it is kept even when the save
            ' fails.
            oSession.FileName = sFileName
            Return SaveSessionFile(oSession, oSession.MetaData, sFileName, bPrompt)
        End Function

        Public Shared Function SaveBackupSessionFile(ByVal oSession As TTSession) As String
            Return Repository.SaveBackupSessionFile(oSession, Nothing)
        End Function

        Public Shared Function LoadSessionFile(ByVal sFile As String, ByVal sWorkingPath As String, Optional ByVal oCounts As QuestionTypeCounts = Nothing) As TTSession
            Return Repository.LoadSessionFile(sFile, sWorkingPath, oCounts)
        End Function

        ''' <summary>A .tplx: the participant list XML, with a "password" attribute when it has one (bNeedPassword tells).</summary>
        Public Shared Function LoadParticipantListFile(ByVal sFile As String, ByRef bNeedPassword As Boolean) As TTParticipantList
            ' With XmlResolver set to Nothing, the document does not fetch external entities or
            ' DTDs while loading.
            Dim doc As New Xml.XmlDocument With {.XmlResolver = Nothing}
            doc.Load(sFile)
            Dim oList As New TTParticipantList
            ' The list is loaded from the whole document's XML, read again through a fresh reader.
            oList.Load(Xml.XmlReader.Create(New StringReader(doc.OuterXml)), "participantlist")
            oList.Password = doc.DocumentElement.GetAttribute("password")
            ' GetAttribute returns "" for a missing attribute, so a file without a password gives
            ' False.
            bNeedPassword = oList.Password <> ""
            Dim removed = oList.RemoveDuplicateDeviceRegistrations()
            ' Duplicate device registrations are removed on every load. They are reported only
            ' when at least one was removed.
            If removed.Count > 0 Then RaiseRemoveDuplicates(removed)
            Return oList
        End Function

        Public Shared Function SaveParticipantListFileWithPassword(ByVal oList As TTParticipantList, ByVal sFile As String, ByVal sPassword As String) As Boolean
            Try
                Dim sb As New StringBuilder
                ' The Using block closes the writer, so sb holds the complete XML before LoadXml
                ' reads it.
                Using w As Xml.XmlWriter = Xml.XmlWriter.Create(sb)
                    oList.Save(w, "participantlist")
                End Using
                Dim doc As New Xml.XmlDocument
                doc.LoadXml(sb.ToString)
                ' An empty or null password writes no attribute. LoadParticipantListFile then
                ' reads the file as having no password.
                If Not String.IsNullOrEmpty(sPassword) Then doc.DocumentElement.SetAttribute("password", sPassword)
                doc.Save(sFile)
                ' The list's password changes only after the file has been saved. A failure leaves
                ' it as it was.
                oList.Password = sPassword
                Return True
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "SaveParticipantListFileWithPassword " & sFile, ex.Message)
                Return False
            End Try
        End Function
    End Class

    ''' <summary>Server addresses and switches. The addresses are settings that point at this computer unless changed.</summary>
    Public NotInheritable Class TTConfig
        Public Shared Property ResponsewareUrl As String = "http://127.0.0.1:8380/responseware"
        Public Shared Property OldResponsewareUrl As String = "http://127.0.0.1:8380/responseware-legacy"
        Public Shared Property AccountUrl As String = "http://127.0.0.1:8380/account"
        Public Shared Property LegacyAccountUrl As String = "http://127.0.0.1:8380/account-legacy"
        Public Shared Property GradebookUrl As String = "http://127.0.0.1:8380/gradebook"
        Public Shared Property ApplicationId As String = "DraleZa"
        ''' <summary>
        ''' True only when an argument is exactly "-debug". The match is case-sensitive, and it is
        ''' checked once, when the shared properties are first set up.
        ''' </summary>
        Public Shared Property DebugMode As Boolean = Environment.GetCommandLineArgs.Contains("-debug")
    End Class

    ''' <summary>The signed-in account (009's LorviLor) as the parts ask about it: licence, seats, author-only.</summary>
    Public NotInheritable Class UserAccount
        Public Const LicenseProduct As String = "DraleZa"
        Public Const LicenseType As String = "instructor"

        Friend Shared Sub Initialize()
            ' The ".users" store path under MasterDirectory is passed only when that file exists;
            ' otherwise Nothing is passed.
            Dim sStore As String = MasterDirectory & ".users"
            VelviTra.LorviLor.Initialize(TTConfig.AccountUrl, TTConfig.LegacyAccountUrl, TTConfig.ApplicationId, If(File.Exists(sStore), sStore, Nothing))
        End Sub

        Friend Shared Sub Terminate()
            VelviTra.LorviLor.Terminate()
        End Sub

        Public Shared ReadOnly Property HasValidLicense As Boolean
            Get
                ' Both licence queries use the same fixed product and licence type constants.
                Return VelviTra.LorviLor.HasValidLicense(LicenseProduct, LicenseType)
            End Get
        End Property

        Public Shared ReadOnly Property SeatCount As Integer
            Get
                Return VelviTra.LorviLor.SeatCount(LicenseProduct, LicenseType)
            End Get
        End Property

        ''' <summary>Without a valid licence the program may only author content.</summary>
        Public Shared ReadOnly Property AuthorOnly As Boolean
            Get
                Return Not HasValidLicense
            End Get
        End Property
    End Class

    Public NotInheritable Class Licensing
        ''' <summary>Each participant's display name with whether the session graded them under a licence.</summary>
        Public Shared Function MakeLicensedList(ByVal oList As TTParticipantList, ByVal oMeta As TTSessionMetaData) As SortedList(Of String, Boolean)
            ' Keys are participant IDs. Setting by index means a repeated ID keeps the last value.
            Dim result As New SortedList(Of String, Boolean)
            For Each oPart In oList.Participants
                Dim oEntry As TTGradeEntry = If(oMeta Is Nothing, Nothing, oMeta.GradeEntry(oPart.ID))
                ' A grade entry in the session takes precedence. Without one, or without metadata,
                ' the participant's own licence flag is used.
                result(oPart.ID) = If(oEntry Is Nothing, oPart.IsParticipantLicensed, oEntry.IsLicensedInSession)
            Next
            Return result
        End Function

        Public Class DisplayNameComparer
            Implements IComparer(Of TTParticipant)
            Public Function Compare(x As TTParticipant, y As TTParticipant) As Integer Implements IComparer(Of TTParticipant).Compare
                ' Compares by display name, ignoring case under the current culture.
                Return String.Compare(x.DisplayName, y.DisplayName, StringComparison.CurrentCultureIgnoreCase)
            End Function
        End Class
    End Class

End Module
