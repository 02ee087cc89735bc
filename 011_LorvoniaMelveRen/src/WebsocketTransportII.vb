' Implements ITransport over a ClientWebSocket. OpenConnection rewrites http(s) to ws(s), closes
' any earlier socket, applies cookies, Atmosphere headers and proxy, and blocks until the
' handshake opens or times out; only then does it subscribe to network-change events and start the
' worker. The worker reassembles frames into UTF-8 text and raises ReceivedMessage once per
' complete message, while SendMessage serializes sends through sendLock. Network changes, IO
' failures, Close and Abort dispose the shared socket field, set it to Nothing and raise
' ConnectionDisruption, and the worker reports only for the socket it started with.
Imports System.Net.WebSockets
Imports System.Text
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Threading

Class WebsocketTransportII
    Implements ITransport

    ''' <summary>
    ''' Current connection. It is replaced on each open and set to Nothing by teardown paths, so
    ''' code tests for Nothing as well as State.
    ''' </summary>
    Dim WithEvents socket As ClientWebSocket
    ''' <summary>
    ''' Set when the socket opens and again after each complete received message has been handed to
    ''' ReceivedMessage handlers.
    ''' </summary>
    Private _lastMessage As Date = DateAndTime.Now
    Private _trackingId As String = "0"
    Private _initialConnection As Date = DateAndTime.Now
    ''' <summary>
    ''' Supplies the token for ConnectAsync and the worker's receives. A connect timeout cancels it
    ''' and installs a fresh source, so later attempts do not start out cancelled.
    ''' </summary>
    Private cancelTokenSource As CancellationTokenSource = New CancellationTokenSource
    ''' <summary>
    ''' Valid-address snapshot taken at open. An address-change event that leaves it equal is
    ''' ignored unless settings force a disconnect.
    ''' </summary>
    Private lastValidNetworkInfo As String = String.Empty
    ''' <summary>
    ''' Serializes SendMessage, since a ClientWebSocket allows only one send in flight at a time.
    ''' </summary>
    Private ReadOnly sendLock As New Object

    Public Event ConnectionDisruption(transport As ITransport) Implements ITransport.ConnectionDisruption

    Public Event ReceivedMessage(message As String) Implements ITransport.ReceivedMessage

    Public Event ParsingError(message As String, data As String) Implements ITransport.ParsingError

    Private WithEvents worker As ComponentModel.BackgroundWorker = New ComponentModel.BackgroundWorker()

    Private Class myWebHeaderCollection
        Inherits WebHeaderCollection

        Sub New()

        End Sub

        Sub AddOverride(ByVal headername As String, headerValue As String)
            MyBase.AddWithoutValidate(headername, headerValue)

        End Sub
    End Class

    Public ReadOnly Property Name As String Implements ITransport.Name
        Get
            Return ".NET Websockets"
        End Get
    End Property


    ''' <summary>
    ''' Aborts and clears the socket only when it is Open, and raises no ConnectionDisruption; it
    ''' also detaches the network handlers added on open.
    ''' </summary>
    Public Sub Dispose() Implements ITransport.Dispose
        If socket IsNot Nothing AndAlso socket.State = WebSocketState.Open Then
            socket.Abort()
            socket.Dispose()
            socket = Nothing
        End If
        RemoveHandler NetworkChange.NetworkAddressChanged, AddressOf networkchange_NetworkAddressChanged
        RemoveHandler NetworkChange.NetworkAvailabilityChanged, AddressOf networkchange_NetworkAvailabilityChanged
    End Sub

    Public ReadOnly Property IsConnected As Boolean Implements ITransport.IsConnected
        Get
            If socket Is Nothing Then Return False
            Return (socket.State = WebSocketState.Open)
        End Get
    End Property

    Public ReadOnly Property LastMessage As Date Implements ITransport.LastMessage
        Get
            Return _lastMessage
        End Get
    End Property

    Private Function MakeCookie(cookies As List(Of Cookie)) As String
        Dim cookieHeader As String = Nothing
        For Each cookieItem In cookies
            If Not String.IsNullOrEmpty(cookieHeader) Then cookieHeader = cookieHeader & "; "
            cookieHeader = cookieHeader & cookieItem.Name & "=" & cookieItem.Value
        Next
        Return cookieHeader
    End Function

    ''' <summary>
    ''' Blocks the caller while the old socket closes and the handshake runs, and returns True only
    ''' when the new socket reaches Open.
    ''' </summary>
    Public Function OpenConnection(url As Uri, cookies As List(Of Cookie)) As Boolean Implements ITransport.OpenConnection
        Dim urlString As String = url.ToString
        ' Count 1 replaces only the first occurrence, so an https address gets the wss scheme and
        ' the http replace that follows finds nothing.
        urlString = Replace(urlString, "https://", "wss://", 1)
        urlString = Replace(urlString, "http://", "ws://", 1)

        If socket IsNot Nothing Then
            ' A socket still in a live state is asked to close, then polled every millisecond
            ' until Closed or until 5000 ms pass. One already Aborted, Closed or None is simply
            ' replaced.
            If socket.State <> WebSocketState.Aborted AndAlso socket.State <> WebSocketState.Closed AndAlso socket.State <> WebSocketState.None Then
                If socket.State <> WebSocketState.CloseSent AndAlso socket.State <> WebSocketState.Closed Then
                    socket.CloseAsync(WebSocketCloseStatus.Empty, Nothing, Nothing)
                End If
                Dim startTime As System.DateTime = DateAndTime.Now
                While (socket.State <> WebSocketState.Closed)
                    Dim elapsed = DateAndTime.Now - startTime
                    If (elapsed.TotalMilliseconds >= 5000) Then
                        Exit While
                    End If
                    Thread.Sleep(1)
                End While
                ' The field is cleared before Dispose, so a worker still looping on the old socket
                ' sees it is no longer current and exits without raising ConnectionDisruption.
                Dim oldSocket As ClientWebSocket = socket
                socket = Nothing
                oldSocket.Dispose()
            End If
        End If
        socket = New ClientWebSocket()
        ' Cookies are scoped to the ws/wss URL, and the container is created only when there is at
        ' least one cookie.
        For Each cookieItem In cookies
            If socket.Options.Cookies Is Nothing Then socket.Options.Cookies = New CookieContainer()
            socket.Options.Cookies.Add(New Uri(urlString), New Cookie(cookieItem.Name, cookieItem.Value))
        Next
        socket.Options.SetRequestHeader("API-Version", ResponseWareServer.API_VERSION)
        socket.Options.SetRequestHeader("X-Atmosphere-Framework", "2.2.1")
        socket.Options.SetRequestHeader("X-Atmosphere-Transport", "websocket")
        socket.Options.SetRequestHeader("X-Atmosphere-tracking-id", _trackingId)
        socket.Options.SetRequestHeader("X-Atmosphere-TrackMessageSize", "true")
        socket.Options.SetRequestHeader("X-Atmo-Protocol", "true")


        ' The default system proxy is used only when it does not bypass the https form of the
        ' address, and it gets ResponseWareServer._credentials when those are set.
        Dim proxy As System.Net.IWebProxy = System.Net.WebRequest.DefaultWebProxy
        Dim httpsUri As New Uri(Replace(urlString, "wss://", "https://", 1))
        If proxy IsNot Nothing AndAlso Not proxy.IsBypassed(httpsUri) Then
            socket.Options.Proxy = proxy
            ResponseWareServer.RaiseLogEvent("ResponseWareServer using Default Proxy '" & proxy.GetProxy(httpsUri).ToString & "'")
            If ResponseWareServer._credentials IsNot Nothing Then
                socket.Options.Proxy.Credentials = ResponseWareServer._credentials
                ResponseWareServer.RaiseLogEvent("Using credentials")
            End If
        ElseIf (socket.Options.Proxy IsNot Nothing) Then
            ResponseWareServer.RaiseLogEvent("ResponseWareServer using Proxy '" & socket.Options.Proxy.GetProxy(httpsUri).ToString & "'")
            If ResponseWareServer._credentials IsNot Nothing Then
                socket.Options.Proxy.Credentials = ResponseWareServer._credentials
                ResponseWareServer.RaiseLogEvent("Using credentials")
            End If
        End If


        Dim token As CancellationToken = cancelTokenSource.Token
        ' ConnectAsync is not awaited; State is polled every 10 ms until it leaves Connecting.
        Dim connectTask As Task = socket.ConnectAsync(New Uri(urlString), token)
        ' The deadline is half of DEFAULT_TIMEOUT read as milliseconds; for example, a value of
        ' 10000 allows 5000 ms.
        Dim timeoutIn As Date = DateAndTime.Now.AddMilliseconds(ResponseWareServer.DEFAULT_TIMEOUT / 2)
        While socket.State = WebSocketState.Connecting
            Thread.Sleep(10)
            If (DateAndTime.Now > timeoutIn) Then
                ResponseWareServer.RaiseLogEvent("ResponseWareServer websocket connect timeout")
                cancelTokenSource.Cancel()
                cancelTokenSource = New CancellationTokenSource()
                socket.Dispose()
                socket = Nothing
                Return False
            End If
        End While

        ' A server close during the handshake, or any other non-Open end state, fails the open
        ' before the network handlers are attached or the worker starts.
        If socket.State = WebSocketState.CloseReceived Then
            socket.CloseAsync(WebSocketCloseStatus.NormalClosure, String.Empty, CancellationToken.None)
            ResponseWareServer.RaiseLogEvent("ResponseWareServer websocket closed on connect attempt")
            Return False
        ElseIf socket.State <> WebSocketState.Open Then
            ResponseWareServer.RaiseLogEvent("ResponseWareServer socket state is " & socket.State & " after connect attempt", socket.CloseStatus.GetValueOrDefault())
            Return False
        End If

        ResponseWareServer.RaiseLogEvent("ResponseWareServer websocket opened", ResponseWareServer.BuildNetworkAddressInfo())
        lastValidNetworkInfo = ResponseWareServer.BuildValidNetworkAddressInfo
        _initialConnection = Now
        AddHandler NetworkChange.NetworkAddressChanged, AddressOf networkchange_NetworkAddressChanged
        AddHandler NetworkChange.NetworkAvailabilityChanged, AddressOf networkchange_NetworkAvailabilityChanged
        worker.RunWorkerAsync()
        _lastMessage = Now
        Return True
    End Function
    ''' <summary>
    ''' Ignored unless a socket is Open. If aborting or disposing throws, the error is logged and
    ''' ConnectionDisruption is still raised.
    ''' </summary>
    Private Sub networkchange_NetworkAddressChanged(sender As Object, e As EventArgs)
        If socket IsNot Nothing AndAlso socket.State = WebSocketState.Open Then
            ResponseWareServer.RaiseLogEvent("NetworkAddressChanged", ResponseWareServer.BuildNetworkAddressInfo)
            ' An address change that leaves the valid-address info identical to the snapshot is
            ' only logged, unless AlwaysDisconnectOnNetworkChange is set.
            If Not ResponseWareServer.Settings.AlwaysDisconnectOnNetworkChange AndAlso lastValidNetworkInfo = ResponseWareServer.BuildValidNetworkAddressInfo Then
                ResponseWareServer.RaiseLogEvent("Ignoring NetwordAddressChanged", ResponseWareServer.BuildValidNetworkAddressInfo)
            Else
                Try
                    socket.Abort()
                    socket.Dispose()
                    socket = Nothing
                Catch ex As Exception
                    ResponseWareServer.RaiseErrorLogEvent("Exception trying to kill socket", ex.Message & vbCrLf & ex.StackTrace)
                End Try
                RaiseEvent ConnectionDisruption(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any availability change while the socket is Open, whether the network came up or went down,
    ''' drops the socket and reports a disruption.
    ''' </summary>
    Private Sub networkchange_NetworkAvailabilityChanged(sender As Object, e As NetworkInformation.NetworkAvailabilityEventArgs)
        If socket IsNot Nothing AndAlso socket.State = WebSocketState.Open Then
            ResponseWareServer.RaiseLogEvent("NetworkAvailabilityChanged", e.IsAvailable)
            Try
                socket.Abort()
                socket.Dispose()
                socket = Nothing
            Catch ex As Exception
                ResponseWareServer.RaiseErrorLogEvent("Exception trying to kill socket", ex.Message & vbCrLf & ex.StackTrace)
            End Try
            RaiseEvent ConnectionDisruption(Me)
        End If
    End Sub

    ''' <summary>
    ''' As an Async Sub, DoWork returns to the BackgroundWorker at the first Await. The loop holds
    ''' the socket it started with and stops once the field no longer refers to it or it leaves
    ''' Open, so an old loop ends without touching a new socket.
    ''' </summary>
    Private Async Sub worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles worker.DoWork
        ' VB array bounds are upper indices, so this allocates 8193 bytes, the most one
        ' ReceiveAsync can return.
        Dim receiveBuffer As Byte() = New Byte(8192) {}
        Dim receiveBufferSegment As ArraySegment(Of Byte) = New ArraySegment(Of Byte)(receiveBuffer)
        Dim cancel = cancelTokenSource.Token
        ' Collects the chunks of one message until EndOfMessage, since a message larger than the
        ' buffer arrives over several receives.
        Dim sampleSocketStringBuilder As StringBuilder = New StringBuilder()
        Dim loopSocket As ClientWebSocket = socket

        While loopSocket IsNot Nothing AndAlso loopSocket Is socket AndAlso loopSocket.State = WebSocketState.Open
            Dim receiveResult As WebSocketReceiveResult
            Try
                Do
                    Dim receiveTask = loopSocket.ReceiveAsync(receiveBufferSegment, cancel)

                    receiveResult = Await receiveTask
                    Thread.Sleep(10)
                    ' A Close frame ends the loop at once; ConnectionDisruption is raised only if
                    ' this loop's socket is still the current one.
                    If (receiveResult.MessageType = WebSocketMessageType.Close) Then
                        If loopSocket Is socket Then
                            ResponseWareServer.RaiseLogEvent("Received Close from Server")
                            RaiseEvent ConnectionDisruption(Me)
                        End If
                        Exit Sub
                    Else
                        sampleSocketStringBuilder.Append(Encoding.UTF8.GetString(receiveBuffer, 0, receiveResult.Count))
                    End If
                Loop While (Not receiveResult.EndOfMessage)

                ' Cleared before raising, so if a handler throws, this text is not prepended to
                ' the next message.
                Dim receivedMessage = sampleSocketStringBuilder.ToString()
                sampleSocketStringBuilder.Clear()
                RaiseEvent ReceivedMessage(receivedMessage)
                _lastMessage = DateAndTime.Now
            Catch ex As Exception
                ResponseWareServer.RaiseErrorLogEvent("Exception fired during socket loop " & ex.Message, String.Join(vbCrLf, ex.StackTrace))
                ' Only a failure wrapping an IOException is treated as a dead connection. Other
                ' exceptions are logged, and the loop tries again while the socket stays Open.
                If (ex.InnerException IsNot Nothing AndAlso TypeOf (ex.InnerException) Is System.IO.IOException) Then
                    If loopSocket Is socket Then
                        If socket.State = WebSocketState.Open Then socket.Abort()
                        socket.Dispose()
                        socket = Nothing
                        RaiseEvent ConnectionDisruption(Me)
                    End If
                    Exit Sub
                End If
            End Try
        End While
        ' Reached once the socket is gone or no longer Open. Cleans up and reports a single
        ' disruption, unless the socket was already dropped or replaced elsewhere.
        Dim ownsSocket As Boolean = loopSocket IsNot Nothing AndAlso loopSocket Is socket
        If ownsSocket Then
            If socket.State = WebSocketState.Open Then socket.Abort()
            socket.Dispose()
            socket = Nothing
        End If
        ResponseWareServer.RaiseLogEvent("Exited Transport worker loop", "")
        If ownsSocket Then RaiseEvent ConnectionDisruption(Me)
    End Sub


    Public Sub SendMessage(data As String) Implements ITransport.SendMessage
        ' When not Open, the data is dropped without error. The method returns once the send has
        ' finished; a failed send is logged.
        SyncLock sendLock
            ' Read once into a local, so a teardown that sets the field to Nothing cannot null it
            ' between the check and SendAsync.
            Dim ws As ClientWebSocket = socket
            If ws Is Nothing OrElse ws.State <> WebSocketState.Open Then Exit Sub
            Dim sendBuffer = New ArraySegment(Of Byte)(Encoding.UTF8.GetBytes(data))
            Try
                ' Each call is sent as one complete text frame. Wait rethrows failures wrapped in
                ' an AggregateException, which the Catch logs.
                ws.SendAsync(sendBuffer, WebSocketMessageType.Text, True, CancellationToken.None).Wait()
            Catch ex As Exception
                ResponseWareServer.RaiseErrorLogEvent("Exception sending on socket " & ex.Message, ex.StackTrace)
            End Try
        End SyncLock
    End Sub

    Public Function TestConnection() As Boolean Implements ITransport.TestConnection
        Return True
    End Function

    Public Sub CloseConnection() Implements ITransport.CloseConnection
        If socket Is Nothing OrElse socket.State <> WebSocketState.Open Then Exit Sub
        Close()
    End Sub

    Private Sub Close()
        ResponseWareServer.RaiseLogEvent("Closing websocket")
        ' Waits at most 2000 ms for the close handshake, then disposes, clears and reports the
        ' disruption whether or not the handshake completed.
        socket.CloseAsync(WebSocketCloseStatus.Empty, Nothing, CancellationToken.None).Wait(2000)
        ResponseWareServer.RaiseLogEvent("Closed websocket")
        socket.Dispose()
        socket = Nothing
        RaiseEvent ConnectionDisruption(Me)
    End Sub

    Public Sub Abort() Implements ITransport.Abort
        ResponseWareServer.RaiseLogEvent("Manual Abort")
        ' The log entry is written even when there is nothing to abort; a missing or non-Open
        ' socket raises no event.
        If socket Is Nothing OrElse socket.State <> WebSocketState.Open Then Exit Sub
        socket.Abort()
        socket.Dispose()
        socket = Nothing
        RaiseEvent ConnectionDisruption(Me)
    End Sub
End Class
