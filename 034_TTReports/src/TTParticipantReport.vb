' A course's report card for one participant or for every participant of its master list, one page each.

Public Class TTParticipantReport
    Inherits TTHTMLReport

    ''' <summary>
    ''' With None, BuildBody writes no participant heading; IDNamePhoto writes the display name and,
    ''' when the participant has an ID, an ID line.
    ''' </summary>
    Public Enum ParticipantInfoType
        None
        IDNamePhoto
    End Enum

    ''' <summary>
    ''' Score lists one row per grade entry, and AnswerSummary adds each session's answers after the
    ''' totals. Summary leaves out the per-session table and keeps only the totals.
    ''' </summary>
    Public Enum SessionDetailsType
        Score
        AnswerSummary
        Summary
    End Enum

    Public Property Course As TTCourse
    ''' <summary>Nothing reports on every participant of the course's master list.</summary>
    Public Property SelectedParticipant As TTParticipant
    Public Property ParticipantInfo As ParticipantInfoType = ParticipantInfoType.IDNamePhoto
    Public Property SessionDetails As SessionDetailsType = SessionDetailsType.Score
    Public Property ShowPerformancePoints As Boolean
    Public Property ShowAttendancePoints As Boolean
    Public Property ShowBenchmark As Boolean
    Public Property ShowPerformanceScale As Boolean

    Public Overrides ReadOnly Property Title As String
        Get
            If SelectedParticipant IsNot Nothing Then Return SelectedParticipant.DisplayName
            Return Course.Name
        End Get
    End Property

    Protected Overrides Sub BuildBody(ByVal sb As StringBuilder)
        ' A selected participant is wrapped in a one-item array, so the same loop builds either
        ' one page or a page for each master-list participant.
        Dim participants As IEnumerable(Of TTParticipant) = If(SelectedParticipant IsNot Nothing, {SelectedParticipant}, Course.MasterList.Participants)
        For Each oPart In participants
            ' The page class breaks the printout after each participant's div.
            sb.AppendLine("<div class=""page"">")
            sb.AppendLine("<h2>" & Encode(Course.Name) & "</h2>")
            If ParticipantInfo = ParticipantInfoType.IDNamePhoto Then
                sb.AppendLine("<h3>" & Encode(oPart.DisplayName) & "</h3>")
                If Not String.IsNullOrEmpty(oPart.ID) Then sb.AppendLine("<p>" & Encode(My.Resources.Localization.ID) & ": " & Encode(oPart.ID) & "</p>")
            End If
            AppendParticipant(sb, oPart)
            sb.AppendLine("</div>")
        Next
    End Sub

    ''' <summary>Grades as the results manager counts them: excluded sessions are listed but add nothing; the percent is of the course's total points.</summary>
    Private Sub AppendParticipant(ByVal sb As StringBuilder, ByVal oPart As TTParticipant)
        ' Both sums start at zero, and only entries of sessions that are not excluded add to them.
        Dim performance, attendance As Double
        Dim entries As List(Of TTGradeEntry) = Course.GradeEntries(oPart)
        If SessionDetails <> SessionDetailsType.Summary Then
            sb.AppendLine("<table>")
            ' The header and each row add their optional columns under the same flags in the same
            ' order, so the cells stay under their headings.
            Dim header As New List(Of String) From {Encode(My.Resources.Localization.Session), Encode(My.Resources.Localization.DateText)}
            If ShowPerformancePoints Then header.Add(Encode(My.Resources.Localization.PerformancePoints))
            If ShowAttendancePoints Then header.Add(Encode(My.Resources.Localization.AttendancePoints))
            header.Add(Encode(My.Resources.Localization.Total))
            AppendRow(sb, True, header.ToArray)
            For Each oEntry In entries
                Dim oMeta As TTSessionMetaData = oEntry.Parent
                Dim cells As New List(Of String) From {Encode(oMeta.Name), oMeta.DateCreated.ToShortDateString}
                If ShowPerformancePoints Then cells.Add(oEntry.Score & " / " & oMeta.Points)
                If ShowAttendancePoints Then cells.Add(oEntry.ParticipationPoints & " / " & oMeta.ParticipationPoints)
                cells.Add(oEntry.Total & " / " & oMeta.TotalPoints)
                AppendRow(sb, False, cells.ToArray)
            Next
            sb.AppendLine("</table>")
        End If
        ' Excluded sessions still appear in the table above but are skipped here.
        For Each oEntry In entries.Where(Function(g) Not g.Parent.IsExcluded)
            performance += oEntry.Score
            attendance += oEntry.ParticipationPoints
        Next
        ' The percent is of the course's total points, not of the listed sessions' points. For
        ' example, 30 performance plus 10 attendance in a 50-point course gives 40 / 50 * 100 =
        ' 80. A course total of 0 gives 0 instead of dividing by zero.
        Dim dPercent As Double = If(Course.TotalPoints > 0, (performance + attendance) / Course.TotalPoints * 100, 0)

        sb.AppendLine("<table>")
        ' The performance maximum is the course total less the attendance maximum.
        If ShowPerformancePoints Then AppendRow(sb, False, Encode(My.Resources.Localization.PerformancePoints), performance & " / " & (Course.TotalPoints - Course.MaxAttendancePoints))
        If ShowAttendancePoints Then AppendRow(sb, False, Encode(My.Resources.Localization.AttendancePoints), attendance & " / " & Course.MaxAttendancePoints)
        AppendRow(sb, False, Encode(My.Resources.Localization.Total), (performance + attendance) & " / " & Course.TotalPoints)
        AppendRow(sb, False, "%", FormatNumber(dPercent, 2) & "%")
        If ShowBenchmark Then
            ' The difference is in percentage points: 80 against a benchmark of 75 shows +5.00%,
            ' and exactly 0 also gets a plus sign.
            Dim dBenchmark As Double = dPercent - Course.Benchmark
            AppendRow(sb, False, Encode(My.Resources.Localization.Benchmark), If(dBenchmark >= 0, "+", "") & FormatNumber(dBenchmark, 2) & "%")
        End If
        If ShowPerformanceScale Then AppendRow(sb, False, Encode(My.Resources.Localization.PerformanceScale), Encode(Course.GetPerformance(dPercent)))
        sb.AppendLine("</table>")

        ' Answers are listed for every entry, excluded sessions included.
        If SessionDetails = SessionDetailsType.AnswerSummary Then
            For Each oEntry In entries
                AppendAnswers(sb, oPart, oEntry.Parent)
            Next
        End If
    End Sub

    ''' <summary>The participant's answer to each question of the session, when the repository still has the session's file.</summary>
    Private Sub AppendAnswers(ByVal sb As StringBuilder, ByVal oPart As TTParticipant, ByVal oMeta As TTSessionMetaData)
        Dim oInfo As TTSessionInfo = FindSessionInfoByRepositoryID(oMeta.RepositoryGUID)
        Dim oSession As TTSession = If(oInfo Is Nothing, Nothing, oInfo.Session)
        ' With no repository info or no loadable session, the entry simply gets no answer table.
        If oSession Is Nothing Then Return
        ' A participant without an ID is matched by assigned device ID among the session's
        ' participants; otherwise it is matched by ID in the session's participant list.
        Dim oSessionPart As TTParticipant = If(String.IsNullOrEmpty(oPart.ID), oSession.Participants(oPart.AssignedDeviceID), oSession.ParticipantList.FindParticipantByID(oPart.ID))
        If oSessionPart Is Nothing Then Return
        sb.AppendLine("<h4>" & Encode(oMeta.Name) & "</h4>")
        sb.AppendLine("<table>")
        AppendRow(sb, True, Encode(My.Resources.Localization.Question), Encode(My.Resources.Localization.Answer), Encode(My.Resources.Localization.Points))
        For Each q As ITTQuestion In oSession.Questions
            ' Responses are looked up by the question's key as an integer; a question with no
            ' response gets a row with empty answer and points cells.
            Dim oResponse As TTResponse = oSessionPart.Responses(CInt(q.Key))
            If oResponse Is Nothing Then
                AppendRow(sb, False, Encode(q.Text), "", "")
            Else
                Dim sAnswer As String = Encode(oResponse.ReportResponse)
                ' The answer is encoded before the span is wrapped around it, so only the check
                ' mark and the class stay markup.
                If oResponse.State = TTValueType.Correct Then sAnswer = "<span class=""correct"">&#x2713; " & sAnswer & "</span>"
                AppendRow(sb, False, Encode(q.Text), sAnswer, CStr(oResponse.Points))
            End If
        Next
        sb.AppendLine("</table>")
    End Sub

End Class
