Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports CYVIRO
Imports MetaData = Lorvonia.TTSessionLibrary.TTSessionMetaData
Public Module TurningGradeUpload

    ''' <summary>
    ''' Returns False only without a session or recordable data. It returns True even when the
    ''' upload fails or is cancelled.
    ''' </summary>
    Public Function UploadGradesAfterSave(session As TTSession) As Boolean
        Global.Turning.Repository.TTLog.LogMessage(TTLog.LogEventType.Info, "Uploading Grades After Save", Nothing)
        If session Is Nothing OrElse Not session.HasResponses Then
            Return False
        End If

        Dim task As GradebookTask = Nothing
        Dim gradeComment As String = Language.DisplayString(My.Resources.Localization.UploadOfX, session.PlainFileName)
        Try
            Dim columnId As String = Nothing
            ' Not silent, so the warning dialog may appear; cancelling it leaves the task Nothing
            ' and no status window.
            Dim validatedParticipants As List(Of TTParticipant) = EnforceLicensing(session.ParticipantList, False)

            If validatedParticipants IsNot Nothing Then
                Dim course As TTCourse = Global.Turning.Repository.Repository.FindCourse(session.ParticipantList.GUID).OpenCourse

                ' make sure that there's Meta-data in the session
                session.MetaData = course.BuildNewMetadata(session, Nothing)

                ' if this session has already been uploaded, get the columnId that was used previously
                columnId = course.SessionColumnId(session.MetaData)

                task = GradebookServer.Instance.UploadSessionGrades(session, gradeComment, validatedParticipants, columnId)
                If task IsNot Nothing Then
                    ' we have a column id; update the meta-data we just made, either for future updates or for the "is-uploaded" check
                    course.SessionColumnId(session.MetaData) = task.ColumnId

                    ' grade upload was successful; save the upload time on the file metadata
                    session.MetaData.LastUpload = Now
                Else
                    ' no task came back; make a task for the failure
                    task = GradebookServer.Instance.CreateUploadFailedTask(gradeComment)
                End If
            End If
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.Error, "Exception Uploading Grades", TTExceptionForm.RecursiveExceptionText(ex, 3))
            Application.DoEvents()

            task = GradebookServer.Instance.CreateUploadFailedTask(gradeComment)
        End Try

        ' A status window appears for both success and failure. It is modeless, so this returns
        ' right away.
        If task IsNot Nothing Then
            Dim taskStatusForm As New frmTaskStatus(task)
            taskStatusForm.Show()
            taskStatusForm.TopMost = True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Used to upload grades for a single assignment.
    ''' </summary>
    ''' <param name="session">The session data to be uploaded</param>
    Public Function SilentGradeUpload(course As TTCourse, session As MetaData) As Boolean
        TTLog.LogMessage(TTLog.LogEventType.Info, "Silent Grade Upload", Nothing)
        ' Only a missing session gives False. Exceptions are logged and still return True.
        If session Is Nothing Then
            Return False
        End If

        Dim gradeComment As String = Language.DisplayString(My.Resources.Localization.UploadOfX, session.Name)
        Try
            Dim columnId As String = Nothing
            ' Uses the whole course master list, not the session's participant list.
            Dim participants As List(Of Lorvonia.TTSessionLibrary.TTParticipant) = EnforceLicensing(course.MasterList, True)

            If participants IsNot Nothing Then
                ' If this session has already been uploaded, get the columnId that was used previously
                columnId = course.SessionColumnId(session)

                columnId = GradebookServer.Instance.UploadGradeColumn(course, session, gradeComment, participants, columnId)
                ' A Nothing column id leaves the stored "columnId" and LastUpload untouched.
                If columnId IsNot Nothing Then
                    ' we have a column id; update the meta-data, either for future updates or for the "is-uploaded" check
                    session.LMSProperty("columnId") = columnId

                    ' grade upload was successful; save the upload time on the file metadata
                    session.LastUpload = Now
                End If
            End If
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.Error, "Exception Uploading Grades", TTExceptionForm.RecursiveExceptionText(ex, 3))
            Application.DoEvents()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' totalString stays Nothing for any value other than the three handled cases.
    ''' </summary>
    Public Function SilentTotalUpload(course As TTCourse, totalColumn As GradebookServer.TotalColumnEnum) As Boolean
        TTLog.LogMessage(TTLog.LogEventType.Info, "Silent Total Upload", Nothing)
        Dim totalString As String = Nothing
        Dim gradeComment As String
        Select Case totalColumn
            Case GradebookServer.TotalColumnEnum.Performance
                totalString = Language.DisplayString(My.Resources.Localization.TotalPerformance, Application.ProductName)

            Case GradebookServer.TotalColumnEnum.Participation
                totalString = Language.DisplayString(My.Resources.Localization.TotalParticipation, Application.ProductName)

            Case GradebookServer.TotalColumnEnum.Points
                totalString = Language.DisplayString(My.Resources.Localization.TotalPoints, Application.ProductName)
        End Select
        gradeComment = Language.DisplayString(My.Resources.Localization.UploadOfX, totalString)

        Try
            Dim columnId As String = Nothing
            Dim participants As List(Of Lorvonia.TTSessionLibrary.TTParticipant) = EnforceLicensing(course.MasterList, True)

            If participants IsNot Nothing Then
                ' If this number has already been uploaded, get the columnId that was used previously
                columnId = course.LMSProperty(System.Enum.GetName(GetType(GradebookServer.TotalColumnEnum), totalColumn).ToLower())

                columnId = GradebookServer.Instance.UploadTotalColumn(course.Info, totalColumn, totalString, gradeComment, participants, columnId)
                ' The key is the lower-cased enum name, so Performance reads and writes
                ' "performance". A Nothing column id leaves the stored id and the upload flag untouched.
                If columnId IsNot Nothing Then
                    course.LMSProperty(System.Enum.GetName(GetType(GradebookServer.TotalColumnEnum), totalColumn).ToLower()) = columnId

                    ' Cleared only when the upload call gave back a column id.
                    course.Info.TotalColumnRequiresUpload(totalColumn) = False
                End If
            End If
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.Error, "Exception Uploading Totals", TTExceptionForm.RecursiveExceptionText(ex, 3))
            Application.DoEvents()
        End Try

        Return True ' we tried our best, there's nothing we can do if it failed
    End Function

    Public Function EnforceLicensing(participantList As TTParticipantList, Optional silent As Boolean = False) As List(Of TTParticipant)
        Dim participantsToUpload As New List(Of TTParticipant)
        Dim unRegisteredParticipants As New List(Of TTParticipant)
        Dim unLicensedParticipants As New List(Of TTParticipant)

        ' Participants without a TurningId are never uploaded. The rest are split by
        ' IsParticipantLicensed.
        For Each participant As TTParticipant In participantList.Participants
            If String.IsNullOrEmpty(participant.TurningId) Then
                ' participant was not registered
                unRegisteredParticipants.Add(participant)
            ElseIf participant.IsParticipantLicensed Then
                ' participant was registered and licensed - save these for upload
                participantsToUpload.Add(participant)
            Else
                unLicensedParticipants.Add(participant)
            End If
        Next

        ' Abort only when no one is licensed and no seat can be handed out, because there are no
        ' unlicensed participants or SeatCount is 0. This message box shows even when silent is
        ' True.
        If participantsToUpload.Count = 0 Then
            ' no one with license tags
            If unLicensedParticipants.Count = 0 OrElse Repository.UserAccount.SeatCount = 0 Then
                ' no one lacking license tags to choose from
                TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.GradeUpload_NoDataWarning, Application.ProductName), MsgBoxStyle.OkOnly, String.Empty, Nothing, "OK")
                Return Nothing
            End If
        End If

        ' The warning path runs when anyone is unregistered or the unlicensed outnumber the seats.
        ' If the unlicensed still fit, the seat loop below takes them all. Example: 1
        ' unregistered, 2 unlicensed, 3 seats means both unlicensed are uploaded.
        If unRegisteredParticipants.Count > 0 OrElse unLicensedParticipants.Count > Repository.UserAccount.SeatCount Then
            ' Sorting fixes who gets seats: the first SeatCount names alphabetically. Example: 2
            ' seats with Cara, Abe, Bo uploads Abe and Bo and leaves out Cara.
            unRegisteredParticipants.Sort(New Licensing.DisplayNameComparer)
            unLicensedParticipants.Sort(New Licensing.DisplayNameComparer)
            Dim uploadConfirmed As Boolean = False

            If Not silent Then
                Dim uploadDialog As New frmUploadWarning(unRegisteredParticipants, unLicensedParticipants)
                If uploadDialog.ShowDialog() = DialogResult.OK Then
                    uploadConfirmed = True
                Else
                    ' Cancel returns Nothing, which callers treat as "upload nothing".
                    Return Nothing
                End If
            End If

            ' Silent callers skip the dialog but still get the same seat limit.
            If silent OrElse uploadConfirmed Then
                ' participants lacking license tags get to take up to seats -- first come, first served
                For i As Integer = 0 To Repository.UserAccount.SeatCount - 1
                    If unLicensedParticipants.Count = 0 Then
                        Exit For
                    End If

                    ' make sure the participant gets uploaded
                    participantsToUpload.Add(unLicensedParticipants(0))
                    ' take them out of the unlicensed list
                    unLicensedParticipants.RemoveAt(0)
                Next
            End If
        Else
            ' under the seat limit; safe to upload everybody
            participantsToUpload.AddRange(unLicensedParticipants)
        End If

        Return participantsToUpload
    End Function

End Module
