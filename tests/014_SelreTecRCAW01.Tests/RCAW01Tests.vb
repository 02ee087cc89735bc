Imports FTDI
Imports SelreTec.RCAW_01

''' <summary>Reading stored polls from an RCAW unit (014) through the stand-in FTDI device.</summary>
Public Class RCAW01Tests

    <Fact>
    Public Sub ConnectsAndReadsAStoredPollAcrossIntroDataAndCloserPackets()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) AW", "FT1234", ""))
        Try
            Introduce(unit, 1)
            ' Poll 1 of session 1: A got one vote, C two; then the voters' 3-byte serials.
            StorePoll(unit, 1, Bytes(1, 0, 2, 0, 0, 0, 0, 0, 0, 0, 1, &H1, &HAB, &H2F, &HA, &HB, &HC, &H11, &H22, &H33))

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

    <Fact>
    Public Sub SessionsLeaveOutAStoredPollThatFailsToRead()
        Dim unit = FTDevice.Plug(New FTDevice("ResponseCard(R) AW", "FT1234", ""))
        Try
            Introduce(unit, 2)
            StorePoll(unit, 1, Bytes(1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 1, &H1, &HAB, &H2F))
            ' Poll 2 of session 1 counts eight votes for B, but its transfer holds only seven voters.
            StorePoll(unit, 2, Bytes(0, 8, 0, 0, 0, 0, 0, 0, 0, 0, 1))

            Dim rcaw As New RCAW01()
            Assert.True(rcaw.Initialize("") AndAlso rcaw.Connect())
            ' Session by session, as the RCAW import reads them, and from the cache of all sessions.
            Dim session As New List(Of StoredPoll)()
            Assert.True(rcaw.GetSession(1, session))
            Assert.Equal(1, session.Count)
            Assert.False(rcaw.GetAllSessions())
            Assert.True(rcaw.GetSession(1, session))
            Assert.Equal(1, session.Count)
            rcaw.Disconnect()
        Finally
            FTDevice.Unplug(unit)
        End Try
    End Sub
End Class
