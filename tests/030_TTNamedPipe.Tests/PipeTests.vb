''' <summary>The main program's pipe server on a form whose message loop runs on its own thread, as in the program.</summary>
Public Class PipeFixture
    Implements IDisposable

    ''' <summary>
    ''' Both fields are set on the UI thread inside the thread body; other threads can read them
    ''' only after the constructor's wait on the ready event.
    ''' </summary>
    Public Form As Form
    Public Server As TTPipeServer
    Private ReadOnly _ui As Thread

    Public Sub New()
        ' The event is signalled once the form and server exist, so the constructor returns after
        ' both fields are set, or after ten seconds if that never happens.
        Dim ready As New ManualResetEvent(False)
        _ui = New Thread(Sub()
                             Form = New Form
                             ' Reading Handle creates the window on this thread. The message loop
                             ' started below then owns it, and calls marshalled through the form
                             ' run here rather than on whichever thread first needs the handle.
                             Dim h = Form.Handle
                             Server = New TTPipeServer(Form)
                             ready.Set()
                             ' Runs a message loop with no main form. It returns only when Dispose
                             ' posts ExitThread to it.
                             Application.Run()
                         End Sub)
        _ui.Start()
        ready.WaitOne(10000)
    End Sub

    Public ReadOnly Property UIThreadId As Integer
        Get
            Return _ui.ManagedThreadId
        End Get
    End Property

    ''' <summary>A client of the add-in's kind, connected once the server has raised ClientConnected.</summary>
    Public Function Connect() As TTPipeClient
        ' The handler is added before the client is created, so a connection raised while the
        ' client is being constructed is not missed. It is removed afterwards so later connections
        ' do not set this stale event.
        Dim connected As New ManualResetEvent(False)
        Dim h As TTPipeServer.ClientConnectedEventHandler = Sub() connected.Set()
        AddHandler Server.ClientConnected, h
        Dim client As New TTPipeClient(Form, "TPPipe_")
        Assert.True(connected.WaitOne(5000), "ClientConnected")
        RemoveHandler Server.ClientConnected, h
        Return client
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ExitThread must run on the UI thread, so it is posted through the form rather than
        ' called here. Join then waits up to five seconds for the loop to end.
        Form.BeginInvoke(New Action(AddressOf Application.ExitThread))
        _ui.Join(5000)
    End Sub
End Class

