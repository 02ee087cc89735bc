Imports System.IO
Imports System.Text
Imports System.Xml
Imports Lorvonia.TTSessionLibrary.TTEvents

Partial Public Class TTSession
    Implements ITTQuestionList

    ''' <summary>
    ''' Four asterisks framed by line feeds, so the marker always sits on its own line when it is
    ''' placed between two pieces of description text.
    ''' </summary>
    Public Const DESCRIPTION_SEPERATOR As String = vbLf & "****" & vbLf

#Region "HTML Methods"
    ''' <summary>
    ''' Opens an XHTML 1.0 Strict page into the caller's builder and leaves a body and a
    ''' word-wrapping div open. BuildHTMLEnd must be called on the same builder afterwards to close
    ''' them, and the caller appends the page content in between.
    ''' </summary>
    Friend Sub BuildHTMLStart(htmlText As StringBuilder)
        htmlText.AppendLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Strict//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd"">")
        htmlText.AppendLine("<html xmlns=""http://www.w3.org/1999/xhtml"">")
        htmlText.AppendLine("<head>")
        htmlText.AppendLine("<title>")
        htmlText.AppendLine("</title>")
        htmlText.AppendLine("<meta http-equiv=""content-type"" content=""text/html;charset=utf-8"" />")
        ' The base element makes every link in the generated page open in a new browsing context
        ' instead of replacing the page that hosts it.
        htmlText.AppendLine("<base target='_blank' />")
        htmlText.AppendLine("</head>")
        ' The body font size comes from the question-list template in pixels, so a template
        ' AnswerFontSize of 18 produces style "font-size: 18px;".
        htmlText.AppendLine("<body style=""font-size: " & CStr(Template.AnswerFontSize) & "px;"">")
        htmlText.AppendLine("<div style=""word-wrap: break-word;"">")
    End Sub

    ''' <summary>
    ''' Closes, in reverse order, the div, body and html elements left open by BuildHTMLStart;
    ''' calling it without that opening produces unbalanced markup.
    ''' </summary>
    Friend Sub BuildHTMLEnd(htmlText As StringBuilder)
        htmlText.AppendLine("</div>")
        htmlText.AppendLine("</body>")
        htmlText.AppendLine("</html>")
    End Sub

    ''' <summary>
    ''' Delegates to HTMLUtilities.HtmlCleanUp with this session's WorkingDirectory as the base
    ''' folder; it differs from ProcessHTMLForFullPath only in passing True for both trailing flags.
    ''' </summary>
    Friend Function ProcessHTMLForResponseWare(incoming As String) As String
        Return HTMLUtilities.HtmlCleanUp(incoming, WorkingDirectory, True, True)
    End Function

    ''' <summary>
    ''' Same cleanup as the method above against WorkingDirectory, with both trailing flags set to
    ''' False.
    ''' </summary>
    Friend Function ProcessHTMLForFullPath(incoming As String) As String
        Return HTMLUtilities.HtmlCleanUp(incoming, WorkingDirectory, False, False)
    End Function
#End Region

#Region "Accessor Method"
    ''' <summary>
    ''' Ranks the whole roster. Participants are copied into a private list, sorted by
    ''' ParticipantScoreComparer (highest TotalPoints first, ties by DisplayName), trimmed to the
    ''' first top entries, and each becomes a TTResult named by
    ''' GrabDisplayString(iParticipantDisplay) with RunningPoints as its Count. The roster itself is
    ''' never reordered.
    ''' </summary>
    Public Function GetParticipantLeaderboard(top As Integer, iParticipantDisplay As Integer) As TTResults
        Dim tempScores = New List(Of TTParticipant)
        Dim leaderboard As TTResults
        Dim tempResult As TTResult
        Dim counter As Integer = 1
        leaderboard = New TTResults
        leaderboard.Title = My.Resources.Localization.ParticipantLeaderboard
        leaderboard.IsCaseSensitive = False

        tempScores.Clear()
        For Each rankedParticipant In _participantList.Participants
            tempScores.Add(rankedParticipant)
        Next

        ' Sorting uses TotalPoints while the row value written below is RunningPoints, so the
        ' displayed counts follow the TotalPoints order.
        tempScores.Sort(New ParticipantScoreComparer)

        ' Removing index top repeatedly drops everything past the first top entries: with 7
        ' participants and top 3, index 3 is removed four times. top must not be negative, since
        ' RemoveAt then gets a negative index and throws ArgumentOutOfRangeException.
        While tempScores.Count > top
            tempScores.RemoveAt(top)
        End While
        ' Result keys start at 10001 and rise by one per row in rank order, so the first-ranked
        ' participant gets 10001, the second 10002, and so on.
        counter = 10000
        For Each rankedParticipant In tempScores
            counter += 1
            ' A TTResult with no second value and a zero third argument; only the display name and
            ' the Count assigned next carry data.
            tempResult = New TTResult(rankedParticipant.GrabDisplayString(iParticipantDisplay), Nothing, 0)
            tempResult.Count = rankedParticipant.RunningPoints
            leaderboard.AddResult(counter, tempResult)
        Next


        ' Participants reports the full roster size, while Responders and Responses report the
        ' requested top rather than the rows added; top 10 with 4 participants reports 10.
        leaderboard.Participants = _participantList.Count
        leaderboard.Responders = top
        leaderboard.Responses = top
        Return (leaderboard)
    End Function

    ''' <summary>
    ''' Picks one MVP per team from a fresh BuildTeams result, skips teams whose GetTeamMVP returns
    ''' Nothing, optionally skips MVPs below one point, then sorts with TTResult.TTResultComparer
    ''' and keeps the first top rows. SecondaryName carries the team name, so each row shows
    ''' participant and team.
    ''' </summary>
    Public Function GetTeamMVP(top As Integer, iParticipantDisplay As Integer, Optional includePointsLessThanOne As Boolean = True) As TTResults
        Dim tempScores = New List(Of TTResult)
        Dim leaderboard As TTResults
        Dim tempResult As TTResult


        Dim tempTeams As Dictionary(Of String, TTTeam)
        Dim counter As Integer = 1
        leaderboard = New TTResults
        leaderboard.Title = My.Resources.Localization.TeamMVP
        leaderboard.IsCaseSensitive = False

        tempScores.Clear()
        ' BuildTeams creates new TTTeam objects on every call, so the MVP choice always reflects
        ' current responses rather than a cached grouping.
        tempTeams = BuildTeams()
        Dim teamMVP As TTParticipant
        For Each singleTeam In tempTeams.Values
            teamMVP = singleTeam.GetTeamMVP
            If Not (teamMVP Is Nothing) Then
                ' With includePointsLessThanOne False, an MVP holding 0.5 running points is left
                ' out, and that team simply has no row.
                If includePointsLessThanOne OrElse teamMVP.RunningPoints >= 1 Then
                    tempResult = New TTResult(teamMVP.GrabDisplayString(iParticipantDisplay), Nothing, 0)
                    tempResult.SecondaryName = singleTeam.TeamName
                    tempResult.Count = teamMVP.RunningPoints
                    tempScores.Add(tempResult)
                End If
            End If
        Next
        ' Order comes from TTResult.TTResultComparer; the trimming loop that follows works the
        ' same way as in GetParticipantLeaderboard and keeps the first top rows.
        tempScores.Sort(New TTResult.TTResultComparer)
        While tempScores.Count > top
            tempScores.RemoveAt(top)
        End While
        ' Keys again start at 10001 in rank order.
        counter = 10000
        For Each rankedResult In tempScores
            counter += 1
            leaderboard.AddResult(counter, rankedResult)
        Next


        ' All three counters are the number of teams built, including teams skipped above for
        ' having no MVP or too few points.
        leaderboard.Participants = tempTeams.Count
        leaderboard.Responders = tempTeams.Count
        leaderboard.Responses = tempTeams.Count
        Return (leaderboard)
    End Function

    ''' <summary>
    ''' Ranks teams by TeamScore using the same includeNonResponders flag for sorting and for the
    ''' reported Count, so the order and values agree. Unlike the other two rankings, the limit is
    ''' applied while adding, so teams filtered out for low scores do not take a slot.
    ''' </summary>
    Public Function GetTeamLeaderboard(top As Integer, Optional includePointsLessThanOne As Boolean = True, Optional includeNonResponders As Boolean = False) As TTResults
        Dim tempScores = New List(Of TTTeam)
        Dim leaderboard As TTResults
        Dim tempResult As TTResult
        Dim tempTeams As Dictionary(Of String, TTTeam)
        Dim counter As Integer = 1
        leaderboard = New TTResults
        leaderboard.Title = My.Resources.Localization.TeamLeaderboard
        leaderboard.IsCaseSensitive = False

        tempScores.Clear()
        tempTeams = BuildTeams()
        For Each singleTeam In tempTeams.Values
            tempScores.Add(singleTeam)
        Next

        ' The comparer evaluates TeamScore itself for each comparison, in descending score order
        ' with ties broken by team name.
        tempScores.Sort(New TeamScoreComparer(includeNonResponders))
        counter = 10000
        For Each rankedTeam In tempScores
            Dim teamScore = rankedTeam.TeamScore(includeNonResponders)
            ' Example with top 2 and includePointsLessThanOne False: scores 5, 3 and 0.5 sort as
            ' 5, 3, 0.5, and the rows for 5 and 3 are added before the count check stops the loop.
            If includePointsLessThanOne OrElse teamScore >= 1 Then
                counter += 1
                tempResult = New TTResult(rankedTeam.TeamName, Nothing, 0)
                tempResult.Count = teamScore
                leaderboard.AddResult(counter, tempResult)
                ' The check runs only after an add, so a top of zero or less never equals the
                ' count and every qualifying team is added.
                If leaderboard.Results.Count = top Then
                    Exit For
                End If
            End If
        Next


        ' Participants is the roster size; Responders and Responses are the requested top, as in
        ' the participant leaderboard.
        leaderboard.Participants = _participantList.Count
        leaderboard.Responders = top
        leaderboard.Responses = top
        Return (leaderboard)
    End Function
#End Region


#Region "Merge Functionality"
    ''' <summary>
    ''' Folds every record of newParticipantDevice into originalParticipantDevice. Responses and
    ''' attendance are moved first, because RemoveResponder then clears the absorbing participant's
    ''' responses and drops the responder whose attendance MergeAttendancePolls reads. Messages and
    ''' events are re-pointed last, and the metadata is refreshed. The ByRef strings are never
    ''' reassigned.
    ''' </summary>
    Public Sub MergeAssignedDevices(ByRef originalParticipantDevice As String,
                                    ByRef newParticipantDevice As String)
        ' For each question touched by the new device, that device's answer replaces the original
        ' device's answer regardless of timing; see the string overload of MergeResponses.
        MergeResponses(originalParticipantDevice, newParticipantDevice)
        MergeAttendancePolls(originalParticipantDevice, newParticipantDevice)
        ' Only after the moves is the absorbed device's responder dropped; RemoveResponder also
        ' clears that participant's responses and unassigns its device.
        RemoveResponder(newParticipantDevice)
        If Participants(newParticipantDevice) IsNot Nothing Then
            Participants(newParticipantDevice).Remove()
        End If

        ' MergeParticipantEvents copies names from the participant found under
        ' originalParticipantDevice, so that participant must still be resolvable here.
        MergeMessages(originalParticipantDevice, newParticipantDevice)
        MergeParticipantEvents(originalParticipantDevice, newParticipantDevice)

        ' Requires _metaData to be set; MakeAutoList, MakeAnonymous and
        ' InternalApplyParticipantList all leave it Nothing, and calling Update on Nothing throws
        ' NullReferenceException.
        _metaData.Update(Me)
    End Sub

    ''' <summary>
    ''' Raised once for each participant absorbed by MergeParticipantLists, so a listener can count
    ''' progress against the total number of non-first entries.
    ''' </summary>
    Public Event MergeProgress()

    ''' <summary>
    ''' Each inner list is one merge group whose first entry survives. Responses for the whole group
    ''' are reconciled first by MergeResponses(List), then every other entry's messages, events and
    ''' attendance move to the survivor and its responder and participant are removed.
    ''' CreateMergingSuggestions builds lists in exactly this shape, with the rostered participant
    ''' first.
    ''' </summary>
    Public Sub MergeParticipantLists(data As List(Of List(Of TTParticipant)))
        For Each List In data
            MergeResponses(List)
            ' Every inner list needs at least one entry; an empty list makes List(0) throw
            ' ArgumentOutOfRangeException.
            Dim greatest = List(0)
            For count = 1 To List.Count - 1
                Dim deviceID = List(count).AssignedDeviceID
                MergeMessages(greatest.AssignedDeviceID, deviceID)
                MergeParticipantEvents(greatest.AssignedDeviceID, deviceID)
                ' Attendance is merged before RemoveResponder because that call drops the
                ' responder whose _attendance dictionary MergeAttendancePolls reads.
                MergeAttendancePolls(greatest.AssignedDeviceID, deviceID)
                ' Unlike MergeAssignedDevices, no string-based response merge happens here;
                ' responses were already reconciled for the group above.
                RemoveResponder(deviceID)
                If Participants(deviceID) IsNot Nothing Then
                    Participants(deviceID).Remove()
                End If
                RaiseEvent MergeProgress()
            Next
        Next

        ' Once all groups are merged, questions flagged IncludeinParticipantList call
        ' AddToParticipantList again against the reduced roster.
        For Each singleQuestion In Questions
            If singleQuestion.IncludeinParticipantList = True Then
                singleQuestion.AddToParticipantList()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reconciles one merge group question by question. Among the group's responses one is kept:
    ''' the earliest Time when the question is FirstResponseOnly, otherwise the latest. Every other
    ''' response is removed along with its history entry, and every responding member's wager is
    ''' deleted. A kept response owned by a non-first member is re-homed to the first member's
    ''' responder and device key and rescored.
    ''' </summary>
    Private Sub MergeResponses(mergeList As List(Of TTParticipant))
        Dim originalParticipant As TTParticipant = mergeList(0)


        For Each singleQuestion In _questions
            Dim response As TTResponse = Nothing
            Dim finalResponse As TTResponse = Nothing
            Dim finalPart As TTParticipant = Nothing

            ' Example for a FirstResponseOnly question: the first member answered at time 5 and
            ' the second at time 2, so the second member's response is kept and moved onto the
            ' first member, and the first member's response is removed.
            For Each singleParticipant In mergeList
                response = singleParticipant.Responses(singleQuestion.Key)
                If response IsNot Nothing Then
                    If finalResponse Is Nothing Then
                        finalResponse = response
                        finalPart = singleParticipant
                    Else
                        ' finalPart tracks who owns the current best response, because that
                        ' owner's history entry must be removed when a better response replaces
                        ' it.
                        If singleQuestion.FirstResponseOnly Then
                            ' Comparisons are strict, so with equal times the response from the
                            ' member listed earlier stays.
                            If finalResponse.Time > response.Time Then
                                finalResponse.Remove()
                                singleQuestion._responseHistory.Remove(finalPart.AssignedDeviceID)
                                finalResponse = response
                                finalPart = singleParticipant
                            End If
                        Else
                            ' Non-FirstResponseOnly questions keep the latest answer: times 5 and
                            ' 2 keep the one at 5.
                            If finalResponse.Time < response.Time Then
                                finalResponse.Remove()
                                singleQuestion._responseHistory.Remove(finalPart.AssignedDeviceID)
                                finalResponse = response
                                finalPart = singleParticipant
                            End If
                        End If
                    End If
                End If
                ' Runs for every responding member, the winner included, so each responding
                ' member's wager on this question is deleted. Any response that is not the current
                ' best is removed here; a best that gets replaced later was already removed in the
                ' branch above.
                If response IsNot Nothing Then
                    If Not (singleQuestion.Wager Is Nothing) Then
                        singleQuestion.Wager.DeleteWager(singleParticipant.AssignedDeviceID)
                    End If
                    ' When this response has just become finalResponse, it is skipped here and
                    ' survives.
                    If Not response Is finalResponse Then
                        response.Remove()
                        singleQuestion._responseHistory.Remove(singleParticipant.AssignedDeviceID)
                    End If
                End If
            Next

            If finalResponse IsNot Nothing Then
                ' If the winner already belongs to the first member, its response and history keys
                ' are already correct and nothing moves.
                If Not (originalParticipant Is finalPart) Then
                    ' The response is re-homed in a fixed order: it leaves the old responder's
                    ' dictionary, takes the new Responder, joins the new responder's dictionary,
                    ' and is then re-keyed in the question's own _responses under the surviving
                    ' device ID.
                    finalResponse.Responder._responses.Remove(singleQuestion.Key)
                    finalResponse.Responder = originalParticipant.Responder
                    originalParticipant.Responder._responses.Add(singleQuestion.Key, finalResponse)
                    singleQuestion._responses.Remove(finalPart.AssignedDeviceID)
                    singleQuestion._responses.Add(originalParticipant.AssignedDeviceID, finalResponse)

                    ' The history entry moves with the response; it is re-keyed under the
                    ' survivor's device ID, and _deviceID is rewritten so its DeviceID matches the
                    ' new key.
                    Dim tempHistory = singleQuestion._responseHistory(finalPart.AssignedDeviceID)
                    singleQuestion._responseHistory.Remove(finalPart.AssignedDeviceID)
                    tempHistory._deviceID = originalParticipant.AssignedDeviceID
                    singleQuestion._responseHistory.Add(tempHistory.DeviceID, tempHistory)

                    ' Rescoring is needed because points now belong to the surviving participant.
                    singleQuestion.Score(finalResponse)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Suggests merge groups against a master roster. For each master participant with an ID, the
    ''' same-ID participant here, if it has a responder, is checked for other devices in its Devices
    ''' list. Participants on those devices that carry no ID are grouped after it. Groups are only
    ''' created when at least one such device exists, and the identified participant always comes
    ''' first.
    ''' </summary>
    Public Function CreateMergingSuggestions(MasterList As TTParticipantList) As List(Of List(Of TTParticipant))
        Dim suggestions As New List(Of List(Of TTParticipant))
        For Each singleParticipant In MasterList.Participants
            ' The lookup is by roster ID, so master participants with no counterpart in this
            ' session's roster produce no suggestion.
            Dim participant1 As TTParticipant = ParticipantList.FindParticipantByID(singleParticipant.ID)
            Dim singleList As List(Of TTParticipant) = Nothing
            ' A participant that has never been bound to a responder is passed over, since it has
            ' no response history to merge into.
            If participant1 IsNot Nothing AndAlso participant1.Responder IsNot Nothing Then
                For Each singleDevice In participant1.Devices
                    ' The participant's own assigned device is skipped; String.Equals here is an
                    ' exact, case-sensitive comparison.
                    If Not String.Equals(singleDevice, participant1.AssignedDeviceID) Then
                        Dim participant2 As TTParticipant = Participants(singleDevice)
                        If participant2 IsNot Nothing Then
                            ' Only participants without an ID are suggested, so two distinct
                            ' rostered people are never grouped for merging.
                            If String.IsNullOrEmpty(participant2.ID) Then
                                If singleList Is Nothing Then
                                    singleList = New List(Of TTParticipant)
                                    singleList.Add(participant1)
                                End If
                                singleList.Add(participant2)
                            End If
                        End If

                    End If
                Next
            End If

            ' Example: a rostered participant on device A that also lists devices B and C, where
            ' only B maps to an ID-less participant, yields the group [rostered participant, B's
            ' participant].
            If singleList IsNot Nothing Then
                suggestions.Add(singleList)
            End If

        Next
        Return suggestions
    End Function

    ''' <summary>
    ''' Device-to-device response merge used by MergeAssignedDevices. On every question where the
    ''' new device has a response or a history entry, both devices' wagers are deleted, the original
    ''' device's response and history are discarded, and the new device's response and history are
    ''' moved under the original device and rescored. Questions the new device never touched keep
    ''' the original answer.
    ''' </summary>
    Private Sub MergeResponses(ByRef originalParticipantDevice As String,
                                ByRef newParticipantDevice As String)

        For Each singleQuestion In _questions
            Dim response = singleQuestion.Responses(newParticipantDevice)
            Dim hist = singleQuestion.ResponseHistory(newParticipantDevice)
            ' A history entry alone, with no current response, is enough to trigger the move, so
            ' the original device's history is replaced even when no response moves.
            If response IsNot Nothing OrElse hist IsNot Nothing Then
                'gathering & disposing wager for both devices
                Dim wager As TTWager = singleQuestion.Wager
                ' Wagers of both devices are deleted rather than combined, so a merged question
                ' carries no wager for the surviving device.
                If wager IsNot Nothing Then
                    wager.DeleteWager(originalParticipantDevice)
                    wager.DeleteWager(newParticipantDevice)
                End If
                ' The original device's own answer is removed before the move; otherwise
                ' _responses.Add below would find the key already present and throw
                ' ArgumentException.
                Dim originalResponse As TTResponse = singleQuestion.Responses(originalParticipantDevice)
                If originalResponse IsNot Nothing Then
                    originalResponse.Remove()
                End If

                ' The original history entry is likewise dropped first, so the re-keyed history
                ' can be added under the same key.
                If singleQuestion.ResponseHistory(originalParticipantDevice) IsNot Nothing Then
                    singleQuestion._responseHistory.Remove(originalParticipantDevice)
                End If

                ' The response moves to the original participant's responder: it leaves the old
                ' responder's dictionary, its Responder is replaced, it joins the new responder's
                ' dictionary, and its key in the question changes.
                If response IsNot Nothing Then
                    response.Responder._responses.Remove(singleQuestion.Key)
                    ' Participants(originalParticipantDevice) must resolve to a participant; if it
                    ' returns Nothing, reading part.Responder throws NullReferenceException.
                    Dim part As TTParticipant = Participants(originalParticipantDevice)
                    response.Responder = part.Responder
                    response.Responder._responses.Add(singleQuestion.Key, response)
                    singleQuestion._responses.Remove(newParticipantDevice)
                    singleQuestion._responses.Add(originalParticipantDevice, response)
                End If

                ' _deviceID is rewritten before the Add so the entry's DeviceID matches the key it
                ' is stored under.
                If hist IsNot Nothing Then
                    singleQuestion._responseHistory.Remove(newParticipantDevice)
                    hist._deviceID = originalParticipantDevice
                    singleQuestion._responseHistory.Add(hist.DeviceID, hist)
                End If

                ' The response is looked up again under the original key, which now holds the
                ' moved response, so scoring credits the surviving participant.
                If response IsNot Nothing Then
                    singleQuestion.Score(singleQuestion._responses(originalParticipantDevice))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For every attendance poll the new responder answered, the original responder either gains
    ''' that entry or keeps the earlier of the two values. Example: original 9:10 and new 9:05
    ''' leaves 9:05. Both devices must have responders, since Responder returns Nothing for unknown
    ''' IDs and reading _attendance on Nothing throws.
    ''' </summary>
    Private Sub MergeAttendancePolls(ByRef originalParticipantDevice As String,
                                    ByRef newParticipantDevice As String)
        Dim originalResponder As TTResponder = Responder(originalParticipantDevice)
        Dim newResponder As TTResponder = Responder(newParticipantDevice)

        ' Polls are keyed by their Id in each responder's _attendance dictionary, so only polls
        ' the new responder answered are examined.
        For Each singleAttendance In AttendanceList()
            If newResponder._attendance.ContainsKey(singleAttendance.Id) Then
                If Not originalResponder._attendance.ContainsKey(singleAttendance.Id) Then
                    originalResponder._attendance.Add(singleAttendance.Id, newResponder._attendance(singleAttendance.Id))
                Else
                    Dim oTime = originalResponder._attendance(singleAttendance.Id)
                    Dim nTime = newResponder._attendance(singleAttendance.Id)
                    ' A strict comparison keeps the original value when the two are equal.
                    If oTime > nTime Then
                        originalResponder._attendance(singleAttendance.Id) = nTime
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rewrites feedback messages that involve the absorbed device. Each affected TTMessage is
    ''' rebuilt with the same type, text and timestamp and then stored at the same index, so the
    ''' message order is preserved. A message whose source is the absorbed device only has its
    ''' source rewritten, even if its recipient is the same device.
    ''' </summary>
    Private Sub MergeMessages(ByRef originalParticipantDevice As String,
                                ByRef newParticipantDevice As String)
        If _userFeedBack.Count > 0 Then
            For count = 0 To _userFeedBack.Count - 1
                Dim fromMsg = _userFeedBack(count)
                ' Device IDs are compared with the VB = operator, so the match is exact on the
                ' stored strings.
                If fromMsg.SourceDeviceID = newParticipantDevice Then
                    Dim toMsg As TTMessage = New TTMessage(fromMsg.Type, fromMsg.Text, originalParticipantDevice, fromMsg.RecipientDeviceID)
                    toMsg.TimeStamp = fromMsg.TimeStamp
                    _userFeedBack(count) = toMsg
                Else
                    ' Only messages the absorbed device did not send reach this check, which
                    ' replaces the recipient with the surviving device.
                    If fromMsg.RecipientDeviceID = newParticipantDevice Then
                        Dim toMsg As TTMessage = New TTMessage(fromMsg.Type, fromMsg.Text, fromMsg.SourceDeviceID, originalParticipantDevice)
                        toMsg.TimeStamp = fromMsg.TimeStamp
                        _userFeedBack(count) = toMsg
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Participant events logged for the absorbed device are edited in place to carry the surviving
    ''' participant's assigned device ID and names. The participant found under
    ''' originalParticipantDevice must exist, otherwise reading its AssignedDeviceID throws.
    ''' </summary>
    Private Sub MergeParticipantEvents(ByRef originalParticipantDevice As String,
                                        ByRef newParticipantDevice As String)
        If TTParticipantEvents.Count > 0 Then
            For Each singleEvent In TTParticipantEvents
                ' The lookup is repeated for each matching event; it always finds the same
                ' participant.
                If singleEvent.DeviceID = newParticipantDevice Then
                    Dim newParticipant As TTParticipant = Participants(originalParticipantDevice)
                    singleEvent.DeviceID = newParticipant.AssignedDeviceID
                    singleEvent.FirstName = newParticipant.FirstName
                    singleEvent.LastName = newParticipant.LastName
                End If
            Next
        End If
    End Sub


#End Region



#Region "Point Values"

    ''' <summary>
    ''' Without repository metadata no participation points apply, so TotalPoints then equals
    ''' PerformancePoints.
    ''' </summary>
    Public ReadOnly Property ParticipationPoints() As Double
        Get
            If (_metaData Is Nothing) Then
                Return 0
            End If
            Return _metaData.ParticipationPoints
        End Get
    End Property

    ''' <summary>
    ''' Averages over the whole roster, inactive members included, against CalculatedPoints, which
    ''' ignores participation points and manual totals. The result is a fraction: three participants
    ''' with 12, 18 and 0 points against 20 calculated points give 30 / 20 / 3 = 0.5.
    ''' </summary>
    Public ReadOnly Property AverageCalculatedScore As Double
        ' Returns percentage for average score for all connected participants
        Get
            Dim sum As Double = 0
            For Each participant In ParticipantList.Participants
                sum += participant.TotalPoints
            Next

            ' Guards the division; a Double divided by zero would give NaN or Infinity rather than
            ' throw.
            If CalculatedPoints = 0.0# Or ParticipantList.Count = 0 Then
                Return 0.0#
            End If

            ' The sum is divided by the possible points and then by the head count, giving the
            ' mean fraction of the maximum.
            Return sum / CalculatedPoints / ParticipantList.Count
        End Get
    End Property

    ''' <summary>
    ''' Averages only ActiveParticipants and divides by TotalPoints, which adds participation points
    ''' and honours a manual total. Example: two active participants with 16 points in total against
    ''' 20 total points give 16 / 2 / 20 = 0.4. It returns 0 when CalculatedPoints is 0 or nobody is
    ''' active.
    ''' </summary>
    Public ReadOnly Property AverageScore() As Double Implements ITTQuestionList.AverageScore
        Get
            Dim sum As Double = 0
            ' ActiveParticipants builds a new list on every read, so one snapshot is taken for
            ' both the sum and the count.
            Dim lstActiveParticipant = ActiveParticipants.ToList

            For Each participant In lstActiveParticipant
                sum += participant.TotalPoints
            Next

            If CalculatedPoints = 0.0# Or lstActiveParticipant.Count = 0 Then
                Return 0.0#
            End If

            ' The divisor here is TotalPoints, while the zero guard above checks CalculatedPoints.
            Return sum / lstActiveParticipant.Count / TotalPoints
        End Get
    End Property

    ''' <summary>
    ''' Without versions, it sums MaxPoints of the non-anonymous questions. With versions, it sums
    ''' MaxPoints of each version's non-anonymous base questions and returns the largest version
    ''' total; versions totalling 10 and 12 give 12.
    ''' </summary>
    Public ReadOnly Property CalculatedPoints() As Double
        Get
            Dim pointTotal As Double = 0

            ' HasVersions tests the version dictionary, so questions not placed in any version are
            ' ignored once a single version exists.
            If HasVersions = False Then
                For Each singleQuestion In _questions
                    If (Not singleQuestion.Anonymous) Then
                        pointTotal += singleQuestion.MaxPoints
                    End If
                Next
                Return pointTotal
                ' no versions
            Else
                ' pointTotal is reset for each version; max starts at 0, so a session whose
                ' versions have no questions returns 0.
                Dim max As Double = 0
                For Each singleVersion In _versionList
                    pointTotal = 0
                    For Each versionedQuestion In singleVersion._questions
                        If Not versionedQuestion.Base.Anonymous Then
                            pointTotal += versionedQuestion.Base.MaxPoints
                        End If
                    Next
                    If max < pointTotal Then
                        max = pointTotal
                    End If
                Next
                Return (max)
            End If


        End Get
    End Property

    ''' <summary>
    ''' A manual total from the metadata replaces the calculated one only when IsManual is set; with
    ''' no metadata the calculated total is always used.
    ''' </summary>
    Public ReadOnly Property PerformancePoints() As Double
        Get
            If (_metaData Is Nothing OrElse _metaData.IsManual = False) Then
                Return CalculatedPoints
            Else
                Return _metaData.Points
            End If
        End Get
    End Property

    ''' <summary>
    ''' Possible points plus participation points; this is the denominator of AverageScore.
    ''' </summary>
    Public ReadOnly Property TotalPoints() As Double
        Get
            Return PerformancePoints + ParticipationPoints
        End Get
    End Property

