' Anywhere polling as the main program starts it: the bar and its controller, shown until the bar closes.
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTResponseSources

Public Module TPAWShowBar

    ''' <summary>
    ''' Blocks until the bar is closed. The course gives the participant list (Auto and Anonymous are
    ''' the shared special courses); an empty QuestionListFile polls without a list.
    ''' </summary>
    Public Sub Show(ByVal QuestionListFile As String, ByVal CourseInfo As TTCourseInfo, ByVal oSettings As iTTTPAWSettings, ByVal oRS As TTResponseSource)
        TTLog.LogMessage(TTLog.LogEventType.Info, "Launch", Nothing)

        AnywhereObject = New AnyWhereController()
        AnywhereObject.Initialize(oRS, oSettings)

        If CourseInfo Is Repository.Anonymous Then
            AnywhereObject.MakeAnonymousList()
        ElseIf CourseInfo IsNot Nothing AndAlso CourseInfo IsNot Repository.Auto AndAlso CourseInfo.OpenCourse IsNot Nothing AndAlso CourseInfo.OpenCourse.MasterList IsNot Nothing Then
            AnywhereObject.ChangeParticipantList(CourseInfo.OpenCourse.MasterList)
        Else
            AnywhereObject.MakeAutoList()
        End If

        If Not String.IsNullOrEmpty(QuestionListFile) Then
            AnywhereObject.QuestionList = Repository.LoadQuestionListFile(QuestionListFile, Repository.WorkingQuestionListPath, True)
        End If

        ' launch the main form
        Dim oMainForm As New frmMainAnyWhere()
        AnywhereObject.MainForm = oMainForm
        AnywhereObject.AttachPollingViewer(oMainForm)
        AnywhereObject.AttachSessionViewer(oMainForm)
        AnywhereObject.AttachParticipantListViewer(oMainForm)
        AnywhereObject.AttachMessagingViewer(oMainForm)
        oMainForm.Show()

        ' DoEvents keeps the bar responsive; the loop ends once the bar is hidden or closed, and
        ' Sleep(1) stops it spinning a core.
        While oMainForm.Visible
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(1)
        End While

        AnywhereObject.DetachPollingViewer(oMainForm)
        AnywhereObject.DetachSessionViewer(oMainForm)
        AnywhereObject.DetachParticipantListViewer(oMainForm)
        AnywhereObject.DetachMessagingViewer(oMainForm)
        oMainForm.Dispose()
        AnywhereObject.Dispose(False)
        AnywhereObject = Nothing

        Recovery.DeleteRecoveryFiles()
        TTLog.LogMessage(TTLog.LogEventType.Info, "Exit", Nothing)
    End Sub

End Module
