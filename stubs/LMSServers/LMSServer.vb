' Stand-in for the learning-management systems (their SOAP and REST services and sign-in pages) and the gradebook server,
' on 127.0.0.1 (HttpListener). One server holds the state every service reads and changes: users, institutions, courses
' with their members, grade columns and tests. Each service family is a Partial file (Blackboard, SSO, ...).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq

Public Class LMSServer
    Implements IDisposable

    Public Class User
        Public Id, UserName, Password, FirstName, LastName, Email As String
        Public Devices As New List(Of String)
    End Class

    Public Class Member
        Public User As User
        ''' <summary>INSTRUCTOR or STUDENT.</summary>
        Public Role As String = "STUDENT"
    End Class

    Public Class Column
        Public Name As String
        Public MaxScore As Double
        ''' <summary>Score by the LMS user id.</summary>
        Public Scores As New Dictionary(Of String, Double)
    End Class

    Public Class Test
        Public Id, Name, Subject, Grade As String
    End Class

    Public Class Course
        Public Id, Name As String
        Public Members As New List(Of Member)
        Public Columns As New List(Of Column)

        Public Function Instructs(user As User) As Boolean
            Return Members.Any(Function(m) m.User Is user AndAlso m.Role = "INSTRUCTOR")
        End Function

        ''' <summary>The column of that name, made when missing.</summary>
        Public Function ColumnNamed(name As String) As Column
            Dim c As Column = Columns.FirstOrDefault(Function(x) x.Name = name)
            If c Is Nothing Then
                c = New Column With {.Name = name}
                Columns.Add(c)
            End If
            Return c
        End Function
    End Class

    Public Class Institution
        Public Id, Name As String
        Public Courses As New List(Of Course)
    End Class

    Public ReadOnly Users As New List(Of User)
    Public ReadOnly Institutions As New List(Of Institution)
    ''' <summary>Subjects and grade levels offered for test mapping (id, name).</summary>
    Public ReadOnly Subjects As New Dictionary(Of String, String)
    Public ReadOnly GradeLevels As New Dictionary(Of String, String)
    ''' <summary>District tests for test mapping.</summary>
    Public ReadOnly DistrictTests As New List(Of Test)
    ''' <summary>Uploaded test results: key the district test id, or the test name for a classroom test.</summary>
    Public ReadOnly TestResults As New Dictionary(Of String, XElement)
    ''' <summary>Gradebook columns posted by the program: key "courseId/columnId", value the posted document.</summary>
    Public ReadOnly Gradebook As New Dictionary(Of String, Newtonsoft.Json.Linq.JObject)
    ''' <summary>Signed-in sessions: token to user.</summary>
    Private ReadOnly _sessions As New Dictionary(Of String, User)

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _oauth As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly _base As String

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' Plain HTTP on a loopback port the system chose as free, whereas a real LMS is reached at
        ' its own host name, usually over HTTPS.
        _base = "http://127.0.0.1:" & port
        _listener.Prefixes.Add(_base & "/")
        _listener.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
        _oauth.Start()
        Dim oauthWorker As New Thread(AddressOf ServeCanvasOAuth) With {.IsBackground = True}
        oauthWorker.Start()
    End Sub

    ''' <summary>The address a user types as the LMS server.</summary>
    Public ReadOnly Property Url As String
        Get
            Return _base
        End Get
    End Property

    Public Function FindCourse(id As String) As Course
        Return Institutions.SelectMany(Function(i) i.Courses).FirstOrDefault(Function(c) c.Id = id)
    End Function

    Private Function FindUser(userName As String) As User
        Return Users.FirstOrDefault(Function(u) String.Equals(u.UserName, userName, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function SignIn(userName As String, password As String) As String
        Dim user As User = FindUser(userName)
        If user Is Nothing OrElse user.Password <> password Then Return Nothing
        Dim token As String = Guid.NewGuid().ToString("N")
        ' Sessions here are never removed or timed out, so a token stays good for the whole life
        ' of the server, unlike the real LMSs, whose sessions expire.
        _sessions(token) = user
        Return token
    End Function

    ''' <summary>The course member whose LMS id (user id or user name) this is.</summary>
    Private Shared Function FindMember(course As Course, lmsId As String) As Member
        Return course.Members.FirstOrDefault(Function(m) m.User.Id = lmsId OrElse String.Equals(m.User.UserName, lmsId, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function SessionUser(token As String) As User
        Dim user As User = Nothing
        If token IsNot Nothing Then _sessions.TryGetValue(token, user)
        Return user
    End Function

    Private Class Reply
        Public Status As Integer = 200
        Public ContentType As String = "text/xml; charset=utf-8"
        Public Body As String = ""
        Public Location As String
        Public Cookies As New List(Of Cookie)
    End Class

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim reply As New Reply()
            Try
                Dim body As String = ""
                If context.Request.HasEntityBody Then
                    Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                        body = reader.ReadToEnd()
                    End Using
                End If
                SyncLock Me
                    Handle(context.Request, body, reply)
                End SyncLock
            Catch ex As Exception
                ' Any other exception thrown while handling the request ends here as a plain-text
                ' 500. That includes any exception from a SOAP handler other than an
                ' UnauthorizedAccessException. A SOAP 1.1 service would instead send a SOAP Fault
                ' envelope with its 500.
                reply = New Reply With {.Status = 500, .ContentType = "text/plain", .Body = ex.Message}
            End Try
            Try
                Dim response As HttpListenerResponse = context.Response
                response.StatusCode = reply.Status
                response.ContentType = reply.ContentType
                If reply.Location IsNot Nothing Then response.RedirectLocation = reply.Location
                For Each c In reply.Cookies
                    response.AppendHeader("Set-Cookie", c.Name & "=" & c.Value & "; Path=/" & If(c.Expired, "; Expires=Thu, 01 Jan 1970 00:00:00 GMT", ""))
                Next
                Dim data As Byte() = Encoding.UTF8.GetBytes(reply.Body)
                response.ContentLength64 = data.Length
                response.OutputStream.Write(data, 0, data.Length)
                response.Close()
            Catch ex As Exception
                ' The caller went away or the server was stopped.
            End Try
        End While
    End Sub

    Private Sub Handle(request As HttpListenerRequest, body As String, reply As Reply)
        Dim path As String = request.Url.AbsolutePath
        If path.StartsWith("/gradebook/") Then
            HandleGradebook(request, path, body, reply)
        ElseIf path.StartsWith("/" & BlackboardSSOPath & "/") OrElse path.StartsWith("/" & SakaiSSOPath & "/") OrElse path = MoodleSSOPage Then
            HandleSSO(request, path, body, reply)
        ElseIf request.HttpMethod = "POST" AndAlso body.Contains("Envelope") Then
            Dim call_ As New SoapCall(request, body)
            Dim result As XElement = Nothing
            Try
                If path.EndsWith("/services/bbtp_v3_2") Then
                    result = Blackboard(call_)
                ElseIf path.StartsWith("/ws/turning/") Then
                    result = PerformanceMatters(call_, path)
                ElseIf path.StartsWith("/mod/garbeno/soap/") Then
                    result = Moodle(call_, path)
                ElseIf path = "/api/V8.0/Phoenix.asmx" Then
                    result = Angel(call_)
                ElseIf path = "/registrationsystem/services/d2LSync.d2LSyncHttpSoap11Endpoint/" Then
                    result = Registration(call_, "d2l")
                ElseIf path = "/CanvasRegistrationSystem/services/canvasSync.canvasSyncHttpSoap11Endpoint/" Then
                    result = Registration(call_, "canvas")
                ElseIf path = "/pridaria-tool/ws/phoenix" Then
                    result = Sakai(call_)
                ElseIf path = WebRegistrationEndpoint Then
                    result = WebRegistration(call_)
                End If
            Catch ex As UnauthorizedAccessException
                call_.FaultText = ex.Message
            End Try
            If result Is Nothing Then
                reply.Status = 500
                reply.Body = call_.Fault(If(call_.FaultText, "Unknown operation " & call_.Operation))
            Else
                reply.Body = call_.Envelope(result)
            End If
        ElseIf path = WebRegistrationEndpoint AndAlso request.HttpMethod = "GET" Then
            reply.ContentType = "text/html"
            reply.Body = "<html><body>Web registration tool service</body></html>"
        Else
            reply.Status = 404
            reply.ContentType = "text/plain"
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
        _oauth.Stop()
    End Sub

End Class
