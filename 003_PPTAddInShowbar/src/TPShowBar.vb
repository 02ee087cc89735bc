' Runs the presentation-side polling bar and keeps its shared state in module fields.
' SetInformation is called first to store the question list path and pick a participant-list mode.
' Show then builds a session in that mode and wires the response devices, grids, bridges and main
' form to it. It then pumps Windows messages until the pipe client disconnects, and afterwards
' tears everything down in order and resets the mode. ShowSlide and HideSlide push an image to the
' connected response server, using showingSlide to track whether a slide is up.
Imports System.IO
Imports System.Threading
Imports System.Diagnostics
Imports MivoRia
Imports Turning.TTQuestionLibrary
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports Turning.TTNamedPipe
Imports System.Windows.Forms
Imports Turning.TTUserControls
Imports Turning.TTParticipantEditor
Imports Turning.TTReports
Imports CYVIRO
Imports Turning.Repository
Imports Lorvonia.MelveRen


Public Module TPShowBar
    ''' <summary>
    ''' Private copy of the course master list, filled only when SetInformation picks the PLIST
    ''' mode; Show applies it to the new session.
    ''' </summary>
    Friend m_oParticipantList As TTParticipantList
    Friend sQuestionListFile As String
    Friend m_frmCustom As frmCustomQuestion
    Friend m_frmPMonitor As frmParticipantMonitor
    Friend m_frmReports As frmReports
    Friend m_frmStandards As frmTPStandards

    Public Const AUTO As String = "auto"
    Public Const ANONYMOUS As String = "anonymous"
    Public Const PLIST As String = "plist"
    Public Const BROWSE As String = "browse"

    ''' <summary>
    ''' Participant-list mode read by Show. It starts as AUTO and Show sets it back to AUTO when it
    ''' finishes, so a later Show without a new SetInformation call uses the auto list.
    ''' </summary>
    Friend m_oPListType As String = AUTO

    Public showingSlide As Boolean = False

    Public Sub ShowSlide(image As Byte())

        ' Ends any slide already shown, so at most one uploaded slide is active at a time.
        HideSlide()

        Try
            ' With no connection nothing is uploaded and showingSlide stays False, so a later
            ' HideSlide does nothing.
            If ResponseWareServer.GetInstance().IsConnected Then
                ' The upload returns a URL, and the slide sent to the server is built from that
                ' URL rather than from the bytes.
                Dim slideUrl As String = ContentServer.Instance.UploadImage("image.jpg", image, True)
                Dim baseSlide = RWBaseSlide.Create(slideUrl)
                ResponseWareServer.GetInstance().ShowSlide(baseSlide)

                showingSlide = True
            End If
        Catch ex As Exception
            ' Upload or show failures are only logged; the caller is not told and showingSlide
            ' keeps its previous value.
            Call Turning.Repository.TTLog.LogMessage(TTLog.LogEventType.One, ex.Message, vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Public Sub HideSlide()

        If showingSlide Then
            ' The flag is cleared before the server call, so the slide counts as hidden even if
            ' the server has dropped or EndPolling throws.
            showingSlide = False
            If ResponseWareServer.GetInstance().IsConnected Then
                Try
                    ResponseWareServer.GetInstance().EndPolling(True)
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the question list path in every case; a Nothing course returns early and leaves the
    ''' current list mode unchanged.
    ''' </summary>
    Public Sub SetInformation(ByVal sQuestionList As String, ByVal oCourseInfo As TTCourseInfo)

        Call Turning.Repository.TTLog.LogTrace(TTLog.LogEventType.Three, "Question Lists", sQuestionList)
        sQuestionListFile = sQuestionList
        If oCourseInfo Is Nothing Then
            Return
        End If
        Call Turning.Repository.TTLog.LogTrace(TTLog.LogEventType.Two, "Course Info", oCourseInfo.Name)

        If oCourseInfo.IsSpecialCourse Then
            ' Reference comparison: only the shared repository anonymous course object selects
            ' ANONYMOUS, and every other special course falls back to AUTO.
            If oCourseInfo Is Repository.Anonymous Then
                m_oPListType = ANONYMOUS
            Else
                m_oPListType = AUTO
            End If
        Else
            m_oPListType = PLIST
            ' A copy of the master list is taken (MakeCopy(False)), so the session gets a separate
            ' list object rather than the course's own.
            m_oParticipantList = oCourseInfo.OpenCourse.MasterList.MakeCopy(False)
        End If
        Return

    End Sub

    Public Sub Show(ByVal oServer As TTPipeServer, ByVal oSettings As iTTTPSettings, ByVal oRS As TTResponseSource)

        Try
            Call Turning.Repository.TTLog.LogMessage(TTLog.LogEventType.Two, "Start", Nothing)
            ' Response source errors stay suppressed during start-up and teardown and are
            ' re-enabled only inside the message loop.
            oRS.SuppressResponseSourceErrors = True

            m_Auto = True
            m_Anonymous = False

            g_oResponseSource = oRS
            g_oSettings = oSettings

            m_QuestionPath = Turning.Repository.Repository.WorkingQuestionListPath
            m_WorkingSessionPath = Turning.Repository.Repository.ActiveSessionPath
            ' The session folder is created if missing and then emptied further down, so a new
            ' session never sees files left by a previous run.
            If Directory.Exists(m_WorkingSessionPath) = False Then Directory.CreateDirectory(m_WorkingSessionPath)

            m_oSession = New TTSession(TTSessionType.DraleZa)
            m_oSession.WorkingDirectory = m_WorkingSessionPath


            ' BROWSE has no case here, so in that mode no participant-list method is called on the
            ' session.
            Select Case m_oPListType
                Case AUTO : m_oSession.MakeAutoList()
                Case ANONYMOUS : m_oSession.MakeAnonymous()
                Case PLIST
                    m_oSession.ApplyParticipantList(m_oParticipantList, Nothing, False)
            End Select

            'make sure this is set correctly for the session
            m_oSession.SessionType = TTSessionType.DraleZa
            m_oSession.ProductName = My.Application.Info.ProductName
            m_oSession.ProductVersion = Application.ProductVersion


            Call Turning.Repository.TTDirectory.ClearFolder(m_oSession.WorkingDirectory)
            Call Turning.Repository.TTDirectory.ClearFolder(Turning.Repository.Repository.PresentationsPath)


            g_oPipeServer = oServer

            Call ResponseDevices.Initialize(g_oResponseSource)

            messagingBridge = New MessagingBridge

            messagingBridge.SetSession(m_oSession)

            AddHandler frmDataSlicingBar.DemographicChanged, AddressOf DataSliced

            If m_oSession.IsAnonymous OrElse m_oSession.IsAutoList Then
                ' Auto and anonymous sessions pass no list to the devices; only PLIST mode hands
                ' over the session's participant list.
                Call ResponseDevices.SetParticipantList(Nothing)
            Else
                Call ResponseDevices.SetParticipantList(m_oSession.ParticipantList)
            End If
            ' starts response grids and launches them if they are in anonymous mode
            Call ResponseGrids.Initialize()

            responseDisplayBridge = New ResponseDisplayBridge

            responseDisplayBridge.SetSession(m_oSession)

            InClosing = False

            m_ofrmMain = New frmShowbar
            ' The main form is forced to create its handle before the timer and keystroke sync
            ' object are attached to it.
            m_ofrmMain.ForceCreate()
            Call InitTimer(m_ofrmMain)

            ' An existing sync object is kept; the main form is used only when none is set.
            If Turning.Repository.TTKeystrokes.SyncObject Is Nothing Then TTKeystrokes.SyncObject = m_ofrmMain

            TPShortcutKeys.Initialize()

            'Mark the server as connected to DraleZa
            Call g_oPipeServer.SendMessage(g_oPipeServer.CreateMessage(Messages.ServerMessages.ServerConnected, 0))

            CYVIRO.TTMessageBox.ScreenToCenter = Centering.GetPowerPointScreen

            ScreenReader.Initialize()

            Call g_oResponseSource.EnteringPresentationApp()
            Analytics.EnteringPowerPoint()


            ' main thread: show TurningBar until disconnected or exiting
            While g_oPipeServer.IsConnected

                ' test for closing problem
                If InClosing AndAlso ClosingStart.AddSeconds(15) < Now Then
                    ' Safety net for a stuck close: if closing started more than 15 seconds ago,
                    ' for example at 10:00:00 with Now past 10:00:15, the pipe is dropped so the
                    ' loop ends and teardown runs.
                    g_oPipeServer.Disconnect()
                End If

                oRS.SuppressResponseSourceErrors = False
                ' DoEvents keeps this thread's forms responsive, and the 1 ms sleep stops the loop
                ' from spinning a full core.
                Call Application.DoEvents()
                Call Thread.Sleep(1)
            End While

            oRS.SuppressResponseSourceErrors = True

            ScreenReader.Terminate()


            ' Teardown starts here, once the pipe is no longer connected.
            Call g_oResponseSource.LeavingPresentationApp()
            Analytics.LeavingPowerPoint()
            CYVIRO.TTMessageBox.ScreenToCenter = Nothing

            Turning.Repository.TTLog.LogTrace(TTLog.LogEventType.Two, "Exiting - START", Nothing)


            If Not m_frmPMonitor Is Nothing Then
                If Not m_frmPMonitor.IsDisposed Then m_frmPMonitor.Close()
            End If


            'Need to make the closing session form, so that it takes up the screen
            frmClosingPowerPoint.ShowForm()

            'clean up our bridge setting
            'mainly this will turn off the session->DisplayResponses event handler
            '  which is used only to prevent extra calls to PPT.Documents.? during closing processing...
            messagingBridge.Dispose()
            messagingBridge = Nothing
            responseDisplayBridge.Dispose()
            responseDisplayBridge = Nothing

            'Prompt to save if the session has changed/save a backup if no changes
            If Not CheckDirtySave(True) Then
                'Also save as a backup
                If g_oSettings.BackupSessions Then Call Turning.Repository.TurningFileIO.SaveBackupSessionFile(m_oSession)
            End If

            Analytics.EndPollingSession(m_oSession)
            Recovery.DeleteRecoveryFiles()

            Call frmClosingPowerPoint.DeleteForm()

            Call Turning.Repository.TTLog.LogTrace(TTLog.LogEventType.Two, "Exiting - frmClosingPowerPoint.DeleteForm()", Nothing)

            ' Resets the mode so the next Show defaults to the auto list.
            m_oPListType = AUTO

            ' The timer is stopped before the session and pipe references are cleared below.
            Call ControlModule.TermTimer()

            ' terminate response grids
            If Not ResponseGrids.m_oGrid Is Nothing Then
                ResponseGrids.m_oGrid.Close()
                ResponseGrids.m_oGrid = Nothing
            End If

            g_oResponseSource = Nothing
            m_QuestionPath = Nothing
            m_WorkingSessionPath = Nothing
            m_oSession = Nothing
            g_oPipeServer = Nothing

            Turning.Repository.TTLog.LogTrace(TTLog.LogEventType.Two, "Exiting - Object Disposing 1", Nothing)

            TPShortcutKeys.Dispose()
            ResponseDevices.Terminate()
            m_ofrmMain.Close()
            m_ofrmMain.Dispose()

            Turning.Repository.TTLog.LogTrace(TTLog.LogEventType.Two, "Exiting - Object Disposing 2", Nothing)

            ' The connection info form may never have been opened or may already be disposed, so
            ' both are checked before closing it.
            If Not m_ofrmConnectionInfo Is Nothing AndAlso Not m_ofrmConnectionInfo.IsDisposed Then
                m_ofrmConnectionInfo.Close()
                m_ofrmConnectionInfo.Dispose()
            End If
            g_oPipeServer = Nothing
            g_oSettings = Nothing

        Catch ex As Exception
            'Since this is for debug purposes for the most part we do not need to call the local log at this point.
            Call Turning.Repository.TTLog.LogMessage(TTLog.LogEventType.One, ex.Message, vbCrLf & ex.StackTrace)
            ' Any failure in set-up, the loop or teardown ends the method here, and the steps
            ' after the failing one are skipped.
            Call TTExceptionForm.Display(ex, "TPShowBar.Show")
        End Try
        ' Runs whether Show finished normally or through the catch, so the response source is
        ' never left suppressed.
        oRS.SuppressResponseSourceErrors = False
        Call Turning.Repository.TTLog.LogMessage(TTLog.LogEventType.Two, "Exit", Nothing)
    End Sub

    Sub DisplayProgressForm(ByVal sDisplayText As String)
        ' Starts the shared progress form with the given text; the three flags are passed through
        ' to StartProgress.
        Call frmProgress.GetForm.StartProgress(sDisplayText, False, True, False)
    End Sub


End Module
