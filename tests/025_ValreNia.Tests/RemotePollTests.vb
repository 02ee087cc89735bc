Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Threading
Imports Lorvonia.TTSessionLibrary
Imports Newtonsoft.Json.Linq
Imports ValreNia
Imports ValreNia.Messages

''' <summary>The remote-poll server on loopback and the framing its clients speak.</summary>
Public Class RemotePollTests

    ''' <summary>A protocol frame: STX, type, four hex id characters, JSON body, ETX.</summary>
    Private Shared Function Frame(kind As Byte, id As Integer, json As String) As Byte()
        Dim body = Encoding.UTF8.GetBytes(json)
        ' The upper bound body.Length + 6 gives body.Length + 7 bytes: STX, type, four id
        ' characters, the body and ETX, so "{}" makes a 9-byte frame with ETX at index 8.
        Dim data(body.Length + 6) As Byte
        data(0) = 2 : data(1) = kind
        ' The id is written as lower-case hex padded to four characters, so 7 becomes "0007"; ids
        ' from 0 to 65535 fill exactly the four places.
        Encoding.ASCII.GetBytes(id.ToString("x4")).CopyTo(data, 2)
        body.CopyTo(data, 6)
        data(data.Length - 1) = 3
        Return data
    End Function

    ''' <summary>Reads frames until a data frame (type 0) comes, acknowledges it and returns its JSON.</summary>
    Private Shared Function ReadData(stream As NetworkStream) As JObject
        Dim pending As New List(Of Byte)
        ' Bytes are gathered one at a time until an ETX (3) closes a frame; JSON escapes control
        ' characters, so a raw 3 can't occur inside a body.
        Do
            Dim b = stream.ReadByte()
            ' ReadByte gives -1 when the server closes the stream, and the function returns
            ' Nothing.
            If b < 0 Then Return Nothing
            pending.Add(CByte(b))
            If b = 3 Then
                Dim f = pending.ToArray()
                pending.Clear()
                ' Frames of any type other than 0 are dropped and the read goes on.
                If f(1) = 0 Then
                    ' The acknowledgement (type 6) carries the data frame's own id, parsed back
                    ' from its four hex characters, and an empty body.
                    Dim ack = Frame(6, Integer.Parse(Encoding.ASCII.GetString(f, 2, 4), Globalization.NumberStyles.HexNumber), "")
                    stream.Write(ack, 0, ack.Length)
                    ' The JSON is everything between the four id characters and ETX: it starts at
                    ' index 6 and is f.Length - 7 bytes long.
                    Return JObject.Parse(Encoding.UTF8.GetString(f, 6, f.Length - 7))
                End If
            End If
        Loop
    End Function

    ''' <summary>Connects client to the server on port and sends a phone's connection request as appId.</summary>
    Private Shared Function SayHello(client As TcpClient, port As Integer, appId As String) As NetworkStream
        client.Connect(IPAddress.Loopback, port)
        Dim stream = client.GetStream()
        ' A ten-second read timeout makes a frame that never comes fail the read instead of
        ' hanging the test.
        stream.ReadTimeout = 10000
        ' The connection request goes in a frame of type 5 with id 1.
        Dim hello = Frame(5, 1, "{""messageType"":""CONNECTION_REQUEST"",""appName"":""Phone"",""appId"":""" & appId & """,""description"":""test phone"",""commVersion"":1}")
        stream.Write(hello, 0, hello.Length)
        Return stream
    End Function

    <Fact>
    Public Sub ClientOnLoopbackGetsTheQuestionAndItsResponseReachesTheServer()
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.Text = "Best colour?"
        q.AddAnswer("Red", TTValueType.Correct)
        q.AddAnswer("Blue", TTValueType.Incorrect)

        ' Binding to port 0 lets the system pick a free port; the listener is stopped at once and
        ' its port is handed to the server.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Dim got As ResponseModel = Nothing
        Dim arrived As New ManualResetEventSlim()
        Dim handler As RemotePollServer.ResponseReceivedDelegate = Sub(r)
                                                                       got = r
                                                                       arrived.Set()
                                                                   End Sub
        Dim started As New ManualResetEventSlim()
        Dim serverDispatcher As Dispatcher = Nothing
        ' The server is started on its own thread, which then runs a dispatcher loop, so work the
        ' server queues to that thread has a loop to run on.
        Dim serverThread As New Thread(Sub()
                                           RemotePollTCPListener.BindAddress = IPAddress.Loopback
                                           RemotePollServer.StartServer(port)
                                           serverDispatcher = Dispatcher.CurrentDispatcher
                                           started.Set()
                                           Dispatcher.Run()
                                       End Sub)
        serverThread.IsBackground = True
        ' The handler is attached before the server starts, so a response can't arrive with no
        ' listener.
        AddHandler RemotePollServer.ResponseReceived, handler
        serverThread.Start()
        Assert.True(started.Wait(5000))
        Try
            ' Polling starts before the client connects, so the first data frame the client gets
            ' is the question.
            RemotePollServer.StartPolling(q)
            Using client As New TcpClient()
                Dim stream = SayHello(client, port, "dev-1")

                Dim poll = ReadData(stream)
                Assert.Equal("PRESENTATION_POLLING", poll("type").ToString())
                Assert.Equal("Best colour?", poll("question")("questionText").ToString())
                Assert.Equal("Red", poll("question")("answers")(0)("text").ToString())
                ' The first answer is sent with transmit value "1", and the response below submits
                ' that value.
                Assert.Equal("1", poll("question")("answers")(0)("transmitValue").ToString())
                Assert.Equal("Phone", Assert.Single(RemotePollServer.Clients).Name)

                ' The response names the question by the id the server sent and carries one device
                ' with one answer; its frame id is 2.
                Dim submit = Frame(0, 2, "{""type"":""SUBMIT_DATA"",""responseData"":{""questionId"":""" & poll("question")("id").ToString() &
                                   """,""bundledResponses"":[{""deviceId"":""A1B2C3"",""responses"":[""1""]}]}}")
                stream.Write(submit, 0, submit.Length)
                Assert.True(arrived.Wait(5000))
                Assert.Equal("A1B2C3", got.deviceId)
                Assert.Equal("1", Assert.Single(got.responses))
            End Using
        Finally
            ' Cleanup undoes the shared static state: the handler, the listener, the server's
            ' dispatcher, and the server thread's loop.
            RemoveHandler RemotePollServer.ResponseReceived, handler
            RemotePollTCPListener.Stop()
            RemotePollServer.dispatcher = Nothing
            serverDispatcher?.InvokeShutdown()
        End Try
    End Sub

    <Fact>
    Public Sub ClientThatClosesItsConnectionIsReportedAsDisconnected()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Dim gone As New ManualResetEventSlim()
        Dim leaving = "dev-2"
        ' Only the disconnect of the client being watched at the moment, named by leaving,
        ' releases the wait.
        Dim handler As EventHandler = Sub(sender, e)
                                          If DirectCast(sender, RemotePollClient).Id = leaving Then gone.Set()
                                      End Sub
        Dim toldGone As New ManualResetEventSlim()
        ' Sets toldGone once a change notice finds the watched client gone from the list.
        Dim changed As RemotePollServer.ClientsChangedDelegate = Sub()
                                                                     If Not RemotePollServer.Clients.Any(Function(c) c.Id = leaving) Then toldGone.Set()
                                                                 End Sub
        Dim watcher As Dispatcher = Nothing
        Dim watching As New DispatcherFrame()
        AddHandler RemotePollTCPListener.ClientDisconnected, handler
        RemotePollTCPListener.BindAddress = IPAddress.Loopback
        RemotePollServer.StartServer(port)
        Try
            Using client As New TcpClient()
                Dim stream = SayHello(client, port, "dev-2")
                ' The server's first data frame to a client with no poll running is of type
                ' WAITING.
                Assert.Equal("WAITING", ReadData(stream)("type").ToString())
            End Using
            ' Closing the socket when Using ends has to be reported as a disconnect and drop the
            ' client from the list.
            Assert.True(gone.Wait(10000))
            Assert.DoesNotContain(RemotePollServer.Clients, Function(c) c.Id = leaving)

            ' A client that stays connected but sends nothing past the ping timeout is dropped from the list, and the list's watchers are told.
            gone.Reset()
            leaving = "dev-3"
            ' The ping timeout is lowered to 1 so that an idle client is dropped soon; the finally
            ' block puts back 1500.
            RemotePollTCPListener.PING_TIMEOUT = 1
            Dim ready As New ManualResetEventSlim()
            Dim watcherThread As New Thread(Sub()
                                                watcher = Dispatcher.CurrentDispatcher
                                                ready.Set()
                                                ' PushFrame keeps this thread's dispatcher running
                                                ' until watching.Continue is set to False in the
                                                ' finally block.
                                                Dispatcher.PushFrame(watching)
                                            End Sub)
            watcherThread.IsBackground = True
            watcherThread.Start()
            Assert.True(ready.Wait(5000))
            ' The server's dispatcher is pointed at the watcher thread, so change notices are
            ' raised there.
            RemotePollServer.dispatcher = watcher
            Using client As New TcpClient()
                Dim stream = SayHello(client, port, "dev-3")
                Assert.Equal("WAITING", ReadData(stream)("type").ToString())
                Assert.Contains(RemotePollServer.Clients, Function(c) c.Id = leaving)
                ' Attached on the watcher's thread, after the notices already queued there.
                Dim attached As New ManualResetEventSlim()
                watcher.BeginInvoke(DispatcherPriority.Normal, New Action(Sub()
                                                                              AddHandler RemotePollServer.ClientsChanged, changed
                                                                              attached.Set()
                                                                          End Sub))
                Assert.True(attached.Wait(5000))
                ' The client is still open here, so this disconnect can only come from the ping
                ' timeout.
                Assert.True(gone.Wait(10000))
                Assert.DoesNotContain(RemotePollServer.Clients, Function(c) c.Id = leaving)
                Assert.True(toldGone.Wait(5000))
            End Using
        Finally
            RemotePollTCPListener.PING_TIMEOUT = 1500
            RemoveHandler RemotePollServer.ClientsChanged, changed
            RemoveHandler RemotePollTCPListener.ClientDisconnected, handler
            RemotePollServer.StopServer()
            ' Ends the watcher's frame on its own thread, so the watcher thread can finish.
            watcher?.BeginInvoke(DispatcherPriority.Normal, New Action(Sub() watching.Continue = False))
        End Try
    End Sub

    <Fact>
    Public Sub FrameSplitAcrossReadsIsJoinedBeforeItIsRead()
        ' The first frame is 25 bytes; the second is cut after 9 bytes, that is STX, type, four id
        ' characters and three bytes of its body.
        Dim first = Frame(0, 7, "{""type"":""WAITING""}")
        Dim second = Frame(0, 8, "{""type"":""REVIEW""}")
        Dim chunk1 = first.Concat(second.Take(9)).ToArray()
        Dim chunk2 = second.Skip(9).ToArray()
        Dim client As New RemotePollClient()
        ' The first call has one whole frame and the start of the next; the second call has to
        ' join the rest onto the part it kept.
        client.ProcessInputBytes(chunk1.Length, chunk1)
        client.ProcessInputBytes(chunk2.Length, chunk2)
        ' Both bodies are kept whole and in order, with the packet ids 7 and 8 read from their hex
        ' characters.
        Assert.Equal({"{""type"":""WAITING""}", "{""type"":""REVIEW""}"}, client.messages.Select(Function(m) m.message).ToArray())
        Assert.Equal({7, 8}, client.messages.Select(Function(m) m.packetId).ToArray())
    End Sub
End Class
