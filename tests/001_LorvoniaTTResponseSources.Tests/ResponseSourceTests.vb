' The response source (001) as a polling window uses it: receivers (the stand-ins), polls, simulated responses.
Imports System.Threading
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports LorvoniaHID
Imports FTDI

''' <summary>
''' Shares the single source with NetworkTests; xUnit builds a new instance for each test and
''' disposes it afterwards.
''' </summary>
<Collection("source")>
Public Class ResponseSourceTests
    Implements IDisposable

    Private ReadOnly _fixture As SourceFixture
    Private ReadOnly _rs As TTResponseSource
    ''' <summary>
    ''' Only the receivers plugged by the current test, so Dispose unplugs exactly those.
    ''' </summary>
    Private ReadOnly _plugged As New List(Of StandInReceiver)

    Public Sub New(fixture As SourceFixture)
        _fixture = fixture
        _rs = fixture.Source
    End Sub

    ''' <summary>Each test leaves the source closed, unsimulated and without its receivers.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ends polling even if the test never started it, so the next test finds the source
        ' closed.
        _rs.EndPolling(True)
        _rs.UseSimulated = False
        ' A rescan is needed only when receivers were unplugged, so that the source drops them;
        ' tests that plug an FTDevice rescan in their own Finally.
        If _plugged.Count > 0 Then
            _plugged.ForEach(Sub(r) r.Unplug())
            _fixture.Rescan()
        End If
    End Sub

    ''' <summary>Plugs a stand-in receiver in and lets the source find it.</summary>
    Private Function Plug(serial As String, Optional channel As String = "41") As StandInReceiver
        ' The channel defaults to "41", the value StandInReceiverIsFoundAndItsChannelSet expects
        ' slot 0 to take.
        Dim r = StandInReceiver.Plug(serial, "RF", "5.0", channel)
        _plugged.Add(r)
        _fixture.Rescan()
        ' After the scan the update thread puts the receivers back to listening.
        Dim until = Date.Now.AddSeconds(5)
        ' Waits in 20 ms steps for up to 5 s and returns the receiver even if it never starts
        ' polling, leaving the test's asserts to fail.
        While Not r.Polling AndAlso Date.Now < until
            Thread.Sleep(20)
        End While
        Return r
    End Function

    ''' <summary>
    ''' A single-response question "Best colour?" with the answers in the given order; NetworkTests
    ''' also uses it, and its text is what the remote-poll frame is checked against.
    ''' </summary>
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
        ' 63 is the value the fixture wrote into slot 9 of the settings before creating the
        ' source.
        Assert.Equal(63, _rs.ChannelManager(9))
        Assert.True(ValreNia.RemotePollServer.IsEnabled)
        Assert.Equal(TTResponseSource.TPPollingMode.Closed, _rs.PollingMode)
    End Sub

    <Fact>
    Public Sub StandInReceiverIsFoundAndItsChannelSet()
        Dim r = Plug("RCV001", "41")
        Assert.Equal("RCV001", Assert.Single(_rs.ChannelManager.RFReceivers).SerialNumber)
        ' The receiver's channel "41" is read into slot 0 when the scan finds it.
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
        ' The response is checked right after Send without waiting, because with InlineSync the
        ' event is raised before Send returns; the receiver's serial is reported as the source.
        Assert.True(r.Send(HIDData.Response, "1A2B3C", "2"))
        Assert.Equal({"RCV002|1A2B3C|2"}, got)
    End Sub

    <Fact>
    Public Sub EndPollingDropsKeyPressesAndLeavesReceiversListeningForUserData()
        Dim r = Plug("RCV003")
        Dim got As New List(Of String)
        AddHandler _rs.NewResponse, Sub(ByRef source As String, ByRef deviceId As String, ByRef response As String) got.Add(response)
        _rs.StartPolling(McQuestion("Red", "Blue"))

        ' Called without True, unlike Dispose, and still closes the poll so later key presses are
        ' dropped.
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
        ' Three simulated devices give three distinct device ids, each answering one of the three
        ' answers.
        Assert.Equal(3, got.Select(Function(g) g.Split("|"c)(1)).Distinct().Count())
        ' Source "Simulated", a six-character uppercase hex id and a key from 1 to 3, one per
        ' answer.
        Assert.All(got, Sub(g) Assert.Matches("^Simulated\|[0-9A-F]{6}\|[123]$", g))
    End Sub

    <Fact>
    Public Sub StoredRcawPollIsImportedAsASession()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) AW", "FT1234", ""))
        Try
            Introduce(unit, 1)
            ' Poll 1 of session 1: answer 1 got one vote, answer 3 two; then the voters' 3-byte serials.
            StorePoll(unit, 1, Bytes(1, 0, 2, 0, 0, 0, 0, 0, 0, 0, 1, &H1, &HAB, &H2F, &HA, &HB, &HC, &H11, &H22, &H33))

            Dim session = Assert.Single(_rs.ImportRCAWSessions())
            Assert.Equal(TTSessionType.RCAW, session.SessionType)
            Dim q = DirectCast(Assert.Single(session.Questions), MultiChoiceQuestion)
            ' Three votes in all, matching the counts of the stored poll: one for answer 1 and two
            ' for answer 3.
            Assert.Equal(3, q.ResponseCount)
            Assert.Equal("1", q.Responses("01AB2F").Response)
            Assert.Equal("3", q.Responses("112233").Response)
        Finally
            FTDevice.Unplug(unit)
        End Try
    End Sub

    <Fact>
    Public Sub TestResponseSentInChunksByAnRFReceiverArrivesWhole()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) RF Receiver", "FT2345", "RCV010"))
        Dim got As NXTTestResponseEventArgs = Nothing
        Dim arrived As New ManualResetEventSlim()
        Dim handler As TTResponseSource.NewTestResponseEventHandler = Sub(e)
                                                                         got = e
                                                                         arrived.Set()
                                                                     End Sub
        AddHandler _rs.NewTestResponse, handler
        Try
            _fixture.Rescan()
            _rs.StartPolling(McQuestion("Red", "Blue"))
            ' Keypad 4D5E6F answers question 7 in chunks: the header (hex length 0003 and the question), the data, then the end (id 255, 255) with the checksum.
            For Each chunk In {Bytes(0, 0, &H30, &H30, &H30, &H33, 7), Bytes(0, 1, 1, 2, 3), Bytes(255, 255, 0, 0, 0, 6)}
                ' Each packet is STX, 130, a length byte, six ASCII id characters, the chunk and
                ' ETX, so the length byte chunk.Length + 10 equals the whole packet's length; the
                ' 7-byte header chunk gives 17.
                unit.Inject(Bytes(2, 130, chunk.Length + 10).Concat(Text.Encoding.ASCII.GetBytes("4D5E6F")).Concat(chunk).Concat({CByte(3)}).ToArray())
            Next
            Assert.True(arrived.Wait(5000))
            Assert.Equal("4D5E6F", got.DeviceId)
            ' Status is the question number 7 carried in the header chunk.
            Assert.Equal(7, got.Status)
            ' The data bytes 1, 2, 3 come from the middle chunk, so the chunks have been joined
            ' into one response.
            Assert.Equal(Bytes(1, 2, 3), got.Data.Take(3).ToArray())
        Finally
            RemoveHandler _rs.NewTestResponse, handler
            FTDevice.Unplug(unit)
            _fixture.Rescan()
        End Try
    End Sub

    <Fact>
    Public Sub LegacyKeyPressFromAnRFReceiverArrivesAndTheNextPacketToo()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) RF Receiver", "FT3456", "RCV011"))
        Dim got As New List(Of String)
        Dim both As New CountdownEvent(2)
        Dim handler As TTResponseSource.NewResponseEventHandler = Sub(ByRef source As String, ByRef deviceId As String, ByRef response As String)
                                                                      got.Add(deviceId & "|" & response)
                                                                      both.Signal()
                                                                  End Sub
        AddHandler _rs.NewResponse, handler
        Try
            _fixture.Rescan()
            _rs.StartPolling(McQuestion("Red", "Blue"))
            ' The older packet has no length byte: STX, "d", keypad ID, key, ETX.
            unit.Inject(Bytes(2, AscW("d"c)).Concat(Text.Encoding.ASCII.GetBytes("4D5E6F2")).Concat({CByte(3)}).ToArray())
            unit.PressKey("1A2B3C", "1"c)
            Assert.True(both.Wait(5000))
            ' Both arriving shows the receiver still reads the next packet correctly after the
            ' legacy one.
            Assert.Equal({"4D5E6F|2", "1A2B3C|1"}, got)
        Finally
            RemoveHandler _rs.NewResponse, handler
            FTDevice.Unplug(unit)
            _fixture.Rescan()
        End Try
    End Sub

    <Fact>
    Public Sub ChannelSetDuringAPollPutsAnRFReceiverBackIntoDataMode()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) RF Receiver", "FT4567", "RCV012"))
        Try
            _fixture.Rescan()
            _rs.StartPolling(McQuestion("Red", "Blue"))
            ' SetChannel returns True, and the channel goes out as four digits, "0045".
            Assert.True(_rs.ChannelManager.RFReceivers.Single(Function(i) i.SerialNumber = "RCV012").SetChannel(45))
            ' The channel is written in command mode; the last command puts the receiver back into data mode.
            Assert.Equal(Bytes(2, AscW("p"c), AscW("c"c), AscW("1"c), 3), unit.Written.Last())
            Assert.Equal(Bytes(2, AscW("c"c), AscW("0"c), AscW("0"c), AscW("4"c), AscW("5"c), 3), unit.Written(unit.Written.Count - 2))
        Finally
            FTDevice.Unplug(unit)
            _fixture.Rescan()
        End Try
    End Sub

    <Fact>
    Public Sub OlderRFReceiverIsToldToSendUserData()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) RF Receiver", "FT5678", "RCV013"))
        Dim userDataOn = Bytes(2, AscW("e"c), AscW("1"c), 3)
        ' An older receiver answers the version request only at 57600 baud.
        Tasks.Task.Run(Sub()
                           SpinWait.SpinUntil(Function() unit.BaudRate = 57600, 10000)
                           unit.Reply(Bytes(2, AscW("v"c), AscW("0"c), 3), Text.Encoding.ASCII.GetBytes("v21"))
                       End Sub)
        Try
            _fixture.Rescan()
            ' After the scan the update thread puts the receivers back to listening for user data.
            SpinWait.SpinUntil(Function() unit.Written.ToArray().Any(Function(w) w IsNot Nothing AndAlso w.SequenceEqual(userDataOn)), 5000)
            Assert.Equal(57600, unit.BaudRate)
            ' The source ends at 57600 baud and has sent the user-data command to the older
            ' receiver.
            Assert.Contains(userDataOn, unit.Written.ToArray())
        Finally
            FTDevice.Unplug(unit)
            _fixture.Rescan()
        End Try
    End Sub

    <Fact>
    Public Sub NumericFromZeroBulletsStartReceiversZeroBasedOnTheirKeys()
        Dim r = Plug("RCV004")
        ' Turned off again in Finally, so the setting does not leak into the other tests on the
        ' shared source.
        _rs.InvalidResponseNotification = True
        Try
            Dim q = McQuestion("Red", "Blue", "Green")
            q.BulletStyle = TTBulletStyle.NUMERIC_ZERO
            _rs.StartPolling(q)
            ' With three answers and zero-based bullets the keys are 0 to 2, and the expected set
            ' also holds "?" while InvalidResponseNotification is on.
            Assert.Equal("012?", r.ValidKeys)
            Assert.True(r.ZeroBased)
        Finally
            _rs.InvalidResponseNotification = False
        End Try
    End Sub

    <Fact>
    Public Sub SelfPacedTestDefinitionGivesAHotSpotQuestionAPollModeOfItsOwn()
        Dim test As New TTSession(TTSessionType.TorleVia)
        test.AddQuestion(TTQuestionType.Numeric)
        test.AddQuestion(TTQuestionType.HotSpot)
        Dim definition = TTResponseSource.GenerateTestDefinition(test)
        ' Index 1 is the second question added, the hot spot, which gets a mode of its own; the
        ' numeric question at index 0 is not checked.
        Assert.Equal(EvdeVio.Receiver.PollingModes.CorrectHost_ReceiverPoll, definition.questions(1).Mode)
    End Sub

    <Fact>
    Public Sub LanguageMapsDecodeTheLastByteAsTheBaseMapDoes()
        For Each lang In {"CZECH-CZ", "FRENCH-FR", "GERMAN-DE", "PORTUGUESE-BR", "SPANISH-ES"}
            ' A single byte 255, read from offset 0 with length 1, must decode to a space under
            ' every listed language map.
            Assert.Equal(" ", DeviceLanguage.BuildString({255}, DeviceLanguage.GetXRMap(lang), 0, 1))
        Next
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
            ' Added to _plugged so Dispose unplugs it and rescans, even though the source rejects
            ' it.
            _plugged.Add(r)
            _fixture.Rescan()
            Assert.Contains("ReceiverNotLicensed|RCV005", errors)
            Assert.DoesNotContain(_rs.ChannelManager.RFReceivers, Function(i) i.SerialNumber = "RCV005")
            ' The rejected receiver is left without an owner and does not appear among the channel
            ' manager's RF receivers.
            Assert.Null(r.Owner)
        Finally
            RemoveHandler _rs.ErrorMessage, handler
        End Try
    End Sub
End Class
