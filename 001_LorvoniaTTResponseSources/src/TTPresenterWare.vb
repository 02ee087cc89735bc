Imports System.IO
Imports System.Threading
Imports System.Environment
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Xml
Imports Bonjour
Public Class TTPresenterWare
    Public Sub New()
        ' Both flags start off here, so nothing listens and Send writes nothing until AcceptData
        ' is set to True.
        bAccept = False
        bActive = False
        Try
            ' Creating the Bonjour event manager throws when the Bonjour runtime cannot be
            ' created, and the catch below turns that into BonjourInstalled = False instead of
            ' failing construction.
            If MyEventManager Is Nothing Then
                MyEventManager = New DNSSDEventManager
                bBonjourInstalled = True
            End If
        Catch ex As Exception
            bBonjourInstalled = False
        End Try
        ' This Windows Forms timer runs the Bonjour probe in tmrBonjourInstalled_Tick; the first
        ' check comes 100 ms after construction, and the tick handler then sets later checks to
        ' every 30 seconds.
        tmrBonjourInstalled = New System.Windows.Forms.Timer
        tmrBonjourInstalled.Interval = 100
        tmrBonjourInstalled.Start()
    End Sub

    ''' <summary>
    ''' Command events are raised from ExecuteFunctions, which runs on the thread pool thread of
    ''' tmrProcessiPadData, and DisableUI is raised on the reader thread, so handlers that touch
    ''' controls must marshal to the UI thread themselves.
    ''' </summary>
    Public Event Connect(ByRef oCommandNode As XmlNode)
    Public Event DisableUI()
    Public Event EnableUI()
    Public Event StateRequest()
    Public Event ConnectionRequest()
    Public Event SlideRequest(ByRef oCommandNode As XmlNode)
    Public Event ResultsRequest()
    Public Event SlideListRequest()
    Public Event SelectSlide(ByRef oCommandNode As XmlNode)
    Public Event AvailableSlidesRequest()
    Public Event InsertSlide(ByRef oCommandNode As XmlNode)
    Public Event ToggleResponseGrid()
    Public Event ToggleNonResponseGrid()
    Public Event BeginAnonymous()
    Public Event MoveForward()
    Public Event MoveBack()
    Public Event Repoll()
    Public Event Advance()
    Public Event ChartDisplay()
    Public Event PresentationDisplay()
    Public Event PresentationFullScreen()
    Public Event CountdownTimer()

    Private Delegate Sub ToggleMainConnect(ByVal bShow As Boolean)

    ''' <summary>
    ''' Challenge uses this value to choose the pairing prompt; TPADDIN and TPAW each get their own
    ''' text, while TK and NONE get a challengeaccepted element with no prompt attribute.
    ''' </summary>
    Public Enum ePollingApp
        NONE = -1
        TPADDIN = 1
        TPAW = 2
        TK = 3
    End Enum
    ''' <summary>
    ''' Each tick drains m_oiPadData, splits it into XML commands and dispatches them; the timer is
    ''' rebuilt on every ManageReaderThread restart.
    ''' </summary>
    Private WithEvents tmrProcessiPadData As System.Timers.Timer
    Private ConnectionTestDelegate As New System.Threading.TimerCallback(AddressOf ConnectionTest)
    ''' <summary>
    ''' Keep-alive timer, created once a client is accepted; Send pushes its next tick back to 5
    ''' seconds, so ConnectionTest only fires after 5 seconds with no outgoing data.
    ''' </summary>
    Private WithEvents tmrConnectionTest As System.Threading.Timer
    Private WithEvents tmrBonjourInstalled As System.Windows.Forms.Timer
    Public WithEvents MyEventManager As DNSSDEventManager
    Private oBonjService As DNSSDService
    Private oBonjRegistrar As DNSSDService
    Private oBonjDetection As DNSSDService

    Private _PollingApp As ePollingApp = ePollingApp.NONE
    Public Property PollingApp() As ePollingApp
        Get
            Return _PollingApp
        End Get
        Set(value As ePollingApp)
            _PollingApp = value
        End Set
    End Property
    ''' <summary>
    ''' Per-connection state, rebuilt by RunServer for each accepted client; only Authenticated is
    ''' read back, by the continue command and by ChallengeStatus.
    ''' </summary>
    Public Structure Client
        Public Authenticated As Boolean
        Public AddFamily As AddressFamily
        Public Protocol As ProtocolType
        Public Socket As SocketType
    End Structure
    ''' <summary>
    ''' One raw chunk of ASCII text as returned by a single socket read; a chunk may hold part of a
    ''' command or several commands.
    ''' </summary>
    Public Structure iPhoneData
        Public Data As String
        Public Sub New(ByVal Text As String)
            Data = Text
        End Sub
    End Structure

    Public oClient As Client
    ''' <summary>
    ''' Queue shared by the reader thread, which appends chunks, and the processing timer, which
    ''' removes them from the front; every Add, RemoveAt and Clear is done under SyncLock on the
    ''' list itself.
    ''' </summary>
    Private m_oiPadData As New List(Of iPhoneData)
    ' The start of a message whose end has not been read yet.
    Private sPending As String = ""
    Private tcpListener As TcpListener
    Public tcpClient As TcpClient
    Public tcpNetworkStream As NetworkStream

    Private ReaderThread As Thread

    ' Interface Variables
    Private bAccept As Boolean
    Private bActive As Boolean
    ''' <summary>
    ''' TCP port the listener binds to on all local addresses and that is advertised through
    ''' Bonjour; changing it restarts the server.
    ''' </summary>
    Private iLocalPort As Integer = 6090
    Public ReadOnly Property BonjourInstalled As Boolean
        Get
            Return bBonjourInstalled
        End Get
    End Property

    Public Property Active As Boolean
        Get
            Return bActive
        End Get
        Set(value As Boolean)
            bActive = value
        End Set
    End Property
    ''' <summary>
    ''' Switching this on starts the listener thread and Bonjour registration; switching it off
    ''' makes ManageReaderThread close the connection and stop processing. Setting the current value
    ''' again does nothing.
    ''' </summary>
    Public Property AcceptData As Boolean
        Get
            Return bAccept
        End Get
        Set(value As Boolean)
            If bAccept <> value Then
                bAccept = value
                Me.ManageReaderThread()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A changed port takes effect immediately, because ManageReaderThread tears the server down
    ''' and rebuilds it on the new port when accepting.
    ''' </summary>
    Public Property LocalPort As Integer
        Get
            Return Me.iLocalPort
        End Get
        Set(value As Integer)
            If Me.iLocalPort <> value Then
                Me.iLocalPort = value
                Me.ManageReaderThread()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Advertised Bonjour service name, by default the Windows user name; an empty or Nothing name
    ''' skips registration, although the TCP listener still starts.
    ''' </summary>
    Private sBonjourName As String = Environment.UserName
    Public Property BonjourName As String
        Get
            Return Me.sBonjourName
        End Get
        Set(value As String)
            If sBonjourName <> value Then
                sBonjourName = value
                Me.ManageReaderThread()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set when a challenge has been received and cleared when the connection ends or a continue is
    ''' accepted.
    ''' </summary>
    Private bWaitingForAuthentication As Boolean
    Public ReadOnly Property WaitingForAuthentication As Boolean
        Get
            Return bWaitingForAuthentication
        End Get
    End Property
    ''' <summary>
    ''' Holds the code taken from the last valid challenge command, so the host can compare it with
    ''' what the user types.
    ''' </summary>
    Private sAuthenticationCode As String
    Public Property AuthenticationCode As String
        Get
            Return sAuthenticationCode
        End Get
        Set(value As String)
            sAuthenticationCode = value
        End Set
    End Property

    Private bBonjourInstalled As Boolean = False

    ''' <summary>
    ''' Writes only while bActive is set; errors are swallowed, so a failed write is never reported
    ''' to the caller.
    ''' </summary>
    Public Sub Send(ByVal Text As String)
        If bActive = True Then
            Try
                ' Text is encoded as ASCII, so any character outside 7-bit ASCII is sent as a
                ' question mark.
                Dim byteCommandText As Byte() = Encoding.ASCII.GetBytes(Text)
                If tcpNetworkStream IsNot Nothing Then
                    If tcpNetworkStream.CanWrite Then
                        tcpNetworkStream.Write(byteCommandText, 0, byteCommandText.Length)
                    End If
                End If
                ' Reset the timer since we are active
                If Me.tmrConnectionTest IsNot Nothing Then
                    ' Any successful path through here delays the keep-alive, so a steady stream
                    ' of outgoing data suppresses connectiontest messages.
                    tmrConnectionTest.Change(5000, 5000)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same as the String overload, but for bytes that are already encoded; the other Send helpers
    ''' in this class all route through this one.
    ''' </summary>
    Public Sub Send(ByVal Text As Byte())
        If bActive = True Then
            Try
                Dim byteCommandText As Byte() = Text
                If tcpNetworkStream IsNot Nothing Then
                    If tcpNetworkStream.CanWrite Then
                        tcpNetworkStream.Write(byteCommandText, 0, byteCommandText.Length)
                    End If
                End If
                ' Reset the timer since we are active
                If Me.tmrConnectionTest IsNot Nothing Then
                    tmrConnectionTest.Change(5000, 5000)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Because Send catches its own exceptions, this returns False only if the encoding step
    ''' throws.
    ''' </summary>
    Public Function SendACK() As Boolean
        Try
            Dim byteCommandText As Byte() = Encoding.ASCII.GetBytes("<acknowledge />")
            Me.Send(byteCommandText)
            byteCommandText = Nothing
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Private Function SendDisconnect() As Boolean
        Try
            Dim byteCommandText As Byte() = Encoding.ASCII.GetBytes("<disconnect />")
            Me.Send(byteCommandText)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Closing the client makes tcpClient.Connected False, which ends the read loop in RunServer;
    ''' that loop then tidies up and listens for the next client while bAccept is still True.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If tcpClient IsNot Nothing Then
                If tcpClient.Connected Then
                    tcpClient.Close()
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If tcpNetworkStream IsNot Nothing Then
                ' A zero timeout closes the stream at once without waiting for queued data to be
                ' sent.
                tcpNetworkStream.Close(0)
            End If
        Catch ex As Exception

        End Try

    End Sub
    Public Sub Shutdown()
        ' The disconnect message is sent first, while the stream is still open; clearing bAccept
        ' afterwards stops RunServer from listening again once its current wait ends.
        SendDisconnect()
        bAccept = False

        If tmrBonjourInstalled IsNot Nothing Then
            tmrBonjourInstalled.Stop()
            tmrBonjourInstalled.Dispose()
        End If

        If oBonjService IsNot Nothing Then
            oBonjService.Stop()
        End If
        If oBonjDetection IsNot Nothing Then
            oBonjDetection.Stop()
        End If

        If tmrProcessiPadData IsNot Nothing Then
            tmrProcessiPadData.Stop()
            tmrProcessiPadData.Dispose()
        End If

        If tmrConnectionTest IsNot Nothing Then
            Try
                tmrConnectionTest.Change(Timeout.Infinite, Timeout.Infinite)
                tmrConnectionTest.Dispose()
            Catch ex As Exception

            End Try
        End If

        ' The lock stops the reader thread from adding a chunk while the queue is being cleared.
        If m_oiPadData IsNot Nothing Then
            SyncLock m_oiPadData
                m_oiPadData.Clear()
            End SyncLock
        End If


        If tcpClient IsNot Nothing Then
            tcpClient.Close()
        End If
        If tcpListener IsNot Nothing Then
            tcpListener.Stop()
        End If
        If tcpNetworkStream IsNot Nothing Then
            tcpNetworkStream.Close()
            tcpNetworkStream.Dispose()
        End If
        If ReaderThread IsNot Nothing Then
            ' The reader thread may be blocked in AcceptTcpClient or a read, so it is aborted
            ' rather than waited for.
            Me.ReaderThread.Abort()
        End If

    End Sub

