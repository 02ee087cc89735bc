' Tests of the RCAW unit's stored polls reaching the main program (013) when its response devices start.
Imports FTDI

Public Class RcawImportTests
    Inherits DialogAnswerer

    <Fact>
    Public Sub StoredPollsAreImportedAsSessionsWhenTheDevicesStart()
        Dim unit As New FTDevice("ResponseCard(R) AW", "FT1234", "")
        Dim oMain As frmMain = Nothing
        Try
            Introduce(unit, 2)
            ' Poll 1 (session 1): answer 1 one vote, answer 2 two. Poll 2 (session 2): answer 3 one vote.
            StorePoll(unit, 1, Bytes(1, 2, 0, 0, 0, 0, 0, 0, 0, 0, 1, &HA, &HB, &HC, &H11, &H22, &H33, &H44, &H55, &H66))
            StorePoll(unit, 2, Bytes(0, 0, 1, 0, 0, 0, 0, 0, 0, 0, 2, &H1, &HAB, &H2F))

            UseProgramFolder(_dir)
            Dim sKnown = Repository.Auto.Sessions.Select(Function(s) s.FilePath).ToList()
            oMain = OpenMain()
            ' The unit is plugged in once the window runs (earlier windows' response sources are gone), and the window reads
            ' the devices on the device change.
            FTDevice.Plug(unit)
            ResponseDevices.ReadDevices()
            Dim sMessage As String = DraleZa.My.Resources.Localization.RCAW_XSessionsDetected.Replace("{1}", "2")
            Dim dEnd As Date = Now.AddSeconds(30)
            While Not _seen.Contains(sMessage) AndAlso Now < dEnd
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.Contains(sMessage, _seen)
            ' The import asks for a device refresh, which raises EnableRCAW again: the polls are not imported twice.
            dEnd = Now.AddSeconds(3)
            While Now < dEnd
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.Single(_seen, sMessage)

            Dim oSessions = Repository.Auto.Sessions.Where(Function(s) Not sKnown.Contains(s.FilePath)).OrderBy(Function(s) s.Name).
                Select(Function(s) Repository.LoadSessionFile(s.FilePath, Repository.WorkingSessionPath & Guid.NewGuid().ToString() & Path.DirectorySeparatorChar)).ToList()
            Assert.Equal(2, oSessions.Count)
            Dim q1 = DirectCast(oSessions(0).Questions.Single(), MultiChoiceQuestion)
            Assert.Equal(3, q1.ResponseCount)
            Assert.Equal({"1", "2", "2"}, {"0A0B0C", "112233", "445566"}.Select(Function(d) q1.Responses(d).Response))
            Dim q2 = DirectCast(oSessions(1).Questions.Single(), MultiChoiceQuestion)
            Assert.Equal(1, q2.ResponseCount)
            Assert.Equal("3", q2.Responses("01AB2F").Response)
        Finally
            FTDevice.Unplug(unit)
            If oMain IsNot Nothing Then
                oMain.Dispose()
                DropResponseSource()
                Common.g_frmMainNew = Nothing
            End If
        End Try
    End Sub
End Class
