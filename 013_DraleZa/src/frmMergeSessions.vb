' Runs a dialog that combines two or more saved sessions into one new session, either by matching
' participants, by matching questions, or both. Populate fills a grouped, checkable list of
' sessions by course, and CheckFormStatus enables Merge once at least two sessions and a merge
' kind are chosen. btnMerge_Click loads each checked session, stages its image and passage folders
' in a per-merge temp folder, and hands the list to one of the three merge procedures. Each
' procedure builds a fresh session in the repository's working session path, scores it, asks for a
' file name, restores the staged folders, saves, deletes the source working directories and
' registers the result. A caller can preselect a session with SetSelected before showing the form
' and read the registered session from GetGenerated after an OK result.
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary

Friend Class frmMergeSessions

    ''' <summary>
    ''' Session info to pre-check in Populate, matched by reference against each listed session
    ''' info; Nothing pre-checks nothing.
    ''' </summary>
    Private _selected As TTSessionInfo = Nothing
    ''' <summary>
    ''' Session info returned by the repository or course when the merged session is registered;
    ''' stays Nothing until a merge is saved.
    ''' </summary>
    Private _generated As TTSessionInfo = Nothing
    ''' <summary>
    ''' Per-merge staging folder, always ending in a backslash once btnMerge_Click sets it, so
    ''' CopyImages and RestoreImages can append a folder name directly.
    ''' </summary>
    Private _tempPath As String = ""

    ''' <summary>
    ''' True when any of the three merge-kind option buttons is checked; CheckFormStatus needs this
    ''' before enabling Merge.
    ''' </summary>
    Private ReadOnly Property HasSelection() As Boolean
        Get
            If optParticipant.Checked OrElse _
               optQuestion.Checked OrElse _
               optParticipantQuestion.Checked Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Meaningful only after the dialog returns OK, since only a saved merge assigns _generated.
    ''' </summary>
    Public Function GetGenerated() As TTSessionInfo
        Return Me._generated
    End Function

    Public Sub SetSelected(ByVal selected As TTSessionInfo)
        Me._selected = selected
    End Sub

    ''' <summary>
    ''' Groups by course, tags each group with its course and each item with its session info, so
    ''' btnMerge_Click can recover the session info from the checked items.
    ''' </summary>
    Public Sub Populate()
        lstvSessions.ShowGroups = True
        ' Clear also removes columns, so the single column is re-added below and repeated calls do
        ' not stack columns.
        lstvSessions.Clear()
        lstvSessions.Groups.Clear()
        lstvSessions.Columns.Add("colName")
        ' One column as wide as the list's client area, so session names use the full width.
        lstvSessions.Columns(0).Width = lstvSessions.ClientRectangle.Width

        Dim idx As Integer
        For Each course As TTCourseInfo In Repository.ActiveCourses
            ' Skips the Anonymous, Acuity and IGOR courses by reference and any course with no
            ' sessions, so no empty groups appear.
            If course IsNot Repository.Anonymous AndAlso _
               course IsNot Repository.Acuity AndAlso _
               course IsNot Repository.IGOR AndAlso _
               course.SessionCount > 0 Then

                idx = lstvSessions.Groups.Add(New ListViewGroup(course.Name))
                lstvSessions.Groups(idx).Tag = course

                For Each session As TTSessionInfo In course.ActiveSessions
                    Dim item As ListViewItem = New ListViewItem
                    item.Text = session.Name
                    item.Tag = session
                    ' The item is placed in its group and also in the list's Items; group
                    ' membership alone does not show an item in a ListView.
                    lstvSessions.Groups(idx).Items.Add(item)
                    ' Reference comparison: only the exact info object passed to SetSelected is
                    ' pre-checked.
                    If _selected Is session Then
                        item.Checked = True
                    End If
                    lstvSessions.Items.Add(item)
                Next
            End If
        Next
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmMergeSessions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Populate()
    End Sub

    ''' <summary>
    ''' WorkingDirectory is concatenated without a separator, so it must already end in one; every
    ''' source session copies into the same two staging folders.
    ''' </summary>
    Private Sub CopyImages(ByVal Session As TTSession)
        TTDirectory.CopyFolder(Session.WorkingDirectory & "images", _tempPath & "images")
        TTDirectory.CopyFolder(Session.WorkingDirectory & "passages", _tempPath & "passages")
    End Sub

    ''' <summary>
    ''' Copies the staged folders into the merged session's working directory and then empties the
    ''' staging folder; each merge procedure calls this just before saving.
    ''' </summary>
    Private Sub RestoreImages(ByVal Session As TTSession)
        TTDirectory.CopyFolder(_tempPath & "images", Session.WorkingDirectory & "images")
        TTDirectory.CopyFolder(_tempPath & "passages", Session.WorkingDirectory & "passages")
        TTDirectory.ClearFolder(_tempPath)
    End Sub

    Private Sub btnMerge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMerge.Click

        Dim mergeSessions As List(Of TTSession) = New List(Of TTSession)
        Dim session As TTSession
        Dim sessionInfo As TTSessionInfo

        ' A new GUID per click gives each merge its own staging folder under the system temp path.
        _tempPath = System.IO.Path.GetTempPath & PublicMethods.ShowGUID(System.Guid.NewGuid)
        System.IO.Directory.CreateDirectory(_tempPath)
        ' The separator is added only after the folder is created, so later concatenations such as
        ' "images" land inside it.
        _tempPath &= "\"

        ' CheckedItems follows list order, so mergeSessions(0) is the first checked session, whose
        ' type and course name seed the merged session.
        For index As Integer = 0 To lstvSessions.CheckedItems.Count - 1
            sessionInfo = DirectCast(lstvSessions.CheckedItems(index).Tag, TTSessionInfo)
            session = sessionInfo.Session

            If session IsNot Nothing Then
                mergeSessions.Add(session)
                CopyImages(session)
            Else
                'it's entirely possible for a session to not exist any more, if it's been deleted while this dialog is open
                Dim msg As String = Common.DisplayString(My.Resources.Localization.MergeFailed_SessionXMissing, sessionInfo.Name)
                CYVIRO.TTMsgBox.ShowForm(msg, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                ' Unchecking raises ItemChecked, so CheckFormStatus runs again and may disable
                ' Merge if fewer than two items stay checked; the merge is abandoned before any
                ' procedure runs.
                lstvSessions.CheckedItems(index).Checked = False
                Exit Sub
            End If
        Next

        ' Merge is enabled only when HasSelection is true, so the final branch is reached only
        ' with optParticipantQuestion checked.
        If optParticipant.Checked = True Then
            ParticipantMerge(mergeSessions)
        ElseIf optQuestion.Checked Then
            QuestionMerge(mergeSessions)
        Else
            ParticipantQuestionMerge(mergeSessions)
        End If
        ' The images were restored from the temp copy on save; a cancelled save copies them again
        ' on the next merge.
        TTDirectory.DeleteIfExists(_tempPath)
        
    End Sub

    ''' <summary>
    ''' Tries deviceId_2, deviceId_3 and so on, returning the first suffix whose ID has no
    ''' participant in the session; for example, with AB_2 taken and AB_3 free, "AB" yields "AB_3".
    ''' The lookup checks participants only, not responders.
    ''' </summary>
    Public Function FindFreeDeviceID(ByVal session As TTSession, ByVal deviceId As String) As String
        Dim suffix As Integer = 2
        While session.ParticipantList.Participants(deviceId & "_" & suffix) IsNot Nothing
            suffix = suffix + 1
        End While
        Return deviceId & "_" & suffix
    End Function

    ''' <summary>
    ''' Deletes each source session's working directory; called only after the merged file is saved.
    ''' </summary>
    Private Sub CleanUp(ByVal sessionList As List(Of TTSession))
        For Each session As TTSession In sessionList
            Common.DeleteIfExists(session.WorkingDirectory)
        Next
    End Sub

    ''' <summary>
    ''' Fills the localized file-name pattern with the current short date and time; "/" and ":"
    ''' become "-" because Windows file names cannot contain them, so a time of 2:05 PM becomes
    ''' "2-05 PM". Other culture separators pass through unchanged.
    ''' </summary>
    Private Function DefaultFileName() As Object
        Dim pattern As String = My.Resources.Localization.MergedSessionFileName
        Dim datestring As String = Replace(Now.ToShortDateString, "/", "-")
        Dim timestring As String = Replace(Now.ToShortTimeString, ":", "-")
        Return Common.DisplayString(pattern, datestring & " " & timestring)
    End Function