#Region "Private Sub ManageReaderThread"
    ''' <summary>
    ''' Called from the AcceptData, LocalPort and BonjourName setters whenever their value changes.
    ''' When accepting, it fully tears down any existing server and starts a fresh one; otherwise it
    ''' only closes the live connection and stops processing and advertising.
    ''' </summary>
    Private Sub ManageReaderThread()
        If bAccept = True Then
            If ReaderThread IsNot Nothing Then
                If ReaderThread.IsAlive = True Then
                    ' Abort is requested first; closing the stream, client and listener below then
                    ' breaks any blocking socket call the thread is stuck in.
                    ReaderThread.Abort()
                End If
            End If
            If tcpNetworkStream IsNot Nothing Then
                tcpNetworkStream.Close(0)
            End If
            If tcpClient IsNot Nothing Then
                tcpClient.Close()
            End If
            If tcpListener IsNot Nothing Then
                tcpListener.Stop()
            End If
            ' The old server thread writes bActive and the connection fields as it ends, so it must
            ' be gone before the new one starts; it is joined once its listener no longer blocks it.
            If ReaderThread IsNot Nothing Then ReaderThread.Join()
            If tmrProcessiPadData IsNot Nothing Then
                tmrProcessiPadData.Stop()
                tmrProcessiPadData.Dispose()
            End If
            ' A new processing timer is created at 100 ms, so queued data is parsed within about a
            ' tenth of a second of arriving.
            tmrProcessiPadData = New System.Timers.Timer
            tmrProcessiPadData.Interval = 100
            tmrProcessiPadData.Start()
            ' The previous registration is stopped before re-registering, so a changed name or
            ' port is not advertised twice.
            If oBonjService IsNot Nothing Then
                oBonjService.Stop()
            End If
            Try
                If sBonjourName IsNot Nothing AndAlso sBonjourName <> "" Then
                    Dim txtBonjourInfo As TXTRecord = Nothing
                    oBonjService = New DNSSDService
                    ' Flags and interface index are both zero, the host is left to Bonjour, and no
                    ' TXT record is attached; callbacks go to MyEventManager, whose handlers are
                    ' all empty.
                    oBonjRegistrar = oBonjService.Register(0, 0, sBonjourName, "_lorvonia-remote._tcp", "local.", Nothing, iLocalPort, txtBonjourInfo, Me.MyEventManager)
                    bBonjourInstalled = True
                End If
            Catch ex As DllNotFoundException
                bBonjourInstalled = False
            Catch ex As Exception
                bBonjourInstalled = False
            End Try

            ' The server runs on its own thread because AcceptTcpClient and the read loop block.
            ReaderThread = New Thread(New ThreadStart(AddressOf RunServer))
            ReaderThread.Start()
        Else
            ' User wanted to disable remote control features, shut everything down
            If ReaderThread IsNot Nothing Then
                If tcpNetworkStream IsNot Nothing Then
                    tcpNetworkStream.Close(0)
                    tcpNetworkStream.Dispose()
                End If
                If tcpClient IsNot Nothing Then
                    tcpClient.Close()
                End If
                If tcpListener IsNot Nothing Then
                    tcpListener.Stop()
                End If

                If tmrProcessiPadData IsNot Nothing Then
                    tmrProcessiPadData.Stop()
                End If
                If oBonjService IsNot Nothing Then
                    oBonjService.Stop()
                End If
            End If
        End If
    End Sub
#End Region

#Region "RunServer"
    ''' <summary>
    ''' Serves one client at a time: each pass of the outer loop opens a listener, accepts one
    ''' connection, reads until it drops, then closes everything and starts over while bAccept is
    ''' True. Any exception in a pass, such as the port being in use, clears bActive and waits 5
    ''' seconds before retrying.
    ''' </summary>
    Private Sub RunServer()
        While bAccept
            Try
                ' bActive is raised before the listener starts, so Send attempts writes even
                ' before a client connects; the stream check inside Send skips them while the
                ' stream is still Nothing.
                bActive = True

                tcpListener = New TcpListener(IPAddress.Any, iLocalPort)
                tcpListener.Start()

                ' Blocks until a device connects or the listener is stopped; stopping it from
                ' another thread makes this throw, which lands in the outer catch.
                tcpClient = tcpListener.AcceptTcpClient()
                tcpNetworkStream = tcpClient.GetStream()
                ' Set our parameters for the connection
                oClient = New Client
                oClient.AddFamily = tcpClient.Client.AddressFamily
                oClient.Authenticated = False
                oClient.Protocol = tcpClient.Client.ProtocolType
                oClient.Socket = tcpClient.Client.SocketType
                ' Text left over from the previous client is dropped so it cannot be joined to the
                ' new client's first command.
                sPending = ""

                ' The keep-alive first fires 5 seconds after connection and then every 5 seconds
                ' unless Send delays it.
                tmrConnectionTest = New System.Threading.Timer(ConnectionTestDelegate, Nothing, 5000, 5000)
                If tmrConnectionTest IsNot Nothing Then
                    tmrConnectionTest.Change(5000, 5000)
                End If

                Dim bytesRead As Integer
                Dim reclen As Integer
                Dim receivedLength As Integer
                reclen = tcpClient.ReceiveBufferSize
                receivedLength = 0
                ' VB array bounds are inclusive, so this buffer has reclen + 1 bytes; reads ask
                ' for at most reclen.
                Dim myReadBuffer(reclen) As Byte

                tcpNetworkStream.ReadTimeout = 10000

                Try
                    While tcpClient.Connected
                        Try
                            If tcpNetworkStream.CanRead Then
                                ' DataAvailable is polled, with a 10 ms sleep per pass, so Read is
                                ' only called when bytes are waiting and does not normally block
                                ' on the 10 second timeout.
                                If tcpNetworkStream.DataAvailable Then
                                    bytesRead = tcpNetworkStream.Read(myReadBuffer, 0, reclen)
                                    ' A zero-byte read means the peer closed the connection, which
                                    ' ends this client's session.
                                    If bytesRead = 0 Then
                                        Exit While
                                    End If
                                    SyncLock m_oiPadData
                                        ' Chunks are queued as raw text with no framing;
                                        ' tmrProcessiPadData_Tick reassembles whole commands from
                                        ' them.
                                        m_oiPadData.Add(New iPhoneData(Encoding.ASCII.GetString(myReadBuffer, 0, bytesRead)))
                                    End SyncLock
                                End If
                            End If
                        Catch ex1 As SocketException
                        Catch ex2 As IOException
                        End Try
                        System.Threading.Thread.Sleep(10)
                    End While
                Catch ex As Exception
                End Try
                ' Session teardown: clearing bActive stops Send from writing, a pending challenge
                ' is forgotten, and the UI is told to disable before the sockets are closed and
                ' the outer loop listens again.
                bActive = False
                bWaitingForAuthentication = False
                RaiseEvent DisableUI()
                If tmrConnectionTest IsNot Nothing Then
                    tmrConnectionTest.Change(Timeout.Infinite, Timeout.Infinite)
                End If
                tcpNetworkStream.Close(0)
                tcpClient.Close()
                tcpListener.Stop()
            Catch ex As Exception
                bActive = False
                System.Threading.Thread.Sleep(5000)
            End Try
        End While
    End Sub
#End Region

#Region "Private Sub tmrProcessiPadData_Tick"
    Private Sub tmrProcessiPadData_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrProcessiPadData.Elapsed
        ' The Elapsed handler runs on a thread pool thread; disabling the timer while draining
        ' stops a second tick from processing the same sPending at the same time.
        tmrProcessiPadData.Enabled = False
        Dim sProcessedText As String
        Dim Returndoc As XmlDocument
        Dim node As XmlNode
        If (m_oiPadData IsNot Nothing) AndAlso (m_oiPadData.Count > 0) Then
            Do While m_oiPadData.Count > 0
                SyncLock m_oiPadData
                    ' Leading whitespace is trimmed so a command is judged by whether it begins
                    ' with "<", and whitespace between commands is not parsed as data.
                    sPending = (sPending & m_oiPadData.Item(0).Data).TrimStart()
                    m_oiPadData.RemoveAt(0)
                End SyncLock
                ' Messages come back to back, so a read can end inside one or hold several: each
                ' is taken up to the first ">" at which it parses whole, and an unfinished one that
                ' starts with a tag waits for the next read.
                Dim iEnd As Integer = sPending.IndexOf(">"c)
                ' Example: with sPending = "<a/><b", iEnd is 3, "<a/>" parses and is dispatched,
                ' leaving "<b" with no ">" that starts with "<", so the loop stops and waits for
                ' more data. Text that does not start with "<" and has no ">" at all is parsed
                ' whole, fails, and becomes invalidrequest.
                Do While sPending <> "" AndAlso (iEnd >= 0 OrElse Not sPending.StartsWith("<"))
                    sProcessedText = If(iEnd < 0, sPending, sPending.Substring(0, iEnd + 1))
                    Try
                        Returndoc = New XmlDocument
                        Returndoc.LoadXml(sProcessedText)
                    Catch ex As Exception
                        ' A parse failure at one ">" is retried at the next one, as for an
                        ' attribute value containing ">"; when none are left, iEnd becomes -1 and
                        ' the loop condition leaves the text pending.
                        If iEnd >= 0 Then
                            iEnd = sPending.IndexOf(">"c, iEnd + 1)
                            Continue Do
                        End If
                        Returndoc = New XmlDocument
                        ' Text that cannot be completed into XML is replaced by an invalidrequest
                        ' command, which ExecuteFunctions answers by disconnecting.
                        Returndoc.LoadXml("<invalidrequest />")
                    End Try
                    ' Only the consumed command is removed from the front; the rest, trimmed, is
                    ' scanned again from its first ">".
                    sPending = sPending.Substring(sProcessedText.Length).TrimStart()
                    iEnd = sPending.IndexOf(">"c)
                    node = Returndoc.DocumentElement
                    If node IsNot Nothing Then
                        ' Only the root element is dispatched; its name chooses the command and
                        ' its attributes and children travel with it.
                        ExecuteFunctions(node)
                    End If
                Loop
                sProcessedText = ""
                node = Nothing
                Returndoc = Nothing
            Loop
        End If
        ' The timer is re-enabled only after the queue is empty, so the next tick starts at least
        ' 100 ms after this pass ends.
        tmrProcessiPadData.Enabled = True

        Returndoc = Nothing
        node = Nothing
    End Sub
#End Region

#Region "Sub ConnectionTest"
    ''' <summary>
    ''' Runs on a thread pool thread from tmrConnectionTest; it sends a connectiontest message while
    ''' a session is active, and if the client no longer reports being connected it stops the timer
    ''' and closes the stream and client, which ends RunServer's read loop.
    ''' </summary>
    Private Sub ConnectionTest(ByVal state As Object)
        Dim bResult As Boolean = True
        If bActive = True Then
            Try
                Dim byteCommandText As Byte() = Encoding.ASCII.GetBytes("<connectiontest />")
                Me.Send(byteCommandText)
            Catch ex As Exception
                bResult = False
            End Try
            Try
                ' tcpClient.Connected reflects the last socket operation, so the write just made
                ' is what lets a broken link be noticed here.
                If Not tcpClient.Connected OrElse bResult = False Then
                    If tmrConnectionTest IsNot Nothing Then
                        tmrConnectionTest.Change(Timeout.Infinite, Timeout.Infinite)
                    End If
                    tcpNetworkStream.Close(0)
                    tcpClient.Close()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Stopped during the check so a slow probe cannot overlap the next tick; the interval is set
    ''' to 30 seconds and the timer is restarted at the end.
    ''' </summary>
    Private Sub tmrBonjourInstalled_Tick(sender As Object, e As System.EventArgs) Handles tmrBonjourInstalled.Tick
        tmrBonjourInstalled.Stop()
        Try
            ' Creating a service object is the probe itself: if the Bonjour runtime is unavailable
            ' this throws and the outer catch marks it as not installed.
            oBonjDetection = New DNSSDService
            If bBonjourInstalled = False AndAlso bAccept = True Then                                ' We aren't accepting now, so only if we were on do we re-enable
                Try
                    If sBonjourName IsNot Nothing AndAlso sBonjourName <> "" Then
                        Dim txtBonjourInfo As TXTRecord = Nothing
                        oBonjService = New DNSSDService
                        oBonjRegistrar = oBonjService.Register(0, 0, sBonjourName, "_lorvonia-remote._tcp", "local.", Nothing, iLocalPort, txtBonjourInfo, Me.MyEventManager)
                        bBonjourInstalled = True
                    End If
                Catch ex As DllNotFoundException
                    bBonjourInstalled = False
                Catch ex As Exception
                    bBonjourInstalled = False
                End Try
            End If
        Catch ex As Exception
            bBonjourInstalled = False
        End Try
        oBonjDetection = Nothing
        tmrBonjourInstalled.Interval = 30000
        tmrBonjourInstalled.Start()
    End Sub


