' Part of the LMS servers stand-in: the registration services that Brightspace and Canvas integrations answer
' (document/literal SOAP in service.garbeno.com), Canvas's OAuth pages under /canvas/, and Sakai's tool service
' (/pridaria-tool/ws/phoenix). Each reply is the XML text the adapter reads, in the envelope of its LMS.
Imports System.Net
Imports System.Web
Imports System.Xml.Linq
Imports Newtonsoft.Json.Linq

Partial Public Class LMSServer

    ''' <summary>The sign-in type Brightspace reports (LDAP, CAS and SHIBBOLETH go through the browser; others by password).</summary>
    Public BrightspaceSignIn As String = "FORM"
    Public Const CanvasClientId As String = "draleza"
    Public Const CanvasClientSecret As String = "canvas-secret"
    ''' <summary>Canvas OAuth codes issued and not yet exchanged: code to session token.</summary>
    Private ReadOnly _codes As New Dictionary(Of String, String)

    ''' <summary>
    ''' Canvas's OAuth host (its own port): a plain HTTP/1.1 responder on a TcpListener, since the token exchange is a POST
    ''' that sends no Content-Length, which HttpListener refuses.
    ''' </summary>
    Public ReadOnly Property CanvasOAuthUrl As String
        Get
            Return "http://127.0.0.1:" & CType(_oauth.LocalEndpoint, IPEndPoint).Port & "/canvas"
        End Get
    End Property

    Private Sub ServeCanvasOAuth()
        While True
            Dim client As Sockets.TcpClient
            Try
                client = _oauth.AcceptTcpClient()
            Catch ex As Exception
                Return
            End Try
            Using client
                Dim stream As IO.Stream = client.GetStream()
                Dim reader As New IO.StreamReader(stream, Text.Encoding.ASCII)
                Try
                    Dim parts As String() = reader.ReadLine().Split(" "c)
                    Dim length As Integer = 0
                    Dim line As String = reader.ReadLine()
                    While Not String.IsNullOrEmpty(line)
                        If line.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then length = CInt(line.Substring(15).Trim())
                        line = reader.ReadLine()
                    End While
                    ' The body is read only to get past it, then dropped, so the token exchange
                    ' sees query-string parameters alone, whereas Canvas also takes them
                    ' form-encoded in the POST body.
                    If length > 0 Then reader.ReadBlock(New Char(length - 1) {}, 0, length)
                    Dim target As New Uri("http://127.0.0.1" & parts(1))
                    Dim reply As New Reply()
                    SyncLock Me
                        HandleCanvasOAuth(parts(0), target.AbsolutePath, HttpUtility.ParseQueryString(target.Query), reply)
                    End SyncLock
                    Dim body As Byte() = Text.Encoding.UTF8.GetBytes(reply.Body)
                    Dim head As String = "HTTP/1.1 " & reply.Status & " " & CType(reply.Status, HttpStatusCode).ToString() & vbCrLf & "Content-Type: " & reply.ContentType & vbCrLf &
                        "Content-Length: " & body.Length & vbCrLf & If(reply.Location Is Nothing, "", "Location: " & reply.Location & vbCrLf) & "Connection: close" & vbCrLf & vbCrLf
                    Dim headBytes As Byte() = Text.Encoding.ASCII.GetBytes(head)
                    stream.Write(headBytes, 0, headBytes.Length)
                    stream.Write(body, 0, body.Length)
                Catch ex As Exception
                    ' A broken request gets no answer.
                End Try
            End Using
        End While
    End Sub

    Private Shared Function Participants(course As Course, studentRole As String, detail As String) As XElement
        Return New XElement("participants", course.Members.Select(Function(m) New XElement("participant", New XAttribute("userid", m.User.Id),
            New XElement(detail, New XAttribute("roletype", If(m.Role = "STUDENT", studentRole, m.Role)), New XAttribute("firstname", m.User.FirstName),
                New XAttribute("lastname", m.User.LastName), New XAttribute("firstName", m.User.FirstName), New XAttribute("lastName", m.User.LastName),
                New XAttribute("deviceId", String.Join(",", m.User.Devices)), New XAttribute("email", If(m.User.Email, "")), New XAttribute("Username", m.User.UserName)))))
    End Function

    ''' <summary>Brightspace (root "d2l") and Canvas (root "canvas") registration services.</summary>
    Private Function Registration(c As SoapCall, root As String) As XElement
        Dim ns As XNamespace = "http://service.garbeno.com"
        Dim canvas As Boolean = root = "canvas"
        Dim token As String = If(canvas, c.Text("token"), SignIn(If(c.Text("userId"), c.Text("ldapUserId")), If(c.Text("password"), c.Text("ldapUserKey"))))
        Dim user As User = SessionUser(token)
        Dim doc As New XElement(root)
        Dim status As Func(Of Boolean, XElement) = Function(ok) New XElement("response", New XElement("status", If(canvas, If(ok, "SUCCESS", "FAIL"), If(ok, "success", "failure"))))
        Select Case c.Operation
            Case "getLdapDetails"
                Return New XElement(ns + "getLdapDetailsResponse", New XElement(ns + "return", New XElement("authenticationinfo", New XElement("type", BrightspaceSignIn),
                    New XElement("portaladdress", "127.0.0.1"), New XElement("port", New Uri(Url).Port), New XElement("appid", "draleza"), New XElement("appkey", "d2l-key"),
                    New XElement("homePageKey", "/d2l/home")).ToString()))
            Case "getAuthorizationDetails"
                Return New XElement(ns + "getAuthorizationDetailsResponse", New XElement(ns + "return", New XElement("authenticationinfo", New XElement("type", "LDAP"),
                    New XElement("authtype", "login/oauth2/auth"), New XElement("tokenurl", "login/oauth2/token"), New XElement("clientid", CanvasClientId),
                    New XElement("clientsecret", CanvasClientSecret), New XElement("responsetype", "code"), New XElement("redirecturi", CanvasOAuthUrl & "/oauth-complete"),
                    New XElement("homepagekey", "/canvas/dashboard"), New XElement("urlkey", "canvas"), New XElement("apiuri", CanvasOAuthUrl)).ToString()))
            Case "authenticateUser"
                doc.Add(status(user IsNot Nothing))
            Case "getInstitutionList"
                If user Is Nothing Then Throw New UnauthorizedAccessException("Invalid user")
                doc.Add(New XElement("response", New XElement("responsedata", New XElement("institutions", Institutions.Select(Function(i) New XElement("institute", New XElement("id", i.Id), New XElement("name", i.Name)))))))
            Case "getCourseList"
                If user Is Nothing Then Throw New UnauthorizedAccessException("Invalid user")
                doc.Add(New XElement("responsedata", New XElement("courses", Institutions.SelectMany(Function(i) i.Courses).Where(Function(k) k.Members.Any(Function(m) m.User Is user)).
                    Select(Function(k) New XElement("course", New XElement("id", k.Id), New XElement("name", k.Name), New XElement("enabled", "true"), New XElement("role", k.Members.First(Function(m) m.User Is user).Role))))))
            Case "getParticipantList"
                Dim course As Course = FindCourse(c.Text("courseId"))
                If user Is Nothing OrElse course Is Nothing OrElse Not course.Instructs(user) Then
                    doc.Add(status(False))
                Else
                    doc.Add(New XElement("responsedata", Participants(course, If(canvas, "PARTNER_STUDENT", "Student"), "info")))
                End If
            Case "exportGrade"
                Dim code As String = ImportExportData(token, XElement.Parse(c.Text("input")))
                doc.Add(status(code = "0"))
                If code <> "0" Then doc.Element("response").Add(New XElement("responsedata", New XElement("error", New XElement("errorcode", code))))
            Case Else
                Return Nothing
        End Select
        Return New XElement(ns + (c.Operation & "Response"), New XElement(ns + "return", doc.ToString()))
    End Function

    ''' <summary>Sakai's tool service: the answers are response/responsedata documents.</summary>
    Private Function Sakai(c As SoapCall) As XElement
        Dim ns As XNamespace = "http://ws.pridaria.garbeno.com/phoenix"
        Dim token As String = SignIn(c.Text("userId"), c.Text("password"))
        Dim user As User = SessionUser(token)
        Dim data As New XElement("responsedata")
        Select Case c.Operation
            Case "authenticateUser"
                data.Value = If(user IsNot Nothing, "true", "false")
            Case "getInstitutionList"
                If user Is Nothing Then Throw New UnauthorizedAccessException("Invalid user")
                data.Add(New XElement("institutions", Institutions.Select(Function(i) New XElement("institute", New XElement("instituteid", i.Id), New XElement("institutename", i.Name)))))
            Case "getCourseList"
                If user Is Nothing Then Throw New UnauthorizedAccessException("Invalid user")
                data.Add(New XElement("courses", Institutions.SelectMany(Function(i) i.Courses).Where(Function(k) k.Instructs(user)).
                    Select(Function(k) New XElement("course", New XElement("courseid", k.Id), New XElement("coursename", k.Name)))))
            Case "getParticipantList"
                Dim course As Course = FindCourse(c.Text("courseId"))
                If user Is Nothing OrElse course Is Nothing OrElse Not course.Instructs(user) Then Throw New UnauthorizedAccessException("Not the course's teacher")
                data.Add(Participants(course, "STUDENT", "participantdetails"))
            Case "exportGrade"
                data.Value = If(ImportExportData(token, XElement.Parse(c.Text("xml"))) = "0", "true", "false")
            Case Else
                Return Nothing
        End Select
        Return New XElement(ns + (c.Operation & "Response"), New XElement("return", New XElement("response", data).ToString()))
    End Function

    ''' <summary>Canvas's OAuth pages: the authorization page (its form signs in and redirects with a code), the landing page, and the token exchange.</summary>
    Private Sub HandleCanvasOAuth(method As String, path As String, q As Specialized.NameValueCollection, reply As Reply)
        reply.ContentType = "text/html"
        Select Case path
            Case "/canvas/login/oauth2/auth"
                Dim token As String = SignIn(q("username"), q("password"))
                ' Canvas checks redirect_uri against the developer key and sends any state value
                ' back with the code. This stub redirects to whatever redirect_uri it is given,
                ' drops state, and signs in from a username and password carried in the query
                ' itself.
                If q("client_id") = CanvasClientId AndAlso token IsNot Nothing Then
                    Dim code As String = Guid.NewGuid().ToString("N")
                    _codes(code) = token
                    reply.Status = 302
                    reply.Location = q("redirect_uri") & "?code=" & code
                Else
                    reply.Body = "<html><body><form method=""get"" action=""" & path & """><input type=""hidden"" name=""client_id"" value=""" & HttpUtility.HtmlAttributeEncode(q("client_id")) &
                        """/><input type=""hidden"" name=""redirect_uri"" value=""" & HttpUtility.HtmlAttributeEncode(q("redirect_uri")) & """/><input name=""username""/><input name=""password"" type=""password""/></form></body></html>"
                End If
            Case "/canvas/oauth-complete"
                reply.Body = "<html><body>Signed in.</body></html>"
            Case "/canvas/login/oauth2/token"
                Dim token As String = Nothing
                ' Only the method, client_secret and code are checked here. Canvas also requires
                ' grant_type and matches client_id and redirect_uri. Its codes also lapse after a
                ' short time, while a code here lasts until it is exchanged.
                If method <> "POST" OrElse q("client_secret") <> CanvasClientSecret OrElse Not _codes.TryGetValue(If(q("code"), ""), token) Then
                    reply.Status = 401
                    Return
                End If
                _codes.Remove(q("code"))
                reply.ContentType = "application/json"
                ' Canvas's reply also carries token_type, expires_in and a refresh_token. This one
                ' holds only the access token and the user, and that token never expires.
                reply.Body = New JObject(New JProperty("access_token", token), New JProperty("user", New JObject(New JProperty("id", SessionUser(token).Id),
                    New JProperty("name", SessionUser(token).FirstName & " " & SessionUser(token).LastName)))).ToString()
            Case Else
                reply.Status = 404
        End Select
    End Sub

End Class
