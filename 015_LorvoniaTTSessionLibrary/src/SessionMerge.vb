''' <summary>
''' Base for the three merge strategies. One instance builds one merged session from
''' _sourceSessions. The suffix counters in takenDeviceIds live as long as the instance, so fresh
''' device IDs keep counting up across every source session merged by it.
''' </summary>
Public MustInherit Class SessionMerge
    Protected _sourceSessions As List(Of TTSession)
    Protected _merged As TTSession
    Protected _tempPath As String
    Protected _courseId As Guid = Guid.Empty
    Dim takenDeviceIds As New SortedList(Of String, Integer)
    Public MustOverride Function MergeSessions(ByVal workingPath As String) As Boolean
    Public Sub New(ByVal sessions As List(Of TTSession))
        _sourceSessions = sessions
        ' Each instance gets its own directory under the system temp path, named from a new GUID,
        ' so concurrent merges do not share files.
        _tempPath = IO.Path.GetTempPath & ShowGUID(Guid.NewGuid)
        IO.Directory.CreateDirectory(_tempPath)
        ' The separator is appended only after the directory is created, so later code can
        ' concatenate a file name directly onto _tempPath.
        _tempPath = _tempPath & "\"
    End Sub
    Public ReadOnly Property MergedSession As TTSession
        Get
            Return _merged
        End Get
    End Property
    Public ReadOnly Property CourseId As Guid
        Get
            Return _courseId
        End Get
    End Property
    ''' <summary>
    ''' Returns the device ID with a numeric suffix that grows per base ID. The first conflict on
    ''' "A1" yields "A1_2", the next "A1_3". The counter is keyed by the unsuffixed ID passed in,
    ''' and a suffixed ID already held by a responder or participant of the session is skipped.
    ''' </summary>
    Protected Function FindFreeDeviceID(ByVal session As TTSession, ByVal deviceId As String) As String
        Dim newDeviceId = deviceId
        If takenDeviceIds.ContainsKey(deviceId) Then
            Dim nextNumber = takenDeviceIds(deviceId) + 1
            newDeviceId = deviceId & "_" & nextNumber
            takenDeviceIds(deviceId) = nextNumber
        Else
            newDeviceId = deviceId & "_2"
            takenDeviceIds.Add(deviceId, 2)
        End If
        Do While session.Responder(newDeviceId) IsNot Nothing OrElse session.Participants(newDeviceId) IsNot Nothing
            takenDeviceIds(deviceId) = takenDeviceIds(deviceId) + 1
            newDeviceId = deviceId & "_" & takenDeviceIds(deviceId)
        Loop
        Return newDeviceId
    End Function
    Protected Function DefaultFileName()
        ' "/" and ":" are invalid in Windows file names, so the date and time separators become
        ' "-". For example, a time shown as 9:05 becomes 9-05.
        Return DisplayString(My.Resources.Localization.MergedSessionFileName, Replace(Now.ToShortDateString, "/", "-") & " " & Replace(Now.ToShortTimeString, ":", "-"))
    End Function
    ''' <summary>
    ''' The new polls are returned in the same order as originalSession.AttendanceList.
    ''' MergeResponderAttendancePolls relies on index i in this list matching
    ''' originalSession.Attendance(i).
    ''' </summary>
    Protected Function CreateMergedAttendancePolls(ByVal originalSession As TTSession, ByVal newSession As TTSession) As List(Of TTAttendance)
        Dim newList As New List(Of TTAttendance)
        For Each original As TTAttendance In originalSession.AttendanceList
            Dim newAttendance = newSession.AddAttendance
            newAttendance.Name = original.Name
            newAttendance.StartTime = original.StartTime
            newAttendance.EndTime = original.EndTime
            newList.Add(newAttendance)
        Next
        Return newList
    End Function
    ''' <summary>
    ''' newAttendanceList must come from CreateMergedAttendancePolls for the same originalSession,
    ''' or the index lookup goes out of range. Nothing is copied when either responder is Nothing.
    ''' </summary>
    Protected Sub MergeResponderAttendancePolls(ByVal oldResponder As TTResponder, ByVal newResponder As TTResponder, ByVal originalSession As TTSession, ByVal newAttendanceList As List(Of TTAttendance))
        If newResponder IsNot Nothing AndAlso oldResponder IsNot Nothing Then
            For i = 0 To originalSession.AttendanceCount - 1
                newResponder(newAttendanceList(i)) = oldResponder(originalSession.Attendance(i))  'sets the value of the new attendance prompt for the respunse of the old prompt
            Next
        End If
    End Sub
End Class
''' <summary>
''' Joins participants across sessions by participant ID, or by device ID when the ID is empty.
''' Every question of every session becomes its own question in the merged session.
''' </summary>
Public Class SessionMergeByParticipants
    Inherits SessionMerge
    Public Sub New(ByVal sessions As List(Of TTSession))
        MyBase.New(sessions)
    End Sub
    Public Overrides Function MergeSessions(ByVal workingPath As String) As Boolean
        Dim participant As TTParticipant
        Dim sourceParticipant As TTParticipant
        Dim sourceQuestion As TTQuestion
        Dim destinationQuestion As TTQuestion
        Dim response As TTResponse
        Dim currentSession As TTSession
        'Stores the matching list of question from the orignal sessions and the new session in anonymous mode
        Dim originalAnonymousList As New List(Of TTQuestion)
        Dim newAnonymousList As New List(Of TTQuestion)
        'Stores the matching list of atendance polls from the original sessions and the new session
        Dim attendanceList As New List(Of TTAttendance)
        ' Stores the matching participant from the orignal session to the new session
        _courseId = _sourceSessions(0).ParticipantList.GUID
        Dim participantLookup As New SortedList(Of String, TTParticipant)
        Dim missingIdLookupTable As SortedList(Of String, TTParticipant) = New SortedList(Of String, TTParticipant)

        ' The merged session takes the type of the first source session, and it starts with an
        ' empty participant list named with the default file name.
        _merged = New TTSession(_sourceSessions(0).SessionType)  'Creates a new session to merge into
        _merged.WorkingDirectory = workingPath
        _merged.Merged = True 'set the merge flag for the session
        _merged.ApplyParticipantList(New TTParticipantList, Nothing, False) 'create a new participant list
        _merged.ParticipantList.Name = DefaultFileName()

        ' Loop through all of the sessions to gather the questions
        For Each currentSession In _sourceSessions
            Dim origQuestion As TTQuestion
            _merged.ParticipantList.MergeHeaders(currentSession.ParticipantList) 'merges the fields from each Participant List
            ' A single read-only source makes the whole merged session read-only.
            If currentSession.IsReadOnly Then
                _merged.IsReadOnly = True
            End If
            ' These paired lists hold only the current session's identified questions. Index i in
            ' originalAnonymousList matches index i in newAnonymousList, so both are rebuilt for
            ' every session.
            newAnonymousList.Clear()
            originalAnonymousList.Clear()
            ' For each question in the session, the question is added or added as anonymous
            For Each origQuestion In currentSession.Questions
                destinationQuestion = _merged.CopyQuestion(origQuestion)
                destinationQuestion.StartTime = origQuestion.StartTime
                destinationQuestion.EndTime = origQuestion.EndTime
                ' Identified copies start with no responses; they are refilled per participant
                ' below under the merged device IDs.
                If Not origQuestion.Anonymous Then
                    destinationQuestion.ClearResponses()
                    originalAnonymousList.Add(origQuestion)
                    newAnonymousList.Add(destinationQuestion)
                Else
                    ' Anonymous responses are renumbered 1..n per question and keep their original
                    ' times.
                    Dim count As Integer = 0
                    For Each origresponse In origQuestion.Responses
                        count = count + 1
                        destinationQuestion.AddAnonymousResponse(count, origresponse.StoredResponse, origresponse.Time)
                    Next
                End If
            Next

            ' Copy attendance polls
            attendanceList = CreateMergedAttendancePolls(currentSession, _merged)

            ' _courseId survives only while every session uses the same participant list GUID; the
            ' first mismatch clears it for good.
            If _courseId <> currentSession.ParticipantList.GUID Then
                _courseId = Guid.Empty
            End If

            'For each participant, verifies that they have not already been added and then adds the participant or checks the ID for responses
            For Each sourceParticipant In currentSession.Participants
                participant = Nothing

                'If there has been participant.Id that is not empty
                If Not String.IsNullOrEmpty(sourceParticipant.ID) Then
                    'and if that ID is not currently in the list participantLookup, it adds the new participant, sets the responder, and adds the ID to the the ID Lookup table. 
                    If Not participantLookup.ContainsKey(sourceParticipant.ID) Then
                        ' First time this ID is seen: create the merged participant. Its device is
                        ' kept unless a responder on that device already belongs to a different
                        ' merged participant; in that case it gets a suffixed ID.
                        participant = _merged.ParticipantList.AddParticipant
                        sourceParticipant.CopyInfoTo(participant, False)
                        'If the device has not been added to the new session or if it has been added to the new session under the same participant as it was assigned in the previous session
                        If _merged.Responder(sourceParticipant.AssignedDeviceID) Is Nothing Then
                            'it adds the AssignedDeviceID if they have not been added to the session before
                            participant.AssignDeviceID(sourceParticipant.AssignedDeviceID)
                        ElseIf _merged.Responder(sourceParticipant.AssignedDeviceID).Participant Is participant Then
                            'or if the device has already been used in the same participant.
                            participant.AssignDeviceID(sourceParticipant.AssignedDeviceID)
                        Else
                            'otherwise, assign a free deviceID to avoid conflict
                            participant.AssignDeviceID(FindFreeDeviceID(_merged, sourceParticipant.AssignedDeviceID))
                        End If
                        'adds the id to the LookupTable
                        participantLookup.Add(participant.ID, participant)
                    Else
                        'otherwise, if the ID is not new, make sure the device is still free to use
                        participant = participantLookup(sourceParticipant.ID)
                        ' ID already merged: the earlier merged participant is reused, and a
                        ' device is assigned only if it has none yet. Its existing device wins
                        ' over this session's device.
                        If String.IsNullOrEmpty(participant.AssignedDeviceID) Then
                            If (_merged.Participants(sourceParticipant.AssignedDeviceID) Is Nothing OrElse _merged.Participants(sourceParticipant.AssignedDeviceID) Is participant) Then 'If the AssignedDeviceID is free or was previously assigned to the same id in a previous session
                                participant.AssignDeviceID(sourceParticipant.AssignedDeviceID)
                            Else
                                participant.AssignDeviceID(FindFreeDeviceID(_merged, sourceParticipant.AssignedDeviceID)) 'find a new free device ID
                            End If
                        End If
                    End If
                Else
                    'otherwise, assign a new device ID to avoid conflicts
                    If Not String.IsNullOrEmpty(sourceParticipant.AssignedDeviceID) Then
                        ' ID-less participants are matched by device ID through
                        ' missingIdLookupTable. If the device is free, the participant keeps it
                        ' and is keyed by that device.
                        If _merged.ParticipantList.Participants(sourceParticipant.AssignedDeviceID) Is Nothing Then    'Add participant
                            participant = _merged.ParticipantList.AddParticipant
                            sourceParticipant.CopyInfoTo(participant, False)
                            missingIdLookupTable.Add(sourceParticipant.AssignedDeviceID, participant)
                            participant.AssignDeviceID(sourceParticipant.AssignedDeviceID)
                        ElseIf Not missingIdLookupTable.ContainsKey(sourceParticipant.AssignedDeviceID) Then
                            ' The device belongs to an identified merged participant, so this one
                            ' gets a suffixed device and is keyed by that new ID.
                            participant = _merged.ParticipantList.AddParticipant
                            sourceParticipant.CopyInfoTo(participant, False)
                            participant.AssignDeviceID(FindFreeDeviceID(_merged, sourceParticipant.AssignedDeviceID))
                            missingIdLookupTable.Add(participant.AssignedDeviceID, participant)
                        Else
                            ' The device was already taken by an earlier ID-less participant. Its
                            ' responses are merged into that participant unless the matched entry
                            ' carries an ID.
                            participant = missingIdLookupTable(sourceParticipant.AssignedDeviceID)
                            If participant.ID IsNot Nothing AndAlso participant.ID <> "" Then
                                participant = _merged.ParticipantList.AddParticipant
                                sourceParticipant.CopyInfoTo(participant, False)
                                participant.AssignDeviceID(FindFreeDeviceID(_merged, sourceParticipant.AssignedDeviceID))
                                missingIdLookupTable.Add(participant.AssignedDeviceID, participant)
                            End If
                        End If
                    End If
                End If

                'Copies the question responses
                If participant IsNot Nothing Then
                    ' Responses are looked up by the source device ID but stored under the merged
                    ' participant's device ID, which may carry a suffix.
                    For i = 0 To originalAnonymousList.Count - 1
                        sourceQuestion = originalAnonymousList(i)
                        'finds the response by the assigned device ID
                        response = sourceQuestion.Responses(sourceParticipant.AssignedDeviceID)
                        If response IsNot Nothing Then
                            ' The response keeps its offset from the question start. A response
                            ' 12,500 ms after the source start lands 12,500 ms after the copy's
                            ' start, which here equals the source start.
                            newAnonymousList(i).AddResponse(participant.AssignedDeviceID, response.StoredResponse, newAnonymousList(i).StartTime.AddMilliseconds((response.Time - sourceQuestion.StartTime).TotalMilliseconds)) 'if the response exists, then adds a new response
                        End If
                    Next
                    'adds the responder to the new session if it does not exist in that session
                    If participant.Responder Is Nothing AndAlso Not String.IsNullOrEmpty(participant.AssignedDeviceID) AndAlso sourceParticipant.Responder IsNot Nothing Then
                        ' The attendance copy below reads participant.Responder and skips when it
                        ' is Nothing, so the responder is added first.
                        _merged.AddResponder(participant.AssignedDeviceID, sourceParticipant.Responder.FirstName, sourceParticipant.Responder.LastName, sourceParticipant.Responder.UserID, sourceParticipant.Responder.Email)
                    End If

                    ' Copy attendance polls
                    MergeResponderAttendancePolls(sourceParticipant.Responder, participant.Responder, currentSession, attendanceList)
                End If
            Next
        Next

        ' Only when all sessions share one participant list does the merged list take that list's
        ' name and GUID. Otherwise it keeps the default file name.
        If _courseId <> Guid.Empty Then 'If all sessions originate from the same Participant File
            _merged.ParticipantList.Name = _sourceSessions(0).ParticipantList.Name
            _merged.ParticipantList.GUID = _courseId
        End If

        ' Responses were added directly, so results are recalculated once all sessions are merged.
        For Each question As TTQuestion In _merged.Questions
            question.Score() 'trigger a recalculation of the question results
        Next
        Return True
    End Function
End Class

''' <summary>
''' Joins repolled questions across sessions into single questions. Every participant from every
''' session is added without matching.
''' </summary>
Public Class SessionMergeByQuestion
    Inherits SessionMerge
    Public Sub New(ByVal sessions As List(Of TTSession))
        MyBase.New(sessions)
    End Sub
    ''' <summary>
    ''' Groups questions for merging, with groups in order of first appearance. A question without a
    ''' RepollGUID forms its own group. For TorleVia sessions the question GUID is the key
    ''' instead. _merged must already exist, because headers and the read-only flag are merged here.
    ''' </summary>
    Protected Function PrepareQuestionList() As List(Of List(Of TTQuestion))

        Dim mergedQuestionList As New List(Of List(Of TTQuestion))
        Dim sessionGuidList As New SortedList(Of String, List(Of TTQuestion))
        Dim currentList As New List(Of TTQuestion)
        For Each session In _sourceSessions
            _merged.ParticipantList.MergeHeaders(session.ParticipantList) 'merges the fields from each Participant List
            If session.IsReadOnly Then
                _merged.IsReadOnly = True
            End If
            For Each question As TTQuestion In session.Questions
                If question.RepollGUID = Guid.Empty Then
                    currentList = New List(Of TTQuestion)
                    currentList.Add(question)
                    mergedQuestionList.Add(currentList)
                Else
                    Dim key As String = question.RepollGUID.ToString
                    If session.SessionType = TTSessionType.TorleVia Then
                        key = question.GUID.ToString
                    End If
                    If question.Anonymous Then
                        ' The prefix keeps anonymous and identified questions apart, so every
                        ' question in a group shares the anonymity of the copy made from the first
                        ' one.
                        key = "ANON" & key
                    End If
                    If sessionGuidList.ContainsKey(key) Then
                        sessionGuidList.Item(key).Add(question)
                    Else
                        currentList = New List(Of TTQuestion)
                        currentList.Add(question)
                        mergedQuestionList.Add(currentList)
                        sessionGuidList.Add(key, currentList)
                    End If
                End If
            Next
        Next
        Return mergedQuestionList
    End Function
    ''' <summary>
    ''' Adds responders before participants. A device ID clash is resolved by renaming the source
    ''' responder in place, so the participant assignment below and the response copy in
    ''' MergeSessions both see the renamed ID.
    ''' </summary>
    Private Sub MergeParticipants()
        Dim newParticipant As TTParticipant
        Dim newResponder As TTResponder
        For Each session In _sourceSessions
            Dim attendanceList = CreateMergedAttendancePolls(session, _merged)
            For Each responder As TTResponder In session.Responders
                Dim newActiveResponder As TTResponder
                If _merged.Responder(responder.DeviceID) Is Nothing Then
                    newActiveResponder = _merged.AddResponder(responder.DeviceID, responder.FirstName, responder.LastName, responder.UserID, "")
                Else
                    responder.DeviceID = FindFreeDeviceID(_merged, responder.DeviceID)
                    newActiveResponder = _merged.AddResponder(responder.DeviceID, responder.FirstName, responder.LastName, responder.UserID, "")
                End If
                ' Copy attendance polls
                MergeResponderAttendancePolls(responder, newActiveResponder, session, attendanceList)
            Next
            For Each participant As TTParticipant In session.Participants
                newParticipant = _merged.ParticipantList.AddParticipant
                participant.CopyInfoTo(newParticipant, False)
                ' Only participants who answered get a device, taken from their responder after
                ' any renaming.
                If participant.ResponseCount > 0 Then
                    newParticipant.AssignDeviceID(participant.Responder.DeviceID)
                End If
            Next

        Next
    End Sub

    Public Overrides Function MergeSessions(ByVal workingPath As String) As Boolean
        Dim destinationQuestion As TTQuestion
        Dim sourceQuestion As TTQuestion
        Dim response As TTResponse
        Dim i As Integer
        Dim sourceQuestionList As New List(Of List(Of TTQuestion))

        _merged = New TTSession(_sourceSessions(0).SessionType)  'Creates a new session to merge into
        _merged.WorkingDirectory = workingPath
        _merged.Merged = True 'set the merge flag for the session
        _merged.ApplyParticipantList(New TTParticipantList, Nothing, False)
        _merged.ParticipantList.Name = DefaultFileName()

        ' PrepareQuestionList needs _merged, and the responses must be copied after
        ' MergeParticipants has renamed clashing device IDs.
        sourceQuestionList = PrepareQuestionList()
        MergeParticipants()

        For Each sourceList As List(Of TTQuestion) In sourceQuestionList
            Dim destinationList As New List(Of List(Of TTQuestion))
            Dim maxListCount As Integer = 0
            Dim lastParent As TTSession = Nothing

            For Each sourceQuestion In sourceList
                ' Splits the group into runs of consecutive questions from the same session.
                ' maxListCount is the longest run.
                If sourceQuestion.Parent IsNot lastParent Then
                    lastParent = sourceQuestion.Parent
                    destinationList.Add(New List(Of TTQuestion))
                End If
                destinationList(destinationList.Count - 1).Add(sourceQuestion)
                If destinationList(destinationList.Count - 1).Count > maxListCount Then
                    maxListCount = destinationList(destinationList.Count - 1).Count
                End If
            Next

            For j = 0 To maxListCount - 1
                Dim anonCount As Integer = 0
                destinationQuestion = Nothing
                For i = 0 To destinationList.Count - 1 'Loops through each of the different sessionLists
                    sourceList = destinationList(i)
                    ' Shorter runs are aligned to the end of the longest. With runs of 3 and 1,
                    ' the offset is 2, so the single question joins position j = 2 together with
                    ' the third question of the longer run.
                    Dim newIndex As Integer = maxListCount - sourceList.Count  'finds an offset for shorter sessions
                    If j - newIndex >= 0 Then
                        If destinationQuestion Is Nothing Then
                            ' Each position produces one merged question, copied from the first
                            ' run that has an entry there and taking that question's start and end
                            ' times.
                            destinationQuestion = _merged.CopyQuestion(sourceList(j - newIndex))
                            destinationQuestion.StartTime = sourceList(j - newIndex).StartTime
                            destinationQuestion.EndTime = sourceList(j - newIndex).EndTime
                            destinationQuestion.ClearResponses()
                        End If
                        If destinationQuestion.Anonymous Then
                            For Each response In sourceList(j - newIndex).Responses
                                'add each response as likely identified/unidentified list
                                anonCount = anonCount + 1
                                ' anonCount restarts for each position but continues across runs,
                                ' so anonymous keys stay unique within one merged question.
                                destinationQuestion.AddAnonymousResponse(anonCount, response.StoredResponse, destinationQuestion.StartTime.AddMilliseconds((response.Time - sourceList(j - newIndex).StartTime).TotalMilliseconds))
                            Next
                        Else
                            For Each response In sourceList(j - newIndex).Responses
                                'if a matching identified response has not been created, create a new response
                                If destinationQuestion.Responses(response.Responder.DeviceID) Is Nothing Then
                                    destinationQuestion.AddResponse(response.Responder.DeviceID, response.StoredResponse, destinationQuestion.StartTime.AddMilliseconds((response.Time - sourceList(j - newIndex).StartTime).TotalMilliseconds))
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        Next
        For Each destinationQuestion In _merged.Questions
            destinationQuestion.Score() 'trigger the score to recalculate based on the new responses.
        Next
        Return True
    End Function
End Class
''' <summary>
''' Joins repolled questions as the base class does, but matches participants by ID and device
''' across sessions before copying responses.
''' </summary>
Public Class SessionMergeByQuestionAndParticipant
    Inherits SessionMergeByQuestion
    Public Sub New(ByVal sessions As List(Of TTSession))
        MyBase.New(sessions)
    End Sub
    ''' <summary>
    ''' idLookup maps a participant ID, and usedDeviceIds maps a device ID, to the source responder
    ''' holding it. Conflicting devices are renamed in place on the source responder, so the
    ''' response copy sees the new IDs.
    ''' </summary>
    Private Sub MergeParticipants(ByVal idLookup As SortedList(Of String, TTResponder), ByVal usedDeviceIds As SortedList(Of String, TTResponder))
        Dim newParticipant As TTParticipant
        Dim responder As TTResponder
        For Each ts As TTSession In _sourceSessions
            ' _courseId must be set from the first session before this runs, because this loop
            ' only ever clears it.
            If _courseId <> ts.ParticipantList.GUID Then
                _courseId = Guid.Empty
            End If
            Dim attendanceList = CreateMergedAttendancePolls(ts, _merged)
            For Each sourceParticipant As TTParticipant In ts.Participants
                responder = Nothing

                'If there has been participant.Id that is not empty
                If Not String.IsNullOrEmpty(sourceParticipant.ID) Then
                    'and if that ID is not currently in the list participantLookup, it adds the new participant, sets the responder, and adds the ID to the the ID Lookup table. 
                    If idLookup.ContainsKey(sourceParticipant.ID) Then
                        responder = idLookup(sourceParticipant.ID)
                    End If
                    ' The ID was seen before. If both responders have responses, the current one
                    ' is kept apart under a suffixed device. If only the current one has
                    ' responses, it becomes the holder for this ID and device.
                    If responder IsNot Nothing Then 'if the member has been previously assigned in another session
                        If sourceParticipant.Responder IsNot Nothing Then
                            If (sourceParticipant.Responder IsNot Nothing AndAlso sourceParticipant.Responder.ResponseCount > 0 AndAlso responder.ResponseCount > 0) Then 'If the member has a different response than the previous member with the same ID and device
                                'if the participant has a different response from the previous participant, assign the participant to a new ResponderID
                                sourceParticipant.Responder.DeviceID = FindFreeDeviceID(_merged, sourceParticipant.Responder.DeviceID)
                                responder = _merged.AddResponder(sourceParticipant.Responder.DeviceID, sourceParticipant.Responder.FirstName, sourceParticipant.Responder.LastName, sourceParticipant.Responder.UserID, sourceParticipant.Responder.Email)
                                usedDeviceIds.Add(sourceParticipant.Responder.DeviceID, sourceParticipant.Responder)
                            ElseIf responder.ResponseCount = 0 AndAlso sourceParticipant.Responder.ResponseCount > 0 Then
                                'if the previous participant has a the autoId, but no response, mark the device as in use to avoid conflicts with different IDs later on.
                                If usedDeviceIds.ContainsKey(sourceParticipant.Responder.DeviceID) Then
                                    usedDeviceIds.Item(sourceParticipant.Responder.DeviceID) = sourceParticipant.Responder
                                Else
                                    usedDeviceIds.Add(sourceParticipant.Responder.DeviceID, sourceParticipant.Responder)
                                End If
                                idLookup(sourceParticipant.ID) = sourceParticipant.Responder
                                If _merged.Responder(sourceParticipant.Responder.DeviceID) Is Nothing Then
                                    _merged.AddResponder(sourceParticipant.Responder.DeviceID, sourceParticipant.Responder.FirstName, sourceParticipant.Responder.LastName, sourceParticipant.Responder.UserID, sourceParticipant.Responder.Email)
                                End If
                                responder = _merged.Responder(sourceParticipant.Responder.DeviceID)
                                _merged.ParticipantList.FindParticipantByID(sourceParticipant.ID).AssignDeviceID(responder.DeviceID)
                            Else
                                responder = _merged.Responder(responder.DeviceID)
                            End If
                        End If
                    Else
                        'if the member has not been previously assigned in another session
                        If sourceParticipant.Responder IsNot Nothing Then
                            ' First time this ID is seen: a device already held by someone else
                            ' gets a suffix before the responder is added.
                            If usedDeviceIds.ContainsKey(sourceParticipant.Responder.DeviceID) Then
                                'if the deviceID exists in a different participant object, assign the participant to a new ResponderID
                                sourceParticipant.Responder.DeviceID = FindFreeDeviceID(_merged, sourceParticipant.Responder.DeviceID)
                            End If
                            'add the responder to the new session
                            responder = _merged.AddResponder(sourceParticipant.Responder.DeviceID, sourceParticipant.Responder.FirstName, sourceParticipant.Responder.LastName, sourceParticipant.Responder.UserID, sourceParticipant.Responder.Email)
                            'find the participant having the same participantId. 

                            newParticipant = _merged.ParticipantList.FindParticipantByID(sourceParticipant.ID)
                            ' The merged participant is shared by ID, so repeated IDs across
                            ' sessions reuse one entry.
                            If newParticipant Is Nothing Then
                                'if a participant with that id has not been created yet, create the participant and assign the responderID
                                newParticipant = _merged.ParticipantList.AddParticipant
                                sourceParticipant.CopyInfoTo(newParticipant, False)
                            End If
                            newParticipant.AssignDeviceID(responder.DeviceID)
                            usedDeviceIds.Add(responder.DeviceID, sourceParticipant.Responder)
                            idLookup.Add(newParticipant.ID, sourceParticipant.Responder)
                        Else
                            'the participant did not have a responder, verify that an object with the same ID exists, if not create a new participant object
                            newParticipant = _merged.ParticipantList.FindParticipantByID(sourceParticipant.ID)
                            If newParticipant Is Nothing Then
                                newParticipant = _merged.ParticipantList.AddParticipant
                                sourceParticipant.CopyInfoTo(newParticipant, False)
                            End If
                        End If
                    End If
                Else
                    'if the participant is missing an ID
                    If sourceParticipant.Responder IsNot Nothing AndAlso usedDeviceIds.ContainsKey(sourceParticipant.Responder.DeviceID) Then
                        'and the deviceID was asigned in a previous session
                        responder = usedDeviceIds(sourceParticipant.Responder.DeviceID)
                        ' ID-less participants are matched only by device and get a responder but
                        ' no participant entry. Two sets of responses on one device split via a
                        ' suffix; otherwise the one with responses becomes the holder.
                        If responder.ResponseCount > 0 AndAlso sourceParticipant.Responder.ResponseCount > 0 Then
                            'if the participant has a response and the previous participant has a response
                            sourceParticipant.Responder.DeviceID = FindFreeDeviceID(_merged, sourceParticipant.Responder.DeviceID)
                            responder = _merged.AddResponder(sourceParticipant.Responder.DeviceID, sourceParticipant.Responder.FirstName, sourceParticipant.Responder.LastName, sourceParticipant.Responder.UserID, sourceParticipant.Responder.Email)
                            usedDeviceIds.Add(responder.DeviceID, sourceParticipant.Responder)
                        Else
                            If responder.ResponseCount = 0 AndAlso sourceParticipant.Responder.ResponseCount > 0 Then
                                usedDeviceIds.Item(sourceParticipant.Responder.DeviceID) = sourceParticipant.Responder
                            End If
                            responder = _merged.Responder(sourceParticipant.Responder.DeviceID)
                        End If
                    Else
                        'or if the deviceID was not asigned
                        If sourceParticipant.Responder IsNot Nothing Then 'if the previous session contained a responder
                            ' Device not seen before: added under its original ID.
                            responder = _merged.AddResponder(sourceParticipant.Responder.DeviceID, sourceParticipant.Responder.FirstName, sourceParticipant.Responder.LastName, sourceParticipant.Responder.UserID, sourceParticipant.Responder.Email)
                            usedDeviceIds.Add(responder.DeviceID, sourceParticipant.Responder)
                        End If
                    End If
                End If
                ' Copy attendance polls
                MergeResponderAttendancePolls(sourceParticipant.Responder, responder, ts, attendanceList)
            Next
        Next
    End Sub
    Public Overrides Function MergeSessions(ByVal workingPath As String) As Boolean
        Dim destinationQuestion As TTQuestion
        Dim sourceQuestion As TTQuestion
        Dim response As TTResponse
        Dim i As Integer
        Dim sourceQuestionList As List(Of List(Of TTQuestion))
        Dim participantLookup As New SortedList(Of String, TTResponder)
        Dim usedResponders As New SortedList(Of String, TTResponder)

        ' Must precede MergeParticipants, which can only clear it.
        _courseId = _sourceSessions(0).ParticipantList.GUID
        _merged = New TTSession(_sourceSessions(0).SessionType)  'Creates a new session to merge into
        _merged.WorkingDirectory = workingPath
        _merged.Merged = True 'set the merge flag for the session
        _merged.ApplyParticipantList(New TTParticipantList, Nothing, False)
        _merged.ParticipantList.Name = DefaultFileName()

        ' PrepareQuestionList needs _merged, and the responses must be copied after
        ' MergeParticipants has renamed conflicting device IDs.
        sourceQuestionList = PrepareQuestionList()
        MergeParticipants(participantLookup, usedResponders)

        For Each sourceList As List(Of TTQuestion) In sourceQuestionList
            Dim destinationList As New List(Of List(Of TTQuestion))
            Dim maxListCount As Integer = 0
            Dim lastParent As TTSession = Nothing

            For Each sourceQuestion In sourceList
                If sourceQuestion.Parent IsNot lastParent Then
                    lastParent = sourceQuestion.Parent
                    destinationList.Add(New List(Of TTQuestion))
                End If
                destinationList(destinationList.Count - 1).Add(sourceQuestion)
                If destinationList(destinationList.Count - 1).Count > maxListCount Then
                    maxListCount = destinationList(destinationList.Count - 1).Count
                End If
            Next

            For j = 0 To maxListCount - 1
                Dim anonCount As Integer = 0
                destinationQuestion = Nothing
                For i = 0 To destinationList.Count - 1 'Loops through each of the different sessionLists

                    sourceList = destinationList(i)
                    Dim newIndex As Integer = maxListCount - sourceList.Count  'finds an offset for shorter sessions
                    If j - newIndex >= 0 Then
                        If destinationQuestion Is Nothing Then
                            destinationQuestion = _merged.CopyQuestion(sourceList(j - newIndex))
                            destinationQuestion.StartTime = sourceList(j - newIndex).StartTime
                            destinationQuestion.EndTime = sourceList(j - newIndex).EndTime
                            destinationQuestion.ClearResponses()
                        End If
                        If destinationQuestion.Anonymous Then
                            For Each response In sourceList(j - newIndex).Responses
                                'add each response as likely identified/unidentified list
                                anonCount = anonCount + 1
                                destinationQuestion.AddAnonymousResponse(anonCount, response.StoredResponse, destinationQuestion.StartTime.AddMilliseconds((response.Time - sourceList(j - newIndex).StartTime).TotalMilliseconds))
                            Next
                        Else
                            For Each response In sourceList(j - newIndex).Responses
                                'if a matching identified response has not been created, create a new response
                                If destinationQuestion.Responses(response.Responder.DeviceID) Is Nothing Then
                                    destinationQuestion.AddResponse(response.Responder.DeviceID, response.StoredResponse, destinationQuestion.StartTime.AddMilliseconds((response.Time - sourceList(j - newIndex).StartTime).TotalMilliseconds))
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        Next
        For Each destinationQuestion In _merged.Questions
            destinationQuestion.Score() 'trigger the score to recalculate based on the new responses.
        Next

        If _courseId <> Guid.Empty Then 'If all sessions originate from the same Participant File
            _merged.ParticipantList.Name = _sourceSessions(0).ParticipantList.Name
            _merged.ParticipantList.GUID = _courseId
        End If
        Return True

    End Function
End Class
