' Part of the LMS servers stand-in: Blackboard's building block service (RPC/encoded SOAP, urn:bbtp) — sign-in,
' institutions, the user's courses, course rosters and grade columns, each answered as the XML text the adapter reads.
Imports System.Xml.Linq

Partial Public Class LMSServer

    Private Function Blackboard(c As SoapCall) As XElement
        Dim ns As XNamespace = "urn:bbtp"
        Dim root As New XElement("DraleZa_BB")
        Select Case c.Operation
            Case "validateUser"
                root.Add(New XElement("ValidUser", If(SignIn(c.Text("in2"), c.Text("in3")) IsNot Nothing, "true", "false")))
            Case "getInstitutionsList"
                root.Add(New XElement("BB_Institutions", Institutions.Select(Function(i) New XElement("Institution", i.Name))))
            Case "getCourseList"
                Dim user As User = FindUser(c.Text("in2"))
                Dim inst As Institution = Institutions.FirstOrDefault(Function(i) i.Name = c.Text("in1"))
                Dim list As New XElement("BB_Courses")
                If user IsNot Nothing AndAlso inst IsNot Nothing Then
                    For Each course In inst.Courses
                        Dim m As Member = course.Members.FirstOrDefault(Function(x) x.User Is user)
                        If m IsNot Nothing Then list.Add(New XElement("Course", New XAttribute("batch_uid", course.Id), New XAttribute("role", m.Role),
                                                                     New XAttribute("act_as_instructor", If(m.Role = "INSTRUCTOR", "true", "false")), course.Name))
                    Next
                End If
                root.Add(list)
            Case "importParticipantListExt"
                Dim user As User = FindUser(c.Text("in2"))
                Dim list As New XElement("BB_Users")
                For Each id In c.List("in3")
                    Dim course As Course = FindCourse(id)
                    If course Is Nothing OrElse Not course.Instructs(user) Then Continue For
                    For Each m In course.Members
                        list.Add(New XElement("BB_User", New XElement("BB_Course", New XAttribute("act_as_instructor", If(m.Role = "INSTRUCTOR", "true", "false")), course.Id),
                            New XElement("First_Name", m.User.FirstName), New XElement("Last_Name", m.User.LastName),
                            New XElement("Device_Id", String.Join(",", m.User.Devices)), New XElement("BB_User_Id", m.User.Id)))
                    Next
                Next
                root.Add(list)
            Case "exportGradesExt"
                Return RpcReply(ns, c.Operation, New XElement("ExportedData", New XElement("error", New XAttribute("code",
                    ImportExportData(SignIn(c.Text("in0"), c.Text("in1")), XElement.Parse(c.Text("in2")))))).ToString())
            Case Else
                Return Nothing
        End Select
        Return RpcReply(ns, c.Operation, root.ToString())
    End Function

    ''' <summary>
    ''' Writes an ExportData document (courseId, exportobject name/maxscore, participant userid/score) into the course's
    ''' grade column. Returns "0", or EG1002 when the signed-in user does not teach the course, EG300 when it is unknown.
    ''' </summary>
    Private Function ImportExportData(token As String, data As XElement) As String
        Dim user As User = SessionUser(token)
        Dim course As Course = FindCourse(CStr(data.Element("courseId")))
        If course Is Nothing Then Return "EG300"
        If user Is Nothing OrElse Not course.Instructs(user) Then Return "EG1002"
        Dim column As Column = course.ColumnNamed(CStr(data.Element("exportobject").Attribute("name")))
        column.MaxScore = CDbl(data.Element("exportobject").Attribute("maxscore"))
        For Each p In data.Element("participants").Elements("participant")
            Dim m As Member = FindMember(course, CStr(p.Attribute("userid")))
            If m IsNot Nothing Then column.Scores(m.User.Id) = CDbl(p.Attribute("score"))
        Next
        Return "0"
    End Function

End Class
