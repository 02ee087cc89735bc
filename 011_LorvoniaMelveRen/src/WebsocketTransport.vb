' Carries this transport's traffic over a WebSocket4Net client socket behind the ITransport
' contract. OpenConnection tears down any earlier socket and builds a new one with
' Atmosphere-style headers and cookies. It routes the socket through the system proxy when one
' applies, then blocks until the handshake ends or times out, and runs one more pass if an error
' event has turned on basic proxy authentication. Socket events feed back as ReceivedMessage and
' ConnectionDisruption. Network address and availability changes are subscribed in the constructor
' and unsubscribed in Dispose, and they also drop an open socket.
Imports System.Net
Imports System.Net.NetworkInformation
Imports Lorvonia.MelveRen.WebsocketProxy

Friend Class WebsocketTransport
    Implements ITransport

    ''' <summary>
    ''' These are static, system-wide events, so they keep a reference to this instance until
    ''' Dispose removes the handlers.
    ''' </summary>
    Public Sub New()
        AddHandler NetworkChange.NetworkAddressChanged, AddressOf networkchange_NetworkAddressChanged
        AddHandler NetworkChange.NetworkAvailabilityChanged, AddressOf networkchange_NetworkAvailabilityChanged
    End Sub

    Public ReadOnly Property Name As String Implements ITransport.Name
        Get
            Return "Websocket4Net"
        End Get
    End Property

    ''' <summary>
    ''' Removing the static handlers is what releases the instance from NetworkChange; after that
    ''' the socket is disposed and the field cleared.
    ''' </summary>
    Public Sub Dispose() Implements ITransport.Dispose
        RemoveHandler NetworkChange.NetworkAddressChanged, AddressOf networkchange_NetworkAddressChanged
        RemoveHandler NetworkChange.NetworkAvailabilityChanged, AddressOf networkchange_NetworkAvailabilityChanged
        If socket IsNot Nothing Then socket.Dispose() : socket = Nothing
    End Sub

    Public ReadOnly Property IsConnected As Boolean Implements ITransport.IsConnected
        Get
            If socket Is Nothing Then Return False
            Return socket.State = WebSocket4Net.WebSocketState.Open
        End Get
    End Property

    ''' <summary>
    ''' Because the field is WithEvents, each assignment moves the Handles subscriptions to the new
    ''' socket. Assigning Nothing detaches them, so a socket cleared before disposal no longer
    ''' reaches the handlers below.
    ''' </summary>
    Private WithEvents socket As WebSocket4Net.WebSocket
    ''' <summary>
    ''' Used as the LastMessage value only while no socket exists; it is set at construction and
    ''' refreshed in socket_Opened.
    ''' </summary>
    Private _lastMessage As DateTime = Now
    Public ReadOnly Property LastMessage As Date Implements ITransport.LastMessage
        Get
            ' Reading the field once into a local means a concurrent reset between the null check
            ' and the property read cannot cause a null dereference.
            Dim current As WebSocket4Net.WebSocket = socket
            If current Is Nothing Then Return _lastMessage
            Return current.LastActiveTime
        End Get
    End Property
    ''' <summary>
    ''' Never changed in this class, so every connection sends "0" as its tracking id header.
    ''' </summary>
    Private _trackingId As String = "0"

    ''' <summary>
    ''' Set only by socket_Error and only ever to True; each new HttpConnectProxy copies it.
    ''' </summary>
    Private basicAuthentication As Boolean = False

    ''' <summary>
    ''' Joins the cookies as name=value pairs separated by "; ", so a=1 and b=2 give "a=1; b=2". An
    ''' empty list returns Nothing.
    ''' </summary>
    Private Function MakeCookie(cookies As List(Of Cookie)) As String
        Dim cookie As String = Nothing
        For Each c As System.Net.Cookie In cookies
            If Not String.IsNullOrEmpty(cookie) Then
                cookie &= "; "
            End If
            cookie &= c.Name & "=" & c.Value
        Next
        Return cookie
    End Function

    ''' <summary>
    ''' Blocks the caller and returns True only when the socket ends up in the Open state.
    ''' </summary>
    Public Function OpenConnection(url As Uri, cookies As List(Of Cookie)) As Boolean Implements ITransport.OpenConnection

        Dim headers As New List(Of KeyValuePair(Of String, String))
        headers.Add(New KeyValuePair(Of String, String)("Content-Type", "application/json"))
        headers.Add(New KeyValuePair(Of String, String)("Accept", "application/json"))
        headers.Add(New KeyValuePair(Of String, String)("API-Version", ResponseWareServer.API_VERSION))
        headers.Add(New KeyValuePair(Of String, String)("Connection", "keep-alive"))
        headers.Add(New KeyValuePair(Of String, String)("X-Atmosphere-Framework", "2.2.1"))
        headers.Add(New KeyValuePair(Of String, String)("X-Atmosphere-Transport", "websocket"))
        headers.Add(New KeyValuePair(Of String, String)("X-Atmosphere-tracking-id", _trackingId))
        headers.Add(New KeyValuePair(Of String, String)("X-Atmosphere-TrackMessageSize", "true"))
        headers.Add(New KeyValuePair(Of String, String)("X-Atmo-Protocol", "true"))
        headers.Add(New KeyValuePair(Of String, String)("Cookie", MakeCookie(cookies)))

        Dim strUrl = url.ToString()

        strUrl = Replace(strUrl, "https://", "wss://")
        strUrl = Replace(strUrl, "http://", "ws://")

        ' Each connect attempt waits for half the default timeout; for example, 30000 would give
        ' 15000 ms. CInt rounds a fractional half to the nearest even number.
        Dim Timeout As Integer = CInt(ResponseWareServer.DEFAULT_TIMEOUT / 2)

        ResponseWareServer.RaiseLogEvent("OpenConnection to '" & strUrl & "' with WebsocketTransport", Nothing)

        ' A socket in state None was never opened, so it skips this block. Any other socket is
        ' closed if needed and polled for up to 5000 ms, then disposed whether or not it reached
        ' Closed.
        If socket IsNot Nothing AndAlso socket.State <> WebSocket4Net.WebSocketState.None Then
            If socket.State <> WebSocket4Net.WebSocketState.Closing AndAlso socket.State <> WebSocket4Net.WebSocketState.Closed Then socket.Close()
            Dim start As Date = Now
            While socket.State <> WebSocket4Net.WebSocketState.Closed AndAlso (Now - start).TotalMilliseconds < 5000
                Threading.Thread.Sleep(1)
            End While
            Dim oldSocket As WebSocket4Net.WebSocket = socket
            socket = Nothing
            oldSocket.Dispose()
        End If

        Dim retry As Boolean = False
        Do
            retry = False

            ' Disposes the socket from the previous pass, or a never-opened socket that the block
            ' above skipped.
            If socket IsNot Nothing Then
                Dim previousSocket As WebSocket4Net.WebSocket = socket
                socket = Nothing
                previousSocket.Dispose()
            End If

            ' A fresh socket is built on every pass from the same header list; the Handles
            ' subscriptions attach to it through the WithEvents field.
            socket = New WebSocket4Net.WebSocket(strUrl, "", Nothing, headers, Nothing, String.Empty, WebSocket4Net.WebSocketVersion.Rfc6455, Nothing)

            ' The proxy lookup asks about the https form of a wss address, since the system proxy
            ' is configured for HTTP schemes.
            Dim target As Uri = New Uri(Replace(strUrl, "wss://", "https://"))
            Dim systemProxy As IWebProxy = WebRequest.GetSystemWebProxy
            Dim proxyUrl As Uri = Nothing
            If systemProxy IsNot Nothing AndAlso Not systemProxy.IsBypassed(target) Then proxyUrl = systemProxy.GetProxy(target)

            Dim proxy As HttpConnectProxy = Nothing
            If proxyUrl IsNot Nothing Then
                ' Only the first resolved address of the proxy host is used; if none resolves, the
                ' socket connects directly.
                Dim addr As Net.IPAddress() = Dns.GetHostAddresses(proxyUrl.Host)
                ResponseWareServer.RaiseLogEvent("Found Proxy for " & url.ToString(), proxyUrl.Host)
                If addr.Count > 0 Then
                    proxy = New HttpConnectProxy(New Net.IPEndPoint(addr(0), proxyUrl.Port), 8192)
                    proxy.BasicAuthentication = basicAuthentication
                    socket.Proxy = proxy
                End If
            Else
                ResponseWareServer.RaiseLogEvent("No Proxy found for " & url.ToString, Nothing)
            End If

            ' No automatic pings are sent, so LastActiveTime advances only with real traffic.
            socket.EnableAutoSendPing = False

            socket.Open()

            ' The deadline counts from the return of Open, and the state is polled every 10 ms.
            Dim expire As DateTime = DateTime.Now.AddMilliseconds(Timeout)
            ' On timeout, socket is disposed and set to Nothing, which ends this wait and makes the
            ' method return False.
            Dim connecting As WebSocket4Net.WebSocket = socket
            While connecting IsNot Nothing AndAlso connecting.State = WebSocket4Net.WebSocketState.Connecting
                Threading.Thread.Sleep(10)
                If DateTime.Now > expire Then
                    socket = Nothing
                    connecting.Dispose()
                    connecting = Nothing
                    ResponseWareServer.RaiseLogEvent("Timed out waiting for connection", Nothing)
                End If
            End While

            ' A second pass happens when socket_Error switched basicAuthentication during this
            ' attempt. On that pass the new proxy copies the flag, which can only stay True, so
            ' the condition is false afterwards and the loop runs at most twice. The retry wait is
            ' fixed at 5000 ms.
            If proxy IsNot Nothing AndAlso ResponseWareServer._credentials IsNot Nothing AndAlso basicAuthentication <> proxy.BasicAuthentication Then
                retry = True
                Timeout = 5000
                ResponseWareServer.RaiseLogEvent("Proxy Retry", Nothing)
            End If

        Loop While retry

        If socket IsNot Nothing Then
            ' A socket caught in Closing is closed outright and counts as a failure.
            If socket.State = WebSocket4Net.WebSocketState.Closing Then
                socket.Close()
                Return False
            ElseIf socket.State <> WebSocket4Net.WebSocketState.Open Then
                Return False
            Else
                Return socket.State = WebSocket4Net.WebSocketState.Open
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Data is silently dropped when no socket is open.
    ''' </summary>
    Public Sub SendMessage(data As String) Implements ITransport.SendMessage
        If socket IsNot Nothing AndAlso socket.State = WebSocket4Net.WebSocketState.Open Then
            socket.Send(data)
        End If
    End Sub


    Public Function TestConnection() As Boolean Implements ITransport.TestConnection
        Return True
    End Function

    ''' <summary>
    ''' The field stays set, so the Closed event from this socket still reaches socket_Closed and
    ''' raises ConnectionDisruption.
    ''' </summary>
    Public Sub CloseConnection() Implements ITransport.CloseConnection
        If socket IsNot Nothing AndAlso socket.State = WebSocket4Net.WebSocketState.Open Then
            socket.Close()
            socket.EnableAutoSendPing = False
        End If
    End Sub

    Public Event ConnectionDisruption As ITransport.ConnectionDisruptionEventHandler Implements ITransport.ConnectionDisruption
    Public Event ReceivedMessage As ITransport.ReceivedMessageEventHandler Implements ITransport.ReceivedMessage
    Public Event ParsingError As ITransport.ParsingErrorEventHandler Implements ITransport.ParsingError

    ''' <summary>
    ''' Fires for any close of the socket still held in the field; sockets already cleared from the
    ''' field are detached and do not get here.
    ''' </summary>
    Private Sub socket_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles socket.Closed
        RaiseEvent ConnectionDisruption(Me)
    End Sub

    Private Sub socket_DataReceived(sender As Object, e As WebSocket4Net.DataReceivedEventArgs) Handles socket.DataReceived

    End Sub

    Private Sub socket_Error(sender As Object, e As SuperSocket.ClientEngine.ErrorEventArgs) Handles socket.Error
        ' Only the exact message text of the inner exception is checked. The resulting flag drives
        ' the retry test in OpenConnection.
        If e.Exception IsNot Nothing AndAlso e.Exception.InnerException IsNot Nothing AndAlso e.Exception.InnerException.Message = "Basic authentication requested" Then
            basicAuthentication = True
        End If
    End Sub

    Private Sub socket_MessageReceived(ByVal sender As Object, ByVal e As WebSocket4Net.MessageReceivedEventArgs) Handles socket.MessageReceived
        RaiseEvent ReceivedMessage(e.Message)
    End Sub

    ''' <summary>
    ''' The network snapshot taken here is the baseline that networkchange_NetworkAddressChanged
    ''' compares against to ignore changes that leave it unchanged.
    ''' </summary>
    Private Sub socket_Opened(ByVal sender As Object, ByVal e As EventArgs) Handles socket.Opened
        _lastMessage = Now
        ResponseWareServer.RaiseLogEvent("ResponseWareServer websocket opened", ResponseWareServer.BuildNetworkAddressInfo(10000000L))
        lastValidNetworkInfo = ResponseWareServer.BuildValidNetworkAddressInfo(10000000L)
    End Sub

    ''' <summary>
    ''' Empty until the first successful open, so any change before then cannot match the snapshot.
    ''' </summary>
    Dim lastValidNetworkInfo As String = String.Empty
    ''' <summary>
    ''' NetworkChange raises this on a system thread. An open socket is dropped unless the
    ''' valid-address snapshot is unchanged and the setting does not force a disconnect.
    ''' ConnectionDisruption is raised even if the disposal threw.
    ''' </summary>
    Private Sub networkchange_NetworkAddressChanged(ByVal sender As Object, ByVal e As EventArgs)
        If socket IsNot Nothing AndAlso socket.State = WebSocket4Net.WebSocketState.Open Then
            ResponseWareServer.RaiseLogEvent("NetworkAddressChanged", ResponseWareServer.BuildNetworkAddressInfo(10000000L))

            If Not ResponseWareServer.Settings.AlwaysDisconnectOnNetworkChange AndAlso lastValidNetworkInfo = ResponseWareServer.BuildValidNetworkAddressInfo(10000000L) Then
                ResponseWareServer.RaiseLogEvent("Ignoring NetwordAddressChanged", ResponseWareServer.BuildValidNetworkAddressInfo(10000000L))
                Return
            End If

            Try
                socket.Dispose()
                socket = Nothing
            Catch ex As Exception
                ResponseWareServer.RaiseErrorLogEvent("Exception trying to kill socket", ex.Message & vbCrLf & ex.StackTrace)
            End Try
            RaiseEvent ConnectionDisruption(Me)
        End If
    End Sub

    ''' <summary>
    ''' Reacts to every availability change, whether the network went up or down, but only when a
    ''' socket is currently open.
    ''' </summary>
    Private Sub networkchange_NetworkAvailabilityChanged(ByVal sender As System.Object, ByVal e As System.Net.NetworkInformation.NetworkAvailabilityEventArgs)
        If socket IsNot Nothing AndAlso socket.State = WebSocket4Net.WebSocketState.Open Then
            Try
                socket.Dispose()
                socket = Nothing
            Catch ex As Exception
                ResponseWareServer.RaiseErrorLogEvent("Exception trying to kill socket", ex.Message & vbCrLf & ex.StackTrace)
            End Try
            RaiseEvent ConnectionDisruption(Me)
        End If
    End Sub

    ''' <summary>
    ''' The field is cleared before disposal, which detaches socket_Closed. For that reason
    ''' ConnectionDisruption is raised here directly, even when there was no socket.
    ''' </summary>
    Public Sub Abort() Implements ITransport.Abort
        Dim abortedSocket As WebSocket4Net.WebSocket = socket
        socket = Nothing
        If abortedSocket IsNot Nothing Then abortedSocket.Dispose()
        RaiseEvent ConnectionDisruption(Me)
    End Sub

End Class
