' Part of the LMS servers stand-in: the single-sign-on integration (REST/JSON under each LMS's endpoint path) — the
' sign-in page that sets the DraleZaUserToken cookie, institutions, courses, rosters and grade uploads; and the gradebook server.
Imports System.Net
Imports System.Web
Imports Newtonsoft.Json.Linq

Partial Public Class LMSServer

    Public Const BlackboardSSOPath As String = "webapps/ttss-Blackboard-DraleZa-bb_bb60/garbeno"
    Public Const SakaiSSOPath As String = "garbeno-tool"
    Public Const MoodleSSOPage As String = "/mod/garbeno/valdturning.php"
    Private Const TokenCookie As String = "DraleZaUserToken"

    Private Shared Function Status(code As Integer) As JObject
        Return New JObject(New JProperty("status", New JObject(New JProperty("statusCode", CStr(code)), New JProperty("statusValue", If(code = 200, "OK", "Error")))))
    End Function

    Private Sub HandleSSO(request As HttpListenerRequest, path As String, body As String, reply As Reply)
        Dim endpoint As String = path.Substring(0, path.LastIndexOf("/"c))
        Dim q = request.QueryString
        Dim user As User = SessionUser(q("token"))
        Dim result As JObject = Status(200)
        reply.ContentType = "application/json"
        Select Case If(path = MoodleSSOPage, "loginpage", path.Substring(path.LastIndexOf("/"c) + 1))
            Case "login"
                result("ssoAuthUrl") = endpoint & "/loginpage"
            Case "loginpage"
                ' The browser page: the form's fields sign in; a valid token cookie keeps the user signed in.
                reply.ContentType = "text/html"
                Dim token As String = SignIn(q("username"), q("password"))
                Dim cookie As Cookie = request.Cookies(TokenCookie)
                If token Is Nothing AndAlso cookie IsNot Nothing AndAlso SessionUser(cookie.Value) IsNot Nothing Then token = cookie.Value
                If token IsNot Nothing Then
                    reply.Cookies.Add(New Cookie(TokenCookie, token))
                    reply.Body = "<html><body>Signed in as " & HttpUtility.HtmlEncode(SessionUser(token).UserName) & "</body></html>"
                Else
                    If cookie IsNot Nothing Then reply.Cookies.Add(New Cookie(TokenCookie, "") With {.Expired = True})
                    reply.Body = "<html><body><form method=""get"" action=""" & path & """><input name=""username""/><input name=""password"" type=""password""/><input type=""submit""/></form></body></html>"
                End If
                Return
            Case "institute"
                If user Is Nothing Then reply.Status = 401 : Return
                result("institutes") = New JArray(Institutions.Where(Function(i) i.Courses.Any(Function(c) c.Members.Any(Function(m) m.User Is user))).
                    Select(Function(i) New JObject(New JProperty("instituteId", i.Id), New JProperty("instituteName", i.Name))))
            Case "course"
                If user Is Nothing Then reply.Status = 401 : Return
                Dim inst As Institution = Institutions.FirstOrDefault(Function(i) i.Id = q("institutionId"))
                Dim courses As New JArray()
                If inst IsNot Nothing Then
                    For Each c In inst.Courses
                        Dim m As Member = c.Members.FirstOrDefault(Function(x) x.User Is user)
                        If m IsNot Nothing Then courses.Add(New JObject(New JProperty("courseId", c.Id), New JProperty("courseName", c.Name), New JProperty("role", m.Role)))
                    Next
                End If
                result("courses") = courses
            Case "participant"
                If user Is Nothing Then reply.Status = 401 : Return
                Dim course As Course = FindCourse(q("courseId"))
                If course Is Nothing OrElse Not course.Instructs(user) Then reply.Status = 403 : Return
                result("courses") = New JArray(New JObject(New JProperty("courseId", course.Id), New JProperty("courseName", course.Name),
                    New JProperty("participants", New JArray(course.Members.Select(Function(m) New JObject(
                        New JProperty("userId", m.User.Id), New JProperty("batchUserId", m.User.UserName), New JProperty("firstName", m.User.FirstName),
                        New JProperty("lastName", m.User.LastName), New JProperty("emailAddress", m.User.Email), New JProperty("role", m.Role),
                        New JProperty("isInstructor", If(m.Role = "INSTRUCTOR", "true", "false"))))))))
            Case "grades"
                Dim upload As JObject = JObject.Parse(body)
                user = SessionUser(CStr(upload("token")))
                For Each grade As JObject In upload("grades")
                    Dim course As Course = FindCourse(CStr(grade("courseId")))
                    If course Is Nothing OrElse user Is Nothing OrElse Not course.Instructs(user) Then
                        result = Status(403)
                        Exit For
                    End If
                    Dim column As Column = course.ColumnNamed(CStr(grade("gradeName")))
                    column.MaxScore = CDbl(grade("maxValue"))
                    If grade("participants") IsNot Nothing Then
                        For Each p In grade("participants")
                            Dim m As Member = FindMember(course, CStr(p("userId")))
                            If m IsNot Nothing Then column.Scores(m.User.Id) = CDbl(p("score"))
                        Next
                    End If
                Next
            Case Else
                reply.Status = 404
                Return
        End Select
        reply.Body = result.ToString(Newtonsoft.Json.Formatting.None)
    End Sub

    ''' <summary>The gradebook server: POST /gradebook/courses/{course}/columns/{column} with the column's JSON document.</summary>
    Private Sub HandleGradebook(request As HttpListenerRequest, path As String, body As String, reply As Reply)
        Dim parts As String() = path.Split("/"c)
        reply.ContentType = "application/json"
        If request.HttpMethod <> "POST" OrElse parts.Length <> 6 OrElse parts(2) <> "courses" OrElse parts(4) <> "columns" Then
            reply.Status = 404
            Return
        End If
        Gradebook(parts(3) & "/" & Uri.UnescapeDataString(parts(5))) = JObject.Parse(body)
        reply.Body = "{}"
    End Sub

End Class
