' The response source (001) as a polling window uses it: receivers (the stand-ins), polls, simulated responses.
Imports System.Threading
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports LorvoniaHID
Imports FTDI

<Collection("source")>
Public Class ResponseSourceTests
    Implements IDisposable

    Private ReadOnly _fixture As SourceFixture
    Private ReadOnly _rs As TTResponseSource
    Private ReadOnly _plugged As New List(Of StandInReceiver)

    Public Sub New(fixture As SourceFixture)
        _fixture = fixture
        _rs = fixture.Source
    End Sub

    ''' <summary>Each test leaves the source closed, unsimulated and without its receivers.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _rs.EndPolling(True)
        _rs.UseSimulated = False
        If _plugged.Count > 0 Then
            _plugged.ForEach(Sub(r) r.Unplug())
            _fixture.Rescan()
        End If
    End Sub

    ''' <summary>Plugs a stand-in receiver in and lets the source find it.</summary>
    Private Function Plug(serial As String, Optional channel As String = "41") As StandInReceiver
        Dim r = StandInReceiver.Plug(serial, "RF", "5.0", channel)
        _plugged.Add(r)
        _fixture.Rescan()
        ' After the scan the update thread puts the receivers back to listening.
        Dim until = Date.Now.AddSeconds(5)
        While Not r.Polling AndAlso Date.Now < until
            Thread.Sleep(20)
        End While
        Return r
    End Function

    Friend Shared Function McQuestion(ParamArray answers() As String) As MultiChoiceQuestion
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.Text = "Best colour?"
        For Each a In answers
            q.AddAnswer(a)
        Next
        Return q
    End Function

    <Fact>
    Public Sub CreatedFromSettingsWithTheirChannelsAndRemotePoll()
        Assert.Equal(63, _rs.ChannelManager(9))
        Assert.True(ValreNia.RemotePollServer.IsEnabled)
        Assert.Equal(TTResponseSource.TPPollingMode.Closed, _rs.PollingMode)
    End Sub

    <Fact>
    Public Sub StandInReceiverIsFoundAndItsChannelSet()
        Dim r = Plug("RCV001", "41")
        Assert.Equal("RCV001", Assert.Single(_rs.ChannelManager.RFReceivers).SerialNumber)
        Assert.Equal(41, _rs.ChannelManager(0))

        _rs.ChannelManager(0) = 51
        Assert.Equal("51", r.Channel)
        Assert.Equal(51, _fixture.Settings(0))
    End Sub

    <Fact>
    Public Sub KeyPressDuringMultipleChoicePollArrivesAsNewResponse()
        Dim r = Plug("RCV002")
        Dim got As New List(Of String)
        AddHandler _rs.NewResponse, Sub(ByRef source As String, ByRef deviceId As String, ByRef response As String) got.Add(source & "|" & deviceId & "|" & response)

        _rs.StartPolling(McQuestion("Red", "Blue", "Green"))
        Assert.Equal(TTResponseSource.TPPollingMode.SingleResponse, _rs.PollingMode)
        Assert.True(r.Send(HIDData.Response, "1A2B3C", "2"))
        Assert.Equal({"RCV002|1A2B3C|2"}, got)
    End Sub

    <Fact>
    Public Sub EndPollingDropsKeyPressesAndLeavesReceiversListeningForUserData()
        Dim r = Plug("RCV003")
        Dim got As New List(Of String)
        AddHandler _rs.NewResponse, Sub(ByRef source As String, ByRef deviceId As String, ByRef response As String) got.Add(response)
        _rs.StartPolling(McQuestion("Red", "Blue"))

        _rs.EndPolling()
        Assert.False(_rs.IsPolling)
        r.Send(HIDData.Response, "1A2B3C", "1")
        Assert.Empty(got)
        ' Messaging (16) stays on; key data (1) is off until the next poll.
        Assert.Equal(16, r.ReceiveMode And 17)
    End Sub

    <Fact>
    Public Sub SimulatedDevicesAnswerFromTheValidKeys()
        Dim got As New List(Of String)
        Dim all As New CountdownEvent(3)
        Dim handler As TTResponseSource.NewResponseEventHandler = Sub(ByRef source As String, ByRef deviceId As String, ByRef response As String)
                                                                      SyncLock got
                                                                          got.Add(source & "|" & deviceId & "|" & response)
                                                                      End SyncLock
                                                                      all.Signal()
                                                                  End Sub
        AddHandler _rs.NewResponse, handler
        _rs.UseSimulated = True
        _rs.SimulateCount = 3
        _rs.StartPolling(McQuestion("Red", "Blue", "Green"))
        Assert.True(all.Wait(5000))
        RemoveHandler _rs.NewResponse, handler
        Assert.Equal(3, got.Select(Function(g) g.Split("|"c)(1)).Distinct().Count())
        Assert.All(got, Sub(g) Assert.Matches("^Simulated\|[0-9A-F]{6}\|[123]$", g))
    End Sub

    Private Shared Function Bytes(ParamArray b() As Integer) As Byte()
        Return b.Select(Function(x) CByte(x)).ToArray()
    End Function

    ''' <summary>An RCAW reply frame of the given length: STX, the parts at their offsets, ETX last.</summary>
    Private Shared Function Frame(length As Integer, ParamArray parts() As Object) As Byte()
        Dim f(length - 1) As Byte
        f(0) = 2
        For i As Integer = 0 To parts.Length - 1 Step 2
            Dim b = If(TypeOf parts(i + 1) Is String, Text.Encoding.ASCII.GetBytes(CStr(parts(i + 1))), CType(parts(i + 1), Byte()))
            Array.Copy(b, 0, f, CInt(parts(i)), b.Length)
        Next
        f(length - 1) = 3
        Return f
    End Function

    <Fact>
    Public Sub StoredRcawPollIsImportedAsASession()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) AW", "FT1234", ""))
        Try
            unit.Reply(Bytes(2, &H78, &H31, &H21, 3), Frame(26, 1, "w", 10, "AW0042".PadRight(15)))
            unit.Reply(Bytes(2, &H76, &H30, 3), Frame(7, 1, "v", 3, "215"))
            unit.Reply(Bytes(2, &H78, &H31, &H27, 3), Frame(26, 1, "w", 10, "41".PadRight(15)))
            unit.Reply(Bytes(2, &H51, &H31, 3), Frame(7, 1, "Q", 3, "001"))
            ' Poll 1 of session 1: answer 1 got one vote, answer 3 two; then the voters' 3-byte serials.
            Dim raw = Bytes(1, 0, 2, 0, 0, 0, 0, 0, 0, 0, 1, &H1, &HAB, &H2F, &HA, &HB, &HC, &H11, &H22, &H33).Concat(New Byte(11) {}).ToArray()
            Dim sum = CByte(raw.Sum(Function(x) CInt(x)) Mod 256)
            unit.Reply(Bytes(2, &H52, &H31, AscW("0"), AscW("0"), AscW("1"), 3),
                       Frame(24, 3, "AW0042", 9, Bytes(0, 0), 11, "0020"),
                       Frame(28, 3, "AW0042", 9, Bytes(0, 1), 11, raw.Take(16).ToArray()),
                       Frame(28, 3, "AW0042", 9, Bytes(0, 2), 11, raw.Skip(16).ToArray()),
                       Frame(24, 3, "AW0042", 9, Bytes(&HFF, &HFF), 14, Bytes(sum)))

            Dim session = Assert.Single(_rs.ImportRCAWSessions())
            Assert.Equal(TTSessionType.RCAW, session.SessionType)
            Dim q = DirectCast(Assert.Single(session.Questions), MultiChoiceQuestion)
            Assert.Equal(3, q.ResponseCount)
            Assert.Equal("1", q.Responses("01AB2F").Response)
            Assert.Equal("3", q.Responses("112233").Response)
        Finally
            FTDevice.Unplug(unit)
        End Try
    End Sub

    <Fact>
    Public Sub NumericFromZeroBulletsStartReceiversZeroBasedOnTheirKeys()
        Dim r = Plug("RCV004")
        _rs.InvalidResponseNotification = True
        Try
            Dim q = McQuestion("Red", "Blue", "Green")
            q.BulletStyle = TTBulletStyle.NUMERIC_ZERO
            _rs.StartPolling(q)
            Assert.Equal("012?", r.ValidKeys)
            Assert.True(r.ZeroBased)
        Finally
            _rs.InvalidResponseNotification = False
        End Try
    End Sub

    <Fact>
    Public Sub ReceiverWithoutAValidLicenceIsReportedAndLeftOut()
        Dim errors As New List(Of String)
        Dim handler As TTResponseSource.ErrorMessageEventHandler = Sub(code As TTResponseSourceCodes, data As String, ByRef response As String) errors.Add(code.ToString() & "|" & data)
        AddHandler _rs.ErrorMessage, handler
        Try
            Dim r = StandInReceiver.Plug("RCV005", "RF", "5.0", "41")
            r.LicenseData = New Byte(59) {}
            r.LicenseData(0) = &H15
            _plugged.Add(r)
            _fixture.Rescan()
            Assert.Contains("ReceiverNotLicensed|RCV005", errors)
            Assert.DoesNotContain(_rs.ChannelManager.RFReceivers, Function(i) i.SerialNumber = "RCV005")
            Assert.Null(r.Owner)
        Finally
            RemoveHandler _rs.ErrorMessage, handler
        End Try
    End Sub
End Class