#Region "Private Sub ExecuteFunctions"
    ''' <summary>
    ''' Sleeps 50 ms before each command, so a burst of commands is spaced out on the processing
    ''' thread. The root element name is matched without regard to case; any name not listed, and
    ''' the invalidrequest produced by a parse failure, stop the keep-alive and drop the connection.
    ''' </summary>
    Private Sub ExecuteFunctions(ByRef oCommand As XmlNode)
        System.Threading.Thread.Sleep(50)

        Select Case oCommand.Name.ToLower
            Case "connect"
                RaiseEvent Connect(oCommand)
            Case "disconnect"
                ' The keep-alive is stopped before closing so ConnectionTest does not fire on a
                ' stream that is being closed.
                If tmrConnectionTest IsNot Nothing Then
                    tmrConnectionTest.Change(Timeout.Infinite, Timeout.Infinite)
                End If
                Me.Disconnect()
            Case "continue"
                ' We have successfully authenticated the connection, unless a challenge was issued and the code is not confirmed yet.
                If bWaitingForAuthentication AndAlso Not oClient.Authenticated Then Exit Select
                ' Without a pending challenge, continue marks the client authenticated immediately
                ' and acknowledges it.
                bWaitingForAuthentication = False
                oClient.Authenticated = True
                Me.SendACK()
            Case "challenge"
                Challenge(oCommand)
            Case "challengestatus"
                ' Return the challenge status we are in.
                ChallengeStatus(oCommand)
            Case "connectiontest"
                ' Keep-alive from the device, nothing to do
            Case "staterequest"
                RaiseEvent StateRequest()
                ' Connection is successfully established/open... so we don't have to send a connection request command.
            Case "connectionrequest"
                RaiseEvent ConnectionRequest()
                ' WE expect to get a slide back from the host at which point we can update the display
            Case "sliderequest"
                RaiseEvent SlideRequest(oCommand)
                ' WE expect to get a results command back that we can update the display with
            Case "resultsrequest"
                RaiseEvent ResultsRequest()
                ' We expect to get a list of slides which we can update our slide list with
            Case "slidelistrequest"
                RaiseEvent SlideListRequest()
            Case "selectslide"
                RaiseEvent SelectSlide(oCommand)
                ' After selecting an available slide, we expect available slides to be always returned, which we can then repopulate our list with
            Case "availableslidesrequest"
                RaiseEvent AvailableSlidesRequest()
            Case "insertslide"
                RaiseEvent InsertSlide(oCommand)
            Case "responsegrid"
                RaiseEvent ToggleResponseGrid()
            Case "nonresponsegrid"
                RaiseEvent ToggleNonResponseGrid()
            Case "beginanonymous"
                RaiseEvent BeginAnonymous()
                ' The moveforward/moveback commands would initiate a sliderequest to return the latest/new slide information
            Case "moveforward"
                RaiseEvent MoveForward()
            Case "moveback"
                RaiseEvent MoveBack()
            Case "repoll"
                RaiseEvent Repoll()
            Case "advance"
                RaiseEvent Advance()
            Case "chartdisplay"
                RaiseEvent ChartDisplay()
            Case "presentationdisplay"
                RaiseEvent PresentationDisplay()
            Case "presentationfullscreen"
                RaiseEvent PresentationFullScreen()
            Case "countdowntimer"
                RaiseEvent CountdownTimer()
            Case "invalidrequest"
                If tmrConnectionTest IsNot Nothing Then
                    tmrConnectionTest.Change(Timeout.Infinite, Timeout.Infinite)
                End If
                Me.Disconnect()
            Case Else
                If tmrConnectionTest IsNot Nothing Then
                    tmrConnectionTest.Change(Timeout.Infinite, Timeout.Infinite)
                End If
                Me.Disconnect()
        End Select
    End Sub
#End Region

#Region "Validate XML"
    ''' <summary>
    ''' Escapes the five XML special characters so text can be placed inside element content or
    ''' attribute values. The ampersand must be replaced first: done later, "&lt;" would become
    ''' "&amp;lt;" and then "&amp;amp;lt;". Example: a&lt;b becomes a&amp;lt;b.
    ''' </summary>
    Private Function ValidateXML(ByVal sXML As String) As String
        ' Since we are about to alter the content of the XML for display purposes, we have to format it back to Windows before setting it into the XML Parser or it will fail the first time previous
        sXML = Replace(sXML, "&", "&amp;")
        sXML = Replace(sXML, "<", "&lt;")
        sXML = Replace(sXML, ">", "&gt;")
        sXML = Replace(sXML, Chr(34), "&quot;")
        sXML = Replace(sXML, Chr(39), "&apos;")
        Return sXML
    End Function
