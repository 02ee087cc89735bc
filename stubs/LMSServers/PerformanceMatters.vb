' Part of the LMS servers stand-in: Performance Matters' services (RPC/encoded SOAP under /ws/turning/: login.cfc,
' menuSelections.cfc, tests.cfc). Each answer is a StructMap whose third entry, "pmdoc", is the XML the adapter reads.
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq

Partial Public Class LMSServer

    Public Const DistrictId As String = "1"

    Private Function PerformanceMatters(c As SoapCall, path As String) As XElement
        Dim ns As XNamespace = "http://ws/" & path.Substring(path.LastIndexOf("/"c) + 1)
        Dim user As User = SessionUser(c.Text("uSessionToken"))
        If user IsNot Nothing AndAlso CDbl(c.Text("iUserId")) <> CDbl(user.Id) Then user = Nothing
        Dim doc As New XElement("pmDoc")
        Dim ok As Boolean = True
        Select Case c.Operation
            Case "GetAuthentication"
                Dim token As String = SignIn(c.Text("sUsername"), c.Text("sPassword"))
                Dim signedIn As User = SessionUser(token)
                doc.Add(New XElement("sessionCode", token), New XElement("PMUserId", If(signedIn Is Nothing, "", signedIn.Id)),
                        New XElement("PMDistrictId", DistrictId), New XElement("serviceURL", Url), New XElement("validLogin", If(token Is Nothing, "false", "true")))
            Case "GetBuildings"
                doc.Add(New XElement("buildings", If(user Is Nothing, {}, Institutions.Where(Function(i) i.Courses.Any(Function(k) k.Instructs(user)))).
                    Select(Function(i) New XElement("building", New XElement("buildingId", i.Id), New XElement("buildingName", i.Name), New XElement("buildingType", "School")))))
            Case "GetBuildingTeacherClasses"
                Dim inst As Institution = Institutions.FirstOrDefault(Function(i) CDbl(i.Id) = CDbl(c.Text("iBuildingId")))
                Dim teacher As User = Users.FirstOrDefault(Function(u) CDbl(u.Id) = CDbl(c.Text("iTeacherId")))
                doc.Add(New XElement("classes", If(user Is Nothing OrElse inst Is Nothing, {}, inst.Courses.Where(Function(k) k.Instructs(teacher))).
                    Select(Function(k) New XElement("class", New XElement("classId", k.Id), New XElement("buildingId", inst.Id), New XElement("className", k.Name),
                                                    New XElement("studentCount", k.Members.Where(Function(m) m.Role = "STUDENT").Count())))))
            Case "GetClassStudents"
                Dim course As Course = Institutions.SelectMany(Function(i) i.Courses).FirstOrDefault(Function(k) CDbl(k.Id) = CDbl(c.Text("iClassId")))
                If user Is Nothing OrElse course Is Nothing OrElse Not course.Instructs(user) Then
                    ok = False
                Else
                    doc.Add(New XElement("students", course.Members.Where(Function(m) m.Role = "STUDENT").Select(Function(m) New XElement("student",
                        New XElement("PMStudentId", m.User.Id), New XElement("SISStudentId", m.User.UserName), New XElement("lastName", m.User.LastName),
                        New XElement("firstName", m.User.FirstName), If(m.User.Devices.Count > 0, New XElement("device_id", m.User.Devices(0)), Nothing)))))
                End If
            Case "GetCourseSubjects"
                doc.Add(New XElement("subjects", Subjects.Select(Function(s) New XElement("subject", New XElement("subjectId", s.Key), New XElement("subjectName", s.Value)))))
            Case "GetGradeLevels"
                doc.Add(New XElement("grades", GradeLevels.Select(Function(g) New XElement("grade", New XElement("gradeLevelId", g.Key), New XElement("gradeMoniker", g.Value)))))
            Case "GetSubjectGradeTests"
                Dim grades As String() = c.Text("lGradeLevelId").Split(","c)
                doc.Add(New XElement("tests", DistrictTests.Where(Function(t) CDbl(t.Subject) = CDbl(c.Text("iSubjectId")) AndAlso grades.Contains(t.Grade)).
                    Select(Function(t) New XElement("test", New XElement("testId", t.Id), New XElement("testName", t.Name)))))
            Case "AddStudentTestResults"
                ok = user IsNot Nothing
                If ok Then
                    Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore}
                    Dim results As XElement = XDocument.Load(XmlReader.Create(New StringReader(c.Text("oStudentTestResults")), settings)).Root
                    Dim test As XElement = results.Element("test")
                    Dim key As String = CStr(test.Element("PMTestId"))
                    TestResults(If(String.IsNullOrEmpty(key), CStr(test.Element("testName")), key)) = results
                End If
            Case Else
                Return Nothing
        End Select
        Return RpcReply(ns, c.Operation, New List(Of KeyValuePair(Of String, String)) From {
            New KeyValuePair(Of String, String)("returnValue", If(ok, "1", "0")), New KeyValuePair(Of String, String)("returnMessage", If(ok, "", "Not permitted")),
            New KeyValuePair(Of String, String)("pmdoc", doc.ToString())})
    End Function

End Class
