' Acts as the PowerPoint-side controller for a separate core process and holds the add-in's shared
' session state in module-level fields and properties. Initialize must run first: it creates the
' session, seeds the default participant lists and opens the named-pipe client, launching the core
' executable if no pipe exists. It then waits for the ServerConnected handler to set ServerFound.
' Requests go out as pipe messages that wait for a reply. Unsolicited server messages arrive in
' the ReceivedMessage handler, which routes them to the showing slide, the presenter-command
' handlers or the status reader. State changes invalidate ribbon controls so the ribbon re-queries
' them, and custom task panes are tracked per document window by window handle.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Lorvonia.TTSessionLibrary
Imports TTUserControls
Imports Turning.TTNamedPipe
Imports TTMessage = Turning.TTNamedPipe.TTMessage
Imports System.Timers
Imports System.Xml

Partial Public Module ControlModule

    Public Const TTECHLLCNAME As String = "Examplesoft Inc."
    Public Const TTECHNAME As String = "Examplesoft"
    ''' <summary>
    ''' Attribute text, leading space included, meant to be spliced inside an HTML start tag to mark
    ''' right-to-left direction.
    ''' </summary>
    Public Const RTLHTMLTAG As String = " dir=""rtl"""
    ''' <summary>
    ''' Set by LaunchCoreApp and left as Nothing when the process fails to start; Initialize polls
    ''' HasExited on it while waiting for the server.
    ''' </summary>
    Private oCoreProcess As Process
    ''' <summary>
    ''' Declared WithEvents so the ReceivedMessage and ServerConnected handlers below bind to
    ''' whichever client Initialize assigns; Terminate sets it to Nothing after a successful
    ''' disconnect.
    ''' </summary>
    Public WithEvents g_oPipeClient As TTPipeClient

    Public Const POWERPOINT2003 = 11
    Public Const POWERPOINT2007 = 12
    Public Const POWERPOINT2010 = 14
    Public Const POWERPOINT2013 = 15
    ''' <summary>
    ''' Compared against the constants above throughout the module. While it stays 0, every "&gt;
    ''' POWERPOINT2003" test is false, so ribbon invalidation is skipped, and every "&lt;&gt;
    ''' POWERPOINT2003" test is true.
    ''' </summary>
    Public PowerPointVersion As Integer = 0

    ''' <summary>
    ''' Parallel lists: display names here and identifiers in oPListFiles at the same indexes.
    ''' Initialize seeds Auto/AUTO and Anonymous/ANONYMOUS, and UpdateCourses replaces both
    ''' together.
    ''' </summary>
    Public oPLists As List(Of String) = New List(Of String)
    Public oPListFiles As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Identifier and display name of a list carried over from a continued session. The two
    ''' GetParticipantList properties append them when the identifier is not already among
    ''' oPListFiles.
    ''' </summary>
    Friend _continuedSessionPListType, _continuedSessionPListName As String

    ' session info variables used by ribbon
    Public Property DirtySession As Boolean = False
    Public Property HasData As Boolean = False
    Public Property UsingSimulated As Boolean = False
    Public Property AuthorOnly As Boolean = False
    ''' <summary>
    ''' Counts copied from each status message by ReadStatusMessage and passed to the slide's
    ''' response counter while polling.
    ''' </summary>
    Public Property ResponseCount As Integer = 0
    Public Property ParticipantCount As Integer = 0
    Public Property ExpectedParticipantCount As Integer = 0
    Public Property ParticpantListType As String = ""
    Public Property ParticpantListName As String = ""
    ''' <summary>
    ''' Both upload flags come only from UpdateCourses, parsed with CBool from the course message.
    ''' </summary>
    Public Property AllowUploadGrade As Boolean = False
    Public Property EnableUploadGrade As Boolean = False
    ''' <summary>
    ''' Set to True when the server reports the winner board was displayed; nothing in this module
    ''' sets it back to False.
    ''' </summary>
    Public Property DisplayWinnerBoard As Boolean = False
    ''' <summary>
    ''' Set by the ServerConnected handler and cleared again if the settings request fails;
    ''' Initialize's wait loop exits once it is True.
    ''' </summary>
    Public Property ServerFound As Boolean = False
    ''' <summary>
    ''' Backing fields for Channels and HasInfrared, whose setters call HardwareChanged only when
    ''' the value actually differs.
    ''' </summary>
    Private _Channels As String = ""
    Private _HasInfrared As Boolean = False
    Private _RWSessionID As String = ""
    ''' <summary>
    ''' Re-entrancy guard for the REPOLL presenter command; TOGGLECHARTVALUE is also ignored while
    ''' it is set.
    ''' </summary>
    Private _InRepoll As Boolean = False
    ''' <summary>
    ''' Filled by FetchStartingContent and consumed by OpenContent, which clears the path once it
    ''' has handled it and resets the backup flag before asking for the backup dialog.
    ''' </summary>
    Private sContentFile As String = ""
    Private bHasBackupData As Boolean = False
    ''' <summary>
    ''' GUID text created lazily by AddPolledPresentation and written into a "WasPolled" tag. Empty
    ''' means nothing has been polled in this session, and clearing it makes every earlier tag stale
    ''' at once.
    ''' </summary>
    Private sessionPolledKey As String = ""
    ''' <summary>
    ''' File paths gathered by CheckPolledPresentation for the save and reset messages, plus the
    ''' first-slide title and subtitle of the last presentation newly added to that list.
    ''' </summary>
    Private sessionPresentations As List(Of String) = New List(Of String)
    Private sessionPresentationTitle As String = ""
    Private sessionPresentationSubtitle As String = ""

    Public g_oSettings As TTTPSettings = New TTTPSettings()
    ''' <summary>
    ''' Temporary folder, recreated empty by Initialize, that receives copies of unsaved polled
    ''' presentations.
    ''' </summary>
    Friend m_OptionalPresentationPath As String
    ''' <summary>
    ''' Full path of the charting data.xml file, chosen in Initialize; its folder is created there
    ''' if it is missing.
    ''' </summary>
    Friend m_oRepositoryChartingURL As String

    Public m_BranchSlide As Integer = 0

    ''' <summary>
    ''' System.Timers timers, created lazily with the question settings pane as SynchronizingObject.
    ''' Their Elapsed handlers disable them first, so each start fires once.
    ''' </summary>
    Private WithEvents OpenContentTimer As Timer
    Private WithEvents UpdateCoursesTimer As Timer

    Public WithEvents ucQuestionSettings As TTQuestionSettings

    ''' <summary>
    ''' True only while ProcessPresenterWareRequest is inserting a slide; its Finally block resets
    ''' it, even when the insert fails.
    ''' </summary>
    Public OnTheFlyInserting As Boolean = False
    ''' <summary>
    ''' Keyed by document window HWND. The SortedList allows CleanTaskPanes to read keys by position
    ''' while it deletes entries.
    ''' </summary>
    Friend customTaskPanes As New SortedList(Of Int64, Microsoft.Office.Core.CustomTaskPane)
    Friend myCTPFactoryInst As Microsoft.Office.Core.ICTPFactory

    Friend scaleFactor As New System.Drawing.SizeF(1.0F, 1.0F)

    ''' <summary>
    ''' GetForegroundWindow and GetWindowThreadProcessId find which process owns the foreground
    ''' window for the FORWARD and BACK commands.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32.dll" () As IntPtr

    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hwnd As IntPtr, ByRef lpdwProcessID As Integer) As Integer

    Private Declare Function GetWindowTextLength Lib "user32.dll" Alias "GetWindowTextLengthA" (ByVal hwnd As Int64) As Int32

    ''' <summary>
    ''' Used by the CloseProgressForm server message to bring a window, given by its handle, to the
    ''' front.
    ''' </summary>
    Private Declare Auto Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Long

    ''' <summary>
    ''' Used for the FocusSlideShow message, which gives keyboard focus to the single slide show
    ''' window on PowerPoint 2013.
    ''' </summary>
    Friend Declare Auto Function SetFocus Lib "user32.dll" (ByVal hWnd As IntPtr) As Long

    ''' <summary>
    ''' Set to True on entry to OpenContent, whether or not a content file was actually opened.
    ''' </summary>
    Public LoadedContent As Boolean = False

    Friend ReadOnly Property GetParticipantLists() As List(Of String)
        Get
            ' The shared oPLists instance is returned as is when there is no continued list or its
            ' identifier is already known. Otherwise a new list is built. For example, names
            ' {Auto, Anonymous}, identifiers {AUTO, ANONYMOUS} and a continued identifier "X"
            ' yield {Auto, Anonymous, continued name}.
            If String.IsNullOrEmpty(_continuedSessionPListType) OrElse oPListFiles.Contains(_continuedSessionPListType) Then
                Return oPLists
            Else
                ' add the continued list name to the list
                Dim addedPListName As New List(Of String)
                addedPListName.AddRange(oPLists)
                addedPListName.Add(_continuedSessionPListName)
                Return addedPListName
            End If
        End Get
    End Property
    Friend ReadOnly Property GetParticipantListIds() As List(Of String)
        Get
            ' Uses the same test as GetParticipantLists, so the name and identifier lists keep the
            ' same length and stay index-aligned when the continued entry is appended.
            If String.IsNullOrEmpty(_continuedSessionPListType) OrElse oPListFiles.Contains(_continuedSessionPListType) Then
                Return oPListFiles
            Else
                ' add the continued list file to the list
                Dim addedPListFile As New List(Of String)
                addedPListFile.AddRange(oPListFiles)
                addedPListFile.Add(_continuedSessionPListType)

                Return addedPListFile
            End If
        End Get
    End Property

    '  May only be used to show, hide, update properties, etc..
    Friend ReadOnly Property customTaskPane() As Microsoft.Office.Core.CustomTaskPane
        Get
            ' PowerPoint 2003 keeps a single pane for all windows: it is built on first use and
            ' then reused. Later versions first clean stale panes, then look up or build the pane
            ' for the active window's HWND. Any exception leaves the result as Nothing.
            Dim oCTP As Microsoft.Office.Core.CustomTaskPane = Nothing
            If PowerPointVersion = POWERPOINT2003 Then
                If customTaskPanes.Count = 0 Then
                    oCTP = ControlModule.BuildCustomTaskPane(PPApp.ActiveWindow.HWND)
                Else
                    Return customTaskPanes.First.Value
                End If
            Else
                Try
                    CleanTaskPanes()
                    If (customTaskPanes.ContainsKey(PPApp.ActiveWindow.HWND)) Then
                        oCTP = customTaskPanes.Item(PPApp.ActiveWindow.HWND)
                    Else
                        TTLog.LogMessage(TTLog.LogEventType.DataEvent, "Creating TaskPane", PPApp.ActiveWindow.HWND)
                        oCTP = ControlModule.BuildCustomTaskPane(PPApp.ActiveWindow.HWND)
                    End If
                Catch
                    'if we have a cross-thread problem accessing customTaskPane.ContentControl.Visible - assume visible is true so we can create a NEW task pane
                End Try
            End If
            Return oCTP
        End Get
    End Property

    ''' <summary>
    ''' Works in three passes. First it deletes panes whose Window is gone or cannot be read. Then,
    ''' with a single window open, it re-keys a pane to the active window's current HWND. Finally it
    ''' deletes panes keyed by a handle that no open window has. questionSettingsPanes is kept keyed
    ''' the same way, and any failure is logged and ends the cleanup.
    ''' </summary>
    Public Sub CleanTaskPanes()
        If PowerPointVersion <> POWERPOINT2003 Then
            Try
                Dim RemoveKeys As New List(Of Int64)
                Dim oKey As Integer
                Dim iKey As Integer = 0
                ' Index-based walk: the index advances only when a pane is kept, because removing
                ' an entry shifts the next key down into the same position.
                While iKey < customTaskPanes.Count
                    oKey = customTaskPanes.Keys.Item(iKey)

                    Try

                        If Not customTaskPanes.Item(oKey).Window Is Nothing Then
                            iKey += 1
                        Else
                            TTLog.LogMessage(TTLog.LogEventType.DataEvent, "Delete dead reference", oKey)
                            customTaskPanes.Item(oKey).Delete()
                            customTaskPanes.Remove(oKey)
                            If questionSettingsPanes.ContainsKey(oKey) Then
                                questionSettingsPanes.Remove(oKey)
                            End If
                        End If
                    Catch ex As Exception
                        TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Error in CleanTaskPanes", ex)
                        customTaskPanes.Item(oKey).Delete()
                        customTaskPanes.Remove(oKey)
                        If questionSettingsPanes.ContainsKey(oKey) Then
                            questionSettingsPanes.Remove(oKey)
                        End If
                    End Try
                End While

                ' When only one window is open and its handle is not a key, a pane whose Window is
                ' that window is moved to the new handle in both maps, so it is reused rather than
                ' rebuilt.
                If PPApp.Windows.Count < 2 AndAlso Not customTaskPanes.ContainsKey(PPApp.ActiveWindow.HWND) Then
                    Dim vKey As KeyValuePair(Of Int64, Microsoft.Office.Core.CustomTaskPane) = Nothing
                    Dim bFound As Boolean = False
                    For Each item In customTaskPanes
                        If item.Value.Window Is PPApp.ActiveWindow Then
                            vKey = item
                            bFound = True
                            Exit For
                        End If
                    Next
                    If bFound Then
                        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Updating Taskpane " & vKey.Key & " to " & PPApp.ActiveWindow.HWND)
                        customTaskPanes.Remove(vKey.Key)
                        If questionSettingsPanes.ContainsKey(vKey.Key) Then
                            questionSettingsPanes.Remove(vKey.Key)
                        End If
                        customTaskPanes.Add(PPApp.ActiveWindow.HWND, vKey.Value)
                        questionSettingsPanes.Add(PPApp.ActiveWindow.HWND, vKey.Value.ContentControl)
                    End If
                End If

                For Each item In customTaskPanes
                    Dim windowFound As Boolean = False
                    ' PowerPoint's Windows collection is 1-based, so this runs from 1 to Count.
                    For iii As Integer = 1 To PPApp.Windows.Count
                        If item.Key = PPApp.Windows(iii).HWND Then
                            windowFound = True
                            Exit For
                        End If
                    Next

                    If Not windowFound Then
                        RemoveKeys.Add(item.Key)
                    End If
                Next

                ' Stale keys are collected first and removed here, because changing
                ' customTaskPanes inside the For Each above would invalidate its enumerator.
                For Each x In RemoveKeys
                    TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Removing TaskPane " & x)
                    If questionSettingsPanes.ContainsKey(x) Then
                        questionSettingsPanes.Remove(x)
                    End If
                    customTaskPanes.Item(x).Delete()
                    customTaskPanes.Remove(x)
                Next
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception: " & ex.Message, ex.StackTrace)
            End Try

        End If
    End Sub


    Public Function Initialize() As Boolean
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent)
        ' The temp folder is deleted and recreated on every start, so copies saved in earlier runs
        ' do not remain.
        m_OptionalPresentationPath = System.IO.Path.GetTempPath() & "TTPresentationTemp"
        DeleteIfExists(m_OptionalPresentationPath)
        IO.Directory.CreateDirectory(m_OptionalPresentationPath)

        Try
            ' When the "install." marker file is absent beside the application, charting data
            ' lives beside the add-in assembly; when it is present, it lives under the roaming
            ' AppData folder. Any failure here is ignored and leaves the path as computed so far.
            If Not System.IO.File.Exists(My.Application.Info.DirectoryPath & "\install.") Then
                m_oRepositoryChartingURL = System.Reflection.Assembly.GetExecutingAssembly.Location.Substring(0, System.Reflection.Assembly.GetExecutingAssembly.Location.LastIndexOf("\")) & "\Charting\data.xml"
            Else
                m_oRepositoryChartingURL = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Repositories\Charting\data.xml"
            End If
            If Not System.IO.Directory.Exists(m_oRepositoryChartingURL.Substring(0, m_oRepositoryChartingURL.LastIndexOf("\"))) Then
                System.IO.Directory.CreateDirectory(m_oRepositoryChartingURL.Substring(0, m_oRepositoryChartingURL.LastIndexOf("\")))
            End If
        Catch ex As Exception

        End Try

        Dim lasttime As DateTime = Now()

        g_oSession = New TTSession(TTSessionType.DraleZa)
        oPLists = New List(Of String)
        oPListFiles = New List(Of String)
        ' Default lists in matching order: the display name at each index pairs with the
        ' identifier at the same index in oPListFiles.
        oPLists.Add("Auto")
        oPLists.Add("Anonymous")
        oPListFiles.Add("AUTO")
        oPListFiles.Add("ANONYMOUS")
        ParticpantListType = "AUTO"
        'get our pipe sync'd up with the main form
        Dim oSync As New frmSyncObject()
        ' Showing and then hiding the form makes it create its window handle before it is handed
        ' to the pipe client as the sync object.
        oSync.Show()
        oSync.Hide()
        g_oPipeClient = New TTPipeClient(oSync, "TPPipe_")
        ' With no pipe, the core is launched and the loop sleeps 20 ms and pumps messages, so the
        ' ServerConnected handler can run and set ServerFound. It returns False only if the core
        ' exits first; if the launch failed, oCoreProcess is Nothing and no wait happens.
        If Not g_oPipeClient.PipeExists Then
            LaunchCoreApp()
            If Not oCoreProcess Is Nothing Then
                Do Until ServerFound OrElse oCoreProcess.HasExited
                    System.Threading.Thread.Sleep(20)
                    System.Windows.Forms.Application.DoEvents()
                Loop
                If oCoreProcess.HasExited Then
                    Return False
                End If
            End If
        End If

        System.Windows.Forms.Application.DoEvents()
        Return True
    End Function

    Public Property Channels As String
        Get
            Return _Channels
        End Get
        Set(ByVal value As String)
            ' Invalidation fires only on a real change, so repeated status messages with the same
            ' channels do not refresh the ribbon.
            If _Channels <> value Then
                _Channels = value
                HardwareChanged()
            End If
        End Set
    End Property

    Public Property HasInfrared As Boolean
        Get
            Return _HasInfrared
        End Get
        Set(ByVal value As Boolean)
            If _HasInfrared <> value Then
                _HasInfrared = value
                HardwareChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property HasHardware() As Boolean
        Get
            ' True when infrared is present or at least one channel character is set; for example,
            ' an empty channel string and no infrared gives False.
            If _HasInfrared OrElse _Channels.Length > 0 Then
                Return True
            End If
            Return False
        End Get
    End Property


    Public Property RWWSessionID() As String
        Get
            Return _RWSessionID
        End Get
        Set(ByVal value As String)
            ' Same change-only pattern as Channels; a new session ID invalidates the ResponseWare
            ' ribbon control.
            If _RWSessionID <> value Then
                _RWSessionID = value
                ResponseWareChanged()
            End If
        End Set
    End Property

    Public Sub HardwareChanged()
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent)
        ' PowerPoint 2003 has no ribbon, and g_oTPRibbon may not exist yet, so both are checked
        ' before asking the ribbon to re-query the Receiver and Polling.Group callbacks.
        If PowerPointVersion > POWERPOINT2003 AndAlso Not g_oTPRibbon Is Nothing Then
            g_oTPRibbon.InvalidateControl("Receiver")
            g_oTPRibbon.InvalidateControl("Polling.Group")
        End If
    End Sub

    Public Sub ResponseWareChanged()
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent)
        If PowerPointVersion > POWERPOINT2003 AndAlso Not g_oTPRibbon Is Nothing Then
            g_oTPRibbon.InvalidateControl("ResponseWare")
        End If
    End Sub

    Public Sub FetchStartingContent()
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Started FetchStartingContent")
        Try
            ' Asks the core which file, if any, to open at start-up. With no reply, the stored
            ' file and backup flag keep their previous values.
            Dim oMsg As TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.GetStartingContent)
            oMsg = g_oPipeClient.GetData(oMsg, 2000)
            If Not oMsg Is Nothing Then
                sContentFile = oMsg.Value("ContentFile")
                bHasBackupData = oMsg.Value("HasBackupData")
                TTLog.LogMessage(TTLog.LogEventType.DataEvent, "Found Starting Content of '" & sContentFile & "'")
            End If
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception in FetchStartingContent", ex)
        End Try
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Ended FetchStartingContent")
    End Sub
    Public Sub FetchCourseInfo()
        Try
            ' Either a missing reply or a reply without a list type ends up re-arming
            ' UpdateCoursesTimer, which repeats this fetch until the core answers.
            Dim oMsg As TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.GetCourseAndListInfo)
            oMsg = g_oPipeClient.GetData(oMsg, 2000)
            UpdateCourses(oMsg)
        Catch ex As Exception
            ' Only an existing timer is re-enabled here; creating it is left to UpdateCourses.
            If UpdateCoursesTimer IsNot Nothing Then
                UpdateCoursesTimer.Enabled = True
            End If
        End Try
    End Sub

    Friend Sub UpdateCourses(ByVal oMsg As TTMessage)
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Started")
        ' A Nothing message or an empty "participantlisttype" means the core is not ready, so a
        ' one-second retry is scheduled and the current lists are kept.
        If (oMsg Is Nothing) OrElse (oMsg.Value("participantlisttype") = "") Then
            If UpdateCoursesTimer Is Nothing Then
                ' With the pane as SynchronizingObject, Elapsed is marshalled onto PowerPoint's UI
                ' thread instead of a thread-pool thread.
                UpdateCoursesTimer = New Timer(1000)
                UpdateCoursesTimer.SynchronizingObject = questionSettingsPane
            End If
            UpdateCoursesTimer.Enabled = True
            Exit Sub
        Else
            TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Updating")
            oPLists.Clear()
            oPListFiles.Clear()
            ' Both lists are rebuilt from newline-separated values; for example "Auto" & vbNewLine
            ' & "Anonymous" gives two entries, which pair by index with the identifiers split
            ' below.
            oPLists.AddRange(Split(oMsg.Value("participantlists"), vbNewLine))
            oPListFiles.AddRange(Split(oMsg.Value("participantlistfiles"), vbNewLine))

            ParticpantListType = oMsg.Value("participantlisttype")
            ParticpantListName = oMsg.Value("participantlist")
            ' CBool parses the message text, so values such as "True" and "False" are expected;
            ' other text throws to the caller.
            EnableUploadGrade = CBool(oMsg.Value("enableuploadgrade"))
            AllowUploadGrade = CBool(oMsg.Value("allowuploadgrade"))

            If PowerPointVersion > POWERPOINT2003 AndAlso Not g_oTPRibbon Is Nothing Then
                g_oTPRibbon.InvalidateControl("ParticipantList")
                g_oTPRibbon.InvalidateControl("RTR")
                g_oTPRibbon.InvalidateControl("SaveAndUploadButton")
            End If
        End If
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Ended")
    End Sub

    Public Sub AddPolledPresentation(oPresentation As PowerPoint.Presentation)
        ' All presentations polled in one session share the same key, so ClearPolledPresentations
        ' can invalidate every earlier tag just by blanking it.
        If sessionPolledKey = "" Then
            sessionPolledKey = PublicMethods.ShowGUID(Guid.NewGuid)
        End If
        oPresentation.Tags.Add("WasPolled", sessionPolledKey)
    End Sub

    Public Sub ClearPolledPresentations()
        sessionPolledKey = ""
        sessionPresentations.Clear()
        ' Title and subtitle go back to Nothing, so the next reset or save message carries none
        ' until a new presentation is recorded.
        sessionPresentationTitle = Nothing
        sessionPresentationSubtitle = Nothing
    End Sub
    Public Sub CheckPolledPresentation(oPres As PowerPoint.Presentation)
        Dim pFileName As String = ""
        ' Only presentations tagged with the current non-empty key are collected; a tag from an
        ' earlier session does not match.
        If sessionPolledKey <> "" AndAlso oPres.Tags("WasPolled") = sessionPolledKey Then
            ' A saved presentation is referenced by its own path. An unsaved one is copied into
            ' the temp folder under its window name with an extension added; for example,
            ' "Presentation1" on 2010 becomes ...\TTPresentationTemp\Presentation1.pptx, and on
            ' 2003 it gets .ppt.
            If oPres.Saved = Microsoft.Office.Core.MsoTriState.msoTrue Then
                pFileName = oPres.FullName
            Else
                'copy to temp file name
                pFileName = oPres.Name
                pFileName = m_OptionalPresentationPath & "\" & pFileName
                If PowerPointVersion > POWERPOINT2003 Then
                    If Not LCase(pFileName).EndsWith(".pptx") Then
                        pFileName = pFileName & ".pptx"
                    End If
                Else
                    If Not LCase(pFileName).EndsWith(".ppt") Then
                        pFileName = pFileName & ".ppt"
                    End If
                End If
                oPres.SaveCopyAs(pFileName, PowerPoint.PpSaveAsFileType.ppSaveAsDefault, Microsoft.Office.Core.MsoTriState.msoTriStateMixed)
            End If

            ' The same path is recorded only once per session; the title and subtitle are read
            ' only for newly added paths, so they reflect the last new presentation.
            If Not sessionPresentations.Contains(pFileName) Then
                sessionPresentations.Add(pFileName)
                Try
                    ' A failure here, such as a presentation with no slides, is ignored; the path
                    ' has already been added and only the title data is lost.
                    Dim oTitleShape As PowerPoint.Shape = FindShapeStartWith(oPres.Slides(1), "Title")
                    Dim oSubtitleShape As PowerPoint.Shape = FindShapeStartWith(oPres.Slides(1), "Subtitle")
                    If Not oTitleShape Is Nothing Then
                        sessionPresentationTitle = oTitleShape.TextFrame.TextRange.Text
                    Else
                        sessionPresentationTitle = Nothing
                    End If
                    If Not oSubtitleShape Is Nothing Then
                        sessionPresentationSubtitle = oSubtitleShape.TextFrame.TextRange.Text
                    Else
                        sessionPresentationSubtitle = Nothing
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    Private Function FindShapeStartWith(slide As PowerPoint.Slide, startsWith As String) As PowerPoint.Shape
        ' Returns the first shape, in collection order, whose name begins with the prefix (the
        ' comparison is case-sensitive), or Nothing. "Subtitle" shapes do not match the "Title"
        ' prefix.
        For Each shape In slide.Shapes
            If shape.name.ToString().StartsWith(startsWith) Then
                Return CType(shape, PowerPoint.Shape)
            End If
        Next
        Return Nothing
    End Function

    Public Sub PrepPolledPresentations(ByVal message As TTMessage)
        ' Every open presentation is checked first, so the file list is complete before it is
        ' copied into the message.
        For Each oPres As PowerPoint.Presentation In PPApp.Presentations
            ControlModule.CheckPolledPresentation(oPres)
        Next
        ' Files are attached only when the IncludePPPresentation setting is on; title and subtitle
        ' are always set and may be Nothing.
        If g_oSettings.IncludePPPresentation Then
            message.Value("Files") = Join(sessionPresentations.ToArray, vbNewLine)
        End If
        message.Value("Title") = sessionPresentationTitle
        message.Value("Subtitle") = sessionPresentationSubtitle
    End Sub

    Public Sub SaveSession(Optional ByVal SaveAs As Boolean = False, Optional ByVal upload As Boolean = False)
        ' The save is carried out by the core through the activity form; SaveAs and Upload travel
        ' as "True"/"False" strings.
        Dim oMsg As Turning.TTNamedPipe.TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.SaveAndUploadSession)
        PrepPolledPresentations(oMsg)
        oMsg.Value("SaveAs") = CStr(SaveAs)
        oMsg.Value("Upload") = CStr(upload)
        frmTPActivity.ShowPhoenixForm(oMsg, True)
    End Sub

    Public Function ResetSession() As Boolean
        'NOTE: The CoreApp will respond with a ResetSession notice which we watch for and use 
        '  to trigger resetting the slides in the current presentation.
        Dim oMsg As TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.ResetSession)
        ' The message must be prepared before the polled list is cleared, otherwise the reset
        ' request would carry no files or title.
        PrepPolledPresentations(oMsg)
        ClearPolledPresentations()
        ' The activity form returns the core's reply, and its "Reset" value decides whether every
        ' slide of the active presentation is reset.
        Dim ResetControl As Boolean = CBool(frmTPActivity.ShowPhoenixForm(oMsg, True).Value("Reset"))
        If ResetControl Then
            ResetCharts()

            Return True
        End If
        Return False
    End Function

    Public Sub ResetSlides()
        ' Resets only the slides selected in the active window; with no selection, nothing
        ' happens.
        If PPApp.ActiveWindow.Selection.SlideRange.Count > 0 Then
            Dim oReset As New ResetSlidesTask(PPApp.ActivePresentation, PPApp.ActiveWindow.Selection.SlideRange)
            oReset.Launch()
        End If
    End Sub

    Public Sub CheckConvertExcelImageCharts(ByVal presentation As PowerPoint.Presentation)
        Dim oSlides As New List(Of ITPSlide)
        Dim oResets As New List(Of System.Guid)
        Dim s As ITPSlide
        ' Loads each slide with a progress bar and calls UpdateSlide on polling slides. A failure
        ' on one slide is ignored so the rest are still processed, and an empty presentation shows
        ' no form.
        If presentation.Slides.Count > 0 Then
            Dim oForm As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm
            oForm.SetPBarStyle(System.Windows.Forms.ProgressBarStyle.Blocks)
            oForm.SetPBarMinMax(0, presentation.Slides.Count)
            oForm.Show()
            For i As Integer = 1 To presentation.Slides.Count
                oForm.SetPBarValue(i)
                oForm.UpdateProgressText(DisplayString(My.Resources.Localization.PreloadSlideX, CStr(i), CStr(presentation.Slides.Count)))
                System.Windows.Forms.Application.DoEvents()
                s = TPSlides.LoadSlide(presentation.Slides(i), False)
                If s IsNot Nothing AndAlso s.IsPollingSlide Then
                    Try
                        CType(s, TPPollingSlide).UpdateSlide()
                    Catch ex As Exception

                    End Try
                End If
            Next
            oForm.Close()
        End If
    End Sub

    Public Sub ResetCharts()
        Dim oReset As ResetSlidesTask
        ' Resets every slide of the active presentation through the same progress task that
        ' ResetSlides uses for a selection.
        If PPApp.ActivePresentation.Slides.Count > 0 Then
            oReset = New ResetSlidesTask(PPApp.ActivePresentation)
            oReset.Launch()
        End If
    End Sub

    Public Sub Terminate()
        'get rid of the pipe if it is still around?
        If Not g_oPipeClient Is Nothing Then
            If g_oPipeClient.IsConnected Then
                Try
                    g_oPipeClient.Disconnect()
                    g_oPipeClient = Nothing
                Catch ex As Exception

                End Try
            End If
        End If
        If Not OpenContentTimer Is Nothing Then
            OpenContentTimer.Stop()
            OpenContentTimer.Dispose()
            OpenContentTimer = Nothing
        End If
        If Not UpdateCoursesTimer Is Nothing Then
            UpdateCoursesTimer.Stop()
            UpdateCoursesTimer.Dispose()
            UpdateCoursesTimer = Nothing
        End If


        TTLog.Terminate("CLOSED")

    End Sub

    Private Sub LaunchCoreApp()
        Dim sFile As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' The core executable is expected in the same folder as the add-in assembly.
        sFile = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFile), "DraleZa.exe")
        oCoreProcess = New Process()
        ' If it is missing, a warning is shown and the user may browse for it. A cancelled dialog
        ' leaves an empty file name, so Start fails and oCoreProcess becomes Nothing.
        If Not System.IO.File.Exists(sFile) Then
            System.Windows.Forms.MessageBox.Show(DisplayString(My.Resources.Localization.DraleZaExeNotFoundWarning, My.Application.Info.ProductName), My.Application.Info.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Dim ofd As New System.Windows.Forms.OpenFileDialog
            ofd.Filter = "DraleZa (DraleZa.EXE)|DraleZa.EXE"
            ofd.InitialDirectory = "C:\Program Files\"
            ofd.ShowDialog()
            sFile = ofd.FileName
        End If

        oCoreProcess.StartInfo.FileName = sFile
        ' The "servermode" argument is passed on every launch.
        oCoreProcess.StartInfo.Arguments = "servermode"
        Try
            oCoreProcess.Start()
        Catch ex As Exception
            ' Clearing the process on a failed start tells Initialize to skip waiting for the
            ' server.
            oCoreProcess = Nothing
        End Try
    End Sub

    Public Function TPMessageBox(ByVal text As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Asterisk, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, Optional ByVal oParent As System.Windows.Forms.IWin32Window = Nothing) As System.Windows.Forms.DialogResult
        If String.IsNullOrEmpty(caption) Then
            caption = My.Application.Info.ProductName
        End If
        ' When the right-to-left flag is set, RtlReading mirrors the message box text.
        If Common.m_bRightToLeft Then
            Return MessageBox.Show(text, caption, buttons, icon, defaultButton, System.Windows.Forms.MessageBoxOptions.RtlReading)
        End If
        Return MessageBox.Show(text, caption, buttons, icon, defaultButton)
    End Function

    Public Function DisplayWarning(ByVal Prompt As String, Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Title As String = "") As System.Windows.Forms.DialogResult
        If String.IsNullOrEmpty(Title) Then
            Title = My.Application.Info.ProductName
        End If
        Return TPMessageBox(Prompt, Title, Buttons, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Function

    Public Function DisplayError(ByVal Prompt As String, Optional ByVal Details As String = "", Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Title As String = "") As System.Windows.Forms.DialogResult
        If String.IsNullOrEmpty(Title) Then
            Title = My.Application.Info.ProductName
        End If
        ' Details are shown first in a plain OK box, even when empty, and then the prompt is shown
        ' with the Asterisk icon.
        MsgBox(Details, MsgBoxStyle.OkOnly, My.Application.Info.ProductName)
        Return TPMessageBox(Prompt, Title, Buttons, MessageBoxIcon.Asterisk)
    End Function

    Public Function DisplayInfo(ByVal Prompt As String, Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Title As String = "") As System.Windows.Forms.DialogResult
        If String.IsNullOrEmpty(Title) Then
            Title = My.Application.Info.ProductName
        End If
        Return TPMessageBox(Prompt, Title, Buttons, MessageBoxIcon.Information)
    End Function

    Public Function RequestSettings() As Boolean
        Dim oMsg As Turning.TTNamedPipe.TTMessage = Nothing
        Dim oStart As Date = Now()
        ' Retries until a reply arrives or 20 seconds have passed since the first attempt. Each
        ' GetData call is bounded by its own 2000 timeout, so the whole call can run a little past
        ' 20 seconds.
        While oMsg Is Nothing AndAlso (Now() - oStart).TotalSeconds < 20
            oMsg = g_oPipeClient.GetData(g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.Settings), 2000)
        End While
        If Not oMsg Is Nothing Then
            g_oSettings.Load(oMsg.Value("Settings"))
            Return True
        End If
        Return False
    End Function

    Public Sub CloseProgressForm()
        Dim oMsg As TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.CloseProgressForm)
        ' The reply is discarded; the call is used only for its request and wait.
        oMsg = g_oPipeClient.GetData(oMsg, 2000)
    End Sub


    Private Sub g_oPipeClient_ReceivedMessage(ByVal MsgID As Turning.TTNamedPipe.Messages.ServerMessages, ByVal oMsg As Turning.TTNamedPipe.TTMessage) Handles g_oPipeClient.ReceivedMessage
        Try
            ' Messages not listed here are ignored. Any exception is shown in the exception form
            ' rather than passed back to the pipe client.
            Select Case MsgID
                Case Messages.ServerMessages.ReadSessionState
                    ReadStatusMessage(oMsg)
                Case Messages.ServerMessages.BroadcastPresenterWareCommand
                    ProcessPresenterWareCommand(oMsg)
                Case Messages.ServerMessages.BroadcastPresenterWareRequest
                    ProcessPresenterWareRequest(oMsg)
                Case Messages.ServerMessages.PresenterCommand
                    ProcessPresenterCommand(oMsg)
                Case Messages.ServerMessages.PollingEnded
                    If Not g_oCurrentShowTPSlide Is Nothing Then
                        If g_oCurrentShowTPSlide.IsPollingSlide Then
                            Dim oPollingSlide As TPPollingSlide = g_oCurrentShowTPSlide
                            ' When the counter or countdown ended polling: a countdown on an
                            ' auto-advance slide ends polling and then advances through the timer.
                            ' Otherwise the AutoAdvanceAfterObjects setting, or live charting,
                            ' ends polling with the second argument True. In any other case it is
                            ' False.
                            If CStr(oMsg.Value("FromResponseCounter")).ToUpper = "TRUE" OrElse CStr(oMsg.Value("FromCountdownTimer")).ToUpper = "TRUE" Then
                                If CStr(oMsg.Value("FromCountdownTimer")).ToUpper = "TRUE" AndAlso TPCountdownTimer.IsAutoAdvanceSlide(oPollingSlide) Then
                                    oPollingSlide.EndPolling(False, False, False)
                                    TPCountdownTimer.DoAutoAdvanceSlide(oPollingSlide)
                                ElseIf g_oSettings.AutoAdvanceAfterObjects Then
                                    oPollingSlide.EndPolling(False, True, False)
                                ElseIf UseLivePolling(oPollingSlide.PowerPointSlide) Then
                                    oPollingSlide.EndPolling(False, True, False)
                                Else
                                    oPollingSlide.EndPolling(False, False, False)
                                End If
                            Else
                                oPollingSlide.EndPolling(False, False, False)
                            End If

                        End If
                    End If
                Case Messages.ServerMessages.ShowResults
                    If Not g_oCurrentShowTPSlide Is Nothing Then
                        If g_oCurrentShowTPSlide.IsPollingSlide Then
                            Dim oPollingSlide As TPPollingSlide = g_oCurrentShowTPSlide
                            ' Interim results are drawn only while the slide is still polling;
                            ' summary results, handled below, are drawn regardless.
                            If oPollingSlide.IsPolling Then
                                oPollingSlide.ShowResults(GetResults(oMsg.Value("Results")), True)
                            End If
                        End If
                    End If
                Case Messages.ServerMessages.ShowPagedResults
                    If Not g_oCurrentShowTPSlide Is Nothing Then
                        If g_oCurrentShowTPSlide.IsPollingSlide Then
                            Dim oPollingSlide As TPPollingSlide = g_oCurrentShowTPSlide
                            If Not oPollingSlide.PagedResults Is Nothing Then
                                ' The page value is passed straight from the message to ShowPage.
                                oPollingSlide.PagedResults.ShowPage(oMsg.Value("page"))
                            End If
                        End If
                    End If
                Case Messages.ServerMessages.ShowM2MResults
                    If Not g_oCurrentShowTPSlide Is Nothing Then
                        If g_oCurrentShowTPSlide.SlideType = ITPSlide.TPSlideType.M2MSlide Then
                            Dim oM2MSlide As TPM2MSlide = g_oCurrentShowTPSlide
                            ' Many-to-many slides get the raw result text and the seconds value
                            ' rather than parsed results.
                            oM2MSlide.ShowM2MResults(oMsg.Value("Results"), oMsg.Value("Seconds"))
                        End If
                    End If
                Case Messages.ServerMessages.ShowSummaryResults
                    If Not g_oCurrentShowTPSlide Is Nothing Then
                        If g_oCurrentShowTPSlide.IsPollingSlide Then
                            Dim oPollingSlide As TPPollingSlide = g_oCurrentShowTPSlide
                            oPollingSlide.ShowResults(GetResults(oMsg.Value("Results")), False)
                        End If
                    End If
                Case Messages.ServerMessages.ResetSession
                    ' This is the core's answer to ResetSession; only the slide currently in the
                    ' show is cleared here, since the other slides were reset by ResetCharts.
                    If Not g_oCurrentShowTPSlide Is Nothing Then
                        If g_oCurrentShowTPSlide.IsPollingSlide Then
                            Dim oPollingSlide As TPPollingSlide = g_oCurrentShowTPSlide
                            oPollingSlide.ResetChart()
                            oPollingSlide.ClearResults()
                        End If
                    End If
                Case Messages.ServerMessages.Settings
                    g_oSettings.Load(oMsg.Value("Settings"))
                Case Messages.ServerMessages.Setting
                    ' Applies the setting to every editable slide and then acknowledges with the
                    ' same message ID, so the core can match the reply to its request.
                    SettingApplyAll(oMsg.Value("Setting"), oMsg.Value("Value"))
                    Dim oAck As Turning.TTNamedPipe.TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.Setting)
                    oAck.ID = oMsg.ID
                    g_oPipeClient.SendMessage(oAck)
                Case Messages.ServerMessages.CloseProgressForm
                    ' A handle of -1 closes the activity form; any other value is treated as a
                    ' window handle and brought to the foreground.
                    If CInt(oMsg.Value("Handle")) = -1 Then
                        frmTPActivity.ClosePhoenixForm()
                    Else
                        SetForegroundWindow(CInt(oMsg.Value("Handle")))
                    End If
                Case Messages.ServerMessages.M2MResultReceived
                    If Not g_oCurrentShowTPSlide Is Nothing Then
                        If g_oCurrentShowTPSlide.IsPollingSlide Then
                            'hold onto the data for now  - show it with the current activity
                            If g_oCurrentShowTPSlide.SlideType = ITPSlide.TPSlideType.M2MSlide Then
                                Dim sResults As String = oMsg.Value("Results")
                                Dim iSeconds As String = CInt(oMsg.Value("Seconds"))
                                Dim tpm2mSlide = CType(g_oCurrentShowTPSlide, TPM2MSlide)
                                If Not tpm2mSlide.PowerPointSlide Is Nothing Then
                                    tpm2mSlide.PowerPointSlide.Tags.Add("Results", sResults)
                                    tpm2mSlide.PowerPointSlide.Tags.Add("HasResults", "True")
                                End If
                            Else
                                Dim myResults As TTResults = GetResults(oMsg.Value("Results"))
                                If Not myResults Is Nothing Then
                                    Dim oSlide As TPPollingSlide = g_oCurrentShowTPSlide
                                    If Not oSlide Is Nothing Then
                                        If Not oSlide.PowerPointSlide Is Nothing Then
                                            oSlide.SaveResults(myResults)
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If
                Case Messages.ServerMessages.WinnerBoardDisplayed
                    DisplayWinnerBoard = True
                Case Messages.ServerMessages.ShowAttendance
                    ShowAttendanceForm(False)
                Case Messages.ServerMessages.FocusSlideShow
                    ' Only on PowerPoint 2013, and only when exactly one slide show window is
                    ' open; pending messages are pumped first.
                    If PowerPointVersion = POWERPOINT2013 Then
                        System.Windows.Forms.Application.DoEvents()
                        If PPApp.SlideShowWindows.Count = 1 Then
                            SetFocus(PPApp.SlideShowWindows(1).HWND)
                        End If
                    End If
            End Select
        Catch ex As Exception
            CYVIRO.TTExceptionForm.Display(ex, "ControlModule.g_oPipeClient.ReceivedMessage")
        End Try
    End Sub

    Friend Sub ShowAttendanceForm(Optional ByVal fromRibbon As Boolean = True)
        frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(Messages.ClientMessages.Attendance), fromRibbon)
    End Sub

    Friend Sub ShowLicenseWarning()
        frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(Messages.ClientMessages.LicenseWarning), False)
    End Sub

    Friend Function UseLivePolling(slide As PowerPoint.Slide) As Boolean
        ' Never used on PowerPoint 2007. Otherwise it is on when the slide's "LiveCharting" tag
        ' reads TRUE in any case; a missing tag reads as empty and gives False.
        Return (PowerPointVersion <> POWERPOINT2007) AndAlso UCase(slide.Tags("LiveCharting")) = "TRUE"
    End Function

    Public ReadOnly Property IsPollingClosed As Boolean
        Get
            ' Reports closed unless a polling slide is showing and is actively polling.
            Dim bStopped As Boolean = True
            If Not g_oCurrentShowTPSlide Is Nothing AndAlso
                   g_oCurrentShowTPSlide.IsPollingSlide AndAlso
                       CType(g_oCurrentShowTPSlide, TPPollingSlide).IsPolling Then
                'don't allow them to press f1 and fail because we aren't polling
                bStopped = False
            End If
            Return bStopped
        End Get
    End Property


    Friend Sub ProcessPresenterWareRequest(ByVal oMsg As TTMessage)
        Dim oXML As XmlDocument = New XmlDocument
        Dim oNewSlides As XmlElement
        Dim oNewSlide As XmlElement
        Dim oNewTitle As XmlElement
        Dim sTitle As String = ""
        Dim sCurrentNotes As String = ""
        Dim HasTitle As Boolean = False
        Dim oTPSlide As TPMultichoiceSlide
        Dim bAddAnonymously As Boolean = False

        ' Every request gets exactly one reply carrying the request's ID, even for unknown
        ' commands, which get an empty reply. The remote side counts slides from 0 and PowerPoint
        ' from 1, so indexes are shifted by one each way.
        Dim oReply As TTMessage = g_oPipeClient.CreateMessage(Messages.ClientMessages.Setting)
        oReply.ID = oMsg.ID

        Select Case UCase(oMsg.Value("Command"))
            Case "INSERTSLIDE"
                Try
                    OnTheFlyInserting = True
                    oXML.LoadXml(oMsg.Value("Data"))
                    If Not oXML.ChildNodes(0).Attributes("id") Is Nothing AndAlso oXML.ChildNodes(0).Attributes("id").Value <> "" Then
                        ' An "id" attribute picks a built-in layout: ids 1 to 9 insert multiple
                        ' choice with id+1 answers (for example, id 3 gives 4 choices), ids 10 to
                        ' 18 insert the other slide types, and any other id inserts nothing.
                        Select Case CInt(Val(oXML.ChildNodes(0).Attributes("id").Value))
                            Case 1
                                TPSlides.InsertMultipleChoice(2, "", Nothing, False)
                            Case 2
                                TPSlides.InsertMultipleChoice(3, "", Nothing, False)
                            Case 3
                                TPSlides.InsertMultipleChoice(4, "", Nothing, False)
                            Case 4
                                TPSlides.InsertMultipleChoice(5, "", Nothing, False)
                            Case 5
                                TPSlides.InsertMultipleChoice(6, "", Nothing, False)
                            Case 6
                                TPSlides.InsertMultipleChoice(7, "", Nothing, False)
                            Case 7
                                TPSlides.InsertMultipleChoice(8, "", Nothing, False)
                            Case 8
                                TPSlides.InsertMultipleChoice(9, "", Nothing, False)
                            Case 9
                                TPSlides.InsertMultipleChoice(10, "", Nothing, False)
                            Case 10
                                TPSlides.InsertShortAnswer(False)
                            Case 11
                                TPSlides.InsertNumericResponse(False)
                            Case 12
                                TPSlides.InsertEssay(False)
                            Case 13
                                TPSlides.InsertTrueFalse(False)
                            Case 14
                                TPSlides.InsertLikert(False)
                            Case 15
                                TPSlides.InsertFastestResponders(False)
                            Case 16
                                TPSlides.InsertPartLeaderBoard(False)
                            Case 17
                                TPSlides.InsertTeamLeaderBoard(False)
                            Case 18
                                TPSlides.InsertTeamMVPBoard(False)
                        End Select
                    Else
                        ' Without an id, a <slide> child describes the question. Only type 1 is
                        ' built: it uses the <title> text and each <answer> under <answers>, and
                        ' an anonymous="true" attribute marks the question anonymous.
                        Dim oSlide As XmlNode = oXML.ChildNodes(0).SelectSingleNode("slide")
                        If Not oSlide Is Nothing Then
                            Dim iType As Integer
                            Dim sArrChoices() As String = Nothing
                            Dim sArrTitle As String = ""
                            If Not oSlide.Attributes("type") Is Nothing AndAlso oSlide.Attributes("type").Value <> "" Then
                                iType = Val(oSlide.Attributes("type").Value)
                                If Not oSlide.Attributes("anonymous") Is Nothing AndAlso oSlide.Attributes("anonymous").Value.ToUpper = "TRUE" Then
                                    bAddAnonymously = True
                                End If
                                If iType = 1 Then
                                    Dim childNode As XmlNode
                                    For Each childNode In oSlide.ChildNodes
                                        If childNode.Name = "title" Then
                                            sArrTitle = childNode.InnerText

                                        ElseIf childNode.Name = "answers" Then
                                            Dim answerNode As XmlNode
                                            For Each answerNode In childNode.ChildNodes

                                                If answerNode.Name = "answer" Then
                                                    If sArrChoices Is Nothing Then
                                                        ReDim sArrChoices(0)
                                                        sArrChoices(0) = answerNode.InnerText
                                                    Else
                                                        ' The array grows by one slot per answer, so three
                                                        ' <answer> nodes give a three-element array and
                                                        ' InsertMultipleChoice(3, ...).
                                                        ReDim Preserve sArrChoices(sArrChoices.Length)
                                                        sArrChoices(sArrChoices.Length - 1) = answerNode.InnerText
                                                    End If
                                                End If
                                            Next
                                        End If

                                    Next

                                    ' With no <answer> nodes the array is still Nothing, so Count
                                    ' throws; the exception is logged by the Catch below and no
                                    ' slide is added.
                                    oTPSlide = TPSlides.InsertMultipleChoice(sArrChoices.Count, sArrTitle, sArrChoices, False)

                                    If bAddAnonymously Then oTPSlide.Question.Anonymous = True

                                End If
                            End If
                        End If
                    End If


                Catch ex As Exception
                    TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception : " & ex.Message, ex.StackTrace)
                Finally
                    ' Runs after success or failure: it clears the insert flag and returns
                    ' activation to the slide show window, if one is open.
                    OnTheFlyInserting = False

                    If PPApp.SlideShowWindows.Count > 0 Then
                        PPApp.SlideShowWindows(1).Activate()
                    End If
                End Try
            Case "SELECTSLIDE"
                Dim sTargetSlide As Integer = CInt(oMsg.Value("Data"))
                ' Data is 0-based, so "0" selects slide 1. After the show has ended it always
                ' jumps; while running, it jumps only when the target differs from the current
                ' slide, and a failed jump is ignored.
                sTargetSlide = sTargetSlide + 1
                If PPApp.ActivePresentation IsNot Nothing AndAlso PPApp.SlideShowWindows.Count > 0 Then
                    If PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowDone Then
                        PPApp.SlideShowWindows(1).View.GotoSlide(sTargetSlide, Microsoft.Office.Core.MsoTriState.msoTrue)
                    Else
                        If sTargetSlide <> PPApp.SlideShowWindows(1).View.Slide.SlideIndex Then
                            Try
                                PPApp.SlideShowWindows(1).View.GotoSlide(sTargetSlide, Microsoft.Office.Core.MsoTriState.msoTrue)
                            Catch ex As Exception

                            End Try


                        End If
                    End If
                End If
            Case "SLIDELISTREQUEST"
                ' Builds <slidelist> with one <slide><title> per show slide. A slide with a
                ' "SlideGUID" tag uses its "TPQuestion" shape text; otherwise the title or
                ' center-title placeholder is used; "Slide n" fills any gap.
                oNewSlides = oXML.CreateElement("slidelist")
                oXML.AppendChild(oNewSlides)

                If PPApp.SlideShowWindows.Count > 0 AndAlso PPApp.SlideShowWindows(1).Presentation IsNot Nothing Then
                    If PPApp.SlideShowWindows(1).Presentation.Slides.Count > 0 Then
                        For i As Integer = 1 To PPApp.SlideShowWindows(1).Presentation.Slides.Count
                            HasTitle = False
                            sTitle = ""
                            oNewSlide = oXML.CreateElement("slide")
                            oNewSlides.AppendChild(oNewSlide)
                            oNewTitle = oXML.CreateElement("title")
                            If PPApp.SlideShowWindows(1).Presentation.Slides(i).Tags("SlideGUID") <> "" Then

                                For t As Integer = 1 To PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes.Count
                                    If PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes(t).Name = "TPQuestion" Then
                                        HasTitle = True
                                        If PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes(t).HasTextFrame AndAlso PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes(t).TextFrame.HasText Then
                                            sTitle = PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes(t).TextFrame.TextRange.Text
                                            Exit For
                                        Else
                                            sTitle = "Slide " & i
                                            Exit For
                                        End If

                                    End If
                                Next
                            End If
                            If Not HasTitle Then
                                For t As Integer = 1 To PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes.Count
                                    Try
                                        ' Shapes that are not placeholders throw on
                                        ' PlaceholderFormat; the Catch skips them so the search
                                        ' continues.
                                        If PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes(t).PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderTitle _
                                    OrElse PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes(t).PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderCenterTitle Then
                                            HasTitle = True
                                            If Len(PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes(t).TextFrame.TextRange.Text) > 0 Then
                                                sTitle = PPApp.SlideShowWindows(1).Presentation.Slides(i).Shapes(t).TextFrame.TextRange.Text
                                            Else
                                                sTitle = "Slide " & i
                                            End If
                                            Exit For
                                        End If
                                    Catch ex As Exception

                                    End Try

                                Next


                                If sTitle = "" Then sTitle = "Slide " & i
                            End If
                            ' CR/LF pairs are removed first, then lone CR, LF, vertical tab and
                            ' tab, so each title stays on one line of the XML.
                            sTitle = Replace(sTitle, vbNewLine, "")
                            sTitle = Replace(sTitle, vbCr, "")
                            sTitle = Replace(sTitle, vbLf, "")
                            sTitle = Replace(sTitle, vbVerticalTab, "")
                            sTitle = Replace(sTitle, vbTab, "")
                            oNewTitle.InnerText = sTitle
                            oNewSlide.AppendChild(oNewTitle)
                        Next
                    End If
                End If
                oXML.AppendChild(oNewSlides)
                ' The reply carries markup such as
                ' <slidelist><slide><title>Intro</title></slide></slidelist>; with no show running
                ' it is just the empty slidelist element.
                oReply.Value("XML") = oXML.InnerXml
            Case "SLIDEREQUEST"
                oNewSlide = oXML.CreateElement("slide")
                ' Data is 0-based, so "2" returns notes for slide 3. An out-of-range index yields
                ' a <slide/> element with no notes child.
                Dim iSlide As Integer = CInt(oMsg.Value("Data"))
                Try
                    iSlide = iSlide + 1
                    If Not PPApp.ActivePresentation Is Nothing Then
                        If iSlide > 0 AndAlso iSlide <= PPApp.ActivePresentation.Slides.Count Then
                            Dim oNotes As XmlElement = oXML.CreateElement("notes")
                            For Each oNote As PowerPoint.Shape In PPApp.ActivePresentation.Slides(iSlide).NotesPage.Shapes
                                ' Only body placeholders with text on the notes page count; their
                                ' texts are joined with no separator.
                                If oNote.Type = Microsoft.Office.Core.MsoShapeType.msoPlaceholder AndAlso oNote.HasTextFrame AndAlso oNote.TextFrame.HasText AndAlso oNote.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderBody Then
                                    sCurrentNotes = sCurrentNotes & oNote.TextFrame.TextRange.Text
                                End If
                            Next
                            oNotes.InnerText = sCurrentNotes
                            oNewSlide.AppendChild(oNotes)
                        End If
                    End If

                Catch ex As Exception
                    'Asking for notes on a non-existent slide - so return an empty data
                End Try
                oXML.AppendChild(oNewSlide)
                oReply.Value("XML") = oXML.InnerXml
            Case "STATEREQUEST"
                If PPApp.Presentations.Count > 0 Then
                    ' Reports the number of show windows, the current slide as 0-based, and the
                    ' slide count. With no presentation open, both counts are 0, and SlideCount is
                    ' left out.
                    oReply.Value("SlideShowWindows") = CStr(PPApp.SlideShowWindows.Count)
                    If PPApp.SlideShowWindows.Count > 0 Then
                        Try
                            If PPApp.SlideShowWindows(1).View.Slide IsNot Nothing Then
                                ' SlideNumber minus one gives the 0-based position that
                                ' SELECTSLIDE and SLIDEREQUEST expect back.
                                oReply.Value("SlideIndex") = CStr(PPApp.SlideShowWindows(1).View.Slide.SlideNumber - 1)
                            Else
                                oReply.Value("SlideIndex") = 0
                            End If
                        Catch ex As Exception
                            oReply.Value("SlideIndex") = 0
                        End Try

                    Else
                        oReply.Value("SlideIndex") = 0
                    End If
                    If PPApp.ActivePresentation IsNot Nothing Then
                        oReply.Value("SlideCount") = PPApp.ActivePresentation.Slides.Count
                    End If

                Else
                    oReply.Value("SlideShowWindows") = CStr(0)
                    oReply.Value("SlideIndex") = 0
                End If
        End Select

        g_oPipeClient.SendMessage(oReply)
    End Sub
    Friend Sub ProcessPresenterWareCommand(ByVal oMsg As TTMessage)
        Select Case UCase(oMsg.Value("Command"))
            Case "PAUSE", "PAUSETIMER"

                'Need to see if current slide has a countdown timer
                If Not g_oCurrentShowTPSlide Is Nothing AndAlso g_oCurrentShowTPSlide.IsPollingSlide Then
                    Dim oSlide As TPPollingSlide = g_oCurrentShowTPSlide
                    Dim TimerList As List(Of iTPSlideObject) = oSlide.GetSlideObject(iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER)
                    ' Timer commands act only when the showing polling slide has exactly one
                    ' countdown timer: PAUSE toggles it and PAUSETIMER stops it.
                    If TimerList.Count = 1 Then
                        Dim timer As TPCountdownTimer = TimerList(0)
                        If Not timer Is Nothing Then
                            Select Case UCase(oMsg.Value("Command"))
                                Case "PAUSE"
                                    timer.ToggleCountdownTimer(oSlide, oSlide.SlideType)
                                Case "PAUSETIMER"
                                    timer.StopCountdownTimer(oSlide, oSlide.SlideType)
                            End Select
                        End If
                    End If
                End If

            Case "RESTARTTIMER"
                'Need to see if current slide has a countdown timer
                If Not g_oCurrentShowTPSlide Is Nothing AndAlso g_oCurrentShowTPSlide.IsPollingSlide Then
                    Dim oSlide As TPPollingSlide = g_oCurrentShowTPSlide
                    Dim TimerList As List(Of iTPSlideObject) = oSlide.GetSlideObject(iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER)
                    If TimerList.Count = 1 Then
                        Dim timer As TPCountdownTimer = TimerList(0)
                        If Not timer Is Nothing Then
                            ' Restarts the single countdown timer on the showing polling slide;
                            ' with none, or with more than one, nothing happens.
                            timer.StartCountdownTimer(oSlide, oSlide.SlideType)
                        End If
                    End If
                End If
            Case "TOGGLEBLACKOUT"
                If PPApp.SlideShowWindows.Count > 0 Then
                    ' Toggles between a black screen and normal running. If the state is still
                    ' black after setting it to running, the show window is activated and ESC is
                    ' sent, waiting until it is processed.
                    If PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowBlackScreen Then
                        PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowRunning
                        If PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowBlackScreen Then
                            'PowerPoint 2013 - Screen will blackout but when **** occurs doesn't work anymore
                            'Odd work around, but sending an ESC gets it back into slide show
                            PPApp.ActivePresentation.SlideShowWindow.Activate()
                            System.Windows.Forms.SendKeys.SendWait("{ESC}")
                        End If
                    Else
                        PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowBlackScreen
                    End If
                End If
            Case "TOGGLEWHITEOUT"
                If PPApp.SlideShowWindows.Count > 0 Then
                    ' Toggles between a white screen and normal running; unlike blackout, no extra
                    ' keystroke is needed.
                    If PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowWhiteScreen Then
                        PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowRunning
                    Else
                        PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowWhiteScreen
                    End If
                End If
            Case "INSERTSLIDE"

            Case "BEGINANONYMOUS"

            Case "ADVANCELEADERBOARD"
                ' Advances the page only when the showing slide is a leaderboard slide.
                If Not g_oCurrentShowTPSlide Is Nothing AndAlso g_oCurrentShowTPSlide.IsLeaderBoardSlide Then
                    'make sure the current activity is a LeaderBoard
                    Dim oLBSlide As TPLeaderBoardSlide = g_oCurrentShowTPSlide
                    oLBSlide.AdvancePage()
                End If
        End Select
    End Sub

    Friend Sub ProcessPresenterCommand(ByVal oMsg As TTMessage)
        Select Case UCase(oMsg.Value("Command"))
            Case "FOCUS"
                PPApp.Activate()
            Case "FORWARD"
                Dim processId As Integer
                Dim foreProcess As Process = Nothing
                Try
                    ' If the foreground window belongs to the process name checked below, a page
                    ' key is sent to it instead of moving the slide show. A failed lookup leaves
                    ' the process as Nothing and falls through to the show.
                    GetWindowThreadProcessId(GetForegroundWindow, processId)
                    foreProcess = Process.GetProcessById(processId)
                Catch ex As Exception

                End Try
                If Not foreProcess Is Nothing Then
                    If foreProcess.ProcessName = "AcroRd32" Then
                        System.Windows.Forms.SendKeys.Send("{PGDN}")
                        Exit Sub
                    End If
                End If

                ' Activates the first slide show window before stepping forward, so the step
                ' applies to the show the presenter sees.
                If PPApp.SlideShowWindows.Count > 0 Then
                    PPApp.SlideShowWindows(1).Activate()
                    PPApp.SlideShowWindows(1).View.Next()
                End If
            Case "BACK"
                Dim processId As Integer
                Dim foreProcess As Process = Nothing
                Try
                    GetWindowThreadProcessId(GetForegroundWindow, processId)
                    foreProcess = Process.GetProcessById(processId)
                Catch ex As Exception

                End Try
                If Not foreProcess Is Nothing Then
                    If foreProcess.ProcessName = "AcroRd32" Then
                        System.Windows.Forms.SendKeys.Send("{PGUP}")
                        Exit Sub
                    End If
                End If
                ' Mirrors FORWARD: the same foreground check, then a step back in the first show
                ' window.
                If PPApp.SlideShowWindows.Count > 0 Then
                    PPApp.SlideShowWindows(1).Activate()
                    PPApp.SlideShowWindows(1).View.Previous()
                End If
            Case "REPOLL"
                'If the following is not set then a poll is in process.  Repolling it will cause an error
                If Not _InRepoll Then
                    _InRepoll = True
                    Try
                        ' Resets the showing polling slide as if the user pressed reset. With no
                        ' show running, the core is told the show ended; otherwise the slide is
                        ' restarted so its polling begins again.
                        If Not g_oCurrentShowTPSlide Is Nothing AndAlso g_oCurrentShowTPSlide.IsPollingSlide Then
                            'respond as if user clicked reset on polling slide
                            g_oCurrentShowTPSlide.ResetSlide()
                            If PPApp.SlideShowWindows.Count = 0 Then
                                'Just tell the client its gone away
                                g_oPipeClient.SendMessage(g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.SlideShowEnded))
                            Else
                                ' From 2007 on, the next-slide handler is rerun so timers see a
                                ' poll action, then the view returns to click 0 and one animation
                                ' step is replayed. On 2003 the slide is re-entered with
                                ' GotoSlide.
                                If PowerPointVersion >= POWERPOINT2007 Then
                                    'call handle SlideShowNextSlide so the timers are fired (timer needs to know it is a poll action)
                                    Try
                                        g_oCurrentShowTPSlide.HandleSlideShowNextSlide()
                                    Catch ex As Exception

                                    End Try

                                    'jump back and step through 1 animation
                                    If PPApp.SlideShowWindows.Count > 0 Then
                                        PPApp.SlideShowWindows(1).View.GotoClick(0)
                                        g_oCurrentShowTPSlide.HandleNextAnimation()

                                    End If
                                Else
                                    If PPApp.SlideShowWindows.Count > 0 Then
                                        PPApp.SlideShowWindows(1).View.GotoSlide(g_oCurrentShowTPSlide.PowerPointSlide.SlideIndex, Microsoft.Office.Core.MsoTriState.msoTrue)
                                    End If
                                End If



                            End If
                        End If
                    Finally
                        ' Cleared in Finally so a failed repoll does not block later REPOLL and
                        ' TOGGLECHARTVALUE commands.
                        _InRepoll = False
                    End Try
                End If
            Case "TOGGLECHARTVALUE"
                ' Ignored during a repoll. Polling slides and information slides each toggle
                ' through their own chart class.
                If Not _InRepoll AndAlso Not g_oCurrentShowTPSlide Is Nothing Then
                    If g_oCurrentShowTPSlide.IsPollingSlide Then
                        CType(g_oCurrentShowTPSlide, TPPollingSlide).ToggleChartValue()
                    ElseIf g_oCurrentShowTPSlide.IsInformationSlide Then
                        CType(g_oCurrentShowTPSlide, TPChartSlide).ToggleChartValue()
                    End If
                End If


            Case "SHOWORIGINALCHARTVALUE"
                If Not g_oCurrentShowTPSlide Is Nothing Then
                    If g_oCurrentShowTPSlide.IsPollingSlide Then
                        CType(g_oCurrentShowTPSlide, TPPollingSlide).ShowOriginalChartValue()
                    End If
                End If

            Case "TOGGLEBLACKOUT"
                ' Same toggle as the presenter-ware blackout command, but ESC is sent with Send,
                ' which does not wait for it to be processed.
                If PPApp.SlideShowWindows.Count > 0 Then
                    If PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowBlackScreen Then
                        PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowRunning
                        If PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowBlackScreen Then
                            'PowerPoint 2013 - Screen will blackout but when **** occurs doesn't work anymore
                            'Odd work around, but sending an ESC gets it back into slide show
                            PPApp.ActivePresentation.SlideShowWindow.Activate()
                            System.Windows.Forms.SendKeys.Send("{ESC}")
                        End If
                    Else
                        PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowBlackScreen
                    End If
                End If
            Case "TOGGLEWHITEOUT"
                If PPApp.SlideShowWindows.Count > 0 Then
                    If PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowWhiteScreen Then
                        PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowRunning
                    Else
                        PPApp.SlideShowWindows(1).View.State = Microsoft.Office.Interop.PowerPoint.PpSlideShowState.ppSlideShowWhiteScreen
                    End If
                End If
        End Select
    End Sub

    Friend Function GetResults(ByVal sData As String) As TTResults
        ' Returns Nothing for Nothing or empty text and for text that fails to parse, so callers
        ' test only for Nothing.
        If sData Is Nothing OrElse sData.Length = 0 Then
            Return Nothing
        End If
        Try
            Return TTResults.Load(sData)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    Private Sub ReadStatusMessage(ByVal oMsg As TTMessage)
        ' This reads status information sent from the CoreApp
        Dim newAuthorOnly As Boolean = False

        ' Flags arrive as text and are parsed with CBool; a missing "authoronly" counts as False
        ' rather than failing.
        DirtySession = CBool(oMsg.Value("dirtysession"))
        HasData = CBool(oMsg.Value("hasdata"))
        If String.IsNullOrEmpty(oMsg.Value("authoronly")) Then
            newAuthorOnly = False
        Else
            newAuthorOnly = CBool(oMsg.Value("authoronly"))
        End If
        ' The polling, session and participant groups are invalidated only when the author-only
        ' state actually changes.
        If AuthorOnly <> newAuthorOnly Then
            AuthorOnly = newAuthorOnly
            If Not g_oTPRibbon Is Nothing Then

                g_oTPRibbon.InvalidateControl("Polling.Group")
                g_oTPRibbon.InvalidateControl("Sessions.Group")
                g_oTPRibbon.InvalidateControl("Participant.Group")


            End If
        End If

        ' A change of simulated-polling state refreshes every control whose availability depends
        ' on the polling source.
        If UsingSimulated <> CBool(oMsg.Value("usingsimulated")) Then
            UsingSimulated = CBool(oMsg.Value("usingsimulated"))
            If Not g_oTPRibbon Is Nothing Then
                g_oTPRibbon.InvalidateControl("PollingSource")
                g_oTPRibbon.InvalidateControl("SaveAndUploadButton")
                g_oTPRibbon.InvalidateControl("RTR")
                g_oTPRibbon.InvalidateControl("Receiver")
                g_oTPRibbon.InvalidateControl("Manage")
                g_oTPRibbon.InvalidateControl("LoadList")
                g_oTPRibbon.InvalidateControl("Continue")
                g_oTPRibbon.InvalidateControl("Settings")

            End If
        End If

        ParticpantListName = oMsg.Value("participantlistname")
        ' These assignments go through property setters, which invalidate the receiver or
        ' ResponseWare controls only on change.
        HasInfrared = CBool(oMsg.Value("ir"))
        Channels = oMsg.Value("channels")
        RWWSessionID = oMsg.Value("responseware")

        ' The counts arrive as text and are converted on assignment; for example, "12" becomes 12.
        ParticipantCount = oMsg.Value("participantcount")
        ExpectedParticipantCount = oMsg.Value("expectedparticipantcount")
        ResponseCount = oMsg.Value("responsecount")
        ' When the core reports polling but no show window is open, the core is told the show
        ' ended and the slide stops polling, with its controls refreshed. Otherwise the first
        ' response counter on the slide shows the new counts.
        If CBool(oMsg.Value("ispolling")) Then
            'make sure there isn't a slide show 
            If PPApp.SlideShowWindows.Count = 0 Then
                TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "SlideShowEnded")
                g_oPipeClient.SendMessage(g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.SlideShowEnded))
                If Not g_oCurrentShowTPSlide Is Nothing Then
                    If g_oCurrentShowTPSlide.IsPollingSlide Then
                        Dim oSlide As TPPollingSlide = g_oCurrentShowTPSlide
                        oSlide.IsPolling = False
                        If PowerPointVersion > POWERPOINT2003 AndAlso Not g_oTPRibbon Is Nothing Then
                            g_oTPRibbon.InvalidateControl(My.Resources.Localization.ResetText)
                            g_oTPRibbon.InvalidateControl("PollingSource")
                            g_oTPRibbon.InvalidateControl("ParticipantList")
                            g_oTPRibbon.InvalidateControl("RTR")
                            g_oTPRibbon.InvalidateControl("Receiver")
                            g_oTPRibbon.InvalidateControl("Manage")
                            g_oTPRibbon.InvalidateControl("LoadList")
                            g_oTPRibbon.InvalidateControl("Continue")
                            g_oTPRibbon.InvalidateControl("Settings")
                        End If
                    End If
                End If
            Else
                If Not g_oCurrentShowTPSlide Is Nothing Then
                    If g_oCurrentShowTPSlide.IsPollingSlide Then
                        Dim oSlide As TPPollingSlide = g_oCurrentShowTPSlide
                        Dim ResponseCounterList As List(Of iTPSlideObject) = New List(Of iTPSlideObject)
                        ResponseCounterList = oSlide.GetSlideObject(iTPSlideObject.TpSlideObjectType.RESPONSE_COUNTER)
                        If ResponseCounterList.Count >= 1 Then
                            Dim responseCounter As TPResponseCounter = ResponseCounterList(0)
                            If Not responseCounter Is Nothing Then
                                responseCounter.UpdateText(oSlide.PowerPointSlide, ResponseCount, ParticipantCount, ExpectedParticipantCount)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub g_oPipeClient_ServerConnected() Handles g_oPipeClient.ServerConnected
        ' ServerFound is set before the settings request and cleared if the request fails, so
        ' Initialize keeps waiting until the settings arrive. RequestSettings can block for about
        ' 20 seconds.
        ServerFound = True
        If Not RequestSettings() Then
            ServerFound = False
        Else
            If Not g_oTPRibbon Is Nothing Then
                g_oTPRibbon.Invalidate()
            End If
        End If
    End Sub

    Friend Sub ShowConditionalBranching()
        Dim form As frmBranchingRules = New frmBranchingRules
        form.ShowDialog()
    End Sub

    Public Sub CreateNewParticipantList()
        ' The reset runs only when the session has data and the list type is "anonymous", in any case.
        ' Cancelling, or a reset that is not confirmed, stops before the list dialog opens.
        If HasData AndAlso String.Equals(ParticpantListType, "anonymous", StringComparison.OrdinalIgnoreCase) Then
            Dim rtn As DialogResult = CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.AnonymousPollingResetWarning, MsgBoxStyle.OkCancel, "", Nothing, My.Resources.Localization.ResetText)
            If rtn = DialogResult.Cancel Then
                Exit Sub
            End If
            If Not ResetSession() Then
                Exit Sub
            End If
        End If
        ' The participant-list dialog's reply goes to UpdateCourses; a Nothing reply, or one with
        ' no list type, starts the course retry timer.
        UpdateCourses(frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(Messages.ClientMessages.ParticipantList), True))
    End Sub

    Private Sub SettingApplyAll(ByVal sSetting As String, ByVal sValue As String)
        Dim s As ITPSlide
        For i As Integer = 1 To PPApp.ActivePresentation.Slides.Count
            ' Slides tagged IsReadOnly=TRUE are skipped; a missing tag reads as empty and the
            ' slide is processed.
            If PPApp.ActivePresentation.Slides(i).Tags("IsReadOnly").ToUpper <> "TRUE" Then
                s = TPSlides.LoadSlide(PPApp.ActivePresentation.Slides(i), False)
                If Not s Is Nothing Then
                    s.ApplySetting(sSetting, sValue)
                    ' The slide being edited is refreshed in the settings pane before it is saved,
                    ' so the pane shows the new value.
                    If s Is g_oCurrentEditTPSlide Then
                        questionSettingsPane.ShowTPSlide(g_oCurrentEditTPSlide)
                    End If
                    s.SaveSlide()
                End If
            End If
        Next
    End Sub

    Private Sub UpdateCoursesTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles UpdateCoursesTimer.Elapsed
        ' The timer is disabled first so it cannot fire again during the fetch; FetchCourseInfo
        ' and UpdateCourses re-enable it if the core is still not ready.
        UpdateCoursesTimer.Enabled = False
        FetchCourseInfo()
        RequestSettings()
    End Sub

    Public Sub StartOpenContentTimer()
        ' Created once with a 400 ms interval and the settings pane as sync object; because
        ' Elapsed disables it, each start opens content once.
        If OpenContentTimer Is Nothing Then
            OpenContentTimer = New Timer
            OpenContentTimer.SynchronizingObject = questionSettingsPane
            OpenContentTimer.Interval = 400
        End If
        OpenContentTimer.Start()
    End Sub

    Private Sub OpenContentTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles OpenContentTimer.Elapsed
        OpenContentTimer.Enabled = False
        OpenContent()
    End Sub
    Public Sub SetDefaultTheme(oPres As PowerPoint.Presentation)
    End Sub
    Public Sub OpenContent()
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Started OpenContent")
        LoadedContent = True
        If Not sContentFile Is Nothing AndAlso sContentFile <> "" Then
            ' The extension is taken from the last dot and lower-cased; for example, "list.TPQX"
            ' gives ".tpqx". Other extensions are ignored, but the file is still cleared.
            Dim sExt As String = LCase(sContentFile.Substring(sContentFile.LastIndexOf(".")))

            Select Case sExt
                Case ".pptx", ".pptm", ".ppt"
                    Try
                        ' Opens the file as editable, not untitled, and with a window; on versions
                        ' after 2010 the double-open guard flag is set.
                        PPApp.Presentations.Open(sContentFile, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue)
                        If PowerPointVersion > POWERPOINT2010 Then
                            preventDoublePresentationOpen = True
                        End If
                    Catch ex As Exception
                        TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception in OpenContent loading '" & sContentFile & "'", ex)
                    End Try
                Case ".tpqx"
                    ' A question-list import needs a presentation and an active window, so one is
                    ' created or activated before importing.
                    If PPApp.Presentations.Count = 0 Then PPApp.Presentations.Add(Microsoft.Office.Core.MsoTriState.msoTrue)
                    If PPApp.Windows.Count > 0 Then PPApp.Windows(1).Activate()
                    If PowerPointVersion > POWERPOINT2010 Then
                        preventDoublePresentationOpen = True
                    End If
                    frmImport.ImportQuestionList(sContentFile)
            End Select
            ' Cleared so a later call does not open the same file again.
            sContentFile = ""
        End If
        If bHasBackupData Then
            ' The flag is cleared before the request, so the backup dialog is requested only once
            ' even if showing it fails.
            bHasBackupData = False
            'ask the core to resend backup dialog
            Try
                frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(Messages.ClientMessages.BackupData), True)
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception in OpenContent loading BackupData", ex)
            End Try

        End If
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Ended OpenContent")
    End Sub

    Private Sub CTP_VisibleStateChange(ByVal CustomTaskPaneInst As Microsoft.Office.Core.CustomTaskPane)
        ' Refreshes the TaskPane ribbon control when a pane's visibility changes.
        g_oTPRibbon.InvalidateControl("TaskPane")
    End Sub

    ''' <summary>
    ''' Progress-form callback that resets either a given slide range or every slide of a
    ''' presentation. Launch hands this object to the progress form, which calls Process; Cancel
    ''' sets a flag that Process checks before each slide.
    ''' </summary>
    Public Class ResetSlidesTask : Implements CYVIRO.frmProgress.ProgressCallback
        Private _presentation As PowerPoint.Presentation
        Private _slides As PowerPoint.SlideRange
        Private _cancel As Boolean = False

        Public Event UpdateProgressText(ByVal sText As String) Implements CYVIRO.frmProgress.ProgressCallback.UpdateProgressText
        Public Event UpdateProgress(ByVal value As Integer) Implements CYVIRO.frmProgress.ProgressCallback.UpdateProgress


        Public ReadOnly Property WasCanceled() As Boolean
            Get
                Return _cancel
            End Get
        End Property

        Public Sub New(ByVal presentation As PowerPoint.Presentation, Optional ByVal slides As PowerPoint.SlideRange = Nothing)
            _presentation = presentation
            _slides = slides
        End Sub
        Public Sub Cancel() Implements CYVIRO.frmProgress.ProgressCallback.Cancel
            _cancel = True
        End Sub

        Private ReadOnly Property SlideCount As Integer
            Get
                ' The range, when given, takes priority over the whole presentation for both the
                ' count and the indexer.
                If _slides IsNot Nothing Then
                    Return _slides.Count
                Else
                    Return _presentation.Slides.Count
                End If
            End Get
        End Property

        ''' <summary>
        ''' 1-based, matching both SlideRange and Slides; Process uses it for indexes 1 to
        ''' SlideCount.
        ''' </summary>
        Default Public ReadOnly Property Slide(ByVal index As Integer) As PowerPoint.Slide
            Get
                If _slides IsNot Nothing Then
                    Return _slides(index)
                Else
                    Return _presentation.Slides(index)
                End If
            End Get
        End Property

        Public Sub Process() Implements CYVIRO.frmProgress.ProgressCallback.Process
            Dim s As ITPSlide
            For i As Integer = 1 To SlideCount
                If _cancel Then
                    Exit For
                End If
                ' The percentage is computed in floating point and converted on the event call;
                ' for example, slide 2 of 3 gives 66.67, passed as 67.
                RaiseEvent UpdateProgress(i / SlideCount * 100)
                RaiseEvent UpdateProgressText(DisplayString(My.Resources.Localization.ResettingSlideX, CStr(i), CStr(SlideCount)))
                System.Windows.Forms.Application.DoEvents()
                ' Slides that do not load as add-in slides return Nothing and are skipped.
                s = TPSlides.LoadSlide(Slide(i), False)
                If s IsNot Nothing Then
                    Try
                        s.ResetSlide()
                    Catch ex1 As System.Runtime.InteropServices.COMException
                        ' This one COM error code sets the cancel flag, ending the loop at the
                        ' next slide. Any other failure is ignored so the remaining slides are
                        ' still reset.
                        If ex1.ErrorCode = -2147418111 Then
                            _cancel = True
                        End If
                    Catch ex2 As Exception
                        ' Something wrong with the file/reset - just keep going so others get reset
                    End Try

                End If
            Next
        End Sub

        Public Sub Launch()
            ' The bar and start text use the active presentation's slide count. The form is closed
            ' only if it is still undisposed, and a notice is shown when the run was cancelled.
            Dim oForm As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm
            oForm.TopMost = False
            oForm.SetPBarStyle(System.Windows.Forms.ProgressBarStyle.Blocks)
            oForm.SetPBarMinMax(0, PPApp.ActivePresentation.Slides.Count)
            oForm.ProgressProcess = Me
            oForm.StartProgressModal(DisplayString(My.Resources.Localization.ResettingSlideX, CStr(1), CStr(PPApp.ActivePresentation.Slides.Count)), False)
            If Not oForm.IsDisposed Then
                oForm.Close()
            End If
            If _cancel Then
                'tell the user that they canceled the reset using OK button
                CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.ResetCanceledWarning, My.Application.Info.ProductName), MsgBoxStyle.OkOnly, My.Resources.Localization.ResetCanceledTitle, Nothing, "OK")
            End If

        End Sub

    End Class
End Module
