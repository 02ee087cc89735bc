' Runs the form's LMS server operations: login, institute lookup, participant import and update,
' grade export, a check that a WRT endpoint URL answers, and the Performance Matters test picker.
' Most operations follow one pattern: disable the relevant controls, show loadImage, start a
' worker object, pump Application.DoEvents while it IsBusy, rethrow the error the worker captured,
' then return its Result. The operations share form state, mainly oCourse, oDescriptor,
' objILMSService and objPartList, which the import and update paths read after their worker
' finishes. Grade export builds one JSON payload per grade column, either from a single session's
' grade entries or from the per-user table that CalculatePoints builds. CalculatePoints sets
' _maxpoints, so it must run before that value is read.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Imports D2L.Extensibility.AuthSdk
Imports System.Threading
Imports ELLEREN.LMS.Services.Deskera

Imports Turning
Imports Turning.Repository.TTRepositoryUtils
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports ELLEREN.LMS
Imports ELLEREN.LMS.Services.Interfaces

Imports CYVIRO
Imports ELLEREN.LMS.Services.BB
Imports CefSharp

Imports Lorvonia.TTSessionLibrary.TTSessionLibraryException

Imports ELLEREN.LMS.Services.RICSAK
Imports ELLEREN.LMS.Services.PerformanceMatters
Imports ELLEREN.LMS.Services.JenzabarI2
Imports ELLEREN.LMS.Services.JenzabarJICS

Imports ELLEREN.LMS.Services.RICSAK.RICS.RICSAK
Imports ELLEREN.LMS.Services.JenzabarI2.Jenzabar.Jenzabar
Imports ELLEREN.LMS.Services.JenzabarJICS.JenzabarJICS
Imports ELLEREN.LMS.Services.PerformanceMatters.PerformanceMatters

Imports Turning.Repository.TurningAnalyticsTypes

Imports ELLEREN.LMSDescriptor