#End Region

#Region "Responder Counters"

    ''' <summary>
    ''' Mean ResponseCount across all registered responders. The Integer division with / yields a
    ''' Double, so totals of 7 responses over 2 responders give 3.5.
    ''' </summary>
    Public ReadOnly Property AverageResponseCountPerResponder() As Double
        Get
            If _responders.Count = 0 Then
                Return 0
            Else
                Dim total As Integer = 0
                Dim actualCount As Integer = 0
                For Each responderKey In _responders.Keys
                    Dim value = _responders(responderKey)
                    total += value.ResponseCount
                    actualCount += 1
                Next

                If actualCount = 0 Then
                    Return 0
                Else
                    ' actualCount equals the number of responders visited, and is always above
                    ' zero once the outer check has passed.
                    Return total / actualCount
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Counts participants with at least one response, giving the same value as ResponderCount; it
    ''' does not return a per-responder maximum.
    ''' </summary>
    Public ReadOnly Property HighestResponseCount() As Double
        Get
            Dim respondedCount As Integer = 0
            For Each singleParticipant In Participants
                If singleParticipant.ResponseCount > 0 Then respondedCount += 1
            Next
            Return respondedCount
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Counts versions that received at least one response from a responder assigned to that same
    ''' version. Example: versions A, B and C with responses only from A and C responders give 2.
    ''' Without versions the result is 1 if the session HasResponses and 0 otherwise.
    ''' </summary>
    Public ReadOnly Property RespondedVersionCount() As Integer
        Get
            Dim Count As Integer = 0
            If HasVersions Then
                For Each singleVersion In Versions
                    Dim foundSomeRespnose As Boolean = False
                    For Each singleQuestion In singleVersion.Questions
                        For Each singleResponse In singleQuestion.Responses
                            ' Exit For only leaves the response loop, so foundSomeRespnose keeps
                            ' later questions of the same version from counting it again.
                            If foundSomeRespnose = False AndAlso
                                    singleResponse.Responder.Version Is singleVersion Then
                                foundSomeRespnose = True
                                Count += 1
                                Exit For
                            End If
                        Next
                    Next
                Next
            Else
                ' Attendance polls count as responses in HasResponses, so a version-less session
                ' with only attendance also reports 1.
                If HasResponses Then
                    Count = 1
                End If
            End If
            Return Count
        End Get
    End Property

    Public ReadOnly Property ParticipantList() As TTParticipantList
        Get
            Return _participantList
        End Get
    End Property

    ''' <summary>
    ''' Both roster flags read the current participant list, which the constructor's MakeAutoList
    ''' guarantees once construction has finished.
    ''' </summary>
    Public ReadOnly Property IsAutoList() As Boolean
        Get
            Return _participantList._autoList
        End Get
    End Property

    Public ReadOnly Property IsAnonymous() As Boolean
        Get
            Return (_participantList._anonymousList)
        End Get
    End Property

    Public Function MakeAutoList() As Boolean
        ' AndAlso short-circuits on a Nothing list, which is the state during construction, so the
        ' constructor call never reads IsAnonymous on a missing roster.
        If (Not _participantList Is Nothing AndAlso IsAnonymous AndAlso HasResponses) Then
            Return False
        End If
        RemoveParticipantList()
        _participantList = New TTParticipantList
        ' An empty GUID identifies the list as not stored anywhere; ApplyParticipantList compares
        ' GUID strings to decide whether a roster change is logged.
        _participantList.GUID = Guid.Empty
        _participantList._autoList = True
        _participantList._session = Me
        For Each singleResponder In _responders.Values
            _participantList.AddParticipant(singleResponder, False)
            ' Only the auto list pushes responder data into participant info; MakeAnonymous adds
            ' the same participants without that call.
            singleResponder.UpdateParticipantInfo(False)
        Next
        ' Clearing the metadata means ParticipationPoints drops to 0 and PerformancePoints falls
        ' back to CalculatedPoints until MetaData is assigned again.
        _metaData = Nothing

        ' The history entry is only written for sessions with responses, so rosters changed before
        ' any response leave no history entry.
        If Me.HasResponses Then
            Me.History.Add(History.EventType.ROSTER_CHANGED).Add("newValue", "Auto", Nothing)
        End If
        RaiseEvent ParticipantListChanged()
        Return True
    End Function

    ''' <summary>
    ''' Builds an anonymous roster from every responder, much like MakeAutoList, but it never
    ''' refuses, does not copy responder info into participants, and always returns True.
    ''' </summary>
    Public Function MakeAnonymous() As Boolean
        RemoveParticipantList()

        _participantList = New TTParticipantList
        _participantList._anonymousList = True
        _participantList._session = Me
        _participantList.GUID = Guid.Empty
        For Each singleResponder In _responders.Values
            _participantList.AddParticipant(singleResponder, False)
        Next
        _metaData = Nothing

        If Me.HasResponses Then
            Me.History.Add(History.EventType.ROSTER_CHANGED).Add("newValue", "Anonymous", Nothing)
        End If
        RaiseEvent ParticipantListChanged()
        Return True
    End Function


    ''' <summary>
    ''' Public entry that records the old roster GUID, delegates to InternalApplyParticipantList,
    ''' and logs ROSTER_CHANGED only when responses exist and the GUID actually changed. It returns
    ''' True even when the internal call refused, for example for a Nothing list or an anonymous
    ''' session with responses; in that case the old roster stays and no history is written.
    ''' </summary>
    Public Function ApplyParticipantList(newParticipantList As TTParticipantList, Optional matchList As SortedList(Of String, String) = Nothing, Optional ignoreResponderInfo As Boolean = False) As Boolean
        Dim oldRosterString As String = String.Empty
        If Not ParticipantList Is Nothing Then
            oldRosterString = ParticipantList.GUID.ToString
        End If

        ' On success ParticipantListChanged is raised inside this call and again below, so
        ' listeners see it twice.
        InternalApplyParticipantList(newParticipantList, matchList, ignoreResponderInfo)

        ' Comparing GUID strings means that re-applying a list with the same GUID is not logged as
        ' a roster change.
        If Me.HasResponses Then
            If oldRosterString <> ParticipantList.GUID.ToString Then
                Me.History.Add(History.EventType.ROSTER_CHANGED).Add("newValue", ParticipantList.Name, ParticipantList.GUID.ToString)
            End If
        End If

        ' Raised even when the roster was left unchanged.
        RaiseEvent ParticipantListChanged()
        Return True
    End Function


    ''' <summary>
    ''' Installs a copy of newParticipantList as the roster, so the caller's list is never bound to
    ''' this session. matchList maps roster IDs to device IDs. Every responder without a match is
    ''' appended as a participant, and each participant that carries a device but has no responder
    ''' is bound to that device's responder or to a new one. Metadata is then dropped and
    ''' ParticipantListChanged is raised.
    ''' </summary>
    Private Function InternalApplyParticipantList(newParticipantList As TTParticipantList, Optional matchList As SortedList(Of String, String) = Nothing, Optional ignoreResponderInfo As Boolean = False) As Boolean
        If (newParticipantList Is Nothing) Then Return False

        ' Anonymous sessions with responses keep their roster, since responses would otherwise
        ' lose their participants.
        If (IsAnonymous AndAlso HasResponses) Then
            Return False
        End If

        ' MakeCopy(True) runs before the old list is dropped, so the copy never refers to the
        ' roster it replaces.
        Dim newList As TTParticipantList = newParticipantList.MakeCopy(True)
        RemoveParticipantList()
        _participantList = newList

        Dim oParticipant As TTParticipant
        Dim oResponder As TTResponder
        Dim matchedResponders As SortedList(Of String, TTParticipant) = New SortedList(Of String, TTParticipant)
        ' Example: an entry mapping roster ID "X" to device "ab1" assigns ab1 to participant X and
        ' records "AB1" as matched, so the responder on ab1 is not added again as a new
        ' participant.
        If Not matchList Is Nothing Then
            For Each singleId In matchList.Keys

                oParticipant = _participantList.FindParticipantByID(singleId)
                If Not oParticipant Is Nothing Then
                    oParticipant.AssignDeviceID(matchList(singleId))
                    ' Two IDs mapped to the same device, in any letter case, make this Add throw
                    ' ArgumentException because matchedResponders already holds the key.
                    matchedResponders.Add(UCase(matchList(singleId)), oParticipant)
                End If
            Next

        End If

        ' Responders are added in _responders key order; each unmatched one gains a participant on
        ' the new list.
        For Each oResponder In _responders.Values
            ' UCase on both sides makes device matching case-insensitive.
            If matchedResponders.ContainsKey(UCase(oResponder.DeviceID)) = False Then
                oParticipant = newList.AddParticipant(oResponder, False)
                If Not ignoreResponderInfo Then
                    oResponder.UpdateParticipantInfo(False)
                End If
            End If
        Next
        ' This pass binds participants that the copied list brought with an assigned device but no
        ' responder.
        For Each oParticipant In _participantList.Participants
            If Not String.IsNullOrEmpty(oParticipant.AssignedDeviceID) Then
                If oParticipant.Responder Is Nothing Then
                    oResponder = Responder(oParticipant.AssignedDeviceID)
                    If Not oResponder Is Nothing Then
                        If Not oResponder.Participant Is Nothing Then
                            ' A device whose responder already belongs to another participant is
                            ' taken from this participant, so each responder keeps a single
                            ' participant.
                            If Not oResponder.Participant Is oParticipant Then
                                oParticipant.UnassignDeviceID()
                            Else
                                oParticipant.SetResponder(oResponder, False)
                            End If
                        Else
                            oParticipant.SetResponder(oResponder, False)
                        End If
                    Else
                        ' A device never seen in this session gets a new responder that takes the
                        ' participant's name, user info and email. AddResponder may reuse a queued
                        ' anonymous responder or append another roster participant for the device.
                        oResponder = AddResponder(oParticipant.AssignedDeviceID)
                        oResponder.AddUserData(oParticipant.FirstName, oParticipant.LastName, oParticipant.Userinfo, oParticipant.Email)
                    End If
                End If
            End If

        Next
        ' The back-reference to this session is set only after all binding is done.
        newList._session = Me
        ' Metadata is cleared here as well, so ApplyParticipantList and Load both leave the
        ' session without repository metadata.
        _metaData = Nothing
        RaiseEvent ParticipantListChanged()
        Return True

    End Function

    Private Sub RemoveParticipantList()
        _participantList = Nothing
    End Sub

    ''' <summary>
    ''' Wipes every response while keeping responders and roster: each participant's responses are
    ''' cleared, its submit status reset and its responder link dropped, then each question's
    ''' responses and history and each version question's responses are emptied. No ResponsesCleared
    ''' event is raised here.
    ''' </summary>
    Public Sub ClearResponses()
        For Each participant In ParticipantList._participants
            participant.ClearResponses()
            participant.TestSubmitStatus = TTSubmitStatus.NoSubmit
            participant._responder = Nothing
        Next

        ' Clear the response history for each question
        ' Including questions on question list versions
        For Each singleQuestion In _questions
            singleQuestion._responseHistory.Clear()
            singleQuestion._responses.Clear()
        Next

        ' Version questions hold their own response dictionaries, so clearing the base questions
        ' alone would leave stale entries there.
        For Each v In _versions.Values
            For Each q In v.Questions
                q._responses.Clear()
                ' Not clearing Response history on version
                ' since it isn't populated on the version anyway.
            Next
        Next
    End Sub

    ''' <summary>
    ''' Empties the responder dictionary only; participants keep whatever responder references they
    ''' already hold.
    ''' </summary>
    Public Sub ClearResponders()
        If _responders.Count > 0 Then
            _responders.Clear()
        End If
    End Sub
