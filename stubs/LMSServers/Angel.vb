' Part of the LMS servers stand-in: Angel's web service (/api/V8.0/Phoenix.asmx, document SOAP in tempuri.org), which
' answers each call with a response document (status, responsedata) carried as text in {operation}Result.
Imports System.Xml.Linq

Partial Public Class LMSServer

    Private Function Angel(c As SoapCall) As XElement
        Dim ns As XNamespace = "http://tempuri.org/"
        Dim user As User = SessionUser(SignIn(c.Text("userName"), c.Text("userPassword")))
        Dim response As New XElement("response")
        Dim data As New XElement("responsedata")
        Dim ok As Boolean = user IsNot Nothing
        Select Case c.Operation
            Case "UserAuthentication"
            Case "GetInstituteList"
                ok = True
                data.Add(New XElement("institutes", Institutions.Select(Function(i) New XElement("institute", New XAttribute("instituteid", i.Id), New XAttribute("institutename", i.Name)))))
            Case "GetCourseList"
                If ok Then data.Add(New XElement("lessons", Institutions.SelectMany(Function(i) i.Courses).Where(Function(k) k.Instructs(user)).Select(Function(k) New XElement("lesson",
                    New XAttribute("COURSE_ID", k.Id), New XAttribute("LESSON_ID", k.Id & "L"), New XAttribute("LESSON_TITLE", k.Name)))))
            Case "GetParticipantList"
                Dim course As Course = FindCourse(c.Text("courseId"))
                ok = ok AndAlso course IsNot Nothing AndAlso course.Instructs(user)
                If ok Then data.Add(New XElement("participants", course.Members.Select(Function(m) New XElement("participant",
                    New XAttribute("Role", m.Role), New XAttribute("rights", If(m.Role = "INSTRUCTOR", "16", "2")), New XAttribute("firstName", m.User.FirstName),
                    New XAttribute("lastName", m.User.LastName), New XAttribute("deviceId", String.Join(",", m.User.Devices)), New XAttribute("userId", m.User.UserName)))))
            Case "ExportGrades"
                Dim code As String = If(ok, ImportExportData(SignIn(c.Text("userName"), c.Text("userPassword")), XElement.Parse(c.Text("exportValue"))), "EG1002")
                ok = code = "0"
                If Not ok Then data.Add(New XElement("error", New XElement("errorcode", code)))
            Case Else
                Return Nothing
        End Select
        response.Add(New XElement("status", If(ok, "success", "failure")), data)
        Return New XElement(ns + (c.Operation & "Response"), New XElement(ns + (c.Operation & "Result"), response.ToString()))
    End Function

End Class
