Imports EvdeVio

''' <summary>Finding pulse receivers (017 PriteRo) with stand-in HID receivers plugged in.</summary>
Public Class PulseReceiverTests

    ''' <summary>
    ''' Passed to HidDevices.Enumerate to find a plugged device again by the same two IDs it was
    ''' created with.
    ''' </summary>
    Private Shared Function PulseIds() As List(Of Tuple(Of Integer, Integer))
        Return New List(Of Tuple(Of Integer, Integer)) From {Tuple.Create(&H78C, &H700)}
    End Function

    <Fact>
    Public Sub FindsThePulseReceiverAndAClickerAnswerArrivesAsResponse()
        ' Plug returns the device object that the test keeps for Respond and Unplug.
        Dim device = HidDevices.Plug(New StandInHidDevice(&H78C, &H700, "PR0001", "2.10"))
        Try
            Dim receivers = PriteRo.GetPulseReceivers()
            Assert.Equal(1, receivers.Count)
            Dim receiver = receivers(0)
            Assert.Equal("PR0001", receiver.SerialNumber)
            Dim got As ResponseEventArgs = Nothing
            ' The handler keeps the last event, and got is checked right after Respond, so the
            ' event must arrive during that call.
            AddHandler receiver.Response, Sub(e) got = e
            ' StartPolling must return True before any answer is sent; the answer list holds the
            ' byte for "B".
            Assert.True(receiver.StartPolling(New PollMode(Receiver.PollingModes.SingleResponse_Multi_Alpha) With {.Answers = {CByte(AscW("B"))}}))
            device.Respond("A1B2C3", "B", 1)
            Assert.NotNull(got)
            Assert.Equal("A1B2C3", got.DeviceId)
            Assert.Equal("B", got.Response)
            ' The receiver is closed before the device is unplugged.
            receiver.Close()
        Finally
            device.Unplug()
        End Try
    End Sub

    <Fact>
    Public Sub ReleasesDevicesItRejectsAndSkipsReceiversAlreadyHeld()
        ' This device has the same IDs as the pulse receiver but another serial and no version, so
        ' the scan finds it and leaves it out.
        Dim foreign = HidDevices.Plug(New StandInHidDevice(&H78C, &H700, "X00001", Nothing))
        Dim pulse = HidDevices.Plug(New StandInHidDevice(&H78C, &H700, "PR0002", "2.10"))
        Try
            Dim first = PriteRo.GetPulseReceivers()
            ' Only PR0002 comes back; X00001 is not in the result.
            Assert.Equal({"PR0002"}, first.Select(Function(r) r.SerialNumber).ToArray())
            ' The receiver found first keeps its exclusive handle, so a second scan skips it.
            Assert.Empty(PriteRo.GetPulseReceivers())
            ' The rejected device was closed again both times, so another program can open it.
            Dim other = HidDevices.Enumerate(PulseIds()).First(Function(h) h.SerialNumber = "X00001")
            ' This exclusive open can only succeed if nothing still holds the rejected device.
            other.OpenDevice(DeviceMode.Overlapped, DeviceMode.Overlapped, ShareMode.Exclusive)
            Assert.True(other.IsOpen)
            ' The held receiver is closed before Finally unplugs both devices.
            first(0).Close()
        Finally
            foreign.Unplug()
            pulse.Unplug()
        End Try
    End Sub
End Class