#End Region

#Region " Challenge"
    ''' <summary>
    ''' A challenge with a non-empty code attribute gets a challengeaccepted reply, stores the code
    ''' in AuthenticationCode, marks authentication as pending and raises EnableUI so the host can
    ''' show code entry. A missing or empty code is refused with challengedenied and the connection
    ''' is closed.
    ''' </summary>
    Private Sub Challenge(ByRef oCommandNode As XmlNode)
        Dim xmlReturn As New XmlDocument
        Dim oXMLChapString As XmlElement
        Dim byteCommandText As Byte()
        If oCommandNode.Attributes("code") IsNot Nothing AndAlso oCommandNode.Attributes("code").Value <> "" Then
            Try
                oXMLChapString = xmlReturn.CreateElement("challengeaccepted")
                If PollingApp = ePollingApp.TPADDIN Then
                    oXMLChapString.SetAttribute("prompt", "This presenter device has never been connected to the host computer before and needs to be paired to allow the connection. Please confirm the PresenterWare connection by opening Preferences>Connections>PresenterWare from the " & My.Application.Info.ProductName & " ribbon and entering the displayed challenge code.")
                ElseIf PollingApp = ePollingApp.TPAW Then
                    oXMLChapString.SetAttribute("prompt", "This presenter device has never been connected to the host computer before and needs to be paired to allow the connection. Please confirm the PresenterWare connection by opening Preferences>Connections>PresenterWare from the Anywhere Polling options menu and entering the displayed challenge code.")
                End If
                xmlReturn.AppendChild(oXMLChapString)
                ' The reply is the serialized root element, such as a challengeaccepted element
                ' with a prompt attribute, encoded as ASCII.
                byteCommandText = Encoding.ASCII.GetBytes(xmlReturn.InnerXml)
                Me.Send(byteCommandText)
                ' The code is stored only after the reply has been sent; if anything in this block
                ' throws, the catch leaves AuthenticationCode and the waiting flag unchanged.
                Me.AuthenticationCode = oCommandNode.Attributes("code").Value
                bWaitingForAuthentication = True
                RaiseEvent EnableUI()
            Catch ex As Exception
            End Try
        Else
            oClient.Authenticated = False
            byteCommandText = Encoding.ASCII.GetBytes("<challengedenied />")
            Me.Send(byteCommandText)
            ' Closing here ends RunServer's read loop, and its teardown then clears
            ' bWaitingForAuthentication again.
            tcpNetworkStream.Close()
            tcpClient.Close()
            bWaitingForAuthentication = True
        End If
        xmlReturn = Nothing
        oCommandNode = Nothing
        oXMLChapString = Nothing
        byteCommandText = Nothing
    End Sub
