' One response source for the run, created as a host creates it (its posts run on the test thread's message loop), and the host's settings.
Imports System.Threading
Imports Lorvonia.TTResponseSources
Imports TTUserControls

' WinForms under Mono must not run on two threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' HostSettings implements both settings interfaces, so one object serves the response source and
''' the user controls. Its two form-location methods are empty, so no window position is saved or
''' restored during tests.
''' </summary>
Public Class HostSettings
    Implements ITTResponseSourceSettings, iTTUserControlSettings
    ''' <summary>
    ''' These ten values back the indexer, running from 21 upward in steps of 5. Only indices 0 to 9
    ''' exist, so any other index throws IndexOutOfRangeException from the array.
    ''' </summary>
    Private ReadOnly _slots() As Integer = {21, 26, 31, 36, 41, 46, 51, 56, 61, 66}
    Default Public Property Item(index As Integer) As Integer Implements ITTResponseSourceSettings.Item
        Get
            Return _slots(index)
        End Get
        Set(value As Integer)
            ' The setter writes into the same array, so a changed slot stays changed for every
            ' later reader of this instance.
            _slots(index) = value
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

    Public Property AttendanceFontSize As Integer = 12 Implements iTTUserControlSettings.AttendanceFontSize
    Public Property RegistrationParticipantsPerPage As Integer = 10 Implements iTTUserControlSettings.RegistrationParticipantsPerPage
    Public Sub SaveFormLocation(oForm As Form) Implements iTTUserControlSettings.SaveFormLocation
    End Sub
    Public Sub LoadFormLocation(oForm As Form) Implements iTTUserControlSettings.LoadFormLocation
    End Sub
End Class

''' <summary>
''' xunit builds one SourceFixture for the "source" collection, so every test class in that
''' collection shares this Host, these Settings and this one Source.
''' </summary>
Public Class SourceFixture
    Implements IDisposable
    Public ReadOnly Settings As New HostSettings
    Public ReadOnly Host As New Control
    Public ReadOnly Source As TTResponseSource

    Public Sub New()
        ' CreateControl gives Host its window handle on the test thread, so anything posted to
        ' Host later is delivered by this thread's message loop.
        Host.CreateControl()
        Source = TTResponseSource.Create("", Settings, Host, Nothing)
    End Sub

    ''' <summary>Lets the posted responses run, as the host's message loop does.</summary>
    Public Shared Sub Pump(until As Func(Of Boolean))
        ' The loop gives up after five seconds even if until never turns true. Callers then assert
        ' the state themselves, so a timeout shows up as a failed assertion instead of a hang.
        ' until is first checked after one pass of DoEvents and a 10 ms sleep.
        Dim stopAt = Date.Now.AddSeconds(5)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop Until until() OrElse Date.Now > stopAt
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' An exception from Source.Dispose is swallowed. The Finally block still runs and aborts
        ' the thread kept in the non-public field oUpdateThread, which is read by reflection.
        Try
            Source.Dispose()
        Catch ex As Exception
        Finally
            ' If the field name no longer matches, GetField returns Nothing and this line throws a
            ' NullReferenceException.
            CType(GetType(TTResponseSource).GetField("oUpdateThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Source), Thread).Abort()
        End Try
    End Sub
End Class

''' <summary>
''' The name "source" links this definition to the &lt;Collection("source")&gt; attribute on the
''' test classes that receive SourceFixture.
''' </summary>
<CollectionDefinition("source")>
Public Class SourceCollection
    Implements ICollectionFixture(Of SourceFixture)
End Class