#Region "Participant Info"
    Public ReadOnly Property Participants(index As Integer) As TTParticipant
        Get
            Return ParticipantList.Participants(index)
        End Get
    End Property

    Public ReadOnly Property Participants(deviceID As String) As TTParticipant Implements ITTQuestionList.Participant
        Get
            Return ParticipantList.Participants(deviceID)
        End Get
    End Property

    ''' <summary>
    ''' All three Participants overloads read the current roster, so they see the new list right
    ''' after any roster replacement.
    ''' </summary>
    Public ReadOnly Property Participants() As IEnumerable(Of TTParticipant)
        Get
            Return ParticipantList.Participants
        End Get
    End Property


    Public ReadOnly Property ParticipantCount() As Integer Implements ITTQuestionList.ParticipantCount
        Get
            Return ParticipantList.Count
        End Get
    End Property

    ''' <summary>
    ''' A participant is active when it holds a device or has either override set.
    ''' InactiveParticipants returns the exact complement, and ActiveParticipantsCount counts the
    ''' same condition without building a list. Each call returns a fresh list.
    ''' </summary>
    Public ReadOnly Property ActiveParticipants() As IEnumerable(Of TTParticipant) Implements ITTQuestionList.ActiveParticipants
        Get
            Dim result As List(Of TTParticipant) = New List(Of TTParticipant)
            For Each p In Participants
                If Not String.IsNullOrEmpty(p.AssignedDeviceID) OrElse p.IsOverriden OrElse p.IsParticipationOverriden Then
                    result.Add(p)
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Example: a rostered participant with no device and no overrides is inactive; giving it a
    ''' device, or setting IsParticipationOverriden, moves it to the active list.
    ''' </summary>
    Public ReadOnly Property InactiveParticipants() As IEnumerable(Of TTParticipant)
        Get
            Dim result As List(Of TTParticipant) = New List(Of TTParticipant)
            For Each p In Participants
                If String.IsNullOrEmpty(p.AssignedDeviceID) AndAlso p.IsOverriden = False AndAlso p.IsParticipationOverriden = False Then
                    result.Add(p)
                End If
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property ActiveParticipantsCount() As Integer Implements ITTQuestionList.ActiveParticipantsCount
        Get
            Dim result As Integer = 0
            For Each p In Participants
                If Not String.IsNullOrEmpty(p.AssignedDeviceID) OrElse p.IsOverriden OrElse p.IsParticipationOverriden Then
                    result += 1
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Both valid and invalid submissions count as completed; only NoSubmit and any other statuses
    ''' are excluded.
    ''' </summary>
    Public ReadOnly Property CompletedTests() As Integer
        Get
            Dim completedCount As Integer = 0
            For Each oParticipant In ParticipantList._participants

                If (oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitInvalid OrElse
                        oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitValid) Then
                    completedCount += 1
                End If
            Next
            Return (completedCount)
        End Get
    End Property

    ''' <summary>
    ''' Roster-header demographics come first, followed by question demographics, so callers see the
    ''' list in that order.
    ''' </summary>
    Public Function BuildDemographics() As List(Of TTDemographic) Implements ITTQuestionList.BuildDemographics
        Dim demographicList As New List(Of TTDemographic)

        GetDemographicsFromParticipantList(demographicList)
        GetDemographicsFromQuestions(demographicList)

        Return demographicList
    End Function

    ''' <summary>
    ''' Only headers flagged Group yield a demographic, labelled through the localized roster
    ''' specifier around the header's Name.
    ''' </summary>
    Private Sub GetDemographicsFromParticipantList(ByRef oList As List(Of TTDemographic))
        For Each singleHeader In ParticipantList.Headers
            If singleHeader.Group Then
                Dim headerDemographic = TTDemographic.MakeDemographic(ParticipantList.Participants, singleHeader)
                headerDemographic.DisplayName = Common.DisplayString(My.Resources.Localization.ParticipantListDemographicSpecifier, headerDemographic.Name)
                oList.Add(headerDemographic)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only non-anonymous group-assignment questions of single- or multi-response type qualify, in
    ''' question order.
    ''' </summary>
    Private Sub GetDemographicsFromQuestions(ByRef oList As List(Of TTDemographic))
        Dim dgResponses As TTDemographic
        Dim oQuestion As TTQuestion
        For count = 0 To QuestionCount - 1
            oQuestion = _questions.Item(count)
            If oQuestion.GroupAssignment = True AndAlso
                    oQuestion.Anonymous = False Then
                If oQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse
                            oQuestion.TPQuestionType = TTQuestionType.MultiResponse Then
                    dgResponses = TTDemographic.MakeDemographic(ParticipantList.Participants, oQuestion, False)
                    ' The label uses the 1-based question position, so the third question is shown
                    ' with 3.
                    dgResponses.DisplayName = Common.DisplayString(My.Resources.Localization.QuestionDemographicSpecifier, dgResponses.Name, CStr(count + 1))
                    oList.Add(dgResponses)
                End If
            End If
        Next
    End Sub

#End Region
#Region "Team Stuff"

    ''' <summary>
    ''' Team questions take priority; roster headers are consulted only when no question produced
    ''' any team. Every call builds new TTTeam objects from current data.
    ''' </summary>
    Public Function BuildTeams() As Dictionary(Of String, TTTeam)
        Dim oList As New Dictionary(Of String, TTTeam)
        GetTeamsFromQuestions(oList)
        If oList.Count = 0 Then
            GetTeamsFromParticipantList(oList)
        End If
        Return oList
    End Function


    ''' <summary>
    ''' Each answer of a non-anonymous team question becomes one team. Its members are participants
    ''' whose response text contains the digit for that answer's position. Numbering starts at 0 for
    ''' NUMERIC_ZERO bullets and at 1 otherwise. Duplicate answer texts get a numeric suffix: a
    ''' second "Red" becomes "Red(1)" and a third "Red(2)".
    ''' </summary>
    Private Sub GetTeamsFromQuestions(ByRef oList As Dictionary(Of String, TTTeam))
        Dim oTeam As TTTeam
        Dim oQuestion As TTQuestion
        Dim oAnswer As TTAnswer
        Dim nameCounter As Integer
        Dim responseCounter As Integer
        Dim currentNum As Integer
        Dim aName As String
        For Each oQuestion In Questions

            If (oQuestion.Team) AndAlso Not oQuestion.Anonymous AndAlso
                    (oQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse
                            oQuestion.TPQuestionType = TTQuestionType.MultiResponse) Then

                Dim singleChoiceQuestion As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
                ' The starting digit follows the bullet style, so with NUMERIC_ZERO the first
                ' answer is matched by '0', and otherwise the first answer is matched by '1'.
                If singleChoiceQuestion.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                    currentNum = 0
                Else
                    currentNum = 1
                End If
                For Each oAnswer In singleChoiceQuestion.Answers
                    aName = oAnswer.Text()

                    ' The suffix count restarts for each answer, and names taken by earlier
                    ' questions are checked too, because oList spans all questions.
                    nameCounter = 1
                    While oList.ContainsKey(aName)
                        aName = oAnswer.Text & "(" & nameCounter & ")"
                        nameCounter += 1
                    End While
                    oTeam = New TTTeam(aName, Me)

                    ' Responses are read by index from 0 to ResponseCount - 1.
                    For responseCounter = 0 To oQuestion.ResponseCount - 1
                        Dim oResponse = oQuestion.Responses(responseCounter)
                        ' For 1-based bullets the tenth answer is matched by '0', so answers one
                        ' to nine use '1' to '9' and the tenth uses '0'. The reset only happens
                        ' while responses are being scanned, and nothing is matched when there are
                        ' none.
                        If currentNum = 10 AndAlso singleChoiceQuestion.BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
                            currentNum = 0
                        End If
                        ' Each character of the response is compared as a number, so a
                        ' multi-response answer containing several digits puts the participant in
                        ' several teams. A non-digit character makes CDbl throw
                        ' InvalidCastException.
                        For Each c In oResponse.Response
                            If CDbl(c.ToString) = currentNum Then
                                oTeam.AddParticipant(oResponse.Responder.Participant)
                            End If
                        Next
                    Next

                    currentNum += 1
                    oList.Add(oTeam.TeamName, oTeam)
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fallback team source: every choice of a roster header flagged both Group and Team becomes a
    ''' team holding the participants whose GetGroups contains that name. A choice name already used
    ''' by an earlier header is skipped, so the first header wins.
    ''' </summary>
    Private Sub GetTeamsFromParticipantList(ByRef oList As Dictionary(Of String, TTTeam))
        Dim oTeam As TTTeam
        Dim p As TTParticipant
        Dim teamName As String
        For Each oHeader In ParticipantList.Headers
            If (oHeader.Group) AndAlso (oHeader.Team) Then
                For count = 0 To oHeader.ChoiceCount - 1
                    teamName = oHeader(count)
                    If oList.ContainsKey(teamName) = False Then
                        oTeam = New TTTeam(teamName, Me)
                        ' Every participant is tested against every team name, so the cost grows
                        ' with the number of teams times the roster size.
                        For Each p In ParticipantList.Participants
                            ' Exceptions from GetGroups are swallowed for that participant only,
                            ' which leaves it out of this team while the loop continues.
                            Try
                                If p.GetGroups.Contains(oTeam.TeamName) Then
                                    oTeam.AddParticipant(p)
                                End If
                            Catch ex As Exception

                            End Try


                        Next
                        oList.Add(oTeam.TeamName, oTeam)
                    End If
                Next
            End If
        Next
    End Sub

#End Region

#Region "Participant Stuff"
    ''' <summary>
    ''' Returns the top count participants by score, where the score is TotalPoints or, with
    ''' specificQuestion, the points of that question's response (0 when there is none). count is
    ''' clipped to the roster size, and a count of 0 returns an empty array. Participants are found
    ''' again by assigned device ID, so the roster should hold distinct device IDs.
    ''' </summary>
    Public Function SortParticipantsByScore(count As Integer,
                                                Optional specificQuestion As TTQuestion = Nothing) As TTParticipant()
        Dim totals(ParticipantList.Count - 1) As Double
        Dim keys(ParticipantList.Count - 1) As String
        Dim partScore As Double
        Dim responseCount As Integer
        Dim topParticipants As TTParticipant()
        Dim responseToQuestion As TTResponse = Nothing
        If count > ParticipantList.Count Then
            count = ParticipantList.Count
        End If
        ' ReDim with an upper bound of count - 1 makes an array of exactly count slots.
        ReDim topParticipants(0 To count - 1)
        For counter = 0 To ParticipantList.Count - 1
            If IsNothing(specificQuestion) Then
                totals(counter) = Me.ParticipantList.Participants(counter).TotalPoints
            Else
                responseToQuestion = specificQuestion.Responses(Me.ParticipantList.Participants(counter).AssignedDeviceID)
                If Not IsNothing(responseToQuestion) Then
                    totals(counter) = responseToQuestion.Points
                Else
                    totals(counter) = 0
                End If
            End If
            keys(counter) = ParticipantList.Participants(counter).AssignedDeviceID
        Next
        ' Array.Sort reorders keys in step with totals in ascending score order; the sort is not
        ' stable, so participants with equal scores come out in no guaranteed order.
        Array.Sort(totals, keys)
        ' Only the keys are reversed, which gives descending score order. Example: A=3, B=7, C=5
        ' sort to A, C, B and reverse to B, C, A, so count 2 returns B and C.
        Array.Reverse(keys)

        ' Each slot is filled by looking up the participant again under its device ID.
        For responseCount = 0 To count - 1
            topParticipants(responseCount) = ParticipantList.Participants(keys(responseCount))
        Next
        Return (topParticipants)
    End Function

#End Region

#Region "Attendance Methods"

    ''' <summary>
    ''' Counts attendance polls opened in or loaded into this session, not the people who attended.
    ''' </summary>
    Public Function AttendanceCount() As Integer
        Return _attendance.Count
    End Function

#End Region

#Region "Question Template Stuff"

    ''' <summary>
    ''' Adds a question shaped by the session template. External types map to internal ones, with
    ''' multiple choice, true/false and group assignment all becoming SingleResponse. Choice-style
    ''' questions get the template bullet style and either NumberOfChoices placeholder answers or a
    ''' True/False pair, and group assignment sets Team. Scoring, result display and timer settings
    ''' are copied from the template in every case.
    ''' </summary>
    Public Function AddQuestionFromTemplate(questionTemplateType As TTQuestionListTemplate.TTExternalQuestionType) As TTQuestion
        Dim oQuestion As TTQuestion = Nothing
        Dim oTPType As TTQuestionType = TTQuestionType.SingleResponse
        ' A type not listed keeps the SingleResponse default set in the declaration.
        Select Case questionTemplateType
            Case TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
                oTPType = TTQuestionType.SingleResponse
            Case TTQuestionListTemplate.TTExternalQuestionType.ShortAnswer
                oTPType = TTQuestionType.ShortAnswer
            Case TTQuestionListTemplate.TTExternalQuestionType.TrueFalse
                oTPType = TTQuestionType.SingleResponse
            Case TTQuestionListTemplate.TTExternalQuestionType.NumericResponse
                oTPType = TTQuestionType.Numeric
            Case TTQuestionListTemplate.TTExternalQuestionType.Matching
                oTPType = TTQuestionType.Matching
            Case TTQuestionListTemplate.TTExternalQuestionType.Essay
                oTPType = TTQuestionType.Essay
            Case TTQuestionListTemplate.TTExternalQuestionType.GroupAssignment
                oTPType = TTQuestionType.SingleResponse
            Case TTQuestionListTemplate.TTExternalQuestionType.PriorityRanking
                oTPType = TTQuestionType.PriorityRanking
            Case TTQuestionListTemplate.TTExternalQuestionType.Moment2Moment
                oTPType = TTQuestionType.M2M
        End Select

        ' AddQuestion appends the question, makes it CurrentQuestion and raises QuestionAdded
        ' before any of the template settings below are applied.
        oQuestion = AddQuestion(oTPType)
        oQuestion.Text = My.Resources.Localization.EmptyQuestionText
        If oQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse
                oQuestion.TPQuestionType = TTQuestionType.MultiResponse OrElse
                oQuestion.TPQuestionType = TTQuestionType.PriorityRanking Then
            ' PriorityRanking passes through this branch, so the cast requires
            ' PriorityRankingQuestion to be a MultiChoiceQuestion; otherwise DirectCast throws
            ' InvalidCastException.
            Dim oSingleCQuestion As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
            oSingleCQuestion.BulletStyle = Template.BulletStyle
            ' True/false questions ignore NumberOfChoices and always get exactly two answers.
            If (questionTemplateType <> TTQuestionListTemplate.TTExternalQuestionType.TrueFalse) Then
                For countAnswer = 0 To Template.NumberOfChoices - 1
                    oSingleCQuestion.AddAnswer(My.Resources.Localization.EmptyAnswerText, TTValueType.NoValue)
                Next
            Else
                oSingleCQuestion.TrueFalse = True
                oSingleCQuestion.AddAnswer(My.Resources.Localization.TrueText, TTValueType.NoValue)
                oSingleCQuestion.AddAnswer(My.Resources.Localization.FalseText, TTValueType.NoValue)
            End If
            ' Setting Team makes GetTeamsFromQuestions treat each answer as a team.
            If (questionTemplateType = TTQuestionListTemplate.TTExternalQuestionType.GroupAssignment) Then
                oSingleCQuestion.Team = True
            End If
        ElseIf oQuestion.TPQuestionType = TTQuestionType.Matching Then
            ' Matching questions get placeholder answers, a response limit of 2, and two
            ' placeholder matches that both point at the first answer.
            Dim mQuestion As MatchingQuestion = DirectCast(oQuestion, MatchingQuestion)
            mQuestion.BulletStyle = Template.BulletStyle
            For countAnswer = 0 To Template.NumberOfChoices - 1
                mQuestion.AddAnswer(My.Resources.Localization.EmptyAnswerText, TTValueType.NoValue)
            Next
            mQuestion.ResponseLimit = 2
            ' Answers(0) requires Template.NumberOfChoices to be at least 1; with none the index
            ' is out of range.
            mQuestion.SetMatch(0, My.Resources.Localization.EmptyMatchText, "", mQuestion.Answers(0))
            mQuestion.SetMatch(1, My.Resources.Localization.EmptyMatchText, "", mQuestion.Answers(0))
        End If
        ' These template values apply to every question type, including the ones that skipped both
        ' branches above.
        oQuestion.ScoringInfo.Correct = Template.CorrectValue
        oQuestion.ScoringInfo.Incorrect = Template.IncorrectValue
        oQuestion.ShowResults = Template.ShowResults
        oQuestion.UseCorrectAnswerIndicator = Template.CorrectAnswerIndicator
        oQuestion.CountdownTimer = Template.CountdownTimer
        oQuestion.CountdownTime = Template.CountdownTime
        oQuestion.ResponseGrid = Template.ResponseGrid

        Return (oQuestion)
    End Function

    ''' <summary>
    ''' Uses the template's default question type.
    ''' </summary>
    Public Function AddQuestionFromTemplate() As TTQuestion
        Return AddQuestionFromTemplate(Template.QuestionType)
    End Function

#End Region

#Region "Load / Save Question List"

    ''' <summary>
    ''' Writes only the question list, as an indented UTF-8 document whose root is the questionlist
    ''' element, with each question saved in question-list mode. The stream is left positioned at
    ''' its end, so callers must reset Position to 0 before reading it, as ExtractQuestionList does.
    ''' </summary>
    Public Function SaveQuestionList() As MemoryStream
        Dim dData As New MemoryStream
        Dim xWriter As XmlWriter
        Dim xSettings As New XmlWriterSettings
        xSettings.Indent = True
        xSettings.IndentChars = Space(4)
        xSettings.Encoding = System.Text.Encoding.UTF8
        xWriter = XmlWriter.Create(dData, xSettings)
        xWriter.WriteStartDocument()
        ' Passing True makes each question's Save run with isQuestionList set.
        SaveQuestionList(xWriter, True)
        xWriter.WriteEndDocument()
        ' The writer is flushed but not closed, so the returned MemoryStream stays open and
        ' usable.
        xWriter.Flush()
        Return dData
    End Function

    ''' <summary>
    ''' Resets questions, participant list, events and feedback, then skips forward to the
    ''' questionlist element. Parsing errors, and a stream without that element, surface as
    ''' exceptions.
    ''' </summary>
    Public Function LoadQuestionList(dataStream As Stream,
                                        Optional counts As QuestionTypeCounts = Nothing,
                                        Optional allowAnonymousQuestions As Boolean = True) As Boolean
        ' Fresh state: questions, roster, both event lists and feedback are cleared. Versions,
        ' groups, narratives and tags already in the session are not cleared and receive the
        ' loaded entries in addition.
        Dim reader As XmlReader = XmlReader.Create(dataStream)
        _questions.Clear()

        RemoveParticipantList()
        _participantList = New TTParticipantList
        _participantList._session = Me
        _participantList._autoList = True

        TTParticipantEvents.Clear()
        TTSessionEvents.Clear()
        _userFeedBack.Clear()
        ' Non-matching elements are consumed whole by ReadOuterXml, so a questionlist nested
        ' inside another element is never reached. In practice questionlist must be the document's
        ' root element, as SaveQuestionList() writes it.
        While reader.Name <> "questionlist" AndAlso reader.EOF = False
            If reader.NodeType = XmlNodeType.Element Then
                reader.ReadOuterXml()
            Else
                reader.Read()
            End If
        End While
        ' An exception, not a False result, signals a stream without the element; Load takes the
        ' opposite approach and returns False.
        If reader.EOF Then
            Throw New Exception(My.Resources.Localization.XMLParsingError)
        End If

        ' The private overload reads the element's contents, including the guid property that sets
        ' SessionID.
        LoadQuestionList(reader, counts, allowAnonymousQuestions)

        ' SourceID records the loaded list's GUID, which the properties guid element has just
        ' assigned to SessionID.
        SourceID = PublicMethods.ShowGUID(SessionID)
        XMLMethods.EatWhiteSpace(reader)
        Clean()
        Return True
    End Function
    ''' <summary>
    ''' Linear scan that returns the first question with the GUID, or Nothing; copies made with
    ''' CopyQuestion receive new GUIDs, so they do not shadow the original.
    ''' </summary>
    Public Function FindQuestionByID(findID As Guid) As TTQuestion
        Dim count As Integer
        For count = 0 To _questions.Count - 1
            If _questions(count).GUID = findID Then Return _questions(count)
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Scans from the end, so among several repolls of one question the one latest in list order is
    ''' returned. PollQuestion sets RepollGUID to the source question's GUID.
    ''' </summary>
    Public Function FindQuestionByRepollID(findID As Guid) As TTQuestion
        Dim Counter As Integer = _questions.Count - 1

        While Counter >= 0
            If _questions(Counter).RepollGUID = findID Then Return _questions(Counter)
            Counter = Counter - 1
        End While

        Return Nothing
    End Function
    ''' <summary>
    ''' List.IndexOf returns -1 for a question not in this session.
    ''' </summary>
    Public Function IndexOf(oQuestion As TTQuestion) As Integer
        Return _questions.IndexOf(oQuestion)
    End Function

