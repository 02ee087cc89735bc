' The host's side of the controller: its settings, one response source with a stand-in receiver, and the subclass a host writes.
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports LorvoniaHID
Imports Turning.Repository
Imports TTPollingController

''' <summary>The host's settings object, as the controller and the response source read it.</summary>
Public Class HostSettings
    Implements ITTControllerSettings
    ''' <summary>
    ''' Ten values that Item reads and writes by position, so any index outside 0 to 9 throws
    ''' IndexOutOfRangeException. The fixture keeps one instance, so a change made by one test is
    ''' seen by later ones.
    ''' </summary>
    Public Slots() As Integer = {41, 46, 51, 56, 61, 66, 71, 76, 81, 82}
    Default Public Property Item(index As Integer) As Integer Implements ITTResponseSourceSettings.Item
        Get
            Return Slots(index)
        End Get
        Set(value As Integer)
            Slots(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults True. Every test in the collection shares this object, so PollingTests sets it back
    ''' in its constructor after the feedback test turns it off.
    ''' </summary>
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
    ''' <summary>
    ''' Defaults False, which lets an unlisted device respond. PollingTests also resets it in its
    ''' constructor, because one test turns it on.
    ''' </summary>
    Public Property EnforceParticipantList As Boolean Implements ITTControllerSettings.EnforceParticipantList
    Public Property InvalidResponseNotification As Boolean Implements ITTControllerSettings.InvalidResponseNotification
    Public Property EnableiPadPresenter As Boolean Implements ITTControllerSettings.EnableiPadPresenter
    Public Property IpadPresenterPort As Integer Implements ITTControllerSettings.IpadPresenterPort
    Public Property BonjourName As String Implements ITTControllerSettings.BonjourName
    Public Property BonjourInstalled As Boolean Implements ITTControllerSettings.BonjourInstalled
    Public Property DefaultBulletStyle As TTBulletStyle Implements ITTControllerSettings.DefaultBulletStyle
End Class

''' <summary>What a host adds to BaseController (023's AnyWhereController inherits it the same way): a session file to save to and continue from.</summary>
Public Class HostController
    Inherits BaseController

    Public Overrides ReadOnly Property ApplicationName As String
        Get
            Return "Tests"
        End Get
    End Property

    Public Overrides ReadOnly Property BackupFile As String
        Get
            ' The same path every time, so each SaveSession overwrites the previous save and
            ' ContinueSession loads back the last one.
            Return Repository.SessionDirectory & "Continued.tpzx"
        End Get
    End Property

    ''' <summary>A host polls into the repository's working session folder.</summary>
    Public Overrides Sub Initialize(responseSource As TTResponseSource, settings As ITTControllerSettings)
        ' Runs after MyBase.Initialize, so the working folder set next is the one in place when
        ' polling starts. The end-of-poll save checked in PollingTests lands under
        ' WorkingSessionPath.
        MyBase.Initialize(responseSource, settings)
        _session.WorkingDirectory = Repository.WorkingSessionPath
    End Sub

    Public Overrides Sub ContinueSession()
        ' Unpacks BackupFile into the working session folder and hands the loaded session to the
        ' base class.
        InternalContinueSession(TurningFileIO.LoadSessionFile(BackupFile, Repository.WorkingSessionPath))
    End Sub

    Public Overrides Function SaveSession(upload As Boolean) As DialogResult
        ' Ignores upload and writes CurrentSession with its metadata to BackupFile. The reset test
        ' expects the result to be DialogResult.OK.
        Return TurningFileIO.SaveSessionFile(CurrentSession, CurrentSession.MetaData, BackupFile, False)
    End Function

    Public Overrides Function SaveSessionPrompt(upload As Boolean) As DialogResult
        ' No prompt is shown: this saves exactly as SaveSession does.
        Return SaveSession(upload)
    End Function

    Public Overrides Sub ResetSession()
        InternalResetSession()
    End Sub

    Public Overrides Sub FormVisibilityChanged(changedForm As Form, isVisible As Boolean)
    End Sub
End Class

''' <summary>One response source for the run (001 allows one per process), with a stand-in receiver plugged in, and a portable repository.</summary>
Public Class SourceFixture
    Implements IDisposable
    Public ReadOnly Settings As New HostSettings
    Public ReadOnly Source As TTResponseSource
    Public ReadOnly Receiver As StandInReceiver
    Public ReadOnly Accounts As New AccountServer.AccountServer()

    Public Sub New()
        ' Relative paths are set before deleting, so the delete removes the portable master
        ' directory. Initialize then builds an empty repository there.
        Repository.SetRelativePaths()
        TTDirectory.DeleteIfExists(Repository.MasterDirectory)
        Repository.Initialize()
        ' An instructor signed in with a 30-seat licence: a poll's results count the responses of that many seats.
        Dim user As New AccountServer.AccountServer.User With {.id = Guid.NewGuid().ToString(), .email = "ada@example.com",
            .firstName = "Ada", .lastName = "Lovelace", .state = "US-NY", .country = "US", .role = "instructor", .Token = "token-ada",
            .OriginalKeySet = NewKeySet(), .DefaultKeySet = NewKeySet()}
        ' The licence expires a year after the fixture is built, so it stays valid for the whole
        ' run.
        user.licenses.Add(New AccountServer.AccountServer.License With {.product = UserAccount.LicenseProduct, .type = UserAccount.LicenseType,
            .id = "lic-1", .seats = 30, .expirationDate = Date.Now.AddYears(1)})
        Accounts.Users.Add(user)
        ' Terminate comes first so an earlier initialization does not carry over. The A_T1 cookie
        ' carries the same value as the user's Token and as the instructor registered in
        ' WebSession.
        VelviTra.LorviLor.Terminate()
        VelviTra.LorviLor.Initialize(Accounts.Url & "/", Accounts.LegacyUrl, "tests", Nothing)
        VelviTra.LorviLor.LoginWithCookie(New List(Of Net.Cookie) From {New Net.Cookie("A_T1", "token-ada"), New Net.Cookie("I_T1", "ident")})
        ' Plugged before the source is created, so the receiver is already there when the source's
        ' first device scan runs.
        Receiver = StandInReceiver.Plug("RCV027")
        Source = TTResponseSource.Create("", Settings, New InlineSync(), Nothing)
        Source.ListeningToMessages = True
        ' The first device scan runs 3 s after creation; then the receiver listens.
        Dim until = Date.Now.AddSeconds(15)
        ' Polls every 50 ms and gives up after 15 seconds without raising. If the receiver never
        ' starts polling, it is the tests' keypresses that fail.
        While Not Receiver.Polling AndAlso Date.Now < until
            Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>
    ''' Nothing until the first WebSession call. From then on, every test in the collection gets
    ''' this one server and its room ROOM42.
    ''' </summary>
    Private _web As ResponseWareStandIn.StandInServer

    ''' <summary>The web session ROOM42 the presenter starts once, through a controller, from the sign-in form.</summary>
    Public Function WebSession(controller As BaseController) As ResponseWareStandIn.StandInServer
        ' Only the first call connects, so later controllers share the running room. For this
        ' reason MessagingTests joins different device IDs in each test.
        If _web Is Nothing Then
            ' The session's workers outlive the test method: xunit must not wait for them as async operations.
            SynchronizationContext.SetSynchronizationContext(Nothing)
            _web = New ResponseWareStandIn.StandInServer()
            _web.AddInstructor("token-ada", "Ada", "Lovelace").Reserved.Add("ROOM42")
            ' Must be set before ConnectToResponseWare so the controller reaches this server.
            Repository.TTConfig.ResponsewareUrl = _web.Url
            controller.ConnectToResponseWare()
            ' Single throws unless exactly one login form is open, so ConnectToResponseWare must
            ' have shown it. Find with True also searches nested containers.
            Dim form = Application.OpenForms.OfType(Of frmResponseWareLogin)().Single()
            DirectCast(form.Controls.Find("cboSessionIDs", True).Single(), ComboBox).SelectedIndex = 1
            DirectCast(form.Controls.Find("btnStart", True).Single(), Button).PerformClick()
        End If
        Return _web
    End Function

    Private Shared Function NewKeySet() As AccountServer.AccountServer.KeySet
        Return New AccountServer.AccountServer.KeySet With {.id = Guid.NewGuid(), .key = Guid.NewGuid(), .vector = Guid.NewGuid()}
    End Function

    ''' <summary>
    ''' Ends the web session through the login form if it is still open; SingleOrDefault allows for
    ''' the form being gone. It then hides the form and stops the server before the account server
    ''' and the source are disposed, and unplugs the receiver last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _web IsNot Nothing Then
            Dim form = Application.OpenForms.OfType(Of frmResponseWareLogin)().SingleOrDefault()
            If form IsNot Nothing Then DirectCast(form.Controls.Find("btnEndSession", True).Single(), Button).PerformClick()
            Source.HideResponseWareForm()
            _web.Dispose()
        End If
        Accounts.Dispose()
        Source.Dispose()
        Receiver.Unplug()
    End Sub
End Class

''' <summary>
''' Classes marked Collection("source") share one SourceFixture, built once and disposed after the
''' last of them. xunit does not run the tests of one collection in parallel.
''' </summary>
<CollectionDefinition("source")>
Public Class SourceCollection
    Implements ICollectionFixture(Of SourceFixture)
End Class
