''' <summary>
''' Implements a long-polling message transport using two WebClient instances: one repeatedly reads
''' from the server to receive messages, and the other uploads outgoing data to the same base
''' address. OpenConnection attaches cookies and the base address, starts a background worker that
''' issues reads in a loop, and then blocks until the worker marks the transport connected. Each
''' successful read stores the server's tracking id, raises ReceivedMessage with the decoded body
''' and updates LastMessage. Later reads and sends carry that id in their headers. CloseConnection
''' clears the connected flag and waits for the worker loop to exit.
''' </summary>
Friend Class LongPollingTransport
    Implements ITransport

    Private WithEvents webReader As New System.Net.WebClient
    Private WithEvents webWriter As New System.Net.WebClient
    ''' <summary>
    ''' Starts as "0" and is replaced by the value the server returns after a successful read. Both
    ''' the reader and the writer send the current value.
    ''' </summary>
    Private trackingId As String = "0"
    Private _lastMessage As Date = Now
    Private _isConnected As Boolean = False
    ''' <summary>
    ''' Lets only one upload be in flight at a time. UploadDataCompleted clears it.
    ''' </summary>
    Private _isUploading As Boolean = False
    Private WithEvents worker As New ComponentModel.BackgroundWorker

    Public Event ConnectionDisruption As ITransport.ConnectionDisruptionEventHandler Implements ITransport.ConnectionDisruption
    Public Event ReceivedMessage As ITransport.ReceivedMessageEventHandler Implements ITransport.ReceivedMessage
    Public Event ParsingError As ITransport.ParsingErrorEventHandler Implements ITransport.ParsingError
    Public Sub New()
        webReader.Headers.Add("X-Atmosphere-Framework", "01")
        webReader.Headers.Add("X-Atmosphere-Transport", "LONG-POLLING")
        webReader.Headers.Add("X-Atmosphere-tracking-id", "0")
        webReader.Headers.Add("X-atmo-protocol", "true")
        webReader.Headers.Add("X-Atmosphere-TrackMessageSize", "true")
        webReader.Headers("Content-Type") = "application/json"
        webReader.Headers.Add("API-Version", "01")
        webWriter.Headers.Add("X-Atmosphere-Framework", "01")
        webWriter.Headers.Add("X-Atmosphere-Transport", "long-polling")
        webWriter.Headers.Add("X-Atmosphere-tracking-id", "0")
        webWriter.Headers("Content-Type") = "application/json"
        webWriter.Headers.Add("API-Version", "01")
    End Sub

    Public ReadOnly Property Name As String Implements ITransport.Name
        Get
            Return "LongPolling"
        End Get
    End Property

    Public Sub Dispose() Implements ITransport.Dispose
    End Sub

    Public ReadOnly Property IsConnected As Boolean Implements ITransport.IsConnected
        Get
            Return _isConnected

        End Get
    End Property

    Public ReadOnly Property LastMessage As Date Implements ITransport.LastMessage
        Get
            Return _lastMessage
        End Get
    End Property

    ''' <summary>
    ''' Joins cookies as name=value pairs separated by "; ", so cookies a=1 and b=2 give "a=1; b=2".
    ''' For an empty list the loop never runs and Nothing is returned.
    ''' </summary>
    Private Function MakeCookie(cookies As List(Of Net.Cookie)) As String
        Dim cookieString As String = Nothing
        For Each cookie As Net.Cookie In cookies
            If Not String.IsNullOrEmpty(cookieString) Then
                cookieString += "; "
            End If
            cookieString += cookie.Name & "=" & cookie.Value
        Next
        Return cookieString
    End Function

    Public Function OpenConnection(url As Uri, cookies As List(Of Net.Cookie)) As Boolean Implements ITransport.OpenConnection
        Dim thisUrl As String = url.ToString
        webReader.Headers.Add("Cookie", MakeCookie(cookies))
        webWriter.Headers.Add("Cookie", MakeCookie(cookies))
        webReader.BaseAddress = thisUrl
        webWriter.BaseAddress = thisUrl
        worker.RunWorkerAsync()

        ' Checks every 10 ms for up to 10 seconds for the worker to set _isConnected. Returning
        ' False on timeout does not stop the worker.
        Dim deadline As Date = Now.AddSeconds(10)
        While Not _isConnected
            Threading.Thread.Sleep(10)
            If Now > deadline Then
                Return False
            End If
        End While
        Return True
    End Function

    Public Sub SendMessage(data As String) Implements ITransport.SendMessage
        ' While an upload is pending, the data is neither sent nor queued.
        If _isUploading = False Then
            ' Removing the header before adding it replaces the value instead of adding a second
            ' one.
            webWriter.Headers.Remove("X-Atmosphere-tracking-id")
            webWriter.Headers.Add("X-Atmosphere-tracking-id", trackingId)
            webWriter.UploadDataAsync(New Uri(webWriter.BaseAddress), System.Text.Encoding.UTF8.GetBytes(data))
            _isUploading = True
        End If

    End Sub

    Public Function TestConnection() As Boolean Implements ITransport.TestConnection
        Return True
    End Function

    Public Sub CloseConnection() Implements ITransport.CloseConnection
        _isConnected = False
        ' The worker checks the flag only between reads, so this can block until the current poll
        ' completes.
        While worker.IsBusy
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Sub worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles worker.DoWork
        Dim outputString(65535) As Char
        ' Setting the flag here is what releases the wait in OpenConnection.
        _isConnected = True
        While _isConnected
            webReader.Headers.Remove("X-Atmosphere-tracking-id")
            webReader.Headers.Add("X-Atmosphere-tracking-id", trackingId)
            Try
                webReader.OpenReadAsync(New Uri(webReader.BaseAddress))
                ' OpenReadAsync returns immediately, so spinning on IsBusy keeps only one read
                ' outstanding before the loop issues the next request.
                While webReader.IsBusy
                    Threading.Thread.Sleep(10)
                End While
            Catch ex As Exception
                ' An exception while starting a read ends the loop and reports a disruption.
                _isConnected = False
                RaiseEvent ConnectionDisruption(Me)
            End Try
        End While
    End Sub

    Private Sub webWriter_UploadDataCompleted(sender As Object, e As System.Net.UploadDataCompletedEventArgs) Handles webWriter.UploadDataCompleted
        _isUploading = False
    End Sub

    Private Sub webReader_OpenReadCompleted(sender As Object, e As System.Net.OpenReadCompletedEventArgs) Handles webReader.OpenReadCompleted
        Dim dataBuffer(65536) As Byte
        ' A cancelled read is ignored. Any other error marks the transport disconnected and raises
        ' ConnectionDisruption, which also ends the worker loop.
        If e.Cancelled = False AndAlso e.Error Is Nothing Then
            Try
                ' If reading the header throws, the exception is swallowed and the previous
                ' tracking id is kept.
                trackingId = webReader.ResponseHeaders("X-Atmosphere-tracking-id")
            Catch
            End Try
            Dim responseText As String
            Using s = e.Result
                Dim dataLength As Integer = 0
                ' Reads the whole response in chunks of at most 65536 bytes, then decodes it.
                Dim ms As New IO.MemoryStream
                dataLength = s.Read(dataBuffer, 0, 65536)
                While dataLength > 0
                    ms.Write(dataBuffer, 0, dataLength)
                    dataLength = s.Read(dataBuffer, 0, 65536)
                End While
                responseText = System.Text.Encoding.UTF8.GetString(ms.ToArray())
            End Using

            ' The event is raised on the thread running the completion callback, before
            ' LastMessage is updated.
            RaiseEvent ReceivedMessage(responseText)
            webReader.CancelAsync()
            _lastMessage = Now
        ElseIf e.Cancelled = False Then
            _isConnected = False
            RaiseEvent ConnectionDisruption(Me)
        End If

    End Sub

    Public Sub Abort() Implements ITransport.Abort
        Throw New NotImplementedException()
    End Sub
End Class
