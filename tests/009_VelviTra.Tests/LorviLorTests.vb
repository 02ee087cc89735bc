' Sign-in, licences, offline store, participant lists and key sets of 009 against the account server stand-in.
Imports System.Net
Imports System.Windows.Forms
Imports AccountServer
Imports VelviTra

''' <summary>
''' LorviLor is shared across the process, so each test gets a new instance from xUnit with its own
''' account server and temp folder. The constructor resets LorviLor to point at them.
''' </summary>
Public Class LorviLorTests
    Implements IDisposable

    Private ReadOnly _server As New AccountServer.AccountServer()
    ''' <summary>
    ''' A per-instance folder name keeps one test's offline store away from another's.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "velvitra-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _user As AccountServer.AccountServer.User

    Public Sub New()
        _user = AddUser("ann@example.com", "token-ann")
        ' Terminate clears any sign-in state left by an earlier test before Initialize points
        ' LorviLor at this server and store file.
        LorviLor.Terminate()
        LorviLor.Initialize(_server.Url & "/", _server.LegacyUrl, "tests", StoreFile())
    End Sub

    ' The store writes into the folder before its last backslash, as on Windows.
    Private Function StoreFile() As String
        Return _folder & "\users.json"
    End Function

    Private Function AddUser(email As String, token As String) As AccountServer.AccountServer.User
        ' Each user gets two separately generated key sets, so the original and default sets can
        ' be told apart.
        Dim user As New AccountServer.AccountServer.User With {.id = Guid.NewGuid().ToString(), .email = email, .firstName = "Ann",
            .lastName = "Lee", .state = "US-NY", .country = "US", .role = "instructor", .Token = token,
            .OriginalKeySet = NewKeySet(), .DefaultKeySet = NewKeySet()}
        _server.Users.Add(user)
        Return user
    End Function

    Private Shared Function NewKeySet() As AccountServer.AccountServer.KeySet
        Return New AccountServer.AccountServer.KeySet With {.id = Guid.NewGuid(), .key = Guid.NewGuid(), .vector = Guid.NewGuid()}
    End Function

    Private Shared Function Licence(product As String, type As String, seats As Integer, days As Integer) As AccountServer.AccountServer.License
        ' The id joins product and seat count, so licences differ by seats. A negative days value
        ' gives a licence that has already expired.
        Return New AccountServer.AccountServer.License With {.product = product, .type = type, .id = product & seats, .seats = seats, .expirationDate = Date.Now.AddDays(days)}
    End Function

    Private Shared Function SignIn(token As String) As LorviLor.AuthenticationResult
        ' Both session cookies are sent. The ident cookie's value is the token with 'ident-' in
        ' front, which is read back later through IdentCookie.
        Return LorviLor.LoginWithCookie(New List(Of Cookie) From {New Cookie("A_T_session", token), New Cookie("I_T_session", "ident-" & token)})
    End Function

    <Fact>
    Public Sub CookieSignInReadsProfileLicencesAndLmses()
        _user.licenses.Add(Licence("Poll", "Pro", 30, 100))
        _user.lmses.Add(New AccountServer.AccountServer.Lms With {.id = "lms1", .url = "https://lms.one/", .integrationVersion = 0})
        Dim org As New AccountServer.AccountServer.Organization With {.id = "org1", .name = "North College"}
        org.Lmses.Add(New AccountServer.AccountServer.Lms With {.id = "lms1", .integrationVersion = 0})
        org.Lmses.Add(New AccountServer.AccountServer.Lms With {.id = "lms2", .integrationVersion = 1})
        _server.Organizations.Add(org)
        ' The user's lms1 and the organization's lms1 and lms2 are expected to merge into two
        ' entries with no duplicate. The highest integrationVersion among them is 1.
        _user.OrganizationId = "org1"

        Assert.Equal(LorviLor.AuthenticationResult.AUTHENTICATED, SignIn("token-ann"))
        Assert.Equal(_user.id, LorviLor.TurningId)
        Assert.Equal("ann@example.com", LorviLor.Email)
        ' state 'US-NY' is expected to yield only the part after the hyphen.
        Assert.Equal("NY", LorviLor.State)
        Assert.Equal("North College", LorviLor.OrganizationName)
        Assert.Equal({"lms1", "lms2"}, LorviLor.LMSInfo.Select(Function(l) l.id))
        Assert.Equal(1L, LorviLor.HighestIntegrationVersion)
        Assert.True(LorviLor.HasValidLicense("Poll", "Pro"))
        Assert.Equal(_user.DefaultKeySet.id, LorviLor.DefaultEncryptionKeySet.id)
        ' OriginalKey is the key Guid in 'N' format: 32 hex digits and no hyphens.
        Assert.Equal(_user.OriginalKeySet.key.ToString("N"), LorviLor.OriginalKey)
        Assert.Equal("token-ann", LorviLor.AuthCookie.Value)
        Assert.Equal("ident-token-ann", LorviLor.IdentCookie.Value)
    End Sub

    <Fact>
    Public Sub LicencePresentAbsentAndExpired()
        _user.licenses.Add(Licence("Poll", "Pro", 30, 100))
        _user.licenses.Add(Licence("Poll", "Pro", 20, 300))
        _user.licenses.Add(Licence("Poll", "Pro", 50, -1))
        _user.licenses.Add(Licence("Anywhere", "Basic", 10, -5))
        SignIn("token-ann")

        Assert.True(LorviLor.HasValidLicense("Poll", "Pro"))
        Assert.Equal(50, LorviLor.SeatCount("Poll", "Pro"))
        ' The expiration is compared with the first licence's date to within one second.
        Assert.Equal(_user.licenses(0).expirationDate, LorviLor.LicenseExpiration("Poll", "Pro"), TimeSpan.FromSeconds(1))
        Assert.True(LorviLor.HasLicense("Anywhere", "Basic"))
        ' Anywhere Basic is held but expired, so HasLicense stays True while the valid checks
        ' report False, 0 seats and Date.MinValue.
        Assert.False(LorviLor.HasValidLicense("Anywhere", "Basic"))
        Assert.Equal(0, LorviLor.SeatCount("Anywhere", "Basic"))
        Assert.Equal(Date.MinValue, LorviLor.LicenseExpiration("Anywhere", "Basic"))
        Assert.False(LorviLor.HasLicense("Poll", "Enterprise"))
        Assert.False(LorviLor.HasValidLicense("Poll", "Enterprise"))
    End Sub

    <Fact>
    Public Sub OfflineSignInFromStoreAfterOnlineSignIn()
        _user.email = "Ann.Lee@Example.com"
        _user.licenses.Add(Licence("Poll", "Pro", 30, 100))
        SignIn("token-ann")
        LorviLor.WriteUserDataToStore("secret pw")
        ' The password must not appear as plain text in the store file.
        Assert.DoesNotContain("secret pw", File.ReadAllText(StoreFile()))
        ' A later online sign-in refreshes the store under the same password.
        _user.licenses.Add(Licence("Anywhere", "Basic", 5, 100))
        SignIn("token-ann")
        ' Terminate followed by Initialize acts as a restart, so LoginOffline can draw only on the
        ' store file.
        LorviLor.Terminate()
        LorviLor.Initialize(_server.Url, _server.LegacyUrl, "tests", StoreFile())

        Assert.Equal(LorviLor.AuthenticationResult.AUTHENTICATED_LOCAL, LorviLor.LoginOffline("Ann.Lee@Example.com", "secret pw"))
        Assert.True(LorviLor.IsOfflineLogin)
        Assert.Equal(_user.id, LorviLor.TurningId)
        Assert.True(LorviLor.HasValidLicense("Poll", "Pro"))
        Assert.True(LorviLor.HasValidLicense("Anywhere", "Basic"))
        ' OfflinePassword keeps the password that LoginOffline was given.
        Assert.Equal("secret pw", LorviLor.OfflinePassword)
    End Sub

    <Fact>
    Public Sub OfflineSignInWithWrongPasswordOrNoStoreFails()
        SignIn("token-ann")
        LorviLor.WriteUserDataToStore("secret pw")
        LorviLor.Terminate()

        ' A wrong password fails against the existing store and leaves TurningId unset. An email
        ' with no stored data gives NO_STORE_FOUND.
        Assert.Equal(LorviLor.AuthenticationResult.STORE_AUTHENTICATION_FAILED, LorviLor.LoginOffline("ann@example.com", "wrong pw"))
        Assert.Null(LorviLor.TurningId)
        Assert.Equal(LorviLor.AuthenticationResult.NO_STORE_FOUND, LorviLor.LoginOffline("nobody@example.com", "secret pw"))
    End Sub

    <Fact>
    Public Sub SsoSignInPurgesTheOfflineStore()
        SignIn("token-ann")
        LorviLor.WriteUserDataToStore("secret pw")
        _server.Organizations.Add(New AccountServer.AccountServer.Organization With {.id = "sso", .name = "SSO College", .hasSSO = True})
        _user.OrganizationId = "sso"
        ' Signing in again as a member of an organization with hasSSO turns offline sign-in off
        ' and removes the stored data, so the right password then finds no store.
        SignIn("token-ann")

        Assert.False(LorviLor.AllowOfflineLogin)
        Assert.Equal(LorviLor.AuthenticationResult.NO_STORE_FOUND, LorviLor.LoginOffline("ann@example.com", "secret pw"))
    End Sub

    <Fact>
    Public Sub UserWithoutOriginalKeysSignsInWithKeysFromTurningId()
        _user.OriginalKeySet = Nothing
        _user.DefaultKeySet = Nothing

        Assert.Equal(LorviLor.AuthenticationResult.AUTHENTICATED, SignIn("token-ann"))
        ' Without key sets, OriginalKey is the user id with its hyphens removed, and there is no
        ' default key set.
        Assert.Equal(_user.id.Replace("-", ""), LorviLor.OriginalKey)
        Assert.Null(LorviLor.DefaultEncryptionKeySet)
    End Sub

    <Fact>
    Public Sub UnknownCookieIsDenied()
        ' An unknown token throws AccessDenied rather than returning an AuthenticationResult.
        Assert.Throws(Of LorviLorException.AccessDenied)(Function() SignIn("no-such-token"))
    End Sub

    <Fact>
    Public Sub ParticipantListsAndTheirParticipants()
        Dim other = AddUser("bob@example.com", "token-bob")
        _server.Participants.Add(New AccountServer.AccountServer.Participant With {.id = "p1", .firstName = "Cy", .lastName = "Do", .customId = "s1",
            .responseCards = New List(Of String) From {"1A2B3C"}, .responseWareId = "rw1", .LicenseExpiration = Date.Now.AddDays(9)})
        _server.Participants.Add(New AccountServer.AccountServer.Participant With {.id = "p2", .firstName = "Ed", .lastName = "Fo"})
        ' List L1 belongs to the signed-in user and L2 to the other user. p1's licence runs for
        ' nine more days, and p2 has no expiration set.
        _server.ParticipantLists.Add(New AccountServer.AccountServer.ParticipantList With {.id = "L1", .name = "Biology", .OwnerId = _user.id, .ParticipantIds = New List(Of String) From {"p1", "p2"}})
        _server.ParticipantLists.Add(New AccountServer.AccountServer.ParticipantList With {.id = "L2", .name = "Bob's", .OwnerId = other.id, .ParticipantIds = New List(Of String) From {"p2"}})
        SignIn("token-ann")

        Dim lists As List(Of ParticipantListInfo) = Nothing
        Assert.Equal(LorviLor.TASResult.SUCCESS, LorviLor.GetParticipantLists(lists))
        ' Only the signed-in user's own list is returned, with a count of its two participants.
        Assert.Equal("Biology", Assert.Single(lists).name)
        Assert.Equal(2, lists(0).participantCount)

        Dim participants As List(Of ParticipantInfo) = Nothing
        Assert.Equal(LorviLor.TASResult.SUCCESS, LorviLor.GetListParticipants("L1", participants))
        Assert.Equal({"p1", "p2"}, participants.Select(Function(p) p.id))
        Assert.Equal({"1A2B3C"}, participants(0).responseCards)
        Assert.Equal("rw1", participants(0).responseWareId)
        ' isLicensed is expected to follow the expiration: True for p1, and False for p2, which
        ' has none.
        Assert.True(participants(0).isLicensed)
        Assert.False(participants(1).isLicensed)

        Dim data As ParticipantListData = Nothing
        Assert.Equal(LorviLor.TASResult.SUCCESS, LorviLor.GetListParticipantsV2("L1", data))
        Assert.Equal("Biology", data.name)
        Assert.Equal(2, data.participants.Count)
        ' Asking for another user's list returns UNKNOWN_ERROR.
        Assert.Equal(LorviLor.TASResult.UNKNOWN_ERROR, LorviLor.GetListParticipants("L2", participants))
    End Sub

    <Fact>
    Public Sub LmsParticipantsByLmsIds()
        _server.Participants.Add(New AccountServer.AccountServer.Participant With {.id = "p1", .LmsUrl = "https://lms.one/", .lmsId = "ab12", .LicenseExpiration = Date.Now.AddDays(9)})
        _server.Participants.Add(New AccountServer.AccountServer.Participant With {.id = "p2", .LmsUrl = "https://lms.one/", .lmsId = "cd34", .LicenseExpiration = Date.Now.AddDays(-1)})
        _server.Participants.Add(New AccountServer.AccountServer.Participant With {.id = "p3", .LmsUrl = "https://lms.two/", .lmsId = "ab12"})
        SignIn("token-ann")

        Dim participants As List(Of ParticipantInfo) = Nothing
        ' The lookup is limited to the given LMS URL, and ids are matched without regard to case.
        ' AB12 and CD34 find p1 and p2, EF56 finds nothing, and p3 on lms.two is not returned.
        Assert.Equal(LorviLor.TASResult.SUCCESS, LorviLor.GetLMSParticipants("https://lms.one/", New List(Of String) From {"AB12", "CD34", "EF56"}, participants))
        Assert.Equal({"p1", "p2"}, participants.Select(Function(p) p.id))
        Assert.True(participants(0).isLicensed)
        Assert.False(participants(1).isLicensed)
        ' An expired licence gives isLicensed False but still reports its expirationDate.
        Assert.True(participants(1).expirationDate.HasValue)
    End Sub

    <Fact>
    Public Sub EndedSessionWithoutReauthenticationCancels()
        SignIn("token-ann")
        ' Changing the server token ends the signed-in session, so the next call raises the
        ' reauthentication prompt.
        _user.Token = "renewed"
        Dim prompted As Boolean = False
        ' The handler records that it was called and sets no result. The call is then expected to
        ' return CANCEL and leave lists at Nothing.
        Dim handler As LorviLor.DisplayReauthenticatePromptEventHandler = Sub(ByRef result As DialogResult) prompted = True
        AddHandler LorviLor.DisplayReauthenticatePrompt, handler
        Dim lists As List(Of ParticipantListInfo) = Nothing
        Try
            Assert.Equal(LorviLor.TASResult.CANCEL, LorviLor.GetParticipantLists(lists))
        Finally
            ' The event is Shared, so the handler is detached in Finally even if the assert fails.
            RemoveHandler LorviLor.DisplayReauthenticatePrompt, handler
        End Try
        Assert.True(prompted)
        Assert.Null(lists)
    End Sub

    <Fact>
    Public Sub EncryptionKeySetById()
        Dim keys = NewKeySet()
        _user.KeySets.Add(keys)
        SignIn("token-ann")

        Dim found As EncryptionKeySet = LorviLor.GetEncryptionKeySet(keys.id)
        Assert.Equal(keys.key, found.key)
        Assert.Equal(keys.vector, found.vector)
        ' Guid.Empty returns a key set with an empty id instead of throwing. An id the user lacks
        ' throws a LorviLorException with status NotFound.
        Assert.Equal(Guid.Empty, LorviLor.GetEncryptionKeySet(Guid.Empty).id)
        Assert.Equal(HttpStatusCode.NotFound, Assert.Throws(Of LorviLorException)(Function() LorviLor.GetEncryptionKeySet(Guid.NewGuid())).StatusCode)
    End Sub

    ''' <summary>
    ''' Stops the server and removes the store file and the temp folder created for this instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        File.Delete(StoreFile())
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub
End Class
