' One response source for the whole run, as a host creates it once: on a thread whose dispatcher the remote-poll server uses.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Threading
Imports Lorvonia.TTResponseSources

''' <summary>The host's settings object.</summary>
Public Class HostSettings
    Implements ITTResponseSourceSettings
    ''' <summary>
    ''' Channel slots 0 to 9, read and written through the default Item property; the fixture sets
    ''' slot 9 to 63 before the source is created, and
    ''' CreatedFromSettingsWithTheirChannelsAndRemotePoll expects the channel manager to report it.
    ''' </summary>
    Public Slots() As Integer = {21, 26, 31, 36, 41, 46, 51, 56, 61, 66}
    ''' <summary>
    ''' Lets the source read and write channels as Settings(i), so a channel set through the channel
    ''' manager lands in Slots, which is what StandInReceiverIsFoundAndItsChannelSet checks with
    ''' Settings(0); an index outside 0 to 9 throws IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Item(index As Integer) As Integer Implements ITTResponseSourceSettings.Item
        Get
            Return Slots(index)
        End Get
        Set(value As Integer)
            Slots(index) = value
        End Set
    End Property
    Public Property AllowMessaging As Boolean = True Implements ITTResponseSourceSettings.AllowMessaging
    Public Property EnableRemotePoll As Boolean Implements ITTResponseSourceSettings.EnableRemotePoll
    Public Property RemotePollPort As Integer Implements ITTResponseSourceSettings.RemotePollPort
    Public Property ForceChannelChange As Boolean Implements ITTResponseSourceSettings.ForceChannelChange
    Public Property PulseJoinCode As Integer = 1 Implements ITTResponseSourceSettings.PulseJoinCode
    Public Property LanguageCode As String = "en" Implements ITTResponseSourceSettings.LanguageCode
    Public Property ResponseWareProxyUrl As String Implements ITTResponseSourceSettings.ResponseWareProxyUrl
    Public Property ResponseWareTimeoutModifier As Double = 1 Implements ITTResponseSourceSettings.ResponseWareTimeoutModifier
    Public Property ProxyInfo As New ProxyInfo Implements ITTResponseSourceSettings.ProxyInfo
    Public Property PreferOriginalWebsockets As Boolean Implements Lorvonia.MelveRen.IMelveRenSettings.PreferOriginalWebsockets
    Public Property AlwaysDisconnectOnNetworkChange As Boolean = True Implements Lorvonia.MelveRen.IMelveRenSettings.AlwaysDisconnectOnNetworkChange
End Class

Public Class SourceFixture
    Implements IDisposable
    ''' <summary>
    ''' The field initialiser runs before the constructor body, so the probed port is fixed before
    ''' the source reads the settings; NetworkTests connects its remote-poll client to this same
    ''' port.
    ''' </summary>
    Public ReadOnly Settings As New HostSettings With {.EnableRemotePoll = True, .RemotePollPort = FreePort()}
    Public Source As TTResponseSource
    Private _dispatcher As Dispatcher

    Public Sub New()
        ' Set before the source is created, so whatever Create starts already sees loopback as the
        ' bind address.
        ValreNia.RemotePollTCPListener.BindAddress = IPAddress.Loopback
        Settings.Slots(9) = 63
        ' ready holds the constructor until the worker thread has assigned Source and _dispatcher;
        ' scanned is released by the first DevicesChanged.
        Dim ready As New ManualResetEventSlim()
        Dim scanned As New ManualResetEventSlim()
        ' The source is created on this thread and the thread then runs a dispatcher loop, so the
        ' dispatcher the source captures keeps pumping for the whole run.
        Dim t As New Thread(Sub()
                                ' InlineSync makes anything the source posts run at once on the
                                ' posting thread, so tests can assert right after an action
                                ' without waiting for a form's message loop.
                                Source = TTResponseSource.Create("", Settings, New InlineSync(), Nothing)
                                AddHandler Source.ChannelManager.DevicesChanged, Sub() scanned.Set()
                                Source.ListeningToMessages = True
                                _dispatcher = Dispatcher.CurrentDispatcher
                                ' Must be set before Dispatcher.Run, because Run blocks this
                                ' thread until InvokeShutdown in Dispose.
                                ready.Set()
                                Dispatcher.Run()
                            End Sub)
        t.IsBackground = True
        t.Start()
        ready.Wait()
        ' The first device scan runs 3 s after creation, on the source's update thread.
        scanned.Wait(15000)
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the OS pick a free port, which is read and released; the port is only
    ''' likely to still be free when it is used later.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>Asks for a device scan as the host does on a USB change, and waits for it.</summary>
    Public Sub Rescan()
        ' A fresh event and handler per call, so a scan signalled earlier does not count; the
        ' handler is removed after the wait.
        Dim scanned As New ManualResetEventSlim()
        Dim handler As TTChannelManager.DevicesChangedEventHandler = Sub() scanned.Set()
        AddHandler Source.ChannelManager.DevicesChanged, handler
        Source.WorkNeedsUpdated = True
        Assert.True(scanned.Wait(10000))
        RemoveHandler Source.ChannelManager.DevicesChanged, handler
    End Sub

    ''' <summary>
    ''' The source is disposed first, then the dispatcher is shut down, which ends Dispatcher.Run
    ''' and lets the background thread exit.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Source.Dispose()
        _dispatcher.InvokeShutdown()
    End Sub
End Class

''' <summary>
''' Every class tagged Collection("source") shares the one SourceFixture, and xUnit runs the tests
''' of one collection one after another, never in parallel.
''' </summary>
<CollectionDefinition("source")>
Public Class SourceCollection
    Implements ICollectionFixture(Of SourceFixture)
End Class