''' <summary>
''' Every fact shares one fixture, and so one server and one UI thread. Each fact removes the server
''' handlers it adds and disconnects its client, so the next fact starts with no client attached.
''' </summary>
Public Class PipeTests
    Implements IClassFixture(Of PipeFixture)

    Private ReadOnly fx As PipeFixture

    Public Sub New(fixture As PipeFixture)
        fx = fixture
    End Sub

    <Fact>
    Public Sub ClientConnects_ServerRaisesClientConnected_AndItsServerConnectedReachesTheClient()
        Dim found As New ManualResetEvent(False)
        Dim onUiThread As Boolean
        ' This handler is added before Connect adds its own, so it runs first when the event is
        ' raised. That means onUiThread is already set by the time Connect returns.
        Dim h As TTPipeServer.ClientConnectedEventHandler =
            Sub() onUiThread = Thread.CurrentThread.ManagedThreadId = fx.UIThreadId
        AddHandler fx.Server.ClientConnected, h
        Dim client = fx.Connect()
        ' Attached before the server sends ServerConnected below, so that message cannot arrive
        ' unobserved.
        AddHandler client.ServerConnected, Sub() found.Set()
        Try
            Assert.True(onUiThread)
            Assert.True(fx.Server.IsConnected)
            Assert.True(client.PipeExists)
            ' as 003's TPShowBar.Show does once the showbar is up
            fx.Server.SendMessage(fx.Server.CreateMessage(ServerMessages.ServerConnected, 0))
            Assert.True(found.WaitOne(5000), "ServerConnected")
        Finally
            RemoveHandler fx.Server.ClientConnected, h
            client.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub AddInMessage_ArrivesOnTheFormThreadUnderTheShowbarsName()
        Dim got As New ManualResetEvent(False)
        Dim id As ClientMessages, slide As String = "", onUiThread As Boolean
        Dim h As TTPipeServer.ReceivedMessageEventHandler =
            Sub(msgId, msg)
                ' The key is read as lower case though it is written as SlideIndex, so the
                ' assertion on slide expects Value lookups to ignore case.
                id = msgId : slide = msg.Value("slideindex")
                onUiThread = Thread.CurrentThread.ManagedThreadId = fx.UIThreadId
                got.Set()
            End Sub
        AddHandler fx.Server.ReceivedMessage, h
        Dim client = fx.Connect()
        Try
            Dim msg = client.CreateMessage(ClientMessages.ClientMessage_StartPolling)
            msg.Value("SlideIndex") = "3"
            client.SendMessage(msg)
            Assert.True(got.WaitOne(5000))
            ' ClientMessage_StartPolling was sent, yet the received id is expected to compare
            ' equal to Client_PollQuestion.
            Assert.Equal(ClientMessages.Client_PollQuestion, id)
            Assert.Equal("3", slide)
            Assert.True(onUiThread)
        Finally
            RemoveHandler fx.Server.ReceivedMessage, h
            client.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub ShowbarMessage_ArrivesAtTheAddInUnderItsName()
        Dim got As New ManualResetEvent(False)
        Dim id As ServerMessages, results As String = ""
        Dim client = fx.Connect()
        AddHandler client.ReceivedMessage, Sub(msgId, msg)
                                               id = msgId : results = msg.Value("Results")
                                               got.Set()
                                           End Sub
        Try
            Dim msg = fx.Server.CreateMessage(ServerMessages.Slide_PollingUpdatedResults)
            msg.Value("Results") = "<results count=""2"" />"
            fx.Server.SendMessage(msg)
            Assert.True(got.WaitOne(5000))
            ' Slide_PollingUpdatedResults was sent, yet the client is expected to report the id as
            ' ShowResults.
            Assert.Equal(ServerMessages.ShowResults, id)
            Assert.Equal("<results count=""2"" />", results)
        Finally
            client.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub GetData_ReturnsTheReplyCarryingItsID_NotAsAnEvent()
        ' as 003 answers Client_GetSettings
        Dim h As TTPipeServer.ReceivedMessageEventHandler =
            Sub(msgId, msg)
                ' Replies to whatever arrives, passing the request's ID back so the client can
                ' match this Response to its pending GetData call.
                Dim reply = fx.Server.CreateMessage(ServerMessages.Response, msg.ID)
                reply.Value("Settings") = "<settings />"
                fx.Server.SendMessage(reply)
            End Sub
        AddHandler fx.Server.ReceivedMessage, h
        Dim client = fx.Connect()
        Dim events As Integer
        AddHandler client.ReceivedMessage, Sub(msgId, msg) events += 1
        Try
            ' GetData sends the request and blocks up to five seconds for the reply carrying the
            ' same ID. It returns that reply instead of raising ReceivedMessage, which the zero
            ' count below checks.
            Dim reply = client.GetData(client.CreateMessage(ClientMessages.Settings), 5000)
            Assert.NotNull(reply)
            Assert.Equal("<settings />", reply.Value("Settings"))
            Assert.Equal(0, events)
        Finally
            RemoveHandler fx.Server.ReceivedMessage, h
            client.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub ClientGoesAway_ServerRaisesLostClient()
        Dim lost As New ManualResetEvent(False)
        Dim client = fx.Connect()
        ' Added after Connect, so only the loss of this client, caused by the Disconnect below,
        ' sets the event.
        Dim h As TTPipeServer.LostClientEventHandler = Sub() lost.Set()
        AddHandler fx.Server.LostClient, h
        Try
            client.Disconnect()
            Assert.True(lost.WaitOne(5000))
            Assert.False(fx.Server.IsConnected)
        Finally
            RemoveHandler fx.Server.LostClient, h
        End Try
    End Sub
End Class