#Region " Merge Procedures "

    ''' <summary>
    ''' Merges sessions by participant: people are matched by participant ID, or by device ID when
    ''' they have none, and each person's responses from every source question go to one merged
    ''' participant.
    ''' </summary>
    Private Sub ParticipantMerge(ByVal mergeSessions As System.Collections.Generic.List(Of TTSession))
        Dim newSession As New TTSession(mergeSessions(0).SessionType)
        Dim questionList As New List(Of TTQuestion)
        Dim newQuestionList As New List(Of TTQuestion)
        Dim courseName As String
        Dim courseGuid As System.Guid
        Dim devList As SortedList(Of String, Lorvonia.TTSessionLibrary.TTParticipant)
        Dim idList As SortedList(Of String, Lorvonia.TTSessionLibrary.TTParticipant)

        ' The first session's course name and GUID are kept, and the name is reapplied only if
        ' every source shares that GUID.
        courseName = mergeSessions(0).ParticipantList.Name
        courseGuid = mergeSessions(0).ParticipantList.GUID

        idList = New SortedList(Of String, Lorvonia.TTSessionLibrary.TTParticipant)
        devList = New SortedList(Of String, Lorvonia.TTSessionLibrary.TTParticipant)
        ' The merged session is built in the shared working session path, which is emptied first
        ' so leftover files from an earlier merge are not saved with it.
        newSession.WorkingDirectory = Turning.Repository.Repository.WorkingSessionPath
        Turning.Repository.TTDirectory.ClearFolder(Turning.Repository.Repository.WorkingSessionPath)
        newSession.Merged = True
        newSession.ApplyParticipantList(Nothing, Nothing)
        newSession.ParticipantList.Name = DefaultFileName()

        ' Sessions are processed in checked order, so an earlier session's participants keep their
        ' original device IDs and later collisions get suffixed ones.
        For Each ses As TTSession In mergeSessions
            newSession.ParticipantList.MergeHeaders(ses.ParticipantList)

            'unmerged session is readonly if any of its parts are readonly
            If ses.IsReadOnly Then
                newSession.IsReadOnly = True
            End If

            ' The two lists are parallel by index and reset for each source session, so responses
            ' are only taken from the current session's questions.
            newQuestionList.Clear()
            questionList.Clear()
            For Each qn As TTQuestion In ses.Questions
                If qn.Anonymous = False Then
                    ' Each non-anonymous source question becomes its own merged question with the
                    ' source timing and no responses; questions are not combined across sessions
                    ' in this mode.
                    Dim newqn As TTQuestion = newSession.CopyQuestion(qn)
                    newqn.StartTime = qn.StartTime
                    newqn.EndTime = qn.EndTime
                    newqn.ClearResponses()
                    questionList.Add(qn)
                    newQuestionList.Add(newqn)
                End If
            Next

            'if you've got two classlists with different GUIDs, the new merged group doesn't have one
            If courseGuid <> ses.ParticipantList.GUID Then
                ' Once any source differs, the GUID stays empty for the rest of the loop, so one
                ' mismatch is enough to drop the course link.
                courseGuid = Guid.Empty
            End If

            ' Participants with neither an ID nor a device ID fall through every branch, leave
            ' participant as Nothing and contribute no responses.
            For Each p As Lorvonia.TTSessionLibrary.TTParticipant In ses.Participants
                Dim participant As Lorvonia.TTSessionLibrary.TTParticipant
                participant = Nothing
                ' ID match first: the first sighting of an ID creates a merged participant, and
                ' later sightings in other sessions reuse it through idList.
                If (p.ID IsNot Nothing) AndAlso (p.ID.Length > 0) Then
                    If idList.ContainsKey(p.ID) = False Then
                        participant = newSession.ParticipantList.AddParticipant
                        p.CopyInfoTo(participant, False)

                        ' Keeps the original device ID when no merged responder holds it or it
                        ' already belongs to this participant; otherwise a suffixed ID from
                        ' FindFreeDeviceID avoids taking another person's device.
                        If newSession.Responder(p.AssignedDeviceID) Is Nothing Then
                            participant.AssignDeviceID(p.AssignedDeviceID)
                        ElseIf newSession.Responder(p.AssignedDeviceID).Participant Is participant Then
                            participant.AssignDeviceID(p.AssignedDeviceID)
                        Else
                            participant.AssignDeviceID(FindFreeDeviceID(newSession, p.AssignedDeviceID))
                        End If
                        idList.Add(participant.ID, participant)
                    Else
                        ' Repeat ID: the existing merged participant is reused and only given this
                        ' session's device ID if it has none yet.
                        participant = idList(p.ID)
                        If participant.AssignedDeviceID Is Nothing OrElse participant.AssignedDeviceID = "" Then
                            'for assignment updates
                            participant.AssignDeviceID(p.AssignedDeviceID)
                        End If
                    End If
                ElseIf (p.AssignedDeviceID IsNot Nothing) AndAlso (p.AssignedDeviceID <> "") Then
                    ' Device-only participants: a device ID unused in the merged list creates a
                    ' new participant recorded in devList under that device.
                    If newSession.ParticipantList.Participants(p.AssignedDeviceID) Is Nothing Then
                        participant = newSession.ParticipantList.AddParticipant
                        p.CopyInfoTo(participant, False)
                        devList.Add(p.AssignedDeviceID, participant)
                        participant.AssignDeviceID(p.AssignedDeviceID)
                    Else
                        ' The device ID is held by a participant not in devList, which here means
                        ' one matched by ID, so a separate participant with a suffixed device ID
                        ' is created.
                        If devList.ContainsKey(p.AssignedDeviceID) = False Then
                            'this is why we need to change the device id (so as not to overwrite the originally assigned id)
                            participant = newSession.ParticipantList.AddParticipant
                            p.CopyInfoTo(participant, False)
                            participant.AssignDeviceID(FindFreeDeviceID(newSession, p.AssignedDeviceID))
                            devList.Add(participant.AssignedDeviceID, participant)
                        Else
                            ' A device-only participant seen earlier is reused, so the same
                            ' handset across sessions becomes one person, unless that merged entry
                            ' has since gained an ID.
                            participant = devList(p.AssignedDeviceID)
                            If (participant.ID IsNot Nothing) AndAlso (participant.ID <> "") Then
                                'if they have a participant ID and a match can't be found, either because
                                'their ID and/or their device ID have changed (but we have no events to
                                'transfer the changes (yet)), create a new Participant
                                participant = newSession.ParticipantList.AddParticipant
                                p.CopyInfoTo(participant, False)
                                participant.AssignDeviceID(FindFreeDeviceID(newSession, p.AssignedDeviceID))
                                devList.Add(participant.AssignedDeviceID, participant)
                            End If
                        End If
                    End If
                End If

                If participant IsNot Nothing Then
                    For index As Integer = 0 To questionList.Count - 1
                        Dim qn As TTQuestion = questionList(index)
                        Dim response As TTResponse
                        ' The response is looked up by the source participant's device ID but
                        ' stored under the merged participant's, which may carry a suffix.
                        response = qn.Responses(p.AssignedDeviceID)
                        If response IsNot Nothing Then
                            ' Response time keeps its offset from the source question start: a
                            ' response 5250 ms after the source start is stored 5250 ms after the
                            ' merged question's start.
                            newQuestionList(index).AddResponse(participant.AssignedDeviceID, response.Response, newQuestionList(index).StartTime.AddMilliseconds((response.Time - qn.StartTime).TotalMilliseconds))
                        End If
                    Next
                End If
            Next
        Next

        ' Only when all sources share one course does the merged list take that course's name and
        ' GUID instead of the default file name.
        If courseGuid <> Guid.Empty Then
            newSession.ParticipantList.Name = courseName
            newSession.ParticipantList.GUID = courseGuid
        End If

        ' Scoring runs after all responses are copied so each merged question reflects every
        ' source.
        For Each qn As TTQuestion In newSession.Questions
            qn.Score()
        Next

        Dim dialog As SaveFileDialog = New SaveFileDialog
        dialog.InitialDirectory = Turning.Repository.Repository.SessionDirectory
        dialog.Filter = My.Resources.Localization.TPZXFilter
        dialog.FileName = DefaultFileName()

        ' A cancelled save dialog leaves the form open and the built session unregistered.
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim promptResult As frmMergePrompt.EMergePromptResult
            Dim course As TTCourseInfo
            promptResult = frmMergePrompt.EMergePromptResult.MERGED
            course = Nothing
            ' The course prompt appears only when all sources share a GUID and that course still
            ' exists; otherwise the result is registered as a merged session.
            If courseGuid <> Guid.Empty Then
                course = Turning.Repository.Repository.FindCourse(courseGuid)
                If course IsNot Nothing Then
                    promptResult = frmMergePrompt.ShowMergePrompt(courseName)
                End If
            End If
            ' Choosing the course clears the Merged flag before saving so the saved session is
            ' stored as a normal course session.
            If promptResult = frmMergePrompt.EMergePromptResult.COURSE Then
                newSession.Merged = False
            End If
            ' Staged folders are restored into the new working directory before SaveSessionFile so
            ' they are saved with the session.
            RestoreImages(newSession)
            Turning.Repository.Repository.SaveSessionFile(newSession, Nothing, dialog.FileName, False)
            ' Source working directories are deleted only once the merged session is saved, so a
            ' cancelled save can be merged again.
            CleanUp(mergeSessions)
            ' MERGED registers with the repository's merged collection; COURSE adds to the course
            ' found above, which is non-null in that case.
            If promptResult = frmMergePrompt.EMergePromptResult.MERGED Then
                _generated = Turning.Repository.Repository.Merged.AddSession(newSession)
            ElseIf promptResult = frmMergePrompt.EMergePromptResult.COURSE Then
                _generated = course.AddSession(newSession)
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' The form is hidden rather than closed, leaving _generated available through
            ' GetGenerated.
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Merges sessions by question: every participant and responder is carried over, and matching
    ''' questions (linked by repoll GUID) are combined into shared merged questions.
    ''' </summary>
    Private Sub QuestionMerge(ByVal MergeSessionList As System.Collections.Generic.List(Of TTSession))
        Dim newSession As New TTSession(MergeSessionList(0).SessionType)
        Dim orderedSessions As New List(Of List(Of TTQuestion))
        Dim repollQuestions As New SortedList(Of Guid, List(Of TTQuestion))
        Dim questionList As New List(Of TTQuestion)
        Dim response As TTResponse

        newSession.WorkingDirectory = Turning.Repository.Repository.WorkingSessionPath
        TTDirectory.ClearFolder(Turning.Repository.Repository.WorkingSessionPath)
        newSession.Merged = True
        newSession.ApplyParticipantList(Nothing, Nothing)
        newSession.ParticipantList.Name = DefaultFileName()

        For Each ses As TTSession In MergeSessionList
            newSession.ParticipantList.MergeHeaders(ses.ParticipantList)

            'unmerged session is readonly if any of its parts are readonly
            If ses.IsReadOnly Then
                newSession.IsReadOnly = True
            End If

            ' Questions without a repoll GUID get their own list; questions sharing a repoll GUID
            ' share one list across all sessions, placed in orderedSessions at its first sighting,
            ' which fixes the output order.
            For Each qn As TTQuestion In ses.Questions
                If qn.Anonymous = False Then
                    If qn.RepollGUID = Guid.Empty Then
                        questionList = New List(Of TTQuestion)
                        questionList.Add(qn)
                        orderedSessions.Add(questionList)
                    Else
                        If repollQuestions.ContainsKey(qn.RepollGUID) Then
                            repollQuestions(qn.RepollGUID).Add(qn)
                        Else
                            questionList = New List(Of TTQuestion)
                            questionList.Add(qn)
                            orderedSessions.Add(questionList)
                            repollQuestions.Add(qn.RepollGUID, questionList)
                        End If
                    End If
                End If
            Next

            ' A responder whose device ID is already taken has its DeviceID changed in place on
            ' the source responder, so the response loop, which reads response.Responder.DeviceID,
            ' picks up the new ID.
            For Each r As Lorvonia.TTSessionLibrary.TTResponder In ses.Responders
                If newSession.Responder(r.DeviceID) Is Nothing Then
                    newSession.AddResponder(r.DeviceID, r.FirstName, r.LastName, r.UserID, r.Email)
                Else
                    r.DeviceID = FindFreeDeviceID(newSession, r.DeviceID)
                    newSession.AddResponder(r.DeviceID, r.FirstName, r.LastName, r.UserID, r.Email)
                End If
            Next

            ' Every source participant is added without matching, so one person in two sessions
            ' appears twice; a device ID is assigned only when the participant has responses.
            For Each p As TTParticipant In ses.Participants
                Dim participant As TTParticipant
                participant = newSession.ParticipantList.AddParticipant
                p.CopyInfoTo(participant, False)
                If p.ResponseCount > 0 Then
                    participant.AssignDeviceID(p.Responder.DeviceID)
                End If
            Next
        Next

        ' Each question list is split into runs of consecutive questions from the same source
        ' session, and qnCount is the longest run.
        For Each questionList In orderedSessions
            Dim parentRuns As List(Of List(Of TTQuestion)) = New List(Of List(Of TTQuestion))
            Dim qnCount As Integer = 0
            Dim qnParent As TTSession = Nothing

            For Each qn As TTQuestion In questionList
                If qn.Parent IsNot qnParent Then
                    qnParent = qn.Parent
                    parentRuns.Add(New List(Of TTQuestion)())
                End If
                parentRuns(parentRuns.Count - 1).Add(qn)
                If parentRuns(parentRuns.Count - 1).Count > qnCount Then
                    qnCount = parentRuns(parentRuns.Count - 1).Count
                End If
            Next

            Dim newqn As TTQuestion
            ' Runs are aligned at their ends: with runs of 3 and 2, index 2 takes run one's item
            ' 0; index 1 takes run one's item 1 and run two's item 0; index 0 takes run one's item
            ' 2 and run two's item 1. Each index yields one merged question.
            For index As Integer = qnCount - 1 To 0 Step -1
                newqn = Nothing
                For cnt As Integer = 0 To parentRuns.Count - 1
                    If parentRuns(cnt).Count > index Then
                        questionList = parentRuns(cnt)
                        If newqn Is Nothing Then
                            ' The merged question copies the first contributing source question,
                            ' including its timing; other runs at the same index only add
                            ' responses.
                            newqn = newSession.CopyQuestion(questionList(questionList.Count - index - 1))
                            newqn.StartTime = questionList(questionList.Count - index - 1).StartTime
                            newqn.EndTime = questionList(questionList.Count - index - 1).EndTime
                            newqn.ClearResponses()
                        End If
                        For Each response In questionList(questionList.Count - index - 1).Responses
                            ' Response offsets are measured from each response's own source
                            ' question start, then added to the merged question's start.
                            newqn.AddResponse(response.Responder.DeviceID, response.Response, newqn.StartTime.AddMilliseconds((response.Time - questionList(questionList.Count - index - 1).StartTime).TotalMilliseconds))
                        Next
                    End If
                Next
            Next
        Next

        For Each qn As TTQuestion In newSession.Questions
            qn.Score()
        Next

        Dim dialog As SaveFileDialog = New SaveFileDialog
        dialog.InitialDirectory = Turning.Repository.Repository.SessionDirectory
        dialog.Filter = My.Resources.Localization.TPZXFilter
        dialog.FileName = DefaultFileName()

        ' As in ParticipantMerge, nothing is registered if the save dialog is cancelled; no course
        ' prompt is offered here, so the result always goes to the merged collection.
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            RestoreImages(newSession)
            Turning.Repository.Repository.SaveSessionFile(newSession, Nothing, dialog.FileName, False)
            CleanUp(MergeSessionList)
            Me._generated = Turning.Repository.Repository.Merged.AddSession(newSession)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Combines both modes: participants are matched by participant ID as in ParticipantMerge and
    ''' questions are combined as in QuestionMerge; the option is only enabled when all checked
    ''' sessions come from one course.
    ''' </summary>
    Private Sub ParticipantQuestionMerge(ByVal mergeSessionList As System.Collections.Generic.List(Of TTSession))
        Dim newSession As New TTSession(mergeSessionList(0).SessionType)
        Dim orderedSessions As New List(Of List(Of TTQuestion))
        Dim repollQuestions As New SortedList(Of Guid, List(Of TTQuestion))
        Dim questionList As New List(Of TTQuestion)
        ' Maps a participant ID to the merged responder first assigned to that person.
        Dim deviceResponders As New SortedList(Of String, TTResponder)
        Dim newResponder As TTResponder
        Dim response As TTResponse
        ' Device IDs already claimed in the merged session; a later responder with a claimed ID is
        ' renamed with FindFreeDeviceID.
        Dim excludeResponders As New SortedList(Of String, TTResponder)
        Dim newParticipant As TTParticipant
        Dim courseName As String
        Dim courseGuid As System.Guid

        courseName = mergeSessionList(0).ParticipantList.Name
        courseGuid = mergeSessionList(0).ParticipantList.GUID
        newSession.WorkingDirectory = Turning.Repository.Repository.WorkingSessionPath
        TTDirectory.ClearFolder(Turning.Repository.Repository.WorkingSessionPath)
        newSession.Merged = True
        newSession.ApplyParticipantList(Nothing, Nothing)
        newSession.ParticipantList.Name = DefaultFileName()

        For Each ses As TTSession In mergeSessionList

            'if you've got two classlists with different GUIDs, the new merged group doesn't have one
            If courseGuid <> ses.ParticipantList.GUID Then
                courseGuid = Guid.Empty
            End If

            'unmerged session is readonly if any of its parts are readonly
            If ses.IsReadOnly Then
                newSession.IsReadOnly = True
            End If

            newSession.ParticipantList.MergeHeaders(ses.ParticipantList)

            For Each qn As TTQuestion In ses.Questions
                If qn.Anonymous = False Then
                    If qn.RepollGUID = Guid.Empty Then
                        questionList = New List(Of TTQuestion)
                        questionList.Add(qn)
                        orderedSessions.Add(questionList)
                    Else
                        If repollQuestions.ContainsKey(qn.RepollGUID) Then
                            repollQuestions(qn.RepollGUID).Add(qn)
                        Else
                            questionList = New List(Of TTQuestion)
                            questionList.Add(qn)
                            orderedSessions.Add(questionList)
                            repollQuestions.Add(qn.RepollGUID, questionList)
                        End If
                    End If
                End If
            Next


            For Each p As TTParticipant In ses.Participants
                newResponder = Nothing

                ' Participants with an ID are matched by ID; those without one only add a
                ' responder.
                If Not String.IsNullOrEmpty(p.ID) Then
                    If deviceResponders.ContainsKey(p.ID) Then
                        newResponder = deviceResponders(p.ID)
                    End If

                    ' A known ID with responses in this session gets a new, suffixed responder so
                    ' its answers are kept, but that responder is not assigned to the participant
                    ' or recorded in either list.
                    If newResponder IsNot Nothing Then
                        If p.Responder IsNot Nothing AndAlso p.Responder.ResponseCount > 0 Then
                            p.Responder.DeviceID = FindFreeDeviceID(newSession, p.Responder.DeviceID)
                            newResponder = newSession.AddResponder(p.Responder.DeviceID, p.Responder.FirstName, p.Responder.LastName, p.Responder.UserID, p.Responder.Email)
                        Else
                            'they are already mapped to a device, but got some other responses (like teacher sheet, raw/edited, etc?)
                        End If
                    Else
                        ' A first-seen ID with responses claims a device ID (suffixed if taken),
                        ' finds or creates the participant by ID, assigns the device and records
                        ' the person and device.
                        If p.Responder IsNot Nothing AndAlso p.Responder.ResponseCount > 0 Then
                            If excludeResponders.ContainsKey(p.Responder.DeviceID) Then
                                p.Responder.DeviceID = FindFreeDeviceID(newSession, p.Responder.DeviceID)
                            End If
                            newResponder = newSession.AddResponder(p.Responder.DeviceID, p.Responder.FirstName, p.Responder.LastName, p.Responder.UserID, p.Responder.Email)
                            ' FindParticipantByID stops a person seen earlier without responses
                            ' from being added twice.
                            newParticipant = newSession.ParticipantList.FindParticipantByID(p.ID)
                            If newParticipant Is Nothing Then
                                newParticipant = newSession.ParticipantList.AddParticipant
                                p.CopyInfoTo(newParticipant, False)
                            End If
                            newParticipant.AssignDeviceID(newResponder.DeviceID)
                            excludeResponders.Add(newResponder.DeviceID, newResponder)
                            deviceResponders.Add(newParticipant.ID, newResponder)
                        Else
                            ' A first-seen ID without responses is added with no device and not
                            ' recorded in deviceResponders, so a later session with responses can
                            ' still assign one.
                            newParticipant = newSession.ParticipantList.FindParticipantByID(p.ID)
                            If newParticipant Is Nothing Then
                                newParticipant = newSession.ParticipantList.AddParticipant
                                p.CopyInfoTo(newParticipant, False)
                            End If
                        End If
                    End If
                Else
                    ' A participant without an ID keeps the original device ID if unclaimed and
                    ' claims it; otherwise a suffixed responder is added and left unrecorded.
                    If p.Responder IsNot Nothing AndAlso excludeResponders.ContainsKey(p.Responder.DeviceID) Then
                        p.Responder.DeviceID = FindFreeDeviceID(newSession, p.Responder.DeviceID)
                        newResponder = newSession.AddResponder(p.Responder.DeviceID, p.Responder.FirstName, p.Responder.LastName, p.Responder.UserID, p.Responder.Email)
                    Else
                        newResponder = newSession.AddResponder(p.Responder.DeviceID, p.Responder.FirstName, p.Responder.LastName, p.Responder.UserID, p.Responder.Email)
                        excludeResponders.Add(newResponder.DeviceID, newResponder)
                    End If
                End If
            Next p   'TTParticipant in Session.Participants
        Next ses   'TTSession in MergeSessionList 

        ' Same end-aligned run merging as in QuestionMerge; responses are filed under the possibly
        ' renamed device IDs set on the source responders above.
        For Each questionList In orderedSessions
            Dim parentRuns As List(Of List(Of TTQuestion)) = New List(Of List(Of TTQuestion))
            Dim qnCount As Integer = 0
            Dim qnParent As TTSession = Nothing

            For Each qn As TTQuestion In questionList
                If qn.Parent IsNot qnParent Then
                    qnParent = qn.Parent
                    parentRuns.Add(New List(Of TTQuestion)())
                End If
                parentRuns(parentRuns.Count - 1).Add(qn)
                If parentRuns(parentRuns.Count - 1).Count > qnCount Then
                    qnCount = parentRuns(parentRuns.Count - 1).Count
                End If
            Next

            Dim newqn As TTQuestion
            Dim newr As TTResponder
            For index As Integer = qnCount - 1 To 0 Step -1
                newqn = Nothing
                For cnt As Integer = 0 To parentRuns.Count - 1
                    If parentRuns(cnt).Count > index Then
                        questionList = parentRuns(cnt)
                        If newqn Is Nothing Then
                            newqn = newSession.CopyQuestion(questionList(questionList.Count - index - 1))
                            newqn.StartTime = questionList(questionList.Count - index - 1).StartTime
                            newqn.EndTime = questionList(questionList.Count - index - 1).EndTime
                            newqn.ClearResponses()
                        End If
                        For Each response In questionList(questionList.Count - index - 1).Responses
                            newr = newSession.Responder(response.Responder.DeviceID)
                            newqn.AddResponse(response.Responder.DeviceID, response.Response, newqn.StartTime.AddMilliseconds((response.Time - questionList(questionList.Count - index - 1).StartTime).TotalMilliseconds))
                        Next response
                    End If
                Next
            Next
        Next

        For Each qn As TTQuestion In newSession.Questions
            qn.Score()
        Next

        Dim dialog As SaveFileDialog = New SaveFileDialog
        dialog.InitialDirectory = Turning.Repository.Repository.SessionDirectory
        dialog.Filter = My.Resources.Localization.TPZXFilter
        dialog.FileName = DefaultFileName()

        ' The course prompt is offered only when all sources share an existing course, as in
        ' ParticipantMerge.
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim promptResult As frmMergePrompt.EMergePromptResult
            Dim course As TTCourseInfo
            promptResult = frmMergePrompt.EMergePromptResult.MERGED
            course = Nothing
            If courseGuid <> Guid.Empty Then
                course = Turning.Repository.Repository.FindCourse(courseGuid)
                If course IsNot Nothing Then
                    promptResult = frmMergePrompt.ShowMergePrompt(courseName)
                End If
            End If
            If promptResult = frmMergePrompt.EMergePromptResult.COURSE Then
                newSession.Merged = False
            End If
            RestoreImages(newSession)
            Turning.Repository.Repository.SaveSessionFile(newSession, Nothing, dialog.FileName, False)
            CleanUp(mergeSessionList)
            If promptResult = frmMergePrompt.EMergePromptResult.MERGED Then
                _generated = Turning.Repository.Repository.Merged.AddSession(newSession)
            ElseIf promptResult = frmMergePrompt.EMergePromptResult.COURSE Then
                ' The course GUID and name are applied only on the COURSE path, after the file is
                ' saved and just before the session is added to the course.
                newSession.ParticipantList.GUID = courseGuid
                newSession.ParticipantList.Name = courseName
                _generated = course.AddSession(newSession)
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Merge needs at least two checked sessions and a chosen merge kind; the combined
    ''' participant-and-question option is disabled and unchecked when the checked sessions span
    ''' more than one course group.
    ''' </summary>
    Private Sub CheckFormStatus()

        If lstvSessions.CheckedItems.Count >= 2 AndAlso Me.HasSelection Then
            btnMerge.Enabled = True
        Else
            btnMerge.Enabled = False
        End If

        ' Checked items are compared by group reference against the first one, so any item from
        ' another course ends the check.
        If lstvSessions.CheckedItems.Count > 0 Then
            Dim grp As ListViewGroup = lstvSessions.CheckedItems(0).Group
            For cnt As Integer = 1 To lstvSessions.CheckedItems.Count - 1
                If grp IsNot lstvSessions.CheckedItems(cnt).Group Then
                    optParticipantQuestion.Enabled = False
                    optParticipantQuestion.Checked = False
                    Exit Sub
                End If
            Next
        Else
            ' With nothing checked the method returns early, leaving the combined option's enabled
            ' state as it was.
            Exit Sub
        End If
        optParticipantQuestion.Enabled = True
    End Sub


    ''' <summary>
    ''' Every check change and option change re-runs CheckFormStatus, keeping the Merge button and
    ''' the combined option in sync.
    ''' </summary>
    Private Sub lstvSessions_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstvSessions.ItemChecked
        Me.CheckFormStatus()
    End Sub

    Private Sub optParticipant_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optParticipant.CheckedChanged
        Me.CheckFormStatus()
    End Sub

    Private Sub optParticipantQuestion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optParticipantQuestion.CheckedChanged
        Me.CheckFormStatus()
    End Sub

    Private Sub optQuestion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optQuestion.CheckedChanged
        Me.CheckFormStatus()
    End Sub
End Class
