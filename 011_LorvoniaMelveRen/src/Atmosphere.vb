' The push channel to the ResponseWare server over the ITransport classes, with the server's SOCKET_OPEN/SOCKET_DENIED answer and size-tracked ("length|message") frames.
Imports System.Net

Friend Class Atmosphere

    Public Enum SupportedTransports
        NONE
        WEBSOCKETS
        LONG_POLLING
    End Enum

    Public Event ReceivedMessage(data As String)
    Public Event LostConnection()
    Public Event ParsingError(data As String)

    Private WithEvents _transport As ITransport
    Private _transportUsed As SupportedTransports = SupportedTransports.NONE
    Private _buffer As String = String.Empty
    ''' <summary>
    ''' Stays Nothing until SetConnectionResult records the server's answer; True accepts the
    ''' connection, False denies it.
    ''' </summary>
    Private _connectionResult As Boolean? = Nothing
    Private _connected As Boolean = False
    Private _rejected As Boolean = False

    Public ReadOnly Property TransportUsed As SupportedTransports
        Get
            Return _transportUsed
        End Get
    End Property

    Public ReadOnly Property IsConnected As Boolean
        Get
            ' True only after the handshake succeeded in Connect and while the current transport
            ' still reports itself connected.
            Return _connected AndAlso _transport IsNot Nothing AndAlso _transport.IsConnected
        End Get
    End Property

    Public ReadOnly Property ConnectionRejected As Boolean
        Get
            Return _rejected
        End Get
    End Property

    Public ReadOnly Property LastMessageTimeStamp As DateTime
        Get
            If _transport Is Nothing Then Return DateTime.MinValue
            Return _transport.LastMessage
        End Get
    End Property

    ''' <summary>
    ''' Tries each transport in turn and returns True with the first one the server accepts. It
    ''' waits up to DEFAULT_TIMEOUT for the answer, polling every 10 ms. A timeout or an open
    ''' failure moves on to the next transport, a denial stops at once, and if no transport is
    ''' accepted the result is False.
    ''' </summary>
    Public Function Connect(url As Uri, cookies As List(Of Cookie)) As Boolean
        ' Drops any earlier transport so that only one is ever wired to the handlers.
        Disconnect()
        _rejected = False
        ' The original websockets are .NET's own (WebsocketTransportII); the default is the WebSocket4Net transport.
        Dim original As Boolean = ResponseWareServer.Settings IsNot Nothing AndAlso ResponseWareServer.Settings.PreferOriginalWebsockets
        ' A WebSocket transport comes first, and long polling is the fallback.
        Dim candidates As ITransport() = {If(original, CType(New WebsocketTransportII(), ITransport), New WebsocketTransport()), New LongPollingTransport()}
        For Each candidate In candidates
            ' Both are reset for each candidate, so a partial frame or an answer left by the
            ' previous transport does not carry over.
            _buffer = String.Empty
            _connectionResult = Nothing
            _transport = candidate
            _transportUsed = If(TypeOf candidate Is LongPollingTransport, SupportedTransports.LONG_POLLING, SupportedTransports.WEBSOCKETS)
            If OpenTransport(url, cookies) Then
                Dim expire As Date = Now.AddMilliseconds(ResponseWareServer.DEFAULT_TIMEOUT)
                While Not _connectionResult.HasValue AndAlso Now < expire
                    Threading.Thread.Sleep(10)
                End While
                If _connectionResult.GetValueOrDefault() Then
                    _connected = True
                    Return True
                End If
                ' A value here can only be False, which means the server denied the connection; a
                ' timeout leaves it Nothing.
                _rejected = _connectionResult.HasValue
            End If
            Disconnect()
            ' A denial is final, so long polling is not tried after a denied WebSocket.
            If _rejected Then Exit For
        Next
        Return False
    End Function

    Private Function OpenTransport(url As Uri, cookies As List(Of Cookie)) As Boolean
        Try
            Return _transport.OpenConnection(url, cookies)
        Catch ex As Exception
            ResponseWareServer.RaiseErrorLogEvent("Exception opening " & _transport.Name, ex.Message)
            Return False
        End Try
    End Function

    Public Sub SetConnectionResult(result As Boolean)
        _connectionResult = result
    End Sub

    Public Sub Disconnect()
        _connected = False
        Dim transport As ITransport = _transport
        ' Clearing the WithEvents field first detaches its handlers, so a disruption raised while
        ' the old transport closes never reaches Transport_ConnectionDisruption.
        _transport = Nothing
        If transport IsNot Nothing Then
            Try
                transport.CloseConnection()
                transport.Dispose()
            Catch ex As Exception
                ResponseWareServer.RaiseErrorLogEvent("Exception closing transport", ex.Message)
            End Try
        End If
        _transportUsed = SupportedTransports.NONE
    End Sub

    Public Sub Abort()
        If _transport IsNot Nothing Then _transport.Abort()
    End Sub

    Public Sub SendMessage(data As String)
        If _transport IsNot Nothing Then _transport.SendMessage(data)
    End Sub

    Private Sub Transport_ConnectionDisruption(sender As ITransport) Handles _transport.ConnectionDisruption
        ' Raises LostConnection only once per accepted connection, and never for disruptions
        ' during Connect's handshake, when _connected is still False.
        If _connected Then
            _connected = False
            RaiseEvent LostConnection()
        End If
    End Sub

    Private Sub Transport_ParsingError(message As String, data As String) Handles _transport.ParsingError
        RaiseEvent ParsingError(data)
    End Sub

    Private Sub Transport_ReceivedMessage(data As String) Handles _transport.ReceivedMessage
        ' Data may split or join frames, so it accumulates here. For example, "5|hello3|ab" raises
        ' "hello" and keeps "3|ab" until one more character arrives.
        _buffer &= data
        Do
            Dim separatorIndex As Integer = _buffer.IndexOf("|"c)
            Dim length As Integer
            If separatorIndex < 0 Then Exit Do
            If Not Integer.TryParse(_buffer.Substring(0, separatorIndex), length) Then
                ' A prefix that is not a number discards the whole buffer, including any later
                ' frames in it.
                RaiseEvent ParsingError(_buffer)
                _buffer = String.Empty
                Exit Do
            End If
            ' The length counts string characters, and an incomplete frame waits for the next
            ' call.
            If _buffer.Length - separatorIndex - 1 < length Then Exit Do
            Dim message As String = _buffer.Substring(separatorIndex + 1, length)
            _buffer = _buffer.Substring(separatorIndex + 1 + length)
            ' Whitespace-only frames and zero-length frames such as "0|" are consumed but not
            ' raised.
            If message.Trim().Length > 0 Then RaiseEvent ReceivedMessage(message)
        Loop
    End Sub

End Class
