Imports System.Windows.Forms
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports Turning.TTReports

''' <summary>The HTML each report builds from a small polled session (under Mono the browser renders nothing, so the HTML is read back).</summary>
Public Class ReportTests

    ''' <summary>
    ''' A fixed start time keeps the question's start, end and response times identical on every
    ''' run.
    ''' </summary>
    Private Shared ReadOnly T0 As New Date(2024, 3, 1, 9, 0, 0)

    ''' <summary>Ann and Bob; one question "Capital?" (London, Paris correct, 10 points) that Ann gets right and Bob wrong.</summary>
    Private Shared Function PolledSession() As TTSession
        Dim s As New TTSession(TTSessionType.DraleZa) With {.Name = "Geo quiz"}
        Dim pl As New TTParticipantList With {.Name = "Geo 101"}
        pl.AddHeader(TTParticipantList.FIRST_NAME)
        pl.AddHeader(TTParticipantList.LAST_NAME)
        ' Each entry is ID, first name, last name and device ID. The responses below refer to
        ' participants by device ID.
        For Each p In {"P1:Ann:Lee:1A2B3C", "P2:Bob:Ray:4D5E6F"}
            Dim f = p.Split(":"c)
            Dim part = pl.AddParticipant()
            part.ID = f(0) : part.FirstName = f(1) : part.LastName = f(2)
            part.AssignDeviceID(f(3))
        Next
        s.ApplyParticipantList(pl)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.Text = "Capital?"
        q.AddAnswer("London", TTValueType.Incorrect)
        q.AddAnswer("Paris", TTValueType.Correct)
        q.ScoringInfo.Correct = 10
        q.Standards.Add(New TTStandard("", "GEO.1 Capitals", "Custom", ""))
        q.StartTime = T0 : q.EndTime = T0.AddSeconds(30)
        ' Answer 2 is Paris, the correct one, so this participant scores 10 points. The other
        ' participant's answer 1 is London and scores 0.
        q.AddResponse("1A2B3C", "2", T0.AddSeconds(3))
        q.AddResponse("4D5E6F", "1", T0.AddSeconds(4))
        ' Score must run after the responses are added, so that the reports read the points
        ' awarded.
        q.Score()
        Return s
    End Function

    Private Shared Function Shown(reports As TTReports, s As TTSession) As String
        ' The report list must be loaded and the session set before DisplayReport builds the HTML
        ' that ReportHTML returns.
        reports.LoadAvailableReports()
        reports.SetSession(s, Nothing)
        reports.DisplayReport()
        Return reports.ReportHTML
    End Function

    <Fact>
    Public Sub SessionSummaryShowsTotalsAndEachQuestionsResults()
        Dim html = Shown(New TTReports, PolledSession())
        Assert.Contains("Geo quiz", html)
        ' One of two participants is correct, so (10 + 0) / 2 out of 10 points gives 50.00%. Paris
        ' was chosen once in two responses, which also gives 50.00%.
        Assert.Contains("<td>Average Score</td><td>50.00%</td>", html)
        Assert.Contains("1. Capital?", html)
        Assert.Contains("Percent Correct: 50.00%", html)
        Assert.Contains("<td><span class=""correct"">&#x2713; 2. Paris</span></td><td>1</td><td>50.00%</td>", html)
    End Sub

    <Fact>
    Public Sub WithoutAnInstructorLicenceOnlyTheQuestionListsAreOffered()
        Dim reports As New TTReports
        Dim s = PolledSession()
        ' Called before Shown loads the available reports, so what it finds can limit which
        ' reports are offered.
        reports.CheckLicensing(s)
        Dim html = Shown(reports, s)
        Assert.DoesNotContain("Average Score", html)
        Assert.Contains("Teacher Copy", html)
    End Sub

    <Fact>
    Public Sub ParticipantReportGivesEachParticipantsScoresAgainstTheCourse()
        Dim s = PolledSession()
        ' With a benchmark of 60 and ranges starting at 0 and 50, a 100% score reads +40.00% and
        ' falls in Pass. A 0% score reads -60.00% and falls in Retake.
        Dim course As New TTCourse(Guid.NewGuid, s.ParticipantList) With {.Benchmark = 60}
        course.Ranges.Add(New TTCourse.Range(0, "Retake"))
        course.Ranges.Add(New TTCourse.Range(50, "Pass"))
        course.BuildNewMetadata(s, Nothing)
        Dim report As New TTParticipantReport With {.Course = course, .ShowPerformancePoints = True, .ShowBenchmark = True, .ShowPerformanceScale = True}
        report.InitiateReport(New WebBrowser, False)
        ' Splitting on the page opener gives the text before the first page plus one piece per
        ' participant. Two participants therefore give three pieces.
        Dim pages = report.HTML.Split({"<div class=""page"">"}, StringSplitOptions.None)
        Assert.Equal(3, pages.Length)
        Assert.Contains("<h3>Lee, Ann</h3>", pages(1))
        Assert.Contains("<td>Geo quiz</td><td>" & s.CreationDate.ToShortDateString & "</td><td>10 / 10</td><td>10 / 10</td>", pages(1))
        Assert.Contains("<td>Benchmark</td><td>+40.00%</td>", pages(1))
        Assert.Contains("<td>Performance Scale</td><td>Pass</td>", pages(1))
        Assert.Contains("<td>Total</td><td>0 / 10</td>", pages(2))
        Assert.Contains("<td>Benchmark</td><td>-60.00%</td>", pages(2))
        Assert.Contains("<td>Performance Scale</td><td>Retake</td>", pages(2))
    End Sub

    <Fact>
    Public Sub StudentCopyHidesTheAnswersTheTeacherCopyMarks()
        Dim s = PolledSession()
        Dim student As New TTStudentQuestionListReport
        student.SetSession(s, Nothing)
        student.InitiateReport(New WebBrowser, False)
        Dim teacher As New TTTeacherQuestionListReport With {.ShowStandards = True, .ShowMaxPoints = True}
        teacher.SetSession(s, Nothing)
        teacher.InitiateReport(New WebBrowser, False)
        For Each html In {student.HTML, teacher.HTML}
            Assert.Contains("Capital?", html)
            Assert.Contains("Paris", html)
        Next
        ' The &#x2713; check mark is placed beside correct answers. It and the standards appear
        ' only in the teacher copy.
        Assert.DoesNotContain("&#x2713;", student.HTML)
        Assert.DoesNotContain("GEO.1", student.HTML)
        Assert.Contains("&#x2713;", teacher.HTML)
        Assert.Contains("Standards: GEO.1 Capitals", teacher.HTML)
        Assert.Contains("Max Points: 10", teacher.HTML)
    End Sub

    <Fact>
    Public Sub AnswerKeyGivesEachVersionsOwnBullets()
        Dim s = PolledSession()
        Dim q = DirectCast(s.Questions.First, MultiChoiceQuestion)
        Dim vq = DirectCast(s.AddVersion("1").AddQuestion(q), TTVersionedMultiChoiceQuestion)
        ' Swaps the answer order in version 1, so Paris is bullet 2 in the base session and bullet
        ' 1 in the version.
        vq.MapAnswers({1, 0})
        Dim key As New TTAnswerKeyQuestionListReport
        key.SetSession(s, Nothing)
        key.InitiateReport(New WebBrowser, False)
        Assert.Contains("<td>1</td><td>Capital?</td><td>2. Paris</td>", key.HTML)
        ' The same report object is pointed at the version and rebuilt, so its HTML now uses the
        ' version's bullets.
        key.SetSession(s.Version("1"), Nothing)
        key.InitiateReport(New WebBrowser, False)
        Assert.Contains("<td>1</td><td>Capital?</td><td>1. Paris</td>", key.HTML)
    End Sub

End Class
