' A report on one question list (a session or one of its versions), with the question-list reports printed from 013.

Public MustInherit Class TTBaseSessionReport
    Inherits TTHTMLReport

    Protected _questionList As ITTQuestionList
    Protected _sessionInfo As Object

    ''' <summary>The session or version to report on; sessionInfo is the repository's TTSessionInfo when the caller has one.</summary>
    Public Sub SetSession(ByVal questionList As ITTQuestionList, ByVal sessionInfo As Object)
        _questionList = questionList
        _sessionInfo = sessionInfo
    End Sub

    Public Overrides ReadOnly Property Title As String
        Get
            If _questionList Is Nothing Then Return ReportName
            Dim sName As String = _questionList.BaseSession.Name
            If _questionList.QuestionListType = ITTQuestionList.TTQuestionListType.Version Then sName &= " - " & _questionList.Text
            Return sName
        End Get
    End Property

    ''' <summary>The report's name in the reports list.</summary>
    Public MustOverride ReadOnly Property ReportName As String

    Public Overrides Function ToString() As String
        Return ReportName
    End Function

    Protected Sub AppendHeading(ByVal sb As StringBuilder)
        sb.AppendLine("<h2>" & Encode(Title) & "</h2>")
        sb.AppendLine("<p>" & Encode(ReportName) & " - " & _questionList.BaseSession.CreationDate.ToShortDateString & "</p>")
    End Sub

    ''' <summary>The inside of the body of the page the session library renders for the question.</summary>
    Protected Shared Function QuestionBody(ByVal q As ITTQuestion, ByVal showCorrectAnswer As Boolean) As String
        Dim page As String = q.GetQuestionHTML(showCorrectAnswer)
        Dim iStart As Integer = page.IndexOf("<body", StringComparison.OrdinalIgnoreCase)
        Dim iEnd As Integer = page.LastIndexOf("</body>", StringComparison.OrdinalIgnoreCase)
        If iStart < 0 OrElse iEnd < iStart Then Return page
        iStart = page.IndexOf(">"c, iStart) + 1
        Return page.Substring(iStart, iEnd - iStart)
    End Function

    ''' <summary>Each question numbered, as the session library renders it.</summary>
    Protected Sub AppendQuestions(ByVal sb As StringBuilder, ByVal showCorrectAnswer As Boolean, ByVal showStandards As Boolean, ByVal showMaxPoints As Boolean)
        Dim n As Integer = 0
        For Each q In _questionList.Questions
            n += 1
            sb.AppendLine("<div class=""question""><b>" & n & ".</b>")
            sb.AppendLine(QuestionBody(q, showCorrectAnswer))
            If showMaxPoints Then sb.AppendLine("<p>" & Encode(My.Resources.Localization.MaxPoints) & ": " & q.Base.MaxPoints & "</p>")
            If showStandards AndAlso q.Base.Standards.Count > 0 Then
                sb.AppendLine("<p>" & Encode(My.Resources.Localization.Standards) & ": " & Encode(String.Join("; ", q.Base.Standards.Select(Function(s) s.Text))) & "</p>")
            End If
            sb.AppendLine("</div>")
        Next
    End Sub

End Class

''' <summary>The question list as handed to participants: no answers marked.</summary>
Public Class TTStudentQuestionListReport
    Inherits TTBaseSessionReport

    Public Overrides ReadOnly Property ReportName As String
        Get
            Return My.Resources.Localization.StudentCopy
        End Get
    End Property

    Protected Overrides Sub BuildBody(ByVal sb As StringBuilder)
        AppendHeading(sb)
        AppendQuestions(sb, False, False, False)
    End Sub
End Class

''' <summary>The question list with the correct answers marked, and standards and points when asked.</summary>
Public Class TTTeacherQuestionListReport
    Inherits TTBaseSessionReport

    Public Property ShowStandards As Boolean
    Public Property ShowMaxPoints As Boolean

    Public Overrides ReadOnly Property ReportName As String
        Get
            Return My.Resources.Localization.TeacherCopy
        End Get
    End Property

    Protected Overrides Sub BuildBody(ByVal sb As StringBuilder)
        AppendHeading(sb)
        AppendQuestions(sb, True, ShowStandards, ShowMaxPoints)
    End Sub
End Class

''' <summary>Each question's number with its correct answers only.</summary>
Public Class TTAnswerKeyQuestionListReport
    Inherits TTBaseSessionReport

    Public Overrides ReadOnly Property ReportName As String
        Get
            Return My.Resources.Localization.AnswerKey
        End Get
    End Property

    Protected Overrides Sub BuildBody(ByVal sb As StringBuilder)
        AppendHeading(sb)
        sb.AppendLine("<table>")
        AppendRow(sb, True, "#", Encode(My.Resources.Localization.Question), Encode(My.Resources.Localization.CorrectAnswer))
        Dim n As Integer = 0
        For Each q In _questionList.Questions
            n += 1
            AppendRow(sb, False, CStr(n), Encode(q.Text), Encode(CorrectAnswer(q)))
        Next
        sb.AppendLine("</table>")
    End Sub

    ''' <summary>The bullets and texts of the correct answers (in this version's order), else the keywords or values the question accepts.</summary>
    Private Shared Function CorrectAnswer(ByVal q As ITTQuestion) As String
        Dim mc = TryCast(q, ITTMultiChoiceQuestion)
        If mc IsNot Nothing Then
            Dim answers = mc.MultichoiceBase.Answers.Where(Function(a) a.IsCorrect).Select(Function(a) mc.GetBullet(a) & ". " & a.Text).ToList
            answers.Sort()
            If answers.Count > 0 Then Return String.Join(", ", answers)
        End If
        Return q.GetResults().CorrectValues
    End Function
End Class
