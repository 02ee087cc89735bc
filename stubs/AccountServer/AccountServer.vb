' Stand-in for the account server: serves the user, organization LMS, key set, session and participant calls
' on 127.0.0.1 (HttpListener), from users, licences, key sets and participant lists that tests set.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class AccountServer
    Implements IDisposable

    Public Class User
        Public id, email, firstName, lastName, state, country, marketType, role As String
        Public licenses As New List(Of License)
        Public lmses As New List(Of Lms)
        <JsonIgnore> Public Token As String
        <JsonIgnore> Public OrganizationId As String
        <JsonIgnore> Public OriginalKeySet As KeySet
        <JsonIgnore> Public DefaultKeySet As KeySet
        <JsonIgnore> Public KeySets As New List(Of KeySet)
    End Class

    Public Class License
        Public product, type, id As String
        Public seats As Integer
        Public expirationDate As Date
    End Class

    Public Class Lms
        Public id, url As String
        Public integrationVersion As Integer
    End Class

    Public Class KeySet
        Public id, key, vector As Guid
    End Class

    Public Class Organization
        Public id, name As String
        Public hasSSO As Boolean
        <JsonIgnore> Public Lmses As New List(Of Lms)
    End Class

    Public Class Participant
        Public id, firstName, lastName, email, customId, lmsId, responseWareId As String
        Public responseCards As New List(Of String)
        <JsonIgnore> Public LmsUrl As String
        <JsonIgnore> Public LicenseExpiration As Date?
    End Class

    Public Class ParticipantList
        Public id, name, customId As String
        <JsonIgnore> Public OwnerId As String
        <JsonIgnore> Public ParticipantIds As New List(Of String)
    End Class

    Public ReadOnly Users As New List(Of User)
    Public ReadOnly Organizations As New List(Of Organization)
    Public ReadOnly Participants As New List(Of Participant)
    Public ReadOnly ParticipantLists As New List(Of ParticipantList)

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _base As String

    ''' <summary>Port 0 takes a free port.</summary>
    Public Sub New(Optional ByVal port As Integer = 0)
        If port = 0 Then
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            port = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
        End If
        _base = "http://127.0.0.1:" & port & "/"
        _listener.Prefixes.Add(_base)
        _listener.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return _base & "account"
        End Get
    End Property

    Public ReadOnly Property LegacyUrl As String
        Get
            Return _base & "legacy"
        End Get
    End Property

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim status As Integer = 200
            Dim reply As JToken = Nothing
            Try
                Dim body As JObject = Nothing
                If context.Request.HasEntityBody Then
                    Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                        Dim text As String = reader.ReadToEnd()
                        If text <> "" Then body = JObject.Parse(text)
                    End Using
                End If
                SyncLock Me
                    status = Handle(context.Request, body, reply)
                End SyncLock
            Catch ex As Exception
                status = 500
            End Try
            Try
                context.Response.StatusCode = status
                Dim data As Byte() = Encoding.UTF8.GetBytes(If(reply Is Nothing, "", reply.ToString(Formatting.None)))
                context.Response.ContentType = "application/json"
                context.Response.ContentLength64 = data.Length
                context.Response.OutputStream.Write(data, 0, data.Length)
                context.Response.Close()
            Catch ex As Exception
                ' The caller went away or the server was stopped.
            End Try
        End While
    End Sub

    Private Function Handle(ByVal request As HttpListenerRequest, ByVal body As JObject, ByRef reply As JToken) As Integer
        Dim cookie As Cookie = request.Cookies.Cast(Of Cookie)().FirstOrDefault(Function(c) c.Name.StartsWith("A_T"))
        Dim user As User = If(cookie Is Nothing, Nothing, Users.FirstOrDefault(Function(u) u.Token IsNot Nothing AndAlso u.Token = cookie.Value))
        If user Is Nothing Then Return 401
        Dim path As String = request.Url.AbsolutePath
        Dim version As String = request.Headers("X-Api-Version")
        Dim organization As Organization = Organizations.FirstOrDefault(Function(o) o.id = user.OrganizationId)

        If path = "/account/users/" AndAlso request.HttpMethod = "GET" Then
            Dim result As JObject = JObject.FromObject(user)
            If organization IsNot Nothing Then result("organization") = JObject.FromObject(organization)
            reply = result
        ElseIf path.StartsWith("/account/organizations/") AndAlso path.EndsWith("/lmses") Then
            If organization Is Nothing OrElse path <> "/account/organizations/" & organization.id & "/lmses" Then Return 404
            reply = New JObject(New JProperty("lmses", JArray.FromObject(organization.Lmses)))
        ElseIf path = "/account/users/secret/" Then
            Dim original As Boolean = request.QueryString("requireOriginal") = "true"
            Dim keys As KeySet = If(original, user.OriginalKeySet, user.DefaultKeySet)
            If keys Is Nothing AndAlso original Then Return 404
            reply = JObject.FromObject(If(keys, New KeySet()))
        ElseIf path.StartsWith("/account/users/secret/") Then
            Dim id As String = path.Substring("/account/users/secret/".Length)
            Dim keys As KeySet = user.KeySets.FirstOrDefault(Function(k) k.id.ToString() = id)
            If keys Is Nothing Then Return 404
            reply = JObject.FromObject(keys)
        ElseIf path = "/legacy/authenticateApi/continueSession" Then
            reply = New JObject()
        ElseIf path = "/legacy/participantListApi/list" Then
            Dim lists As New JArray()
            For Each list As ParticipantList In ParticipantLists.Where(Function(l) l.OwnerId = user.id)
                lists.Add(ListInfo(list))
            Next
            reply = New JObject(New JProperty("participantLists", lists))
        ElseIf path = "/legacy/participantApi/list" Then
            Dim list As ParticipantList = ParticipantLists.FirstOrDefault(Function(l) l.OwnerId = user.id AndAlso l.id = CStr(body("participantListId")))
            If list Is Nothing Then Return 404
            Dim members As JArray = ParticipantArray(Participants.Where(Function(p) list.ParticipantIds.Contains(p.id)))
            If version = "02" Then
                Dim result As JObject = ListInfo(list)
                result("participants") = members
                reply = result
            Else
                reply = New JObject(New JProperty("participants", members))
            End If
        ElseIf path = "/legacy/userApi/getLms" Then
            Dim ids As List(Of String) = body("ids").Select(Function(i) UCase(CStr(i))).ToList()
            Dim lmsUrl As String = LCase(CStr(body("url")))
            reply = New JObject(New JProperty("participants", ParticipantArray(Participants.Where(Function(p) LCase(p.LmsUrl) = lmsUrl AndAlso ids.Contains(UCase(p.lmsId))))))
        Else
            Return 404
        End If
        Return 200
    End Function

    Private Function ListInfo(ByVal list As ParticipantList) As JObject
        Dim result As JObject = JObject.FromObject(list)
        result("participantCount") = Participants.Where(Function(p) list.ParticipantIds.Contains(p.id)).Count()
        Return result
    End Function

    ''' <summary>A participant is licensed only while his own licence has not expired.</summary>
    Private Function ParticipantArray(ByVal found As IEnumerable(Of Participant)) As JArray
        Dim result As New JArray()
        For Each p As Participant In found
            Dim item As JObject = JObject.FromObject(p)
            item("isLicensed") = p.LicenseExpiration.HasValue AndAlso p.LicenseExpiration.Value > Date.Now
            If p.LicenseExpiration.HasValue Then item("expirationDate") = p.LicenseExpiration.Value
            result.Add(item)
        Next
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
