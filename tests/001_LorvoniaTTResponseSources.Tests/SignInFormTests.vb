' The web channel's sign-in form (001) through 011, against the account and web-response stand-ins on loopback.
Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports Lorvonia.TTResponseSources
Imports ResponseWareStandIn
Imports Turning.Repository
Imports VelviTra

''' <summary>
''' Tests in the "source" collection run one after another rather than in parallel, and this class
''' takes its response source from the fixture handed to its constructor.
''' </summary>
<Collection("source")>
Public Class SignInFormTests
    Implements IDisposable

    Private ReadOnly _rs As TTResponseSource
    ''' <summary>
    ''' xunit builds a new instance of the class for each test, so each test gets its own account
    ''' and web servers, and Dispose shuts both down.
    ''' </summary>
    Private ReadOnly _accounts As New AccountServer.AccountServer()
    Private ReadOnly _web As New StandInServer()

    ' As the program signs in: the account first (its cookies), then the web channel's URL setting points at the stand-in.
    Public Sub New(fixture As SourceFixture)
        _rs = fixture.Source
        _accounts.Users.Add(New AccountServer.AccountServer.User With {.id = Guid.NewGuid().ToString(), .email = "ada@example.com",
            .firstName = "Ada", .lastName = "Lovelace", .state = "US-NY", .country = "US", .role = "instructor", .Token = "token-ada",
            .OriginalKeySet = NewKeySet(), .DefaultKeySet = NewKeySet()})
        ' LorviLor is used through shared members, so any earlier sign-in is ended before it is
        ' pointed at this instance's account server URLs.
        LorviLor.Terminate()
        LorviLor.Initialize(_accounts.Url & "/", _accounts.LegacyUrl, "tests", Nothing)
        ' The cookie token equals the registered user's Token, "token-ada", so authentication is
        ' expected to succeed, and the test stops here if it does not.
        Assert.Equal(LorviLor.AuthenticationResult.AUTHENTICATED,
                     LorviLor.LoginWithCookie(New List(Of Cookie) From {New Cookie("A_T1", "token-ada"), New Cookie("I_T1", "ident")}))
        ' The same token is registered with _web, holding one reserved ID that the sign-in form is
        ' expected to list.
        _web.AddInstructor("token-ada", "Ada", "Lovelace").Reserved.Add("ROOM42")
        Repository.TTConfig.ResponsewareUrl = _web.Url
    End Sub

    Private Shared Function NewKeySet() As AccountServer.AccountServer.KeySet
        Return New AccountServer.AccountServer.KeySet With {.id = Guid.NewGuid(), .key = Guid.NewGuid(), .vector = Guid.NewGuid()}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _rs.HideResponseWareForm()
        _web.Dispose()
        _accounts.Dispose()
    End Sub

    ''' <summary>
    ''' Searching with True includes nested controls; Single throws when the name matches no control
    ''' or several, so a renamed or duplicated control fails here.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub SignInListsReservedIdsThenStartsAndEndsASession()
        ' The session's workers outlive the test method: xunit must not wait for them as async operations.
        SynchronizationContext.SetSynchronizationContext(Nothing)
        _rs.ShowResponseWareForm(False)
        Dim form = Application.OpenForms.OfType(Of frmResponseWareLogin)().Single()
        Dim sessions = Find(Of ComboBox)(form, "cboSessionIDs")
        ' Only ROOM42 was reserved, yet two entries are expected, with ROOM42 at index 1.
        Assert.Equal(2, sessions.Items.Count)
        Assert.Equal("ROOM42", sessions.Items(1))

        sessions.SelectedIndex = 1
        ' PerformClick runs the click handler on this thread before returning, so the assertions
        ' below see its result.
        Find(Of Button)(form, "btnStart").PerformClick()
        Assert.True(_rs.RWWConnected)
        Assert.Equal("ROOM42", _rs.SessionID)
        Assert.True(_web.Sessions.ContainsKey("ROOM42"))

        Find(Of Button)(form, "btnEndSession").PerformClick()
        Assert.False(_rs.RWWConnected)
        Assert.False(_web.Sessions.ContainsKey("ROOM42"))
    End Sub
End Class
