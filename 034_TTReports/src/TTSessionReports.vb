' The results reports the TTReports control lists for a polled session: its summary with each question's results, and its participants' scores.

''' <summary>The session's totals, then each question with how its answers were chosen.</summary>
Friend Class TTSessionSummaryReport
    Inherits TTBaseSessionReport

    Public Overrides ReadOnly Property ReportName As String
        Get
            Return My.Resources.Localization.SessionSummary
        End Get
    End Property

    ''' <summary>
    ''' Writes the heading, then a table of session totals, then for each question a numbered h3 and
    ''' a table of its answers. Every piece of text taken from the session is HTML-encoded before it
    ''' goes into the markup.
    ''' </summary>
    Protected Overrides Sub BuildBody(ByVal sb As StringBuilder)
        AppendHeading(sb)
        ' TryCast gives Nothing when the session info is of another type, so the Course row is
        ' left out rather than failing.
        Dim oInfo = TryCast(_sessionInfo, TTSessionInfo)
        sb.AppendLine("<table>")
        If oInfo IsNot Nothing AndAlso oInfo.Course IsNot Nothing Then AppendRow(sb, False, Encode(My.Resources.Localization.Course), Encode(oInfo.Course.Name))
        AppendRow(sb, False, Encode(My.Resources.Localization.Questions), CStr(_questionList.Questions.Count))
        ' Shown as active over all, e.g. "18 / 20".
        AppendRow(sb, False, Encode(My.Resources.Localization.Participants), _questionList.ActiveParticipantsCount & " / " & _questionList.ParticipantCount)
        AppendRow(sb, False, Encode(My.Resources.Localization.PointsPossible), CStr(_questionList.BaseSession.CalculatedPoints))
        AppendRow(sb, False, Encode(My.Resources.Localization.AverageScore), Percent(_questionList.AverageScore))
        sb.AppendLine("</table>")

        ' Questions are numbered from 1 in list order.
        Dim n As Integer = 0
        For Each q In _questionList.Questions
            n += 1
            Dim results As TTResults = q.GetResults()
            sb.AppendLine("<h3>" & n & ". " & Encode(q.Text) & "</h3>")
            sb.Append("<p>" & Encode(My.Resources.Localization.Responses) & ": " & q.ResponseCount)
            If q.Base.IsGraded Then sb.Append(" - " & Encode(My.Resources.Localization.PercentCorrect) & ": " & Percent(q.PercentCorrect))
            sb.AppendLine("</p>")
            sb.AppendLine("<table>")
            AppendRow(sb, True, Encode(My.Resources.Localization.Answer), Encode(My.Resources.Localization.Responses), "%")
            For Each r In results.Results
                ' The bullet is shown only when it differs from the name: bullet "A" with name
                ' "Yes" gives "A. Yes", while bullet "Yes" with name "Yes" gives "Yes".
                Dim sAnswer As String = If(r.Bullet = r.Name, r.Name, r.Bullet & ". " & r.Name)
                Dim sCell As String = Encode(sAnswer)
                ' The text is encoded before the span is wrapped round it, so the span markup is
                ' not escaped; &#x2713; is a check mark.
                If r.ValueType = TTValueType.Correct Then sCell = "<span class=""correct"">&#x2713; " & sCell & "</span>"
                ' The share is of responders, not of answers: 3 of 12 responders gives 0.25. With
                ' no responders it is 0 instead of dividing by zero.
                AppendRow(sb, False, sCell, CStr(r.Count), Percent(If(results.Responders > 0, r.Count / results.Responders, 0)))
            Next
            sb.AppendLine("</table>")
        Next
    End Sub
End Class

''' <summary>Each participant of the session with their points and correct answers.</summary>
Friend Class TTSessionParticipantsReport
    Inherits TTBaseSessionReport

    Public Overrides ReadOnly Property ReportName As String
        Get
            Return My.Resources.Localization.ParticipantScores
        End Get
    End Property

    Protected Overrides Sub BuildBody(ByVal sb As StringBuilder)
        AppendHeading(sb)
        sb.AppendLine("<table>")
        AppendRow(sb, True, Encode(My.Resources.Localization.Participant), Encode(My.Resources.Localization.ID), Encode(My.Resources.Localization.Device),
                  Encode(My.Resources.Localization.Points), Encode(My.Resources.Localization.Correct), Encode(My.Resources.Localization.PercentCorrect))
        ' Only active participants are listed, sorted by display name.
        For Each p In _questionList.ActiveParticipants.OrderBy(Function(x) x.DisplayName)
            AppendRow(sb, False, Encode(p.DisplayName), Encode(p.ID), Encode(p.AssignedDeviceID), CStr(p.TotalPoints), CStr(p.TotalCorrect), Percent(p.PercentCorrect))
        Next
        sb.AppendLine("</table>")
    End Sub
End Class
