' The response source's network listeners: a remote-poll client (025's server) and PresenterWare's remote control.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Lorvonia.TTResponseSources
Imports Newtonsoft.Json.Linq

''' <summary>
''' Shares the single source with ResponseSourceTests, so each test here leaves polling ended and
''' listeners off.
''' </summary>
<Collection("source")>
Public Class NetworkTests
    Private ReadOnly _fixture As SourceFixture
    Private ReadOnly _rs As TTResponseSource

    Public Sub New(fixture As SourceFixture)
        _fixture = fixture
        _rs = fixture.Source
    End Sub

    ''' <summary>A remote-poll frame: STX, type, four hex id characters, JSON body, ETX.</summary>
    Private Shared Function Frame(kind As Byte, id As Integer, json As String) As Byte()
        Dim body = Encoding.UTF8.GetBytes(json)
        ' An upper bound of body.Length + 6 gives body.Length + 7 bytes: STX, kind, four id
        ' characters, the body and ETX; a two-byte body "{}" gives 9 bytes, body at 6 and 7, ETX
        ' at 8.
        Dim data(body.Length + 6) As Byte
        data(0) = 2 : data(1) = kind
        ' The id becomes four lowercase hex digits, so 2 becomes "0002" and 255 becomes "00ff".
        Encoding.ASCII.GetBytes(id.ToString("x4")).CopyTo(data, 2)
        body.CopyTo(data, 6)
        data(data.Length - 1) = 3
        Return data
    End Function

    ''' <summary>Reads data frames (acknowledging each) until one of the given type comes.</summary>
    Private Shared Function ReadUntil(stream As NetworkStream, type As String) As JObject
        Dim pending As New List(Of Byte)
        Do
            ' The frame is read one byte at a time; end of stream returns Nothing, and a read
            ' timeout set by the caller throws IOException out of the test.
            Dim b = stream.ReadByte()
            If b < 0 Then Return Nothing
            pending.Add(CByte(b))
            ' Byte 3 ends a frame, so pending then holds one whole frame from its STX and is
            ' cleared for the next.
            If b = 3 Then
                Dim f = pending.ToArray()
                pending.Clear()
                ' Only type 0 frames are data; each is answered with a type 6 frame carrying the
                ' same id and an empty body, e.g. id "0002" parses to 2 and is echoed back as
                ' "0002".
                If f(1) = 0 Then
                    Dim ack = Frame(6, Integer.Parse(Encoding.ASCII.GetString(f, 2, 4), Globalization.NumberStyles.HexNumber), "")
                    stream.Write(ack, 0, ack.Length)
                    ' The JSON runs from byte 6 and is length minus 7 bytes long, leaving out STX,
                    ' kind, the four id bytes and ETX.
                    Dim message = JObject.Parse(Encoding.UTF8.GetString(f, 6, f.Length - 7))
                    ' Data frames of other types are acknowledged and skipped, and frames of other
                    ' kinds are dropped unread.
                    If message("type").ToString() = type Then Return message
                End If
            End If
        Loop
    End Function

    ''' <summary>Sends a PresenterWare command and reads the replies (with the keep-alives) until one of the given texts has come, or for up to 6 s.</summary>
    Private Shared Function Tell(stream As NetworkStream, command As String, ParamArray untilAny() As String) As String
        Dim bytes = Encoding.ASCII.GetBytes(command)
        stream.Write(bytes, 0, bytes.Length)
        Dim text As String = ""
        Dim buffer(4095) As Byte
        ' The 6 s deadline and the 6000 ms read timeout work together, so a silent listener ends
        ' the loop through the IOException instead of blocking past the deadline.
        Dim deadline = Date.Now.AddSeconds(6)
        stream.ReadTimeout = 6000
        ' The stop texts are checked before each read, so the loop ends as soon as any one of them
        ' appears anywhere in the text gathered so far.
        While Date.Now < deadline AndAlso Not untilAny.Any(Function(t) text.Contains(t))
            Try
                ' Each read appends whatever arrived, so a reply split across reads is still
                ' matched; a read returning 0 appends nothing.
                text &= Encoding.ASCII.GetString(buffer, 0, stream.Read(buffer, 0, buffer.Length))
            Catch ex As IO.IOException
                Exit While
            End Try
        End While
        Return text
    End Function

    ''' <summary>Connects to a listener on this machine, retrying for up to 5 s while it starts.</summary>
    Private Shared Function ConnectTo(port As Integer) As TcpClient
        Dim client As New TcpClient()
        Dim deadline = Date.Now.AddSeconds(5)
        Do
            Try
                client.Connect(IPAddress.Loopback, port)
            Catch ex As SocketException When Date.Now < deadline
                Thread.Sleep(50)
            End Try
        Loop Until client.Connected
        Return client
    End Function

    <Fact>
    Public Sub RemotePollClientGetsTheQuestionAndItsResponseArrivesFromRemotePoll()
        Dim got As New List(Of String)
        Dim arrived As New ManualResetEventSlim()
        Dim handler As TTResponseSource.NewResponseEventHandler = Sub(ByRef source As String, ByRef deviceId As String, ByRef response As String)
                                                                      got.Add(source & "|" & deviceId & "|" & response)
                                                                      arrived.Set()
                                                                  End Sub
        AddHandler _rs.NewResponse, handler
        Try
            Using client As New TcpClient()
                client.Connect(IPAddress.Loopback, _fixture.Settings.RemotePollPort)
                Dim stream = client.GetStream()
                stream.ReadTimeout = 10000
                ' A type 5 connection request with id 1; the server's WAITING data frame shows the
                ' phone was accepted.
                Dim hello = Frame(5, 1, "{""messageType"":""CONNECTION_REQUEST"",""appName"":""Phone"",""appId"":""dev-1"",""description"":""test phone"",""commVersion"":1}")
                stream.Write(hello, 0, hello.Length)
                ReadUntil(stream, "WAITING")

                _rs.StartPolling(ResponseSourceTests.McQuestion("Red", "Blue"))
                Dim poll = ReadUntil(stream, "PRESENTATION_POLLING")
                Assert.Equal("Best colour?", poll("question")("questionText").ToString())
                ' The submit frame uses the question id read from the poll frame, and device
                ' A1B2C3 answers key "2".
                Dim submit = Frame(0, 2, "{""type"":""SUBMIT_DATA"",""responseData"":{""questionId"":""" & poll("question")("id").ToString() &
                                   """,""bundledResponses"":[{""deviceId"":""A1B2C3"",""responses"":[""2""]}]}}")
                stream.Write(submit, 0, submit.Length)
                Assert.True(arrived.Wait(5000))
                ' A response from the remote-poll client is reported with "RemotePoll" as its
                ' source and the phone-supplied device id.
                Assert.Equal({"RemotePoll|A1B2C3|2"}, got)
                ' Polling is ended before the connection closes, so the shared source is left
                ' closed.
                _rs.EndPolling(True)
            End Using
        Finally
            RemoveHandler _rs.NewResponse, handler
        End Try
    End Sub

    <Fact>
    Public Sub PresenterWareListenerTakesACommandAndRaisesItsEvent()
        Dim pw = _rs.PresenterWare
        Dim moved As New ManualResetEventSlim()
        AddHandler pw.MoveForward, Sub() moved.Set()
        ' Each test takes a new free port, and ConnectTo retries because the listener may not
        ' accept yet right after AcceptData is turned on.
        pw.LocalPort = SourceFixture.FreePort()
        pw.AcceptData = True
        Try
            Using client = ConnectTo(pw.LocalPort)
                Dim command = Encoding.ASCII.GetBytes("<moveforward />")
                client.GetStream().Write(command, 0, command.Length)
                Assert.True(moved.Wait(5000))
            End Using
        Finally
            pw.AcceptData = False
        End Try
    End Sub

    <Fact>
    Public Sub PresenterWareListenerTakesACommandThatStartsWithAnXmlDeclaration()
        Dim pw = _rs.PresenterWare
        Dim moved As New ManualResetEventSlim()
        AddHandler pw.MoveForward, Sub() moved.Set()
        pw.LocalPort = SourceFixture.FreePort()
        pw.AcceptData = True
        Try
            Using client = ConnectTo(pw.LocalPort)
                Dim command = Encoding.ASCII.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><moveforward />")
                client.GetStream().Write(command, 0, command.Length)
                Assert.True(moved.Wait(5000))
            End Using
        Finally
            pw.AcceptData = False
        End Try
    End Sub

    <Fact>
    Public Sub PresenterWareCommandsSentTogetherOrSplitAcrossReadsAreEachRun()
        Dim pw = _rs.PresenterWare
        ' Two commands are sent, so the count reaches zero only if both are run.
        Dim moved As New CountdownEvent(2)
        Dim handler As TTPresenterWare.MoveForwardEventHandler = Sub() moved.Signal()
        AddHandler pw.MoveForward, handler
        pw.LocalPort = SourceFixture.FreePort()
        pw.AcceptData = True
        Try
            Using client = ConnectTo(pw.LocalPort)
                ' The first part holds one whole command and the start of a second, and the next
                ' part completes it, so the listener must keep the partial text between reads; the
                ' 300 ms pauses make separate reads likely.
                For Each part In {"<moveforward /><movefor", "ward />"}
                    ' part.Length equals the byte count because every character is ASCII.
                    client.GetStream().Write(Encoding.ASCII.GetBytes(part), 0, part.Length)
                    Thread.Sleep(300)
                Next
                Assert.True(moved.Wait(5000))
            End Using
        Finally
            RemoveHandler pw.MoveForward, handler
            pw.AcceptData = False
        End Try
    End Sub

    <Fact>
    Public Sub PresenterWareContinueBeforeTheChallengeIsMetDoesNotAuthenticate()
        Dim pw = _rs.PresenterWare
        pw.LocalPort = SourceFixture.FreePort()
        pw.AcceptData = True
        Try
            Using client = ConnectTo(pw.LocalPort)
                ' The challenge code 4821 is accepted first, then continue is sent before the
                ' challenge is met.
                Assert.Contains("<challengeaccepted", Tell(client.GetStream(), "<challenge code=""4821"" />", "<challengeaccepted"))
                Tell(client.GetStream(), "<continue />", "<acknowledge />")
                ' Status is still waiting, so the early continue neither meets the challenge nor
                ' authenticates, and the code stays as sent.
                Assert.Contains("<challengewaiting />", Tell(client.GetStream(), "<challengestatus />", "<challengewaiting />", "<challengemet />"))
                Assert.False(pw.oClient.Authenticated)
                Assert.Equal("4821", pw.AuthenticationCode)
            End Using
        Finally
            pw.AcceptData = False
        End Try
    End Sub
End Class
