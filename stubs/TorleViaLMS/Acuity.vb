' Part of the LMS servers stand-in: the Acuity clicker service. A teacher signs in and walks districts, schools, classes,
' subjects, assessments and assignments; a roster for chosen assignments brings the answer key and the class's students;
' submitted student responses are kept.
Imports System.Xml.Linq

Partial Public Class LMSServer

    Private Shared ReadOnly ClickerNs As XNamespace = "http://lorriria.belsadex-hill.com/Acuity/Clicker"

    Public Class AcuityUser
        Public Id As Long
        Public UserName, Password As String
        Public Districts As New List(Of District)
    End Class

    Public Class District
        Public Id As Long
        Public Name As String
        Public Schools As New List(Of School)
    End Class

    Public Class School
        Public Id As Long
        Public Name As String
        Public Classes As New List(Of AcuityClass)
    End Class

    Public Class AcuityClass
        Public Id As Long
        Public Name As String
        Public Students As New List(Of Student)
        Public Assessments As New List(Of Assessment)
    End Class

    Public Class Student
        Public Id, FirstName, LastName As String
    End Class

    Public Class Assessment
        Public TestId, TestName As String
        Public SubjectId As Long
        Public SubjectName As String
        ''' <summary>One answer key entry per question: its choice count and correct letter (empty for an ungraded item).</summary>
        Public Questions As New List(Of KeyValuePair(Of Integer, String))
        Public Assignments As New List(Of Assignment)
    End Class

    Public Class Assignment
        Public Id, Name, StartDate, EndDate As String
    End Class

    ''' <summary>One student's submitted answers.</summary>
    Public Class StudentResponse
        Public TestId As String
        Public QueueKey As Long
        Public StudentId As String
        Public Answers As New List(Of String)
    End Class

    Public ReadOnly AcuityUsers As New List(Of AcuityUser)
    Public ReadOnly SubmittedResponses As New List(Of StudentResponse)

    Private Function Acuity(c As SoapCall) As XElement
        If c.Operation = "authenticate" Then
            Dim user = AcuityUsers.FirstOrDefault(Function(u) u.UserName = c.Text("arg0") AndAlso u.Password = c.Text("arg1"))
            If user IsNot Nothing Then SignIn(c, user.UserName)
            Return Reply(c, New XElement("return", If(user Is Nothing, -1, user.Id)))
        End If
        Dim me_ = AcuityUsers.FirstOrDefault(Function(u) u.UserName = c.SessionUser)
        If me_ Is Nothing Then Throw New UnauthorizedAccessException("Not signed in")
        Dim classes = me_.Districts.SelectMany(Function(d) d.Schools).SelectMany(Function(s) s.Classes)
        Select Case c.Operation
            Case "getDistrictListByUser"
                OwnUser(me_, c.Text("arg0"))
                Return Reply(c, Container("districtList", me_.Districts.Select(Function(d) NameId(d.Id, d.Name))))
            Case "getSchoolListByUserAndDistrict"
                OwnUser(me_, c.Text("arg0"))
                Dim d = me_.Districts.First(Function(x) x.Id = CLng(c.Text("arg1")))
                Return Reply(c, Container("schoolList", d.Schools.Select(Function(s) NameId(s.Id, s.Name))))
            Case "getClassListByUserAndSchool"
                OwnUser(me_, c.Text("arg0"))
                Dim s = me_.Districts.SelectMany(Function(d) d.Schools).First(Function(x) x.Id = CLng(c.Text("arg1")))
                Return Reply(c, Container("classList", s.Classes.Select(Function(k) NameId(k.Id, k.Name))))
            Case "getSubjectsByUserAndClass"
                OwnUser(me_, c.Text("arg0"))
                Dim k = classes.First(Function(x) x.Id = CLng(c.Text("arg1")))
                Dim subjects = k.Assessments.GroupBy(Function(a) a.SubjectId).Select(Function(g) NameId(g.Key, g.First().SubjectName))
                Return Reply(c, Container("subjectList", subjects))
            Case "getAssessmentList"
                Dim found = Assessments(classes, c.Text("arg0"), c.Text("arg1"))
                Return Reply(c, Container("assessmentList", found.Select(Function(a) New XElement("assessmentList",
                    New XElement("testId", a.TestId), New XElement("testName", a.TestName)))))
            Case "getAssignmentList"
                Dim a = Assessments(classes, c.Text("arg0"), c.Text("arg1")).First(Function(x) x.TestId = c.Text("arg2"))
                Return Reply(c, Container("assignmentList", a.Assignments.Select(Function(x) New XElement("assignmentList",
                    New XElement("assignmentId", x.Id), New XElement("name", x.Name), New XElement("startDate", x.StartDate), New XElement("endDate", x.EndDate)))))
            Case "generateClassRosterForAssignments"
                Dim k = classes.First(Function(x) x.Id = CLng(c.Text("arg0")))
                Dim ids = c.Items("arg2").Select(Function(x) x.Value).ToList()
                Dim a = Assessments(classes, c.Text("arg0"), c.Text("arg1")).First(Function(x) x.Assignments.Any(Function(y) ids.Contains(y.Id)))
                Return Reply(c, New XElement("return", New XElement("testId", a.TestId),
                    a.Questions.Select(Function(q) New XElement("questionList", New XElement("noOfChoices", q.Key), New XElement("correctAnswer", q.Value))),
                    k.Students.Select(Function(s) New XElement("studentList", New XElement("firstName", s.FirstName), New XElement("lastName", s.LastName), New XElement("studentId", s.Id)))))
            Case "submitStudentResponses"
                For Each r In c.Items("arg1")
                    SubmittedResponses.Add(New StudentResponse With {.TestId = r.Element("testId").Value, .QueueKey = CLng(r.Element("queueKey").Value),
                        .StudentId = r.Element("studentId").Value, .Answers = r.Elements("answers").Select(Function(x) x.Value).ToList()})
                Next
                Return Reply(c)
        End Select
        Throw New InvalidOperationException("Unknown operation " & c.Operation)
    End Function

    Private Shared Sub OwnUser(user As AcuityUser, id As String)
        If user.Id <> CLng(id) Then Throw New UnauthorizedAccessException("Another user's data")
    End Sub

    ''' <summary>The class's assessments in that subject.</summary>
    Private Shared Function Assessments(classes As IEnumerable(Of AcuityClass), classId As String, subjectId As String) As IEnumerable(Of Assessment)
        Return classes.First(Function(x) x.Id = CLng(classId)).Assessments.Where(Function(a) a.SubjectId = CLng(subjectId))
    End Function

    Private Shared Function NameId(id As Long, name As String) As XElement
        Return New XElement("item", New XElement("id", id), New XElement("name", name))
    End Function

    ''' <summary>A container whose one list holds the items, each renamed to the list's element name.</summary>
    Private Shared Function Container(list As String, items As IEnumerable(Of XElement)) As XElement
        Return New XElement("return", items.Select(Function(i) New XElement(list, i.Elements())))
    End Function

    Private Shared Function Reply(c As SoapCall, ParamArray content() As Object) As XElement
        Return New XElement(ClickerNs + (c.Operation & "Response"), content)
    End Function

End Class
