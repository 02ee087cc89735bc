' The websocket's HTTP CONNECT proxy, with basic authentication from the user's credentials once the proxy asks for it.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports SuperSocket.ClientEngine

Namespace WebsocketProxy

    Friend Class HttpConnectProxy
        Implements IProxyConnector

        Private ReadOnly _proxyEndPoint As EndPoint
        Private ReadOnly _receiveBufferSize As Integer

        Public Property BasicAuthentication As Boolean = False

        Public Event Completed As EventHandler(Of ProxyEventArgs) Implements IProxyConnector.Completed

        Public Sub New(proxyEndPoint As EndPoint, receiveBufferSize As Integer)
            _proxyEndPoint = proxyEndPoint
            _receiveBufferSize = receiveBufferSize
        End Sub

        Public Sub Connect(remoteEndPoint As EndPoint) Implements IProxyConnector.Connect
            ' Returns at once; the outcome comes only through Completed, raised on a thread-pool
            ' thread.
            Threading.ThreadPool.QueueUserWorkItem(Sub(state) ConnectThroughProxy(remoteEndPoint))
        End Sub

        Private Sub ConnectThroughProxy(remoteEndPoint As EndPoint)
            Dim socket As New Socket(_proxyEndPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
            Try
                Dim target As String = remoteEndPoint.ToString()
                If TypeOf remoteEndPoint Is DnsEndPoint Then
                    ' A DnsEndPoint becomes host:port; any other endpoint uses its own ToString
                    ' text as the CONNECT target and Host value.
                    target = DirectCast(remoteEndPoint, DnsEndPoint).Host & ":" & DirectCast(remoteEndPoint, DnsEndPoint).Port
                End If
                socket.Connect(_proxyEndPoint)
                ' Each header ends with CRLF; the extra CRLF added when sending ends the header
                ' block.
                Dim request As String = "CONNECT " & target & " HTTP/1.1" & vbCrLf & "Host: " & target & vbCrLf & "Proxy-Connection: Keep-Alive" & vbCrLf
                If BasicAuthentication AndAlso ResponseWareServer._credentials IsNot Nothing Then
                    Dim userPass As String = ResponseWareServer._credentials.UserName & ":" & ResponseWareServer._credentials.Password
                    ' Added only when BasicAuthentication is set and credentials exist, as Base64
                    ' of the UTF-8 text "user:password".
                    request &= "Proxy-Authorization: Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(userPass)) & vbCrLf
                End If
                socket.Send(Encoding.ASCII.GetBytes(request & vbCrLf))

                ' The proxy's answer ends with an empty line; nothing else comes before the tunnel is used.
                Dim answer As New StringBuilder()
                Dim buffer(_receiveBufferSize - 1) As Byte
                While answer.ToString().IndexOf(vbCrLf & vbCrLf) < 0
                    ' Reading one byte at a time stops exactly at the blank line, so no tunnel
                    ' data is taken from the socket; only the first byte of the buffer is used.
                    Dim read As Integer = socket.Receive(buffer, 0, 1, SocketFlags.None)
                    If read = 0 Then Throw New Exception("The proxy closed the connection")
                    answer.Append(ChrW(buffer(0)))
                End While
                ' In a status line such as "HTTP/1.1 200 Connection established", split on spaces,
                ' parts(1) is "200".
                Dim statusLine As String = answer.ToString().Split({vbCrLf}, StringSplitOptions.None)(0)
                Dim parts As String() = statusLine.Split(" "c)
                If parts.Length > 1 AndAlso parts(1) = "200" Then
                    RaiseEvent Completed(Me, New ProxyEventArgs(socket, target))
                ElseIf parts.Length > 1 AndAlso parts(1) = "407" AndAlso answer.ToString().IndexOf("Basic", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Throw New Exception("Basic authentication requested")
                Else
                    Throw New Exception("The proxy refused the connection: " & statusLine)
                End If
            Catch ex As Exception
                socket.Close()
                ' On any failure the socket is closed and Completed carries the exception; on
                ' success the open socket is handed over and this class no longer closes it.
                RaiseEvent Completed(Me, New ProxyEventArgs(ex))
            End Try
        End Sub

    End Class

End Namespace