#End Region

#Region "QuestionListExtraction"

    ''' <summary>
    ''' Produces a standalone question-list session in extractDirectory. The directory is deleted
    ''' and recreated, the questions are round-tripped through SaveQuestionList into a new
    ''' QuestionList-type session (so responses, roster and responders are not carried over), and
    ''' referenced media files are copied across. Finally the copy's WorkingDirectory is pointed at
    ''' the new folder.
    ''' </summary>
    Public Function ExtractQuestionList(extractDirectory As String) As TTSession
        ' The recursive delete removes everything already in extractDirectory, not just files from
        ' an earlier extraction.
        If Directory.Exists(extractDirectory) Then
            Directory.Delete(extractDirectory, True)
        End If
        Directory.CreateDirectory(extractDirectory)

        ' The new session's own constructor runs first, giving it an auto roster and raising
        ' ApplyInstructorLicense before the load.
        Dim extractedSession As New TTSession(TTSessionType.QuestionList)

        ' Position must be reset because SaveQuestionList returns the stream positioned at its
        ' end.
        Dim saveStream As MemoryStream = SaveQuestionList()
        saveStream.Position = 0
        extractedSession.LoadQuestionList(saveStream)

        For Each q In extractedSession.Questions
            'Copy files
            For Each f In q.Files
                ' Forward slashes in stored paths are turned into backslashes before the folder
                ' checks and the copy.
                f = Replace(f, "/", "\")
                ' A file is copied only when its path stays inside both the working folder and the
                ' extraction folder, so a path climbing out with ".." is skipped.
                If IsFileInFolder(WorkingDirectory, f) AndAlso IsFileInFolder(extractDirectory, f) Then
                    ' The source path is built by plain concatenation, so WorkingDirectory is
                    ' expected to end with a separator or the file path to begin with one.
                    Common.CopyFile(WorkingDirectory & f, extractDirectory, f)
                End If
            Next
            ' Hotspot images are stored in the question's Image property, separately from its
            ' Files list.
            If q.BaseQuestionType = TTQuestionType.HotSpot Then
                Dim imageFile As String = Replace(CType(q, HotSpotQuestion).Image, "/", "\")
                If IsFileInFolder(WorkingDirectory, imageFile) AndAlso IsFileInFolder(extractDirectory, imageFile) Then
                    Common.CopyFile(WorkingDirectory & imageFile, extractDirectory, imageFile)
                End If
            End If
            ' Answer-level files are copied only for questions whose base type is SingleResponse.
            If (q.BaseQuestionType = TTQuestionType.SingleResponse) Then

                Dim multi As MultiChoiceQuestion = CType(q, MultiChoiceQuestion)
                For Each answer In multi.Answers
                    For Each f In answer.Files
                        f = Replace(f, "/", "\")
                        If IsFileInFolder(WorkingDirectory, f) AndAlso IsFileInFolder(extractDirectory, f) Then
                            Common.CopyFile(WorkingDirectory & f, extractDirectory, f)
                        End If
                    Next
                Next
            End If
        Next

        ' Set last, so the copy's media paths resolve against the folder that now holds the copied
        ' files.
        extractedSession.WorkingDirectory = extractDirectory

        Return extractedSession

    End Function

    ''' <summary>
    ''' Decides whether relativeFile resolves to a location under folder. The base is normalized and
    ''' given a trailing separator, leading slashes are stripped from the file so Path.Combine
    ''' cannot treat it as rooted, and ".." segments are resolved by GetFullPath. An empty folder
    ''' means the current directory.
    ''' </summary>
    Private Shared Function IsFileInFolder(folder As String, relativeFile As String) As Boolean
        Try
            Dim baseFull As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(folder), ".", folder))
            ' The trailing separator keeps a sibling such as "C:\data2\x" from passing a prefix
            ' check against "C:\data".
            If Not baseFull.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                baseFull &= System.IO.Path.DirectorySeparatorChar
            End If
            ' Without the trim, a name such as "\x.png" would be rooted and Path.Combine would
            ' discard the base folder.
            Dim namePart As String = If(relativeFile, String.Empty).TrimStart("\"c, "/"c)
            Dim targetFull As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(baseFull, namePart))
            ' Example: folder "C:\w" and file "..\x.png" resolve to "C:\x.png", which does not
            ' start with "C:\w\", so the result is False. Case is ignored, as Windows paths are
            ' case-insensitive.
            Return targetFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Invalid path characters or other resolution failures count as outside the folder.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns an independent key-by-key copy, so later changes to the session's source fields do
    ''' not affect it.
    ''' </summary>
    Public Function CopyQuestionListSource() As SortedList(Of String, String)
        Dim sourcesCopy As New SortedList(Of String, String)
        For Each sourceKey In _questionListSource.Keys
            sourcesCopy.Add(sourceKey, _questionListSource.Item(sourceKey))
        Next
        Return sourcesCopy
    End Function

    ''' <summary>
    ''' Replaces all source fields with the given ones; the indexer setter below adds each key.
    ''' </summary>
    Public Sub SetQuestionListSource(questionListSourceData As SortedList(Of String, String))
        _questionListSource.Clear()
        For Each oItem In questionListSourceData
            Me.QuestionListSource(oItem.Key) = oItem.Value
        Next
    End Sub

    ''' <summary>
    ''' Default indexer over the question-list source fields: a missing key reads as an empty
    ''' string, and assigning adds the key or overwrites its value. Keys are element names in the
    ''' saved XML.
    ''' </summary>
    Default Public Property QuestionListSource(field As String) As String
        Get
            If _questionListSource.ContainsKey(field) Then
                Return _questionListSource.Item(field)
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' ContainsKey decides between overwrite and Add, so assigning never throws for a key
            ' that already exists.
            If _questionListSource.ContainsKey(field) Then
                _questionListSource.Item(field) = value
            Else
                _questionListSource.Add(field, value)
            End If
        End Set
    End Property

#End Region

#Region "Tag Method"

    ''' <summary>
    ''' An empty filter matches every session; any other filter needs an exact, case-sensitive tag
    ''' match.
    ''' </summary>
    Public ReadOnly Property HasTag(filter As String) As Boolean
        Get
            Dim result As Boolean
            If filter = String.Empty Then
                result = True
            Else
                result = _tags.Contains(filter)
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Joins the tags in stored order with the given delimiter, which defaults to a comma and a
    ''' space.
    ''' </summary>
    Public ReadOnly Property AllTags(Optional delimiter As String = ", ") As String
        Get
            Return Join(_tags.ToArray, delimiter)
        End Get
    End Property

    ''' <summary>
    ''' Replaces all tags with the pieces of sNewTags split on the trimmed delimiter; each piece is
    ''' trimmed and duplicates are dropped. Example: "math, algebra,math" splits on "," into math,
    ''' algebra, math, and that stores math and algebra. When MetaData is set, _tags is the
    ''' metadata's own list, so this edits it too.
    ''' </summary>
    Public Sub SetTags(sNewTags As String, Optional sDelimiter As String = ", ")
        ' Trimming the delimiter lets ", " also split text written as "a,b" without the space.
        Dim tagArray() As String = Split(sNewTags, Trim(sDelimiter))

        _tags.Clear()

        ' Pieces are trimmed before the duplicate test, so " math" and "math" count as one tag.
        For Each singleTag As String In tagArray
            singleTag = Trim(singleTag)
            If _tags.Contains(singleTag) = False Then
                _tags.Add(singleTag)
            End If
        Next
    End Sub

    Public Sub ClearTags()
        _tags.Clear()
    End Sub

    ''' <summary>
    ''' AddTag and RemoveTag compare exactly and case-sensitively, and adding a tag already present
    ''' is ignored.
    ''' </summary>
    Public Sub AddTag(sTag As String)
        If _tags.Contains(sTag) = False Then _tags.Add(sTag)
    End Sub

    Public Sub RemoveTag(sTag As String)
        If _tags.Contains(sTag) Then _tags.Remove(sTag)
    End Sub

    Public ReadOnly Property Tags() As IEnumerable(Of String)
        Get
            Return _tags
        End Get
    End Property

    ''' <summary>
    ''' An out-of-range index returns Nothing instead of throwing.
    ''' </summary>
    Public ReadOnly Property Tag(index As Integer) As String
        Get
            If index < 0 OrElse index >= _tags.Count Then
                Return Nothing
            Else
                Return _tags(index)
            End If
        End Get
    End Property

#End Region