#End Region

#Region "Challenge Status"
    ''' <summary>
    ''' Replies challengemet once oClient.Authenticated is True and challengewaiting otherwise; the
    ''' attributes of the command node are not read.
    ''' </summary>
    Private Sub ChallengeStatus(ByRef oCommandNode As XmlNode)
        Dim byteCommandText As Byte()
        If oClient.Authenticated = True Then
            byteCommandText = Encoding.ASCII.GetBytes("<challengemet />")
        Else
            byteCommandText = Encoding.ASCII.GetBytes("<challengewaiting />")
        End If
        Me.Send(byteCommandText)
        byteCommandText = Nothing
    End Sub
#End Region

#Region "MyEventManager_OperationFailed"
    ''' <summary>
    ''' The Bonjour callbacks are bound but ignored, so BonjourInstalled reflects only whether
    ''' creating or registering a service threw, not whether registration finished.
    ''' </summary>
    Private Sub MyEventManager_OperationFailed(service As Bonjour.DNSSDService, [error] As Bonjour.DNSSDError) Handles MyEventManager.OperationFailed

    End Sub
#End Region

#Region "MyEventManager_ServiceFound"
    Private Sub MyEventManager_ServiceFound(browser As Bonjour.DNSSDService, flags As Bonjour.DNSSDFlags, ifIndex As UInteger, serviceName As String, regtype As String, domain As String) Handles MyEventManager.ServiceFound

    End Sub
#End Region

#Region "MyEventManager_ServiceLost"
    Private Sub MyEventManager_ServiceLost(browser As Bonjour.DNSSDService, flags As Bonjour.DNSSDFlags, ifIndex As UInteger, serviceName As String, regtype As String, domain As String) Handles MyEventManager.ServiceLost

    End Sub
#End Region

#Region "MyEventManager_ServiceRegistered"
    Private Sub MyEventManager_ServiceRegistered(service As Bonjour.DNSSDService, flags As Bonjour.DNSSDFlags, name As String, regtype As String, domain As String) Handles MyEventManager.ServiceRegistered

    End Sub
#End Region

#Region "MyEventManager_ServiceResolved"
    Private Sub MyEventManager_ServiceResolved(service As Bonjour.DNSSDService, flags As Bonjour.DNSSDFlags, ifIndex As UInteger, fullname As String, hostname As String, port As UShort, record As Bonjour.TXTRecord) Handles MyEventManager.ServiceResolved

    End Sub
#End Region

End Class
