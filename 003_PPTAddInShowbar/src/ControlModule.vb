' Runs the host side of a named-pipe link with a slide-show client. It takes client messages,
' polls questions on response devices, and answers with results, course lists, settings and
' status. The pipe event handler queues incoming messages, and ProcessMessage handles them one at
' a time; its cases call the polling, participant-list, session and timer helpers further down.
' All of these share module-level state: the current TTSession, the map from each slide's repoll
' GUID to its latest polled question, chart and live-results flags set when a poll starts, and the
' countdown timer. A 10 ms periodic timer, started by InitTimer and stopped by TermTimer, sends
' throttled live results, status messages and M2M updates back over the pipe.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Timers
Imports System.Windows.Forms
Imports Turning.Repository
Imports Turning.TTNamedPipe
Imports Turning.TTNamedPipe.Messages
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTResponseSources.Settings
Imports Lorvonia.TTSessionLibrary
Imports TurningControls
Imports TTUserControls
Imports TTChart
Imports Lorvonia.TTCore
Imports MivoRia
Imports Lorvonia.TTSessionLibrary.TTEvents
Imports TTParticipantEditor
Imports CYVIRO
Imports TTResponseGrids
Imports TTMessage = Turning.TTNamedPipe.TTMessage

''' <summary>
''' Every member of a Module is shared process-wide. Assigning a new object to one of the WithEvents
''' fields below detaches the Handles methods from the old object and attaches them to the new one,
''' so handlers keep following whatever object the field holds.
''' </summary>
Module ControlModule

#Region "Declarations"

    Public Const TTECHLLCNAME As String = "AlvaTra, LLC"
    Public Const TTECHNAME As String = "AlvaTra"
    Public Const RTLHTMLTAG As String = " dir=""rtl"""
    ''' <summary>
    ''' Response source used for starting and ending polls, charting results on devices, review
    ''' state and receiver channels. IsPolling treats Nothing as not polling; most other members
    ''' here read it without a check.
    ''' </summary>
    Public WithEvents g_oResponseSource As TTResponseSource
    ''' <summary>
    ''' Settings object whose PW_PropertyChanged, ShortcutKeyChanged, ApplyAll and PropertyChanged
    ''' events are handled in this module, and whose values steer grids, divisors and showbar
    ''' behaviour.
    ''' </summary>
    Public WithEvents g_oSettings As iTTTPSettings
    ''' <summary>
    ''' Pipe endpoint for all traffic with the client. Its ReceivedMessage, Focus and LostClient
    ''' events drive this module. Replies reuse the incoming message ID so that a client waiting on
    ''' that ID can match them.
    ''' </summary>
    Public WithEvents g_oPipeServer As Turning.TTNamedPipe.TTPipeServer
    ''' <summary>
    ''' Created by InitTimer and set to Nothing by TermTimer; the Elapsed handler checks for Nothing
    ''' before touching it.
    ''' </summary>
    Private WithEvents tmrPeriodic As Timers.Timer
    Public m_CourseInfo As TTCourseInfo
    Friend m_QuestionPath As String
    ''' <summary>
    ''' Directory that sessions are unpacked into; CreateSession points new sessions at it and
    ''' ContinueSession loads saved sessions into it.
    ''' </summary>
    Friend m_WorkingSessionPath As String
    Public m_Auto As Boolean
    Public m_Anonymous As Boolean
    ''' <summary>
    ''' Presentation paths taken from the client's Files field, split on CR LF, and set before a
    ''' save, reset, continue or close is processed.
    ''' </summary>
    Friend m_oPresentations As String() = Nothing
    ''' <summary>
    ''' Set by PollWager. ResponseCount reads its WagerCount while wager polling, and also while it
    ''' is set and no ordinary poll is running.
    ''' </summary>
    Friend m_oActiveWager As WagerHandler = Nothing
    ''' <summary>
    ''' Slide index last reported by the client. SendPresenterCommand copies it into m_iRepollIndex
    ''' on a repoll so that PollQuestion can tell a repoll from a first poll of a slide.
    ''' </summary>
    Public m_iSlideIndex As Integer = 0
    ''' <summary>
    ''' Zero unless a repoll was requested; PollQuestion resets it to zero whenever the polled slide
    ''' index differs from it.
    ''' </summary>
    Public m_iRepollIndex As Integer = 0
    ''' <summary>
    ''' Latches once a team reaches the racing threshold, so the winner announcement goes out only
    ''' once; ResetSession clears it.
    ''' </summary>
    Private m_bMetThreshold As Boolean = False
    Public m_oResultsManagerProcess As Process
    Public WithEvents m_oSession As TTSession
    Public m_ofrmMain As frmShowbar
    Public m_ofrmConnectionInfo As frmConnectionInfo
    Public m_ofrmAnonymousQuestion As frmAnonymousQuestion
    Public m_ofrmDataSlicing As frmDataSlicing
    Public m_bCountdownPreviouslyViewed As Boolean = False
    ''' <summary>
    ''' ANSI entry point of the shell file operation. The structure is passed by reference so the
    ''' shell can write back fields such as fAnyOperationsAborted.
    ''' </summary>
    Private Declare Function SHFileOperation Lib "shell32.dll" Alias _
                                                   "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) _
                                                   As Integer
    ''' <summary>
    ''' Shell operation code and option flags: FO_DELETE goes in wFunc and the two flags are added
    ''' together into fFlags by Recycle.
    ''' </summary>
    Private Const FO_DELETE As Short = &H3
    Private Const FOF_ALLOWUNDO As Short = &H40
    Private Const FOF_NOCONFIRMATION As Short = &H10
    Public m_ofrmAuthenticate As frmAuthentication
    Public m_bQListDisplayed As Boolean = True
    Public m_oScreenshots As New Dictionary(Of String, MemoryStream)
    ''' <summary>
    ''' Maps a slide's repoll GUID to the GUID of the most recent question instance polled from that
    ''' slide. EndPolling and ContinueSession write it, FindQuestionByLastRepoll reads it, and
    ''' ResetSession clears it.
    ''' </summary>
    Private m_oLastPollingInstance As New SortedList(Of Guid, Guid)
    Public Const MAX_FILEPATH_LENGTH As Integer = 255
    Public Const MAX_POWERPOINT_FILE_SIZE As Integer = 104857600
    Private oProcess As Process

#End Region

    ''' <summary>
    ''' String form of the displayed slide's GUID, empty on plain slides. EndPolling skips the
    ''' instance map while it is empty.
    ''' </summary>
    Public DisplayedSlideId As String = ""
    ''' <summary>
    ''' Question whose counts and results the status reads. EndPolling sets it to the question just
    ''' closed, and slide changes set it to the slide's latest instance or to Nothing.
    ''' </summary>
    Public DisplayedQuestion As TTQuestion = Nothing
    Private oListOfPolledSlides

    ''' <summary>
    ''' Set by CheckResponseCountForAutoClosePolling on each response change, and cleared by the
    ''' periodic timer after it sends live results.
    ''' </summary>
    Private bResponsesChanged As Boolean = False
    Public TPSlideType As eTPSlideType

    ''' <summary>
    ''' Turned on by Client_SetLiveResults and off by EndPolling; LiveResults also requires a
    ''' current question.
    ''' </summary>
    Private _LiveResults As Boolean = False
    ''' <summary>
    ''' Minimum gap in milliseconds between live-result sends: 1000 for single response, 2000 for
    ''' hot spot and 5000 for other types, chosen when live results are enabled.
    ''' </summary>
    Private _LiveResultsTime As Integer = 1000
    ''' <summary>
    ''' Question being polled through Client_PollM2M. The periodic timer sends its results each time
    ''' its HighestPeriod advances, and EndPolling clears it.
    ''' </summary>
    Private oM2M As M2MQuestion = Nothing
    ''' <summary>
    ''' Zero means no response counter is in use; otherwise it is the participant count that status
    ''' messages and speech compare responses against. It is kept at zero for auto and anonymous
    ''' lists.
    ''' </summary>
    Private _ExpectedParticipantCount As Integer = 0
    ''' <summary>
    ''' Set when the client announces it is closing; ClosingStart records when that message arrived.
    ''' </summary>
    Private bInClosing As Boolean = False
    Public ClosingStart As DateTime = Nothing
    ''' <summary>
    ''' Participants chosen by the last DataSliced call; results for the displayed slide are
    ''' recomputed over only these.
    ''' </summary>
    Private _DemoList As List(Of TTParticipant) = Nothing
    ''' <summary>
    ''' Handshake between TermTimer and the timer handler: TermTimer sets it, and the handler clears
    ''' it and skips restarting the timer.
    ''' </summary>
    Private _KillTimer As Boolean = False

    ''' <summary>
    ''' Statistics the current poll asked for. PollQuestion resets and sets them, and
    ''' BuildStatusSpeech reads them once polling has ended.
    ''' </summary>
    Private _usingMean As Boolean = False
    Private _usingMedian As Boolean = False
    Private _usingStandardDeviation As Boolean = False
    Private _usingVariance As Boolean = False
    ''' <summary>
    ''' Seconds reported by the client's own countdown, or -1 when there is none; reset to -1 at the
    ''' start of each poll.
    ''' </summary>
    Private _powerpointCountdownTime As Integer = -1

    '****************************************************************************
#Region "Enums"

    ''' <summary>
    ''' Slide kinds as numbered in the client's SlideType value. The codes fall in bands: 0 for a
    ''' plain slide, the 100s for question slides, the 300s and 400s for wager, ranking and
    ''' assignment slides, the 1000s to 1200s for comparison, chart, leaderboard and racing slides,
    ''' and the 2000s for channel and device slides.
    ''' </summary>
    Public Enum eTPSlideType As Long
        PowerPointSlide = 0
        MultiChoiceSlide = 101
        ShortAnswerSlide = 102
        NumericSlide = 103
        EssaySlide = 104
        M2MSlide = 105
        TrueFalse = 106
        WordCloudSlideV2 = 109
        HotSpot = 110
        WagerSlide = 301
        RankingDataSlide = 302
        GroupAssignmentSlide = 401
        TeamAssignmentSlide = 402
        PriorityRankingSlide = 403
        DemographicComparisonSlide = 1002
        ComparativeLinkSlide = 1003
        RankingChartSlide = 1004
        WordCloudSlide = 1050
        TeamLeaderboardSlide = 1101
        ParticipantLeaderboardSlide = 1102
        TeamMVPSlide = 1103
        FastestResponderSlide = 1104
        RacingSlide = 1201
        TeamWinnerSlide = 1202
        RFChannelSlide = 2001
        ResponseWareSlide = 2002
    End Enum

#End Region
    '****************************************************************************

    Private Structure SHFILEOPSTRUCT
        ''' <summary>
        ''' Passed by reference to SHFileOperationA with fields in declaration order, so their order
        ''' and sizes must match the native structure. wFunc selects the operation, pFrom and pTo
        ''' hold null-terminated path lists, and fFlags holds the options.
        ''' </summary>
        Dim hwnd As Integer
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Short
        Dim fAnyOperationsAborted As Boolean
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As String
    End Structure

    ''' <summary>
    ''' Exposes bInClosing, which Client_ClosePowerPoint sets when the client begins closing.
    ''' </summary>
    Public Property InClosing() As Boolean
        Get
            Return bInClosing
        End Get
        Set(ByVal value As Boolean)
            bInClosing = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when the caller may drop the current session. Author-only accounts return True
    ''' at once. A dirty session returns True after an automatic or user-confirmed save, or after
    ''' the user declines to save. A clean session also returns True. False means the save failed or
    ''' the user cancelled, and the caller must keep the session. bSupressCancel is passed to both
    ''' the prompt and SaveSession.
    ''' </summary>
    Function CheckDirtySave(Optional bSupressCancel As Boolean = False) As Boolean
        ' Author-only accounts skip both saving and the cleanup of the active session path.
        If Repository.UserAccount.AuthorOnly = True Then
            Return True
        End If

        TTLog.LogMessage(TTLog.LogEventType.Method)

        If (m_oSession.IsDirty = True) Then

            ' With auto-save on, no prompt is shown. A session that has never been saved gets a
            ' default, time-based name in the session directory.
            If (g_oSettings.AutoSaveSessions = True) Then
                If (m_oSession.FileName = "") Then
                    m_oSession.FileName = Repository.SessionDirectory _
                      & Repository.DefaultSessionName(Now)

                    ' Finds the first unused file name. When Name.tpzx exists it tries
                    ' Name_2.tpzx, then Name_3.tpzx and so on, because iIndex is incremented
                    ' before the first suffix is built.
                    Dim sTail As String = ".tpzx"
                    Dim iIndex As Integer = 1
                    While IO.File.Exists(m_oSession.FileName & sTail)
                        iIndex = iIndex + 1
                        sTail = "_" & CStr(iIndex) & ".tpzx"
                    End While
                    m_oSession.FileName = m_oSession.FileName & sTail
                End If

                ' The active session path is cleaned only after a successful save; a failed save
                ' returns False and leaves those files in place.
                If (SaveSession(False, bSupressCancel,
                                True, False)) Then
                    CleanWorkingDirectory()
                    Return True
                Else
                    Return False
                End If

            Else
                ' Without auto-save the user picks Yes to save in place, No to discard, or Cancel
                ' to abort, centred over the presentation window.
                Dim ofrmPrompt As New TTUserControls.frmUnsavedSession
                CenterToPowerPoint(ofrmPrompt)
                ofrmPrompt.Text = My.Application.Info.ProductName
                ofrmPrompt.SupressCancel = bSupressCancel

                Select Case ofrmPrompt.ShowDialog

                    'If the user wants to save, save the file in its 
                    'original location

                    Case Windows.Forms.DialogResult.Yes
                        If SaveSession(False, bSupressCancel,
                                       False, False) = False Then
                            frmTPActivity.ShowForm()
                            Return False
                        End If
                    Case Windows.Forms.DialogResult.No
                        ' Declining to save still writes a backup copy when BackupSessions is on,
                        ' then falls through to the cleanup below.
                        If g_oSettings.BackupSessions = True Then
                            TurningFileIO.SaveBackupSessionFile(m_oSession)
                        End If
                    Case Windows.Forms.DialogResult.Cancel
                        'The user cancelled the operation
                        frmTPActivity.ShowForm()

                        Return False
                End Select
            End If
        End If

        ' Reached for a clean session or a declined save; both end by clearing the active session
        ' path.
        CleanWorkingDirectory()
        Return True

    End Function

    ''' <summary>
    ''' Applies a demographic filter. It stores the participant list, recomputes the results of the
    ''' displayed slide's latest instance over just those participants, sends them to the
    ''' presenter-ware client and shows them on the main form from the first page. Any error is
    ''' swallowed and nothing is sent. This includes an empty DisplayedSlideId, which the Guid
    ''' constructor rejects.
    ''' </summary>
    Public Sub DataSliced(ByVal oList As List(Of TTParticipant))
        _DemoList = oList
        Try
            ' The displayed slide's GUID is resolved to its latest polled instance, so slicing
            ' always targets the most recent poll of that slide.
            Dim oQuestion As TTQuestion = FindQuestionByLastRepoll(New Guid(DisplayedSlideId))
            If oQuestion IsNot Nothing Then
                ' Passing the list limits the tally to those participants; _DemoList keeps that
                ' list after this call returns.
                Dim oResults As TTResults = oQuestion.GetResults(_DemoList)
                If oResults IsNot Nothing Then
                    Dim oMsg As TTMessage = g_oPipeServer.CreateMessage(ServerMessages.Slide_PresenterWareResults)
                    oMsg.Value("Results") = oResults.Save

                    g_oPipeServer.SendMessage(oMsg)
                    m_ofrmMain.SetPagedResults(oQuestion, oResults, 0)
                End If

            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Deletes files under the active session path. CheckDirtySave calls it on every True result
    ''' except the author-only one.
    ''' </summary>
    Private Sub CleanWorkingDirectory()
        TPFileHandler.TPFileCheck.DeleteFiles(Repository.ActiveSessionPath, "", True, True)
    End Sub

    ''' <summary>
    ''' Starts a fresh session, but only after CheckDirtySave agrees; on a cancel or failed save it
    ''' returns False and changes nothing. Order matters: analytics close the old session and the
    ''' response source resets before CreateSession replaces m_oSession. Only afterwards are the
    ''' monitor, the messaging bridge and the response display bridge given the new session.
    ''' </summary>
    Function ResetSession() As Boolean
        If Not CheckDirtySave() Then Return False
        Analytics.EndPollingSession(m_oSession)
        g_oResponseSource.ResetSession()
        CreateSession()
        m_bMetThreshold = False
        If m_frmPMonitor IsNot Nothing AndAlso Not m_frmPMonitor.IsDisposed Then
            m_frmPMonitor.UpdateGrids()
        End If
        ' Clears the repoll-to-instance map, because its question GUIDs belong to the discarded
        ' session.
        m_oLastPollingInstance.Clear()
        m_ofrmMain.tsbMessageWindow.Image = My.Resources.WithoutFeedback
        messagingBridge.ResetSession(m_oSession)
        responseDisplayBridge.SetSession(m_oSession)

        Return True

    End Function
    ''' <summary>
    ''' Builds an empty session in the working path and applies the list mode held in m_oPListType.
    ''' Any other value leaves the new session's default list. The working folder is emptied last,
    ''' after the grid has loaded the participants.
    ''' </summary>
    Public Sub CreateSession()
        m_oSession = New TTSession(TTSessionType.DraleZa)
        m_oSession.WorkingDirectory = m_WorkingSessionPath

        ' m_oPListType holds auto, anonymous or plist; plist applies m_oParticipantList to the new
        ' session.
        Select Case m_oPListType
            Case "auto"
                m_oSession.MakeAutoList()
            Case "anonymous"
                m_oSession.MakeAnonymous()
            Case "plist"
                m_oSession.ApplyParticipantList(m_oParticipantList, Nothing, False)
        End Select

        m_oSession.SessionType = TTSessionType.DraleZa
        m_oSession.ProductName = My.Application.Info.ProductName
        m_oSession.ProductVersion = Application.ProductVersion
        m_oGrid.LoadParticipants(m_oSession.ParticipantList)
        TTDirectory.ClearFolder(m_oSession.WorkingDirectory)
    End Sub

    ''' <summary>
    ''' Lets the user pick a participant list file. It returns the result of
    ''' OpenParticipantListFile, or False on cancel; after a True result, m_oParticipantList holds
    ''' the loaded list.
    ''' </summary>
    Private Function BrowseParticipantList() As Boolean
        Dim dlg As New OpenFileDialog()
        dlg.Filter = Repository.PListFilter
        If (dlg.ShowDialog(frmTPActivity.Instance) =
           DialogResult.OK) Then
            Return OpenParticipantListFile(dlg.FileName)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Pushes the session's list to the devices, the participant monitor and the grid. Auto and
    ''' anonymous sessions give the devices Nothing instead of a list. Any other list also sets
    ''' m_oPListType to plist, so a later CreateSession reapplies it.
    ''' </summary>
    Public Sub UpdateParticipantList()
        If m_oSession.IsAnonymous = True OrElse
           m_oSession.IsAutoList = True Then
            ResponseDevices.SetParticipantList(Nothing)
        Else
            m_oPListType = "plist"
            ResponseDevices.SetParticipantList(m_oSession.ParticipantList)
        End If
        If m_frmPMonitor IsNot Nothing AndAlso Not m_frmPMonitor.IsDisposed Then
            m_frmPMonitor.UpdateGrids()
        End If
        m_oGrid.LoadParticipants(m_oSession.ParticipantList)
    End Sub

    ''' <summary>
    ''' Remember the last .tplx file opened, its list name and its GUID string. BuildCourseList
    ''' offers that file as an option, ChangeParticipantList reopens it when that GUID is chosen,
    ''' and ShowRealTimeRegistration writes registrations back to it. Client_ClosePowerPoint clears
    ''' all three.
    ''' </summary>
    Private _LastParticipantListFile As String = ""
    Private _LastParticipantListName As String = ""
    Private _LastParticipantListType As String = ""

    ''' <summary>
    ''' Applies the list the client selected, passed in oMsg id. The id is checked in this order:
    ''' auto, anonymous, browse, the continued session's list GUID, the last opened file's GUID,
    ''' then a repository course GUID. A cancelled browse, a failed reopen or an unknown course
    ''' returns early without notifying the bridges. Any exception is swallowed after pumping
    ''' messages.
    ''' </summary>
    Public Sub ChangeParticipantList(ByVal oMsg As TTMessage)

        Try
            Dim ParticipantList As TTCourseInfo
            Dim sMode As String = oMsg.Value("id")
            Select Case sMode
                Case "auto"
                    m_oSession.MakeAutoList()
                    m_oPListType = "auto"
                Case "anonymous"
                    m_oSession.MakeAnonymous()
                    m_oPListType = "anonymous"
                Case "browse" ' Browse
                    If BrowseParticipantList() Then
                        m_oSession.ApplyParticipantList(m_oParticipantList, Nothing, False)
                    Else
                        Return
                    End If
                Case Else
                    ' A copy of the continued session's list is applied, so _continuedSessionPList
                    ' itself is never handed to the session and stays available as an option.
                    If _continuedSessionPList IsNot Nothing AndAlso
                    oMsg.Value("id") = ShowGUID(_continuedSessionPList.GUID) Then
                        m_oSession.ApplyParticipantList(_continuedSessionPList.MakeCopy(True), Nothing, False)
                    ElseIf oMsg.Value("id") = _LastParticipantListType Then
                        If OpenParticipantListFile(_LastParticipantListFile) Then
                            m_oSession.ApplyParticipantList(m_oParticipantList, Nothing, False)
                        Else
                            Return
                        End If
                    Else
                        ' Any other id is parsed as a course GUID. A malformed id makes the Guid
                        ' constructor throw, which ends in the Catch below.
                        ParticipantList = Repository.FindCourse(New Guid(oMsg.Value("id")))
                        If ParticipantList Is Nothing Then
                            TTMsgBox.ShowForm(My.Resources.Localization.PListNotLocated, MsgBoxStyle.OkOnly, _
                                                   My.Resources.Localization.ErrorTitle, Nothing, "OK")
                            Return
                        End If
                        ' The course's master list is copied, kept in m_oParticipantList and then
                        ' applied, matching what CreateSession would reapply for plist mode.
                        m_oParticipantList = ParticipantList.OpenCourse.MasterList.MakeCopy(True)
                        m_oSession.ApplyParticipantList(m_oParticipantList, Nothing, False)
                    End If
            End Select
            ' Runs for every path that reaches here, so the devices, monitor, grid, messaging and
            ' response display all see the new list.
            UpdateParticipantList()
            If messagingBridge IsNot Nothing Then
                messagingBridge.ChangeParticipantList(m_oSession.ParticipantList)
            End If
            responseDisplayBridge.SetSession(m_oSession)

        Catch ex As Exception
            Application.DoEvents()
        End Try

    End Sub
    ''' <summary>
    ''' Loads a participant list file into m_oParticipantList and remembers it as the last opened
    ''' file. The file is first read whole with a StreamReader, so an unreadable file produces a
    ''' load-failure message box. Only names ending in .tplx, compared case-sensitively, are loaded;
    ''' anything else returns False. A load failure shows a corrupt-file message unless a password
    ''' was needed, then rethrows.
    ''' </summary>
    Private Function OpenParticipantListFile(ByVal sFile As String) As Boolean
        Dim ParticipantList As New TTParticipantList
        Dim fileContent As String = ""
        Dim sr As StreamReader = Nothing
        Try
            sr = New StreamReader(sFile)
            fileContent = fileContent & sr.ReadToEnd()
        Catch ex As Exception
            TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.LoadPListFailed, ex.Message), _
                                   MsgBoxStyle.OkOnly, _
                                   My.Resources.Localization.ErrorTitle, Nothing, "OK")
        Finally
            ' Closes the reader whether or not reading threw.
            If IsNothing(sr) = False Then
                sr.Close()
            End If
        End Try

        If sFile.EndsWith(".tplx") Then
            Dim bNeedPW As Boolean = False
            Try
                ' Load new list.
                Dim oNewList As TTParticipantList = _
                    TurningFileIO.LoadParticipantListFile(sFile,
                                                          bNeedPW)
                m_oParticipantList = oNewList
                ' Duplicate device registrations are stripped from the loaded list. The removed
                ' entries, grouped under string keys, are reported through Repository only when
                ' there were any.
                Dim oSortedList As SortedList(Of String, List(Of TTParticipant)) = m_oParticipantList.RemoveDuplicateDeviceRegistrations()
                If oSortedList.Count > 0 Then
                    Repository.RaiseRemoveDuplicates(oSortedList)
                End If
                _LastParticipantListFile = sFile
                _LastParticipantListName = oNewList.Name
                ' The GUID string is the list's id in the client's option lists, which is how
                ' ChangeParticipantList recognises a reselection of this file.
                _LastParticipantListType = ShowGUID(oNewList.GUID)

                Return True
            Catch ex As Exception
                If (bNeedPW = False) Then
                    TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.CorruptPlistMessage, My.Application.Info.ProductName), _
                                      MsgBoxStyle.OkOnly, "", Nothing, "OK")
                End If
                ' Rethrows after the message, so callers such as ChangeParticipantList end up in
                ' their own Catch.
                Throw ex
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' Participant list copied from a session loaded by ContinueSession, minus unassigned
    ''' participants; Nothing when that session was auto or anonymous. BuildCourseList appends it as
    ''' an extra option.
    ''' </summary>
    Private _continuedSessionPList As TTParticipantList = Nothing

    ''' <summary>
    ''' Replaces the current session with one the user picks from disk, after CheckDirtySave; if
    ''' that check fails, Files is set empty and the current session stays. Presentation files found
    ''' in the working directory are moved to the presentations folder under free names. They are
    ''' returned CR LF separated in Files, together with the list type and name. Loading, list
    ''' bookkeeping and bridge updates share one Try whose Catch swallows errors.
    ''' </summary>
    Public Sub ContinueSession(ByVal oMsg As TTMessage)

        Dim oNewSession As TTSession = Nothing
        Dim dlg As New OpenFileDialog()
        Dim sPresentations As String = ""

        Try

            If (CheckDirtySave() = False) Then
                oMsg.Value("Files") = ""
                Return
            End If

            dlg.Filter = Repository.SessionFilter
            If (dlg.ShowDialog(frmTPActivity.Instance) =
               DialogResult.OK) Then
                ' LoadSessionFile unpacks into m_WorkingSessionPath. The presentation scan below
                ' lists the current session's WorkingDirectory, which CreateSession sets to that
                ' path.
                oNewSession = TurningFileIO.LoadSessionFile(dlg.FileName, m_WorkingSessionPath)
                If oNewSession Is Nothing Then
                    oNewSession = Nothing
                Else
                    If oNewSession.SessionType = TTSessionType.TorleVia Then
                        oNewSession = Nothing
                        TTMsgBox.ShowForm(My.Resources.Localization.SelfPacedNotLoadedMessage, MsgBoxStyle.OkOnly, "", Nothing, "OK")
                    End If
                    ' Copy over associated pptx files to the working directory
                    Dim TPPPTFiles() As String = IO.Directory.GetFiles(m_oSession.WorkingDirectory)
                    Dim strFile As String
                    Dim presentationFile As String
                    For Each strFile In TPPPTFiles
                        ' The extension is taken from the last dot and lower-cased, so .PPTX
                        ' matches too; .pptx, .pptm and .ppt files are moved.
                        Dim ext As String = LCase(strFile.Substring(strFile.LastIndexOf(".")))
                        If ext = ".pptx" OrElse ext = ".pptm" OrElse ext = ".ppt" Then
                            If Not Directory.Exists(Repository.PresentationsPath) Then
                                Directory.CreateDirectory(Repository.PresentationsPath)
                            End If
                            presentationFile = Repository.PresentationsPath & strFile.Substring(strFile.LastIndexOf("\") + 1)
                            Try
                                ' FreeFileName picks a name that does not clash in the
                                ' presentations folder. A failed move skips that file and leaves
                                ' it out of the Files list.
                                presentationFile = TTDirectory.FreeFileName(presentationFile)
                                IO.File.Move(strFile, presentationFile)
                                sPresentations = sPresentations & presentationFile & vbCrLf
                            Catch
                                ' continue to next file
                            End Try
                        End If
                    Next
                    oMsg.Value("Files") = sPresentations
                    ' The message fields, m_oPListType and _continuedSessionPList follow the
                    ' loaded session's list mode, so a later CreateSession or
                    ' ChangeParticipantList reapplies the same mode.
                    If oNewSession.IsAnonymous = True Then
                        oMsg.Value("participantlisttype") = "anonymous"
                        oMsg.Value("participantlist") = My.Resources.Localization.Anonymous
                        m_oPListType = "anonymous"
                        _continuedSessionPList = Nothing
                    ElseIf oNewSession.IsAutoList Then
                        oMsg.Value("participantlisttype") = "auto"
                        oMsg.Value("participantlist") = My.Resources.Localization._Auto
                        m_oPListType = "auto"
                        _continuedSessionPList = Nothing
                    Else
                        oMsg.Value("participantlisttype") = ShowGUID(oNewSession.ParticipantList.GUID())
                        oMsg.Value("participantlist") = oNewSession.ParticipantList.Name
                        m_oPListType = "plist"
                        ' For a roster list, the stored copy drops unassigned participants and
                        ' also becomes m_oParticipantList.
                        _continuedSessionPList = oNewSession.ParticipantList.MakeCopy(True)
                        _continuedSessionPList.StripUnassignedParticipants()
                        m_oParticipantList = _continuedSessionPList
                    End If
                End If
            Else
                oNewSession = Nothing

            End If

            ' The switch happens only here, after all file handling: analytics end for the old
            ' session, the response source resets, and the analytics session is marked as
            ' continued.
            If oNewSession IsNot Nothing Then
                Analytics.EndPollingSession(m_oSession)
                g_oResponseSource.ResetSession()
                Analytics.PollingSession.continued = True
                m_oSession = oNewSession
                ' Rebuilds the repoll map from the loaded questions in order, so for a slide
                ' polled several times the last instance in Questions wins. Entries already in the
                ' map are kept unless overwritten.
                For Each oQuestion As TTQuestion In m_oSession.Questions
                    If m_oLastPollingInstance.ContainsKey(oQuestion.RepollGUID) = False Then
                        m_oLastPollingInstance.Add(oQuestion.RepollGUID, Guid.Empty)
                    End If
                    m_oLastPollingInstance(oQuestion.RepollGUID) = oQuestion.GUID
                Next
                ' The session type is forced to DraleZa whatever the file held.
                m_oSession.SessionType = TTSessionType.DraleZa
                ' Simulated or real devices follow whether the loaded session was simulated.
                If m_oSession.Simulated() = True Then
                    ResponseDevices.UseSimulated = True
                Else
                    ResponseDevices.UseSimulated = False
                End If
                messagingBridge.ContinueSession(m_oSession)
                UpdateParticipantList()
                responseDisplayBridge.ContinueSession(m_oSession)
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Set by PollWager; it makes IsPolling ignore the installed polling object and makes
    ''' ResponseCount read wager counts.
    ''' </summary>
    Public Property IsWagerPolling() As Boolean = False

    ''' <summary>
    ''' Picks the count source in priority order: the active wager while wager polling, or while a
    ''' wager exists and nothing polls; then the displayed question; then the session's current
    ''' question; otherwise zero.
    ''' </summary>
    Public ReadOnly Property ResponseCount() As Integer
        Get
            If IsWagerPolling = True Then
                Return m_oActiveWager.WagerCount
            ElseIf Not (m_oActiveWager Is Nothing) AndAlso IsPolling = False Then
                Return m_oActiveWager.WagerCount
            ElseIf m_oSession Is Nothing Then
                Return 0
            ElseIf DisplayedQuestion IsNot Nothing Then
                Return DisplayedQuestion.ResponseCount
            ElseIf m_oSession.CurrentQuestion IsNot Nothing Then
                Return m_oSession.CurrentQuestion.ResponseCount
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Edge-triggered check. The static counter remembers the feedback count last seen, so only a
    ''' read that finds the count increased can return True. Even then it returns True only when the
    ''' messaging form is hidden, or neither has nor contains focus. For counts 2, 3, 3 across three
    ''' reads, only the second read can return True.
    ''' </summary>
    Public ReadOnly Property DisplayNewFeedback() As Boolean

        Get
            Static iFeedbackCount As Integer = 0

            If m_oSession Is Nothing Then Return False

            ' And binds tighter than OrElse, so the test is: hidden, OrElse (not focused And no
            ' focused child).
            If iFeedbackCount < m_oSession.UserSubmittedFeedbackCount Then
                iFeedbackCount = m_oSession.UserSubmittedFeedbackCount
                Return (messagingBridge.MessagingForm.Visible = False OrElse
                        messagingBridge.MessagingForm.Focused = False And
                        messagingBridge.MessagingForm.ContainsFocus = False)
            Else
                iFeedbackCount = m_oSession.UserSubmittedFeedbackCount
                Return False
            End If
        End Get

    End Property
    Public Property NewFeedbackDismissed() As Boolean = False

    ''' <summary>
    ''' False when there is no response source. Also False when a non-wager polling object, such as
    ''' the attendance or registration form, is installed. Otherwise the response source decides.
    ''' </summary>
    Public ReadOnly Property IsPolling() As Boolean
        Get
            If g_oResponseSource Is Nothing Then
                Return False
            End If

            If ResponseDevices.HasPollingObject And Not IsWagerPolling Then
                Return False
            End If

            Return g_oResponseSource.IsPolling()
        End Get
    End Property

    ''' <summary>
    ''' Milliseconds since the current question started, or 0 without a session or current question.
    ''' It reads Now, so it keeps growing after the question's EndTime is set.
    ''' </summary>
    Public ReadOnly Property PollingTime() As Double
        Get
            If m_oSession Is Nothing OrElse _
             m_oSession.CurrentQuestion Is Nothing Then
                Return 0
            End If

            Return (Now - m_oSession.CurrentQuestion.StartTime).TotalMilliseconds
        End Get
    End Property

    ''' <summary>
    ''' True only while a current question exists and Client_SetLiveResults has switched live
    ''' results on.
    ''' </summary>
    Public ReadOnly Property LiveResults() As Boolean
        Get
            If m_oSession Is Nothing Then Return False
            If m_oSession.CurrentQuestion Is Nothing Then Return False

            Return _LiveResults


        End Get
    End Property

    Public Property ActiveDemographic() As TTDemographic

    ''' <summary>
    ''' Repolling is allowed whenever IsPolling is False.
    ''' </summary>
    Public ReadOnly Property CanRepoll() As Boolean
        Get
            If (IsPolling() = True) Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Called when responses change. It marks results dirty for the live-results timer. When a
    ''' response counter is active, it also refreshes the expected count from the current
    ''' participant count, dropping it to zero if the list has become auto or anonymous.
    ''' </summary>
    Public Sub CheckResponseCountForAutoClosePolling()
        bResponsesChanged = True
        If _ExpectedParticipantCount > 0 Then
            If m_oSession.IsAutoList OrElse m_oSession.IsAnonymous Then
                _ExpectedParticipantCount = 0
            Else
                _ExpectedParticipantCount = m_oSession.ParticipantCount
            End If
        End If
    End Sub

#Region "Pipe Communication"

    ''' <summary>
    ''' Mirrors three presenter-ware settings onto the response source as they change. Property
    ''' names are matched case-insensitively, and values are converted with CBool and CInt, which
    ''' throw on malformed text.
    ''' </summary>
    Private Sub g_oSettings_PW_PropertyChanged(ByVal PropertyName As String, ByVal PropertyValue As String) _
    Handles g_oSettings.PW_PropertyChanged

        Select Case PropertyName.ToUpper
            Case "ENABLEIPADPRESENTER"
                g_oResponseSource.PresenterWare.AcceptData = CBool(PropertyValue)
            Case "IPADPRESENTERPORT"
                g_oResponseSource.PresenterWare.LocalPort = CInt(PropertyValue)
            Case "BONJOURNAME"
                g_oResponseSource.PresenterWare.BonjourName = PropertyValue
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the shortcut bindings whenever the shortcut settings change.
    ''' </summary>
    Private Sub ShortcutKeyChangedHandler() Handles g_oSettings.ShortcutKeyChanged
        SetupShortcuts()
    End Sub


#End Region

#Region "Timer Setup"

    ''' <summary>
    ''' Starts the 10 ms periodic timer. The synchronizing object makes Elapsed run on that object's
    ''' thread, so the handler can touch forms and the pipe directly.
    ''' </summary>
    Public Sub InitTimer(ByVal oSyncObject As System.ComponentModel.ISynchronizeInvoke)
        tmrPeriodic = New Timers.Timer(10)
        tmrPeriodic.SynchronizingObject = oSyncObject
        tmrPeriodic.Start()
    End Sub

    ''' <summary>
    ''' Stops the periodic timer cooperatively. It sets _KillTimer and pumps messages until the
    ''' Elapsed handler clears it, or for about one second at most, then stops and disposes the
    ''' timer. Pumping is needed because the handler runs through the synchronizing object, and a
    ''' blocking loop on that thread would keep it from running.
    ''' </summary>
    Public Sub TermTimer()
        Dim dStart As DateTime = Now

        _KillTimer = True
        Do While _KillTimer = True
            Application.DoEvents()

            System.Threading.Thread.Sleep(5)
            If (Now - dStart).TotalSeconds > 1 Then _KillTimer = False
        Loop
        tmrPeriodic.Stop()
        tmrPeriodic.Dispose()
        tmrPeriodic = Nothing
    End Sub

    Public Sub LoadLanguage()
        'Do Nothing
    End Sub
    ''' <summary>
    ''' Reapplies right-to-left layout to every open form. The open forms and their visibility are
    ''' copied first. All of them are hidden while RTLAlignForm runs, and each then gets back its
    ''' earlier visibility. The main form is realigned too, and the grid refreshes its text.
    ''' </summary>
    Public Sub ChangeLanguage()
        Dim iIndex As Integer
        Dim lOpenForms As New List(Of Form)
        Dim lVisibles As New List(Of Boolean)

        iIndex = 0
        Application.DoEvents()
        ' Copying into lists first means the later loops do not depend on Application.OpenForms
        ' while forms are hidden and realigned.
        While iIndex < Application.OpenForms.Count
            lOpenForms.Add(Application.OpenForms(iIndex))
            lVisibles.Add(Application.OpenForms(iIndex).Visible)
            iIndex = iIndex + 1
        End While
        For Each frmTemp As Form In lOpenForms
            frmTemp.Visible = False
        Next

        For Each frmTemp As Form In lOpenForms
            RTLAlignForm(frmTemp)
        Next

        RTLAlignForm(m_ofrmMain)
        Application.DoEvents()


        If Not m_oGrid Is Nothing Then
            m_oGrid.SetFormText()
        End If


        For iIndex = 0 To lOpenForms.Count - 1
            lOpenForms(iIndex).Visible = lVisibles(iIndex)
        Next


    End Sub

    Public Sub DisplaySettings(Optional ByVal RDFocus As Boolean = False)
    End Sub

#End Region

#Region "ppt file check support"
    ''' <summary>
    ''' Sends a file to the recycle bin through the shell. It tells the user and returns -1 when the
    ''' file does not exist, and returns 0 otherwise, even when the shell call fails, because its
    ''' return value and any exception are ignored. sPath is passed ByRef but is not changed.
    ''' </summary>
    Public Function Recycle(ByRef sPath As String) As Integer

        Dim FileOp As SHFILEOPSTRUCT

        If IO.File.Exists(sPath) = False Then
            TPMessageBox((My.Resources.Localization.CtlMod_CouldNotFind & " " & sPath & ".") & vbCrLf & _
                            My.Resources.Localization.CtlMod_VrfyPath, "", MessageBoxButtons.OK, _
                            MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
            Return -1
        Else
            FileOp.wFunc = FO_DELETE
            ' The shell expects path lists ended by two null characters. The explicit vbNullChar,
            ' plus the terminator added when the string is marshalled, supplies both.
            FileOp.pFrom = sPath & vbNullChar
            FileOp.pTo = vbNullChar
            ' FOF_ALLOWUNDO routes the delete to the recycle bin and FOF_NOCONFIRMATION suppresses
            ' the shell's prompt; &H40 + &H10 gives &H50.
            FileOp.fFlags = FOF_ALLOWUNDO + FOF_NOCONFIRMATION
            FileOp.lpszProgressTitle = DisplayString(My.Resources.Localization.CtlMod_2RcyclBin, sPath)
            Try
                SHFileOperation(FileOp)
            Catch ex As Exception
            End Try

            Return 0
        End If

    End Function
#End Region

#Region "Alerts and Info"

    ''' <summary>
    ''' Shows an exclamation box, titled with the product name when no title is given, and returns
    ''' the button pressed.
    ''' </summary>
    Function DisplayWarning(ByVal Prompt As String, _
       Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, _
       Optional ByVal Title As String = "") As DialogResult

        If String.IsNullOrEmpty(Title) Then Title = My.Application.Info.ProductName
        Return TPMessageBox(Prompt, Title, Buttons, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)

    End Function

    '******************************************************************************

    Function DisplayError(ByVal Prompt As String, _
                          Optional ByVal Details As String = "", _
       Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, _
       Optional ByVal Title As String = "") As DialogResult

        ' The details are appended after a blank line only when they are non-empty; otherwise this
        ' behaves like DisplayWarning with an error icon.
        If String.IsNullOrEmpty(Title) Then Title = My.Application.Info.ProductName
        Return TPMessageBox(Prompt & If(String.IsNullOrEmpty(Details), "", vbCrLf & vbCrLf & Details), Title, Buttons, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)

    End Function

    '******************************************************************************

    Function DisplayInfo(ByVal Prompt As String, _
        Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal Title As String = "") As DialogResult

        ' Same pattern with an information icon and the product name as the default title.
        If String.IsNullOrEmpty(Title) Then Title = My.Application.Info.ProductName
        Return TPMessageBox(Prompt, Title, Buttons, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)

    End Function

#End Region

#Region "Window Handling"
    ''' <summary>
    ''' Returns the handle of the last open form that can take focus, marking each such form TopMost
    ''' along the way except the response login form. With no such form it falls back to the
    ''' activity form's handle; -1 serves only as the not-found marker.
    ''' </summary>
    Private Function GetWindowHandle() As IntPtr
        Dim [iRet] As IntPtr = -1
        For n As Integer = 0 To Application.OpenForms.Count - 1
            If Application.OpenForms(n).CanFocus Then
                iRet = Application.OpenForms(n).Handle
                If Application.OpenForms(n).CanFocus AndAlso Not TypeOf Application.OpenForms(n) Is Lorvonia.TTResponseSources.frmResponseWareLogin Then
                    Application.OpenForms(n).TopMost = True
                End If
            End If
        Next

        If [iRet] = -1 Then
            iRet = frmTPActivity.GetHandle
        End If

        Return [iRet]
    End Function
#End Region

#Region "Pipe Handling"

    ''' <summary>
    ''' Answers the client's focus event with a TPShowbar_PPTFocus message carrying the handle from
    ''' GetWindowHandle.
    ''' </summary>
    Private Sub g_oPipeServer_Focus() Handles g_oPipeServer.Focus
        Dim hPowerpoint As IntPtr
        hPowerpoint = GetWindowHandle()

        Dim oMsg As TTMessage = g_oPipeServer.CreateMessage(ServerMessages.TPShowbar_PPTFocus)
        oMsg.Value("Handle") = hPowerpoint
        g_oPipeServer.SendMessage(oMsg)

    End Sub

    ''' <summary>
    ''' Closes the main form once the pipe client disconnects.
    ''' </summary>
    Private Sub g_oPipeServer_LostClient() Handles g_oPipeServer.LostClient
        TTLog.LogMessage(TTLog.LogEventType.Method)

        m_ofrmMain.Close()

    End Sub

    ''' <summary>
    ''' Builds the status snapshot the periodic timer sends every 500 ms. It carries device mode,
    ''' the author-only flag, the response source session id, receiver channels, IR presence, the
    ''' data and dirty flags, counts, list mode and polling state. For author-only accounts it first
    ''' forces simulated devices.
    ''' </summary>
    Private Function BuildStatusMessage() As TTMessage
        Dim oMsg As TTMessage

        oMsg = g_oPipeServer.CreateMessage(ServerMessages.Slide_StatusMsg)

        If Repository.UserAccount.AuthorOnly Then
            ResponseDevices.UseSimulated = True
        End If
        oMsg.Value("usingsimulated") = ResponseDevices.UseSimulated
        oMsg.Value("authoronly") = Repository.UserAccount.AuthorOnly
        oMsg.Value("responseware") = g_oResponseSource.SessionID

        'Generate the list of channel IDs
        Dim sChannels As String

        ' Channels are joined with a semicolon and space in receiver order: receivers on channels
        ' 12 and 40 give "12; 40", and no receivers give an empty string.
        If g_oResponseSource.ChannelManager.RFReceivers.Count > 0 Then
            sChannels = g_oResponseSource.ChannelManager.RFReceivers(0).Channel
            For n As Integer = 1 To g_oResponseSource.ChannelManager.RFReceivers.Count - 1
                sChannels &= "; " & CStr(g_oResponseSource.ChannelManager.RFReceivers(n).Channel)
            Next
        Else
            sChannels = ""
        End If

        oMsg.Value("channels") = sChannels

        If g_oResponseSource.ChannelManager.IRReceivers.Count > 0 Then
            oMsg.Value("ir") = True
        Else
            oMsg.Value("ir") = False
        End If

        oMsg.Value("hasdata") = m_oSession.HasResponses
        oMsg.Value("dirtysession") = m_oSession.IsDirty

        oMsg.Value("participantcount") = m_oSession.ParticipantCount()

        oMsg.Value("expectedparticipantcount") = _ExpectedParticipantCount

        ' The response count is reported as zero whenever the devices are not polling, whatever
        ' ResponseCount holds.
        If (ResponseDevices.IsPolling = False) Then
            oMsg.Value("responsecount") = 0
        Else
            oMsg.Value("responsecount") = ResponseCount
        End If

        ' participantlist carries a localized label for auto and anonymous lists and the literal
        ' text participantlist otherwise; the real name goes in participantlistname.
        If m_oSession.IsAutoList = True Then
            oMsg.Value("participantlist") = My.Resources.Localization._Auto
        ElseIf m_oSession.IsAnonymous = True Then
            oMsg.Value("participantlist") = My.Resources.Localization.Anonymous
        Else
            oMsg.Value("participantlist") = "participantlist"
        End If
        oMsg.Value("participantlistname") = m_oSession.ParticipantList.Name
        oMsg.Value("ispolling") = IsPolling

        Return oMsg
    End Function

    ''' <summary>
    ''' Fills oMsg with two CR LF separated lists in the same order: display names and matching ids.
    ''' The order is auto, anonymous, the last opened file if any, non-LTI repository courses sorted
    ''' by name, then the continued session's list. It also reports the current list's type and
    ''' name, whether grade upload is possible, and whether it applies to the current list.
    ''' </summary>
    Private Sub BuildCourseList(ByVal oMsg As TTMessage)
        Dim bCanUploadGrade As Boolean = False
        Dim bNewCourse As Boolean = False
        Dim sPListOptions As String = ""
        Dim sPListFiles As String = ""
        sPListOptions = My.Resources.Localization._Auto & vbCrLf & _
                               My.Resources.Localization.Anonymous
        sPListFiles = "auto" & vbCrLf & _
                            "anonymous"

        If _LastParticipantListFile.Length > 0 Then
            sPListOptions = sPListOptions & vbCrLf & _LastParticipantListName
            sPListFiles = sPListFiles & vbCrLf & _LastParticipantListType
        End If

        Dim oCourses As New List(Of TTCourseInfo)
        Dim scourseinfo As TTCourseInfo
        For Each oCourseInfo As TTCourseInfo In Repository.Courses
            ' LTI courses are left out of the options, but every course is still checked for grade
            ' upload below.
            If Not oCourseInfo.CourseType = TTCourseInfo.TTCourseType.LTI Then
                oCourses.Add(oCourseInfo)
            End If
            ' allowuploadgrade turns on when any Soffront course supports posting grades;
            ' enableuploadgrade turns on only when such a course is the session's current list.
            If oCourseInfo.CourseType = TTCourseInfo.TTCourseType.Soffront Then
                If oCourseInfo.OpenCourse.IsActionSupported(Turning.Repository.TTCourse.Actions.PostGradesApi) Then
                    bCanUploadGrade = True
                    If oCourseInfo.CourseID = m_oSession.ParticipantList.GUID Then
                        bNewCourse = True
                    End If
                End If
            End If
        Next

        ' CourseSorter orders the options by name, ignoring case.
        oCourses.Sort(New CourseSorter)
        For Each scourseinfo In oCourses

            sPListOptions = sPListOptions & vbCrLf & scourseinfo.Name
            sPListFiles = sPListFiles & vbCrLf & Common.ShowGUID(scourseinfo.CourseID)
        Next
        If Not (_continuedSessionPList Is Nothing) Then
            sPListOptions = sPListOptions & vbCrLf & _continuedSessionPList.Name
            sPListFiles = sPListFiles & vbCrLf & Common.ShowGUID(_continuedSessionPList.GUID)
        End If

        oMsg.Value("participantlists") = sPListOptions
        oMsg.Value("participantlistfiles") = sPListFiles
        If m_oSession.IsAnonymous = True Then
            oMsg.Value("participantlisttype") = "anonymous"
            oMsg.Value("participantlist") = My.Resources.Localization.Anonymous
        ElseIf m_oSession.IsAutoList = True Then
            oMsg.Value("participantlisttype") = "auto"
            oMsg.Value("participantlist") = My.Resources.Localization._Auto
        Else
            oMsg.Value("participantlisttype") = ShowGUID(m_oSession.ParticipantList.GUID)
            oMsg.Value("participantlist") = m_oSession.ParticipantList.Name
        End If
        oMsg.Value("allowuploadgrade") = bCanUploadGrade
        oMsg.Value("enableuploadgrade") = bNewCourse

    End Sub

    ''' <summary>
    ''' Produces one line per grouping: the header or group name, then tab-separated choices, ending
    ''' in CR LF. Participant-list headers marked Group come first, then group-assignment questions
    ''' not already included in the list. A header Team with choices Red and Blue yields Team, tab,
    ''' Red, tab, Blue, CR LF.
    ''' </summary>
    Private Function BuildDemographicGroups() As String
        Dim sResponse As String = ""
        For Each oHeader As TTParticipantHeader In m_oSession.ParticipantList.Headers
            If oHeader.Group = True Then
                sResponse = sResponse & oHeader.Name
                ' Only listed text
                For iChoice As Integer = 0 To oHeader.ChoiceCount - 1
                    sResponse = sResponse & vbTab & oHeader.Choice(iChoice)
                Next
                sResponse = sResponse & vbCrLf
            End If
        Next
        For Each oQuestion As TTQuestion In m_oSession.Questions
            If oQuestion.GroupAssignment = True Then
                Dim oMCQuestion As MultiChoiceQuestion = oQuestion
                If oMCQuestion.IncludeinParticipantList = False Then
                    sResponse = sResponse & oMCQuestion.GroupName
                    'Only listed text
                    For iChoice As Integer = 0 To oMCQuestion.AnswerCount - 1
                        ' Line breaks and tabs inside answer text become spaces, so each group
                        ' stays on one line with tabs only between fields.
                        sResponse = sResponse & vbTab & Replace(Replace(oMCQuestion.Answers(iChoice).Text, vbCrLf, " "), vbTab, " ")
                    Next
                    sResponse = sResponse & vbCrLf
                End If
            End If
        Next

        Return sResponse
    End Function

    ''' <summary>
    ''' Resolves a slide's repoll GUID to its most recent polled instance through the map. It
    ''' returns Nothing when the slide was never recorded, and whatever FindQuestionByID gives when
    ''' the stored GUID is Guid.Empty.
    ''' </summary>
    Public Function FindQuestionByLastRepoll(ByVal RepollID As Guid) As TTQuestion
        If m_oLastPollingInstance.ContainsKey(RepollID) Then
            Dim InstanceID As Guid = m_oLastPollingInstance(RepollID)
            Return m_oSession.FindQuestionByID(InstanceID)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds a tab-separated table comparing two slides. The first row holds answer texts after an
    ''' empty first cell; then comes one row per slide, labelled first or second, in the requested
    ''' number format. The reply reuses the request ID, and its ComparisonData is empty when either
    ''' slide has no polled instance.
    ''' </summary>
    Private Function BuildComparativeLinkResults(ByVal oMsg As TTMessage) As TTMessage
        Dim oResponse As TTMessage
        Dim oPrimaryQuestion As MultiChoiceQuestion = Nothing
        Dim oSecondaryQuestion As MultiChoiceQuestion = Nothing
        Dim oResults As TTResults
        Dim iSlideIndex As Integer
        Dim iResultIndex As Integer
        Dim sResults As String
        Dim sHeaders As String
        Dim aAnswers As String() = Nothing
        Dim sQuestionLabel As String
        Dim iDataFormat As TTChart.ITTChartSettings.DataValueFormat

        oPrimaryQuestion = FindQuestionByLastRepoll(New Guid(oMsg.Value("PrimaryGUID")))
        oSecondaryQuestion = FindQuestionByLastRepoll(New Guid(oMsg.Value("SecondaryGUID")))
        iDataFormat = CType(oMsg.Value("NumberFormat"), TTChart.ITTChartSettings.DataValueFormat)
        oResponse = g_oPipeServer.CreateMessage(
            ServerMessages.Slide_ComparativeLinkResults, oMsg.ID())
        oResponse.Value("ComparisonData") = ""

        If oSecondaryQuestion Is Nothing OrElse oPrimaryQuestion Is Nothing Then
            Return oResponse
        End If

        ' Header texts come from the primary question, then the secondary question's texts
        ' overwrite them from index 0, growing the array when it has more answers. With 3 and 4
        ' answers, all four headers are the secondary's.
        ReDim aAnswers(oPrimaryQuestion.AnswerCount - 1)
        For iResultIndex = 0 To oPrimaryQuestion.AnswerCount - 1
            aAnswers(iResultIndex) = oPrimaryQuestion.Answers(iResultIndex).Text
        Next

        If oSecondaryQuestion.AnswerCount > aAnswers.Length Then
            ReDim Preserve aAnswers(oSecondaryQuestion.AnswerCount - 1)
        End If
        For iResultIndex = 0 To oSecondaryQuestion.AnswerCount - 1
            aAnswers(iResultIndex) = oSecondaryQuestion.Answers(iResultIndex).Text
        Next


        ' blank entry for question label
        sHeaders = vbTab & Join(aAnswers, vbTab)

        sQuestionLabel = ""

        ' Pass 0 fills the primary row and pass 1 the secondary row, each from that question's
        ' full, unfiltered results.
        For iSlideIndex = 0 To 1
            sResults = ""
            If iSlideIndex = 0 Then
                oResults = oPrimaryQuestion.GetResults()
            Else
                oResults = oSecondaryQuestion.GetResults()
            End If

            Dim sResult As String = String.Empty
            ' Every result but the last gets a trailing tab. When the For loop finishes,
            ' iResultIndex holds Count - 1, which the code after the loop uses for the final cell.
            ' With 4 results, indices 0 to 2 end in tabs and index 3 closes the row.
            For iResultIndex = 0 To oResults.Results.Count - 2
                Select Case iDataFormat
                    Case TTChart.ITTChartSettings.DataValueFormat.Count
                        sResult = CStr(oResults.Result(iResultIndex).Count) & vbTab
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentWhole
                        ' Percentages divide by the result set's response total: 3 of 12 in
                        ' PercentOneDecimal gives 25.0 before the localized percent format is
                        ' applied.
                        sResult = DisplayString(
                            My.Resources.Localization.Number_Percent, FormatNumber(
                                100 * oResults.Result(iResultIndex).Count / oResults.Responses, 0)) & vbTab
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentOneDecimal
                        sResult = DisplayString(
                            My.Resources.Localization.Number_Percent, FormatNumber(
                                100 * oResults.Result(iResultIndex).Count / oResults.Responses, 1)) & vbTab
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentTwoDecimals
                        sResult = DisplayString(
                            My.Resources.Localization.Number_Percent, FormatNumber(
                                100 * oResults.Result(iResultIndex).Count / oResults.Responses, 2)) & vbTab
                End Select
                ' The culture's decimal separator is replaced with a dot, so every culture
                ' produces dot-decimal text; in a comma culture, 25,0 becomes 25.0.
                sResult = Replace(sResult, Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                sResults = sResults & sResult
            Next

            sResult = String.Empty

            Select Case iDataFormat
                Case TTChart.ITTChartSettings.DataValueFormat.Count
                    sResult = CStr(oResults.Result(iResultIndex).Count)

                Case TTChart.ITTChartSettings.DataValueFormat.PercentWhole
                    sResult = DisplayString(
                        My.Resources.Localization.Number_Percent, FormatNumber(
                            100 * oResults.Result(iResultIndex).Count / oResults.Responses, 0))

                Case TTChart.ITTChartSettings.DataValueFormat.PercentOneDecimal
                    sResult = DisplayString(
                        My.Resources.Localization.Number_Percent, FormatNumber(
                            100 * oResults.Result(iResultIndex).Count / oResults.Responses, 1))

                Case TTChart.ITTChartSettings.DataValueFormat.PercentTwoDecimals
                    sResult = DisplayString(
                        My.Resources.Localization.Number_Percent, FormatNumber(
                            100 * oResults.Result(iResultIndex).Count / oResults.Responses, 2))

            End Select

            sResult = Replace(sResult, Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

            sResults = sResults & sResult
            If iSlideIndex = 0 Then
                sQuestionLabel = My.Resources.Localization.FirstSlide
            Else
                sQuestionLabel = My.Resources.Localization.SecondSlide
            End If
            sHeaders = sHeaders & vbCrLf & sQuestionLabel & vbTab & sResults
        Next

        oResponse.Value("ComparisonData") = sHeaders
        Return oResponse

    End Function

    ''' <summary>
    ''' Builds a tab-separated table of one question's results per demographic group. Groups come
    ''' from a participant-list header when DemoHeader is given, otherwise from the latest instance
    ''' of the slide in DemoSlideGUID. The first row lists answer texts after an empty cell, and
    ''' each later row starts with a group name. DemographicData is empty when either the grouping
    ''' or the question cannot be found.
    ''' </summary>
    Private Function BuildDemographicComparisonResults(ByVal oMsg As TTMessage) As TTMessage

        Dim oResponse As TTMessage
        Dim oDemographic As TTDemographic
        Dim oQuestion As MultiChoiceQuestion
        Dim oResults As TTResults
        Dim iDataFormat As TTChart.ITTChartSettings.DataValueFormat
        Dim sDemoHeader As String = oMsg.Value("DemoHeader")
        Dim iResponseDivisor As Integer
        Dim sDemoSlideGUID As String

        If sDemoHeader <> "" Then
            oDemographic = m_oSession.ParticipantList.Demographic(sDemoHeader)
        Else
            sDemoSlideGUID = oMsg.Value("DemoSlideGUID")
            oQuestion = FindQuestionByLastRepoll(New Guid(sDemoSlideGUID))
            If oQuestion IsNot Nothing Then
                oDemographic = TTDemographic.MakeDemographic(m_oSession.ParticipantList.Participants, oQuestion)
            Else
                oDemographic = Nothing
            End If
        End If
        Dim sQuestionGUID As String = oMsg.Value("QuestionGUID")
        iDataFormat = CType(oMsg.Value("NumberFormat"), TTChart.ITTChartSettings.DataValueFormat)
        oQuestion = FindQuestionByLastRepoll(New Guid(sQuestionGUID))
        oResponse = g_oPipeServer.CreateMessage(
            ServerMessages.Slide_DemographicComparisonResults, oMsg.ID())
        oResponse.Value("DemographicData") = ""

        If oDemographic Is Nothing OrElse oQuestion Is Nothing Then
            Return oResponse
        End If

        Dim i As Integer
        Dim iResultIndex As Integer
        Dim sResults As String = ""
        Dim sOptions As String = ""

        For i = 0 To oQuestion.AnswerCount - 1
            sOptions = sOptions & vbTab & oQuestion.Answers(i).Text
        Next

        sOptions = sOptions & vbCrLf

        For iDemoIndex As Integer = 0 To oDemographic.GroupCount - 1
            sResults = ""
            oResults = oQuestion.GetResults(oDemographic.GroupList(iDemoIndex))

            ' The divisor follows the response-divisor setting. Values below 1 are replaced by 1
            ' in each division, so an empty group shows 0 instead of dividing by zero; 2 of 8
            ' respondents at PercentWhole gives 25.
            Select Case g_oSettings.TPResponseDivisor
                Case TTChart.ITTChartSettings.TTResponseDivisor.Count
                    iResponseDivisor = oResults.Responses
                Case TTChart.ITTChartSettings.TTResponseDivisor.Respondents
                    iResponseDivisor = oResults.Responders
                Case TTChart.ITTChartSettings.TTResponseDivisor.Participants
                    iResponseDivisor = oResults.Participants
            End Select

            Dim sResult As String = String.Empty
            ' Cells are indexed by the question's AnswerCount, not by the result count. The last
            ' answer is written after the loop without a trailing tab, using the loop variable's
            ' final value, AnswerCount - 1.
            For iResultIndex = 0 To oQuestion.AnswerCount - 2
                Select Case iDataFormat
                    Case TTChart.ITTChartSettings.DataValueFormat.Count
                        sResult = CStr(oResults.Result(iResultIndex).Count) & vbTab
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentWhole
                        sResult = DisplayString(My.Resources.Localization.Number_Percent, _
                                FormatNumber(
                                    100 * oResults.Result(iResultIndex).Count _
                                    / IIf(iResponseDivisor < 1, 1, iResponseDivisor), 0)) _
                                    & vbTab
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentOneDecimal
                        sResult = DisplayString(My.Resources.Localization.Number_Percent, _
                                FormatNumber(
                                    100 * oResults.Result(iResultIndex).Count _
                                    / IIf(iResponseDivisor < 1, 1, iResponseDivisor), 1)) _
                                    & vbTab
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentTwoDecimals
                        sResult = DisplayString(My.Resources.Localization.Number_Percent, _
                                FormatNumber(
                                    100 * oResults.Result(iResultIndex).Count _
                                    / IIf(iResponseDivisor < 1, 1, iResponseDivisor), 2)) _
                                    & vbTab
                End Select
                sResult = Replace(sResult, Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                sResults = sResults & sResult
            Next

            sResult = String.Empty

            Select Case iDataFormat
                Case TTChart.ITTChartSettings.DataValueFormat.Count
                    sResult = CStr(oResults.Result(iResultIndex).Count)
                Case TTChart.ITTChartSettings.DataValueFormat.PercentWhole
                    sResult = DisplayString(My.Resources.Localization.Number_Percent, _
                                FormatNumber(
                                    100 * oResults.Result(iResultIndex).Count _
                                    / IIf(iResponseDivisor < 1, 1, iResponseDivisor), 0))
                Case TTChart.ITTChartSettings.DataValueFormat.PercentOneDecimal
                    sResult = DisplayString(My.Resources.Localization.Number_Percent, _
                                FormatNumber(
                                    100 * oResults.Result(iResultIndex).Count _
                                    / IIf(iResponseDivisor < 1, 1, iResponseDivisor), 1))
                Case TTChart.ITTChartSettings.DataValueFormat.PercentTwoDecimals
                    sResult = DisplayString(My.Resources.Localization.Number_Percent, _
                                FormatNumber(
                                    100 * oResults.Result(iResultIndex).Count _
                                    / IIf(iResponseDivisor < 1, 1, iResponseDivisor), 2))
            End Select
            sResult = Replace(sResult, Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
            sResults = sResults & sResult
            sOptions = sOptions & oDemographic.GroupName(iDemoIndex) & vbTab & sResults & vbCrLf
        Next

        oResponse.Value("DemographicData") = sOptions
        Return oResponse

    End Function

    ''' <summary>
    ''' Closes any polling in progress and records what was polled. The slide is hidden and the
    ''' countdown destroyed first. Live results, M2M tracking and the response grid are then reset,
    ''' and the response display bridge is told. Callers run it before starting a poll or changing
    ''' slides, even when nothing is polling.
    ''' </summary>
    Private Sub EndPolling()

        m_ofrmMain.StartWorking(My.Resources.Localization.ClosingPolling)

        HideSlide()
        DestroyTimer()

        Dim bNoResults As Boolean
        If g_oSettings.SendNonPollingSlides AndAlso m_oSession IsNot Nothing AndAlso m_oSession.CurrentQuestion IsNot Nothing _
            AndAlso m_oSession.CurrentQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
            bNoResults = CType(m_oSession.CurrentQuestion, ShortAnswerQuestion).IsWordCloud
        Else
            bNoResults = False
        End If

        ' The devices' EndPolling always runs first. The instance map is updated only when it
        ' returns True and a slide id is known, storing Guid.Empty when there is no current
        ' question.
        If ResponseDevices.EndPolling(IsWagerPolling) AndAlso DisplayedSlideId <> "" Then
            Dim oGuid As Guid = New Guid(DisplayedSlideId)
            If m_oLastPollingInstance.ContainsKey(oGuid) = False Then
                m_oLastPollingInstance.Add(oGuid, Guid.Empty)
            End If
            If m_oSession.CurrentQuestion IsNot Nothing Then
                m_oLastPollingInstance(oGuid) = m_oSession.CurrentQuestion.GUID
            Else
                m_oLastPollingInstance(oGuid) = Guid.Empty
            End If
        End If

        ' The closed question becomes the displayed one, so status and ResponseCount read it after
        ' polling stops.
        DisplayedQuestion = m_oSession.CurrentQuestion
        HideResponseGrid()
        oM2M = Nothing
        _LiveResults = False
        responseDisplayBridge.EndPolling()
    End Sub

    ''' <summary>
    ''' Forwards a command to the client as a PresenterCommand message. A repoll command, in any
    ''' letter case, first records the current slide index, so the next PollQuestion for that slide
    ''' is logged as a repoll.
    ''' </summary>
    Public Sub SendPresenterCommand(ByVal sCommand As String)
        Dim oResponse As TTMessage

        Select Case UCase(sCommand)
            Case "REPOLL"
                m_iRepollIndex = m_iSlideIndex

        End Select

        oResponse = g_oPipeServer.CreateMessage(ServerMessages.PresenterCommand)
        oResponse.Value("Command") = sCommand
        g_oPipeServer.SendMessage(oResponse)

    End Sub


    ''' <summary>
    ''' Same as SendPresenterCommand but on the presenter-ware channel, with optional Data that is
    ''' left out when empty.
    ''' </summary>
    Public Sub SendPresenterWareCommand(ByVal sCommand As String, Optional ByVal sData As String = "")
        Dim oResponse As TTMessage

        Select Case UCase(sCommand)
            Case "REPOLL"
                m_iRepollIndex = m_iSlideIndex

        End Select

        oResponse = g_oPipeServer.CreateMessage(ServerMessages.PresenterWareCommand)

        oResponse.Value("Command") = sCommand
        If sData <> "" Then
            oResponse.Value("Data") = sData
        End If


        g_oPipeServer.SendMessage(oResponse)

    End Sub
    ''' <summary>
    ''' Blocking variant: sends the request and returns the reply from WaitForResponse, waiting up
    ''' to 30000 ms.
    ''' </summary>
    Public Function SendPresenterWareRequest(ByVal sCommand As String, Optional ByVal sData As String = "") As TTMessage
        Dim oResponse As TTMessage

        oResponse = g_oPipeServer.CreateMessage(ServerMessages.PresenterWareRequest)

        oResponse.Value("Command") = sCommand
        If sData <> "" Then
            oResponse.Value("Data") = sData
        End If

        Return g_oPipeServer.WaitForResponse(oResponse, 30000)

    End Function

    ''' <summary>
    ''' Messaging window bridge. Its RaiseNotification event is handled below, and session and
    ''' participant-list changes are forwarded to it.
    ''' </summary>
    Public WithEvents messagingBridge As MessagingBridge
    Public responseDisplayBridge As ResponseDisplayBridge
    ''' <summary>
    ''' Chart options from the latest PollQuestion: whether results are charted on devices, the
    ''' colour scheme text (CORRECT or comma-separated colour integers), percent display, and bullet
    ''' versus text labels.
    ''' </summary>
    Private _showResults As Boolean = False
    Private _chartColors As String = ""
    Private _showPercent As Boolean = False
    Private _labelFormattedAsBullets As Boolean = False
    ''' <summary>
    ''' Charts final results on the devices, but only when the poll asked for a chart and the
    ''' question is single or multi response. Each result is renamed to its answer bullet, and one
    ''' RGB triple per result is built from the colour scheme. The divisor follows the
    ''' response-divisor setting, with respondents for any other value.
    ''' </summary>
    Private Sub ShowResults(ByVal question As TTQuestion, ByVal results As TTResults)
        If _showResults Then
            Dim chartColors As List(Of List(Of Integer))

            m_ofrmMain.StartWorking(My.Resources.Localization.ShowingResults)

            If question.TPQuestionType = TTQuestionType.SingleResponse _
               OrElse question.TPQuestionType = TTQuestionType.MultiResponse _
               OrElse question.TPQuestionType = TTQuestionType.SingleResponse Then

                chartColors = New List(Of List(Of Integer))
                Dim mcQuestion As MultiChoiceQuestion = CType(question, MultiChoiceQuestion)
                Dim i As Integer = 0
                For Each oResult As TTResult In results.Results
                    oResult.Name = mcQuestion.GetBullet(i)
                    i += 1
                Next

                ' CORRECT colours each result by its value type: one fixed triple for correct,
                ' another for incorrect, and grey for the rest.
                If _chartColors = "CORRECT" Then
                    Dim correct, incorrect, noncounting As List(Of Integer)
                    correct = New List(Of Integer)
                    correct.Add(Color.Red.R)
                    correct.Add(Color.Red.G)
                    correct.Add(Color.Red.B)
                    incorrect = New List(Of Integer)
                    incorrect.Add(Color.Green.R)
                    incorrect.Add(Color.Green.G)
                    incorrect.Add(Color.Green.B)
                    noncounting = New List(Of Integer)
                    noncounting.Add(Color.Gray.R)
                    noncounting.Add(Color.Gray.G)
                    noncounting.Add(Color.Gray.B)

                    For Each result As TTResult In results.Results
                        If result.ValueType = Lorvonia.TTSessionLibrary.TTValueType.Correct Then
                            chartColors.Add(incorrect)
                        ElseIf result.ValueType = Lorvonia.TTSessionLibrary.TTValueType.Incorrect Then
                            chartColors.Add(correct)
                        Else
                            chartColors.Add(noncounting)
                        End If
                    Next
                Else
                    ' Otherwise the text is a comma-separated list of integers read as ARGB values
                    ' and reused in a cycle: with 3 colours and 5 results, the results take
                    ' colours 0, 1, 2, 0, 1. A non-numeric entry makes Integer.Parse throw.
                    Dim colorArray() As String = _chartColors.Split(","c)
                    Dim colorList As List(Of Color) = New List(Of Color)
                    Dim index As Integer
                    For index = 0 To colorArray.Length - 1
                        colorList.Add(Color.FromArgb(Integer.Parse(colorArray(index))))
                    Next

                    For index = 0 To results.Results.Count - 1
                        Dim colorSet As List(Of Integer) = New List(Of Integer)
                        colorSet.Add(colorList(index Mod colorList.Count).R)
                        colorSet.Add(colorList(index Mod colorList.Count).G)
                        colorSet.Add(colorList(index Mod colorList.Count).B)
                        chartColors.Add(colorSet)
                    Next
                End If

                Select Case g_oSettings.TPResponseDivisor
                    Case TTChart.ITTChartSettings.TTResponseDivisor.Count
                        g_oResponseSource.ShowResults(results, results.Responses, _showPercent, chartColors)
                    Case TTChart.ITTChartSettings.TTResponseDivisor.Participants
                        g_oResponseSource.ShowResults(results, results.Participants, _showPercent, chartColors)
                    Case Else
                        g_oResponseSource.ShowResults(results, results.Responders, _showPercent, chartColors)
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends a question's final results to the client in Slide_FinalResults. M2M questions send
    ''' their period values. Other questions send their saved results, or an empty TTResults when
    ''' there are none, and are also charted on real devices when the question shows results. The
    ''' racing winner check runs before the message goes out.
    ''' </summary>
    Public Sub SendFinalResults(ByVal oQuestion As TTQuestion)
        Dim oResults As TTResults
        Dim oResponse As TTMessage

        oResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_FinalResults)

        Select Case oQuestion.TPQuestionType
            Case TTQuestionType.M2M
                Dim oM2MQuestion As M2MQuestion = CType(oQuestion, M2MQuestion)
                FillM2MResultMessage(oResponse, oM2MQuestion)

            Case Else
                oResults = oQuestion.GetResults()
                If oResults Is Nothing Then
                    'Nothing to save
                    oResponse.Value("Results") = New TTResults().Save
                Else
                    oResponse.Value("Results") = oResults.Save
                End If
                If Not ResponseDevices.UseSimulated AndAlso oQuestion.ShowResults() AndAlso Not (oResults Is Nothing) Then
                    ShowResults(oQuestion, oResults)
                End If
        End Select
        If g_oSettings.RacingWinnerBoard = True Then
            CheckForWinner()
        End If

        g_oPipeServer.SendMessage(
            oResponse)


    End Sub
    ''' <summary>
    ''' Leaves the response source's presentation review state, but only when it is in that state
    ''' and nothing is polling.
    ''' </summary>
    Private Sub EndReview()

        If g_oResponseSource.RWWState = Lorvonia.MelveRen.ResponseWareServer.ResponseWareState.PRESENTATION_REVIEW AndAlso IsPolling = False Then
            g_oResponseSource.EndReview()

        End If

    End Sub

    ''' <summary>
    ''' Announces a racing winner once. It takes the team leaderboard, up to 200 entries, and when
    ''' the top count reaches the threshold setting it latches m_bMetThreshold and sends the
    ''' results. With a threshold of 10, a leader at 9 sends nothing and a leader at 10 sends the
    ''' announcement.
    ''' </summary>
    Private Sub CheckForWinner()
        Dim oResults As TTResults

        If m_bMetThreshold = True Then Return

        oResults = m_oSession.GetTeamLeaderboard(200, True, g_oSettings.IncludeNonResponders)

        If Not (oResults Is Nothing) AndAlso
           Not (oResults.Highest Is Nothing) Then
            If oResults.Highest.Count >= g_oSettings.Threshhold Then
                m_bMetThreshold = True

                Dim oResponse As TTMessage
                oResponse = g_oPipeServer.CreateMessage(ServerMessages.RacingWinnerAnnouncement)
                oResponse.Value("Results") = oResults.Save

                g_oPipeServer.SendMessage(
                    oResponse)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Starts polling a question sent by the client. It stamps the previous question's end time,
    ''' parses the question from the message, and polls it in the main session. It then applies the
    ''' message's option flags, starts the devices, and logs either a repoll or a first poll.
    ''' Callers run EndPolling first.
    ''' </summary>
    Private Sub PollQuestion(ByVal message As TTMessage)
        m_ofrmMain.StartWorking(My.Resources.Localization.StartingPolling)

        ' Statistic flags and the client countdown are reset here, so options from an earlier poll
        ' never carry over.
        _usingMean = False
        _usingMedian = False
        _usingStandardDeviation = False
        _usingVariance = False
        _powerpointCountdownTime = -1

        If Not m_oSession.CurrentQuestion Is Nothing Then
            ' An EndTime still at its default means the previous question was never closed, so it
            ' is stamped now.
            If m_oSession.CurrentQuestion.EndTime = Nothing Then
                m_oSession.CurrentQuestion.EndTime = Now
            End If
        End If

        Dim oNewSession As New TTSession(TTSessionType.QuestionList)
        ' The question text is UTF-8 encoded and loaded through a throwaway QuestionList session.
        ' The main session's PollQuestion returns the instance that becomes CurrentQuestion.
        Dim bytes = Encoding.UTF8.GetBytes(message.Value("Question"))
        Dim stream = New MemoryStream(bytes)
        oNewSession.LoadQuestionList(stream, Nothing, True)
        m_oSession.CurrentQuestion = m_oSession.PollQuestion(oNewSession.Question(0))

        ' Option flags arrive as text and are upper-cased before comparing with TRUE, so True and
        ' true both count; missing or other values count as off.
        If UCase(message.Value("ResponseCounter")) = "TRUE" Then
            Analytics.PollingSession.used_response_counter = True
            If m_oSession.IsAutoList = True OrElse m_oSession.IsAnonymous = True Then
                _ExpectedParticipantCount = 0
            Else
                _ExpectedParticipantCount = m_oSession.ParticipantCount
            End If
        Else
            _ExpectedParticipantCount = 0
        End If

        ' disableCountdownTimer becomes True when the client runs its own countdown; ShowTimer
        ' clears it again.
        disableCountdownTimer = False
        If UCase(message.Value("CountdownTimer")) = "TRUE" Then
            disableCountdownTimer = True
            Analytics.PollingSession.used_countdown_timer = True
        End If

        If UCase(message.Value("CorrectAnswerIndicator")) = "TRUE" Then
            Analytics.PollingSession.used_correct_answer_indicator = True
        End If

        If UCase(message.Value("IsReadOnly")) = "TRUE" Then
            m_oSession.CurrentQuestion.IsReadOnly = True
        End If

        If UCase(message.Value("HasChart")) = "TRUE" Then
            _showResults = True
            _chartColors = UCase(message.Value("ChartColors"))
            If UCase(message.Value("ChartDisplaysPercent")) = "TRUE" Then
                _showPercent = True
            Else
                _showPercent = False
            End If
            ' The label type defaults to bullets for any value other than TEXT.
            If UCase(message.Value("ChartLabelType")) = "BULLETS" Then
                _labelFormattedAsBullets = True
            ElseIf UCase(message.Value("ChartLabelType")) = "TEXT" Then
                _labelFormattedAsBullets = False
            Else
                'Default to bullets
                _labelFormattedAsBullets = True
            End If
        Else
            _showResults = False
        End If

        If UCase(message.Value("Mean")) = "TRUE" Then
            _usingMean = True
        End If
        If UCase(message.Value("Median")) = "TRUE" Then
            _usingMedian = True
        End If
        If UCase(message.Value("StandardDeviation")) = "TRUE" Then
            _usingStandardDeviation = True
        End If
        If UCase(message.Value("Variance")) = "TRUE" Then
            _usingVariance = True
        End If

        If UCase(message.Value("PictureSlide")) = "TRUE" Then
            m_oSession.CurrentQuestion.IsPictureQuestion = True
        End If

        ' Hot spot questions carry a Base64 image. It is saved on the question, the raw bytes go
        ' to the devices, and the image and stream are disposed afterwards.
        If m_oSession.CurrentQuestion.TPQuestionType =
            TTQuestionType.HotSpot Then
            Dim hotSpotQuestion As HotSpotQuestion = CType(m_oSession.CurrentQuestion, HotSpotQuestion)
            Dim hotSpotBytes = Convert.FromBase64String(message.Value("HotSpotImage"))
            Dim hotSpotStream = New MemoryStream(hotSpotBytes)
            Dim hotSpotImage = Image.FromStream(hotSpotStream)
            hotSpotQuestion.SaveHotSpotImage(hotSpotImage)
            ResponseDevices.StartPolling(message.Value("QuestionHTML"), hotSpotBytes)
            hotSpotImage.Dispose()
            hotSpotStream.Dispose()
        Else
            ResponseDevices.StartPolling(message.Value("QuestionHTML"), Nothing)
        End If

        SetResponseGridType(g_oSettings.TPResponseGridType)
        Dim slideIndex As Integer = CInt(message.Value("SlideIndex"))
        ' A matching slide index means SendPresenterCommand marked this slide for repoll;
        ' otherwise the repoll marker is reset to 0.
        If m_iRepollIndex = slideIndex Then
            m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.SlideRepollingOpenedEvent(m_iSlideIndex))

        Else
            m_iRepollIndex = 0
            m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.SlidePollingOpenedEvent(m_iSlideIndex))
        End If


        ' The anonymous notice form is shown for anonymous questions, recreated if it was
        ' disposed, and closed otherwise.
        If m_oSession.CurrentQuestion.Anonymous Then
            If m_ofrmAnonymousQuestion Is Nothing OrElse m_ofrmAnonymousQuestion.IsDisposed = True Then
                m_ofrmAnonymousQuestion = New frmAnonymousQuestion(My.Resources.Localization.Anonymous)
            End If
            m_ofrmAnonymousQuestion.Show()
        Else
            If Not (m_ofrmAnonymousQuestion Is Nothing) AndAlso m_ofrmAnonymousQuestion.IsDisposed = False Then
                m_ofrmAnonymousQuestion.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Starts a wager poll. The question data supplies only the bullet style, and the response
    ''' counter is turned off. A WagerHandler built from the question HTML becomes both the polling
    ''' object and what the devices poll. IsWagerPolling then makes IsPolling and ResponseCount
    ''' follow the wager.
    ''' </summary>
    Private Sub PollWager(ByVal message As TTMessage)
        Analytics.PollingSession.used_wagers = True

        Dim oNewSession As New TTSession(TTSessionType.QuestionList)
        Dim bytes = Encoding.UTF8.GetBytes(message.Value("Question"))
        Dim stream = New MemoryStream(bytes)
        oNewSession.LoadQuestionList(stream, Nothing, True)
        _ExpectedParticipantCount = 0

        m_oActiveWager = New WagerHandler(message.Value("QuestionHTML"))
        m_oActiveWager.BulletStyle = CType(oNewSession.Question(0), MultiChoiceQuestion).BulletStyle()
        IsWagerPolling = True
        ResponseDevices.SetPollingObject(m_oActiveWager)
        ResponseDevices.StartPolling(m_oActiveWager)

    End Sub

    ''' <summary>
    ''' Queue and re-entrancy flag for incoming pipe messages. Modal dialogs opened while a message
    ''' is handled pump messages, so another pipe message can arrive before the first finishes. That
    ''' message is queued and handled by the outer loop afterwards, which keeps messages in arrival
    ''' order.
    ''' </summary>
    Private _clientMessages As New Queue(Of Tuple(Of ClientMessages, TTMessage))
    Private _processingMessage As Boolean = False

    Private Sub g_oPipeClient_ReceivedMessage(ByVal MsgID As ClientMessages, _
                                              ByVal oMsg As TTMessage) _
                                            Handles g_oPipeServer.ReceivedMessage
        _clientMessages.Enqueue(New Tuple(Of ClientMessages, TTMessage)(MsgID, oMsg))

        ' Only the outermost call drains the queue; nested calls only enqueue.
        If _processingMessage = False Then
            _processingMessage = True
            While (_clientMessages.Count > 0)
                Dim tuple = _clientMessages.Dequeue
                ProcessMessage(tuple.Item1, tuple.Item2)
            End While
            _processingMessage = False
        End If
    End Sub
    ''' <summary>
    ''' Handles one client message. Requests that expect an answer get a reply carrying the same ID,
    ''' built by the helpers above or sent as a bare Response. On any exception a bare Response is
    ''' still sent for a nonzero ID, so a client waiting on that ID gets an answer. The main form's
    ''' working indicator is stopped in Finally.
    ''' </summary>
    Private Sub ProcessMessage(ByVal MsgID As ClientMessages, _
                               ByVal oMsg As TTMessage)
        Try
            m_ofrmMain.StartWorking(Nothing)
            TTLog.LogMessage(TTLog.LogEventType.Method, [Enum].GetName(GetType(ClientMessages), MsgID))

            Select Case MsgID
                Case ClientMessages.Show_StartPolling
                    ' A start-polling message while already polling acts as a close. The question
                    ' is scored and its results sent as Slide_PollingClosed, polling is ended, and
                    ' results go out again in a Response with the request ID, followed by final
                    ' results. When not polling, the slide is only hidden.
                    If ResponseDevices.IsPolling Then
                        Dim oMsgResponse As TTMessage
                        oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_PollingClosed)
                        oMsgResponse.ID = oMsg.ID

                        If IsNothing(m_oSession.CurrentQuestion) = False Then
                            m_oSession.CurrentQuestion.Score()

                            Dim oResults As TTResults
                            oResults = m_oSession.CurrentQuestion.GetResults()

                            If oResults Is Nothing = False Then
                                oMsgResponse.Value("Results") = oResults.Save
                            End If
                        End If

                        g_oPipeServer.SendMessage(oMsgResponse)

                        oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response)
                        oMsgResponse.ID = oMsg.ID
                        EndPolling()

                        If IsNothing(m_oSession.CurrentQuestion) = False Then
                            m_oSession.CurrentQuestion.Score()
                            Dim oResults As TTResults
                            oResults = m_oSession.CurrentQuestion.GetResults
                            If oResults Is Nothing = False Then
                                oMsgResponse.Value("Results") = oResults.Save
                            End If

                        End If
                        g_oPipeServer.SendMessage(oMsgResponse)

                        If (Not (m_oSession.CurrentQuestion Is Nothing)) Then
                            SendFinalResults(m_oSession.CurrentQuestion)

                        End If
                        If Not (m_frmPMonitor Is Nothing) AndAlso (Not m_frmPMonitor.IsDisposed) Then
                            m_frmPMonitor.UpdateGrids()
                        End If
                    Else
                        HideSlide()
                    End If

                Case ClientMessages.Client_PollQuestion
                    ' EndPolling closes any earlier poll first. DisplayedQuestion is then cleared
                    ' so that counts come from the new current question.
                    EndPolling()
                    PollQuestion(oMsg)
                    DisplayedQuestion = Nothing

                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_ClosePollingPP)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_SetCountdownTimer
                    ' Only kept for BuildStatusSpeech; CInt throws on non-numeric text.
                    _powerpointCountdownTime = CInt(oMsg.Value("SECONDS"))

                Case ClientMessages.Client_ShowShowbar

                    ' The showbar is raised only when it is already visible and the settings
                    ' enable it.
                    If (Not m_ofrmMain Is Nothing AndAlso m_ofrmMain.Visible AndAlso g_oSettings.DisplayShowbar) Then
                        m_ofrmMain.TopMost = True
                        m_ofrmMain.Show()
                    End If

                Case ClientMessages.Client_PollWager
                    PollWager(oMsg)

                Case ClientMessages.Client_FindWinner

                Case ClientMessages.Client_PollM2M
                    ' M2M polling loads the question the same way as PollQuestion but skips its
                    ' options. oM2M lets the periodic timer stream period results, and the
                    ' response grid uses the question's own grid type.
                    Dim bytes = Encoding.UTF8.GetBytes(oMsg.Value("Question"))
                    Dim stream = New MemoryStream(bytes)
                    Dim oNewSession As New TTSession(TTSessionType.QuestionList)
                    oNewSession.LoadQuestionList(stream, Nothing, True)
                    m_oSession.CurrentQuestion = m_oSession.PollQuestion(oNewSession.Question(0))
                    oM2M = CType(m_oSession.CurrentQuestion, M2MQuestion)
                    ResponseDevices.StartPolling(oMsg.Value("QuestionHTML"), Nothing)
                    ShowResponseGrid(m_oSession.CurrentQuestion.ResponseGrid)

                Case ClientMessages.Client_FindReponses
                    Dim oMsgResponse As TTMessage

                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_FindResponses)
                    oMsgResponse.ID = oMsg.ID()

                    Dim oQuestion As TTQuestion
                    Dim SlideGUID As New Guid(oMsg.Value("QuestionID"))
                    ' The current question is used when it belongs to the requested slide, so an
                    ' open poll reports its live instance; otherwise the latest recorded instance
                    ' is used. The reply is sent even when nothing is found, just without results.
                    If m_oSession.CurrentQuestion IsNot Nothing AndAlso m_oSession.CurrentQuestion.RepollGUID = SlideGUID Then
                        oQuestion = m_oSession.CurrentQuestion
                    Else
                        oQuestion = FindQuestionByLastRepoll(New Guid(oMsg.Value("QuestionID")))
                    End If

                    If Not (oQuestion Is Nothing) Then
                        Dim isWordCloud As Boolean = oMsg.Value("iswordcloud") = "True"
                        If isWordCloud = True Then
                            Analytics.PollingSession.used_word_cloud = True
                        End If

                        ' Essay responses requested as a word cloud are sent as word counts, one
                        ' per line, instead of results.
                        If oQuestion.TPQuestionType = TTQuestionType.Essay Then
                            If isWordCloud = True Then
                                ' Word cloud
                                Dim wordlist As List(Of String) = New List(Of String)
                                For Each response As TTResponse In oQuestion.Responses
                                    wordlist.Add(response.Response)
                                Next
                                Dim wordcounts As List(Of TTWordCloud.WordCount) = TTWordCloud.GenerateWordCounts(wordlist)
                                Dim wordCloudDetails As String = ""
                                For Each wordCount As TTWordCloud.WordCount In wordcounts
                                    wordCloudDetails &= wordCount.ToString & vbNewLine
                                Next

                                oMsgResponse.Value("WordCloudData") = wordCloudDetails

                                g_oPipeServer.SendMessage(oMsgResponse)
                            Else
                                oMsgResponse.Value("Results") = oQuestion.GetResults().Save
                                g_oPipeServer.SendMessage(oMsgResponse)
                            End If
                        Else
                            ' Everything else
                            oMsgResponse.Value("Results") = oQuestion.GetResults().Save

                            g_oPipeServer.SendMessage(oMsgResponse)
                        End If
                    Else
                        ' no results - don't display user message.
                        g_oPipeServer.SendMessage(oMsgResponse)
                    End If

                Case ClientMessages.Client_FindDemographics
                    Dim oResponse As TTMessage
                    oResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_FindDemographicGroups)
                    oResponse.ID = oMsg.ID()
                    oResponse.Value("DemographicGroups") = BuildDemographicGroups()

                    g_oPipeServer.SendMessage(oResponse)
                Case ClientMessages.Client_FindMultiLinkComparativeResults
                    Analytics.PollingSession.used_comparative_links = True
                    g_oPipeServer.SendMessage(BuildComparativeLinkResults(oMsg))

                Case ClientMessages.Client_FindRankingResults
                    g_oPipeServer.SendMessage(RankingWizard.BuildRankingResults(oMsg))

                Case ClientMessages.Client_FindDemographicComparativeResults
                    g_oPipeServer.SendMessage(BuildDemographicComparisonResults(oMsg))

                Case ClientMessages.Client_SetLiveResults
                    Analytics.PollingSession.used_live_charting = True
                    ' The live-results interval depends on the question type; the periodic timer
                    ' waits at least this many milliseconds between sends.
                    _LiveResults = True
                    If m_oSession.CurrentQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                        _LiveResultsTime = 1000
                    ElseIf m_oSession.CurrentQuestion.BaseQuestionType = TTQuestionType.HotSpot Then
                        _LiveResultsTime = 2000
                    Else
                        _LiveResultsTime = 5000
                    End If

                Case ClientMessages.Standalone_SendKey
                    m_oKeyStrokes.ProcessKey(oMsg.Value("Key"))

                Case ClientMessages.Common_UseSimulated
                    ResponseDevices.UseSimulated = True

                Case ClientMessages.Common_UseActualDevices
                    ResponseDevices.UseSimulated = False

                Case ClientMessages.Client_FindFastestResponder
                    Analytics.PollingSession.used_fastest_responder = True
                    Dim oResponse As TTMessage
                    oResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_FastestResponder)
                    oResponse.ID = oMsg.ID
                    If m_oSession.LastQuestion IsNot Nothing Then
                        ' Fastest responders come from the last question only, or an empty result
                        ' set when there is none.
                        oResponse.Value("Results") = m_oSession.LastQuestion.GetFastestResponders2(oMsg.Value("Count"), oMsg.Value("CorrectOnly"), oMsg.Value("ParticipantDisplay")).Save()
                    Else
                        oResponse.Value("Results") = New TTResults().Save()
                    End If
                    g_oPipeServer.SendMessage(oResponse)

                Case ClientMessages.Client_FindParticipantLeaders
                    Analytics.PollingSession.used_participant_leaderboard = True
                    Dim oResponse As TTMessage
                    oResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_ParticipantLeaders)
                    oResponse.ID = oMsg.ID
                    ' ScoreCalculation 2 scores from the last question alone; any other value
                    ' scores across the whole session. Team leaders and MVPs below follow the same
                    ' rule.
                    If oMsg.Value("ScoreCalculation") = "2" Then
                        'sum statistic
                        oResponse.Value("Results") = m_oSession.LastQuestion.GetParticipantLeaderboard(oMsg.Value("Count"), oMsg.Value("ParticipantDisplay")).Save()
                    Else
                        oResponse.Value("Results") = m_oSession.GetParticipantLeaderboard(oMsg.Value("Count"), oMsg.Value("ParticipantDisplay")).Save()
                    End If
                    g_oPipeServer.SendMessage(oResponse)

                Case ClientMessages.Client_FindTeamLeaders
                    Analytics.PollingSession.used_team_scoring = True
                    If oMsg.Value("IsRacingSlide") = "True" Then
                        Analytics.PollingSession.used_racing_slide = True
                    End If
                    Dim oResponse As TTMessage
                    oResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_TeamLeaders)
                    oResponse.ID = oMsg.ID
                    If oMsg.Value("ScoreCalculation") = "2" Then
                        oResponse.Value("Results") = m_oSession.LastQuestion.GetTeamLeaderboard(oMsg.Value("Count"), oMsg.Value("DisplayPointsLessThanOne"), g_oSettings.IncludeNonResponders).Save()
                    Else
                        oResponse.Value("Results") = m_oSession.GetTeamLeaderboard(oMsg.Value("Count"), oMsg.Value("DisplayPointsLessThanOne"), g_oSettings.IncludeNonResponders).Save()
                    End If
                    g_oPipeServer.SendMessage(oResponse)

                Case ClientMessages.Client_FindMVPs
                    Analytics.PollingSession.used_team_scoring = True
                    Dim oResponse As TTMessage
                    oResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_MVPs)
                    oResponse.ID = oMsg.ID
                    If oMsg.Value("ScoreCalculation") = "2" Then
                        oResponse.Value("Results") = m_oSession.LastQuestion.GetTeamMVP(oMsg.Value("Count"), oMsg.Value("ParticipantDisplay"), oMsg.Value("DisplayPointsLessThanOne")).Save()
                    Else
                        oResponse.Value("Results") = m_oSession.GetTeamMVP(oMsg.Value("Count"), oMsg.Value("ParticipantDisplay"), oMsg.Value("DisplayPointsLessThanOne")).Save()
                    End If
                    g_oPipeServer.SendMessage(oResponse)


                Case ClientMessages.Client_SetShowbarFocus
                    SetForegroundWindow(m_ofrmMain.Handle)

                Case ClientMessages.Client_SaveSession
                    ' Author-only accounts get an acknowledgement without any save.
                    If Repository.UserAccount.AuthorOnly = True Then
                        g_oPipeServer.SendMessage(g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID()))
                    Else
                        frmTPActivity.ShowForm()
                        ' Files lists the client's presentation paths, one per line. Title and
                        ' Subtitle become the session description before saving.
                        m_oPresentations = Split(oMsg.Value("Files"), vbCrLf)
                        ProcessMessageToSession(oMsg, m_oSession)
                        SetForegroundWindow(m_ofrmMain.Handle)

                        SaveSession(oMsg.Value("SaveAs"), False, False,
                                    oMsg.Value("Upload"))
                        g_oPipeServer.SendMessage(g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID()))
                        frmTPActivity.CloseForm()

                    End If

                Case ClientMessages.Client_ProcessPowerPoint
                    frmTPActivity.ShowForm()
                    m_oPresentations = Split(oMsg.Value("Files"), vbCrLf)
                    ProcessMessageToSession(oMsg, m_oSession)
                    SetForegroundWindow(m_ofrmMain.Handle)
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID())
                    ' Reset reports whether ResetSession went ahead; False means the user
                    ' cancelled or the save failed.
                    oMsgResponse.Value("Reset") = ResetSession()
                    g_oPipeServer.SendMessage(oMsgResponse)
                    frmTPActivity.CloseForm()

                Case ClientMessages.Client_ContinuePowerPoint
                    frmTPActivity.ShowForm()
                    m_oPresentations = Split(oMsg.Value("Files"), vbCrLf)
                    ProcessMessageToSession(oMsg, m_oSession)
                    SetForegroundWindow(m_ofrmMain.Handle)
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID())
                    ContinueSession(oMsgResponse)
                    g_oPipeServer.SendMessage(oMsgResponse)
                    frmTPActivity.CloseForm()

                Case ClientMessages.Client_ClosePowerPoint
                    TTLog.LogMessage(TTLog.LogEventType.Method, "ClosePowerPoint Processing")
                    ' Closing is flagged and timed, and the remembered file list is forgotten so
                    ' BuildCourseList stops offering it. The reply hands back the closing form's
                    ' window handle.
                    bInClosing = True
                    ClosingStart = Now
                    frmClosingPowerPoint.ShowForm()
                    m_oPresentations = Split(oMsg.Value("Files"), vbCrLf)
                    ProcessMessageToSession(oMsg, m_oSession)

                    _LastParticipantListFile = ""
                    _LastParticipantListName = ""
                    _LastParticipantListType = ""

                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID())
                    oMsgResponse.Value("Handle") = frmClosingPowerPoint.InstanceHandle()
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_CheckRecoveryFiles
                    Recovery.CheckForRecoveryData()
                    g_oPipeServer.SendMessage(g_oPipeServer.CreateMessage(
                        ServerMessages.Response, oMsg.ID()))

                Case ClientMessages.Client_FindRecoveryFiles
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(
                        ServerMessages.Response, oMsg.ID())
                    ' The reply carries sQuestionListFile and whether recovery data exists.
                    oMsgResponse.Value("ContentFile") = sQuestionListFile
                    oMsgResponse.Value("HasBackupData") = Recovery.HasRecoveryData
                    g_oPipeServer.SendMessage(oMsgResponse)


                Case ClientMessages.Client_FindParticipantLists
                    SetForegroundWindow(m_ofrmMain.Handle)
                    ' The list is changed first, so the course list built for the reply already
                    ' reflects the new selection.
                    ChangeParticipantList(oMsg)
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    BuildCourseList(oMsgResponse)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_BrowseForParticipantList
                    frmTPActivity.ShowForm()
                    SetForegroundWindow(m_ofrmMain.Handle)

                    If BrowseParticipantList() Then
                        m_oSession.ApplyParticipantList(m_oParticipantList, Nothing, False)
                        UpdateParticipantList()
                        If Not (messagingBridge Is Nothing) Then
                            messagingBridge.ChangeParticipantList(m_oSession.ParticipantList)
                        End If
                        responseDisplayBridge.SetSession(m_oSession)
                    End If
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    BuildCourseList(oMsgResponse)
                    g_oPipeServer.SendMessage(oMsgResponse)
                    frmTPActivity.CloseForm()

                Case ClientMessages.Client_FindCourse
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_CourseList)
                    oMsgResponse.ID = oMsg.ID
                    BuildCourseList(oMsgResponse)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_GetLicenseInformation
                    g_oSettings.LicenseCheck()


                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_GetSettings
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    oMsgResponse.Value("Settings") = SettingsIO.Save()
                    g_oPipeServer.SendMessage(oMsgResponse)
                    TPShortcutKeys.Initialize()

                Case ClientMessages.Client_UpdateStandalonetaskPaneState
                    g_oSettings.TaskPaneLocation = oMsg.Value("TaskPaneLocation")
                    g_oSettings.QuestionOptionsExpanded = oMsg.Value("QuestionOptionsExpanded")
                    g_oSettings.ScoringOptionsExpanded = oMsg.Value("ScoringOptionsExpanded")
                    g_oSettings.GroupingOptionsExpanded = oMsg.Value("GroupingOptionsExpanded")
                    g_oSettings.PollingOptionsExpanded = oMsg.Value("PollingOptionsExpanded")

                Case ClientMessages.Client_UpdateResultSlideSettings
                    g_oSettings.SuppressDemographicWarning = oMsg.Value("suppressDemographicWarning")
                    g_oSettings.ResultSlide_HidePollingSlideResults = oMsg.Value("resultSlideHidePollingSlideResults")

                Case ClientMessages.Client_ShowRealTimeRegistration
                    ShowRealTimeRegistration()
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_ShowAttendance
                    ShowAttendance()
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_FindReports
                    ' Reports open only if no reports form is already open. ShowDialog blocks
                    ' until the form closes, and then the reference is dropped. The reply is sent
                    ' in both cases.
                    If IsNothing(m_frmReports) OrElse
                       m_frmReports.IsDisposed Then
                        m_frmReports = New frmReports
                        m_frmReports.ShowSession(m_oSession)
                        m_frmReports.TopMost = True
                        If IsNothing(m_ofrmMain) OrElse m_ofrmMain.IsDisposed Then
                            m_frmReports.ShowDialog()
                        Else
                            m_frmReports.ShowDialog(m_ofrmMain)
                        End If
                        m_frmReports = Nothing

                    End If
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_FindStandards
                    Dim oNewSession As New TTSession(TTSessionType.QuestionList)
                    Dim bytes = Encoding.UTF8.GetBytes(oMsg.Value("Session"))
                    Dim stream = New MemoryStream(bytes)
                    Dim oMsgResponse As TTMessage

                    ' The standards dialog works on a session loaded from the message.
                    ' UpdatedSession returns that session's XML after the dialog closes.
                    If m_frmStandards Is Nothing OrElse
                       m_frmStandards.IsDisposed Then
                        m_frmStandards = New frmTPStandards
                        oNewSession.Load(stream, Nothing)
                        m_frmStandards.InitializeForm(oNewSession)
                        If IsNothing(m_ofrmMain) OrElse m_ofrmMain.IsDisposed Then
                            m_frmStandards.ShowDialog()
                        Else
                            m_frmStandards.ShowDialog(m_ofrmMain)
                        End If
                        m_frmStandards = Nothing
                    End If
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)

                    oMsgResponse.Value("UpdatedSession") = oNewSession.GetXMLString()

                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_ShowResponseWare
                    ResponseDevices.ShowResponseWare()
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    oMsgResponse.Value("Handle") = ResponseDevices.ResponseWareHandle
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_FindHardware
                    g_oSettings.DisplayHardwareSettings()
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    oMsgResponse.Value("Settings") = SettingsIO.Save()
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_FindSettings
                    g_oSettings.DisplaySettings()
                    ' UpdateSettings pushes the changed settings to the grid and the response
                    ' source before the settings are returned.
                    UpdateSettings()
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    oMsgResponse.Value("Settings") = SettingsIO.Save()
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_FindAbout
                    g_oSettings.DisplayAbout()
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_ShowTimer
                    ShowTimer(CInt(oMsg.Value("Seconds")))

                Case ClientMessages.Client_ShowMessageWindow
                    ToggleMessagingWindow()
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.PowerPoint_StartSlide
                    ' A new slide ends any poll and resets the displayed-slide state and paged
                    ' results. It logs a viewed event, shows the slide image when Base64 ImageData
                    ' is present, closes the anonymous notice and leaves review mode.
                    EndPolling()
                    m_ofrmMain.tsbDeleteLastQuestion.Enabled = False
                    m_ofrmMain.cmsOnTheFly.Visible = False
                    m_ofrmMain.CanShow = True
                    m_ofrmMain.TryShow = False
                    m_iSlideIndex = CInt(oMsg.Value("SlideIndex"))
                    m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.SlideViewedEvent(m_iSlideIndex))
                    TPSlideType = eTPSlideType.PowerPointSlide
                    DisplayedSlideId = ""
                    DisplayedQuestion = Nothing
                    m_ofrmMain.SetPagedResults(Nothing, Nothing, 0)

                    If Not String.IsNullOrEmpty(oMsg.Value("ImageData")) Then
                        ShowSlide(System.Convert.FromBase64String(oMsg.Value("ImageData")))
                    End If

                    If Not m_ofrmAnonymousQuestion Is Nothing AndAlso Not m_ofrmAnonymousQuestion.IsDisposed Then
                        m_ofrmAnonymousQuestion.Close()
                    End If

                    EndReview()

                Case ClientMessages.PowerPoint_ExitSlide
                    ' This message also carries the slide's type and TPSlideID. The displayed
                    ' question becomes that slide's latest polled instance, and the showbar is
                    ' collapsed first when the settings ask for it.
                    EndPolling()
                    m_ofrmMain.tsbDeleteLastQuestion.Enabled = False
                    frmDataSlicingBar.HideForm()
                    If Not m_ofrmMain Is Nothing AndAlso g_oSettings.DisplayShowbar Then
                        If g_oSettings.CollapseShowbar AndAlso
                            m_ofrmMain.DisplayState <> frmShowbar.eDisplayState.Collapsed Then

                            m_ofrmMain.ExpandCollapse()
                        End If
                        m_ofrmMain.CanShow = True
                        m_ofrmMain.TryShow = True
                    End If

                    m_oSession.CurrentQuestion = Nothing
                    m_iSlideIndex = CInt(oMsg.Value("SlideIndex"))
                    m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.SlideViewedEvent(m_iSlideIndex))
                    ' SlideType arrives as text and is converted to eTPSlideType.
                    TPSlideType = oMsg.Value("SlideType")
                    DisplayedSlideId = oMsg.Value("TPSlideID")
                    DisplayedQuestion = FindQuestionByLastRepoll(New Guid(DisplayedSlideId))

                    If Not (m_ofrmAnonymousQuestion Is Nothing) AndAlso
                      m_ofrmAnonymousQuestion.IsDisposed = False Then
                        m_ofrmAnonymousQuestion.Close()
                    End If

                    EndReview()

                Case ClientMessages.PowerPoint_StartPresentation
                    ' Logs the slide show start, resets the slide and repoll indexes, and opens
                    ' the connection info when the settings ask for it.
                    m_oSession.AddEvent(New SlideShowStartedEvent(oMsg.Value("Name")))
                    m_ofrmMain.CanShow = True
                    If g_oSettings.OpenConnectionInfoOnPresentationStart Then
                        m_ofrmMain.ShowConnectionInfo()
                    End If
                    DisplayedSlideId = ""
                    DisplayedQuestion = Nothing
                    m_iSlideIndex = 0
                    m_iRepollIndex = 0

                Case ClientMessages.PowerPoint_ExitPresentation
                    ' Ending the show closes any poll, hides the showbar and its side forms, and
                    ' logs the slide show end.
                    EndPolling()
                    m_ofrmMain.cmsOnTheFly.Visible = False
                    m_ofrmMain.CanShow = False
                    m_ofrmMain.TryShow = False
                    DisplayedSlideId = ""
                    DisplayedQuestion = Nothing
                    If Not m_ofrmConnectionInfo Is Nothing AndAlso m_ofrmConnectionInfo.IsDisposed = False Then
                        m_ofrmConnectionInfo.Hide()
                    End If

                    If Not m_frmCustom Is Nothing AndAlso m_frmCustom.IsDisposed = False Then
                        m_frmCustom.Close()
                    End If

                    If Not m_ofrmAnonymousQuestion Is Nothing AndAlso m_ofrmAnonymousQuestion.IsDisposed = False Then
                        m_ofrmAnonymousQuestion.Close()
                    End If
                    m_oSession.AddEvent(New SlideShowEndedEvent(oMsg.Value("Name")))

                    TPSlideType = eTPSlideType.PowerPointSlide

                    EndReview()

                Case ClientMessages.Client_ShowParticipantMonitor

                    ' Acts as a toggle: it closes an open monitor, or else creates and shows a new
                    ' one.
                    If Not m_frmPMonitor Is Nothing AndAlso Not m_frmPMonitor.IsDisposed Then
                        m_frmPMonitor.Close()
                    Else
                        m_frmPMonitor = New frmParticipantMonitor()
                        m_frmPMonitor.Show()
                    End If

                ' Expand and show both use the table grid; hide passes NONE.
                Case ClientMessages.Client_ExpandResponseGrid
                    ShowResponseGrid(Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.TABLE)
                Case ClientMessages.Client_ShowResponseGrid
                    ShowResponseGrid(Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.TABLE)
                Case ClientMessages.Client_HideResponseGrid
                    ShowResponseGrid(Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.NONE)

                Case ClientMessages.Client_CreateParticipantList
                    frmTPActivity.ShowForm()
                    'List has been changed
                    ShowCreateParticipantList()
                    ' The bridges are updated and a rebuilt course list is sent whether or not a
                    ' list was created.
                    messagingBridge.ChangeParticipantList(m_oSession.ParticipantList)
                    responseDisplayBridge.SetSession(m_oSession)
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    BuildCourseList(oMsgResponse)
                    g_oPipeServer.SendMessage(oMsgResponse)
                    frmTPActivity.CloseForm()

                Case ClientMessages.Client_EditParticipantList
                    ' Opens the editor on the session's list, with its repository course when one
                    ' matches the list GUID; edits come back through HandleCourse.
                    Dim pListInfo As TTCourseInfo = Repository.FindCourse(m_oSession.ParticipantList.GUID)
                    Dim pList As TTCourse = Nothing
                    Dim ofrmEditor As New frmParticipantEditor
                    If Not pListInfo Is Nothing Then
                        pList = pListInfo.OpenCourse
                    End If

                    If ofrmEditor.ShowParticipantList(m_oSession.ParticipantList, pList,
                                                   New TTParticipantEditor.frmParticipantEditor.HandleParticipantList(AddressOf HandleCourse)) Then
                        ofrmEditor.oTTParticipantEditor.ParticipantListName = m_oSession.ParticipantList.Name
                        ofrmEditor.oTTParticipantEditor.ParticipantListCreationDate = m_oSession.ParticipantList.CreationDate
                        ofrmEditor.ShowDialog()
                        ofrmEditor.Dispose()

                    End If

                    messagingBridge.ChangeParticipantList(m_oSession.ParticipantList)
                    responseDisplayBridge.SetSession(m_oSession)
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    BuildCourseList(oMsgResponse)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_Cancel
                    frmProgress.GetForm.StopProgress(1)

                Case ClientMessages.Standalone_getTPHelp
                    ' Help requests open a help link and reply right away.
                    Repository.OpenHelpLink("http://help.alvatra.com/DraleZa8/PC")
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Standalone_GetTPVideos
                    Repository.OpenHelpLink("https://www.alvatra.com/draleza/draleza-desktop/video-tutorials/")
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Client_ShowPPPWebsite
                    Repository.OpenHelpLink("http://help.alvatra.com/DraleZa8/PC/#TP8/Polling/PPP/PPP.htm")
                    Dim oMsgResponse As TTMessage
                    oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                    g_oPipeServer.SendMessage(oMsgResponse)

                Case ClientMessages.Standalone_send_analytics
                    ' Analytics flags are set here when the client reports True; other values
                    ' leave them unchanged.
                    If oMsg.Value("UsedStatObject") = "True" Then
                        Analytics.PollingSession.used_stat_object = True
                    End If
                    If oMsg.Value("UsedConditionalBranching") = "True" Then
                        Analytics.PollingSession.used_conditional_branching = True
                    End If

                Case ClientMessages.Standalone_HideShowbar
                    m_ofrmMain.Visible = False
                Case ClientMessages.Standalone_ShowShowbar
                    m_ofrmMain.Visible = True

                Case Else
                    ' Unknown messages show a warning and, when an ID is present, get a bare
                    ' Response.
                    SetForegroundWindow(m_ofrmMain.Handle)
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.UnknownCommand, _
                                           MsgBoxStyle.OkOnly, _
                                           My.Application.Info.ProductName, Nothing, "OK")
                    If oMsg.ID <> 0 Then
                        Dim oMsgResponse As TTMessage
                        oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
                        g_oPipeServer.SendMessage(oMsgResponse)
                    End If
            End Select

        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.Exception, "Exception", ex.Message & vbCrLf & ex.StackTrace)
            If (oMsg.ID <> 0) Then
                Dim oMsgResponse As TTMessage
                oMsgResponse = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)

                g_oPipeServer.SendMessage(oMsgResponse)
            End If

        Finally
            m_ofrmMain.StopWorking()

        End Try
        TTLog.LogMessage(TTLog.LogEventType.Method, "Exiting")

    End Sub

    ''' <summary>
    ''' When either the title or the subtitle is non-empty, sets the session description to the
    ''' title, a line of four asterisks, and the subtitle, separated by LF. A title Intro with an
    ''' empty subtitle gives Intro, LF, ****, LF. With both empty, the description is left
    ''' unchanged.
    ''' </summary>
    Private Sub ProcessMessageToSession(ByVal message As TTMessage, ByVal session As TTSession)
        If Not String.IsNullOrEmpty(message.Value("Title")) OrElse
          Not String.IsNullOrEmpty(message.Value("Subtitle")) Then
            session.Description = message.Value("Title") &
                              vbLf & "****" & vbLf &
                              message.Value("Subtitle")
        End If
    End Sub

    Private Sub ShowCreateParticipantList()
        'show frmCreateParticipantList
        'If iRet = 2,4,8 - update session with new plist
        Dim iRet As TTParticipantEditor.frmCreateParticipantList.CreateParticipantListMethods

        ' All offers every creation method; the chooser's return value picks the branch, and
        ' Cancel does nothing.
        iRet = TTParticipantEditor.frmCreateParticipantList.ShowCreateParticipantListOptions(
            TTParticipantEditor.frmCreateParticipantList.CreateParticipantListMethods.All, 0)

        Select Case iRet
            Case TTParticipantEditor.frmCreateParticipantList.CreateParticipantListMethods.Manual
                Dim oForm As New TTParticipantEditor.frmParticipantEditor
                ' Manual creation edits a new list in the editor; the result is applied through
                ' HandleCourse.
                If oForm.CreateParticipantList(New TTParticipantEditor.frmParticipantEditor.HandleParticipantList(AddressOf HandleCourse)) Then
                    oForm.ShowDialog()
                    oForm.Dispose()
                End If
            Case TTParticipantEditor.frmCreateParticipantList.CreateParticipantListMethods.ImportLMS
                If Repository.isOfflineLogin() Then
                    Return
                End If
                ' LMS import runs as a modal dialog. A non-empty LastParticipantListId names the
                ' course it produced, which is applied if the repository finds it; offline logins
                ' return before the dialog.
                Dim ofrmLMSImport As New ELLEREN.frmLMS(ELLEREN.frmLMS.LMSActionType.Download, g_oSettings)
                ofrmLMSImport.ShowDialog(Nothing)
                If ofrmLMSImport.LastParticipantListId <> Guid.Empty Then
                    Dim oCourseInfo As TTCourseInfo = Repository.FindCourse(ofrmLMSImport.LastParticipantListId)
                    If oCourseInfo Is Nothing Then
                        Return
                    End If
                    SetParticipantList(oCourseInfo.OpenCourse.MasterList)
                    UpdateParticipantList()
                End If
            Case TTParticipantEditor.frmCreateParticipantList.CreateParticipantListMethods.ImportScheme
                If TTParticipantEditor.frmCreateParticipantList.SelectedScheme Is Nothing Then
                    Return
                End If
                ' The chosen scheme id is stored in the settings before the import. A null import
                ' returns without changes, and removed duplicates are reported through Repository.
                g_oSettings.ImportSchemeId = TTParticipantEditor.frmCreateParticipantList.SelectedScheme.Id
                Dim oImport As TTParticipantEditor.SchemeImport = New TTParticipantEditor.SchemeImport(TTParticipantEditor.frmCreateParticipantList.SelectedScheme)
                Dim pList As TTCourse = oImport.ImportCourse()
                If pList Is Nothing Then
                    Return
                End If
                If oImport.RemovedDuplicates.Count > 0 Then
                    Repository.RaiseRemoveDuplicates(oImport.RemovedDuplicates)
                End If

                SetParticipantList(pList.MasterList)
                UpdateParticipantList()
            Case TTParticipantEditor.frmCreateParticipantList.CreateParticipantListMethods.ImportFile
                Dim pList As TTCourse
                pList = TTParticipantEditor.frmCreateParticipantList.ImportParticipantListNormal()
                If Not pList Is Nothing Then
                    SetParticipantList(pList.MasterList)
                    UpdateParticipantList()
                End If
            Case TTParticipantEditor.frmCreateParticipantList.CreateParticipantListMethods.Cancel
                'do nothing
        End Select

    End Sub

    ''' <summary>
    ''' Makes a list current everywhere at once: it is kept in m_oParticipantList, applied to the
    ''' session, sent to the devices and loaded into the grid.
    ''' </summary>
    Private Sub SetParticipantList(ByVal participantList As TTParticipantList)
        m_oParticipantList = participantList
        m_oSession.ApplyParticipantList(m_oParticipantList, Nothing, False)
        ResponseDevices.SetParticipantList(m_oSession.ParticipantList)
        m_oGrid.LoadParticipants(m_oSession.ParticipantList)
    End Sub

    ''' <summary>
    ''' Editor callback. A new list becomes a repository course, whose master list is applied. An
    ''' edited list updates the matching course and keeps the session's identity and device
    ''' assignments. The repository is marked dirty and updated in both cases.
    ''' </summary>
    Private Sub HandleCourse(ByVal NewCourse As Boolean, ByVal oPList As TTParticipantList)
        If NewCourse Then
            SetParticipantList(Repository.CreateCourse(oPList).MasterList)
            UpdateParticipantList()
        Else
            Dim oCourseInfo As TTCourseInfo = Repository.FindCourse(m_oSession.ParticipantList.GUID)
            If Not oCourseInfo Is Nothing Then
                oCourseInfo.OpenCourse.UpdateParticipantList(oPList, True, True)
            End If

            'export as plist
            Dim slist As SortedList(Of String, String) = New SortedList(Of String, String)()
            For Each oPart As TTParticipant In m_oSession.ParticipantList.Participants
                If oPart.ID() <> "" AndAlso oPart.AssignedDeviceID <> "" Then
                    slist.Add(oPart.ID(), oPart.AssignedDeviceID)
                End If
            Next

            ' Copying the GUID keeps the edited list recognised as the same course by FindCourse
            ' and BuildCourseList.
            oPList.GUID = m_oSession.ParticipantList.GUID

            SetParticipantList(oPList)
            UpdateParticipantList()
            ' The list is applied again with the saved ID-to-device map, so device assignments
            ' carry over to the replacement list.
            m_oSession.ApplyParticipantList(oPList, slist, False)
            m_oParticipantList = oPList
            ResponseDevices.SetParticipantList(m_oSession.ParticipantList)
            m_oGrid.LoadParticipants(m_oSession.ParticipantList)
        End If
        Repository.MakeDirty()
        Repository.Update()
    End Sub

#End Region

    '*****************************************************************************

    Friend Sub DoActionProgButton(ByRef PresCardProgButtonPressed As TPPresentationCardProgOptions)
        'Program Buttons on a Presentation Card

        Select Case PresCardProgButtonPressed
            Case TPPresentationCardProgOptions.Timer
                ToggleTimer()

            ' Showing responses works only while polling and toggles the grid. When no grid type
            ' is set, the type from the settings is used.
            Case TPPresentationCardProgOptions.ShowResponses

                If IsPolling() Then

                    If IsResponseGridVisible() = True Then
                        HideResponseGrid()
                    Else
                        Dim eType As TTQuestion.TTResponseGrid = GetResponseGridType()
                        If eType = TTQuestion.TTResponseGrid.NONE Then
                            eType = g_oSettings.TPResponseGridType
                        End If

                        Select Case eType
                            Case TTQuestion.TTResponseGrid.TABLE
                                ShowResponseGrid(TTQuestion.TTResponseGrid.TABLE)
                            Case TTQuestion.TTResponseGrid.RESPONSE
                                ShowResponseGrid(TTQuestion.TTResponseGrid.RESPONSE)
                            Case TTQuestion.TTResponseGrid.NONE
                                ShowResponseGrid(TTQuestion.TTResponseGrid.NONE)
                        End Select
                    End If

                End If

            Case TPPresentationCardProgOptions.MakeAnonymous
                m_ofrmMain.MakeAnonymous()
            Case TPPresentationCardProgOptions.ShowConnectionInfo
                m_ofrmMain.ToggleConnectionInformation()
            ' Repoll is ignored while polling, which matches CanRepoll.
            Case TPPresentationCardProgOptions.RePoll
                If IsPolling() Then
                    Return
                End If
                SendPresenterCommand("repoll")
            Case TPPresentationCardProgOptions.ToggleChartData
                SendPresenterCommand("togglechartvalue")

            Case TPPresentationCardProgOptions.NotResponsible
            Case TPPresentationCardProgOptions.DemographicAnalysis
            Case TPPresentationCardProgOptions.ShowParticipantGrid

        End Select

    End Sub

    ''' <summary>
    ''' Countdown timer for the current poll; its expired, started and stopped events are handled
    ''' below, and DestroyTimer drops it at each EndPolling.
    ''' </summary>
    Private WithEvents _timer As TPCountdownTimer
    Private Sub DestroyTimer()
        If _timer IsNot Nothing Then
            _timer.HideTimer()
            _timer.StopTimer()
            _timer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the countdown, creating it with the given seconds only if none exists, so an existing
    ''' timer keeps its own duration. It then clears disableCountdownTimer and refreshes the status.
    ''' </summary>
    Friend Sub ShowTimer(ByVal seconds As Integer)
        If _timer Is Nothing Then
            _timer = New TPCountdownTimer(seconds)
        End If
        _timer.ShowTimer()
        disableCountdownTimer = False
        m_ofrmMain.UpdateStatus()
    End Sub

    ''' <summary>
    ''' Creates a timer with the default countdown when needed, then flips its visibility.
    ''' </summary>
    Friend Sub ShowHideTimer()
        If _timer Is Nothing Then
            _timer = New TPCountdownTimer(g_oSettings.DefaultCountdownTime)
        End If
        If _timer.Visible Then
            _timer.HideTimer()
        Else
            _timer.ShowTimer()
        End If
    End Sub

    ''' <summary>
    ''' With the countdown button disabled, a pause request goes to the presenter-ware client
    ''' instead. Otherwise it creates and shows a timer, stops a running one, or shows a stopped
    ''' one.
    ''' </summary>
    Friend Sub ToggleTimer()
        If m_ofrmMain.tsbCountdownTimer.Enabled = False Then
            SendPresenterWareCommand("pause")
            Exit Sub
        End If
        If _timer Is Nothing Then
            ShowHideTimer()
        ElseIf _timer.IsRunning Then
            _timer.StopTimer()
        Else
            _timer.ShowTimer()
        End If
    End Sub

    ''' <summary>
    ''' When the countdown runs out, the poll is closed here, the client is told the close came from
    ''' the countdown, and final results follow.
    ''' </summary>
    Private Sub Timer_TimeExpired() Handles _timer.TimeExpired
        EndPolling()
        Dim oResponse As TTMessage
        oResponse = g_oPipeServer.CreateMessage(ServerMessages.Slide_ClosePolling)
        oResponse.Value("FromCountdownTimer") = "TRUE"
        g_oPipeServer.SendMessage(oResponse)
        If m_oSession.CurrentQuestion IsNot Nothing Then
            SendFinalResults(m_oSession.CurrentQuestion)
        End If
    End Sub

    Friend Sub StartTimer()
        If m_ofrmMain.tsbCountdownTimer.Enabled = True Then
            ShowHideTimer()
        End If
    End Sub
    Friend Sub PauseTimer()
        If _timer IsNot Nothing Then
            _timer.StopTimer()
        End If
    End Sub

    ''' <summary>
    ''' Timer start and stop are mirrored to the presenter-ware client as restart and pause
    ''' commands.
    ''' </summary>
    Private Sub Timer_TimerStarted() Handles _timer.TimerStarted
        SendPresenterWareCommand("restarttimer")
    End Sub

    Private Sub Timer_TimerStopped() Handles _timer.TimerStopped
        SendPresenterWareCommand("pausetimer")
    End Sub

    '*******************************************************************************
    Private Sub tmrPeriodic_Elapsed(sender As Object, e As ElapsedEventArgs) Handles tmrPeriodic.Elapsed
        ' Runs every 10 ms on the synchronizing thread, with a static time marker per task. Live
        ' results go out when responses changed and the interval has passed; main-form status
        ' every 100 ms; a status message every 500 ms; M2M results whenever a new period is
        ' reached. The timer is stopped during the work so ticks cannot overlap, and restarted
        ' afterwards unless TermTimer asked it to stop.
        Static dLiveResultsMarker As DateTime = Now
        Static dStatusMarker As DateTime = Now
        Static dStatusMessageMarker As DateTime = Now
        Static iResultsPage As Integer = 0
        Static oLastM2M As M2MQuestion = Nothing

        If Not tmrPeriodic Is Nothing Then
            tmrPeriodic.Stop()

            Try
                Dim oMsg As TTMessage

                If bResponsesChanged = True AndAlso LiveResults Then
                    'Sending too many results was actually crashing powerpoint
                    'so we need enforce a minimum amount of time between sendings
                    If (Now - dLiveResultsMarker).TotalMilliseconds > _LiveResultsTime Then
                        ' With a 1000 ms interval, responses arriving continuously produce at most
                        ' one send per second.
                        bResponsesChanged = False
                        dLiveResultsMarker = Now
                        oMsg = g_oPipeServer.CreateMessage(ServerMessages.Slide_PollingUpdatedResults)
                        oMsg.Value("Results") = m_oSession.CurrentQuestion.GetResults().Save()
                        g_oPipeServer.SendMessage(oMsg)
                    End If
                End If

                If (Now - dStatusMarker).TotalMilliseconds > 100 Then
                    m_ofrmMain.UpdateStatus()
                    dStatusMarker = Now
                End If

                If (Now - dStatusMessageMarker).TotalMilliseconds > 500 Then
                    g_oPipeServer.SendMessage(BuildStatusMessage())
                    dStatusMessageMarker = Now
                End If


                ' A new M2M question resets the page counter, so its first period gets sent.
                If Not (oM2M Is oLastM2M) Then
                    oLastM2M = oM2M
                    iResultsPage = 0
                End If
                ' Results go out only when HighestPeriod grows: periods 1, 1, 2 on three ticks
                ' send twice.
                If Not (oM2M Is Nothing) AndAlso oM2M.HighestPeriod > iResultsPage Then
                    iResultsPage = oM2M.HighestPeriod

                    oMsg = g_oPipeServer.CreateMessage(ServerMessages.Slide_PollingUpdatedM2MResults)
                    FillM2MResultMessage(oMsg, oM2M)
                    g_oPipeServer.SendMessage(oMsg)
                End If

            Catch ex As Exception
            End Try

            ' Consumes the stop request and returns without restarting, which ends TermTimer's
            ' wait.
            If _KillTimer = True Then
                _KillTimer = False
                Return
            End If

            If Not tmrPeriodic Is Nothing Then
                tmrPeriodic.Start()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the M2M values as tab-separated text. Elapsed seconds are HighestPeriod times
    ''' PeriodLength divided by 1000, rounded by CInt, so period 6 with length 500 gives 3. The
    ''' first value is read unconditionally, so the list must hold at least one entry.
    ''' </summary>
    Private Sub FillM2MResultMessage(ByVal oMsg As TTMessage, ByVal oM2M As M2MQuestion)
        Dim oCalc As List(Of Double)
        Dim sCalc As String

        oCalc = oM2M.GetM2MResults()

        sCalc = CStr(oCalc(0))

        For lCalcIndex As Integer = 1 To oCalc.Count - 1
            sCalc = sCalc & vbTab & CStr(oCalc(lCalcIndex))
        Next

        oMsg.Value("Results") = sCalc
        oMsg.Value("Seconds") = CStr(CInt(oM2M.HighestPeriod * oM2M.PeriodLength / 1000))

    End Sub

    ''' <summary>
    ''' Forwards an apply-to-all setting change to the client and blocks until it answers or 30000
    ''' ms pass; the reply is not read.
    ''' </summary>
    Private Sub g_oSettings_ApplyAll(ByVal Setting As String, ByVal Value As String) _
    Handles g_oSettings.ApplyAll

        Dim oMsg As TTMessage

        oMsg = g_oPipeServer.CreateMessage(ServerMessages.Setting_ApplyAll)
        oMsg.Value("Setting") = Setting
        oMsg.Value("Value") = Value
        ' Send All Command - Slide (do nothing), TC (apply as default, if applicable)
        g_oPipeServer.WaitForResponse(oMsg, 30000)

    End Sub

    ''' <summary>
    ''' Refreshes the grid's settings when it exists and copies the enforce-list setting to the
    ''' response source.
    ''' </summary>
    Private Sub UpdateSettings()
        If Not (m_oGrid Is Nothing) AndAlso Not m_oGrid.IsDisposed Then
            m_oGrid.UpdateSettings()
        End If
        g_oResponseSource.EnforceParticipantList = g_oSettings.EnforceParticipantList
    End Sub

    ''' <summary>
    ''' Asks the client to start attendance; the attendance form itself opens when
    ''' Client_ShowAttendance is handled.
    ''' </summary>
    Friend Sub SendShowAttendance()
        g_oPipeServer.SendMessage(g_oPipeServer.CreateMessage(ServerMessages.Show_Attendance))
    End Sub

    Friend frmAttendanceForm As TTUserControls.frmAttendance = Nothing
    ''' <summary>
    ''' Closes the roll-call grid and shows a new attendance form modally. The form is the polling
    ''' object while the dialog is open; clearing it afterwards lets IsPolling report device polling
    ''' again.
    ''' </summary>
    Friend Sub ShowAttendance()
        responseDisplayBridge.CloseRollCallGrid()
        frmAttendanceForm = New TTUserControls.frmAttendance(g_oSettings, m_oSession, g_oResponseSource)
        ResponseDevices.SetPollingObject(frmAttendanceForm)
        SetForegroundWindow(m_ofrmMain.Handle)
        If m_ofrmMain Is Nothing OrElse m_ofrmMain.IsDisposed Then
            frmAttendanceForm.ShowDialog(Nothing)
        Else
            frmAttendanceForm.ShowDialog(m_ofrmMain)
        End If
        ResponseDevices.SetPollingObject(Nothing)
    End Sub

    ''' <summary>
    ''' Closes a visible attendance form. Otherwise attendance starts only when the toolbar button
    ''' is enabled and no modal or activity form is showing, and warns instead when there is neither
    ''' a response source nor simulation.
    ''' </summary>
    Friend Sub ToggleAttendance()
        If (Not frmAttendanceForm Is Nothing AndAlso Not frmAttendanceForm.IsDisposed AndAlso frmAttendanceForm.Visible = True) Then
            frmAttendanceForm.CloseForAttendanceShortcut()
        Else
            If m_ofrmMain.tsbAttendance.Enabled = True AndAlso Not isModalFormShowing() Then
                If Not g_oResponseSource.HasResponseSource AndAlso Not g_oResponseSource.UseSimulated Then
                    TTMsgBox.ShowForm(My.Resources.Localization.NoResponseSourceWarning,
                                          MsgBoxStyle.OkOnly,
                                          "", Nothing, "OK")
                Else
                    SendShowAttendance()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' True when any open form is modal or the activity form is visible.
    ''' </summary>
    Private Function isModalFormShowing() As Boolean
        Dim bRet As Boolean = False

        For Each frmOpen As Form In Application.OpenForms
            If frmOpen.Modal Then
                bRet = True
            End If
            If TypeOf (frmOpen) Is frmTPActivity AndAlso frmOpen.Visible Then
                bRet = True
            End If
        Next

        Return bRet
    End Function

    ''' <summary>
    ''' Runs real-time device registration for a roster that holds user information; auto, anonymous
    ''' or info-less lists only get a warning. The registration form is the polling object while its
    ''' dialog is open. If it polled, the user is asked whether to keep the registrations. Yes
    ''' writes them to the last opened .tplx file when the session list came from it, and to the
    ''' matching repository course otherwise.
    ''' </summary>
    Private Sub ShowRealTimeRegistration()
        Dim ofrm As frmRegistration

        If m_oSession.IsAutoList = True OrElse m_oSession.IsAnonymous = True OrElse m_oSession.ParticipantList.HasUserInformation() = False Then
            TTMsgBox.ShowForm(My.Resources.Localization.CanNotShowRealTimeWarning, MsgBoxStyle.OkOnly, "", Nothing, "OK")
        Else
            ofrm = New frmRegistration(m_oSession.ParticipantList, g_oResponseSource, g_oSettings)
            ResponseDevices.SetPollingObject(ofrm)
            SetForegroundWindow(m_ofrmMain.Handle)
            If m_ofrmMain Is Nothing OrElse m_ofrmMain.IsDisposed Then
                ofrm.ShowDialog()
            Else
                ofrm.ShowDialog(m_ofrmMain)
            End If
            If ofrm.HasPolled Then
                Analytics.PollingSession.used_real_time_registration = True
                Dim bRemainInRealTime As Boolean = False

                ' The prompt repeats only after a failed file save. A successful save, cancelling
                ' the password dialog, a course update or answering No all end the loop.
                While bRemainInRealTime = False
                    If TTMsgBox.ShowForm(My.Resources.Localization.RegistrationMakePermanent, MsgBoxStyle.YesNo, My.Resources.Localization.DeviceAssignmentComplete, Nothing, "OK") = Windows.Forms.DialogResult.Yes Then
                        Analytics.PollingSession.performed_permanent_device_registration = True
                        If _LastParticipantListType = ShowGUID(m_oSession.ParticipantList.GUID) Then
                            ofrm.ApplyRegistrations()
                            Dim oPLCopy = m_oSession.ParticipantList.MakeCopy(True)
                            ' An existing password is reused; without one, the user must create
                            ' one, and cancelling leaves the file unchanged.
                            If Not String.IsNullOrEmpty(oPLCopy.Password) Then
                                If Not TurningFileIO.SaveParticipantListFileWithPassword(oPLCopy, _LastParticipantListFile, oPLCopy.Password) Then
                                    TTMsgBox.ShowForm(My.Resources.Localization.ParticipantListCountNotBeUpdated, MsgBoxStyle.OkOnly, My.Resources.Localization.ParticipantListUpdateFailed, Nothing, "OK")
                                    bRemainInRealTime = False
                                Else
                                    bRemainInRealTime = True
                                End If
                            Else
                                Dim ofrmPW As New frmCreatePassword
                                ofrmPW.StartPosition = FormStartPosition.CenterScreen
                                Dim dlgResult As DialogResult
                                If Not m_ofrmMain Is Nothing AndAlso Not m_ofrmMain.IsDisposed Then
                                    dlgResult = ofrmPW.ShowDialog(m_ofrmMain)
                                Else
                                    dlgResult = ofrmPW.ShowDialog()
                                End If
                                If dlgResult = DialogResult.Cancel Then
                                    bRemainInRealTime = True
                                Else
                                    Dim PW As String = ofrmPW.Password
                                    If Not TurningFileIO.SaveParticipantListFileWithPassword(oPLCopy, _LastParticipantListFile, PW) Then
                                        TTMsgBox.ShowForm(My.Resources.Localization.ParticipantListCountNotBeUpdated, MsgBoxStyle.OkOnly, My.Resources.Localization.ParticipantListUpdateFailed, Nothing, "OK")
                                        bRemainInRealTime = False
                                    Else
                                        bRemainInRealTime = True
                                    End If
                                End If
                            End If
                        Else
                            ofrm.ApplyRegistrations()
                            Dim ofrmCourse As TTCourseInfo = Repository.FindCourse(m_oSession.ParticipantList.GUID)
                            If Not ofrmCourse Is Nothing Then
                                Dim oCourse As TTCourse = ofrmCourse.OpenCourse
                                ' The course takes a copy of the session list, and
                                ' m_oParticipantList is reloaded from the course's master list.
                                oCourse.UpdateParticipantList(m_oSession.ParticipantList.MakeCopy(True), False, False)
                                m_oParticipantList = oCourse.MasterList.MakeCopy(True)
                            End If
                            bRemainInRealTime = True
                        End If
                    Else
                        'exiting real time registration
                        bRemainInRealTime = True
                    End If
                End While

            End If
            ResponseDevices.SetPollingObject(Nothing)
        End If

    End Sub

    ''' <summary>
    ''' A minimized window is restored (and shown first if hidden), a hidden one is shown on top,
    ''' and a visible one is hidden.
    ''' </summary>
    Friend Sub ToggleMessagingWindow()
        If messagingBridge.MessagingForm.WindowState = FormWindowState.Minimized Then
            'minimized, must restore before showing
            If messagingBridge.MessagingForm.Visible = False Then
                messagingBridge.MessagingForm.TopMost = True
                messagingBridge.MessagingForm.Show()
            End If
            messagingBridge.MessagingForm.TopMost = True
            messagingBridge.MessagingForm.WindowState = FormWindowState.Normal
        ElseIf messagingBridge.MessagingForm.Visible = False Then
            messagingBridge.MessagingForm.TopMost = True
            messagingBridge.MessagingForm.Show()
        Else
            messagingBridge.MessagingForm.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Removing a question disables the delete button and zeroes the response label.
    ''' </summary>
    Private Sub m_oSession_QuestionRemoved(ByVal question As Lorvonia.TTSessionLibrary.ITTQuestion) Handles m_oSession.QuestionRemoved
        m_ofrmMain.tsbDeleteLastQuestion.Enabled = False
        m_ofrmMain.lblResponses.Text = "0"
    End Sub
    ''' <summary>
    ''' After confirmation, removes the session's last question only when a current question exists.
    ''' It then saves session data, refreshes the monitor, closes data slicing, clears the response
    ''' displays and ends review. The delete button is disabled after any confirmed attempt.
    ''' </summary>
    Friend Sub RemoveLastQuestion()

        If TTMsgBox.ShowForm(My.Resources.Localization.DeleteConfirmWarning,
                             MsgBoxStyle.OkCancel,
                             My.Resources.Localization.DeleteConfirmTitle,
                             Nothing, My.Resources.Localization.Delete) = DialogResult.OK Then

            If Not m_oSession.CurrentQuestion Is Nothing Then

                m_oSession.RemoveLastQuestion()
                TurningFileIO.SaveSessionData(m_oSession)
                If Not m_frmPMonitor Is Nothing AndAlso Not m_frmPMonitor.IsDisposed Then
                    m_frmPMonitor.UpdateGrids()
                End If
                If Not m_ofrmDataSlicing Is Nothing AndAlso Not m_ofrmDataSlicing.IsDisposed Then
                    m_ofrmDataSlicing.Close()
                End If
                responseDisplayBridge.ClearResponseData()

                frmDataSlicingBar.HideForm()
                g_oResponseSource.EndReview()
                Analytics.PollingSession.delete_last_question_count += 1

            End If
            m_ofrmMain.tsbDeleteLastQuestion.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' True while the client runs its own countdown for the current poll; set by PollQuestion and
    ''' cleared by ShowTimer.
    ''' </summary>
    Friend disableCountdownTimer As Boolean = False

    ''' <summary>
    ''' Builds the spoken status for accessibility for three cases: no slide displayed, polling in
    ''' progress, or after a poll. While polling it gives the response count (x of y when a response
    ''' counter is active), the seconds left from the local or the client's countdown, and live
    ''' results when they are on. After a poll it reads the last question's results and the
    ''' requested statistics, rounded to two places.
    ''' </summary>
    Friend Function BuildStatusSpeech() As String
        Dim sSpeech As String = Nothing

        If String.IsNullOrEmpty(DisplayedSlideId) Then
            sSpeech = My.Resources.Accessibility.NoStatus
        ElseIf IsPolling Then
            If _ExpectedParticipantCount <> 0 Then
                sSpeech = DisplayString(My.Resources.Accessibility.XofYResponses, CStr(ResponseCount), CStr(_ExpectedParticipantCount))
            Else
                sSpeech = DisplayString(My.Resources.Accessibility.XResponses, CStr(ResponseCount))
            End If
            If _timer IsNot Nothing AndAlso _timer.Visible Then
                sSpeech = sSpeech & vbCrLf & DisplayString(My.Resources.Accessibility.XSecondsRemaining, CStr(CInt(_timer.TimeLeft)))
            ElseIf _powerpointCountdownTime > 0 Then
                sSpeech = sSpeech & vbCrLf & DisplayString(My.Resources.Accessibility.XSecondsRemaining, CStr(_powerpointCountdownTime))
            End If
            If _LiveResults Then
                sSpeech = sSpeech & vbCrLf & BuildResultsSpeech(m_oSession.CurrentQuestion.GetResults())
            End If
        ElseIf m_oSession.LastQuestion IsNot Nothing Then
            Dim oResults As TTResults = m_oSession.LastQuestion.GetResults()
            ' sSpeech is still Nothing here, so this text starts with a line break.
            sSpeech = sSpeech & vbCrLf & BuildResultsSpeech(oResults)
            If _usingMean Then
                sSpeech = sSpeech & vbCrLf & DisplayString(My.Resources.Accessibility.MeanIs, CStr(Math.Round(oResults.Mean, 2)))
            End If
            If _usingMedian Then
                sSpeech = sSpeech & vbCrLf & DisplayString(My.Resources.Accessibility.MedianIs, CStr(Math.Round(oResults.Median, 2)))
            End If
            If _usingStandardDeviation Then
                sSpeech = sSpeech & vbCrLf & DisplayString(My.Resources.Accessibility.StandardDeviationIs, CStr(Math.Round(oResults.StandardDeviation, 2)))
            End If
            If _usingVariance Then
                sSpeech = sSpeech & vbCrLf & DisplayString(My.Resources.Accessibility.VarianceIs, CStr(Math.Round(oResults.Variance, 2)))
            End If
        End If

        Return sSpeech
    End Function

    ''' <summary>
    ''' One line per result: its bullet or name, then either the count or a whole percentage of the
    ''' divisor chosen by the setting. CInt rounds halves to even, so 3 of 8 gives 37.5 and speaks
    ''' 38; a zero divisor speaks 0%.
    ''' </summary>
    Friend Function BuildResultsSpeech(ByVal results As TTResults) As String
        Dim sSpeech As String = ""
        Dim dDivisor As Double = 0

        Select Case g_oSettings.TPResponseDivisor
            Case TTChart.ITTChartSettings.TTResponseDivisor.Respondents
                dDivisor = results.Responders
            Case TTChart.ITTChartSettings.TTResponseDivisor.Participants
                dDivisor = results.Participants
            Case Else
                dDivisor = results.Responses
        End Select

        For Each oResult As TTResult In results.Results
            If _labelFormattedAsBullets Then
                sSpeech = sSpeech & oResult.Bullet & " "
            Else
                sSpeech = sSpeech & oResult.Name & " "
            End If
            If Not _showPercent Then
                sSpeech = sSpeech & CStr(oResult.Count) & vbCrLf
            Else
                sSpeech = sSpeech & CStr(CInt(IIf(dDivisor = 0, 0, oResult.Count * 100 / dDivisor))) & "%" & vbCrLf
            End If
        Next

        Return sSpeech
    End Function

    ''' <summary>
    ''' New messages raise the main form's feedback notice.
    ''' </summary>
    Private Sub messagingBridge_RaiseNotification() Handles messagingBridge.RaiseNotification
        m_ofrmMain.Feedback_NewFeedback()
    End Sub

    Private Sub g_oSettings_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) _
    Handles g_oSettings.PropertyChanged
        ' Only a ResponseWareTextOnly change is pushed to the client, and only while the pipe is
        ' connected.
        If e.PropertyName = "ResponseWareTextOnly" AndAlso g_oPipeServer.IsConnected Then
            Dim oMsg As TTMessage
            oMsg = g_oPipeServer.CreateMessage(ServerMessages.Settings_Updated)
            oMsg.Value("Settings") = SettingsIO.Save()
            g_oPipeServer.SendMessage(oMsg)
        End If
    End Sub

    ''' <summary>
    ''' Orders course infos by name without regard to case, for the option list in BuildCourseList.
    ''' </summary>
    Private Class CourseSorter
        Implements IComparer(Of TTCourseInfo)
        Public Function Compare(x As TTCourseInfo, y As TTCourseInfo) As Integer Implements IComparer(Of TTCourseInfo).Compare
            Return String.Compare(x.Name, y.Name, True)
        End Function
    End Class

End Module