Partial Public Class frmLMS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the JSON upload for one grade column. Returns "" when the named session cannot be
    ''' found, and Nothing when any exception is caught. uploadedScores is a reference type, so each
    ''' score added here stays visible to the caller and to later calls that get the same list. That
    ''' list, keyed by participant ID, is how a score already sent in this export is detected and
    ''' skipped.
    ''' </summary>
    Private Function Create_ExportSessionJsonData(ByVal SessionItem As CCBoxItem, uploadedScores As SortedList(Of String, Double)) As String
        Dim gradesdata As LMSGradeUpload = New LMSGradeUpload()

        Try
            ' LMSSource holds parts separated by "¶", and the first part is the course id. With no
            ' separator present, id(0) is the whole string.
            Dim id() As String = Split(oCourse.LMSSource, "¶")
            Dim ttm As TTSessionMetaData = Nothing

            gradesdata.token = _token
            gradesdata.instituteId = Me.selected_institute

            Dim i As Integer
            Dim studentid As String
            Dim ent As TTGradeEntry
            Dim pt As TTParticipant

            Dim licensedList As SortedList(Of String, Boolean)

            Dim grade As New GradesModel()
            ' The grade is added to the upload before it is filled in. It is the same object, so
            ' the AddScore calls below still reach the payload that gets serialized.
            gradesdata.grades.Add(grade)
            grade.courseId = Trim(id(0))

            grade.gradeName = SessionItem.Name

            ' A real session takes its scores from its own grade entries. Any other item, such as
            ' a total, takes them from the aggregated table built by CalculatePoints.
            If SessionItem.Value = COL_TYPE_SESSION Then
                ttm = FindSession(SessionItem.Name)

                If ttm Is Nothing Then
                    Return ""
                End If
                grade.gradeName = ttm.Name

                ' Maps participant ID to a licensed flag. A participant missing from the map, or
                ' mapped to False, gets no score uploaded.
                licensedList = Licensing.MakeLicensedList(Me.oCourse.MasterList, ttm)

                'add max points
                grade.maxValue = ttm.TotalPoints

                For i = 0 To ttm.GradeEntryCount - 1
                    ent = ttm.GradeEntry(i)

                    ' This check runs before the empty-ID check, so an ID already uploaded is
                    ' logged as an error and skipped, whether it came from an earlier call or
                    ' earlier in this loop.
                    If uploadedScores.ContainsKey(ent.ParticipantID) Then
                        'Skip duplicate scores, though it should have been impossible to get this far with a duplicate.
                        Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.Error, "Duplicate Participant Id found of '" & ent.ParticipantID & "'", Nothing)
                        Continue For
                    End If

                    'do not use scores without a participant id
                    If ent.ParticipantID = "" Then Continue For

                    'if option specified, export scores for only those participants who have a score.
                    If _Settings.UpdateActiveParticipantsOnly AndAlso ent.HasScore = False Then
                        Continue For
                    End If

                    'if we can't identify the participant, we'll skip the record
                    pt = Me.oCourse.MasterList.FindParticipantByID(ent.ParticipantID)
                    If pt Is Nothing Then Continue For ' we can no longer find the participant

                    'if the participant is in the licensed list record the score
                    If licensedList.ContainsKey(pt.ID) Then
                        If licensedList.Item(pt.ID) Then
                            ' The upload is keyed by the LMS id, but uploadedScores is keyed by
                            ' the internal participant ID.
                            studentid = pt.LmsId
                            grade.AddScore(studentid, ent.Total)
                            uploadedScores.Add(pt.ID, ent.Total)
                        Else
                            'do not upload score for non-licensed participant
                        End If
                    End If
                Next
            Else
                ' The aggregate path neither reads nor adds to uploadedScores. Row column 0 holds
                ' the LMS id and the last column holds ComputedPoints. If CalculatePoints returns
                ' Nothing, the Tables access throws, and the Catch below handles it.
                Dim rowCount As Integer
                Dim columnCount As Integer
                Dim dsReport As New DataSet
                'calculate points for raw data session
                dsReport = Me.CalculatePoints(SessionItem)
                rowCount = dsReport.Tables(0).Rows.Count
                columnCount = dsReport.Tables(0).Columns.Count
                ' _maxpoints was just recomputed by CalculatePoints, so this line depends on the
                ' call above running first.
                grade.maxValue = _maxpoints
                For i = 0 To rowCount - 1
                    studentid = dsReport.Tables(0).Rows.Item(i)(0).ToString
                    grade.AddScore(studentid, dsReport.Tables(0).Rows.Item(i)(columnCount - 1))
                Next
            End If
        Catch ex As Exception
            ' Nothing marks a failure the user has already seen, which is different from the ""
            ' returned for a missing session.
            TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return Nothing
        End Try
        ' Use Newtonsoft.Json to convert the grade upload object to Json
        Return JsonConvert.SerializeObject(gradesdata)
    End Function

    ''' <summary>
    ''' cboInstitution is forced off only when enable is True. When enable is False it keeps
    ''' whatever state it had.
    ''' </summary>
    Private Sub EnableDisableControlsWhilelogin(ByVal enable As Boolean)
        ' Connect is disabled whichever way enable goes.
        btnConnect.Enabled = False
        btnCancel.Enabled = enable
        txtServerName.Enabled = enable
        txtUname.Enabled = enable
        txtPwd.Enabled = enable
        cboLMS.Enabled = enable
        chkRemInfo.Enabled = enable
        If enable = True Then
            cboInstitution.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns a DataSet with one table. Column 0 is UserID, holding one row per licensed
    ''' participant's LMS id. Then comes one decimal column S1..Sn per non-excluded session, and
    ''' last a ComputedPoints column holding each row's sum. The localized item name picks which
    ''' score is summed: the performance score, the participation points, or the session total. The
    ''' matching maximum is added into _maxpoints.
    ''' </summary>
    Private Function CalculatePoints(ByVal SessionItem As CCBoxItem) As DataSet
        Try
            Dim totalpoints As Decimal = Nothing
            Dim questionCount As Integer = Nothing
            Dim column_name As String = ""
            ' Resets the shared maximum so repeated calls do not add onto an earlier total.
            _maxpoints = Nothing
            Dim ds As New DataSet
            Dim dt As New DataTable
            Dim dc As New DataColumn
            dc.DataType = System.Type.GetType("System.String")
            dc.ColumnName = "UserID"
            dt.Columns.Add(dc)
            Dim ttm As TTSessionMetaData = Nothing
            ' The loop exits on its first pass, so ttm is the first session in the course,
            ' excluded or not, or Nothing if there are none. The licensed list is built against
            ' that session.
            For Each ttm In oCourse.Sessions
                Exit For
            Next
            Dim licensedList As SortedList(Of String, Boolean) = Licensing.MakeLicensedList(Me.oCourse.MasterList, ttm)
            ' Participants with an empty ID, or without a True licensed flag, get no row. Their
            ' scores are then never written in the loop below.
            For i As Integer = 0 To oCourse.MasterList.Count - 1
                Dim pt As TTParticipant = oCourse.MasterList.Participants(i)
                If String.IsNullOrEmpty(pt.ID) Then Continue For
                If licensedList.ContainsKey(pt.ID) = False OrElse licensedList(pt.ID) = False Then Continue For
                Dim dr As System.Data.DataRow = dt.NewRow
                dr("userid") = pt.LmsId
                dt.Rows.Add(dr)
            Next
            ' questionCount counts only included sessions, so column names stay contiguous. For
            ' example, with sessions A (excluded), B and C, B becomes S1 and C becomes S2.
            For Each session In oCourse.Sessions
                If session.IsExcluded Then Continue For
                ttm = session
                'add maxpoints
                If SessionItem.Name = Language.DisplayString(My.Resources.Localization.TotalPerformance, My.Application.Info.ProductName) Then
                    _maxpoints = _maxpoints + ttm.Points
                ElseIf SessionItem.Name = Language.DisplayString(My.Resources.Localization.TotalParticipation, My.Application.Info.ProductName) Then
                    _maxpoints = _maxpoints + ttm.ParticipationPoints
                Else
                    _maxpoints = _maxpoints + ttm.TotalPoints
                End If

                questionCount = questionCount + 1
                column_name = "S" & questionCount

                Dim dcnew As New DataColumn
                dcnew.DataType = System.Type.GetType("System.Decimal")
                dcnew.ColumnName = column_name
                ' With a default of 0, a participant with no entry in this session adds nothing to
                ' the sum instead of a DBNull.
                dcnew.DefaultValue = 0
                dt.Columns.Add(dcnew)


                ' rowCount never changes, so foundRows(rowCount) is always the single match that
                ' the check below guarantees.
                Dim rowCount As Integer = 0
                For i As Integer = 0 To ttm.GradeEntryCount - 1
                    Dim entry As TTGradeEntry = ttm.GradeEntry(i)

                    'do not use scores without a participant id
                    If entry.ParticipantID = "" Then Continue For

                    'if we can't identify the participant, we'll skip the record
                    Dim pt As TTParticipant = Me.oCourse.MasterList.FindParticipantByID(entry.ParticipantID)
                    If pt Is Nothing Then Continue For

                    Dim myScore As Decimal
                    If SessionItem.Name = Language.DisplayString(My.Resources.Localization.TotalPerformance, My.Application.Info.ProductName) Then
                        myScore = entry.Score
                    ElseIf SessionItem.Name = Language.DisplayString(My.Resources.Localization.TotalParticipation, My.Application.Info.ProductName) Then
                        myScore = entry.ParticipationPoints
                    Else
                        myScore = entry.Total

                    End If
                    'if the participant is in the licensed list record the score

                    If licensedList.ContainsKey(pt.ID) AndAlso licensedList.Item(pt.ID) Then
                        Dim studentid As String = pt.LmsId
                        ' Single quotes are doubled so an LMS id such as O'Neil becomes 'O''Neil'
                        ' inside the filter expression.
                        Dim selectExpr As String = "userid = '" & Replace(studentid, "'", "''") & "'"
                        Dim foundRows() As DataRow = dt.Select(selectExpr)
                        ' Any count other than one aborts the whole calculation. For example, two
                        ' participants sharing one LMS id give two rows. The Catch then reports it
                        ' and returns Nothing.
                        If foundRows.Count <> 1 Then
                            Throw New Exception("Found " & foundRows.Count & " records for LMS Id of '" & studentid & "'")
                        End If
                        ' If one session has several entries for the same participant, the last
                        ' one written wins.
                        foundRows(rowCount).Item(column_name) = myScore
                    End If
                Next

            Next
            ' ComputedPoints is added last, which puts it at the final index.
            ' Create_ExportSessionJsonData reads the score from that index.
            dc = New DataColumn
            dc.DataType = System.Type.GetType("System.Decimal")

            dc.ColumnName = "ComputedPoints"
            dc.DefaultValue = 0
            dt.Columns.Add(dc)
            For Each dr As System.Data.DataRow In dt.Rows
                Dim CountOf As Integer = dt.Columns.Count
                Dim totalMarks As New Decimal
                ' Starting at 1 skips UserID, and the j <> CountOf - 1 test skips ComputedPoints.
                ' For example, with 3 sessions CountOf is 5, so j runs 1 to 4, 4 is skipped, and
                ' S1+S2+S3 are summed.
                For j As Integer = 1 To CountOf - 1
                    If j <> CountOf - 1 Then
                        totalMarks = totalMarks + Convert.ToDouble(dr("S" & j))
                    End If
                Next
                dr("ComputedPoints") = totalMarks
            Next
            ds.Tables.Add(dt)
            Return ds
        Catch ex As Exception
            ' The error is logged and shown, and Nothing is returned to the caller.
            TTLog.LogMessage(TTLog.LogEventType.Error, "CalculatePoints exception", TTExceptionForm.RecursiveExceptionText(ex, 3))
            TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Only Numeric, SingleResponse and MultiResponse questions go on to the multiple-choice
    ''' overload. Every other type listed does nothing here. DirectCast requires the object to
    ''' implement ITTMultiChoiceQuestion.
    ''' </summary>
    Protected Sub AddResponse(ByVal question As ITTQuestion)
        Select Case question.TPQuestionType
            Case TTQuestionType.Numeric, TTQuestionType.SingleResponse, TTQuestionType.MultiResponse
                AddResponse(DirectCast(question, ITTMultiChoiceQuestion))
            Case TTQuestionType.ShortAnswer, TTQuestionType.Essay, TTQuestionType.HotSpot
                ' none of these types are given in responses.

            Case TTQuestionType.PriorityRanking, TTQuestionType.Matching

        End Select
    End Sub

    Protected Sub AddResponse(ByVal multipleChoiceQuestion As ITTMultiChoiceQuestion)

        Dim nofResp As Integer = multipleChoiceQuestion.ResponseCount

    End Sub

    Private Sub ExportControlsEnableDisable(ByVal enable As Boolean)
        btnBackExportSession.Enabled = enable
        btnExportSession.Enabled = enable
        btnCancelExportSession.Enabled = enable
    End Sub

    ''' <summary>
    ''' Controls are disabled first, because DoEvents lets other UI events run during the wait. This
    ''' method neither re-enables the controls nor hides loadImage, so the caller must restore them
    ''' on both success and failure.
    ''' </summary>
    Private Function LoginToServer(ByVal descp As LMSDescriptor.LMSDescriptor) As Boolean
        EnableDisableControlsWhilelogin(False)
        loadImage.BringToFront()
        loadImage.Visible = True

        Dim worker As LoginWorker = New LoginWorker(Me, descp)
        worker.Start()

        Do While worker.IsBusy
            Application.DoEvents()
        Loop

        'Check if background worker as Exception , throw again to next level
        If worker.LoginError IsNot Nothing Then
            ' The worker's exception is rethrown on the UI thread, so callers handle it like a
            ' direct failure.
            Throw worker.LoginError
        End If

        ' The server box is updated only after a login without error.
        txtServerName.Text = descp.LMSUrl


        Return worker.Result

    End Function

    ''' <summary>
    ''' Returns the institute worker's Result. An LMSException is shown and turned into 0, while
    ''' other exception types pass on to the caller. It reads the form-level oDescriptor, not a
    ''' parameter.
    ''' </summary>
    Private Function BindInstitute() As Integer
        Try
            btnConnect.Enabled = False 'disable button connect
            loadImage.BringToFront()
            loadImage.Visible = True

            Dim Instituteworker As Instituteworker = New Instituteworker(Me, oDescriptor)
            Instituteworker.Start()

            Do While Instituteworker.IsBusy
                Application.DoEvents()
            Loop

            If Instituteworker.InstituteError IsNot Nothing Then
                Throw Instituteworker.InstituteError
            End If

            Return Instituteworker.Result
        Catch LMSex As LMSException
            TTExceptionForm.DisplayError(LMSex, LMSex.Message, Nothing)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Imports each checked course in turn, reusing one worker. Before each start, chkcourseid and
    ''' chkcoursename are set from the checked item. After each run, objPartList is optionally
    ''' merged with registration server data and then saved to the repository. Courses saved before
    ''' a failure stay saved.
    ''' </summary>
    Public Sub ImportParticipantList()
        Dim UpdatedCount = 0
        Dim SelCount = 0
        Dim showDialogCloseForm As Boolean = False
        Try

            ' The selected total is counted first so that an error partway through can report how
            ' many of how many succeeded.
            For i As Integer = 0 To chkCourseImport.Items.Count - 1
                If chkCourseImport.GetItemChecked(i) Then SelCount = SelCount + 1
            Next

            loadImage.BringToFront()
            loadImage.Visible = True
            btnImportback.Enabled = False
            BtnImportCancel.Enabled = False
            chkSelectDeselctAll.Enabled = False
            chkCourseImport.Enabled = False
            btnImport.Enabled = False

            'Do one course at a time > before was calling all courses at once to get the coarse list now for each course in the checkbox selected list
            Dim cnt As Integer
            cnt = 0
            Dim importWorker As ImportParticipantworker = New ImportParticipantworker(Me, oDescriptor)
            For i As Integer = 0 To chkCourseImport.Items.Count - 1
                loadImage.Visible = True

                If chkCourseImport.GetItemChecked(i) Then
                    cnt = cnt + 1
                    Dim courseItem As CCBoxItem
                    courseItem = TryCast(chkCourseImport.Items(i), CCBoxItem)
                    ' These form fields are set before Start because the worker takes no course
                    ' arguments.
                    chkcourseid = courseItem.Value
                    chkcoursename = courseItem.Name
                    importWorker.Start()
                    Do While importWorker.IsBusy
                        Application.DoEvents()
                    Loop
                    If importWorker.ImportParticipantError IsNot Nothing Then
                        Throw importWorker.ImportParticipantError
                    End If
                    'for D2L grade passback - need those users who are enrolled in the course for excusedFromLms flag
                    If objILMSService.UseLorviLorRegistration Then
                        Dim adjustOUIdForLti As Boolean = False
                        Dim adjustUsernameForHAC As Boolean = False

                        ' Only the Performance Matters adapter turns on the username adjustment.
                        ' The OU id adjustment stays False on every path here.
                        If TypeOf objILMSService Is PerformanceMattersServiceAdapter Then
                            adjustOUIdForLti = False
                            adjustUsernameForHAC = True
                        End If

                        If Not LMSRegServerMerges.UpdateLMSParticipantWithRegServerInfo(objPartList, oDescriptor.LMSUrl, adjustOUIdForLti, adjustUsernameForHAC) Then
                            TTMsgBox.ShowForm(My.Resources.Localization.RegistrationServerErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.RegistrationServerErrorAlertTitle, Me, "OK")
                            loadImage.Visible = False
                            btnImportback.Enabled = True
                            BtnImportCancel.Enabled = True
                            chkSelectDeselctAll.Enabled = True
                            chkCourseImport.Enabled = True
                            btnImport.Enabled = True
                            ' On a registration server failure the controls are restored and the
                            ' remaining courses are not imported.
                            Exit Sub
                        End If

                    End If
                    ' Each saved course overwrites this field, so it ends up holding the id of the
                    ' last list saved.
                    LastParticipantListId = help.SaveIntoRepository(objPartList)

                    ' Records one analytics import event per course, with the LMS type taken from
                    ' the upper-cased combo text.
                    Global.Turning.Repository.Analytics.LMSImport(Analytics.GetLMSType(UCase(cboLMS.Text)))
                    UpdatedCount = UpdatedCount + 1
                End If
            Next

            loadImage.Visible = False
            TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.IMPORT_PARTICIPANT_SUCCESSFUL, My.Application.Info.ProductName, CStr(UpdatedCount)), MsgBoxStyle.Information, My.Application.Info.ProductName, Nothing, "OK")
            Me.Close()
        Catch LMSex As LMSException
            ' The message placeholders get the progress counts. For example, if 3 courses are
            ' selected and the third fails, the text shows 2 and 3.
            TTExceptionForm.DisplayError(LMSex, Replace(Replace(LMSex.Message, "<SUCCESSIMPORT>", UpdatedCount), "<TOTALIMPORT>", SelCount), Nothing)
            loadImage.Visible = False
            btnImportback.Enabled = True
            BtnImportCancel.Enabled = True
            btnImport.Enabled = True
            chkSelectDeselctAll.Enabled = True
            chkCourseImport.Enabled = True
        End Try
        If showDialogCloseForm Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Downloads one course's participants through a worker, then merges them into oCourse. With
    ''' registration, it uses the locked-LMS update and then the inactive check. Otherwise it uses a
    ''' plain list update. The count of updated participants goes back through updatedCount. An
    ''' LMSException is shown and gives False, and other exception types pass on to the caller.
    ''' </summary>
    Public Function UpdateParticipant(ByVal CourseId As String, ByVal CourseName As String, ByVal Institute As String, ByRef updatedCount As Integer) As Boolean
        Try
            btnUpdateParticipant.Enabled = False
            loadImage.BringToFront()
            loadImage.Visible = True
            BtnUpdateCancel.Enabled = False
            BtnBack.Enabled = False
            Dim updateWorker As UpdateParticipantworker = New UpdateParticipantworker(Me, oDescriptor, CourseId, CourseName, Institute)
            updateWorker.Start()
            Do While updateWorker.IsBusy
                Application.DoEvents()
            Loop
            If updateWorker.UpdateParticipantError IsNot Nothing Then
                ' ToString includes the exception type and stack text, so "download" appearing
                ' anywhere in that text is reported as the localized no-connection error.
                If updateWorker.UpdateParticipantError.ToString.Contains("download") Then
                    Throw New LMSException(Language.DisplayString(My.Resources.Localization.NO_CONNECTION_FOR_UPDATE, My.Application.Info.ProductName), LMSException.Type.LMSGeneral)
                Else
                    Throw updateWorker.UpdateParticipantError
                End If
            End If

            'for D2L grade passback - need those users who are enrolled in the course for excusedFromLms flag.
            If objILMSService.UseLorviLorRegistration Then
                Dim adjustOUIdForLti As Boolean = False
                Dim adjustUsernameForHAC As Boolean = False

                If TypeOf objILMSService Is PerformanceMattersServiceAdapter Then
                    adjustOUIdForLti = False
                    adjustUsernameForHAC = True
                End If

                If Not LMSRegServerMerges.UpdateLMSParticipantWithRegServerInfo(objPartList, oDescriptor.LMSUrl, adjustOUIdForLti, adjustUsernameForHAC) Then
                    TTMsgBox.ShowForm(My.Resources.Localization.RegistrationServerErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.RegistrationServerErrorAlertTitle, Me, "OK")
                    loadImage.Visible = False
                    btnImportback.Enabled = True
                    BtnImportCancel.Enabled = True
                    chkSelectDeselctAll.Enabled = True
                    chkCourseImport.Enabled = True
                    btnImport.Enabled = True
                    Return False
                End If

                ' This path and the Else path write updatedCount from different update methods,
                ' but both come from objPartList as the worker left it.
                updatedCount = oCourse.UpdateParticipantListFromLockedLMS(objPartList)
                LMSRegServerMerges.CheckUnactive(objPartList, False)
            Else

                updatedCount = oCourse.UpdateParticipantList(objPartList, False, True)
            End If

            ' ShowCourse takes the course as its one argument.
            Dim objMainCourse(0) As Object
            objMainCourse(0) = oCourse 'object of course instance  
            ' Runs only after the merge above has finished.
            Call help.CreatePrarameterisedAssemblyObject("DraleZa.frmResultsManager", "ShowCourse", objMainCourse)
            Return updateWorker.Result
        Catch LMSex As LMSException
            TTExceptionForm.DisplayError(LMSex, LMSex.Message, Nothing)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Sends the export payload through a worker and returns its Result string, rethrowing any
    ''' worker error. loadImage is shown but not hidden here.
    ''' </summary>
    Public Function ExportSessionToLMS(ByVal descp As LMSDescriptor.LMSDescriptor, ByVal _ExportSessionXmlData As String) As String
        loadImage.BringToFront()
        '' to the right of the select test button, with a small gap from above
        loadImage.Location = New Point(btnSelectTest.DisplayRectangle.Right + CInt(25 * _scaleFactor.Width), btnSelectTest.Location.Y + CInt(_scaleFactor.Height * 5))
        loadImage.Visible = True

        Dim ExportSessionworker As ExportSessionworker = New ExportSessionworker(Me, descp, _ExportSessionXmlData)
        ExportSessionworker.Start()

        Do While ExportSessionworker.IsBusy
            Application.DoEvents()
        Loop

        If ExportSessionworker.ExportSessionError IsNot Nothing Then
            Throw ExportSessionworker.ExportSessionError
        End If

        Return ExportSessionworker.Result
    End Function

    ''' <summary>
    ''' The WRT counterpart of LoginToServer. It takes only a URL, and the server box is left
    ''' unchanged.
    ''' </summary>
    Private Function LoginToServer_WRT(ByVal WRTURL As String) As Boolean
        EnableDisableControlsWhilelogin(False)
        loadImage.BringToFront()
        loadImage.Visible = True
        Dim loginWorkerWRT As LoginWorker_WRT = New LoginWorker_WRT(Me, WRTURL)
        loginWorkerWRT.Start()

        Do While loginWorkerWRT.IsBusy
            Application.DoEvents()
        Loop

        If loginWorkerWRT.LoginError IsNot Nothing Then Throw loginWorkerWRT.LoginError

        Return loginWorkerWRT.Result
    End Function

    ''' <summary>
    ''' Unlike the non-WRT version, Connect follows enable, and the user name and password boxes
    ''' stay disabled either way.
    ''' </summary>
    Private Sub EnableDisableControlsWhilelogin_WRT(ByVal enable As Boolean)
        btnConnect.Enabled = enable
        btnCancel.Enabled = enable
        txtServerName.Enabled = enable
        txtUname.Enabled = False
        txtPwd.Enabled = False
        cboLMS.Enabled = enable
        chkRemInfo.Enabled = enable
        If enable = True Then
            cboInstitution.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the request answers with status description "OK" and the final
    ''' response URI equals the requested URL. A redirect to another address therefore gives False.
    ''' Any exception gives False, including an HTTP error status (which GetResponse raises as a
    ''' WebException) or the 10-second timeout.
    ''' </summary>
    Public Function CheckURLExist(ByVal WRTURL As String) As Boolean
        Dim res As Boolean = False
        Try
            Dim myWebReq As WebRequest
            Dim myWebResp As HttpWebResponse
            WRTURL = help.AdjustServerName(Trim(WRTURL))
            If WRTURL Is Nothing OrElse WRTURL.EndsWith("wrt.wrtHttpSoap11Endpoint/") = False Then
                If WRTURL.EndsWith("/") Then
                    WRTURL = WRTURL & "/services/wrt.wrtHttpSoap11Endpoint/".Substring(1)
                Else
                    WRTURL = WRTURL & "/services/wrt.wrtHttpSoap11Endpoint/"
                End If
            End If
            myWebReq = System.Net.HttpWebRequest.Create(WRTURL)
            ' With the proxy cleared, the check goes straight to the server.
            myWebReq.Proxy = Nothing
            myWebReq.Timeout = 10000
            myWebResp = myWebReq.GetResponse
            ' A ServicePoint is shared by requests to the same scheme, host and port, so these
            ' settings also affect later requests in the process to that server.
            Dim sp As ServicePoint = ServicePointManager.FindServicePoint(New Uri(WRTURL))

            sp.ConnectionLimit = 1
            sp.ConnectionLeaseTimeout = 0 'never timeout idle connections
            sp.MaxIdleTime = 0 'never close idle connections
            sp.ConnectionLimit = 10
            If myWebResp.StatusDescription = "OK" Then
                If Trim(myWebResp.ResponseUri.ToString) = Trim(WRTURL) Then
                    res = True
                Else
                    res = False
                End If
            Else
                res = False
            End If
            myWebResp.Close()
        Catch ex As Exception
            res = False
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Runs the WRT update worker with the raw participant list text and the target course, and
    ''' copies the worker's count into updatedCount. On an LMSException, Return Nothing from this
    ''' Boolean function yields False.
    ''' </summary>
    Public Function UpdateParticipantWRT(ByVal partlist As String, ByVal Course As TTCourse, ByRef updatedCount As Integer) As Boolean
        Try
            btnUpdateParticipant.Enabled = False
            loadImage.BringToFront()
            loadImage.Visible = True
            BtnUpdateCancel.Enabled = False
            BtnBack.Enabled = False
            Dim updateWorkerWRT As UpdateParticipantworkerWRT = New UpdateParticipantworkerWRT(Me, partlist, Course)
            updateWorkerWRT.Start()

            Do While updateWorkerWRT.IsBusy
                System.Windows.Forms.Application.DoEvents()
            Loop

            If updateWorkerWRT.UpdateParticipantError IsNot Nothing Then

                Throw updateWorkerWRT.UpdateParticipantError


            End If

            updatedCount = updateWorkerWRT.UpdatedCount

            Return updateWorkerWRT.Result


        Catch LMSex As LMSException
            TTMsgBox.ShowForm(LMSex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return Nothing
        End Try
    End Function

#Region "CanvasBrowserLogin - Chat and Helpdesk issues"
    ''' <summary>
    ''' Calls SyncWork directly instead of Start and a DoEvents wait loop. The error and result
    ''' handling matches the other login paths.
    ''' </summary>
    Private Function BrowserLogin() As Boolean
        EnableDisableControlsWhilelogin(False)
        loadImage.BringToFront()
        loadImage.Visible = True
        Dim browserWorker As BrowserLoginWorker = New BrowserLoginWorker(Me)
        browserWorker.SyncWork()
        If browserWorker.LoginError IsNot Nothing Then

            Throw browserWorker.LoginError
        End If

        Return browserWorker.Result

    End Function
#End Region


    Private Sub chkActiveOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkActiveOnly.CheckedChanged
        ' Create_ExportSessionJsonData reads this setting to skip grade entries that have no
        ' score.
        _Settings.UpdateActiveParticipantsOnly = chkActiveOnly.Checked
    End Sub

    Private Sub dgvExportInfo_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvExportInfo.SelectionChanged
        ' btnSelectTest_Click relies on this guard, because it reads the first selected row's Tag
        ' as a TTSession.
        If dgvExportInfo.SelectedRows.Count = 1 AndAlso dgvExportInfo.SelectedRows(0).Tag IsNot Nothing Then
            btnSelectTest.Enabled = True
        Else
            btnSelectTest.Enabled = False
        End If
    End Sub

    Private Sub btnSelectTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectTest.Click
        ' A Static local in an instance method is created on the first click and then reused by
        ' this form instance. Each later click reloads the same dialog through LoadData.
        Static pmTestSelection As frmPM_TestSelection = New frmPM_TestSelection(DirectCast(Me.objILMSService, PerformanceMattersServiceAdapter))
        Try
            Dim sess As TTSession = CType(dgvExportInfo.SelectedRows(0).Tag, TTSession)

            pmTestSelection.LoadData()
            If pmTestSelection.HasWebException Then
                TTMsgBox.ShowForm(My.Resources.Localization.CommunicationErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.CommunicationErrorAlertTitle, Me, "OK")
                ' The flag is cleared so the next click reports only a new communication failure.
                pmTestSelection.HasWebException = False
            ElseIf Not pmTestSelection.HasData Then
                TTMsgBox.ShowForm(My.Resources.Localization.NoDistrictTestInfo, MsgBoxStyle.OkOnly, My.Resources.Localization.NoDataAvailable, Nothing, "OK")
            Else
                If pmTestSelection.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' The choice is stored per session ID, and column 3 of the grid shows the test
                    ' name.
                    Me.PMSessionTestId(sess.SessionID) = pmTestSelection.TestId
                    Me.PMSessionTestName(sess.SessionID) = pmTestSelection.TestName
                    dgvExportInfo.SelectedRows(0).Cells(3).Value = pmTestSelection.TestName
                End If
            End If
        Catch exp As Exception
            ' Any exception in this block, including a failed Tag cast, gets the same
            ' unable-to-connect message.
            TTMsgBox.ShowForm(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.OkCancel, "", Nothing, "OK")
        End Try
    End Sub

End Class
