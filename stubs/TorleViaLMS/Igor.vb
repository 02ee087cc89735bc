' Part of the LMS servers stand-in: the IGOR data warehouse. Every answer is one string holding an XML document: a signed-in
' user's district, its schools, teachers, class sections (TCS), terms, assessments with their keys and the sections'
' students; inserted response batches are kept.
Imports System.Xml.Linq

Partial Public Class LMSServer

    Private Shared ReadOnly WarehouseNs As XNamespace = "http://Scantron.com/"

    Public Class IgorUser
        Public UserName, Password, DistrictCode As String
    End Class

    Public Class IgorDistrict
        Public Code As String
        Public Terms As New List(Of String)
        Public Schools As New List(Of IgorSchool)
    End Class

    Public Class IgorSchool
        Public Code, Name As String
        Public Teachers As New List(Of Teacher)
    End Class

    Public Class Teacher
        Public Id, Name As String
        Public Sections As New List(Of Section)
    End Class

    ''' <summary>A teacher's class section (TCS): its students and the assessments given to it.</summary>
    Public Class Section
        Public Id, Name As String
        Public Students As New List(Of Student)
        Public Assessments As New List(Of IgorAssessment)
    End Class

    Public Class IgorAssessment
        Public Id, Name, Term As String
        ''' <summary>One key entry per question: its choice count and the 1-based correct choice.</summary>
        Public Questions As New List(Of KeyValuePair(Of Integer, Integer))
    End Class

    Public ReadOnly IgorUsers As New List(Of IgorUser)
    Public ReadOnly IgorDistricts As New List(Of IgorDistrict)
    ''' <summary>The SessionData documents InsertResponses received.</summary>
    Public ReadOnly InsertedResponses As New List(Of XElement)

    Private Function Igor(c As SoapCall) As XElement
        If c.Operation = "AuthenticateUser" Then
            Dim user = IgorUsers.FirstOrDefault(Function(u) u.UserName = c.Text("UserName") AndAlso u.Password = c.Text("Password"))
            If user IsNot Nothing Then SignIn(c, user.UserName)
            Return Result(c, New XElement("ResponseMessage", New XElement("AuthenticateUser", If(user Is Nothing, "False", "True"))))
        End If
        Dim me_ = IgorUsers.FirstOrDefault(Function(u) u.UserName = c.SessionUser)
        If me_ Is Nothing Then Throw New UnauthorizedAccessException("Not signed in")
        Dim district = IgorDistricts.First(Function(d) d.Code = me_.DistrictCode)
        If c.Operation <> "GetUserDistrict" AndAlso c.Operation <> "GetKey" AndAlso c.Operation <> "InsertResponses" AndAlso c.Text("DistrictCode") <> district.Code Then
            Throw New UnauthorizedAccessException("Another district")
        End If
        Dim sections = district.Schools.SelectMany(Function(s) s.Teachers).SelectMany(Function(t) t.Sections)
        Select Case c.Operation
            Case "GetUserDistrict"
                Return Result(c, New XElement("ResponseMessage", New XElement("DistrictCode", district.Code)))
            Case "GetSchoolList"
                Return Result(c, List("School", district.Schools.Select(Function(s) Item("School", s.Code, s.Name))))
            Case "GetTeacherList"
                Return Result(c, List("Teacher", SchoolOf(district, c).Teachers.Select(Function(t) Item("Teacher", t.Id, t.Name))))
            Case "GetTCSList"
                Return Result(c, List("TCS", TeacherOf(district, c).Sections.Select(Function(s) Item("TCS", s.Id, s.Name))))
            Case "GetAssessmentTerms"
                Return Result(c, List("AssessmentTerm", district.Terms.Select(Function(t) Item("AssessmentTerm", t, t))))
            Case "GetAssessmentList"
                Dim section = sections.First(Function(s) s.Id = c.Text("TcsId"))
                Return Result(c, List("Assessment", section.Assessments.Where(Function(a) a.Term = c.Text("AssessmentTerm")).Select(Function(a) Item("Assessment", a.Id, a.Name))))
            Case "GetStudents"
                Dim section = TeacherOf(district, c).Sections.First(Function(s) s.Id = c.Text("TCSID"))
                Return Result(c, List("Student", section.Students.Select(Function(s) New XElement("Student", New XAttribute("id", s.Id),
                    New XElement("FirstName", s.FirstName), New XElement("LastName", s.LastName)))))
            Case "GetKey"
                Dim a = sections.SelectMany(Function(s) s.Assessments).First(Function(x) x.Id = c.Text("AssessmentID"))
                Return Result(c, New XElement("Key", New XElement("AssessmentID", a.Id),
                    a.Questions.Select(Function(q) New XElement("Question", New XElement("NumberOfChoice", q.Key), New XElement("CorrectAnswer", q.Value)))))
            Case "InsertResponses"
                Dim data = XElement.Parse(c.Text("SessionData"))
                If data.Element("DistrictCode").Value <> district.Code Then Throw New UnauthorizedAccessException("Another district")
                InsertedResponses.Add(data)
                Return Result(c, New XElement("ResponseMessage", New XElement("InsertResponses", "True")))
        End Select
        Throw New InvalidOperationException("Unknown operation " & c.Operation)
    End Function

    Private Shared Function SchoolOf(district As IgorDistrict, c As SoapCall) As IgorSchool
        Return district.Schools.First(Function(s) s.Code = c.Text("SchoolCode"))
    End Function

    Private Shared Function TeacherOf(district As IgorDistrict, c As SoapCall) As Teacher
        Return SchoolOf(district, c).Teachers.First(Function(t) t.Id = c.Text("TeacherID"))
    End Function

    Private Shared Function Item(name As String, id As String, text As String) As XElement
        Return New XElement(name, New XAttribute("id", id), text)
    End Function

    Private Shared Function List(name As String, items As IEnumerable(Of XElement)) As XElement
        Return New XElement(name & "List", items)
    End Function

    ''' <summary>The reply: opResponse holding opResult, the document as text.</summary>
    Private Shared Function Result(c As SoapCall, document As XElement) As XElement
        Return New XElement(WarehouseNs + (c.Operation & "Response"),
            New XElement(WarehouseNs + (c.Operation & "Result"), document.ToString(SaveOptions.DisableFormatting)))
    End Function

End Class
