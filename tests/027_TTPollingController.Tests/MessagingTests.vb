' The controller's messaging against the web-response stand-in: the presenter's web session and its participants.
Imports System.Threading
Imports Lorvonia.TTSessionLibrary
Imports ResponseWareStandIn
Imports TTPollingController

''' <summary>
''' Shares the SourceFixture with PollingTests, so both use the same source, receiver and web room.
''' </summary>
<Collection("source")>
Public Class MessagingTests
    Implements IDisposable

    Private ReadOnly _c As New HostController
    Private ReadOnly _web As StandInServer
    Private ReadOnly _sent As New List(Of String)

    Public Sub New(fx As SourceFixture)
        _c.Initialize(fx.Source, fx.Settings)
        ' Records each MessageSent as its first two arguments joined by a bar. A broadcast shows
        ' an empty first part, as in |Quiz starts now.
        AddHandler _c.MessageSent, Sub(d, m, t) _sent.Add(d & "|" & m)
        ' The controller is initialized first because WebSession drives it through
        ' ConnectToResponseWare on the first call. Every test then requires it to report
        ' UsingResponseWare.
        _web = fx.WebSession(_c)
        Assert.True(_c.UsingResponseWare)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _c.Dispose(False)
    End Sub

    Private Function Inbox(deviceId As String) As List(Of String)
        ' Copies the inbox while holding the lock on _web and returns the copy, so the assertions
        ' compare a snapshot.
        SyncLock _web
            Return New List(Of String)(_web.Sessions("ROOM42").Participants(deviceId).Inbox)
        End SyncLock
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to 10 seconds and returns without failing; the assertions after it
    ''' report a timeout.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim until = Date.Now.AddSeconds(10)
        While Not condition() AndAlso Date.Now < until
            Thread.Sleep(50)
        End While
    End Sub

    <Fact>
    Public Sub MessageToADeviceReachesOnlyItAndIsKeptInTheSession()
        ' Device IDs differ from test to test because every test joins the same room ROOM42.
        _web.Join("ROOM42", "D00011", "Grace", "Hopper")
        _web.Join("ROOM42", "D00012", "Alan", "Turing")

        _c.SendMessage(Nothing, "D00011", "See me after class")

        WaitFor(Function() Inbox("D00011").Count > 0)
        ' A direct message arrives prefixed PARTICIPANT_CHAT_MESSAGE, while a broadcast arrives
        ' prefixed SESSION_CHAT_MESSAGE.
        Assert.Equal({"PARTICIPANT_CHAT_MESSAGE:See me after class"}, Inbox("D00011"))
        Assert.Empty(Inbox("D00012"))
        Assert.Equal({"D00011|See me after class"}, _sent)
        Dim kept = Assert.Single(_c.CurrentSession.UserFeedBack)
        Assert.Equal(TTMessage.MessageType.PRESENTER_TO_INDIVIDUAL, kept.Type)
        Assert.Equal("D00011", kept.RecipientDeviceID)
    End Sub

    <Fact>
    Public Sub BroadcastReachesEveryParticipant()
        _web.Join("ROOM42", "D00021", "Grace", "Hopper")
        _web.Join("ROOM42", "D00022", "Alan", "Turing")

        _c.BroadcastMessage(Nothing, "Quiz starts now")

        WaitFor(Function() Inbox("D00021").Count > 0 AndAlso Inbox("D00022").Count > 0)
        Assert.Equal({"SESSION_CHAT_MESSAGE:Quiz starts now"}, Inbox("D00021"))
        Assert.Equal({"SESSION_CHAT_MESSAGE:Quiz starts now"}, Inbox("D00022"))
        Assert.Equal({"|Quiz starts now"}, _sent)
        Assert.Equal(TTMessage.MessageType.PRESENTER_TO_ALL, Assert.Single(_c.CurrentSession.UserFeedBack).Type)
    End Sub

    <Fact>
    Public Sub MessageToADeviceNotInTheSessionComesBackAsParticipantNotInSession()
        Dim failed As New List(Of String)
        AddHandler _c.FailedChatSend, Sub(code, text) failed.Add(code.ToString() & "|" & text)

        ' D00099 never joined ROOM42, so the send comes back through FailedChatSend with
        ' ParticipantNotInSession and the text.
        _c.SendMessage(Nothing, "D00099", "Hello?")

        WaitFor(Function() failed.Count > 0)
        Assert.Equal({"ParticipantNotInSession|Hello?"}, failed)
    End Sub
End Class
