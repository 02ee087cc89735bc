' Holds the application's global state and the routines that start, route and shut down the
' desktop client. PreInitialize loads the settings file for an installed or portable layout,
' applies the interface language, styles and logging, and prepares the repository. Initialize then
' starts response devices and charts, and Terminate saves everything once at close. Files handed
' over by the shell are routed by extension in OpenFileHandler, while dropped files go through
' ImportContent and ImportFile into the question list folders. LaunchPPT starts the slide program
' after removing the add-in's registry key. The pipe server's connect event, the process exit
' handler and a 15-second timer then restore the key and bring the main form back.
Option Explicit On
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports Turning.TTNamedPipe
Imports MivoRia
Imports CYVIRO
Imports TTReports
Imports PPTAddInShowbar
Imports Kjs.AppLife.Update.Controller
Imports System.Xml
Imports System.IO
Imports Microsoft.Win32
Imports System.Web

Module Common
    'Globals
    Private Declare Function ShowWindow Lib "user32" Alias "ShowWindow" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Integer
    ''' <summary>
    ''' Win32 show command that returns a minimized or maximized window to its normal size and
    ''' position.
    ''' </summary>
    Private Const SW_RESTORE As Integer = 9
    Friend Const EXPERT_PDF_LICENSE As String = "YOUR_EXPERT_PDF_LICENSE_KEY"
    ''' <summary>
    ''' The main form. OpenFileHandler, the pipe handlers and the timer all show, hide or query it,
    ''' so it must be assigned before any of them run.
    ''' </summary>
    Friend g_frmMainNew As frmMain
    Friend g_oSettings As TCSettings
    ''' <summary>
    ''' LaunchPPT sets this when one of the two add-in keys it removed had LoadBehavior 3, and
    ''' g_sTPReg then holds that key's path. g_oPPTProcess_Exited recreates the key from these two
    ''' fields. If both keys qualify, only the second path is kept.
    ''' </summary>
    Friend g_bRestoreTPReg As Boolean = False
    Friend g_sTPReg As String
    Friend g_oSession As TTSession
    Friend g_oAppPath As String = My.Application.Info.DirectoryPath
    ''' <summary>
    ''' Declared WithEvents so its Exited event reaches g_oPPTProcess_Exited. Assigning Nothing
    ''' detaches that handler.
    ''' </summary>
    Friend WithEvents g_oPPTProcess As System.Diagnostics.Process
    ''' <summary>
    ''' Its ClientConnected event drives the polling session in g_oPipeServer_ClientConnected.
    ''' PPTTimeout_Tick reads IsConnected to decide whether the launch failed.
    ''' </summary>
    Friend WithEvents g_oPipeServer As Turning.TTNamedPipe.TTPipeServer
    ''' <summary>
    ''' One-shot timer created by LaunchPPT. Its Tick handler stops it on the first tick, and
    ''' Terminate and the exit handler also stop it.
    ''' </summary>
    Friend WithEvents PPTTimeout As Timer
    ''' <summary>
    ''' When True, the main form is closed instead of restored once the polling client disconnects.
    ''' </summary>
    Friend g_bServerMode As Boolean = False
    Friend g_NewQuestionList As TTSession = Nothing
    Friend m_ofrmPresenterCardPair As PresenterCardPair = Nothing
    ''' <summary>
    ''' InitLanguage reads the language switches from this, so it has to be set before PreInitialize
    ''' runs.
    ''' </summary>
    Friend ExecutionCommandLine As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
    ''' <summary>
    ''' Starts the slide program for polling. Returns False when the executable cannot be found or
    ''' chosen, when a POWERPNT process is already running, or when it fails to start.
    ''' </summary>
    Public Function LaunchPPT(Optional ByVal sQuestionList As String = Nothing, Optional ByVal oCourseInfo As TTCourseInfo = Nothing) As Boolean
        ' The path comes from the add-in registration helper. When that file is missing, the user
        ' is told and may browse for POWERPNT.EXE. Cancelling, or choosing a path that still does
        ' not exist, returns False before anything in the registry is changed.
        Dim sPPTPath As String = VallaNor.RegisterAddIn.GetPPTPath("")
        ' This runs before any early return, so the show bar keeps these values even when the
        ' launch is abandoned.
        TPShowBar.SetInformation(sQuestionList, oCourseInfo)
        If Not File.Exists(sPPTPath) Then
            TTMsgBox.ShowForm(My.Resources.Localization.CannotFindPowerPointPrompt, _
                            MsgBoxStyle.Exclamation, "DraleZa")
            Dim ofdPPTPath As New System.Windows.Forms.OpenFileDialog
            ofdPPTPath.Filter = "Microsoft PowerPoint (POWERPNT.EXE)|POWERPNT.EXE"
            ofdPPTPath.InitialDirectory = "C:\Program Files\"
            If (ofdPPTPath.ShowDialog = DialogResult.Cancel) Then
                Return False
            End If
            sPPTPath = ofdPPTPath.FileName
            If Not File.Exists(sPPTPath) Then
                Return False
            End If
        End If
        ' Clears any key recorded by an earlier launch, so only keys removed below are restored
        ' later.
        g_bRestoreTPReg = False
        g_sTPReg = ""
        Try
            Dim key As RegistryKey
            ' The add-in key is removed before the slide program starts. If its LoadBehavior reads
            ' as 3, its path is remembered so the exit handler can write it back. Any registry
            ' error is swallowed, so it never stops the launch.
            key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\DraleZa.Connect", False)
            If Not key Is Nothing Then
                If (key.GetValue("LoadBehavior") = "3") Then
                    g_bRestoreTPReg = True
                    g_sTPReg = "Software\Microsoft\Office\PowerPoint\Addins\DraleZa.Connect"
                End If
                key.Close()
                Registry.CurrentUser.DeleteSubKey("Software\Microsoft\Office\PowerPoint\Addins\DraleZa.Connect")
            End If
        Catch ex As Exception

        End Try
        Try
            Dim key As RegistryKey
            ' Same removal for the underscore-prefixed key name. When both keys have LoadBehavior
            ' 3, this later path overwrites the first one in g_sTPReg.
            key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa.Connect", False)
            If Not key Is Nothing Then
                If (key.GetValue("LoadBehavior") = "3") Then
                    g_bRestoreTPReg = True
                    g_sTPReg = "Software\Microsoft\Office\PowerPoint\Addins\_DraleZa.Connect"
                End If

                key.Close()
                Registry.CurrentUser.DeleteSubKey("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa.Connect")
            End If
        Catch ex As Exception

        End Try

        ' Drops the process object from a previous launch. Setting the WithEvents field to Nothing
        ' also detaches the old object's Exited handler.
        If (Not (g_oPPTProcess) Is Nothing) Then
            g_oPPTProcess.Dispose()
            g_oPPTProcess = Nothing
        End If

        Dim localProcess() As System.Diagnostics.Process
        ' Any running POWERPNT process blocks the launch, even one not started here. The registry
        ' keys were already removed above, so the exit handler is called directly to write the
        ' recorded key back before returning False.
        localProcess = System.Diagnostics.Process.GetProcessesByName("POWERPNT")
        If (localProcess.Length > 0) Then
            TTMsgBox.ShowForm(My.Resources.Localization.PowerPointAlreadyOpenPrompt, _
                MsgBoxStyle.OkOnly, "DraleZa")
            g_oPPTProcess_Exited(Nothing, EventArgs.Empty)
            Return False
        End If
        VallaNor.RegisterAddIn.EnableLoadBehavior()
        g_oPPTProcess = New System.Diagnostics.Process
        g_oPPTProcess.StartInfo.FileName = sPPTPath
        ' The "/c" switch is passed only for a non-empty question list. Nothing or "" starts the
        ' program with no arguments.
        If (Not sQuestionList Is Nothing) AndAlso (sQuestionList.Length > 0) Then
            g_oPPTProcess.StartInfo.Arguments = "/c"
        End If
        ' Needed for the Exited event to be raised at all. Without it, g_oPPTProcess_Exited would
        ' run only through the direct calls.
        g_oPPTProcess.EnableRaisingEvents = True


        ' A user in the Administrators role, on an OS whose major version is 6 or higher, gets the
        ' process started with the "runas" shell verb, which requests elevation. Other users start
        ' it normally.
        Dim principal As New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent())
        Dim hasAdministrativeRight As Boolean = principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)

        If hasAdministrativeRight Then
            If (Environment.OSVersion.Version.Major >= 6) Then
                g_oPPTProcess.StartInfo.Verb = "runas"
            End If
        End If
        Try
            ' A failed Start restores the add-in key and returns False before the progress form
            ' and timer are started.
            g_oPPTProcess.Start()
        Catch ex As Exception
            g_oPPTProcess_Exited(g_oPPTProcess, EventArgs.Empty)
            Return False
        End Try
        ' After a successful start, the progress form is shown and a 15000 ms (15 second) timer
        ' begins. PPTTimeout_Tick then checks whether the pipe client has connected.
        TPShowBar.DisplayProgressForm(My.Resources.Localization.OpeningPowerPointPolling)
        PPTTimeout = New Timer()
        PPTTimeout.Interval = 15000
        PPTTimeout.Start()
        Return True
    End Function
    ' This function is used to associate files
    ' Running this on windows XP with two users will add the association
    ' for these users to the registry. This class should really not be used
    ' for XP. For Vista it can only associate for the active user though
    Public Sub AssociateFileExtensions()
        ' Every block follows one pattern under HKCU\Software\Classes: the extension key's default
        ' value names a class, and that class key's shell\open\command runs this executable with
        ' the file in quotes. For an executable at C:\App\Client.exe the command becomes
        ' C:\App\Client.exe "%1" with a trailing space. CreateSubKey opens a key that already
        ' exists, so running this again rewrites the same values.
        Dim Key As RegistryKey
        'vote session
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\.tpzx")
        ' A Nothing key skips only that pair, and the remaining extensions are still registered.
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.Session")
            Key.Close()
        End If
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\DraleZa.Session")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.Session", RegistryValueKind.String)
            ' Stored as ExpandString, so environment variables in the executable path are expanded
            ' when the command is read.
            Key.CreateSubKey("shell\open\command").SetValue("", Application.ExecutablePath & " ""%1"" ", RegistryValueKind.ExpandString)
            Key.Close()
        End If
        'question list (content)
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\.tpqx")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.QuestionList")
            Key.Close()
        End If
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\DraleZa.QuestionList")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.QuestionList", RegistryValueKind.String)
            Key.CreateSubKey("shell\open\command").SetValue("", Application.ExecutablePath & " ""%1"" ", RegistryValueKind.ExpandString)
            Key.Close()
        End If
        'participant list (session)
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\.tplx")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.ParticipantList")
            Key.Close()
        End If
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\DraleZa.ParticipantList")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.ParticipantList", RegistryValueKind.String)
            Key.CreateSubKey("shell\open\command").SetValue("", Application.ExecutablePath & " ""%1"" ", RegistryValueKind.ExpandString)
            Key.Close()
        End If
        'participant list template
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\.tptx")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.ParticipantListTemplate")
            Key.Close()
        End If
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\DraleZa.ParticipantListTemplate")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.ParticipantListTemplate", RegistryValueKind.String)
            Key.CreateSubKey("shell\open\command").SetValue("", Application.ExecutablePath & " ""%1"" ", RegistryValueKind.ExpandString)
            Key.Close()
        End If
        'standards library
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\.tps")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.Standards")
            Key.Close()
        End If
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\DraleZa.Standards")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.Standards", RegistryValueKind.String)
            Key.CreateSubKey("shell\open\command").SetValue("", Application.ExecutablePath & " ""%1"" ", RegistryValueKind.ExpandString)
            Key.Close()
        End If
        'scheme library
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\.tpex")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.Schemes")
            Key.Close()
        End If
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\DraleZa.Schemes")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.Schemes", RegistryValueKind.String)
            Key.CreateSubKey("shell\open\command").SetValue("", Application.ExecutablePath & " ""%1"" ", RegistryValueKind.ExpandString)
            Key.Close()
        End If
        ' archive
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\.tprx")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.Archive")
            Key.Close()
        End If
        Key = Registry.CurrentUser.CreateSubKey("Software\Classes\DraleZa.Archive")
        If Key IsNot Nothing Then
            Key.SetValue("", "DraleZa.Archive", RegistryValueKind.String)
            Key.CreateSubKey("shell\open\command").SetValue("", Application.ExecutablePath & " ""%1"" ", RegistryValueKind.ExpandString)
            Key.Close()
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the file's extension compared in upper case, so .tpzx and .TPZX are treated
    ''' alike. Every branch except the archive one goes on only when IsTabContentOpen returns False.
    ''' Most branches then ask the user to confirm before importing.
    ''' </summary>
    Public Sub OpenFileHandler(ByVal sFile As String, ByVal bAppRunning As Boolean)
        Dim FinalName As String
        ' Normalized first because the branches below take the file name after the last "\".
        sFile = JoinedPath(sFile)
        ' The main form is hidden while a polling session runs (see
        ' g_oPipeServer_ClientConnected), so files that arrive then are refused with a message.
        If Not g_frmMainNew.Visible Then
            TTMsgBox.ShowForm(My.Resources.Localization.CannotOpenWhilePolling, MsgBoxStyle.OkOnly, "DraleZa")
            Return
        End If

        ShowWindow(g_frmMainNew.Handle, SW_RESTORE)
        g_frmMainNew.Activate()

        ' Processes pending window messages so the restored form is drawn before any prompt
        ' appears.
        Application.DoEvents()

        If sFile.ToUpper.EndsWith(".TPZX") Then 'ZIP Session
            If Not g_frmMainNew.IsTabContentOpen(False, True) Then
                Dim DialogResult As DialogResult = TTMsgBox.ShowForm(My.Resources.Localization.DraleZaImportSessionMessage, MsgBoxStyle.OkCancel, Application.ProductName)
                If DialogResult = DialogResult.OK Then

                    ' When the import reports a new path (NewFile non-empty), the repository file
                    ' is looked up by that path; otherwise it is looked up by the opened path. If
                    ' no repository file is found, no tab is changed.
                    Dim returnvalue As FileIO.FileImportResult = FileIO.ImportSession(sFile)

                    If returnvalue.ImportCondition = frmSessionImport.ImportConditions.InvalidSession Then
                        Repository.DisplayCorruptedSessionMessage()
                    Else
                        Dim repoFile As TTRepositoryFile
                        If returnvalue.NewFile Is Nothing OrElse returnvalue.NewFile = "" Then  'no changes to file path, use sFile
                            repoFile = Repository.FindRepositoryFileByPath(sFile)
                        Else
                            repoFile = Repository.FindRepositoryFileByPath(returnvalue.NewFile)
                        End If
                        If repoFile IsNot Nothing Then
                            Dim si As TTSessionInfo = Repository.FindSessionInfoByRepositoryID(repoFile.RepositoryID)
                            g_frmMainNew.ShowDataManagerTab(False, si)
                            g_frmMainNew.RefreshCourseView()
                        End If
                    End If
                End If
            End If
        ElseIf sFile.ToUpper.EndsWith(".TPQX") Then 'ZIP Question List
            If Not g_frmMainNew.IsTabContentOpen(True, False) Then
                Dim DialogResult As DialogResult = TTMsgBox.ShowForm(My.Resources.Localization.DraleZaImportQListMessage, MsgBoxStyle.OkCancel, Application.ProductName)
                If DialogResult = DialogResult.OK Then
                    Dim dtStart As DateTime = Now
                    Dim q As TTSession
                    ' If a list with the same file name already sits in the question list folder,
                    ' that copy is loaded instead of importing again. For C:\Downloads\Quiz.tpqx
                    ' the check is QuestionListDirectory & "Quiz.tpqx". A failed load shows the
                    ' corrupted-file message, and the content tab is then shown without a
                    ' selection.
                    If File.Exists(Repository.QuestionListDirectory & sFile.Substring(sFile.LastIndexOf("\") + 1)) Then
                        q = Repository.LoadQuestionListFile(Repository.QuestionListDirectory & sFile.Substring(sFile.LastIndexOf("\") + 1), Repository.WorkingQuestionListImportPath, True)
                        If q Is Nothing Then
                            Repository.DisplayCorruptedFileMessage(sFile)
                        End If
                    Else
                        q = FileIO.ImportQuestionList(sFile, Repository.QuestionListDirectory, True, "", True)
                    End If
                    If Not q Is Nothing Then
                        ' Logs the import time in milliseconds since dtStart, together with the
                        ' question count. This is skipped when no list was obtained.
                        Analytics.AddQuestionListImport("TPQX", CInt((Now - dtStart).TotalMilliseconds), q.QuestionCount)
                        Dim sel As New SelectionInfo()
                        sel.Name = q.PlainFileName
                        sel.ParentDirectory = q.Path
                        g_frmMainNew.ShowContentManagerTab(False)
                        ' A selection failure is only logged, so the content tab stays open even
                        ' when the list cannot be selected.
                        Try
                            SelectInContentView(sel)
                        Catch ex As Exception
                            TTLog.LogMessage("OpenFileHandler: " & ex.Message, ex.StackTrace)
                        End Try
                    Else
                        g_frmMainNew.ShowContentManagerTab(False)
                    End If
                End If
            End If
        ElseIf sFile.ToUpper.EndsWith(".TPLX") Then 'participant list
            Dim pl As New TTParticipantList()
            Dim sPListContent As String = ""
            Dim sr As StreamReader = Nothing
            Dim course As TTCourse = Nothing
            If Not g_frmMainNew.IsTabContentOpen(False, True) Then
                Dim DialogResult As DialogResult = TTMsgBox.ShowForm(My.Resources.Localization.DraleZaImportPListMessage, MsgBoxStyle.OkCancel, Application.ProductName)
                If DialogResult = DialogResult.OK Then
                    Try
                        ' The file is read into a string first, and the reader is closed in
                        ' Finally. If reading fails, the user is told and the string stays empty.
                        ' The XML load below then throws, which adds the corrupted-file message as
                        ' well.
                        sr = New StreamReader(sFile)
                        sPListContent &= sr.ReadToEnd
                    Catch ex As Exception
                        TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.FailedReadX, sFile), MsgBoxStyle.OkOnly, Application.ProductName)
                    Finally
                        If Not IsNothing(sr) Then sr.Close()
                    End Try
                    Try
                        Dim reader As XmlReader = XmlReader.Create(New StringReader(sPListContent))
                        pl.Load(reader, "participantlist")
                        ' Duplicate device registrations are stripped from the list before the
                        ' course is created. They are handed on for handling only when there are
                        ' any.
                        Dim duplicateDevices As SortedList(Of String, List(Of TTParticipant)) = pl.RemoveDuplicateDeviceRegistrations()
                        If duplicateDevices.Count > 0 Then
                            ResponseDevices.HandleRemovedDuplicates(duplicateDevices)
                        End If
                        course = Repository.CreateCourse(pl, False)
                    Catch ex As Exception
                        pl = Nothing
                    End Try
                    ' The corrupted-file message appears only when loading or creating threw and
                    ' pl was set to Nothing. A CreateCourse that returns Nothing without throwing
                    ' leaves the tabs as they were.
                    If course IsNot Nothing Then  'successful opening of the participant list
                        g_frmMainNew.ShowDataManagerTab(False, course.Info)
                    Else
                        If pl Is Nothing Then
                            Repository.DisplayCorruptedFileMessage(sFile)
                            g_frmMainNew.ShowDataManagerTab(False) 'there's a corrupted file, so show the current default course
                        End If
                    End If
                End If
            End If
        ElseIf sFile.ToUpper.EndsWith(".TPTX") Then 'participant list template
            If Not g_frmMainNew.IsTabContentOpen(False, True) Then
                'WARNING - this name is translatable; however, we're assuming it is common for all languages that we support, and that it conforms to our rules ([a-z], no spaces)
                'If we allow custom templates, this may cause concurrency issues with the pList and queue name.
                'Best not to allow custom templates for version 1.
                FinalName = TTInputBox.ShowForm(Application.ProductName, My.Resources.Localization.DraleZaOpenTemplate, DisplayString(My.Resources.Localization.DefaultPListName, Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")), , , , My.Resources.Localization.CreateList)
                If FinalName <> "" Then
                    g_frmMainNew.ShowDataManagerTab(False)
                    ' The template is read as a participant list, named, and opened in the editor as a new course.
                    Dim oTemplate As New TTParticipantList()
                    ' Using disposes the reader whatever Load does. An exception from Load is not
                    ' handled in this branch.
                    Using reader As XmlReader = XmlReader.Create(sFile)
                        oTemplate.Load(reader)
                    End Using
                    oTemplate.Name = FinalName
                    g_frmMainNew.ShowParticipantEditor(Repository.CreateCourse(oTemplate, False), Nothing)
                End If
            End If
        ElseIf sFile.ToUpper.EndsWith(".TPS") Then 'standards library
            If Not g_frmMainNew.IsTabContentOpen(True, False) Then
                Dim DialogResult As DialogResult = TTMsgBox.ShowForm(My.Resources.Localization.DraleZaImportStandardsMessage, MsgBoxStyle.OkCancel, Application.ProductName)
                If DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim bFail As Boolean = False
                    Try
                        ' Validation needs a top-level standardslist element. A valid file is
                        ' moved, not copied, into the custom standards folder, so it leaves its
                        ' original place. If a file of that name is already there, File.Move
                        ' throws and the corrupted-file message is shown.
                        If CBool(IsValidStandardsFile(sFile)) Then
                            File.Move(sFile, Repository.CustomStandardsDirectory & sFile.Substring(sFile.LastIndexOf("\") + 1))
                            TTMsgBox.ShowForm(My.Resources.Localization.StandardsImportSuccess, MsgBoxStyle.OkOnly, Application.ProductName)
                            g_frmMainNew.ShowContentManagerTab(False)
                        Else
                            bFail = True
                        End If
                    Catch ex As Exception
                        bFail = True
                    End Try

                    If bFail Then
                        Repository.DisplayCorruptedFileMessage(sFile)
                    End If
                End If
            End If
        ElseIf sFile.ToUpper.EndsWith(".TPEX") Then 'scheme library
            If Not g_frmMainNew.IsTabContentOpen(False, True) Then
                Dim DialogResult As DialogResult = TTMsgBox.ShowForm(My.Resources.Localization.DraleZaImportSchemeMessage, MsgBoxStyle.OkCancel, Application.ProductName)
                If DialogResult = DialogResult.OK Then
                    Dim bFail As Boolean = False
                    Dim bLoaded As Boolean = False
                    Try
                        Dim xDoc As New XmlDocument
                        ' With no resolver set, external resources referenced by the document are
                        ' not fetched while it loads.
                        xDoc.XmlResolver = Nothing
                        xDoc.Load(sFile)
                        ' The file is tried as an import scheme and then as an export scheme, and
                        ' either kind that loads counts. One that loads with an empty Id is
                        ' treated as an old schema, and the whole file fails. A file that loads as
                        ' neither kind also fails. Only after these checks is it moved into the
                        ' schemes folder.
                        Dim iBase As New Lorvonia.TTCore.TTImport.TTImportScheme
                        If iBase.LoadFromXml(xDoc) Then
                            If String.IsNullOrEmpty(iBase.Id) Then
                                'this is an old schema
                                bFail = True
                                GoTo checkScheme
                            End If
                            bLoaded = True
                        End If
                        Dim eBase As New Lorvonia.TTCore.TTImport.TTExportScheme
                        If eBase.LoadFromXml(xDoc) Then
                            If String.IsNullOrEmpty(eBase.Id) Then
                                bFail = True
                                GoTo checkScheme
                            End If
                            bLoaded = True
                        End If
                        If Not bLoaded Then
                            bFail = True
                            GoTo checkScheme
                        End If
                        'should be good
                        File.Move(sFile, Repository.SchemesDirectory & sFile.Substring(sFile.LastIndexOf("\") + 1))
                        TTMsgBox.ShowForm(My.Resources.Localization.SchemeImportSuccess, MsgBoxStyle.OkOnly, Application.ProductName)
                        g_frmMainNew.ShowDataManagerTab(False)
                    Catch ex As Exception
                        bFail = True
                    End Try

' Every failure path of the scheme branch meets here, whether it arrives by GoTo or by an
' exception, and shows one corrupted-file message.
checkScheme:
                    If bFail Then
                        Repository.DisplayCorruptedFileMessage(sFile)
                    End If
                End If
            End If
        ElseIf sFile.ToUpper.EndsWith(".TPRX") Then 'archive
            ' For an archive, only IsTabContentOpen is called. Its result is not used and nothing
            ' is imported.
            g_frmMainNew.IsTabContentOpen(False, True)
        End If
    End Sub

    ''' <summary>
    ''' A path given to the program (argument, file dialog, folder listing) as the program joins its own: under Mono,
    ''' where it comes with "/", the name then follows a "\" as in the repository's folders, so the name taken after
    ''' the last "\" is the file's. Unchanged on Windows.
    ''' </summary>
    Public Function JoinedPath(ByVal sFile As String) As String
        If Path.DirectorySeparatorChar = "\"c OrElse Not sFile.Contains(Path.DirectorySeparatorChar) Then Return sFile
        ' GetFullPath also resolves a relative argument against the current directory. On Mono,
        ' "/home/u/Quiz.tpqx" becomes "/home/u\Quiz.tpqx". A name with no "/" is returned as it
        ' is.
        Return Path.GetDirectoryName(Path.GetFullPath(sFile)) & "\" & Path.GetFileName(sFile)
    End Function

    ''' <summary>Kept apart from OpenFileHandler: the content view's WPF fields can't load under Mono, which would stop every file type (there this call fails and is logged).</summary>
    Private Sub SelectInContentView(ByVal sel As SelectionInfo)
        ' Refreshing first rebuilds the listing, so a list just written to disk can be found when
        ' the selection is set.
        g_frmMainNew._questionListView.oTTDirectoryListing_Refresh()
        g_frmMainNew._questionListView.oTTDirectoryListing.SetSelectedItem(sel)
    End Sub

    'Expected Drag Drop Struct
    '   Source Path (Deferred to Import function)
    '   Destination Path (Sub folder name)

    Public Class ImportFileInfo
        Private _SourcePath As String
        Private _DestinationFolder As String

        Public Property SourcePath() As Object
            Get
                Return _SourcePath
            End Get
            Set(ByVal value As Object)
                _SourcePath = CStr(value)
            End Set
        End Property

        Public Property DestinationFolder() As Object
            Get
                Return _DestinationFolder
            End Get
            Set(ByVal value As Object)
                _DestinationFolder = CStr(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One row of the summary shown after an import: the file name and its localized status text.
    ''' </summary>
    Private Class ImportSummary
        Private _FileName As String
        Private _Status As String

        Public Property FileName() As String
            Get
                Return _FileName
            End Get
            Set(ByVal value As String)
                _FileName = value
            End Set
        End Property

        Public Property Status() As String
            Get
                Return _Status
            End Get
            Set(ByVal value As String)
                _Status = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' For more than one file, per-file prompts are turned off and one progress form runs across
    ''' the whole loop. A single file keeps prompts and gets no progress form. The entries in
    ''' FileDragDropList are changed in place.
    ''' </summary>
    Public Sub ImportContent(ByRef FileDragDropList As List(Of ImportFileInfo), ByVal CurrentDirectory As String)
        Dim DisplayPrompts As Boolean = True
        Dim i As Integer
        Dim ImportSummaryList As New List(Of ImportSummary)
        Dim form As CYVIRO.frmProgress = Nothing
        Dim identifier As Integer

        If FileDragDropList.Count > 1 Then
            DisplayPrompts = False
            'start a progress dialog since this takes a while
            form = CYVIRO.frmProgress.GetForm()

            identifier = form.StartProgress(My.Resources.Localization.ImportingContent, False)
        End If
        For i = 0 To FileDragDropList.Count - 1
            ' Keeps the window responsive between files during a long import.
            Application.DoEvents()
            ' CurrentDirectory minus the question list folder becomes the relative prefix. With
            ' QuestionListDirectory "C:\R\QL\" and CurrentDirectory "C:\R\QL\Math\", a drop on
            ' subfolder "Algebra" gives "Math\Algebra", and a drop on the folder itself gives
            ' "Math\". Replace removes every occurrence of the folder string.
            If FileDragDropList(i).DestinationFolder <> "" Then   'add relative path if import was dragged into a subfolder
                FileDragDropList(i).DestinationFolder = Replace(CurrentDirectory, Repository.QuestionListDirectory, "") & FileDragDropList(i).DestinationFolder
            Else
                FileDragDropList(i).DestinationFolder = Replace(CurrentDirectory, Repository.QuestionListDirectory, "")
            End If
            ImportFile(FileDragDropList(i), ImportSummaryList, DisplayPrompts)
        Next
        If Not DisplayPrompts AndAlso form IsNot Nothing Then
            form.StopProgress(identifier)
        End If
        'Display any results
        If ImportSummaryList.Count > 0 Then
            Dim ImportSummary As New frmSessionImportSummary
            ImportSummary.Clear(My.Resources.Localization.ImportSummary, My.Resources.Localization.Filename, My.Resources.Localization.Status)
            For i = 0 To ImportSummaryList.Count - 1
                ImportSummary.AddItem(ImportSummaryList(i).FileName, ImportSummaryList(i).Status)
            Next
            ImportSummary.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Adds one summary row for each source that exists and none otherwise. The branch is chosen by
    ''' the path's extension, ignoring case: PPT and PPTX first, then the question list formats, and
    ''' anything else is marked unsupported.
    ''' </summary>
    Private Sub ImportFile(ByRef ImportFileInfo As ImportFileInfo, ByRef ImportSummaryList As List(Of ImportSummary), ByRef DisplayPrompts As Boolean)
        Dim sDestLocation As String
        Dim sDestFolder As String
        Dim ImportSummary As New ImportSummary
        Dim FileName As String = Nothing
        Dim DirectImport As Boolean = True
        Dim bConverted As Boolean = False

        If File.Exists(ImportFileInfo.SourcePath) Then
            ImportSummary = New ImportSummary
            ImportSummary.FileName = CStr(ImportFileInfo.SourcePath.Substring(ImportFileInfo.SourcePath.LastIndexOf("\") + 1))
            ' Gives the extension without its dot, in upper case, for analytics. For example,
            ' "quiz.pptx" gives "PPTX", and a name with no extension gives "".
            Dim ext As String = Path.GetExtension(ImportSummary.FileName)
            If ext.Length > 1 Then
                ext = UCase(ext.Substring(1))
            Else
                ext = ""
            End If
            sDestLocation = Repository.QuestionListDirectory
            ' Ends with "\" so a destination folder can be appended directly. A leading "\" on
            ' that folder is dropped, so "\Math" and "Math" both give QuestionListDirectory &
            ' "Math".
            If Not sDestLocation.EndsWith("\") Then sDestLocation &= "\"
            If ImportFileInfo.SourcePath.EndsWith(".ppt", System.StringComparison.CurrentCultureIgnoreCase) OrElse ImportFileInfo.SourcePath.EndsWith(".pptx", System.StringComparison.CurrentCultureIgnoreCase) Then 'question list in PowerPoint format
                If ImportFileInfo.DestinationFolder IsNot Nothing AndAlso ImportFileInfo.DestinationFolder <> "" Then  'specified destination folder, so put into the right location
                    If ImportFileInfo.DestinationFolder.ToString.StartsWith("\") Then
                        sDestLocation &= ImportFileInfo.DestinationFolder.ToString.Substring(1, ImportFileInfo.DestinationFolder.ToString.Length - 1)
                    Else
                        sDestLocation = CStr(sDestLocation & ImportFileInfo.DestinationFolder)
                    End If
                End If
                Dim dtImport As DateTime = Now()
                ' The importer returns the path of the file it wrote, or Nothing on failure. The
                ' written name may differ from the source name, which selects the renamed message
                ' below.
                FileName = FileIO.ImportPowerPointFile(CStr(ImportFileInfo.SourcePath), sDestLocation, True, "")
                If Not FileName Is Nothing Then  'successful import if a Sub returns a name
                    FileName = FileName.Substring(FileName.LastIndexOf("\") + 1)
                    Dim sel As New SelectionInfo
                    sel.IsPPTFile = True
                    sel.Name = FileName.Substring(0, FileName.LastIndexOf("."))
                    sel.ParentDirectory = sDestLocation

                    ' Display Friendly Result Message
                    sDestFolder = sel.ParentDirectory

                    sDestFolder = CStr(ImportFileInfo.DestinationFolder)

                    'figure out the right display formatting for the destination folder
                    If sDestFolder.StartsWith("\") Then
                        sDestFolder = ImportFileInfo.DestinationFolder.ToString.Substring(1, ImportFileInfo.DestinationFolder.ToString.Length - 1)
                    ElseIf sDestFolder = "" Then
                        sDestFolder = "Content"
                    End If
                    If ImportFileInfo.SourcePath.Substring(ImportFileInfo.SourcePath.LastIndexOf("\") + 1) <> FileName Then
                        ImportSummary.Status = DisplayString(My.Resources.Localization.RenamedXAddedToFolderY, FileName, sDestFolder)
                    Else
                        ImportSummary.Status = DisplayString(My.Resources.Localization.AddedToFolderX, sDestFolder)
                    End If
                    Analytics.AddQuestionListImport(ext, CInt((Now - dtImport).TotalMilliseconds), 0)
                Else
                    ImportSummary.Status = My.Resources.Localization.UnableToImport
                End If
            ElseIf ImportFileInfo.SourcePath.EndsWith(".tpq", System.StringComparison.CurrentCultureIgnoreCase) OrElse ImportFileInfo.SourcePath.EndsWith(".tpqx", System.StringComparison.CurrentCultureIgnoreCase) OrElse _
                ImportFileInfo.SourcePath.EndsWith(".tky", System.StringComparison.CurrentCultureIgnoreCase) OrElse _
                ImportFileInfo.SourcePath.EndsWith(".tqz", System.StringComparison.CurrentCultureIgnoreCase) OrElse _
                ImportFileInfo.SourcePath.EndsWith(".xml", System.StringComparison.CurrentCultureIgnoreCase) Then
                Dim dtStart As DateTime = Now
                ' Every format in this branch except TPQX counts as a conversion, and the
                ' conversion message takes precedence over the renamed one.
                If ImportFileInfo.SourcePath.ToUpper.EndsWith(".TPQX") = False Then bConverted = True
                If DirectImport Then
                    If ImportFileInfo.DestinationFolder IsNot Nothing AndAlso ImportFileInfo.DestinationFolder <> "" Then  'specified destination folder, so put into the right location
                        If ImportFileInfo.DestinationFolder.ToString.StartsWith("\") Then
                            sDestLocation &= ImportFileInfo.DestinationFolder.ToString.Substring(1, ImportFileInfo.DestinationFolder.ToString.Length - 1)
                        Else
                            sDestLocation = CStr(sDestLocation & ImportFileInfo.DestinationFolder)
                        End If
                    End If
                    Dim q As TTSession = FileIO.ImportQuestionList(CStr(ImportFileInfo.SourcePath), sDestLocation, True, "", False)
                    If q IsNot Nothing Then  'successful import if a Sub returns a name
                        Dim sel As New SelectionInfo()
                        sel.Name = q.PlainFileName
                        sel.ParentDirectory = q.Path

                        ' Display Friendly Result Message
                        sDestFolder = CStr(ImportFileInfo.DestinationFolder)

                        'figure out the right display formatting for the destination folder
                        If sDestFolder.StartsWith("\") Then
                            sDestFolder = ImportFileInfo.DestinationFolder.ToString.Substring(1, ImportFileInfo.DestinationFolder.ToString.Length - 1)
                        ElseIf sDestFolder = "" Then
                            sDestFolder = "Content"
                        End If

                        'figure out if the name was different so we can display the friendly rename message
                        FileName = q.FileName
                        ' q.FileName can end with "\", in which case the last folder name is
                        ' taken. So "C:\R\QL\Math\Quiz\" gives "Quiz", while
                        ' "C:\R\QL\Math\Quiz.tpqx" gives "Quiz.tpqx".
                        If FileName.EndsWith("\") Then
                            FileName = FileName.Substring(0, FileName.Length - 1)
                            FileName = FileName.Substring(FileName.LastIndexOf("\") + 1)
                        Else
                            FileName = FileName.Substring(FileName.LastIndexOf("\") + 1)
                        End If

                        'Figure out what to do with the display
                        If bConverted Then
                            ImportSummary.Status = DisplayString(My.Resources.Localization.ConvertedToXAddedToFolderY, FileName, sDestFolder)
                        ElseIf ImportSummary.FileName <> FileName Then
                            ImportSummary.Status = DisplayString(My.Resources.Localization.RenamedXAddedToFolderY, FileName, sDestFolder)
                        Else
                            ImportSummary.Status = DisplayString(My.Resources.Localization.AddedToFolderX, sDestFolder)
                        End If
                        Analytics.AddQuestionListImport(ext, CInt((Now - dtStart).TotalMilliseconds), q.QuestionCount)
                    Else 'unable to open the file
                        ' On failure, the destination folder is still created if it was missing,
                        ' so a folder named in the drop exists afterwards.
                        If Not System.IO.Directory.Exists(sDestLocation) Then
                            Directory.CreateDirectory(sDestLocation)
                        End If
                        ImportSummary.Status = My.Resources.Localization.UnableToImport
                    End If

                End If
            Else    'unknown file type
                ' Files with any other extension reach the summary as unsupported without being
                ' read.
                ImportSummary.Status = My.Resources.Localization.UnsupportedFileType
            End If
            ImportSummaryList.Add(ImportSummary)
        End If
    End Sub

    Private Function IsValidStandardsFile(ByVal file As String)
        ' Returns False for any load or parse error, and for a document without a top-level
        ' standardslist element. Resolving is off, so nothing external is fetched.
        Try
            Dim sdoc As New XmlDocument
            sdoc.XmlResolver = Nothing
            sdoc.Load(file)
            If IsNothing(sdoc.SelectSingleNode("standardslist")) Then
                Return False
            End If
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function

    Public Sub InitLanguage()
        ' A language switch on the command line replaces the saved language. The switches are
        ' checked in the order French, Spanish, German, English, so "-french" wins over "-english"
        ' when both are given. Without a switch, the saved value is used.
        If ExecutionCommandLine.Contains("-french") Then
            g_oSettings.Language = "fr"
        ElseIf ExecutionCommandLine.Contains("-spanish") Then
            g_oSettings.Language = "es"
        ElseIf ExecutionCommandLine.Contains("-german") Then
            g_oSettings.Language = "de"
        ElseIf ExecutionCommandLine.Contains("-english") Then
            g_oSettings.Language = "en"
        End If

        ' Only en, fr, de and es change the thread's UI culture. Any other saved value leaves the
        ' culture as it was before SetCurrentLanguage runs.
        Select Case g_oSettings.Language

            Case "en"
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en")
            Case "fr"
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("fr")
            Case "de"
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("de")
            Case "es"
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("es")
        End Select
        g_oSettings.SetCurrentLanguage()
    End Sub

    ''' <summary>
    ''' Creates the settings object, so it must run before Initialize and before anything reads
    ''' g_oSettings. Each step builds on the one before: settings before paths, paths before
    ''' language and repository, and the repository before logging and the backup purge.
    ''' </summary>
    Public Sub PreInitialize()
        ResponseDevices.SetRepositoryHandlers()
        ' The font check comes first. If Tahoma cannot be created, the process ends before any
        ' settings are touched.
        CheckFont()
        g_oSettings = New TCSettings()
        ' A file named "install." beside the executable marks an installed copy. Without it, the
        ' copy runs portable, with its settings in a file named after the executable plus
        ' ".settings".
        If File.Exists(My.Application.Info.DirectoryPath & "\install.") Then 'INSTALLATION
            ' Per-user settings are preferred, then the shared all-users file, which is loaded
            ' with the extra True argument. With neither, only the per-user path is set, so the
            ' later Save writes there.
            If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TTRepository\.settings") Then
                g_oSettings.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TTRepository\.settings")
            ElseIf File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\TTRepository\.settings") Then
                g_oSettings.Load(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\TTRepository\.settings", True)
            Else
                g_oSettings.SetPath(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TTRepository\.settings")
            End If
            g_oSettings.InstallType = TCSettings.eInstallType.Install
            Repository.SetInstallPaths()    'sets the Master directory to grab whatever came with the installer
            ' The installer's "Question Lists" folder is moved into place only when the question
            ' list folder is missing or holds no files and no subfolders.
            If (Not Directory.Exists(Repository.QuestionListDirectory) OrElse Directory.GetFileSystemEntries(Repository.QuestionListDirectory).Length = 0) AndAlso Directory.Exists(Repository.MasterDirectory & "Question Lists") Then
                If Directory.Exists(Repository.QuestionListDirectory) Then
                    ' Directory.Delete without recursion works here only because the condition
                    ' above found the folder empty.
                    Directory.Delete(Repository.QuestionListDirectory)
                End If
                'update the name to fit global bin conventions
                Directory.Move(Repository.MasterDirectory & "Question Lists", Repository.QuestionListDirectory)
            End If
        Else 'PORTABLE
            g_oSettings.Load(Application.ExecutablePath & ".settings")
            g_oSettings.InstallType = TCSettings.eInstallType.Relative
            Repository.SetRelativePaths()
        End If
        'if the Repository has a current save path (not relative) and the saved settings path is not the same as the current path, change it
        If Repository.IsSettingsPathValid(g_oSettings.DefaultSaveLocation) Then
            Repository.ChangeSavePath(g_oSettings.DefaultSaveLocation)
        End If

        ' Language is applied after the settings load, so both the saved language and the
        ' command-line switches count. It also comes before styling and repository start-up.
        InitLanguage()

        Dim oStyle As CYVIRO.TTStyle = CYVIRO.TTStyle.GetInstance()
        oStyle.FormBackColor = Color.LightGray
        oStyle.ButtonBackColor = Color.WhiteSmoke
        oStyle.FlatStyle = True
        oStyle.ControlForeColor = Color.Black
        oStyle.DefaultFontFamily = "Tahoma"

        Repository.Initialize()
        ' "-trace" is checked before "-log", so tracing is chosen when both are present. With
        ' neither, TTLog.Initialize is not called.
        If My.Application.CommandLineArgs.Contains("-trace") Then
            TTLog.Initialize(True)
        ElseIf My.Application.CommandLineArgs.Contains("-log") Then
            TTLog.Initialize()
        End If
        TTLog.LogTrace("Settings Loaded")
        Analytics.IsEnabled = g_oSettings.AnalyticsEnabled
        Analytics.Initialize()
        TTLog.LogTrace("Analtics.Initialize called")
        TTLog.LogMessage("DraleZa.Common.PreInitialize")

        ' Removes backup data older than BackupSessionPurge days. For a value of 30, the cutoff is
        ' thirty days before now.
        Repository.DeleteBackupData(Now.AddDays(-g_oSettings.BackupSessionPurge))
    End Sub

    Private Sub CheckFont()
        Try
            ' The test is creating both the plain and bold faces of Tahoma at 8 points. On
            ' failure, a message box appears and End stops the whole process at once.
            Dim oPlainFont As New Font("Tahoma", 8)
            Dim oBoldFont As New Font("Tahoma", 8, FontStyle.Bold)
        Catch ex As Exception
            MsgBox(My.Resources.Localization.FontWarning, MsgBoxStyle.Critical, "Error")
            End
        End Try
    End Sub


    Public Sub Initialize()
        TTLog.LogMessage("DraleZa.Common.Initialize")

        ' Runs the device and chart start-up after PreInitialize. The chart module receives the
        ' settings object that g_oSettings refers to at this moment.
        ResponseDevices.Initialize()
        TTChart.Common.Initialize(g_oSettings)
    End Sub

    Public Sub DeleteIfExists(ByVal sFile As String)
        TTDirectory.DeleteIfExists(sFile)
    End Sub

    Public Sub Terminate()
        ' The static flag makes later calls do nothing. It is set only after every step below has
        ' run, so a call that throws midway lets a later call start over.
        Static bCalledTerminate As Boolean = False
        If Not bCalledTerminate Then
            TTLog.LogMessage("DraleZa.Common.Terminate")

            UpdateQuestionTipIndex()
            ' With ResetSettingsUponClose on, only the general options copied below survive.
            ' Everything else returns to what ResetSettings loads.
            If g_oSettings.ResetSettingsUponClose = True Then

                TTLog.LogMessage("DraleZa.Common.Terminate", "Resetting Settings")
                'we will change those settings which a user may want to persist across sessions... These are not settings
                'which are file specific, but general application settings.   In other words,
                'these should only be changed by going to the Configuration window.   (i.e. Allow Selection is not a setting
                'that should persist, but AddInAlwaysLoaded is)
                Dim bAddInAlwaysLoaded As Boolean = g_oSettings.AddInAlwaysLoaded
                Dim bAllowMessaging As Boolean = g_oSettings.AllowMessaging
                Dim bAutoSaveSessions As Boolean = g_oSettings.AutoSaveSessions
                Dim bBackupSessions As Boolean = g_oSettings.BackupSessions
                Dim nBackupSessionPurge As Integer = g_oSettings.BackupSessionPurge
                ' The loops read and write ten channels, so ReceiverChannels must have indexes 0
                ' through 9.
                Dim nReceiverChannels(9) As Integer
                For i As Integer = 0 To nReceiverChannels.Length - 1
                    nReceiverChannels(i) = g_oSettings.ReceiverChannels(i)
                Next
                Dim sDefaultSaveLocation As String = g_oSettings.DefaultSaveLocation
                Dim eDefaultImportAction As TCSettings.ImportAction = g_oSettings.DefaultImportAction
                Dim sLanguage As String = g_oSettings.Language
                Dim bAutoUpdate As Boolean = g_oSettings.AutoUpdate

                ' ResetSettings replaces g_oSettings with a new object, so the values below are
                ' written into that new object, not the one read above.
                ResetSettings()
                g_oSettings.ResetSettingsUponClose = True   'since resetting settings will set the reset setting to false

                'now that we have reset everything, set them back to how we want them
                g_oSettings.AddInAlwaysLoaded = bAddInAlwaysLoaded
                g_oSettings.AllowMessaging = bAllowMessaging
                g_oSettings.AutoSaveSessions = bAutoSaveSessions
                g_oSettings.BackupSessions = bBackupSessions
                g_oSettings.BackupSessionPurge = nBackupSessionPurge
                g_oSettings.DefaultSaveLocation = sDefaultSaveLocation
                g_oSettings.DefaultImportAction = eDefaultImportAction
                g_oSettings.Language = sLanguage
                g_oSettings.AutoUpdate = bAutoUpdate
                For i As Integer = 0 To nReceiverChannels.Length - 1
                    g_oSettings.ReceiverChannels(i) = nReceiverChannels(i)
                Next
            End If
            ' The launch timer is stopped and disposed so it cannot tick during shutdown.
            If Not PPTTimeout Is Nothing Then
                PPTTimeout.Stop()
                PPTTimeout.Dispose()
            End If
            'Repository needs to be closed first so that the changes made to the settings (i.e recently accessed directories) are saved.
            Analytics.Terminate()
            Repository.Terminate()
            g_oSettings.Save()
            ResponseDevices.Terminate()
            bCalledTerminate = True
        End If
    End Sub

    Public Sub UpdateQuestionTipIndex()
        If Not Directory.Exists(Repository.QuestionTipsDirectory) Then
            g_oSettings.QuestionTipNumber = 1
            Return
        End If
        ' Rotates through tips 1..n, where n is the count of question*.html files. With 5 files, 3
        ' becomes 4 and 5 becomes 1. A missing folder, or a folder with no such files, sets 1.
        Dim nQuestionTips As Integer = Directory.GetFiles(Repository.QuestionTipsDirectory, "question*.html").Length
        g_oSettings.QuestionTipNumber += 1
        If g_oSettings.QuestionTipNumber > nQuestionTips Then   'looped through all question tips
            g_oSettings.QuestionTipNumber = 1
        End If
    End Sub

    Public Sub ResetSettings()
        ' The polling option and the EULA flag and hash survive a reset. The settings file is
        ' cleared, and then a new object is loaded from the same path.
        Dim oLastPollingOption As TCSettings.PollingOptions = g_oSettings.SelectedPollingOption
        Dim bEULA As Boolean = g_oSettings.AcceptedEULA
        Dim sEULAHash As String = g_oSettings.EULAHash
        g_oSettings.ClearSettingsFile()

        Dim sCurrentTPSettingsPath As String = g_oSettings._SettingsPath

        ' g_oSettings now points at a new object. Any code that kept the old reference keeps
        ' reading the old values.
        g_oSettings = New TCSettings
        g_oSettings._SettingsPath = sCurrentTPSettingsPath
        g_oSettings.Load(sCurrentTPSettingsPath)
        g_oSettings.SelectedPollingOption = oLastPollingOption
        g_oSettings.AcceptedEULA = bEULA
        g_oSettings.EULAHash = sEULAHash
    End Sub


    ''' <summary>
    ''' Placeholders are numbered from {1}, not {0} as in String.Format. For "Renamed {1}, added to
    ''' {2}" with "Quiz" and "Math", the result is "Renamed Quiz, added to Math". Replacements run
    ''' in order, so a "{2}" inside Param1 is also replaced by Param2.
    ''' </summary>
    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
        Return Message.Replace("{1}", Param1)
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String) As String
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2)
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String) As String
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3)
    End Function

    Public Function ReplaceSpecialChars(ByVal SpecialCharString As String) As String
        Dim i As Integer
        Dim SBSpecialCharString As New System.Text.StringBuilder

        ' Each control character, such as tab, CR or LF, becomes one space, so the length stays
        ' the same. "a" CR LF "b" gives "a", two spaces and "b".
        For i = 0 To SpecialCharString.Length - 1
            If Not Char.IsControl(SpecialCharString.Chars(i)) Then
                SBSpecialCharString.Append(SpecialCharString.Chars(i).ToString)
            Else
                SBSpecialCharString.Append(" ")
            End If
        Next
        Return SBSpecialCharString.ToString
    End Function

    ''' <summary>
    ''' A connecting client starts polling: the main form is hidden, which also makes
    ''' OpenFileHandler refuse files, and the show bar runs. The code treats the return of
    ''' TPShowBar.Show as the disconnect. It logs it, then either closes the main form in server
    ''' mode or restores it through AfterPollingApplication.
    ''' </summary>
    Private Sub g_oPipeServer_ClientConnected() Handles g_oPipeServer.ClientConnected
        TTLog.LogMessage("DraleZa.PipeServer.ClientConnected")
        g_frmMainNew.Hide()
        TPShowBar.Show(g_oPipeServer, g_oSettings, ResponseDevices.m_oResponseSource)
        TTLog.LogMessage("DraleZa.PipeServer.ClientDisconnected")
        If g_bServerMode Then
            g_frmMainNew.Close()
        Else
            AfterPollingApplication()
        End If
    End Sub

    Private Sub g_oPipeServer_LostClient() Handles g_oPipeServer.LostClient
    End Sub

    Public Sub AfterPollingApplication()
        TTLog.LogMessage("DraleZa.Common.AfterPollingApplication")
        g_frmMainNew.Show()

        ' The form is shown first, and then pending repository updates are processed. If they
        ' return a session info, that session's data tab opens; otherwise the polling manager is
        ' shown. The active session file is deleted in between either way.
        Dim si As TTSessionInfo = Repository.ProcessUpdates()
        'need to delete temp PPT.asn file
        DeleteIfExists(Repository.ActiveSessionPath)

        If si Is Nothing Then
            g_frmMainNew.ShowPollingManager()
        Else
            g_frmMainNew.ShowDataManagerTab(False, si)
        End If

    End Sub

    ''' <summary>
    ''' Runs from the Exited event and is also called directly by LaunchPPT and PPTTimeout_Tick,
    ''' sometimes with a Nothing sender, which it never reads. The timer is stopped first. Then,
    ''' only when a key was recorded, that key is created again with its description, friendly name
    ''' and LoadBehavior.
    ''' </summary>
    Private Sub g_oPPTProcess_Exited(ByVal sender As Object, ByVal e As EventArgs) Handles g_oPPTProcess.Exited 'PowerPoint was exited without making a sucessful connection.
        TTLog.LogMessage("DraleZa.Common.g_oPPTProcess.Exited")
        If Not PPTTimeout Is Nothing Then
            Try
                PPTTimeout.Stop()
            Catch ex As Exception
            End Try
        End If
        ' g_bRestoreTPReg is not cleared here, so a second call writes the same key again.
        ' CreateSubKey opens an existing key, so that only repeats the same values.
        If g_bRestoreTPReg AndAlso g_sTPReg IsNot Nothing AndAlso g_sTPReg <> "" Then
            Try
                Dim key As RegistryKey
                key = Registry.CurrentUser.CreateSubKey(g_sTPReg)
                key.SetValue("Description", "DraleZa")
                key.SetValue("FriendlyName", "DraleZa")
                '3 is LOAD_AT_STARTUP
                key.SetValue("LoadBehavior", 3) 'should be REG_DWORD
                key.Close()

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>The true/false questions of a list or version (the 50-question limit counts these).</summary>
    Public Function TrueFalseCount(ByVal oList As ITTQuestionList) As Integer
        ' Counts questions whose Base is a MultiChoiceQuestion with TrueFalse set. Any other
        ' question type never counts.
        Return oList.Questions.Count(Function(q) TypeOf q.Base Is MultiChoiceQuestion AndAlso DirectCast(q.Base, MultiChoiceQuestion).TrueFalse)
    End Function

    Public Function HTMLEncode(ByVal text As String) As String
        ' For "<b>&" the result is "&lt;b&gt;&amp;".
        Return HttpUtility.HtmlEncode(text)
    End Function

    ''' <summary>Checks whether a filename contains invalid characters</summary>
    ''' <returns>True if the string contains invalid filename characters</returns>
    ''' <remarks></remarks>
    Public Function FilenameHasInvalidChars(ByVal CurString As String) As Boolean
        ' The invalid set comes from the running platform, so the same name can pass on one system
        ' and fail on another.
        If CurString.IndexOfAny(Path.GetInvalidFileNameChars) = -1 Then
            Return False
        Else : Return True
        End If
    End Function

    Public Function MakeFileNameSafe(ByVal currentFilename As String) As String
        Dim index As Integer = currentFilename.IndexOfAny(Path.GetInvalidFileNameChars)
        ' Each pass finds one invalid character and removes every copy of it, repeating until none
        ' is left. "a:b?c:" gives "abc", and a name made only of such characters, like "??", gives
        ' "".
        Do While index <> -1
            currentFilename = Replace(currentFilename, currentFilename.Chars(index), "")
            index = currentFilename.IndexOfAny(Path.GetInvalidFileNameChars)
        Loop
        Return currentFilename
    End Function

    Public Function GetInvalidCharacters(ByVal CurString As String, ByVal InvalidChars As Char()) As String
        Dim sInvalidCharacters As String = ""
        ' Lists each offending character once, in order of first appearance, and removes all its
        ' copies before the next search. "a:b?c:" with ':' and '?' gives ":?".
        While CurString.IndexOfAny(InvalidChars) <> -1
            sInvalidCharacters &= CurString.Substring(CurString.IndexOfAny(InvalidChars), 1)
            CurString = CurString.Replace(CurString.Substring(CurString.IndexOfAny(InvalidChars), 1), "")
        End While
        Return sInvalidCharacters
    End Function

    Private Sub PPTTimeout_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PPTTimeout.Tick
        Dim GotKilled As Boolean = False
        ' The timer is stopped on its first tick, so the 15-second check happens once per launch.
        PPTTimeout.Stop()
        ' Nothing happens when there is no pipe server or when the client has connected. In the
        ' connected case, polling goes on and the pipe handler takes over.
        If Not g_oPipeServer Is Nothing Then
            If Not g_oPipeServer.IsConnected Then
                ' Setting the WithEvents field to Nothing detaches its Exited handler, so the
                ' add-in key restore in g_oPPTProcess_Exited is run here before the field is
                ' cleared.
                If Not g_oPPTProcess.HasExited Then
                    ' GotKilled is set when the process is still running after the wait, and only
                    ' then is the failure dialog shown. A process that has already ended gets no
                    ' dialog.
                    GotKilled = True
                End If
                g_oPPTProcess_Exited(g_oPPTProcess, EventArgs.Empty)
                g_oPPTProcess = Nothing
                ' The main form is shown only if it still exists and is not disposed.
                If (Not (g_frmMainNew) Is Nothing) AndAlso (Not (g_frmMainNew.IsDisposed)) Then g_frmMainNew.Show()
                If GotKilled Then
                    Dim pptFail As New CYVIRO.PPTFail
                    pptFail.ShowDialog(g_frmMainNew)
                End If
            End If
        End If
    End Sub
End Module
