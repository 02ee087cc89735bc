' Stand-in for the web response (ResponseWare) server on 127.0.0.1: instructor REST calls, the presenter's push channel, and participants who join and answer
' and read the slide shown to them (its image uploaded here).
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports WebSocketSharp.Server

Public Class StandInServer
    Implements IDisposable

    Public Class Instructor
        Public Token, FirstName, LastName, Email, UserId As String
        Public LicenseType As String = "INSTRUCTOR"
        Public LicenseExpiration As Date = Date.Now.AddYears(1)
        Public ReadOnly Reserved As New List(Of String)
        Public Options As JObject = DefaultOptions()
    End Class

    Public Class Participant
        Public DeviceId, FirstName, LastName As String
        Public ReadOnly Inbox As New List(Of String)
    End Class

    Public Class Session
        Public Id As String
        Public Owner As Instructor
        Public State As String = "WAITING"
        Public Display, Question, Results, CorrectAnswer As JObject
        Public PollStart As Date
        Public ReadOnly Participants As New Dictionary(Of String, Participant)
        Public ReadOnly Responses As New List(Of String)
        Public ChannelConnects, Heartbeats As Integer
        Friend Channel As PresenterChannel
        Public ReadOnly Pending As New List(Of JArray)
        Public TestName, TestUuid As String
        Public ReadOnly Versions As New List(Of JObject)
        Public ContentUploads As Integer
        Public ReadOnly Assignments As New Dictionary(Of String, String)
        Public ReadOnly TestAnswers As New List(Of JObject)
    End Class

    Public ReadOnly Instructors As New List(Of Instructor)
    Public ReadOnly Sessions As New Dictionary(Of String, Session)
    ''' <summary>Uploaded images by the path under which participants' browsers read them.</summary>
    Public ReadOnly Images As New Dictionary(Of String, Byte())
    Public Property HealthCheckDelay As Integer = 0
    Public Property ReservedLimit As Integer = 5

    Private Const API As String = "/instructor-polling/legacy"
    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _channels As WebSocketServer
    Private ReadOnly _port, _channelPort As Integer
    Private ReadOnly _random As New Random()

    Public Sub New(Optional ByVal port As Integer = 0)
        _port = If(port = 0, FreePort(), port)
        _listener.Prefixes.Add("http://127.0.0.1:" & _port & "/")
        _listener.Start()
        ' Taken once the listener holds its port, so that the two can't be the same.
        _channelPort = FreePort()
        _channels = New WebSocketServer(IPAddress.Loopback, _channelPort, False)
        _channels.Log.Output = Sub(data As WebSocketSharp.LogData, path As String)
                               End Sub
        _channels.AddWebSocketService(Of PresenterChannel)("/pollingPresenter", Function() New PresenterChannel(Me))
        _channels.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & _port
        End Get
    End Property

    Public Function AddInstructor(ByVal token As String, ByVal firstName As String, ByVal lastName As String) As Instructor
        Dim instructor As New Instructor With {.Token = token, .FirstName = firstName, .LastName = lastName, .Email = LCase(firstName) & "@example.org", .UserId = "U" & (Instructors.Count + 1)}
        SyncLock Me
            Instructors.Add(instructor)
        End SyncLock
        Return instructor
    End Function

    Public Shared Function DefaultOptions() As JObject
        Return JObject.FromObject(New With {.displayQuestion = True, .requireLogin = True, .messagingMode = "ENABLED", .firstName = "OPTIONAL", .lastName = "OPTIONAL", .userId = "OPTIONAL", .email = "OPTIONAL"})
    End Function

#Region "Participant side"

    Public Function Join(ByVal sessionId As String, ByVal deviceId As String, Optional ByVal firstName As String = "", Optional ByVal lastName As String = "") As Boolean
        SyncLock Me
            Dim session As Session = Nothing
            If Not Sessions.TryGetValue(sessionId, session) Then Return False
            Dim p As New Participant With {.DeviceId = deviceId, .FirstName = firstName, .LastName = lastName}
            session.Participants(deviceId) = p
            Push(session, Connected(p), Message("PARTICIPANT_JOIN_SESSION", deviceId))
        End SyncLock
        Return True
    End Function

    Public Function Respond(ByVal sessionId As String, ByVal deviceId As String, ParamArray responses() As String) As Boolean
        SyncLock Me
            Dim session As Session = Joined(sessionId, deviceId)
            If session Is Nothing OrElse session.State <> "PRESENTATION_POLLING" Then Return False
            session.Responses.Add(deviceId & ":" & String.Join("", responses))
            Dim response As JObject = Message("RESPONSE", deviceId)
            response("elapsedTime") = CLng((Date.Now - session.PollStart).TotalMilliseconds).ToString()
            response("responses") = New JArray(responses)
            Push(session, response)
        End SyncLock
        Return True
    End Function

    Public Function SendMessage(ByVal sessionId As String, ByVal deviceId As String, ByVal text As String) As Boolean
        SyncLock Me
            Dim session As Session = Joined(sessionId, deviceId)
            If session Is Nothing Then Return False
            Dim chat As JObject = Message("PARTICIPANT_MESSAGE", deviceId)
            chat("message") = text
            Push(session, chat)
        End SyncLock
        Return True
    End Function

    Public Function AnswerTest(ByVal sessionId As String, ByVal deviceId As String, ByVal questionId As String, ByVal final As Boolean, ParamArray responses() As String) As Boolean
        SyncLock Me
            Dim session As Session = Joined(sessionId, deviceId)
            If session Is Nothing OrElse session.State <> "SELF_PACED_POLLING" OrElse Not session.Assignments.ContainsKey(deviceId) Then Return False
            Dim answer As JObject = Message("SELF_PACED_RESPONSE", deviceId)
            answer("listOfResponses") = New JArray(New JObject(New JProperty("id", questionId), New JProperty("responses", New JArray(responses))))
            answer("finalResponse") = final
            session.TestAnswers.Add(answer)
            Push(session, answer)
        End SyncLock
        Return True
    End Function

    Public Sub DropChannel(ByVal sessionId As String)
        SyncLock Me
            Dim session As Session = Nothing
            If Sessions.TryGetValue(sessionId, session) AndAlso session.Channel IsNot Nothing Then
                ' Messages pushed from now on wait in Pending for the reconnect, not on the closing channel.
                session.Channel.Drop()
                session.Channel = Nothing
            End If
        End SyncLock
    End Sub

    Private Function Joined(ByVal sessionId As String, ByVal deviceId As String) As Session
        Dim session As Session = Nothing
        If sessionId Is Nothing OrElse Not Sessions.TryGetValue(sessionId, session) OrElse Not session.Participants.ContainsKey(deviceId) Then Return Nothing
        Return session
    End Function

    Private Shared Function Message(ByVal type As String, ByVal deviceId As String) As JObject
        Return New JObject(New JProperty("type", type), New JProperty("deviceId", deviceId))
    End Function

    Private Shared Function Connected(ByVal p As Participant) As JObject
        Dim result As JObject = Message("PARTICIPANT_CONNECTED_TO_SESSION", p.DeviceId)
        result("deviceType") = "browser"
        result("appVersion") = "1.0"
        result("deviceOsVersion") = "1.0"
        result("fields") = JArray.FromObject({New With {.name = "FIRST_NAME", .value = p.FirstName}, New With {.name = "LAST_NAME", .value = p.LastName}})
        Return result
    End Function

#End Region

#Region "Presenter channel"

    Private Sub Push(ByVal session As Session, ParamArray messages() As JObject)
        Dim bundle As New JArray(New JObject(New JProperty("type", "ACK"), New JProperty("id", Guid.NewGuid().ToString()), New JProperty("numberOfMessages", messages.Length)))
        For Each m As JObject In messages
            bundle.Add(m)
        Next
        session.Pending.Add(bundle)
        If session.Channel IsNot Nothing Then session.Channel.SendBundle(bundle)
    End Sub

    Friend Function OpenChannel(ByVal channel As PresenterChannel, ByVal sessionId As String, ByVal cookieHeader As String) As Session
        SyncLock Me
            Dim instructor As Instructor = FindInstructor(cookieHeader)
            Dim session As Session = Nothing
            If instructor Is Nothing OrElse sessionId Is Nothing OrElse Not Sessions.TryGetValue(sessionId, session) OrElse session.Owner IsNot instructor Then
                channel.SendFrame("{""type"":""SOCKET_DENIED""}")
                Return Nothing
            End If
            If session.Channel IsNot Nothing Then session.Channel.Drop()
            session.Channel = channel
            session.ChannelConnects += 1
            channel.SendFrame("{""type"":""SOCKET_OPEN""}")
            For Each bundle As JArray In session.Pending
                channel.SendBundle(bundle)
            Next
            Return session
        End SyncLock
    End Function

    Friend Sub ChannelMessage(ByVal session As Session, ByVal data As String)
        Dim m As JObject = JObject.Parse(data)
        SyncLock Me
            Select Case CStr(m("type"))
                Case "ACK" : session.Pending.RemoveAll(Function(b) CStr(b(0)("id")) = CStr(m("id")))
                Case "HEARTBEAT" : session.Heartbeats += 1
            End Select
        End SyncLock
    End Sub

    Friend Sub ChannelClosed(ByVal session As Session, ByVal channel As PresenterChannel)
        SyncLock Me
            If session.Channel Is channel Then session.Channel = Nothing
        End SyncLock
    End Sub

#End Region

#Region "Instructor REST calls"

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            ThreadPool.QueueUserWorkItem(Sub(state) Answer(context))
        End While
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim status As Integer
        Dim reply As JToken = Nothing
        Dim image As Byte() = Nothing
        Try
            Dim input As Stream = context.Request.InputStream
            If context.Request.Headers("Content-Encoding") = "gzip" Then input = New GZipStream(input, CompressionMode.Decompress)
            Dim raw As New MemoryStream()
            input.CopyTo(raw)
            Dim files As New Dictionary(Of String, Byte())
            If If(context.Request.ContentType, "").StartsWith("multipart/form-data") Then files = FormParts(raw.ToArray(), context.Request.ContentType)
            Dim text As String = If(files.ContainsKey("json"), Encoding.UTF8.GetString(files("json")), Encoding.UTF8.GetString(raw.ToArray()))
            Dim body As JObject = If(text = "", New JObject(), JObject.Parse(text))
            If context.Request.Url.AbsolutePath = "/instructor-polling/healthCheck" Then Thread.Sleep(HealthCheckDelay)
            SyncLock Me
                ' A participant's browser reads an uploaded image without signing in.
                If context.Request.HttpMethod = "GET" AndAlso Images.TryGetValue(context.Request.Url.AbsolutePath, image) Then
                    status = 200
                Else
                    status = Handle(context.Request, body, files, reply)
                End If
            End SyncLock
        Catch ex As Exception
            status = 500
        End Try
        Try
            context.Response.StatusCode = status
            Dim data As Byte() = If(image, Encoding.UTF8.GetBytes(If(reply Is Nothing, "", reply.ToString(Formatting.None))))
            context.Response.ContentType = If(image Is Nothing, "application/json", "image/jpeg")
            context.Response.ContentLength64 = data.Length
            context.Response.OutputStream.Write(data, 0, data.Length)
            context.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Function Secret(ByVal applicationId As String) As String
        Using sha As SHA256 = SHA256.Create()
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(applicationId))).Replace("-", "").ToLower()
        End Using
    End Function

    Private Function FindInstructor(ByVal cookieHeader As String) As Instructor
        For Each pair As String In If(cookieHeader, "").Split(";"c)
            Dim parts As String() = pair.Trim().Split({"="c}, 2)
            If parts.Length = 2 AndAlso parts(0).StartsWith("A_T") Then Return Instructors.Find(Function(i) i.Token IsNot Nothing AndAlso i.Token = parts(1))
        Next
        Return Nothing
    End Function

    Private Shared Function Fail(ByVal type As String, ByRef reply As JToken) As Integer
        reply = New JObject(New JProperty("type", type))
        Return 400
    End Function

    ''' <summary>The parts of a multipart/form-data body by field name: the JSON part ("json") and the files.</summary>
    Private Shared Function FormParts(ByVal data As Byte(), ByVal contentType As String) As Dictionary(Of String, Byte())
        ' Latin-1 keeps one character a byte, so places in the text are places in the data.
        Dim text As String = Encoding.GetEncoding("iso-8859-1").GetString(data)
        Dim boundary As String = "--" & contentType.Substring(contentType.IndexOf("boundary=") + 9)
        Dim parts As New Dictionary(Of String, Byte())
        Dim at As Integer = text.IndexOf(boundary)
        Do While at >= 0
            Dim headStart As Integer = at + boundary.Length + 2
            Dim nextAt As Integer = text.IndexOf(boundary, headStart)
            If nextAt < 0 Then Exit Do
            Dim headEnd As Integer = text.IndexOf(vbCrLf & vbCrLf, headStart) + 4
            Dim name As String = Regex.Match(text.Substring(headStart, headEnd - headStart), "name=""([^""]*)""").Groups(1).Value
            parts(name) = data.Skip(headEnd).Take(nextAt - 2 - headEnd).ToArray()
            at = nextAt
        Loop
        Return parts
    End Function

    Private Function Handle(ByVal request As HttpListenerRequest, ByVal body As JObject, ByVal files As Dictionary(Of String, Byte()), ByRef reply As JToken) As Integer
        Dim applicationId As String = request.Headers("Application-Id")
        If applicationId Is Nothing OrElse request.Headers("Application-Secret") <> Secret(applicationId) Then Return 401
        Dim instructor As Instructor = FindInstructor(request.Headers("Cookie"))
        If instructor Is Nothing Then Return 401
        Dim path As String = request.Url.AbsolutePath
        If path = "/instructor-polling/healthCheck" OrElse path = "/polling-server/continueSession" Then Return 200
        ' The session calls of the newer API: an image upload, and a slide shown to the participants.
        Dim route As Match = Regex.Match(path, "^/instructor-polling/session/([^/]+)(/.*)$")
        If route.Success Then
            Dim shown As Session = Nothing
            If Not Sessions.TryGetValue(route.Groups(1).Value, shown) OrElse shown.Owner IsNot instructor Then Return Fail("SESSION_NOT_FOUND", reply)
            Select Case request.HttpMethod & " " & route.Groups(2).Value
                Case "POST /content/image"
                    If Not files.ContainsKey("file") Then Return Fail("VALIDATION_ERROR", reply)
                    Dim imagePath As String = "/content/" & shown.Id & "/" & Uri.EscapeDataString(CStr(body("name")))
                    Images(imagePath) = files("file")
                    reply = New JObject(New JProperty("url", Url & imagePath))
                Case "PUT /presentation/polling"
                    shown.State = "PRESENTATION_POLLING"
                    shown.Question = CType(body("question"), JObject)
                    shown.PollStart = Date.Now
                    shown.Display = body
                Case Else
                    Return 404
            End Select
            Return 200
        End If
        If Not path.StartsWith(API) Then Return 404
        path = path.Substring(API.Length)
        Dim id As String = CStr(body("id"))
        Dim session As Session = Nothing
        If (path.StartsWith("/sessionApi/") OrElse path.StartsWith("/messageApi/")) AndAlso path <> "/sessionApi/create" AndAlso path <> "/sessionApi/activeList" Then
            If id Is Nothing OrElse Not Sessions.TryGetValue(id, session) OrElse session.Owner IsNot instructor Then Return Fail("SESSION_NOT_FOUND", reply)
        End If

        Select Case path
            Case "/participantApi/license"
                reply = JObject.FromObject(New With {.type = instructor.LicenseType, .timeRemaining = CLng(Math.Max(0, (instructor.LicenseExpiration - Date.Now).TotalSeconds)), .expiration = instructor.LicenseExpiration})
            Case "/participantApi/detail"
                reply = JObject.FromObject(New With {.firstName = instructor.FirstName, .lastName = instructor.LastName, .email = instructor.Email, .userId = instructor.UserId})
            Case "/participantApi/reservedSessionIds"
                reply = New JObject(New JProperty("ids", New JArray(instructor.Reserved.ToArray())))
            Case "/participantApi/createReservedSessionId"
                If id Is Nothing OrElse Not Regex.IsMatch(id, "^[A-Za-z0-9]{3,20}$") Then Return Fail("VALIDATION_ERROR", reply)
                If instructor.Reserved.Contains(id) Then Return 200
                If Sessions.ContainsKey(id) OrElse Instructors.Exists(Function(i) i.Reserved.Contains(id)) Then Return Fail("SESSION_IN_USE", reply)
                If instructor.Reserved.Count >= ReservedLimit Then Return Fail("OVER_LIMIT_ERROR", reply)
                instructor.Reserved.Add(id)
            Case "/participantApi/removeReservedSessionId"
                If Not instructor.Reserved.Remove(id) Then Return Fail("SESSION_NOT_FOUND", reply)
            Case "/participantApi/getOptions"
                reply = instructor.Options
            Case "/participantApi/getDefaultOptions"
                reply = DefaultOptions()
            Case "/participantApi/updateOptions"
                instructor.Options = body
            Case "/sessionApi/create"
                If id IsNot Nothing Then
                    If Sessions.ContainsKey(id) Then Return Fail("SESSION_IN_USE", reply)
                    If Not instructor.Reserved.Contains(id) Then Return Fail("SESSION_NOT_AVAILABLE", reply)
                Else
                    Do
                        id = _random.Next(100000, 999999).ToString()
                    Loop While Sessions.ContainsKey(id) OrElse Instructors.Exists(Function(i) i.Reserved.Contains(id))
                End If
                Sessions(id) = New Session With {.Id = id, .Owner = instructor, .Display = body}
                reply = JObject.FromObject(New With {.id = id, .webSocketUrl = ChannelUrl(id)})
            Case "/sessionApi/end"
                Sessions.Remove(id)
                If session.Channel IsNot Nothing Then session.Channel.Drop()
            Case "/sessionApi/activeList"
                Dim list As New JArray()
                For Each s As Session In Sessions.Values
                    If s.Owner Is instructor Then list.Add(JObject.FromObject(New With {.id = s.Id, .currentState = s.State, .isOrphaned = s.Channel Is Nothing, .cleanUpTime = Date.Now.AddMinutes(10), .apiVersion = "03", .webSocketUrl = ChannelUrl(s.Id)}))
                Next
                reply = New JObject(New JProperty("sessions", list))
            Case "/sessionApi/getParticipants", "/sessionApi/getSelfPacedParticipants"
                reply = New JObject(New JProperty("participants", New JArray(session.Participants.Values.Select(Function(p) Connected(p)).ToArray())))
            Case "/sessionApi/presentationPolling"
                session.State = "PRESENTATION_POLLING"
                session.Question = CType(body("question"), JObject)
                session.PollStart = Date.Now
                session.Display = body
            Case "/sessionApi/review"
                If session.State <> "PRESENTATION_POLLING" Then Return Fail("POLLING_CLOSED", reply)
                session.State = "REVIEW"
                session.Display = body
            Case "/sessionApi/pollingClosed"
                session.State = "POLLING_CLOSED"
                session.Display = body
            Case "/sessionApi/reviewResults"
                session.Results = body
                session.Display = body
            Case "/sessionApi/reviewCorrectAnswer"
                session.CorrectAnswer = body
                session.Display = body
            Case "/sessionApi/reset"
                session.State = "WAITING"
                session.Responses.Clear()
                session.Display = body
            Case "/sessionApi/waiting"
                session.State = "WAITING"
                session.Display = body
            Case "/messageApi/presenterToSession", "/messageApi/sessionAlert"
                For Each p As Participant In session.Participants.Values
                    p.Inbox.Add(If(path.EndsWith("Alert"), "SESSION_ALERT:", "SESSION_CHAT_MESSAGE:") & CStr(body("message")))
                Next
            Case "/messageApi/presenterToParticipant"
                If Not session.Participants.ContainsKey(CStr(body("deviceId"))) Then Return Fail("PARTICIPANT_NOT_IN_SESSION", reply)
                session.Participants(CStr(body("deviceId"))).Inbox.Add("PARTICIPANT_CHAT_MESSAGE:" & CStr(body("message")))
            Case "/messageApi/participantAlert"
                For Each alert As JToken In body("alerts")
                    If session.Participants.ContainsKey(CStr(alert("deviceId"))) Then session.Participants(CStr(alert("deviceId"))).Inbox.Add("PARTICIPANT_ALERT:" & CStr(alert("message")))
                Next
            Case Else
                Return HandleSelfPaced(path, session, body, reply)
        End Select
        Return 200
    End Function

    Private Function ChannelUrl(ByVal id As String) As String
        Return "http://127.0.0.1:" & _channelPort & "/pollingPresenter?session=" & id
    End Function

    Private Function HandleSelfPaced(ByVal path As String, ByVal session As Session, ByVal body As JObject, ByRef reply As JToken) As Integer
        Select Case path
            Case "/sessionApi/selfPacedPrep"
                session.State = "SELF_PACED_PREP"
                session.TestName = CStr(body("name"))
                session.TestUuid = Guid.NewGuid().ToString()
                session.Versions.Clear()
                session.Assignments.Clear()
                reply = New JObject(New JProperty("uuid", session.TestUuid))
            Case "/sessionApi/versionUpload"
                If session.State <> "SELF_PACED_PREP" Then Return Fail("INVALID_STATE", reply)
                Dim mappings As New JArray()
                For Each version As JToken In body("versions")
                    Dim versionId As String = "V" & (session.Versions.Count + 1)
                    Dim ids As New JArray(version("questions").Select(Function(q, n) versionId & "Q" & (n + 1)).ToArray())
                    session.Versions.Add(New JObject(New JProperty("guid", version("guid")), New JProperty("versionId", versionId), New JProperty("ids", ids)))
                    mappings.Add(New JObject(New JProperty("versionId", versionId), New JProperty("ids", ids)))
                Next
                reply = New JObject(New JProperty("versions", mappings))
            Case "/sessionApi/uploadHtml"
                session.ContentUploads += body("questions").Count()
            Case "/sessionApi/deviceAssignment", "/sessionApi/paramRequest"
                Dim errors As New JArray()
                For Each item As JToken In If(body("assignment"), body("requests"))
                    Dim versionId As String = CStr(item("versionId"))
                    If versionId IsNot Nothing AndAlso Not session.Versions.Exists(Function(v) CStr(v("versionId")) = versionId) Then
                        errors.Add(New JObject(New JProperty("type", "TEST_VERSION_NOT_FOUND"), New JProperty("testVersion", versionId)))
                        Continue For
                    End If
                    For Each deviceId As String In If(item("deviceIds"), New JArray(item("deviceId"))).Select(Function(d) CStr(d))
                        If Not session.Participants.ContainsKey(deviceId) Then
                            errors.Add(New JObject(New JProperty("type", "PARTICIPANT_NOT_IN_SESSION"), New JProperty("deviceId", deviceId), New JProperty("errorCode", "PARTICIPANT_NOT_IN_SESSION")))
                        ElseIf versionId IsNot Nothing Then
                            session.Assignments(deviceId) = versionId
                        End If
                    Next
                Next
                reply = New JObject(New JProperty("errors", errors))
            Case "/sessionApi/selfPacedStart"
                If session.State <> "SELF_PACED_PREP" Then Return Fail("INVALID_STATE", reply)
                session.State = "SELF_PACED_POLLING"
            Case "/sessionApi/finishSelfPacedPolling"
                session.State = "SELF_PACED_FINISHED"
            Case "/sessionApi/getSelfPacedQuestionIds"
                reply = New JObject(New JProperty("versions", New JArray(session.Versions.ToArray())))
            Case "/sessionApi/getVersionAssignments"
                reply = New JObject(New JProperty("assignments", New JArray(session.Assignments.Select(Function(a) New JObject(New JProperty("deviceId", a.Key), New JProperty("version", a.Value))).ToArray())))
            Case "/sessionApi/getSelfPacedResponsesForSession"
                Dim devices As List(Of String) = body("deviceIds").Select(Function(d) CStr(d)).ToList()
                reply = New JObject(New JProperty("responses", New JArray(session.TestAnswers.Where(Function(a) devices.Contains(CStr(a("deviceId")))).ToArray())))
            Case Else
                Return 404
        End Select
        Return 200
    End Function

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
        _channels.Stop()
    End Sub

End Class

Friend Class PresenterChannel
    Inherits WebSocketBehavior

    Private ReadOnly _server As StandInServer
    Private _session As StandInServer.Session

    Public Sub New(ByVal server As StandInServer)
        _server = server
    End Sub

    Friend Sub SendFrame(ByVal text As String)
        Send(text.Length & "|" & text)
    End Sub

    Friend Sub SendBundle(ByVal bundle As JArray)
        For Each m As JToken In bundle
            SendFrame(m.ToString(Formatting.None))
        Next
    End Sub

    Friend Sub Drop()
        Context.WebSocket.CloseAsync()
    End Sub

    Protected Overrides Sub OnOpen()
        _session = _server.OpenChannel(Me, Context.QueryString("session"), Context.Headers("Cookie"))
    End Sub

    Protected Overrides Sub OnMessage(ByVal e As WebSocketSharp.MessageEventArgs)
        If _session IsNot Nothing Then _server.ChannelMessage(_session, e.Data)
    End Sub

    Protected Overrides Sub OnClose(ByVal e As WebSocketSharp.CloseEventArgs)
        If _session IsNot Nothing Then _server.ChannelClosed(_session, Me)
    End Sub

End Class
