' Message boxes handed to the UI part, and the gradebook server's client (grade columns posted as JSON over HTTP).
Imports System.Net
Imports Newtonsoft.Json.Linq

Partial Public Module Repository

    ''' <summary>What a message box shows and, after it closes, what the user chose.</summary>
    Public Class TTMessageBoxDetails
        ''' <summary>
        ''' One button of the box: the result it stands for and its caption. Text stays Nothing
        ''' until SetButtonText sets it.
        ''' </summary>
        Public Class ActionButton
            Public Property Action As MsgBoxResult
            Public Property Text As String
        End Class

        Public Property Title As String
        Public Property Message As String
        Public Property MessageAlign As ContentAlignment = ContentAlignment.MiddleLeft
        Public Property SuppressMessage As String
        Public Property SuppressState As Boolean
        ''' <summary>
        ''' Stays Cancel until Display stores the result of the box that was shown.
        ''' </summary>
        Public Property Result As MsgBoxResult = MsgBoxResult.Cancel
        Public ReadOnly Property ActionButtons As New List(Of ActionButton)
        ''' <summary>
        ''' Kept so Display can pass the same style to MsgBox when no handler is registered.
        ''' </summary>
        Friend ReadOnly Style As MsgBoxStyle

        ''' <summary>Buttons from the style's button group, as MsgBox has them.</summary>
        Public Sub New(ByVal style As MsgBoxStyle, ByVal sPrompt As String, ByVal sTitle As String)
            Me.Style = style
            Message = sPrompt
            Title = sTitle
            Dim actions As MsgBoxResult()
            ' Only the low four bits, the button group, are compared, so icon and default-button
            ' flags in style do not change the buttons. YesNo Or Question gives Yes and No; OkOnly
            ' and any group not listed give a single Ok button.
            Select Case style And &HF
                Case MsgBoxStyle.OkCancel : actions = {MsgBoxResult.Ok, MsgBoxResult.Cancel}
                Case MsgBoxStyle.AbortRetryIgnore : actions = {MsgBoxResult.Abort, MsgBoxResult.Retry, MsgBoxResult.Ignore}
                Case MsgBoxStyle.YesNoCancel : actions = {MsgBoxResult.Yes, MsgBoxResult.No, MsgBoxResult.Cancel}
                Case MsgBoxStyle.YesNo : actions = {MsgBoxResult.Yes, MsgBoxResult.No}
                Case MsgBoxStyle.RetryCancel : actions = {MsgBoxResult.Retry, MsgBoxResult.Cancel}
                Case Else : actions = {MsgBoxResult.Ok}
            End Select
            For Each a In actions
                ActionButtons.Add(New ActionButton With {.Action = a})
            Next
        End Sub

        Public Sub SetButtonText(ByVal action As MsgBoxResult, ByVal sText As String)
            ' Sets the caption of every button with that action. An action with no button changes
            ' nothing.
            For Each b In ActionButtons.Where(Function(x) x.Action = action)
                b.Text = sText
            Next
        End Sub
    End Class

    ''' <summary>Shows message boxes through the routine the UI part registers in DisplayHandler (CYVIRO's TTMessageBox.Display).</summary>
    Public NotInheritable Class TTMessageBox
        Public Shared Property DisplayHandler As Func(Of TTMessageBoxDetails, IWin32Window, MsgBoxResult)

        ''' <summary>Without a registered routine the details go to a plain message box.</summary>
        Public Shared Function Display(ByVal details As TTMessageBoxDetails, ByVal owner As IWin32Window) As MsgBoxResult
            ' The result is stored on details as well as returned, so code holding only details
            ' can read the choice.
            details.Result = If(DisplayHandler IsNot Nothing, DisplayHandler(details, owner), MsgBox(details.Message, details.Style, details.Title))
            Return details.Result
        End Function
    End Class

    Public Interface ITurningTask
        Enum TaskState
            None
            NotStarted
            Running
            Completed
            Failed
            Cancelled
        End Enum
        ReadOnly Property Status As TaskState
        Sub ClearTask()
    End Interface

    ''' <summary>An upload of one grade column, run in the background.</summary>
    Public Class GradebookTask
        Implements ITurningTask

        ''' <summary>
        ''' Stays NotStarted until Start or Fail is called.
        ''' </summary>
        Private _status As ITurningTask.TaskState = ITurningTask.TaskState.NotStarted
        Public ReadOnly Property ColumnId As String
        Public ReadOnly Property Comment As String

        Friend Sub New(ByVal sColumnId As String, ByVal sComment As String)
            ColumnId = sColumnId
            Comment = sComment
        End Sub

        Public ReadOnly Property Status As ITurningTask.TaskState Implements ITurningTask.Status
            Get
                Return _status
            End Get
        End Property

        Friend Sub Start(ByVal work As Func(Of Boolean))
            ' Running is set before the work is queued, so a caller checking Status right after
            ' Start never sees NotStarted. The pool thread later sets Completed or Failed from the
            ' Boolean the work returns.
            _status = ITurningTask.TaskState.Running
            Threading.ThreadPool.QueueUserWorkItem(Sub() _status = If(work(), ITurningTask.TaskState.Completed, ITurningTask.TaskState.Failed))
        End Sub

        Friend Sub Fail()
            ' Used for a task whose upload never ran; see CreateUploadFailedTask.
            _status = ITurningTask.TaskState.Failed
        End Sub

        ''' <summary>Forgets a finished task.</summary>
        Public Sub ClearTask() Implements ITurningTask.ClearTask
            ' Removes the task from the Tasks list of the one shared server instance.
            GradebookServer.Instance.Tasks.Remove(Me)
        End Sub
    End Class

    ''' <summary>
    ''' The gradebook server's client: POST {TTConfig.GradebookUrl}/courses/{course}/columns/{column} with
    ''' {"title","comment","maxPoints","grades":[{"participantId","turningId","lmsId","points"}]}; any 2xx reply is success.
    ''' </summary>
    Public NotInheritable Class GradebookServer
        Public Enum TotalColumnEnum
            Performance
            Participation
            Points
        End Enum

        ''' <summary>
        ''' The single shared instance; GradebookTask.ClearTask removes tasks from its Tasks list.
        ''' </summary>
        Public Shared ReadOnly Property Instance As New GradebookServer
        ''' <summary>
        ''' Holds each task made by UploadSessionGrades or CreateUploadFailedTask until ClearTask
        ''' removes it.
        ''' </summary>
        Public ReadOnly Property Tasks As New List(Of GradebookTask)

        Private Function Post(ByVal courseID As Guid, ByVal sColumnId As String, ByVal sTitle As String, ByVal sComment As String, ByVal dMax As Double,
                              ByVal grades As IEnumerable(Of KeyValuePair(Of TTParticipant, Double))) As Boolean
            ' One JSON object per participant goes into the grades array, carrying all three of
            ' the participant's ids with the points.
            Dim body As New JObject From {{"title", sTitle}, {"comment", sComment}, {"maxPoints", dMax},
                {"grades", New JArray(grades.Select(Function(g) New JObject From {{"participantId", g.Key.ID}, {"turningId", g.Key.TurningId}, {"lmsId", g.Key.LmsId}, {"points", g.Value}}))}}
            Try
                Using client As New WebClient
                    client.Headers(HttpRequestHeader.ContentType) = "application/json"
                    ' TrimEnd keeps a trailing "/" in the configured URL from doubling. The column
                    ' id is escaped because it becomes a path segment. WebClient raises
                    ' WebException for an error reply or a failed connection.
                    client.UploadString(TTConfig.GradebookUrl.TrimEnd("/"c) & "/courses/" & courseID.ToString & "/columns/" & Uri.EscapeDataString(sColumnId), "POST", body.ToString)
                End Using
                Return True
            Catch ex As WebException
                ' Only WebException is caught; it is logged with the column id, and False tells
                ' the caller that the upload failed.
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Gradebook upload " & sColumnId, ex.Message)
                Return False
            End Try
        End Function

        Private Shared Function Grades(ByVal oMeta As TTSessionMetaData, ByVal participants As List(Of TTParticipant), ByVal points As Func(Of TTGradeEntry, Double)) As List(Of KeyValuePair(Of TTParticipant, Double))
            ' Every participant is sent. Anyone without metadata or without a grade entry gets 0,
            ' so three participants where one has no entry give three grades, one of them 0.
            Return participants.Select(Function(p) New KeyValuePair(Of TTParticipant, Double)(p, If(oMeta Is Nothing OrElse oMeta.GradeEntry(p.ID) Is Nothing, 0, points(oMeta.GradeEntry(p.ID))))).ToList
        End Function

        ''' <summary>Uploads a saved session's grades in the background; the column id is known at once.</summary>
        Public Function UploadSessionGrades(ByVal oSession As TTSession, ByVal sComment As String, ByVal participants As List(Of TTParticipant), ByVal sColumnId As String) As GradebookTask
            ' A missing column id becomes a new GUID. It is fixed before the upload starts, so the
            ' caller can read it from the task at once.
            Dim oTask As New GradebookTask(If(sColumnId, Guid.NewGuid.ToString), sComment)
            ' The metadata is read here on the calling thread, and the background work uses this
            ' captured value.
            Dim oMeta As TTSessionMetaData = oSession.MetaData
            ' Added before Start, so the task is listed while it is still running.
            Tasks.Add(oTask)
            ' The course id comes from the session's participant list GUID. Without metadata, the
            ' maximum is 0 and every grade is 0.
            oTask.Start(Function() Post(oSession.ParticipantList.GUID, oTask.ColumnId, oSession.Name, sComment, If(oMeta Is Nothing, 0, oMeta.TotalPoints),
                                        Grades(oMeta, participants, Function(g) g.Total)))
            Return oTask
        End Function

        Public Function CreateUploadFailedTask(ByVal sComment As String) As GradebookTask
            ' Has no column id. The task is marked Failed at once and listed like any other task,
            ' so it shows next to real uploads.
            Dim oTask As New GradebookTask(Nothing, sComment)
            oTask.Fail()
            Tasks.Add(oTask)
            Return oTask
        End Function

        ''' <summary>Uploads one session's column of the course; returns the column id, or Nothing when the upload failed.</summary>
        Public Function UploadGradeColumn(ByVal oCourse As TTCourse, ByVal oMeta As TTSessionMetaData, ByVal sComment As String, ByVal participants As List(Of TTParticipant), ByVal sColumnId As String) As String
            ' A new GUID when the caller has no column id yet. The same id is returned so a later
            ' upload can reuse it.
            sColumnId = If(sColumnId, Guid.NewGuid.ToString)
            ' Runs on the calling thread. Nothing means the post failed; the id means it
            ' succeeded.
            Return If(Post(oCourse.CourseID, sColumnId, oMeta.Name, sComment, oMeta.TotalPoints, Grades(oMeta, participants, Function(g) g.Total)), sColumnId, Nothing)
        End Function

        ''' <summary>Uploads a course total (performance, participation or all points) over the included sessions.</summary>
        Public Function UploadTotalColumn(ByVal oInfo As TTCourseInfo, ByVal eColumn As TotalColumnEnum, ByVal sTitle As String, ByVal sComment As String, ByVal participants As List(Of TTParticipant), ByVal sColumnId As String) As String
            ' Excluded sessions count neither in the maximum nor in anyone's total.
            Dim included = oInfo.OpenCourse.Sessions.Where(Function(m) Not m.IsExcluded).ToList
            ' Performance sums Score, Participation sums ParticipationPoints, and Points sums
            ' Total. The same choice picks each session's maximum in dMax.
            Dim pick As Func(Of TTGradeEntry, Double) = Function(g) If(eColumn = TotalColumnEnum.Performance, g.Score, If(eColumn = TotalColumnEnum.Participation, g.ParticipationPoints, g.Total))
            Dim dMax As Double = included.Sum(Function(m) If(eColumn = TotalColumnEnum.Performance, m.Points, If(eColumn = TotalColumnEnum.Participation, m.ParticipationPoints, m.TotalPoints)))
            ' Sums each participant's picked value over the included sessions, with a missing
            ' entry counted as 0. With two sessions of 10 total points each and a participant
            ' scoring 7 in one and absent from the other, the column holds 7 out of 20.
            Dim totals = participants.Select(Function(p) New KeyValuePair(Of TTParticipant, Double)(p, included.Sum(Function(m) If(m.GradeEntry(p.ID) Is Nothing, 0, pick(m.GradeEntry(p.ID)))))).ToList
            sColumnId = If(sColumnId, Guid.NewGuid.ToString)
            ' As in UploadGradeColumn, the column id is returned on success and Nothing on
            ' failure.
            Return If(Post(oInfo.CourseID, sColumnId, sTitle, sComment, dMax, totals), sColumnId, Nothing)
        End Function
    End Class

End Module