#Region "Save/Load Session"

    ''' <summary>
    ''' Deep-copies the session by saving it to XML and loading that into a new session.
    ''' WorkingDirectory and FileName are not part of the XML and are copied directly. State that
    ''' Save does not write, such as MetaData, History and ranking data, is not carried over. Any
    ''' exception returns Nothing.
    ''' </summary>
    Public Function CopySession() As TTSession
        Try
            Dim saveData = Save()
            saveData.Position = 0
            ' The copy's session type comes from the saved sessiontype property during Load, not
            ' from the Unknown passed here.
            Dim sessionCopy As New TTSession(TTSessionType.Unknown)
            sessionCopy.Load(saveData)
            ' The copy shares the original's working folder rather than getting its own copy of
            ' the media files.
            sessionCopy.WorkingDirectory = WorkingDirectory
            sessionCopy.FileName = FileName
            Return sessionCopy
        Catch
            ' Every failure is reported only as Nothing, so callers cannot tell a save error from
            ' a load error.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Serializes the whole session into one session element. Sections are written in the order
    ''' properties, questionlist, responders, participantlist, events, messages, attendance. The
    ''' questionlist carries the versions that LoadResponders resolves version codes against, and
    ''' the responders come before the participantlist that InternalApplyParticipantList binds to
    ''' them. The stream is returned positioned at its end.
    ''' </summary>
    Public Function Save() As MemoryStream

        Dim sessionStream As New MemoryStream
        Dim xWriter As XmlWriter
        Dim xSettings As New XmlWriterSettings
        ' The culture switch brackets the whole write so numbers and dates are formatted
        ' consistently; it is undone just before returning.
        PublicMethods.SetCultureInfo()

        ' No indentation and no newline handling keep element text exactly as written, which
        ' matters for values read back verbatim.
        xSettings.Indent = False
        xSettings.IndentChars = Space(4)
        xSettings.NewLineHandling = NewLineHandling.None
        xSettings.Encoding = System.Text.Encoding.UTF8
        xWriter = XmlWriter.Create(sessionStream, xSettings)
        xWriter.WriteStartDocument()
        xWriter.WriteStartElement("session")

        SaveProperties(xWriter)
        SaveQuestionList(xWriter, False)
        ' Responders are omitted for anonymous rosters, and for sessions that have none.
        If _responders.Count > 0 AndAlso IsAnonymous = False Then
            SaveResponders(xWriter)
        End If

        ' The roster is written even when it is an auto list.
        ParticipantList.Save(xWriter, "participantlist", False)
        SaveEvents(xWriter)
        If _userFeedBack.Count > 0 Then
            SaveMessages(xWriter)
        End If
        ' SaveAttendance itself skips the element when there are no polls.
        SaveAttendance(xWriter)

        xWriter.WriteEndElement()
        xWriter.WriteEndDocument()
        xWriter.Flush()
        PublicMethods.RestoreCultureInfo()
        Return sessionStream
    End Function



    ''' <summary>
    ''' Runs a full Save and decodes the bytes as UTF-8 text.
    ''' </summary>
    Public Function GetXMLString()
        Dim bytes As Byte() = Save().ToArray()
        Return System.Text.Encoding.UTF8.GetString(bytes)
    End Function

    ''' <summary>
    ''' Writes the session-level properties read back by LoadProperties.
    ''' </summary>
    Private Sub SaveProperties(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("properties")
        XMLMethods.SimpleNode(xWriter, "guid", PublicMethods.ShowGUID(SessionID))
        XMLMethods.SimpleNode(xWriter, "sourceid", SourceID)
        XMLMethods.SimpleNode(xWriter, "datecreated", XMLMethods.WriteXMLDate(CreationDate))
        XMLMethods.SimpleNode(xWriter, "sessiontype", CStr(_SessionType))
        XMLMethods.SimpleNode(xWriter, "ttxmlversion", XMLVersion)
        XMLMethods.SimpleNode(xWriter, "product", ProductName)
        XMLMethods.SimpleNode(xWriter, "productversion", ProductVersion)
        XMLMethods.SimpleNode(xWriter, "os", OperatingSystem)
        ' Flags written through ConditionalNode are read back by LoadProperties with
        ' ReadXMLBoolean.
        XMLMethods.ConditionalNode(xWriter, "anonymous", IsAnonymous)
        XMLMethods.ConditionalNode(xWriter, "simulated", Simulated)
        XMLMethods.ConditionalNode(xWriter, "merged", Merged)
        ' The default of -1 is never written, so a reload keeps -1, which IgnoreResultRestrictions
        ' treats as a reason to ignore restrictions.
        If RuntimeSeatCount >= 0 Then
            XMLMethods.SimpleNode(xWriter, "seatcount", CStr(RuntimeSeatCount))
        End If
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes one responder element per registered responder with device ID, optional names, user
    ''' ID and email, version code, and test data when present.
    ''' </summary>
    Private Sub SaveResponders(xWriter As XmlWriter)
        If _responders.Count = 0 Then
            Return
        End If
        xWriter.WriteStartElement("responders")
        For Each oResponder In _responders.Values
            xWriter.WriteStartElement("responder")

            ' For an anonymous roster the responder's AnonymousID is written in place of its real
            ' device ID.
            If _participantList._anonymousList Then
                XMLMethods.SimpleNode(xWriter, "deviceid", oResponder.AnonymousID)
            Else
                XMLMethods.SimpleNode(xWriter, "deviceid", oResponder.DeviceID)
            End If

            XMLMethods.ConditionalNode(xWriter, "firstname", oResponder.FirstName)
            XMLMethods.ConditionalNode(xWriter, "lastname", oResponder.LastName)
            XMLMethods.ConditionalNode(xWriter, "userid", oResponder.UserID)
            XMLMethods.ConditionalNode(xWriter, "email", oResponder.Email)
            ' The version is stored by its code; LoadResponders looks it up through Version(code),
            ' which is case-insensitive.
            If oResponder.Version IsNot Nothing Then
                XMLMethods.SimpleNode(xWriter, "versioncode", oResponder.Version.Code)
            Else
                ' In TorleVia and HighStakes sessions, responders without a version are written
                ' as "MASTER", which LoadResponders maps back to no version.
                If SessionType = TTSessionType.TorleVia OrElse
                        SessionType = TTSessionType.HighStakes Then
                    XMLMethods.SimpleNode(xWriter, "versioncode", "MASTER")
                End If
            End If
            ' Device index and test state are written together and only when the state is not
            ' Unknown, so LoadResponders keeps the default state otherwise.
            If oResponder.TestState <> TTResponder.TTTestState.Unknown Then
                XMLMethods.SimpleNode(xWriter, "deviceindex", CStr(oResponder.DeviceTestIndex))
                XMLMethods.SimpleNode(xWriter, "teststate", CStr(oResponder.TestState))
            End If

            xWriter.WriteEndElement()
        Next
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes the questionlist element: properties (GUID, description, date, read-only flag, source
    ''' fields, tags), the template, the questions, and then versions, groups and narratives when
    ''' present. The Finally block restores the culture even when a question's Save throws.
    ''' </summary>
    Private Sub SaveQuestionList(ByRef xWriter As XmlWriter, Optional isQuestionList As Boolean = False)
        Try
            PublicMethods.SetCultureInfo()
            xWriter.WriteStartElement("questionlist")
            xWriter.WriteStartElement("properties")
            XMLMethods.SimpleNode(xWriter, "guid", PublicMethods.ShowGUID(SessionID))
            XMLMethods.SimpleNode(xWriter, "description", Description)
            XMLMethods.SimpleNode(xWriter, "date", XMLMethods.WriteXMLDate(QuestionListDate))
            XMLMethods.ConditionalNode(xWriter, "readonly", IsReadOnly)
            ' Each source key is written as its own element name and read back from the element
            ' name by LoadQuestionList, so keys must be valid XML names.
            If _questionListSource.Count > 0 Then
                Dim sourceKey As String
                xWriter.WriteStartElement("questionlistsource")
                For Each sourceKey In _questionListSource.Keys
                    ' The values written here are the source fields managed through the
                    ' QuestionListSource indexer.
                    XMLMethods.SimpleNode(xWriter, sourceKey, _questionListSource.Item(sourceKey))
                Next
                xWriter.WriteEndElement()
            End If
            ' Tags are written inside a tags wrapper that LoadQuestionList steps into while still
            ' in its properties loop.
            If _tags.Count > 0 Then
                xWriter.WriteStartElement("tags")
                Dim singleTag As String
                For Each singleTag In _tags
                    XMLMethods.SimpleNode(xWriter, "tag", singleTag)
                Next
                xWriter.WriteEndElement()
            End If
            xWriter.WriteEndElement()

            ' Save templates for QuestionList
            _Template.Save(xWriter, False)

            ' Questions are written in list order, which is the order LoadQuestions adds them
            ' back.
            xWriter.WriteStartElement("questions")
            For Each oQuestion In Questions
                oQuestion.Save(xWriter, isQuestionList)
            Next
            xWriter.WriteEndElement()
            ' Versions are written after the questions, so loading them can refer to questions
            ' that already exist.
            If VersionCount > 0 Then
                SaveVersions(xWriter)
            End If
            SaveQuestionGroups(xWriter)
            SaveNarratives(xWriter)

            xWriter.WriteEndElement()
        Finally
            PublicMethods.RestoreCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Writes every version in list order; LoadVersions rebuilds both the list and the code
    ''' dictionary from them.
    ''' </summary>
    Private Sub SaveVersions(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("versions")
        For Each oVersion In _versionList
            oVersion.Save(xWriter)
        Next
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The questiongroups element is omitted when there are no groups.
    ''' </summary>
    Private Sub SaveQuestionGroups(ByRef xWriter As XmlWriter)
        If _groups.Count > 0 Then
            xWriter.WriteStartElement("questiongroups")
            For Each oGroup In _groups
                oGroup.Save(xWriter, False)
            Next
            xWriter.WriteEndElement()
        End If
    End Sub

    ''' <summary>
    ''' The narratives element is omitted when there are no narratives; LoadNarratives also accepts
    ''' an empty element.
    ''' </summary>
    Private Sub SaveNarratives(ByRef xWriter As XmlWriter)
        If _narratives.Count > 0 Then
            xWriter.WriteStartElement("narratives")

            For Each oNarr In _narratives
                oNarr.Save(xWriter)
            Next

            xWriter.WriteEndElement()
        End If
    End Sub

    ''' <summary>
    ''' Called from Save only when at least one message exists; LoadMessages reads this format back.
    ''' </summary>
    Private Sub SaveMessages(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("messages")
        For Each oMessage In UserFeedBack
            oMessage.Save(xWriter)
        Next
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Session and participant events go in separate elements, and each element is omitted when its
    ''' list is empty.
    ''' </summary>
    Private Sub SaveEvents(ByRef xWriter As XmlWriter)
        If Me.TTSessionEvents IsNot Nothing AndAlso TTSessionEvents.Count > 0 Then
            xWriter.WriteStartElement("sessionevents")
            For Each singleMessage In TTSessionEvents
                singleMessage.Save(xWriter)
            Next
            xWriter.WriteEndElement()
        End If
        If Me.TTParticipantEvents IsNot Nothing AndAlso TTParticipantEvents.Count > 0 Then
            xWriter.WriteStartElement("participantevents")
            For Each singleMessage In TTParticipantEvents
                singleMessage.Save(xWriter)
            Next
            xWriter.WriteEndElement()
        End If

    End Sub

    ''' <summary>
    ''' Each poll saves itself; LoadAttendance reads them back as attendancepoll elements.
    ''' </summary>
    Private Sub SaveAttendance(ByRef xWriter As XmlWriter)
        If _attendance IsNot Nothing AndAlso _attendance.Count > 0 Then
            xWriter.WriteStartElement("attendance")
            For Each singlePoll In _attendance
                singlePoll.Save(xWriter)
            Next
            xWriter.WriteEndElement()
        End If
    End Sub

    ''' <summary>
    ''' Loads a full session written by Save. It resets the same state as LoadQuestionList, skips to
    ''' the session element, then dispatches each child section by name and discards unknown ones.
    ''' For anonymous sessions every loaded responder is queued for reuse. It ends with Clean, the
    ''' culture restore and the shared ApplyInstructorLicense event, and returns False when no
    ''' session element exists.
    ''' </summary>
    Public Function Load(sData As Stream, Optional oCounts As QuestionTypeCounts = Nothing) As Boolean
        Dim reader As XmlReader = XmlReader.Create(sData)
        PublicMethods.SetCultureInfo()
        _questions.Clear()
        RemoveParticipantList()
        _participantList = New TTParticipantList
        _participantList._session = Me
        _participantList._autoList = True
        TTParticipantEvents.Clear()
        TTSessionEvents.Clear()
        _userFeedBack.Clear()
        'GoTo next session tag
        While reader.Name <> "session" AndAlso reader.EOF = False
            ' As in LoadQuestionList, other elements are consumed whole, so session must be the
            ' document's root element.
            If reader.NodeType = XmlNodeType.Element Then
                reader.ReadOuterXml()
            Else
                reader.Read()
            End If
        End While
        ' A stream without a session element returns False without throwing, and the culture
        ' switched on above stays in place.
        If reader.EOF Then
            Return False
        End If

        ' Moves past the session start tag onto its first child.
        reader.Read()
        Dim tempPL As TTParticipantList
        ' The loop stops at the first end element; each section reader consumes its own end tag,
        ' so that end element is the session's closing tag.
        While reader.NodeType <> XmlNodeType.EndElement AndAlso reader.Name <> "session"
            Select Case reader.Name
                Case "properties"
                    LoadProperties(reader)
                Case "questionlist"
                    LoadQuestionList(reader, oCounts)
                Case "events" 'pre 7.2 legacy data
                    LoadLegacyEvents(reader)
                Case "versions"
                    LoadVersions(reader)
                Case "feedback"
                    LoadFeedback(reader)
                Case "responders"
                    LoadResponders(reader)
                Case "participantlist"
                    tempPL = New TTParticipantList
                    tempPL.Load(reader, "participantlist")
                    ' ignoreResponderInfo is True, so responder data loaded earlier does not
                    ' overwrite the names stored in the roster.
                    InternalApplyParticipantList(tempPL, Nothing, True)
                Case "sessionevents"
                    LoadSessionEvents(reader)
                Case "participantevents"
                    LoadParticipantEvents(reader)
                Case "messages"
                    LoadMessages(reader)
                Case "attendance"
                    LoadAttendance(reader)
                Case Else
                    ' Unknown sections are discarded, which lets files with extra sections still
                    ' load.
                    XMLMethods.DestroyUnknownNode(reader)
            End Select
            ' Whitespace between sections is skipped so the next loop test sees an element or the
            ' closing tag.
            XMLMethods.EatWhiteSpace(reader)
        End While

        ' Queued anonymous responders are handed out in file order by InternalAddResponder to
        ' devices that connect later.
        If IsAnonymous Then
            For Each singleResponder In _responders.Values
                _unassignedAnonymousResponders.Add(singleResponder)
            Next
        End If

        ' Loading marks the session clean and raises SaveState(False).
        Clean()
        PublicMethods.RestoreCultureInfo()
        ' Shared-event handlers can reapply instructor licenses now that the roster is in place.
        RaiseApplyInstructorLicense()
        Return True
    End Function

#End Region

#Region "Load Methods"
    ''' <summary>
    ''' Reads an older flat events element in which each event holds description, time and an
    ''' optional device ID. A closing event tag creates a participant event when a device ID was
    ''' read, otherwise a session event. Only the device ID is reset between events, so an event
    ''' without description or time reuses the previous event's values.
    ''' </summary>
    Private Sub LoadLegacyEvents(srData As XmlReader)
        Dim eventTag As String
        Dim eventDesc As String = String.Empty
        Dim deviceID As String = Nothing
        Dim eventDate As DateTime
        Dim newEvent As ITTEvent

        ' Reads past the events start tag.
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "events")
            eventTag = srData.Name
            Select Case eventTag
                Case "event"
                    ' The same case handles both the start and the end tag of an event; only the
                    ' end tag creates the event.
                    If srData.NodeType = XmlNodeType.EndElement Then
                        If Not String.IsNullOrEmpty(deviceID) Then
                            newEvent = New LegacyParticipantEvent(deviceID, eventDesc)
                        Else
                            newEvent = New LegacySessionEvent(eventDesc)
                        End If
                        newEvent.TimeStamp = eventDate
                        AddEvent(newEvent)
                        ' Resetting the device ID keeps the next event from being wrongly tied to
                        ' this device.
                        deviceID = Nothing
                    End If
                    srData.Read()
                Case "description"
                    eventDesc = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "time"
                    eventDate = XMLMethods.ReadXMLDate(srData)
                Case "deviceid"
                    deviceID = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads sessionevents. At each event start tag the date and type are reset; at its end tag
    ''' TTSessionEvent.Create builds the event from the values collected and AddEvent files it. A
    ''' type of -1 marks that no eventtype element was read.
    ''' </summary>
    Private Sub LoadSessionEvents(srData As XmlReader)
        Dim eventTag As String
        Dim eventDate As DateTime
        Dim eventType As TTSessionEvent.SessionEventType
        Dim eventParameters As New List(Of String)
        Dim newEvent As ITTEvent
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "sessionevents")
            eventTag = srData.Name
            Select Case eventTag
                Case "event"
                    ' Closing event tag: build and file the event from the values read since its
                    ' start tag.
                    If srData.NodeType = XmlNodeType.EndElement Then
                        newEvent = TTSessionEvent.Create(eventType, eventParameters, eventDate)
                        AddEvent(newEvent)
                    Else
                        ' Parameters are cleared only when a parameters element begins, so an
                        ' event without one gets the previous event's parameter values.
                        eventDate = Nothing
                        eventType = CType(-1, TTSessionEvent.SessionEventType)
                    End If
                    srData.Read()
                Case "eventtype"
                    eventType = CType(XMLMethods.ReadXMLInteger(srData), TTSessionEvent.SessionEventType)
                Case "parameters"
                    ' The parameters case handles both its start and its end tag; only the start
                    ' clears the list.
                    If srData.NodeType = XmlNodeType.Element Then
                        eventParameters.Clear()
                    End If
                    srData.Read()
                Case "parameter"
                    eventParameters.Add(XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData)))
                Case "time"
                    eventDate = XMLMethods.ReadXMLDate(srData)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads participantevents in the same way as session events, but the event start tag also
    ''' resets the device ID and the parameters, so no value carries over between events.
    ''' </summary>
    Private Sub LoadParticipantEvents(srData As XmlReader)
        Dim eventTag As String
        Dim eventDate As DateTime
        Dim deviceID As String = String.Empty
        Dim eventType As TTParticipantEvent.ParticipantEventType
        Dim eventParameters As New List(Of String)
        Dim newEvent As ITTEvent
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "participantevents")
            eventTag = srData.Name
            Select Case eventTag
                Case "event"
                    ' Built with the device ID read inside this event, or an empty string when
                    ' none was present.
                    If srData.NodeType = XmlNodeType.EndElement Then
                        newEvent = TTParticipantEvent.Create(eventType, deviceID, eventParameters, eventDate)
                        AddEvent(newEvent)
                    Else
                        ' All collected fields reset at the start tag, and -1 marks an unread
                        ' event type.
                        eventDate = Nothing
                        deviceID = String.Empty
                        eventType = CType(-1, TTParticipantEvent.ParticipantEventType)
                        eventParameters.Clear()
                    End If
                    srData.Read()
                Case "eventtype"
                    eventType = CType(XMLMethods.ReadXMLInteger(srData), TTParticipantEvent.ParticipantEventType)
                Case "parameters"
                    If srData.NodeType = XmlNodeType.Element Then
                        eventParameters.Clear()
                    End If
                    srData.Read()
                Case "parameter"
                    eventParameters.Add(XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData)))
                Case "time"
                    eventDate = XMLMethods.ReadXMLDate(srData)
                Case "deviceid"
                    deviceID = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads attendance polls and appends each to _attendance after polls already present; any
    ''' other child is discarded.
    ''' </summary>
    Private Sub LoadAttendance(srData As XmlReader)
        Dim tagName As String
        Dim tempPoll As TTAttendance

        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "attendance")
            tagName = srData.Name
            Select Case tagName
                Case "attendancepoll"
                    tempPoll = New TTAttendance(Me)
                    tempPoll.Load(srData)
                    _attendance.Add(tempPoll)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()

    End Sub

    ''' <summary>
    ''' Reads an older feedback element. Each userfeedback closing tag converts the collected date,
    ''' message and device ID through TTMessage.CreateFromLegacy and passes the result to
    ''' AddFeedback. Values are not reset between entries.
    ''' </summary>
    Private Sub LoadFeedback(srData As XmlReader)
        Dim tagName As String
        Dim nodeDate As Date
        Dim nodeMessage As String = String.Empty
        Dim nodeDeviceID As String = String.Empty
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "feedback")
            tagName = srData.Name
            Select Case tagName
                Case "userfeedback"
                    If srData.NodeType = XmlNodeType.EndElement Then
                        ' AddFeedback may register the source device as a responder and raises
                        ' FeedbackAdded for every entry loaded.
                        AddFeedback(TTMessage.CreateFromLegacy(nodeDate, nodeMessage, nodeDeviceID))
                    End If
                    srData.Read()
                Case "deviceid"
                    nodeDeviceID = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "message"
                    nodeMessage = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "time"
                    nodeDate = XMLMethods.ReadXMLDate(srData)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads messages: at each message start tag all fields reset, and at its end tag a TTMessage
    ''' is built with the source and recipient read (empty strings when absent), its timestamp set
    ''' and AddFeedback called. The four branches together cover every combination of present and
    ''' absent IDs.
    ''' </summary>
    Private Sub LoadMessages(srData As XmlReader)
        Dim messagetag As String
        Dim messageType As TTMessage.MessageType = CType(-1, TTMessage.MessageType)
        Dim sourceId As String = String.Empty
        Dim recipientid As String = String.Empty
        Dim message As String = String.Empty
        Dim messageDate As DateTime = Nothing

        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "messages")
            messagetag = srData.Name
            Select Case messagetag
                Case "message"
                    ' The timestamp is set before AddFeedback, so FeedbackAdded handlers already
                    ' see the stored time.
                    If srData.NodeType = XmlNodeType.EndElement Then
                        Dim newMessage As TTMessage
                        If String.IsNullOrEmpty(sourceId) AndAlso String.IsNullOrEmpty(recipientid) Then
                            newMessage = New TTMessage(messageType, message, "", "")
                            newMessage.TimeStamp = messageDate
                            ' AddFeedback also counts the message and, outside TorleVia
                            ' sessions, registers an unknown source device as a responder.
                            AddFeedback(newMessage)
                        ElseIf Not String.IsNullOrEmpty(sourceId) AndAlso String.IsNullOrEmpty(recipientid) Then
                            newMessage = New TTMessage(messageType, message, sourceId, "")
                            newMessage.TimeStamp = messageDate
                            AddFeedback(newMessage)
                        ElseIf String.IsNullOrEmpty(sourceId) AndAlso Not String.IsNullOrEmpty(recipientid) Then
                            newMessage = New TTMessage(messageType, message, String.Empty, recipientid)
                            newMessage.TimeStamp = messageDate
                            AddFeedback(newMessage)
                        ElseIf Not String.IsNullOrEmpty(sourceId) AndAlso Not String.IsNullOrEmpty(recipientid) Then
                            newMessage = New TTMessage(messageType, message, sourceId, recipientid)
                            newMessage.TimeStamp = messageDate
                            AddFeedback(newMessage)
                        End If
                    Else
                        ' A type of -1 marks that no messagetype element was read for this
                        ' message.
                        messageType = CType(-1, TTMessage.MessageType)
                        sourceId = String.Empty
                        recipientid = String.Empty
                        message = String.Empty
                        messageDate = Nothing
                    End If
                    srData.Read()
                Case "messagetype"
                    messageType = CType(XMLMethods.ReadXMLInteger(srData), TTMessage.MessageType)
                Case "sourcedeviceid"
                    sourceId = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "recipientdeviceid"
                    recipientid = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "text"
                    message = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "time"
                    messageDate = XMLMethods.ReadXMLDate(srData)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads the session properties written by SaveProperties; unknown elements are discarded.
    ''' </summary>
    Private Sub LoadProperties(srData As XmlReader)
        srData.Read()
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "properties")
            Select Case srData.Name
                Case "guid"
                    Dim guidText As String = XMLMethods.ReadXMLString(srData)
                    ' A missing or blank GUID gets a new one, so the loaded session never keeps an
                    ' empty ID.
                    If guidText Is Nothing OrElse Trim(guidText) = String.Empty Then
                        SessionID = Guid.NewGuid()
                    Else
                        ' Non-blank text that is not a valid GUID makes the Guid constructor throw
                        ' FormatException, which aborts the load.
                        SessionID = New Guid(guidText)
                    End If
                Case "sourceid"
                    SourceID = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "sessiontype"
                    _SessionType = CType(XMLMethods.ReadXMLInteger(srData), TTSessionType)
                Case "product"
                    ProductName = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "productversion"
                    ProductVersion = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "ttxmlversion"
                    ' The file's format version is kept in OriginalVersion, separately from the
                    ' shared XMLVersion written on save.
                    OriginalVersion = XMLMethods.ReadXMLString(srData)
                Case "os"
                    OperatingSystem = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "datecreated"
                    CreationDate = XMLMethods.ReadXMLDate(srData)
                Case "anonymous"
                    ' The flag is applied to both the session and the roster present at that
                    ' moment.
                    Anonymous = XMLMethods.ReadXMLBoolean(srData)
                    _participantList._anonymousList = Anonymous
                Case "simulated"
                    Simulated = XMLMethods.ReadXMLBoolean(srData)
                Case "merged"
                    Merged = XMLMethods.ReadXMLBoolean(srData)
                Case "seatcount"
                    ' Assigned to the backing field directly; a missing element leaves the default
                    ' -1.
                    _runtimeSeatCount = XMLMethods.ReadXMLInteger(srData)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads responders. A deviceid element finds or creates the responder under its upper-cased
    ''' ID, with DeviceID keeping the text as read. Later elements fill its user data, version and
    ''' test state. Names go straight into _userData without AddUserData.
    ''' </summary>
    Private Sub LoadResponders(srData As XmlReader)
        Dim tagName As String
        Dim tempResponder As TTResponder
        Dim deviceIDstring As String
        srData.Read()
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "responders")
            ' Anything other than a responder element inside responders is discarded.
            If srData.Name = "responder" Then
                srData.Read()
                tempResponder = Nothing
                While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "responder")
                    tagName = srData.Name
                    Select Case tagName
                        Case "deviceid"
                            ' deviceid should come first in each responder; name fields read
                            ' before it are skipped because tempResponder is still Nothing.
                            deviceIDstring = XMLMethods.ReadXMLString(srData)
                            tempResponder = Responder(UCase(deviceIDstring))
                            If tempResponder Is Nothing Then
                                tempResponder = New TTResponder(Me)
                                tempResponder.DeviceID = deviceIDstring
                                ' A device ID listed twice reuses the same responder, so the later
                                ' entry's fields overwrite the earlier ones.
                                _responders.Add(UCase(deviceIDstring), tempResponder)
                            End If
                        Case "firstname"
                            If tempResponder IsNot Nothing Then
                                ' User data is created on demand by whichever name field appears
                                ' first.
                                If tempResponder._userData Is Nothing Then
                                    tempResponder._userData = New TTResponder.TTUserData
                                End If
                                tempResponder._userData.FirstName = XMLMethods.ReadXMLString(srData)
                            End If
                        Case "lastname"
                            If tempResponder IsNot Nothing Then
                                If tempResponder._userData Is Nothing Then
                                    tempResponder._userData = New TTResponder.TTUserData
                                End If
                                tempResponder._userData.LastName = XMLMethods.ReadXMLString(srData)
                            End If
                        Case "userid"
                            If tempResponder IsNot Nothing Then
                                If tempResponder._userData Is Nothing Then
                                    tempResponder._userData = New TTResponder.TTUserData
                                End If
                                tempResponder._userData.UserId = XMLMethods.ReadXMLString(srData)
                            End If
                        Case "email"
                            If tempResponder IsNot Nothing Then
                                If tempResponder._userData Is Nothing Then
                                    tempResponder._userData = New TTResponder.TTUserData
                                End If
                                tempResponder._userData.Email = XMLMethods.ReadXMLString(srData)
                            End If
                        Case "versioncode"
                            ' "MASTER" means no version, and an unknown code also leaves the
                            ' responder unversioned. Versions must already be loaded, which the
                            ' questionlist section ahead of responders ensures.
                            Dim iCode = XMLMethods.ReadXMLString(srData)
                            Dim oVersion As TTVersion
                            If iCode = "MASTER" Then
                                oVersion = Nothing
                            Else
                                oVersion = Version(iCode)
                            End If
                            ' Unlike the other fields there is no Nothing check on tempResponder
                            ' here, so a versioncode before deviceid throws
                            ' NullReferenceException.
                            If oVersion IsNot Nothing Then
                                tempResponder.SetVersion(oVersion)
                            End If
                        Case "deviceindex"
                            ' Test fields are applied only once a responder exists.
                            If Not (tempResponder Is Nothing) Then
                                tempResponder.DeviceTestIndex = XMLMethods.ReadXMLInteger(srData)
                            End If
                        Case "teststate"
                            If Not (tempResponder Is Nothing) Then
                                tempResponder.TestState = CType(XMLMethods.ReadXMLInteger(srData), TTResponder.TTTestState)
                            End If
                        Case Else
                            XMLMethods.DestroyUnknownNode(srData)
                    End Select
                    XMLMethods.EatWhiteSpace(srData)
                End While
                srData.Read()
            Else
                XMLMethods.DestroyUnknownNode(srData)
            End If
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads versions and registers each under its upper-cased code in _versions and in file order
    ''' in _versionList.
    ''' </summary>
    Private Sub LoadVersions(srData As XmlReader)
        Dim tagName As String
        Dim tempVersion As TTVersion = Nothing
        srData.Read()
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "versions")
            tagName = srData.Name
            Select Case tagName
                Case "version"
                    tempVersion = New TTVersion(Me)
                    tempVersion.Load(srData)
                    ' A code already present, in any case, makes SortedList.Add throw
                    ' ArgumentException and aborts the load.
                    _versions.Add(UCase(tempVersion.Code), tempVersion)
                    _versionList.Add(tempVersion)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads questiongroups; other children are discarded.
    ''' </summary>
    Private Sub LoadQuestionGroups(srData As XmlReader)
        Dim tagName As String
        srData.Read()
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "questiongroups")
            tagName = srData.Name
            Select Case tagName
                Case "questiongroup"
                    ' AddGroup creates and registers the group before it loads its own element.
                    AddGroup.Load(srData)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads narratives. Each child is taken to be a narrative element whose guid, title, text,
    ''' html and files are read. An empty guid becomes Guid.Empty. AddNarrative then merges or
    ''' stores a copy of each one.
    ''' </summary>
    Private Sub LoadNarratives(srData As XmlReader)
        If srData.IsEmptyElement Then
            srData.Read() ' For empty Element
            Return
        End If
        srData.Read()
        Dim Narr As TTNarrative
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "narratives"
            ' A new TTNarrative is created for every child; the loop assumes each child is a
            ' non-empty narrative element.
            Narr = New TTNarrative(Me)
            ' Reads past the narrative start tag onto its first field.
            srData.Read()
            While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "narrative"
                Select Case srData.Name
                    Case "guid"
                        Dim theGUID As String = XMLMethods.ReadXMLString(srData)
                        Narr.GUID = If(theGUID = "", Guid.Empty, New Guid(theGUID))
                    Case "narrativetitle"
                        Narr.title = XMLMethods.ReadXMLString(srData)
                    Case "narrativetext"
                        Narr.text = XMLMethods.ReadXMLString(srData)
                    Case "narrativehtml"
                        Narr.html = XMLMethods.ReadXMLString(srData)
                    Case "files"
                        Narr.LoadFiles(srData)
                    Case Else
                        ' Unknown fields are stepped over with a single Read rather than
                        ' discarded, so only simple text elements are passed over cleanly.
                        srData.Read()
                End Select
                XMLMethods.EatWhiteSpace(srData)
            End While
            ' A narrative whose GUID already exists updates that narrative instead of being added
            ' again; see AddNarrative.
            AddNarrative(Narr)
            srData.Read()
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    ''' <summary>
    ''' Reads the contents of a questionlist element: template, questions, versions, groups,
    ''' narratives and the properties block, discarding anything else. The culture is switched for
    ''' the whole read and restored in Finally even on failure.
    ''' </summary>
    Private Sub LoadQuestionList(srData As XmlReader, Optional oCounts As QuestionTypeCounts = Nothing, Optional allowAnonymousQuestions As Boolean = True)
        srData.Read()
        Try
            PublicMethods.SetCultureInfo()
            XMLMethods.EatWhiteSpace(srData)
            ' The loop ends at the questionlist closing tag; the Read after it leaves the caller
            ' on the next sibling.
            While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "questionlist")
                Select Case srData.Name
                    Case "questionlisttemplate"
                        _Template.Load(srData)
                    Case "questions"
                        LoadQuestions(srData, oCounts, allowAnonymousQuestions)
                    Case "versions"
                        LoadVersions(srData)
                    Case "questiongroups"
                        LoadQuestionGroups(srData)
                    Case "narratives"
                        LoadNarratives(srData)
                    Case "properties"
                        srData.Read()
                        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "properties")
                            Select Case srData.Name
                                Case "name"
                                    Name = XMLMethods.ReadXMLString(srData)
                                Case "guid"
                                    SessionID = New Guid(XMLMethods.ReadXMLString(srData))
                                ' Both the tags start tag and its closing tag land in this case
                                ' and are stepped over with a single Read, so the tag children are
                                ' handled by the tag case of this same loop.
                                Case "tags"
                                    ' Reading into tags keeps the loop inside properties, since
                                    ' its test only stops at the properties end tag.
                                    srData.Read()
                                Case "tag"
                                    _tags.Add(XMLMethods.ReadXMLString(srData))
                                Case "description"
                                    Description = XMLMethods.ReadXMLString(srData)
                                Case "date"
                                    QuestionListDate = XMLMethods.ReadXMLDate(srData)
                                Case "questionlistsource"
                                    ' An empty questionlistsource element has no children and no
                                    ' separate end tag, so only the Read below is needed.
                                    If Not srData.IsEmptyElement Then
                                        srData.Read()
                                        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "questionlistsource")
                                            If srData.NodeType = XmlNodeType.Element Then
                                                ' Each child element becomes a source field keyed by
                                                ' its element name; text and whitespace nodes
                                                ' between children are stepped over.
                                                QuestionListSource(srData.Name) = XMLMethods.ReadXMLString(srData)
                                            Else
                                                srData.Read()
                                            End If
                                        End While
                                    End If
                                    ' Moves past the questionlistsource end tag, or past the empty
                                    ' element itself.
                                    srData.Read()
                                Case "readonly"
                                    IsReadOnly = XMLMethods.ReadXMLBoolean(srData)
                                Case Else
                                    XMLMethods.DestroyUnknownNode(srData)
                            End Select
                            XMLMethods.EatWhiteSpace(srData)
                        End While
                        srData.Read()
                    Case Else
                        XMLMethods.DestroyUnknownNode(srData)
                End Select
                XMLMethods.EatWhiteSpace(srData)
            End While
            srData.Read()
        Catch ex As Exception
            ' Rethrows the same exception after the Finally block has restored the culture.
            Throw ex
        Finally
            PublicMethods.RestoreCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the questions element and creates each question through AddQuestion before it loads
    ''' itself. Questions reported invalid are removed, anonymous ones are made anonymous only when
    ''' allowed, every kept question is scored, and counts records accepted types. Unknown elements
    ''' are discarded.
    ''' </summary>
    Private Sub LoadQuestions(srData As XmlReader, Optional counts As QuestionTypeCounts = Nothing, Optional allowAnonymousQuestions As Boolean = True)
        ' An empty questions element is a single node, so one Read passes it.
        If srData.IsEmptyElement Then
            srData.Read() 'for empty element
            Return
        End If
        srData.Read()
        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "questions")
            Dim tempQuestion As TTQuestion = Nothing
            ' The element name picks the type; "multichoice" always starts as SingleResponse, and
            ' the question's own Load may change it.
            Select Case srData.Name
                Case "multichoice"
                    ' AddQuestion raises QuestionAdded before Load runs, so handlers see the
                    ' question before its content exists.
                    tempQuestion = AddQuestion(TTQuestionType.SingleResponse)
                    tempQuestion.Load(srData)
                Case "essay"
                    tempQuestion = AddQuestion(TTQuestionType.Essay)
                    tempQuestion.Load(srData)
                Case "shortanswer"
                    tempQuestion = AddQuestion(TTQuestionType.ShortAnswer)
                    tempQuestion.Load(srData)
                Case "numeric"
                    tempQuestion = AddQuestion(TTQuestionType.Numeric)
                    tempQuestion.Load(srData)
                Case "priorityranking"
                    tempQuestion = AddQuestion(TTQuestionType.PriorityRanking)
                    tempQuestion.Load(srData)
                Case "m2m"
                    tempQuestion = AddQuestion(TTQuestionType.M2M)
                    tempQuestion.Load(srData)
                Case "matching"
                    tempQuestion = AddQuestion(TTQuestionType.Matching)
                    tempQuestion.Load(srData)
                Case "hotspot"
                    tempQuestion = AddQuestion(TTQuestionType.HotSpot)
                    tempQuestion.Load(srData)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            If Not tempQuestion Is Nothing Then
                ' Invalid questions are removed right after loading, and are neither scored nor
                ' counted.
                If tempQuestion.IsValid = False Then
                    tempQuestion.Remove()
                    tempQuestion = Nothing
                End If
            End If
            If Not tempQuestion Is Nothing Then
                ' With allowAnonymousQuestions False, a question flagged anonymous keeps its flag
                ' but MakeAnonymous is not called.
                If tempQuestion.Anonymous Then
                    If allowAnonymousQuestions Then
                        tempQuestion.MakeAnonymous()
                    End If
                End If
            End If
            If Not tempQuestion Is Nothing Then
                ' Each kept question is scored straight after loading, so its points are ready
                ' when the load completes.
                tempQuestion.Score()
            End If
            ' Counts use the type after loading, so a multichoice element that loads as
            ' multi-response counts as MultiResponse.
            If Not counts Is Nothing AndAlso tempQuestion IsNot Nothing Then
                counts.AddAccepted(tempQuestion.TPQuestionType)
            End If

            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub
#End Region

#Region "Properties"

    ' Name of the session
    Public Property Name As String = String.Empty

    ' GUID of the session
    Public Property SessionID As Guid = Guid.NewGuid()

    ' GUID of any question list...only used within Response System
    Public Property SourceID As String = String.Empty

    ' Software that created the session
    Public Property SessionType As TTSessionType = TTSessionType.DraleZa

    ' The application that created the session
    Public Property ProductName As String = My.Application.Info.ProductName

    ' The version of the application
    Public Property ProductVersion As String = My.Application.Info.Version.ToString

    ' Date of creation
    Public Property CreationDate As DateTime = Now

    ' Date of question list or null
    Public Property QuestionListDate As DateTime = Now

    ' Operating system
    Public Property OperatingSystem As String = String.Empty

    ' Simulated Flag
    Public Property Simulated As Boolean = False

    ' Merged Flag
    Public Property Merged As Boolean = False

    ''' <summary>
    ''' The full path of the session file; the Extension, Path and PlainFileName properties split
    ''' and rebuild it.
    ''' </summary>
    Public Property FileName As String = String.Empty

    Private _CurrentQuestion As TTQuestion

    ''' <summary>
    ''' AddQuestion sets this to every newly added question, and RemoveLastQuestion removes whatever
    ''' it points to.
    ''' </summary>
    Public Property CurrentQuestion As TTQuestion
        Get
            Return _CurrentQuestion
        End Get
        Set(value As TTQuestion)
            _CurrentQuestion = value
        End Set
    End Property

    ' Description of the session or question list
    Public Property Description As String = String.Empty

    ' The TTX version of the file
    Public Property OriginalVersion As String = XMLVersion

    ' Not currently used
    Public Property ControlNumber As String = String.Empty

    ' Question list is readonly
    Public Property IsReadOnly As Boolean = False

    Public Property CurrentNarrative As TTNarrative = Nothing

    ''' <summary>
    ''' Supplies defaults for AddQuestionFromTemplate and the font size for BuildHTMLStart, and is
    ''' saved and loaded with the question list.
    ''' </summary>
    Public Property Template As TTQuestionListTemplate = New TTQuestionListTemplate

    ' A session that should be treated as anonymous
    Public Property Anonymous As Boolean = False

    ''' <summary>
    ''' Root folder for media files: HTML cleanup, media copying and screenshot lookups resolve
    ''' against it, CopySession shares it and ExtractQuestionList replaces it on the copy.
    ''' </summary>
    Public Property WorkingDirectory As String = String.Empty


#End Region

#Region "Instructor License Event"

    ''' <summary>
    ''' A Shared event, so handlers attached before a session exists still see it, including the
    ''' raise from the constructor; the session argument tells handlers which instance to act on.
    ''' </summary>
    Public Shared Event ApplyInstructorLicense(session As TTSession)

    ''' <summary>
    ''' Raised by the constructor, by Load and by ReapplyInstructorLicenses.
    ''' </summary>
    Friend Sub RaiseApplyInstructorLicense()
        RaiseEvent ApplyInstructorLicense(Me)
    End Sub

