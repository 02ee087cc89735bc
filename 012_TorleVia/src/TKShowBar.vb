' Runs one self-paced session: it stores the course, participant list, settings and response
' source in module state, prepares the session folder, devices and messaging bridge, then shows
' the main form. It blocks until that form is hidden or cleared, then tears down response services
' and deletes recovery files.
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports Turning.Messaging
Imports Lorvonia.TTResponseSources

Public Module TKShowBar

    Public Sub Show(ByVal QuestionListFile As String, ByVal CourseInfo As Turning.Repository.TTCourseInfo, ByVal oSettings As ITTTKSettings, ByVal oRS As Lorvonia.TTResponseSources.TTResponseSource)
        Turning.Repository.TTLog.LogMessage(TTLog.LogEventType.Info, "Launch", Nothing)
        m_QuestionListFile = QuestionListFile
        m_ParticipantList = Nothing
        m_CourseInfo = CourseInfo
        ' Auto and Anonymous are matched by reference, so either sentinel object skips the
        ' participant lookup below.
        m_Auto = (m_CourseInfo Is Repository.Auto)
        m_Anonymous = (m_CourseInfo Is Repository.Anonymous)

        ' The participant list stays Nothing unless a real course has an open course with a master
        ' list.
        If m_CourseInfo IsNot Nothing AndAlso m_CourseInfo IsNot Repository.Auto AndAlso m_CourseInfo IsNot Repository.Anonymous AndAlso m_CourseInfo.OpenCourse IsNot Nothing AndAlso m_CourseInfo.OpenCourse.MasterList IsNot Nothing Then
            m_ParticipantList = m_CourseInfo.OpenCourse.MasterList
        End If

        g_oResponseSource = oRS
        g_oSettings = oSettings
        m_QuestionPath = Repository.WorkingQuestionListPath


        m_WorkingSessionPath = Repository.ActiveSessionPath
        If Not IO.Directory.Exists(m_WorkingSessionPath) Then IO.Directory.CreateDirectory(m_WorkingSessionPath)
        m_oSession = New TTSession(TTSessionType.TorleVia)
        m_oSession.WorkingDirectory = m_WorkingSessionPath

        ResponseDevices.Initialize(g_oResponseSource)

        ' ResponseWare is reset only if the source, read after Initialize, reports it.
        If ResponseDevices.m_oResponseSource.HasResponseWare Then
            ResponseWare.ResetResponseWare()
        End If
        messagingBridge = New MessagingBridge()
        messagingBridge.SetSession(m_oSession)

        ClearPulseQuestionListWarning()
        m_bSetQuestionStartTime = True

        frmInvalidResponse.Clear()
        frmInvalidDevice.Clear()
        frmInvalidVersion.Clear()

        Repository.Analytics.EnteringSelfPaced()

        ' launch the main form
        m_ofrmMain = New frmMainSelfPaced()

        m_ofrmMain.Show()
        ResponseWare.Initilize()


        ' Pumps Windows messages by hand so the form stays responsive while Show blocks; Sleep(1)
        ' yields the CPU between passes.
        While (m_ofrmMain IsNot Nothing AndAlso m_ofrmMain.Visible)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(1)
        End While

        Repository.Analytics.LeavingSelfPaced()
        ResponseWare.Dispose()
        ResponseDevices.Dispose()
        messagingBridge.Dispose()
        messagingBridge = Nothing

        Repository.Recovery.DeleteRecoveryFiles()

        Turning.Repository.TTLog.LogMessage(TTLog.LogEventType.Info, "Exit", Nothing)
    End Sub

End Module
