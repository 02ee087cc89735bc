Imports FTDI
Imports SelreTec.RCAW_01

''' <summary>Reading stored polls from an RCAW unit (014) through the stand-in FTDI device.</summary>
Public Class RCAW01Tests

    ''' <summary>A reply frame of the given length: STX, the bytes given from offset 1, ETX last.</summary>
    Private Shared Function Frame(ByVal length As Integer, ByVal ParamArray parts() As Object) As Byte()
        Dim f(length - 1) As Byte
        f(0) = 2
        For i As Integer = 0 To parts.Length - 1 Step 2
            Dim b = If(TypeOf parts(i + 1) Is String, Text.Encoding.ASCII.GetBytes(CStr(parts(i + 1))), CType(parts(i + 1), Byte()))
            Array.Copy(b, 0, f, CInt(parts(i)), b.Length)
        Next
        f(length - 1) = 3
        Return f
    End Function

    Private Shared Function Bytes(ByVal ParamArray b() As Integer) As Byte()
        Return b.Select(Function(x) CByte(x)).ToArray()
    End Function

    <Fact>
    Public Sub ConnectsAndReadsAStoredPollAcrossIntroDataAndCloserPackets()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) AW", "FT1234", ""))
        Try
            unit.Reply(Bytes(2, &H78, &H31, &H21, 3), Frame(26, 1, "w", 10, "AW0042".PadRight(15)))
            unit.Reply(Bytes(2, &H76, &H30, 3), Frame(7, 1, "v", 3, "215"))
            unit.Reply(Bytes(2, &H78, &H31, &H27, 3), Frame(26, 1, "w", 10, "41".PadRight(15)))
            unit.Reply(Bytes(2, &H51, &H31, 3), Frame(7, 1, "Q", 3, "001"))
            ' Poll 1 of session 1: A got one vote, C two; then the voters' 3-byte serials.
            Dim raw = Bytes(1, 0, 2, 0, 0, 0, 0, 0, 0, 0, 1, &H1, &HAB, &H2F, &HA, &HB, &HC, &H11, &H22, &H33).Concat(New Byte(11) {}).ToArray()
            Dim sum = CByte(raw.Sum(Function(x) CInt(x)) Mod 256)
            unit.Reply(Bytes(2, &H52, &H31, AscW("0"), AscW("0"), AscW("1"), 3),
                       Frame(24, 3, "AW0042", 9, Bytes(0, 0), 11, "0020"),
                       Frame(28, 3, "AW0042", 9, Bytes(0, 1), 11, raw.Take(16).ToArray()),
                       Frame(28, 3, "AW0042", 9, Bytes(0, 2), 11, raw.Skip(16).ToArray()),
                       Frame(24, 3, "AW0042", 9, Bytes(&HFF, &HFF), 14, Bytes(sum)))

            Dim rcaw As New RCAW01()
            Assert.True(rcaw.Initialize(""))
            Assert.True(rcaw.Connect())
            Assert.Equal("AW0042", rcaw.SerialNumber)
            Assert.Equal("215", rcaw.Version)
            Assert.Equal(41, rcaw.Channel)
            Assert.Equal(1, rcaw.GetNumberOfStoredPolls())

            Dim poll As New StoredPoll()
            Assert.True(rcaw.GetStoredPoll(1, poll))
            Assert.Equal(1, CInt(poll.Session))
            Assert.Equal(Bytes(1, 0, 2, 0, 0, 0, 0, 0, 0, 0), poll.VotesSummary)
            Assert.Equal({"01AB2F"}, poll.VotesDetail(0).ToArray())
            Assert.Equal({"0A0B0C", "112233"}, poll.VotesDetail(2).ToArray())
            rcaw.Disconnect()
        Finally
            FTDevice.Unplug(unit)
        End Try
    End Sub
End Class