#End Region

#Region "SessionLoaded Event"

    ' used to raise an event to allow for post load data handling
    Public Event SessionLoaded()

    Friend Sub RaiseSessionLoaded()
        RaiseEvent SessionLoaded()
    End Sub

#End Region

#Region "Question Events"

    Public Event QuestionAdded(oQuestion As TTQuestion)

    Friend Sub RaiseQuestionAdded(oQuestion As TTQuestion)
        RaiseEvent QuestionAdded(oQuestion)
    End Sub

    Public Event QuestionRemoved(question As TTQuestion)

    Friend Sub RaiseQuestionRemoved(question As TTQuestion)
        RaiseEvent QuestionRemoved(question)
    End Sub

#End Region

#Region "Response Events"

    Public Event ResponseReceived(oResponse As TTResponse)

    Friend Sub RaiseResponseReceived(oResponse As TTResponse)
        RaiseEvent ResponseReceived(oResponse)
    End Sub

    Public Event ResponsesCleared()

    Friend Sub RaiseResponsesCleared()
        RaiseEvent ResponsesCleared()
    End Sub

    Public Event ParticipantReset(oParticipant As TTParticipant)

    Friend Sub RaiseParticipantReset(oParticipant As TTParticipant)
        RaiseEvent ParticipantReset(oParticipant)
    End Sub

#End Region

#Region "Version Events"

    ' This should fire when the version code is changedd
    Public Event VersionChanged(oVersion As TTVersion)

    Friend Sub RaiseVersionChanged(oVersion As TTVersion)
        RaiseEvent VersionChanged(oVersion)
    End Sub

    Public Event VersionAdded(oVersion As TTVersion)

    Friend Sub RaiseVersionAdded(oversion As TTVersion)
        RaiseEvent VersionAdded(oversion)
    End Sub

#End Region

#Region "Participant Events"

    ' This should fire when a new geekset is purchased
    ' anther use would be when an incompatible participant list is selected and the 
    ' user has to select the devices.
    Public Event ParticipantAdded(oParticipant As TTParticipant)

    Friend Sub RaiseParticipantAdded(oParticipant As TTParticipant)
        RaiseEvent ParticipantAdded(oParticipant)
    End Sub

    Public Event ParticipantRemoved()

    Friend Sub RaiseParticipantRemoved()
        RaiseEvent ParticipantRemoved()
    End Sub


#End Region

#Region "Version Event"
    ' This should fire when a version is deleted
    Public Event VersionRemoved(oVersion As TTVersion)

    Friend Sub RaiseVersionRemoved(oversion As TTVersion)
        RaiseEvent VersionRemoved(oversion)
    End Sub

#End Region


#Region "If an answer changes up the rank of a question"
    Public Event AnswersChanged(oQuestion As TTQuestion)
    ''' <summary>
    ''' Marks the session dirty and rescores the question before AnswersChanged is raised, so
    ''' listeners already see the updated scores.
    ''' </summary>
    Friend Sub RaiseQuestionChanged(oQuestion As TTQuestion)
        Me.MakeDirty() ' mark session dirty when an answer changes up a rank
        oQuestion.Score()
        RaiseEvent AnswersChanged(oQuestion)
    End Sub
#End Region

#Region "Feedback Event"

    Public Event FeedbackAdded(oFeedback As TTMessage)
    Friend Sub RaiseFeedbackAdded(oFeedback As Object)
        RaiseEvent FeedbackAdded(oFeedback)
    End Sub

#End Region

#Region "Participant Info Changed"

    Public Event ParticipantInfoChanged(oParticipant As TTParticipant)

    Friend Sub RaiseParticipantInfoChanged(oParticipant As TTParticipant)
        RaiseEvent ParticipantInfoChanged(oParticipant)
    End Sub

#End Region

#Region "Participant List Changed"

    Public Event ParticipantListChanged()

    Friend Sub RaiseParticipantListChanged()
        RaiseEvent ParticipantListChanged()
    End Sub

#End Region

#Region "Error Event Handling"


    Public Event WarningMessage(iMessage As TTSessionCode, data As String)

    Friend Sub RaiseWarningMessage(iMessage As TTSessionCode, data As String)
        RaiseEvent WarningMessage(iMessage, data)
    End Sub

    Public Event ErrorMessage(iMessage As TTSessionCode, data As String)

    Friend Sub RaiseErrorMessage(iMessage As TTSessionCode, data As String)
        RaiseEvent ErrorMessage(iMessage, data)
    End Sub

#End Region

#Region "Progress Message"

    Public Event ProgressMessage(iMessage As TTSessionCode, data As String)

    Friend Sub RaiseProgressMessage(iMessage As TTSessionCode, data As String)
        RaiseEvent ProgressMessage(iMessage, data)
    End Sub

#End Region

#Region "Save State Events"

    Public Event SaveState(needSaved As Boolean)

    Friend Sub RaiseSaveState(needSaved As Boolean)
        RaiseEvent SaveState(needSaved)
    End Sub

#End Region
#Region "Instance Variables"
    ''' <summary>
    ''' Shared across all sessions: written as ttxmlversion on save and used as the default of
    ''' OriginalVersion, so changing it affects every session.
    ''' </summary>
    Public Shared XMLVersion As String = "6.0"
    ''' <summary>
    ''' Shared override checked by IgnoreResultRestrictions for every session.
    ''' </summary>
    Public Shared AlwaysIgnoreResultRestrictions As Boolean = False

    ' the unique key for the session
    Friend Key As Long = 0

    Dim _acceptNewDevices As Boolean = True

    ' Guid for the derived session's repository id
    Dim _repositoryID As Guid = Guid.Empty

    ' Used to keep track of the session's meta data
    ' which is stored in the repository
    Dim _metaData As TTSessionMetaData

    ' History of the session
    Dim _history As History

    ' Ranking questions rank data
    Private ReadOnly _rankingDatas As New SortedList(Of Guid, TTRankingData)

    ' True if the session was ever save 
    Public Property WasSaved As Boolean = False

    ' This is used to determine if participants are to be 
    ' accepted into the session.
    Public Property AcceptNewDevices As Boolean
        Get
            ' Auto created lists accept new devices.
            If _acceptNewDevices Then Return True

            ' anonymous lists always accept new devices
            If IsAnonymous Then Return True

            ' Auto roster generates a count of the number of 
            ' people that connect with receivers.
            If IsAutoList Then Return True

            ' two conditions prevent the collecting of new 
            ' response devices 1. when we receive participant data
            ' 2. when  _acceptNewDevices is set to false explicitly
            Return False
        End Get
        Set(value As Boolean)
            _acceptNewDevices = value
        End Set
    End Property

    ' The total number of feedbacks from student
    Dim _feedbackCount As Integer = 0

    ''' <summary>
    ''' List order is the display and save order; MoveQuestion reorders only this list, while the
    ''' lookup below stays keyed by question Key.
    ''' </summary>
    Friend _questions As New List(Of TTQuestion)
    ''' <summary>
    ''' Kept in step with _questions by AddQuestion; a duplicate question Key makes its Add throw
    ''' ArgumentException.
    ''' </summary>
    Friend _questionsLookup As New SortedList(Of String, TTQuestion)

    ' List of question groups
    Friend _groups As New List(Of TTQuestionGroup)

    ' Dictionary of responder objects with user info defined by response (i.e.  plus 1742 or user name)
    Friend _responders As New SortedList(Of String, TTResponder)

    ''' <summary>
    ''' Filled by Load for anonymous sessions and consumed first-in, first-out by
    ''' InternalAddResponder, which renames each queued responder to a newly seen device.
    ''' </summary>
    Friend _unassignedAnonymousResponders As New List(Of TTResponder)

    ' Non-question polls, e.g. attendance
    Friend _attendance As New List(Of TTAttendance)

    ' A list of the questions list versions
    Private _versionList As New List(Of TTVersion)

    ' A dictionary of the versions using UCase(versionCode) as the key
    Private _versions As New SortedList(Of String, TTVersion)

    ' List of user feedback
    Private _userFeedBack As New List(Of TTMessage)
    ''' <summary>
    ''' ReadOnly fixes the reference only; entries change through the QuestionListSource indexer and
    ''' SetQuestionListSource.
    ''' </summary>
    Private ReadOnly _questionListSource As New SortedList(Of String, String)
    ''' <summary>
    ''' Replaced by the metadata's own tag list whenever MetaData is assigned a value, after which
    ''' tag edits change the metadata's list.
    ''' </summary>
    Private _tags As New List(Of String)
    ''' <summary>
    ''' AddNarrative stores copies, so the objects in this list belong to this session.
    ''' </summary>
    Friend _narratives As New List(Of TTNarrative)
    Friend _narrativesLookup As New SortedList(Of String, TTNarrative)

    ' A list of the events
    Public ReadOnly TTSessionEvents As New List(Of TTSessionEvent)
    ''' <summary>
    ''' AddEvent routes events into this list or TTSessionEvents by their runtime type; both lists
    ''' are cleared on Load and LoadQuestionList.
    ''' </summary>
    Public ReadOnly TTParticipantEvents As New List(Of TTParticipantEvent)

    ' Has the session been touched?
    Dim _isDirty As Boolean = False

    ''' <summary>
    ''' -1 means no runtime seat count was given; it is not written to XML and makes
    ''' IgnoreResultRestrictions return True.
    ''' </summary>
    Dim _runtimeSeatCount As Integer = -1

    Dim _activeSeatCount As Integer = 0

    ''' <summary>
    ''' Replaced wholesale by MakeAutoList, MakeAnonymous, InternalApplyParticipantList, Load and
    ''' LoadQuestionList, and Nothing only briefly between RemoveParticipantList and the next
    ''' assignment.
    ''' </summary>
    Dim _participantList As TTParticipantList

#End Region

#Region "Constructor"

    ' Initializes the session
    Public Sub New(Optional oSessionType As TTSessionType = TTSessionType.Unknown)

        ' Round-tripping through the default string form drops fractions of a second from the
        ' creation time.
        CreationDate = CType(CreationDate.ToString, DateTime)
        SessionType = oSessionType
        ' The roster does not exist yet, so MakeAutoList cannot refuse here; it builds an empty
        ' auto list, as there are no responders.
        MakeAutoList()
        SourceID = PublicMethods.ShowGUID(Guid.NewGuid)
        ' Failure to read the OS name is ignored and leaves OperatingSystem empty.
        Try
            OperatingSystem = My.Computer.Info.OSFullName
        Catch ex As Exception

        End Try
        ' Only Shared-event subscribers can react here, since no instance handler can be attached
        ' before the constructor returns.
        RaiseApplyInstructorLicense()

    End Sub
#End Region
#Region "Dictionary of User Names & Groups for filtering purposes"

    ''' <summary>
    ''' Keyed by participant._key, so one participant is stored once.
    ''' </summary>
    Friend _InstructorLicenses As New SortedList(Of Integer, TTParticipant)

    ''' <summary>
    ''' Adding a participant whose key is already present is ignored.
    ''' </summary>
    Public Sub SetInstructorLicense(participant As TTParticipant)
        If Not _InstructorLicenses.ContainsKey(participant._key) Then
            _InstructorLicenses.Add(participant._key, participant)
        End If

    End Sub

    Public Sub ClearInstructorLicenses()
        _InstructorLicenses.Clear()
    End Sub

    ''' <summary>
    ''' Clears the stored licenses and raises the shared event so handlers can call
    ''' SetInstructorLicense again.
    ''' </summary>
    Public Sub ReapplyInstructorLicenses()
        _InstructorLicenses.Clear()
        RaiseApplyInstructorLicense()
    End Sub


#End Region


#Region "Thread Safe Attendance Poll handlers"

    ''' <summary>
    ''' Opens a new attendance poll and logs an AttendanceOpenEvent numbered by the new poll count,
    ''' so the third poll logs 3.
    ''' </summary>
    Public Function AddAttendance() As TTAttendance
        Dim newPoll As New TTAttendance(Me)
        _attendance.Add(newPoll)
        ' The count is read after the Add, which makes the logged number 1-based.
        Dim tEvent As ITTEvent = New AttendanceOpenEvent(_attendance.Count)
        AddEvent(tEvent)
        Return newPoll
    End Function


    Public Function AttendanceList() As IEnumerable(Of TTAttendance)
        Return _attendance
    End Function

    ''' <summary>
    ''' An out-of-range index returns Nothing.
    ''' </summary>
    Public Function Attendance(Index As Integer) As TTAttendance

        If Index >= 0 AndAlso Index < _attendance.Count Then
            Return _attendance(Index)
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Question Groups"

    Public ReadOnly Property GroupCount() As Integer
        Get
            Return _groups.Count
        End Get
    End Property

    Public ReadOnly Property Groups() As IEnumerable(Of TTQuestionGroup)
        Get
            Return _groups
        End Get
    End Property

    Public ReadOnly Property Group(index As Integer) As TTQuestionGroup
        Get
            If index < 0 OrElse index >= _groups.Count Then
                Return Nothing
            Else
                Return _groups(index)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Creates the group and appends it to the group list; it stays empty until questions are
    ''' assigned to it.
    ''' </summary>
    Public Function AddGroup() As TTQuestionGroup
        Dim newGroup As New TTQuestionGroup(Me)
        _groups.Add(newGroup)
        Return newGroup
    End Function

    ''' <summary>
    ''' Detaches every question from the group and then drops the group; a group not in this session
    ''' is ignored.
    ''' </summary>
    Public Sub RemoveGroup(oGroup As TTQuestionGroup)
        If _groups.Contains(oGroup) Then
            ' The loop ends only if setting a question's Group to Nothing removes that question
            ' from oGroup._questions.
            While oGroup._questions.Count > 0
                oGroup._questions(0).Group = Nothing
            End While
            _groups.Remove(oGroup)
        End If
    End Sub

