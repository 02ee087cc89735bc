Imports System.IO

''' <summary>
''' The repository: where the program keeps its question lists, sessions, courses and settings on disk.
''' </summary>
Partial Public Module Repository

    ''' <summary>The folder that holds the repository's data, under the user's application data.</summary>
    Public Property MasterDirectory As String = FolderPath(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DraleZa8", "Repositories")

    ''' <summary>The folder of the standards that the user adds, ending with a separator.</summary>
    Public ReadOnly Property CustomStandardsDirectory As String
        Get
            ' Built from MasterDirectory on every read, so it follows SetInstallPaths and
            ' SetRelativePaths.
            Return FolderPath(MasterDirectory, "Custom Standards")
        End Get
    End Property

    ' Where question lists and sessions are saved; the user may move it (ChangeSavePath).
    Private _savePath As String = MasterDirectory
    ''' <summary>
    ''' True in portable mode; IsSettingsPathValid then refuses every other save location.
    ''' </summary>
    Private _relative As Boolean = False
    ''' <summary>
    ''' The save location the current mode starts with, exposed as DefaultMasterDirectory. In
    ''' installed mode it differs from MasterDirectory.
    ''' </summary>
    Private _defaultMaster As String = MasterDirectory

    ''' <summary>
    ''' Handlers may set Lock. RaiseStartProgress passes it back ByRef to its caller, who later
    ''' hands the same value to RaiseStopProgress.
    ''' </summary>
    Public Event StartProgress(ByVal Message As String, ByVal UseDelay As Boolean, ByVal UseKillTimer As Boolean, ByRef Lock As Integer)
    Public Event UpdateProgress(ByVal Message As String)
    Public Event StopProgress(ByVal Lock As Integer)
    ''' <summary>
    ''' A handler reports the user's choice through the ByRef Result; RaiseDisplayMessage starts it
    ''' at Cancel.
    ''' </summary>
    Public Event DisplayMessage(ByVal Message As String, ByVal Style As MsgBoxStyle, ByVal Title As String, ByRef Result As MsgBoxResult)
    ''' <summary>
    ''' RaiseRemoveDuplicates passes the removed participants on; the list's String key is handed
    ''' through as given.
    ''' </summary>
    Public Event RemovedDuplicates(ByVal Removed As SortedList(Of String, List(Of TTParticipant)))
    ''' <summary>
    ''' Raised by ChangeSavePath after the new folders exist.
    ''' </summary>
    Public Event DefaultSaveLocationChanged()

    Public Const SessionFilter As String = "Session Files (*.tpzx)|*.tpzx"
    Public Const PListFilter As String = "Participant Lists (*.tplx)|*.tplx"
    Public Const TurningPhoneNumber As String = "+1 555 0100"

    ' A folder ends with "\": the program joins folder and file name and takes the name after the last "\"
    ' (Mono takes "\" as a separator with MONO_IOMAP=all). Inside, it has the separators that Path gives.
    Private Function FolderPath(ByVal root As String, ByVal ParamArray names() As String) As String
        ' The subfolder names are joined first and then added to root. Each "\" becomes the
        ' platform separator, and a trailing "\" is appended. On Windows, root C:\Data with names
        ' A and B gives C:\Data\A\B\.
        Return Path.Combine(root, Path.Combine(names)).Replace("\"c, Path.DirectorySeparatorChar) & "\"
    End Function

    Private Function WithSeparator(ByVal folder As String) As String
        ' Either separator counts as already ending the folder, so a FolderPath result, which ends
        ' in "\" even where the separator is "/", is left as is.
        If folder.EndsWith(Path.DirectorySeparatorChar) OrElse folder.EndsWith("\") Then Return folder
        Return folder & Path.DirectorySeparatorChar
    End Function

    Public ReadOnly Property DefaultMasterDirectory As String
        Get
            Return _defaultMaster
        End Get
    End Property
    Public ReadOnly Property QuestionListDirectory As String
        Get
            ' This and the next two folders sit under _savePath and move with ChangeSavePath. The
            ' folders after them stay under MasterDirectory.
            Return FolderPath(_savePath, "Question Lists")
        End Get
    End Property
    Public ReadOnly Property SessionDirectory As String
        Get
            Return FolderPath(_savePath, "Sessions")
        End Get
    End Property
    Public ReadOnly Property PresentationsPath As String
        Get
            Return FolderPath(_savePath, "Presentations")
        End Get
    End Property
    Public ReadOnly Property QuestionTipsDirectory As String
        Get
            Return FolderPath(MasterDirectory, "Question Tips")
        End Get
    End Property
    Public ReadOnly Property SchemesDirectory As String
        Get
            Return FolderPath(MasterDirectory, "Schemes")
        End Get
    End Property
    Public ReadOnly Property RepositoryDataDirectory As String
        Get
            Return FolderPath(MasterDirectory, "Data")
        End Get
    End Property
    Public ReadOnly Property RepositoryBackupDirectory As String
        Get
            Return FolderPath(MasterDirectory, "Backup")
        End Get
    End Property
    Friend ReadOnly Property RecoveryDirectory As String
        Get
            Return FolderPath(MasterDirectory, "Recovery")
        End Get
    End Property
    Friend ReadOnly Property CourseDirectory As String
        Get
            Return FolderPath(MasterDirectory, "Courses")
        End Get
    End Property
    Public ReadOnly Property WorkingQuestionListPath As String
        Get
            ' The working folders are recomputed from MasterDirectory on each read, so they follow
            ' the mode that is set.
            Return FolderPath(MasterDirectory, "Working", "QuestionList")
        End Get
    End Property
    Public ReadOnly Property WorkingQuestionListImportPath As String
        Get
            Return FolderPath(MasterDirectory, "Working", "Import")
        End Get
    End Property
    Public ReadOnly Property WorkingSessionPath As String
        Get
            Return FolderPath(MasterDirectory, "Working", "Session")
        End Get
    End Property
    Public ReadOnly Property ActiveSessionPath As String
        Get
            Return FolderPath(MasterDirectory, "Working", "Active")
        End Get
    End Property
    Public ReadOnly Property PrintingTempDirectory As String
        Get
            Return FolderPath(MasterDirectory, "Working", "Printing")
        End Get
    End Property
    ' Sessions the course lists have opened, each in its own folder.
    Friend ReadOnly Property OpenSessionsPath As String
        Get
            ' Terminate empties this folder, so anything left here does not outlast the run.
            Return FolderPath(MasterDirectory, "Working", "Sessions")
        End Get
    End Property

    ''' <summary>Installed mode: data under the user's application data, lists and sessions under Documents.</summary>
    Public Sub SetInstallPaths()
        ' Also resets any save location that ChangeSavePath set earlier.
        _relative = False
        MasterDirectory = FolderPath(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DraleZa8", "Repositories")
        ' Saves default to a folder under Documents while repository data stays under application
        ' data.
        _defaultMaster = FolderPath(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DraleZa")
        _savePath = _defaultMaster
    End Sub

    ''' <summary>Portable mode: everything beside the program, so it runs from a removable drive.</summary>
    Public Sub SetRelativePaths()
        _relative = True
        ' BaseDirectory is the program's own folder, so data travels with the program.
        MasterDirectory = FolderPath(AppDomain.CurrentDomain.BaseDirectory, "Repositories")
        _defaultMaster = MasterDirectory
        _savePath = MasterDirectory
    End Sub

    ''' <summary>True for an existing folder other than the current save location, outside portable mode.</summary>
    Public Function IsSettingsPathValid(ByVal sPath As String) As Boolean
        ' Empty, missing or portable-mode input is refused before any path is compared.
        If _relative OrElse String.IsNullOrEmpty(sPath) OrElse Not Directory.Exists(sPath) Then Return False
        ' Both sides are normalised: WithSeparator gives sPath the trailing separator _savePath
        ' carries, GetFullPath resolves relative parts, and case is ignored. For example, C:\Docs
        ' and c:\docs\ count as the same folder.
        Return Not String.Equals(Path.GetFullPath(WithSeparator(sPath)), Path.GetFullPath(_savePath), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Sub ChangeSavePath(ByVal sPath As String)
        ' Takes the path as given, adding only a trailing separator. The two subfolders are
        ' created before DefaultSaveLocationChanged handlers run.
        _savePath = WithSeparator(sPath)
        Directory.CreateDirectory(QuestionListDirectory)
        Directory.CreateDirectory(SessionDirectory)
        RaiseEvent DefaultSaveLocationChanged()
    End Sub

    Public Sub Initialize()
        ' Creates each folder the list names; CreateDirectory leaves an existing folder as is.
        ' Presentations, Question Tips, Import and Printing are not in the list.
        For Each folder In {MasterDirectory, QuestionListDirectory, SessionDirectory, SchemesDirectory, CustomStandardsDirectory,
                            RepositoryDataDirectory, RepositoryBackupDirectory, RecoveryDirectory, CourseDirectory,
                            WorkingQuestionListPath, WorkingSessionPath, ActiveSessionPath, OpenSessionsPath}
            Directory.CreateDirectory(folder)
        Next
        ' MasterDirectory ends with a separator, so this is a ".settings" file inside it. It
        ' replaces the initial Settings object, which has no file. The folders and Settings exist
        ' before LoadIndex and UserAccount.Initialize run.
        Settings = New TTRepositorySettings(MasterDirectory & ".settings")
        LoadIndex()
        UserAccount.Initialize()
    End Sub

    Public Sub Terminate()
        Update()
        UserAccount.Terminate()
        ' The open sessions' working copies are removed as the last step of shutting down.
        TTDirectory.ClearFolder(OpenSessionsPath)
    End Sub

    ''' <summary>
    ''' Until Initialize replaces it, reads return defaults and Save writes nothing, because this
    ''' object has no file.
    ''' </summary>
    Public Property Settings As New TTRepositorySettings(Nothing)

    Public ReadOnly Property FIPSEnabled As Boolean
        Get
            ' Reads the framework's flag for allowing only FIPS-validated algorithms.
            Return Security.Cryptography.CryptoConfig.AllowOnlyFipsAlgorithms
        End Get
    End Property

    Public Function isOfflineLogin() As Boolean
        Return VelviTra.LorviLor.IsOfflineLogin
    End Function

    Public Sub OpenHelpLink(ByVal url As String)
        Try
            ' The shell opens the URL with its registered handler. Any failure is logged instead
            ' of raised.
            Process.Start(url)
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "OpenHelpLink " & url, ex.Message)
        End Try
    End Sub

    ''' <summary>A session file name from the date, such as "Session 03-14-2024 09-30.tpzx".</summary>
    Public Function DefaultSessionName(ByVal dDate As Date) As String
        ' 24-hour time with dashes keeps characters that are invalid in file names, such as ":"
        ' and "/", out of the name.
        Return "Session " & dDate.ToString("MM-dd-yyyy HH-mm") & ".tpzx"
    End Function

    Public Function FilenameHasInvalidChars(ByVal sName As String) As Boolean
        ' Checks against the platform's invalid file-name characters, which include the path
        ' separator, so a name with a folder part counts as invalid.
        Return sName.IndexOfAny(Path.GetInvalidFileNameChars) <> -1
    End Function

    Public Sub DisplayCorruptedFileMessage(ByVal sFile As String)
        ' Only the file name is quoted, never the full path. A null or empty name gives "The
        ' file".
        RaiseDisplayMessage(If(String.IsNullOrEmpty(sFile), "The file", """" & Path.GetFileName(sFile) & """") &
                            " is corrupted or not a valid file and cannot be opened.", MsgBoxStyle.OkOnly, "Corrupted File")
    End Sub

    Public Sub DisplayCorruptedSessionMessage()
        RaiseDisplayMessage("The session file is corrupted or not a valid session and cannot be opened.", MsgBoxStyle.OkOnly, "Corrupted Session")
    End Sub

    Public Function RaiseDisplayMessage(ByVal Message As String, ByVal Style As MsgBoxStyle, ByVal Title As String) As MsgBoxResult
        ' Stays Cancel when no handler is attached or no handler sets the result.
        Dim result As MsgBoxResult = MsgBoxResult.Cancel
        RaiseEvent DisplayMessage(Message, Style, Title, result)
        Return result
    End Function

    Public Sub RaiseStartProgress(ByVal Message As String, ByVal UseDelay As Boolean, ByVal UseKillTimer As Boolean, ByRef Lock As Integer)
        ' Lock is passed ByRef, so a value set by a handler reaches this method's caller.
        RaiseEvent StartProgress(Message, UseDelay, UseKillTimer, Lock)
    End Sub

    Public Sub RaiseStopProgress(ByVal Lock As Integer)
        RaiseEvent StopProgress(Lock)
    End Sub

    Public Sub RaiseRemoveDuplicates(ByVal Removed As SortedList(Of String, List(Of TTParticipant)))
        RaiseEvent RemovedDuplicates(Removed)
    End Sub

    ''' <summary>
    ''' Settings shared by the parts, kept in the repository's ".settings" file as
    ''' &lt;ttsettings&gt;&lt;Name datatype="Type"&gt;value&lt;/Name&gt;&lt;/ttsettings&gt;.
    ''' </summary>
    Public Class TTRepositorySettings
        Private ReadOnly _file As String
        ''' <summary>
        ''' One element per setting name, kept alongside _doc, so SetValue edits the same element
        ''' that Save writes.
        ''' </summary>
        Private ReadOnly _values As New Dictionary(Of String, Xml.XmlElement)
        Private ReadOnly _doc As New Xml.XmlDocument

        Public Sub New(ByVal sFile As String)
            _file = sFile
            If sFile IsNot Nothing AndAlso File.Exists(sFile) Then
                Try
                    ' With no resolver, no external resources named in the file are fetched while
                    ' loading.
                    _doc.XmlResolver = Nothing
                    _doc.Load(sFile)
                Catch ex As Xml.XmlException
                    ' A malformed file is dropped: defaults apply and the next Save overwrites it.
                    ' Other exceptions, such as a denied read, are not caught here.
                    _doc.RemoveAll()
                End Try
            End If
            ' Guarantees a ttsettings root, so SetValue can always append to it.
            If _doc.DocumentElement Is Nothing Then _doc.AppendChild(_doc.CreateElement("ttsettings"))
            For Each node As Xml.XmlNode In _doc.DocumentElement.ChildNodes
                ' Only element nodes are kept; if two elements share a name, the later one wins.
                If TypeOf node Is Xml.XmlElement Then _values(node.Name) = DirectCast(node, Xml.XmlElement)
            Next
        End Sub

        Private Function GetValue(ByVal name As String, ByVal defaultValue As Object) As Object
            If Not _values.ContainsKey(name) Then Return defaultValue
            ' The stored text is converted to the default's type using the invariant culture, so
            ' defaultValue must not be Nothing. Stored "True" with default False gives True.
            Return Convert.ChangeType(_values(name).InnerText, defaultValue.GetType, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Sub SetValue(ByVal name As String, ByVal value As Object, ByVal type As Type)
            If Not _values.ContainsKey(name) Then
                ' A setting's element is created on its first set and appended to the root.
                _values(name) = _doc.CreateElement(name)
                _doc.DocumentElement.AppendChild(_values(name))
            End If
            ' The datatype attribute records the type name, but GetValue goes by the default's
            ' type instead.
            _values(name).SetAttribute("datatype", type.Name)
            ' Nothing is stored as empty text. The invariant culture keeps the text the same
            ' whatever the user's culture is.
            _values(name).InnerText = Convert.ToString(If(value, ""), Globalization.CultureInfo.InvariantCulture)
        End Sub

        Public Sub Save()
            ' A settings object without a file never writes.
            If _file Is Nothing Then Return
            Directory.CreateDirectory(Path.GetDirectoryName(_file))
            _doc.Save(_file)
        End Sub

        Public Property ResponseWareTextOnly As Boolean
            Get
                ' Setters below change only the in-memory document; nothing reaches disk until
                ' Save.
                Return CBool(GetValue("ResponseWareTextOnly", False))
            End Get
            Set(value As Boolean)
                SetValue("ResponseWareTextOnly", value, GetType(Boolean))
            End Set
        End Property
        Public Property LMSRemember As Boolean
            Get
                Return CBool(GetValue("LMSRemember", False))
            End Get
            Set(value As Boolean)
                SetValue("LMSRemember", value, GetType(Boolean))
            End Set
        End Property
        Public Property LastResponseWareSessionId As String
            Get
                Return CStr(GetValue("LastResponseWareSessionId", ""))
            End Get
            Set(value As String)
                SetValue("LastResponseWareSessionId", value, GetType(String))
            End Set
        End Property
        Public Property SecondarySaveLocation As String
            Get
                Return CStr(GetValue("SecondarySaveLocation", ""))
            End Get
            Set(value As String)
                SetValue("SecondarySaveLocation", value, GetType(String))
            End Set
        End Property
        Public Property SelfPacedLMSName As String
            Get
                Return CStr(GetValue("SelfPacedLMSName", ""))
            End Get
            Set(value As String)
                SetValue("SelfPacedLMSName", value, GetType(String))
            End Set
        End Property
        Public Property SelfPacedLMSServer As String
            Get
                Return CStr(GetValue("SelfPacedLMSServer", ""))
            End Get
            Set(value As String)
                SetValue("SelfPacedLMSServer", value, GetType(String))
            End Set
        End Property
        Public Property SelfPacedLMSUsername As String
            Get
                Return CStr(GetValue("SelfPacedLMSUsername", ""))
            End Get
            Set(value As String)
                SetValue("SelfPacedLMSUsername", value, GetType(String))
            End Set
        End Property
        Public Property LMSName As String
            Get
                Return CStr(GetValue("LMSName", ""))
            End Get
            Set(value As String)
                SetValue("LMSName", value, GetType(String))
            End Set
        End Property
        Public Property LMSUsername As String
            Get
                Return CStr(GetValue("LMSUsername", ""))
            End Get
            Set(value As String)
                SetValue("LMSUsername", value, GetType(String))
            End Set
        End Property
        Public Property LMSServer As String
            Get
                Return CStr(GetValue("LMSServer", ""))
            End Get
            Set(value As String)
                SetValue("LMSServer", value, GetType(String))
            End Set
        End Property
        Public Property LMSInstitution As String
            Get
                Return CStr(GetValue("LMSInstitution", ""))
            End Get
            Set(value As String)
                SetValue("LMSInstitution", value, GetType(String))
            End Set
        End Property
    End Class

End Module