#End Region

#Region "Questions and Narratives"

    ''' <summary>
    ''' Returns the live list as IEnumerable, so questions added or removed during enumeration break
    ''' a For Each in progress.
    ''' </summary>
    Public ReadOnly Property Questions() As IEnumerable(Of TTQuestion)
        Get
            Return _questions
        End Get
    End Property

    Public ReadOnly Property Narratives() As List(Of TTNarrative)
        Get
            Return _narratives
        End Get
    End Property

    ''' <summary>
    ''' Index lookup returns Nothing out of range instead of throwing.
    ''' </summary>
    Public ReadOnly Property Question(index As Integer) As TTQuestion
        Get
            If index >= 0 AndAlso index < _questions.Count Then
                Return _questions(index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Lookup by question Key through _questionsLookup, or Nothing when the key is unknown.
    ''' </summary>
    Public ReadOnly Property Question(questionKey As String) As TTQuestion
        Get
            If _questionsLookup.ContainsKey(questionKey) Then
                Return _questionsLookup(questionKey)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Narratives(index As Integer) As TTNarrative Implements ITTQuestionList.Narratives
        Get
            If index >= 0 AndAlso index < _narratives.Count Then
                Return _narratives(index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the first narrative with that GUID, or Nothing.
    ''' </summary>
    Public Function FindNarrative(narrativeKey As Guid) As TTNarrative
        Return _narratives?.Find(Function(narr) narr.GUID = narrativeKey)
    End Function

    ''' <summary>
    ''' A session presents itself to ITTQuestionList consumers under the localized master-version
    ''' name.
    ''' </summary>
    Private ReadOnly Property ITTQuestionList_Text As String Implements ITTQuestionList.Text
        Get
            Return My.Resources.Localization.MasterVersionName
        End Get
    End Property

    Private ReadOnly Property ITTQuestionList_BaseSession As TTSession Implements ITTQuestionList.BaseSession
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The session counts as a master list whenever it has at least one version.
    ''' </summary>
    Private ReadOnly Property ITTQuestionList_IsMasterList As Boolean Implements ITTQuestionList.IsMasterList
        Get
            Return HasVersions
        End Get
    End Property

    Private ReadOnly Property ITTQuestionList_QuestionListType As ITTQuestionList.TTQuestionListType Implements ITTQuestionList.QuestionListType
        Get
            Return ITTQuestionList.TTQuestionListType.Session
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on every read, so callers get a snapshot typed as ITTQuestion.
    ''' </summary>
    Private ReadOnly Property ITTQuestionList_Questions As IEnumerable(Of ITTQuestion) Implements ITTQuestionList.Questions
        Get
            Dim result As New List(Of ITTQuestion)
            For Each singleQuestion As ITTQuestion In Questions
                result.Add(singleQuestion)
            Next
            Return result
        End Get
    End Property

    Private ReadOnly Property ITTQuestionList_Item(index As Integer) As ITTQuestion Implements ITTQuestionList.Question
        Get
            Return Question(index)
        End Get
    End Property

    Private ReadOnly Property ITTQuestionList_Item(questionKey As String) As ITTQuestion Implements ITTQuestionList.Question
        Get
            Return Question(questionKey)
        End Get
    End Property

    Private Function ITTQuestionList_ContainsQuestion(oQuestion As ITTQuestion) As Boolean Implements ITTQuestionList.ContainsQuestion
        Return _questionsLookup.ContainsKey(oQuestion.Key)
    End Function

    ''' <summary>
    ''' Counts questions whose TPQuestionType equals the requested type; QuestionCountByType below
    ''' returns the same count.
    ''' </summary>
    Public ReadOnly Property QuestionCount(questionType As TTQuestionType) As Integer Implements ITTQuestionList.QuestionCount
        Get
            Dim result As Integer = 0
            For counter = 0 To _questions.Count - 1
                If _questions(counter).TPQuestionType = questionType Then
                    result += 1
                End If
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property QuestionCount() As Integer
        Get
            Return _questions.Count
        End Get
    End Property

    Public ReadOnly Property NarrativeCount() As Integer
        Get
            Return _narratives.Count
        End Get
    End Property

    ''' <summary>
    ''' With versions, returns the largest version question count and ignores the base list;
    ''' versions with 8 and 10 questions give 10 even if the base list holds 12.
    ''' </summary>
    Public ReadOnly Property HighestQuestionCount() As Integer
        Get
            Dim result As Integer = _questions.Count
            If HasVersions Then
                result = 0
                Dim oVersion As TTVersion
                For counter = 0 To VersionCount - 1
                    oVersion = Version(counter)
                    If oVersion.QuestionCount > result Then
                        result = oVersion.QuestionCount
                    End If
                Next
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Same count as QuestionCount(questionType), without going through the interface.
    ''' </summary>
    Public ReadOnly Property QuestionCountByType(oType As TTQuestionType) As Integer
        Get
            Dim result As Integer = 0
            For Each singleQuestion In _questions
                If singleQuestion.TPQuestionType = oType Then
                    result += 1
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Creates a question of the requested kind, appends it, registers it by Key, makes it
    ''' CurrentQuestion and raises QuestionAdded. It is called both for new questions and by
    ''' LoadQuestions before loading.
    ''' </summary>
    Public Function AddQuestion(questionType As TTQuestionType) As TTQuestion
        ' SingleResponse and MultiResponse both create a MultiChoiceQuestion; any type not listed
        ' becomes an UnknownQuestion.
        Select Case questionType
            Case TTQuestionType.SingleResponse
                CurrentQuestion = New MultiChoiceQuestion(Me)
            Case TTQuestionType.MultiResponse
                CurrentQuestion = New MultiChoiceQuestion(Me)
            Case TTQuestionType.Matching
                CurrentQuestion = New MatchingQuestion(Me)
            Case TTQuestionType.M2M
                CurrentQuestion = New M2MQuestion(Me)
            Case TTQuestionType.ShortAnswer
                CurrentQuestion = New ShortAnswerQuestion(Me)
            Case TTQuestionType.Essay
                CurrentQuestion = New EssayQuestion(Me)
            Case TTQuestionType.Numeric
                CurrentQuestion = New NumericResponseQuestion(Me)
            Case TTQuestionType.HotSpot
                CurrentQuestion = New HotSpotQuestion(Me)
            Case TTQuestionType.PriorityRanking
                CurrentQuestion = New PriorityRankingQuestion(Me)
            Case Else
                CurrentQuestion = New UnknownQuestion(Me)
        End Select
        ' The question is appended at the end, so a new question always goes last until
        ' MoveQuestion changes its position.
        _questions.Add(CurrentQuestion)
        ' Keys must be unique; a duplicate Key throws ArgumentException after the question was
        ' already appended to _questions.
        _questionsLookup.Add(CurrentQuestion.Key, CurrentQuestion)
        ' Listeners are notified before the caller fills in the question's content.
        RaiseQuestionAdded(CurrentQuestion)
        Return CurrentQuestion
    End Function

    ''' <summary>
    ''' Adds a narrative by GUID. An existing GUID updates that narrative in place and adds nothing;
    ''' otherwise the title is made unique and a copy bound to this session is stored. Nothing is
    ''' ignored. The title rename is applied to the caller's object, not just to the copy.
    ''' </summary>
    Public Sub AddNarrative(narrative As TTNarrative)
        If narrative IsNot Nothing Then
            ' Matching is by GUID only, so narratives sharing Guid.Empty all update the first one
            ' found.
            Dim existing As TTNarrative = _narratives.Find(Function(search) search.GUID = narrative.GUID)
            If existing IsNot Nothing Then
                existing.Update(narrative)
                Return
            End If
            Dim baseTitle As String = narrative.title
            Dim counter As Integer = 1
            ' Each new title is built from the original title: with "Intro" and "Intro (1)"
            ' present, adding "Intro" tries "Intro (1)" and then settles on "Intro (2)".
            While _narratives.Find(Function(search) search.title = narrative.title) IsNot Nothing
                narrative.title = String.Format(baseTitle & " ({0})", counter)
                counter += 1
            End While
            ' The stored object is a copy, so later edits to the caller's narrative do not reach
            ' the session.
            _narratives.Add(narrative.Copy(Me))
        End If
    End Sub

    ''' <summary>
    ''' Removes the narrative and clears NarrativeGUID on every question that pointed to it; a
    ''' narrative not in the list is ignored.
    ''' </summary>
    Public Sub RemoveNarrative(narrative As TTNarrative)
        If _narratives.Contains(narrative) Then
            _narratives.Remove(narrative)
            For Each singleQuestion In _questions
                If singleQuestion.NarrativeGUID = narrative.GUID Then
                    singleQuestion.NarrativeGUID = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates a repoll: a full copy with its own GUID whose RepollGUID links back to the source,
    ''' which FindQuestionByRepollID later searches for.
    ''' </summary>
    Public Function PollQuestion(oSource As TTQuestion) As TTQuestion
        Dim newQuestion As TTQuestion = CopyQuestion(oSource)
        newQuestion.GUID = Guid.NewGuid()
        newQuestion.RepollGUID = oSource.GUID
        Return newQuestion
    End Function

    ''' <summary>
    ''' Copies a question, possibly from another session, into this one. A question of the same type
    ''' is added, its content copied, and media files brought over from the source session's folder:
    ''' question files, the hotspot image, and files of its narrative, group, answers and matches. A
    ''' file is copied only when it stays inside both folders, exists at the source and is absent
    ''' here, so existing files are never overwritten.
    ''' </summary>
    Public Function ExactCopyQuestion(oSource As TTQuestion) As TTQuestion
        Dim newQuestion As TTQuestion = AddQuestion(oSource.TPQuestionType)
        newQuestion.ExactCopyQuestion(oSource)
        ' Sets shared HTMLUtilities state to the source session's folder, which stays set after
        ' this method returns.
        HTMLUtilities.currentSessionPath = oSource.Parent.WorkingDirectory
        Dim multiQuestion As MultiChoiceQuestion
        Dim matchQuestion As MatchingQuestion
        Dim singleMatch As MatchingQuestion.MatchAnswer
        Dim sourceFile As String
        Dim singleAnswer As TTAnswer

        ' The file checks and copies below join paths with an explicit backslash, unlike
        ' ExtractQuestionList.
        For Each sourceFile In oSource.Files
            sourceFile = Replace(sourceFile, "/", "\")
            If IsFileInFolder(oSource.Parent.WorkingDirectory, sourceFile) AndAlso IsFileInFolder(WorkingDirectory, sourceFile) AndAlso
                    File.Exists(oSource.Parent.WorkingDirectory & "\" & sourceFile) AndAlso Not File.Exists(WorkingDirectory & "\" & sourceFile) Then
                Common.CopyFile(oSource.Parent.WorkingDirectory & "\" & sourceFile, WorkingDirectory & "\", sourceFile)
            End If
        Next

        Dim sourceHotSpot As HotSpotQuestion
        Dim newHotSpot As HotSpotQuestion
        ' Hotspot images are transferred by loading the image from the source and saving it
        ' through the new question, not by a file copy.
        If oSource.BaseQuestionType = TTQuestionType.HotSpot Then
            sourceHotSpot = CType(oSource, HotSpotQuestion)
            newHotSpot = CType(newQuestion, HotSpotQuestion)
            If sourceHotSpot.CanLoadHotSpotImage Then
                newHotSpot.Image = Nothing
                newHotSpot.SaveHotSpotImage(sourceHotSpot.LoadHotSpotImage())
            End If
        End If

        Dim sourceNarrative As TTNarrative
        ' Only the narrative's files are copied; the narrative itself is not added to this
        ' session, and the copy keeps the source's NarrativeGUID.
        If oSource.NarrativeGUID <> Nothing Then
            sourceNarrative = oSource.Parent.FindNarrative(oSource.NarrativeGUID)
            If sourceNarrative IsNot Nothing Then
                For Each sourceFile In sourceNarrative.Files
                    sourceFile = Replace(sourceFile, "/", "\")
                    If IsFileInFolder(oSource.Parent.WorkingDirectory, sourceFile) AndAlso IsFileInFolder(WorkingDirectory, sourceFile) AndAlso
                            File.Exists(oSource.Parent.WorkingDirectory & "\" & sourceFile) AndAlso Not File.Exists(WorkingDirectory & "\" & sourceFile) Then
                        Common.CopyFile(oSource.Parent.WorkingDirectory & "\" & sourceFile, WorkingDirectory & "\", sourceFile)
                    End If
                Next
            End If
        End If

        ' Group files are copied, while the group object itself is not recreated in this session.
        If oSource.Group IsNot Nothing Then
            For Each sourceFile In oSource.Group.Files
                sourceFile = Replace(sourceFile, "/", "\")
                If IsFileInFolder(oSource.Parent.WorkingDirectory, sourceFile) AndAlso IsFileInFolder(WorkingDirectory, sourceFile) AndAlso
                        File.Exists(oSource.Parent.WorkingDirectory & "\" & sourceFile) AndAlso Not File.Exists(WorkingDirectory & "\" & sourceFile) Then
                    Common.CopyFile(oSource.Parent.WorkingDirectory & "\" & sourceFile, WorkingDirectory & "\", sourceFile)
                End If
            Next
        End If

        If oSource.Group IsNot Nothing Then
            For Each sourceFile In oSource.Group.Files
                sourceFile = Replace(sourceFile, "/", "\")
                If IsFileInFolder(oSource.Parent.WorkingDirectory, sourceFile) AndAlso IsFileInFolder(WorkingDirectory, sourceFile) AndAlso
                        File.Exists(oSource.Parent.WorkingDirectory & "\" & sourceFile) AndAlso Not File.Exists(WorkingDirectory & "\" & sourceFile) Then
                    Common.CopyFile(oSource.Parent.WorkingDirectory & "\" & sourceFile, WorkingDirectory & "\", sourceFile)
                End If
            Next
        End If

        ' Answer files are read from the new question's copied answers, so they depend on the
        ' question copy carrying each answer's file list.
        If newQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            multiQuestion = CType(newQuestion, MultiChoiceQuestion)
            If multiQuestion.Answers IsNot Nothing Then
                For Each singleAnswer In multiQuestion.Answers
                    For Each sourceFile In singleAnswer.Files
                        sourceFile = Replace(sourceFile, "/", "\")
                        If IsFileInFolder(oSource.Parent.WorkingDirectory, sourceFile) AndAlso IsFileInFolder(WorkingDirectory, sourceFile) AndAlso
                                File.Exists(oSource.Parent.WorkingDirectory & "\" & sourceFile) AndAlso Not File.Exists(WorkingDirectory & "\" & sourceFile) Then
                            Common.CopyFile(oSource.Parent.WorkingDirectory & "\" & sourceFile, WorkingDirectory & "\", sourceFile)
                        End If
                    Next
                Next
            End If
        End If

        ' Only Matching questions have match files; each match's files are copied under the same
        ' rules.
        If newQuestion.TPQuestionType = TTQuestionType.Matching Then
            matchQuestion = CType(newQuestion, MatchingQuestion)
            If matchQuestion.Matches IsNot Nothing Then
                For Each singleMatch In matchQuestion.Matches
                    For Each sourceFile In singleMatch.Files
                        sourceFile = Replace(sourceFile, "/", "\")
                        If IsFileInFolder(oSource.Parent.WorkingDirectory, sourceFile) AndAlso IsFileInFolder(WorkingDirectory, sourceFile) AndAlso
                                File.Exists(oSource.Parent.WorkingDirectory & "\" & sourceFile) AndAlso Not File.Exists(WorkingDirectory & "\" & sourceFile) Then
                            Common.CopyFile(oSource.Parent.WorkingDirectory & "\" & sourceFile, WorkingDirectory & "\", sourceFile)
                        End If
                    Next
                Next
            End If
        End If

        Return newQuestion
    End Function

    ''' <summary>
    ''' Same as ExactCopyQuestion, then gives the copy a new GUID so lookups by GUID keep finding
    ''' the original.
    ''' </summary>
    Public Function CopyQuestion(oSource As TTQuestion) As TTQuestion
        Dim newQuestion As TTQuestion = ExactCopyQuestion(oSource)
        newQuestion.GUID = Guid.NewGuid()
        Return newQuestion
    End Function

    ''' <summary>
    ''' Gives the passed narrative itself a new GUID and returns that same object; no second
    ''' narrative is created.
    ''' </summary>
    Public Function CopyNarrative(oSource As TTNarrative) As TTNarrative
        oSource.GUID = Guid.NewGuid()
        Return oSource
    End Function

    ''' <summary>
    ''' Moves a question within the list. A newIndex past the end appends it. Otherwise the question
    ''' is removed and reinserted, where newIndex names the position to land in front of in the old
    ''' numbering. With [A,B,C,D,E], moving 1 to 3 gives [A,C,B,D,E], and moving 3 to 1 gives
    ''' [A,D,B,C,E]. Invalid or equal indexes do nothing, and no event or dirty flag is raised.
    ''' </summary>
    Public Sub MoveQuestion(originalIndex As Integer, newIndex As Integer) Implements ITTQuestionList.MoveQuestion
        If originalIndex >= 0 AndAlso originalIndex < _questions.Count AndAlso newIndex >= 0 AndAlso newIndex <> originalIndex Then
            Dim movedQuestion As TTQuestion
            ' The check compares against the count before removal, so any newIndex of Count or
            ' more means append.
            If newIndex > _questions.Count - 1 Then
                movedQuestion = _questions(originalIndex)
                _questions.RemoveAt(originalIndex)
                _questions.Add(movedQuestion)
            Else
                movedQuestion = _questions(originalIndex)
                _questions.RemoveAt(originalIndex)
                ' After removal, the items that followed the moved question shift down by one,
                ' hence the -1 when moving downward.
                If newIndex >= originalIndex Then
                    _questions.Insert(newIndex - 1, movedQuestion)
                Else
                    _questions.Insert(newIndex, movedQuestion)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes CurrentQuestion, which is the most recently added question and not necessarily the
    ''' last in list order, and logs a QuestionRemovedEvent with its 1-based position. Returns False
    ''' when there is no current question.
    ''' </summary>
    Public Function RemoveLastQuestion() As Boolean
        Dim result As Boolean = False
        If CurrentQuestion IsNot Nothing Then
            ' The position is read before Remove, while the question still has its index.
            Dim removeEvent As ITTEvent = New TTEvents.QuestionRemovedEvent(CurrentQuestion.Index + 1)
            AddEvent(removeEvent)
            CurrentQuestion.Remove()
            result = True
        End If
        Return result
    End Function

#End Region

#Region "Responders"

    Public ReadOnly Property Responders() As IEnumerable(Of TTResponder)
        Get
            Return _responders.Values
        End Get
    End Property

    ''' <summary>
    ''' IDs are normalized by PublicMethods.LTrimZeros and then upper-cased, so lookups ignore
    ''' letter case.
    ''' </summary>
    Public ReadOnly Property Responder(deviceID As String) As TTResponder
        Get
            deviceID = PublicMethods.LTrimZeros(deviceID)
            If _responders.ContainsKey(UCase(deviceID)) Then
                Return _responders(UCase(deviceID))
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Counts roster participants with at least one response, not the size of the responder
    ''' dictionary.
    ''' </summary>
    Public ReadOnly Property ResponderCount() As Integer
        Get
            Dim result As Integer = 0
            For Each singleParticipant In ParticipantList.Participants
                If singleParticipant.ResponseCount > 0 Then
                    result += 1
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Registers a device without user data; used when a roster device or a feedback sender is not
    ''' yet known.
    ''' </summary>
    Friend Function AddResponder(sDeviceID As String) As TTResponder
        Return InternalAddResponder(sDeviceID, False, "", "", "", "")
    End Function

    ''' <summary>
    ''' An existing device returns its responder, and its user data is refreshed only in TorleVia
    ''' sessions. A new device first reuses a queued anonymous responder, renamed and with names
    ''' cleared, which gets no new participant. Otherwise a fresh responder and participant are
    ''' added.
    ''' </summary>
    Private Function InternalAddResponder(addId As String, hasUserData As Boolean, Optional firstname As String = "", Optional lastname As String = "", Optional userId As String = "", Optional email As String = "") As TTResponder
        Dim trimmedId As String = PublicMethods.LTrimZeros(addId)
        If _responders.ContainsKey(trimmedId) Then
            If SessionType = TTSessionType.TorleVia Then
                If hasUserData Then
                    _responders(trimmedId).AddUserData(firstname, lastname, userId, email)
                End If
            End If
            Return _responders(trimmedId)
        Else
            Dim newResponder As TTResponder
            If _unassignedAnonymousResponders.Count > 0 Then
                newResponder = _unassignedAnonymousResponders(0)
                ' A queued anonymous responder is re-keyed to the new device: its old entry is
                ' removed, it leaves the queue, takes the new DeviceID and is stored under the
                ' upper-cased ID.
                _responders.Remove(UCase(newResponder.DeviceID))
                _unassignedAnonymousResponders.RemoveAt(0)
                newResponder.DeviceID = trimmedId
                _responders.Add(UCase(trimmedId), newResponder)
                ' Its previous user data is replaced with empty names and user ID, so nothing from
                ' the earlier device carries over.
                newResponder._userData = New TTResponder.TTUserData
                newResponder._userData.FirstName = String.Empty
                newResponder._userData.LastName = String.Empty
                newResponder._userData.UserId = String.Empty
                Return newResponder
            Else
                ' A fresh responder is stored under the upper-cased ID and read back through
                ' Responder, which applies the same normalization.
                _responders.Add(UCase(trimmedId), New TTResponder(Me))
                newResponder = Responder(trimmedId)
                newResponder.DeviceID = trimmedId
                If hasUserData Then
                    newResponder.AddUserData(firstname, lastname, userId, email)
                End If
                ' Only brand-new responders get a roster participant; reused anonymous responders
                ' keep the participant they already had.
                ParticipantList.AddParticipant(newResponder, False)
                Return newResponder
            End If
        End If
    End Function

    ''' <summary>
    ''' Public registration with user data; for an already-known device the data is applied only in
    ''' TorleVia-type sessions.
    ''' </summary>
    Public Function AddResponder(sDeviceID As String, sFirstName As String, sLastName As String, sUserId As String, email As String) As TTResponder
        Return InternalAddResponder(sDeviceID, True, sFirstName, sLastName, sUserId, email)
    End Function

    ''' <summary>
    ''' Detaches a device: the participant holding it, if any, loses its responses, its responder
    ''' link and its device assignment, and the responder is then removed. The participant stays on
    ''' the roster. Returns False when the ID is not registered.
    ''' </summary>
    Public Function RemoveResponder(removeId As String) As Boolean
        Dim trimmedId As String = PublicMethods.LTrimZeros(removeId)
        If _responders.ContainsKey(trimmedId) Then
            Dim removedParticipant As TTParticipant = Participants(trimmedId)
            If removedParticipant IsNot Nothing Then
                Participants(trimmedId).ClearResponses()
                removedParticipant._responder = Nothing
                removedParticipant.UnassignDeviceID()
            End If
            ' The responder is dropped last, after the participant lookup above that goes through
            ' the device ID.
            _responders.Remove(trimmedId)
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Versions"

    Public ReadOnly Property Versions() As IEnumerable(Of TTVersion)
        Get
            Return _versionList
        End Get
    End Property

    ''' <summary>
    ''' Out-of-range indexes return Nothing; both bounds are checked before indexing.
    ''' </summary>
    Public ReadOnly Property Version(index As Integer) As TTVersion
        Get
            If _versionList.Count > index And index >= 0 Then
                Return _versionList(index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Lookup by code ignores case because _versions is keyed by upper-cased codes.
    ''' </summary>
    Public ReadOnly Property Version(versionID As String) As TTVersion
        Get
            If _versions.ContainsKey(UCase(versionID)) Then
                Return _versions(UCase(versionID))
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property VersionCount() As Integer
        Get
            Return _versionList.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the existing version for a code in any letter case; otherwise it creates one, keeps
    ''' the code as given, appends it and raises VersionAdded. Example: AddVersion("a") after
    ''' AddVersion("A") returns the first version unchanged.
    ''' </summary>
    Public Function AddVersion(versionID As String) As TTVersion
        Dim newVersion As TTVersion
        If _versions.ContainsKey(UCase(versionID)) Then
            newVersion = _versions(UCase(versionID))
        Else
            _versions.Add(UCase(versionID), New TTVersion(Me))
            newVersion = Version(UCase(versionID))
            ' The code is stored with its original case, while the dictionary key is upper-cased.
            newVersion.Code = versionID
            _versionList.Add(newVersion)
            RaiseEvent VersionAdded(newVersion)
        End If
        Return newVersion
    End Function

    ''' <summary>
    ''' Puts oNewVersion in place of oOldVersion under code sCode, which must already exist. The new
    ''' version's old entries are removed, it is renamed to sCode, stored under that key, and placed
    ''' at the old version's list position, then VersionChanged is raised. Returns False when sCode
    ''' is unknown.
    ''' </summary>
    Public Function ReplaceVersion(oOldVersion As TTVersion, oNewVersion As TTVersion, sCode As String) As Boolean
        If _versions.ContainsKey(UCase(sCode)) Then
            _versions.Remove(UCase(oNewVersion.Code))
            _versionList.Remove(oNewVersion)
            oNewVersion.Code = sCode
            _versions(UCase(sCode)) = oNewVersion
            ' oOldVersion must still be in the list; otherwise IndexOf returns -1 and the indexer
            ' throws ArgumentOutOfRangeException.
            _versionList(_versionList.IndexOf(oOldVersion)) = oNewVersion
            RaiseEvent VersionChanged(oNewVersion)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Renames a version only when its current code is registered, the new code is free in any
    ''' case, and the version has no responses. Renaming "a" to "A" is refused, because the
    ''' upper-cased key already exists.
    ''' </summary>
    Public Function RenameVersion(oVersion As TTVersion, sCode As String) As Boolean
        If _versions.ContainsKey(UCase(oVersion.Code)) AndAlso Not _versions.ContainsKey(UCase(sCode)) Then
            If oVersion.HasResponses Then
                Return False
            Else
                _versions.Remove(UCase(oVersion.Code))
                _versions.Add(UCase(sCode), oVersion)
                oVersion.Code = sCode
                RaiseEvent VersionChanged(oVersion)
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes a version without responses from both the dictionary and the list. With
    ''' bRemoveUniqueQuestions, base questions that no longer appear in any version are removed as
    ''' well. The version's questions and responders are then cleared and VersionRemoved is raised.
    ''' Returns False for unknown codes or versions with responses.
    ''' </summary>
    Public Function RemoveVersion(oVersion As TTVersion, Optional bRemoveUniqueQuestions As Boolean = False) As Boolean
        If _versions.ContainsKey(UCase(oVersion.Code)) Then
            If oVersion.HasResponses Then
                Return False
            Else
                _versions.Remove(UCase(oVersion.Code))
                _versionList.Remove(oVersion)
                Dim baseQuestion As TTQuestion
                If bRemoveUniqueQuestions Then
                    ' Each version question is detached before its base is checked, so
                    ' VersionList.Count reaches 0 only for bases used by no remaining version.
                    While oVersion._questions.Count > 0
                        baseQuestion = oVersion._questions(0).Base
                        oVersion._questions.RemoveAt(0)
                        If baseQuestion.VersionList.Count = 0 Then
                            baseQuestion.Remove()
                        End If
                    End While
                End If
                ' Clearing after the loop also empties the question list when
                ' bRemoveUniqueQuestions is False.
                oVersion._questions.Clear()
                oVersion._responders.Clear()
                RaiseEvent VersionRemoved(oVersion)
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' With no versions at all, every code counts as contained. Otherwise keys are upper-cased and
    ''' compared exactly, so callers must pass the code upper-cased: "a" does not match a stored
    ''' "A".
    ''' </summary>
    Public ReadOnly Property ContainsVersion(versionCode As String) As Boolean
        Get
            If VersionCount > 0 Then
                For Each versionKey In _versions.Keys
                    If versionKey = versionCode Then
                        Return True
                    End If
                Next
            Else
                Return True
            End If
            Return False
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Question-list sessions report the flag directly; other sessions count as dirty only when
    ''' they also have responses.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            If SessionType = TTSessionType.QuestionList Then
                Return _isDirty
            Else
                Return _isDirty And HasResponses
            End If
        End Get
    End Property

    ''' <summary>
    ''' MakeDirty and Clean raise SaveState on every call, even when the flag does not change.
    ''' </summary>
    Public Sub MakeDirty() Implements ITTQuestionList.MakeDirty
        _isDirty = True
        RaiseEvent SaveState(True)

    End Sub

    ''' <summary>
    ''' Clears the dirty flag; Load and LoadQuestionList call this last, so a freshly loaded session
    ''' starts clean.
    ''' </summary>
    Public Sub Clean()
        _isDirty = False
        RaiseEvent SaveState(False)
    End Sub

#Region "Feedback and Events"

    Public ReadOnly Property UserFeedBack() As IEnumerable(Of TTMessage)
        Get
            Return _userFeedBack
        End Get
    End Property

    ''' <summary>
    ''' The message is stored and counted before FeedbackAdded is raised, so handlers see it already
    ''' in UserFeedBack.
    ''' </summary>
    Public Sub AddFeedback(message As TTMessage)
        ' Outside TorleVia sessions, feedback from an unknown device registers that device as a
        ' responder. Only messages with a source device count toward
        ' UserSubmittedFeedbackCount.
        If Not String.IsNullOrEmpty(message.SourceDeviceID) AndAlso Not _responders.ContainsKey(message.SourceDeviceID) AndAlso SessionType <> TTSessionType.TorleVia Then
            AddResponder(message.SourceDeviceID)
        End If
        _userFeedBack.Add(message)
        If message.SourceDeviceID <> String.Empty Then
            _feedbackCount += 1
        End If
        RaiseEvent FeedbackAdded(message)
    End Sub

    ''' <summary>
    ''' Resets only the submitted-feedback counter; the messages themselves remain.
    ''' </summary>
    Public Sub ResetUserFeedback()
        _feedbackCount = 0
    End Sub

    ''' <summary>
    ''' Resets the counter and empties the message list.
    ''' </summary>
    Public Sub ClearUserFeedback()
        ResetUserFeedback()
        _userFeedBack.Clear()
    End Sub

    Public ReadOnly Property UserSubmittedFeedbackCount() As Integer
        Get
            Return _feedbackCount
        End Get
    End Property

    ''' <summary>
    ''' Files the event by its runtime type; an event that is neither a participant event nor a
    ''' session event is not stored.
    ''' </summary>
    Public Sub AddEvent(ByRef newEvent As ITTEvent)
        If TypeOf newEvent Is TTParticipantEvent Then
            TTParticipantEvents.Add(CType(newEvent, TTParticipantEvent))
        ElseIf TypeOf newEvent Is TTSessionEvent Then
            TTSessionEvents.Add(CType(newEvent, TTSessionEvent))
        End If
    End Sub

#End Region

#Region "Ranking Data"

    ''' <summary>
    ''' Ranking data is keyed by its ID; adding an ID that is already present is refused with False
    ''' and keeps the stored entry.
    ''' </summary>
    Public Function AddRankingData(oData As TTRankingData) As Boolean
        If _rankingDatas.ContainsKey(oData.ID) Then
            Return False
        Else
            _rankingDatas.Add(oData.ID, oData)
            Return True
        End If
    End Function

    Public Function FetchRankingData(id As Guid) As TTRankingData
        If _rankingDatas.ContainsKey(id) Then
            Return _rankingDatas(id)
        Else
            Return Nothing
        End If
    End Function

    Public Function RemoveRankingData(id As Guid) As Boolean
        If _rankingDatas.ContainsKey(id) Then
            Return _rankingDatas.Remove(id)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The index runs over entries in sorted GUID order, not in insertion order.
    ''' </summary>
    Public ReadOnly Property RankingData(index As Integer) As TTRankingData
        Get
            If index < 0 OrElse index >= _rankingDatas.Count Then
                Return Nothing
            Else
                Return _rankingDatas.Values(index)
            End If
        End Get
    End Property

#End Region

#Region "Screenshots"

    ''' <summary>
    ''' True when the Screenshots subfolder of WorkingDirectory holds any file; a missing folder or
    ''' any other I/O error yields False.
    ''' </summary>
    Public ReadOnly Property ContainsScreenshots() As Boolean
        Get
            If String.IsNullOrEmpty(WorkingDirectory) Then
                Return False
            End If
            Dim screenshotDirectory As String = System.IO.Path.Combine(WorkingDirectory, "Screenshots\")
            Try
                ' Directory.GetFiles throws DirectoryNotFoundException for a missing folder, which
                ' the Catch turns into False.
                If Directory.GetFiles(screenshotDirectory).Length > 0 Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Looks for a JPEG named by the base question's GUID through ShowGUID, so every version of a
    ''' question shares one screenshot.
    ''' </summary>
    Public ReadOnly Property ContainsScreenshots(specificQuestion As ITTQuestion) As Boolean
        Get
            If String.IsNullOrEmpty(WorkingDirectory) Then
                Return False
            End If
            Dim screenshotDirectory As String = System.IO.Path.Combine(WorkingDirectory, "Screenshots\")
            Try
                Return File.Exists(System.IO.Path.Combine(screenshotDirectory, PublicMethods.ShowGUID(specificQuestion.Base.GUID) & ".jpg"))
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Based on the version dictionary, which AddVersion, LoadVersions, ReplaceVersion,
    ''' RenameVersion and RemoveVersion keep in step with the list.
    ''' </summary>
    Public ReadOnly Property HasVersions() As Boolean
        Get
            Return _versions.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Only TorleVia-type and HighStakes-type sessions accept invalid responses.
    ''' </summary>
    Public ReadOnly Property AllowInvalidResponses() As Boolean
        Get
            If SessionType = TTSessionType.TorleVia OrElse SessionType = TTSessionType.HighStakes Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HasResponses() As Boolean
        Get
            ' Attendance polls count as responses. TorleVia sessions count registered
            ' responders instead of question responses.
            If (_attendance.Count > 0) Then Return True
            If SessionType = TTSessionType.TorleVia Then
                If _responders.Count > 0 Then Return (True)
            Else
                ' Stops at the first question with any response, so the cost depends on how early
                ' a response appears.
                For Each oQuestion In _questions
                    If oQuestion.ResponseCount > 0 Then Return (True)
                Next
            End If

            Return False

        End Get
    End Property

    ' Returns the last question or null if none
    Public ReadOnly Property LastQuestion() As TTQuestion
        Get
            ' Last in list order, which MoveQuestion can change; CurrentQuestion tracks the most
            ' recent addition instead.
            If _questions.Count > 0 Then
                Return _questions.Item(_questions.Count - 1)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Access to the repository ID
    ''' </summary>
    ''' <returns>An instance of the repository ID</returns>
    ''' <remarks></remarks>
    Public Property RepositoryID() As Guid
        Get
            ' The getter also overwrites _repositoryID: with metadata it takes the metadata GUID,
            ' otherwise it falls back to SessionID, so a value set while MetaData is Nothing is
            ' not what a later read returns.
            If MetaData IsNot Nothing Then
                _repositoryID = MetaData.RepositoryGUID
                Return MetaData.RepositoryGUID
            Else
                _repositoryID = SessionID
                Return _repositoryID
            End If
        End Get
        Set(value As Guid)
            _repositoryID = value
            ' The new ID is pushed into the metadata only when metadata exists.
            If MetaData IsNot Nothing Then
                MetaData.RepositoryGUID = _repositoryID
            End If
        End Set
    End Property

    ' Provides access to the meta data which stored in the repository
    Public Property MetaData() As TTSessionMetaData
        Get
            Return _metaData
        End Get
        Set(value As TTSessionMetaData)
            ' Assigning metadata makes _tags the metadata's own list, so SetTags, AddTag and
            ' RemoveTag then edit it; assigning Nothing keeps the current tag list.
            _metaData = value
            If _metaData IsNot Nothing Then
                _tags = _metaData._tags
            End If
        End Set
    End Property


    ' Provides access to the session's history
    Public Property History() As History
        Get
            ' Created on first access, so History never returns Nothing.
            If _history Is Nothing Then
                _history = New History
            End If
            Return _history
        End Get
        Set(value As History)
            _history = value
        End Set
    End Property

    ' Returns is the max seat value between active (column) and 
    ' runtime(sentance line)
    Public ReadOnly Property SeatCount() As Integer
        Get
            ' The larger of the two counts: active 25 and runtime 30 give 30, while active 0 with
            ' the default runtime of -1 gives 0.
            If _activeSeatCount > _runtimeSeatCount Then
                Return _activeSeatCount
            Else
                Return _runtimeSeatCount
            End If
        End Get
    End Property

    ' Returns the # of seats sold for TorleVia Products
    Public Property ActiveSeatCount() As Integer
        Get
            Return _activeSeatCount
        End Get
        Set(value As Integer)
            _activeSeatCount = value
        End Set
    End Property

    ' Returns the # of seats sold specified when the session
    ' was exported for the presentation player.  
    Public Property RuntimeSeatCount() As Integer
        Get
            Return _runtimeSeatCount
        End Get
        Set(value As Integer)
            _runtimeSeatCount = value
        End Set
    End Property

    ' Returns true if the presentation player should
    ' ignore the result restriction
    Public ReadOnly Property IgnoreResultRestrictions() As Boolean
        Get
            ' Restrictions are ignored when the shared override is on, the session is simulated,
            ' or no runtime seat count was set.
            Return (AlwaysIgnoreResultRestrictions OrElse _
                    Simulated OrElse _
                    RuntimeSeatCount = -1)
        End Get
    End Property

    ' Returns True if the Presentation Player should Ignore Results restrictions
    ' based on Market Type
    Public ReadOnly Property IgnoreResultsRestrictionsWithoutMarketType() As Boolean
        Get
            ' Same test as IgnoreResultRestrictions without the shared override.
            Return (Simulated OrElse RuntimeSeatCount = -1)
        End Get
    End Property

#Region "FileName Properties"

    ''' <summary>
    ''' For "C:\q\quiz.ttx", Path is "C:\q\", PlainFileName is "quiz" and Extension is ".ttx"; each
    ''' setter rebuilds FileName from the other two parts.
    ''' </summary>
    Public Property Extension As String
        Get
            ' Includes the dot. A FileName without any dot gives LastIndexOf -1, and Substring(-1)
            ' throws ArgumentOutOfRangeException; the Path and PlainFileName setters read this
            ' getter too.
            Return FileName.Substring(FileName.LastIndexOf("."))
        End Get
        Set(value As String)
            FileName = Path & PlainFileName & value
        End Set
    End Property

    Public Property Path As String
        Get
            ' Keeps everything up to and including the last backslash; a name without a backslash
            ' yields an empty path.
            Return FileName.Substring(0, FileName.LastIndexOf("\") + 1)
        End Get
        Set(value As String)
            FileName = value & PlainFileName & Extension
        End Set
    End Property

    ''' <summary>
    ''' Returns the text between the last backslash and the last dot, or an empty string when no dot
    ''' follows the last backslash.
    ''' </summary>
    Public Property PlainFileName As String
        Get
            Dim pos As Integer = FileName.LastIndexOf("\") + 1
            Dim extPos As Integer = FileName.LastIndexOf(".") - pos
            If extPos > 0 Then
                Return FileName.Substring(pos, extPos)
            End If
            Return String.Empty
        End Get
        Set(value As String)
            ' Rebuilding goes through the Extension getter, so it needs a dot in the current
            ' FileName.
            FileName = Path & value & Extension
        End Set
    End Property

#End Region

#Region "Comparers"

    ''' <summary>
    ''' Orders participants by TotalPoints, highest first, for GetParticipantLeaderboard.
    ''' </summary>
    Private Class ParticipantScoreComparer
        Implements IComparer(Of TTParticipant)

        Public Function Compare(x As TTParticipant, y As TTParticipant) As Integer Implements IComparer(Of TTParticipant).Compare
            If x.TotalPoints > y.TotalPoints Then
                Return -1
            ElseIf x.TotalPoints < y.TotalPoints Then
                Return 1
            Else
                ' Ties are broken by a binary, case-sensitive DisplayName comparison, so "Zoe"
                ' sorts before "adam" because uppercase letters have lower codes.
                Return StrComp(x.DisplayName, y.DisplayName, CompareMethod.Binary)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders teams by TeamScore, highest first, using the non-responder setting fixed when the
    ''' comparer is created.
    ''' </summary>
    Private Class TeamScoreComparer
        Implements IComparer(Of TTTeam)

        Private _includeNonResponders As Boolean

        Public Sub New(IncludeNonResponders As Boolean)
            _includeNonResponders = IncludeNonResponders
        End Sub

        ''' <summary>
        ''' Scores are recomputed for every comparison and never cached, so sorting many teams
        ''' repeats the TeamScore work.
        ''' </summary>
        Public Function Compare(x As TTTeam, y As TTTeam) As Integer Implements IComparer(Of TTTeam).Compare
            Dim xScore As Double = x.TeamScore(_includeNonResponders)
            Dim yScore As Double = y.TeamScore(_includeNonResponders)
            If xScore > yScore Then
                Return -1
            ElseIf xScore < yScore Then
                Return 1
            Else
                Return StrComp(x.TeamName, y.TeamName, CompareMethod.Binary)
            End If
        End Function
    End Class

#End Region
End Class
