' Holds the signed-in user's session for an account web service as module-wide state: Initialize
' sets up two request handlers, and the user then logs in either online, by reusing the browser's
' cookies, or offline, from an encrypted local user store. The online path runs LoginWithCookie,
' then CompleteLogin, which fetches the profile, organization LMSes and encryption keys, then
' refreshes or purges the offline copy of that data. Both paths fill the same fields, which back
' the read-only properties, and index the licenses by a "product::type" key for the license
' queries. Participant calls first check the session on the legacy handler and raise a
' reauthentication event if that check fails. Initialize must run before LoginWithCookie, which
' throws otherwise, and Terminate clears the cached user data.
Option Explicit On

Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Public Module LorviLor
    ''' <summary>
    ''' Initialize uses this when its url argument is null or empty.
    ''' </summary>
    Public Const DEFAULT_URL As String = "https://account.vendor.example/account"

#Region "Member variables"

    Private _email As String
    Private _turningId As String
    Private _offlinePassword As String
    ''' <summary>
    ''' GetUserInfo or LoginOffline replaces this list as a whole, and GetOrganizationLMS then adds
    ''' to it in place; HighestIntegrationVersion scans it.
    ''' </summary>
    Private _lmsInfo As List(Of LmsInfo)
    ''' <summary>
    ''' The raw list is kept next to _licenseLookup so WriteUserDataToStore can save it; the two are
    ''' always rebuilt together.
    ''' </summary>
    Private _licenses As List(Of License)

#End Region

#Region "Constants"
    'User URIs
    Const GETSECRETKEYS_URI As String = "/users/secret/"
    ''' <summary>
    ''' These paths are appended to the base URL given to TASRequest.Initialize; GETSECRETKEYS_URI
    ''' ends in a slash so GetSecretKeys can append a keyset id directly.
    ''' </summary>
    Const GETUSER_URI As String = "/users/"
    ''' <summary>
    ''' GetOrganizationLMS replaces "{id}" with _organizationId before sending.
    ''' </summary>
    Const GETORGANIZATIONLMSES_URI As String = "/organizations/{id}/lmses"
    Const REFRESHTOKEN_URI As String = "/authenticateApi/continueSession"

    ''' <summary>
    ''' These three paths are sent through TASRequest.Legacy, not TASRequest.Instance.
    ''' </summary>
    Const GET_PARTICIPANTS_URI As String = "/participantApi/list"
    Const GET_LMS_PARTICIPANTS_URI As String = "/userApi/getLms"
    Const GET_PARTICIPANT_LISTS As String = "/participantListApi/list"
#End Region

#Region "Events"
    ''' <summary>
    ''' Success codes are below 10, credential failure and cancel are 10 and 20, server problems
    ''' start at 100 and local store problems start at 200.
    ''' </summary>
    Public Enum AuthenticationResult As Integer
        AUTHENTICATED = 1
        AUTHENTICATED_LOCAL = 2
        AUTHENTICATION_FAILED = 10
        CANCELED = 20

        SERVER_NOT_REACHABLE = 100
        SERVER_ERROR = 101


        NO_STORE_FOUND = 200
        STORE_AUTHENTICATION_FAILED = 201
    End Enum
    ''' <summary>
    ''' Returned by the participant calls; CANCEL means the session check failed and the
    ''' reauthentication prompt was not confirmed.
    ''' </summary>
    Public Enum TASResult
        SUCCESS = 0
        CANCEL = 1
        UNKNOWN_ERROR = 100
    End Enum

    Public Enum IntegrationVersion
        DirectIntegration = 0
        TurningWebIntegration = 1
    End Enum

    ''' <summary>
    ''' The argument is ByRef so a handler can write the user's answer back; if no handler is
    ''' attached, the local stays DialogResult.None and ValidateToken treats that as a cancel.
    ''' </summary>
    Public Event DisplayReauthenticatePrompt(ByRef result As DialogResult)
    Private Function RaiseDisplayReauthenticatePrompt() As DialogResult
        Dim result As DialogResult
        RaiseEvent DisplayReauthenticatePrompt(result)
        Return result
    End Function

    ''' <summary>
    ''' Only UpdateUserStore fills Details, with the message and stack trace; every other caller
    ''' passes Nothing.
    ''' </summary>
    Public Event EventLog(ByVal text As String, ByVal Details As String)
#End Region

#Region "Initialized"
    ''' <summary>
    ''' Normalizes the base URL: an empty value becomes DEFAULT_URL, and any other value is trimmed
    ''' with one trailing slash removed, so a value ending in "/account/" ends in "/account", while
    ''' one ending in "//" keeps one slash. legacyUrl is passed on unchanged. Both handlers then use
    ''' the system default proxy.
    ''' </summary>
    Public Sub Initialize(url As String, legacyUrl As String, applicationId As String, userStoreFile As String)
        If String.IsNullOrEmpty(url) Then
            url = DEFAULT_URL
        Else
            url = Trim(url)
            If (url.EndsWith("/")) Then
                url = url.Substring(0, url.Length - 1)
            Else
                url = url
            End If
        End If

        TASRequest.Initialize(url, applicationId)
        TASRequest.InitializeLegacy(legacyUrl, applicationId)

        TASRequest.Instance.proxy = WebRequest.DefaultWebProxy
        TASRequest.Legacy.proxy = WebRequest.DefaultWebProxy

        ' Request bodies serialized with these settings leave out null and default-valued members
        ' and write dates in ISO format.
        _jsonSettings.NullValueHandling = NullValueHandling.Ignore
        _jsonSettings.DefaultValueHandling = DefaultValueHandling.Ignore
        _jsonSettings.Converters.Add(_jsonDateConverter)

        ' LoginWithCookie checks this flag; LoginOffline does not.
        _initialized = True

        ' The local store is loaded only when a path is given; LoginOffline and UpdateUserStore
        ' read and write that store.
        If (userStoreFile IsNot Nothing) Then
            UserStore.LoadUserStore(userStoreFile)
        End If
    End Sub

    ''' <summary>
    ''' Resets the cached identity, keys, LMS list and licenses. The cookies held by TASRequest and
    ''' the _initialized flag are left as they are, so a later login does not need Initialize again.
    ''' </summary>
    Public Sub Terminate()
        ' TurningId goes back to Nothing, while the name and address fields go back to empty
        ' strings.
        _turningId = Nothing

        _firstName = ""
        _lastName = ""
        _email = ""
        _address = ""
        _city = ""
        _state = ""
        _country = ""

        _organizationId = ""

        _hasSSO = False

        _marketType = ""
        _role = ""

        _organizationName = ""

        _defaultEncryptionKeySet = Nothing
        _lmsInfo = Nothing
        _licenseLookup.Clear()
        _licenses = Nothing
        _originalKey = Nothing
        _originalIV = Nothing
        _offlinePassword = Nothing

        _offlineLogin = False
        _allowOfflineLogin = False
    End Sub
#End Region

#Region "User Properties"

    Public ReadOnly Property TurningId() As String
        Get
            Return _turningId
        End Get
    End Property

    Public ReadOnly Property Email() As String
        Get
            Return _email
        End Get
    End Property

    Dim _firstName As String = ""
    Public ReadOnly Property FirstName() As String
        Get
            Return _firstName
        End Get
    End Property

    Dim _lastName As String = ""
    Public ReadOnly Property LastName() As String
        Get
            Return _lastName
        End Get
    End Property

    Dim _address As String = ""
    Public ReadOnly Property Address() As String
        Get
            Return _address
        End Get
    End Property

    Dim _city As String = ""
    Public ReadOnly Property City() As String
        Get
            Return _city
        End Get
    End Property

    Dim _state As String = ""
    Public ReadOnly Property State() As String
        Get
            Return _state
        End Get
    End Property

    Dim _country As String = ""
    Public ReadOnly Property Country() As String
        Get
            Return _country
        End Get
    End Property

    ''' <summary>
    ''' Base URL after Initialize's normalization; GetGlobalCookies asks the browser cookie store
    ''' for this address.
    ''' </summary>
    Public ReadOnly Property URL() As String
        Get
            Return TASRequest.Instance.url
        End Get
    End Property

    ''' <summary>
    ''' Set by LoginOffline and WriteUserDataToStore to the password used with the local store.
    ''' </summary>
    Public ReadOnly Property OfflinePassword() As String
        Get
            Return _offlinePassword
        End Get
    End Property

    ''' <summary>
    ''' Filled by GetOriginalSecretKeys with dashes removed, or from the store by LoginOffline;
    ''' WriteUserDataToStore saves it in upper case.
    ''' </summary>
    Friend _originalKey As String = Nothing
    Public ReadOnly Property OriginalKey() As String
        Get
            Return _originalKey
        End Get
    End Property

    Friend _originalIV As String = Nothing
    Public ReadOnly Property OriginalIV() As String
        Get
            Return _originalIV
        End Get
    End Property

    ''' <summary>
    ''' Set by GetDefaultKeySet, and Nothing when the server returned a keyset with an empty id.
    ''' </summary>
    Friend _defaultEncryptionKeySet As EncryptionKeySet = Nothing
    Public ReadOnly Property DefaultEncryptionKeySet() As EncryptionKeySet
        Get
            Return _defaultEncryptionKeySet
        End Get
    End Property

    ''' <summary>
    ''' True after every LoginOffline call and False after every LoginWithCookie call, whatever the
    ''' result.
    ''' </summary>
    Private _offlineLogin As Boolean = False
    Public ReadOnly Property IsOfflineLogin() As Boolean
        Get
            Return _offlineLogin
        End Get
    End Property

    ''' <summary>
    ''' GetUserInfo sets this to True unless the user's organization has SSO; when it is False,
    ''' UpdateUserStore purges the local copy.
    ''' </summary>
    Private _allowOfflineLogin As Boolean = False
    Public ReadOnly Property AllowOfflineLogin() As Boolean
        Get
            Return _allowOfflineLogin
        End Get
    End Property


    Private _organizationId As String = ""
    Public ReadOnly Property OrganizationId() As String
        Get
            Return _organizationId
        End Get
    End Property

    Private _organizationName As String = ""
    Public ReadOnly Property OrganizationName() As String
        Get
            Return _organizationName
        End Get
    End Property

    Private _hasSSO As Boolean = False
    Public ReadOnly Property HasSSO() As Boolean
        Get
            Return _hasSSO
        End Get
    End Property

    Private _marketType As String = ""
    Public ReadOnly Property MarketType() As String
        Get
            Return _marketType
        End Get
    End Property

    Private _role As String = ""
    Public ReadOnly Property Role() As String
        Get
            Return _role
        End Get
    End Property


    Public ReadOnly Property LMSInfo As IList(Of LmsInfo)
        Get
            Return _lmsInfo
        End Get
    End Property

    ''' <summary>
    ''' Returns the largest integrationVersion in _lmsInfo, or -1 when the list is Nothing or empty;
    ''' for example, versions 0 and 1 give 1.
    ''' </summary>
    Public ReadOnly Property HighestIntegrationVersion() As Long
        Get
            Dim integrationVersion As Long = -1
            If (_lmsInfo IsNot Nothing) Then
                For Each lms As LmsInfo In _lmsInfo
                    If lms.integrationVersion > integrationVersion Then
                        integrationVersion = lms.integrationVersion
                    End If
                Next
            End If
            Return integrationVersion
        End Get
    End Property
#End Region

#Region "Login"

    '''<summary>
    ''' Login using cookies from the global IE cookie store
    '''</summary>
    Public Function LoginWithCookie() As AuthenticationResult
        ' Reads the cookies from the browser store for URL and passes them to the overload that
        ' does the login.
        Return LoginWithCookie(GetCookies)
    End Function

    ''' <summary>
    ''' Puts the same cookies on both handlers, then runs CompleteLogin. The starting
    ''' SERVER_NOT_REACHABLE value is always overwritten, and exceptions rethrown by CompleteLogin's
    ''' helpers are not caught here, so they reach the caller.
    ''' </summary>
    Public Function LoginWithCookie(ByVal cookies As List(Of Cookie)) As AuthenticationResult
        Dim result As AuthenticationResult

        If Not _initialized Then
            Throw New Exception("LorviLor was not initialized.")
        End If

        RaiseEvent EventLog("Attempting authentication with cookies", Nothing)
        result = AuthenticationResult.SERVER_NOT_REACHABLE

        ' Both handlers need the session cookies, because user and key requests go through
        ' Instance while participant and session requests go through Legacy.
        TASRequest.Instance.cookies.Clear()
        TASRequest.Instance.cookies.AddRange(cookies)
        TASRequest.Legacy.cookies.Clear()
        TASRequest.Legacy.cookies.AddRange(cookies)
        result = CompleteLogin()

        If (result = AuthenticationResult.AUTHENTICATED OrElse result = AuthenticationResult.AUTHENTICATED_LOCAL) Then
            RaiseEvent EventLog("Authentication Success", Nothing)
        End If
        _offlineLogin = False

        Return result
    End Function

    ''' <summary>
    ''' The key derived from the password by Common.GenerateEncryptionFromPassword opens the store
    ''' entry for user. No entry gives NO_STORE_FOUND, an entry without a turningId gives
    ''' STORE_AUTHENTICATION_FAILED, and otherwise the module fields are loaded from the entry, with
    ''' the email set to the user name that was passed in.
    ''' </summary>
    Public Function LoginOffline(ByVal user As String, ByVal password As String) As AuthenticationResult
        Dim result As AuthenticationResult

        Dim localStore As UserStore.AccountInfo = UserStore.GetUserStoreInfo(user, Common.GenerateEncryptionFromPassword(password))

        If (localStore Is Nothing) Then
            result = AuthenticationResult.NO_STORE_FOUND
            RaiseEvent EventLog("No Store Found", Nothing)
        ElseIf (String.IsNullOrEmpty(localStore.turningId) = True) Then
            result = AuthenticationResult.STORE_AUTHENTICATION_FAILED
            RaiseEvent EventLog("Local authentication failed", Nothing)
        Else
            _turningId = localStore.turningId

            _firstName = localStore.firstName
            _lastName = localStore.lastName
            _address = localStore.adress
            _city = localStore.city
            _state = localStore.state
            _country = localStore.country

            _email = user

            _marketType = localStore.marketType
            _role = localStore.role

            _organizationId = localStore.organizationId
            _organizationName = localStore.organizationName

            _defaultEncryptionKeySet = localStore.defaultEncryption

            _lmsInfo = localStore.lmsInfo

            ' Each license is appended to the list under "product::type", so two licenses with
            ' product "P" and type "T" share the list under key "P::T"; GetUserInfo builds the
            ' lookup the same way.
            _licenseLookup.Clear()
            _licenses = localStore.licenses
            For Each license As License In _licenses
                If Not _licenseLookup.ContainsKey(license.product & "::" & license.type) Then
                    _licenseLookup.Add(license.product & "::" & license.type, New List(Of License))
                End If
                _licenseLookup(license.product & "::" & license.type).Add(license)
            Next

            _originalKey = localStore.encryptionKey
            _originalIV = localStore.initializationVector

            ' If the stored offline password cannot be read, the password just entered becomes the
            ' offline password and the store is rewritten with it.
            Try
                _offlinePassword = UserStore.GetOfflinePassword()
            Catch ex As Exception
                _offlinePassword = password
                WriteUserDataToStore(password)
            End Try
            result = AuthenticationResult.AUTHENTICATED_LOCAL
        End If
        ' Set on every path, including the two failure results.
        _offlineLogin = True

        Return result
    End Function

    ''' <summary>
    ''' Saves a snapshot of the current fields as an AccountInfo under Email, using password, and
    ''' records that password as the offline password. The key and IV are saved in upper case, and
    ''' the sign-in date is CStr(Now), so it uses the current culture's format. Always returns True;
    ''' exceptions from SetUserStoreInfo reach the caller.
    ''' </summary>
    Public Function WriteUserDataToStore(ByVal password As String) As Boolean
        Dim accountInfo As New UserStore.AccountInfo()
        accountInfo.turningId = _turningId
        accountInfo.firstName = _firstName
        accountInfo.lastName = _lastName
        accountInfo.lastSignInDate = CStr(Now())
        accountInfo.encryptionKey = UCase(_originalKey)
        accountInfo.initializationVector = UCase(_originalIV)
        accountInfo.licenses = _licenses
        accountInfo.marketType = _marketType
        accountInfo.role = _role
        accountInfo.organizationId = _organizationId
        accountInfo.organizationName = _organizationName
        _offlinePassword = password
        accountInfo.defaultEncryption = _defaultEncryptionKeySet

        UserStore.SetUserStoreInfo(Email, password, accountInfo)

        Return True
    End Function

    ''' <summary>
    ''' Runs at the end of every online login. If offline login is allowed and the stored password
    ''' reads as non-Nothing, the store is rewritten; if reading it throws, or the organization uses
    ''' SSO, the entry is purged; if it reads as Nothing, the store is left alone. Exceptions here
    ''' are logged and not rethrown, so they never change the login result.
    ''' </summary>
    Private Sub UpdateUserStore()
        Try
            If _allowOfflineLogin Then
                Try
                    Dim offlinePassword As String = UserStore.GetOfflinePassword()
                    If offlinePassword IsNot Nothing Then
                        WriteUserDataToStore(offlinePassword)
                    End If
                Catch ex As Exception
                    UserStore.PurgeUserStoreInfo(_email)
                End Try
            Else
                UserStore.PurgeUserStoreInfo(_email)
            End If
        Catch ex As Exception
            RaiseEvent EventLog("UpdateUserStore failed", ex.Message & vbCrLf & ex.StackTrace.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: GetUserInfo sets _organizationId, _lmsInfo and _turningId, which the
    ''' later steps read, and UpdateUserStore runs last so it saves the keys and licenses just
    ''' fetched. The helpers rethrow their exceptions, so a failed request stops the sequence;
    ''' SERVER_ERROR only comes from a helper that returns False.
    ''' </summary>
    Private Function CompleteLogin() As AuthenticationResult
        Dim result As AuthenticationResult = AuthenticationResult.AUTHENTICATED
        If Not GetUserInfo() Then
            result = AuthenticationResult.SERVER_ERROR
        End If
        If Not String.IsNullOrEmpty(_organizationId) AndAlso Not GetOrganizationLMS() Then
            result = AuthenticationResult.SERVER_ERROR
        End If

        If Not GetOriginalSecretKeys() Then
            result = AuthenticationResult.SERVER_ERROR
        End If
        If Not GetDefaultKeySet() Then
            result = AuthenticationResult.SERVER_ERROR
        End If

        UpdateUserStore()

        Return result
    End Function

    ''' <summary>
    ''' Fetches the current user from Instance with a 10-second timeout and copies the profile, LMS
    ''' list, role, organization and licenses into the module fields.
    ''' </summary>
    Private Function GetUserInfo() As Boolean
        Dim success As Boolean = False

        Dim user As GetUserResponse = Nothing

        Try
            user = CType(JsonConvert.DeserializeObject(TASRequest.Instance.Request(GETUSER_URI, "16", "GET", Nothing, 10000), GetType(GetUserResponse)), GetUserResponse)

            _turningId = user.id

            _email = user.email

            _firstName = user.firstName
            _lastName = user.lastName

            ' "US-" is removed wherever it appears in the value, so "US-CA" becomes "CA"; a null
            ' state stays Nothing because of the ?. operator.
            _state = user.state?.Replace("US-", "")
            _country = user.country

            _marketType = user.marketType

            _lmsInfo = user.lmses
            _role = user.role


            _allowOfflineLogin = True
            ' Cleared before the organization check, so CompleteLogin skips the organization LMS
            ' request for users with no organization.
            _organizationId = Nothing
            If (user.organization IsNot Nothing) Then
                _organizationId = user.organization.id
                _organizationName = user.organization.name

                _hasSSO = user.organization.hasSSO

                If (_hasSSO) Then
                    _allowOfflineLogin = False
                End If
            End If

            ' The licenses and the lookup are replaced only when the response has a license list;
            ' otherwise the earlier ones stay.
            If (user.licenses IsNot Nothing) Then
                _licenseLookup.Clear()
                _licenses = user.licenses
                For Each license As License In _licenses
                    If Not _licenseLookup.ContainsKey(license.product & "::" & license.type) Then
                        _licenseLookup.Add(license.product & "::" & license.type, New List(Of License))
                    End If
                    _licenseLookup(license.product & "::" & license.type).Add(license)
                Next
            End If
            success = True
        Catch ex As Exception
            success = False
            RaiseEvent EventLog("GetUserInfo failed", Nothing)
            Throw ex
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Fetches the organization's LMSes and adds only those whose id is not already in _lmsInfo, so
    ''' the user's own entry wins on a matching id; for example, user {A} and organization {A, B}
    ''' give {A, B}, keeping the user's A.
    ''' </summary>
    Private Function GetOrganizationLMS() As Boolean
        Dim success As Boolean = False

        Dim lmses As GetLMSesResponse = Nothing

        Try
            lmses = CType(JsonConvert.DeserializeObject(TASRequest.Instance.Request(Replace(GETORGANIZATIONLMSES_URI, "{id}", _organizationId), "10", "GET", Nothing, 10000), GetType(GetLMSesResponse)), GetLMSesResponse)

            Dim existingLmsFound As Boolean = False
            For Each lms_Info As LmsInfo In lmses.lmses
                existingLmsFound = False
                For Each existingLms As LmsInfo In _lmsInfo
                    If existingLms.id = lms_Info.id Then
                        ' We have an existing one, can't update 
                        existingLmsFound = True
                        Exit For
                    End If
                Next

                If Not existingLmsFound Then
                    _lmsInfo.Add(lms_Info)
                End If
            Next

            success = True
        Catch ex As Exception
            success = False
            RaiseEvent EventLog("GetUserInfo failed", Nothing)
            Throw ex
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Requests the keys with requireOriginal=true and removes dashes from the string forms of the
    ''' key and vector. A LorviLorException with NotFound means a user without a license: the
    ''' turningId, with dashes removed, is used as both key and IV, and the call still counts as a
    ''' success.
    ''' </summary>
    Private Function GetOriginalSecretKeys() As Boolean
        Dim success As Boolean = False
        Try
            Dim encryptionKeySet As EncryptionKeySet = CType(JsonConvert.DeserializeObject(TASRequest.Instance.Request(GETSECRETKEYS_URI & "?requireOriginal=true", "02", "GET", Nothing, 10000), GetType(EncryptionKeySet)), EncryptionKeySet)

            _originalKey = Replace(encryptionKeySet.key.ToString(), "-", "")
            _originalIV = Replace(encryptionKeySet.vector.ToString(), "-", "")

            success = True
        Catch ex As LorviLorException
            If (ex.StatusCode = HttpStatusCode.NotFound) Then
                'default user --no license
                _originalKey = Replace(_turningId, "-", "")
                _originalIV = Replace(_turningId, "-", "")
                success = True
            Else
                success = False
                RaiseEvent EventLog("GetSecretKeys failed", Nothing)
                Throw ex
            End If
        Catch ex As Exception
            success = False
            RaiseEvent EventLog("GetSecretKeys failed", Nothing)
            Throw ex
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Loads the keyset fetched without an id; the result is Nothing when the server's keyset has
    ''' an empty id.
    ''' </summary>
    Private Function GetDefaultKeySet() As Boolean
        Dim success As Boolean = False
        Try
            _defaultEncryptionKeySet = GetSecretKeys(TASRequest.Instance, Nothing)

            success = True

        Catch ex As Exception
            RaiseEvent EventLog("GetSecretKeys02 failed", Nothing)
            Throw ex
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Guid.Empty returns a new empty EncryptionKeySet without any request; any other id is fetched
    ''' and can still give Nothing if the returned id is empty.
    ''' </summary>
    Public Function GetEncryptionKeySet(ByVal identifier As Guid) As EncryptionKeySet
        If identifier = Guid.Empty Then
            Return New EncryptionKeySet()
        End If
        Return GetSecretKeys(TASRequest.Instance, identifier)
    End Function

    ''' <summary>
    ''' Takes the request handler as a parameter instead of always using TASRequest.Instance. With
    ''' no id it requests the base secret path; with an id it appends the id's string form after the
    ''' trailing slash. A returned keyset with an empty id becomes Nothing, and request errors are
    ''' logged and rethrown.
    ''' </summary>
    Friend Function GetSecretKeys(ByVal requestHandler As ITASRequestHandler, ByVal id As Guid?) As EncryptionKeySet
        Dim encryptionKeySet As EncryptionKeySet = Nothing
        Dim jsonText As String = Nothing
        Try
            If Not (id.HasValue) Then
                jsonText = requestHandler.Request(GETSECRETKEYS_URI, "02", "GET", Nothing, 10000)
            Else
                jsonText = requestHandler.Request(GETSECRETKEYS_URI & id.ToString(), "02", "GET", Nothing, 10000)
            End If
            encryptionKeySet = CType(JsonConvert.DeserializeObject(jsonText, GetType(EncryptionKeySet)), EncryptionKeySet)
            'invalid keyset
            If (encryptionKeySet.id = Guid.Empty) Then
                encryptionKeySet = Nothing
            End If

        Catch ex As Exception
            RaiseEvent EventLog("GetSecretKeys02 failed", Nothing)
            Throw ex
        End Try
        Return encryptionKeySet
    End Function

#End Region


#Region "Cookie Code"


#Region "PInvoke"
    Private Declare Auto Function InternetGetCookieEx Lib "wininet.dll" (ByVal pchURL As String, ByVal pchCookieName As String, ByVal pchCookieData As StringBuilder, ByRef pcchCookieData As UInteger, ByVal dwFlags As Integer, ByVal lpReserved As IntPtr) As Boolean
    ''' <summary>
    ''' With this flag, cookies marked HttpOnly are also included in the returned string.
    ''' </summary>
    Const INTERNET_COOKIE_HTTPONLY As Integer = &H2000
#End Region

    ''' <summary>
    ''' Asks WinINet for the cookies for URL into a 1024-character buffer, and the call updates
    ''' datasize ByRef. Returns Nothing when the call returns False or writes no data.
    ''' </summary>
    Private Function GetGlobalCookies() As String

        Dim datasize As UInteger = 1024
        Dim cookieData As New StringBuilder(CInt(datasize))

        If InternetGetCookieEx(LorviLor.URL, Nothing, cookieData, datasize, INTERNET_COOKIE_HTTPONLY, IntPtr.Zero) AndAlso
                cookieData.Length > 0 Then
            GetGlobalCookies = cookieData.ToString()
        Else
            GetGlobalCookies = Nothing
        End If
    End Function

    ''' <summary>
    ''' Splits "a=1; b=2" on ";", then splits each part on the first "=" only, so "a=b=c" gives name
    ''' "a" and value "b=c". A part with no "=" throws on cookieArray(1); the exception is caught,
    ''' which ends the loop and keeps the cookies parsed so far.
    ''' </summary>
    Private Function GetCookies() As List(Of Cookie)
        Dim cookieSet As String() = GetGlobalCookies().Split(";"c)

        Dim retVal As New List(Of Cookie)

        Dim uri As New Uri(URL)
        Try
            For Each value As String In cookieSet
                Dim cookieArray As String() = Split(value, "=", 2)
                retVal.Add(New Cookie(Trim(cookieArray(0)), Trim(cookieArray(1))))
            Next
        Catch ex As Exception

        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the first cookie on the Instance handler whose name starts with "A_T", or Nothing if
    ''' there is none.
    ''' </summary>
    Public ReadOnly Property AuthCookie() As Cookie
        Get
            For Each Cookie As Cookie In TASRequest.Instance.cookies
                If Cookie.Name.StartsWith("A_T") Then
                    Return Cookie
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the first cookie on the Instance handler whose name starts with "I_T", or Nothing if
    ''' there is none.
    ''' </summary>
    Public ReadOnly Property IdentCookie() As Cookie
        Get
            For Each Cookie As Cookie In TASRequest.Instance.cookies
                If Cookie.Name.StartsWith("I_T") Then
                    Return Cookie
                End If
            Next
            Return Nothing
        End Get
    End Property

#End Region

#Region "Licenses"

    ''' <summary>
    ''' Maps each "product::type" key to every license with that product and type; the query members
    ''' below all build the same key.
    ''' </summary>
    Private _licenseLookup As New SortedList(Of String, List(Of License))

    ''' <summary>
    ''' True when any license exists for the pair, expired ones included; HasValidLicense is the
    ''' check that looks at expiry.
    ''' </summary>
    Public ReadOnly Property HasLicense(ByVal ProductName As String, ByVal Type As String) As Boolean
        Get
            Dim lookup As String = ProductName & "::" & Type

            If _licenseLookup.ContainsKey(lookup) Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Joins the ids of every license under the key, in list order and with no separator, so ids
    ''' "a1" and "b2" give "a1b2"; returns Nothing for an unknown pair.
    ''' </summary>
    Public ReadOnly Property LicenseCode(ByVal ProductName As String, ByVal Type As String) As String
        Get
            Dim lookup As String = ProductName & "::" & Type
            If _licenseLookup.ContainsKey(lookup) Then
                Dim licenseString As String = Nothing
                For Each license As License In _licenseLookup(lookup)
                    licenseString &= license.id
                Next
                Return licenseString
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' True if at least one license for the pair is not expired; False for an unknown pair or when
    ''' every license has expired.
    ''' </summary>
    Public Function HasValidLicense(ByVal ProductName As String, ByVal Type As String) As Boolean
        Dim lookup As String = ProductName & "::" & Type
        If _licenseLookup.ContainsKey(lookup) Then
            For Each license As License In _licenseLookup(lookup)
                If Not license.isExpired Then
                    Return True
                End If
            Next
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds up the seats of unexpired licenses only; for example, unexpired licenses with 5 and 10
    ''' seats and an expired one with 20 give 15. An unknown pair gives 0.
    ''' </summary>
    Public Function SeatCount(ByVal ProductName As String, ByVal Type As String) As Integer
        Dim lookup As String = ProductName & "::" & Type
        If _licenseLookup.ContainsKey(lookup) Then
            Dim seats As Integer = 0
            For Each license As License In _licenseLookup(lookup)
                If Not license.isExpired Then
                    seats = CInt(seats + license.seats)
                End If
            Next
            Return seats
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns the earliest expirationDate among unexpired licenses. Starting from Date.MaxValue
    ''' shows whether any was found; if none was, or the pair is unknown, it returns Nothing, which
    ''' as a Date is the default value of January 1 of year 1.
    ''' </summary>
    Public Function LicenseExpiration(ByVal ProductName As String, ByVal Type As String) As Date
        Dim lookup As String = ProductName & "::" & Type
        If _licenseLookup.ContainsKey(lookup) Then
            Dim expiration As Date = Date.MaxValue
            For Each license As License In _licenseLookup(lookup)
                If Not license.isExpired Then
                    ' IIf evaluates both branches and returns Object, so CDate converts the result
                    ' back to Date.
                    expiration = CDate(IIf(expiration > license.expirationDate, license.expirationDate, expiration))
                End If
            Next
            If expiration < Date.MaxValue Then
                Return expiration
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function

#End Region

#Region "Participant Lists"

    ''' <summary>
    ''' Checks the session first, then sends a POST with no body to Legacy. The ByRef list is set
    ''' only on success. Any result other than AUTHENTICATED gives CANCEL, and exceptions are logged
    ''' and returned as UNKNOWN_ERROR instead of being thrown.
    ''' </summary>
    Public Function GetParticipantLists(ByRef participantLists As List(Of ParticipantListInfo)) As TASResult
        Dim result = TASResult.UNKNOWN_ERROR
        Dim getParticipantListsResponse As GetParticipantsListsResponse = Nothing
        Try
            If (ValidateToken() = AuthenticationResult.AUTHENTICATED) Then
                getParticipantListsResponse = CType(JsonConvert.DeserializeObject(TASRequest.Legacy.Request(GET_PARTICIPANT_LISTS, "01", "POST", Nothing, 10000), GetType(GetParticipantsListsResponse)), GetParticipantsListsResponse)
                participantLists = getParticipantListsResponse.participantLists
                result = TASResult.SUCCESS
            Else
                result = TASResult.CANCEL
            End If
        Catch ex As Exception
            result = TASResult.UNKNOWN_ERROR
            RaiseEvent EventLog("GetParticipantLists failed", Nothing)
        End Try
        Return result
    End Function

#End Region

#Region "Participants"

    ''' <summary>
    ''' Sends the LMS url and ids as the body, serialized with _jsonSettings, with a 120-second
    ''' timeout where the other requests use 10 seconds. A CANCELED session check gives CANCEL; any
    ''' other non-authenticated result gives UNKNOWN_ERROR.
    ''' </summary>
    Public Function GetLMSParticipants(lmsUrl As String, ids As List(Of String), ByRef participants As List(Of ParticipantInfo)) As TASResult
        Dim result = TASResult.UNKNOWN_ERROR
        Dim request As GetLMSParticipantsRequest = New GetLMSParticipantsRequest()
        Dim getParticipantsResponse As GetLMSParticipantsResponse = Nothing

        request.url = lmsUrl
        request.ids = ids

        Try
            Dim tokenReturnValue As AuthenticationResult = ValidateToken()
            If (tokenReturnValue = AuthenticationResult.AUTHENTICATED) Then
                Dim jsontext As String = JsonConvert.SerializeObject(request, Formatting.None, _jsonSettings)

                jsontext = TASRequest.Legacy.Request(GET_LMS_PARTICIPANTS_URI, "03", "POST", jsontext, 120000)

                getParticipantsResponse = CType(JsonConvert.DeserializeObject(jsontext, GetType(GetLMSParticipantsResponse)), GetLMSParticipantsResponse)
                participants = getParticipantsResponse.participants
                result = TASResult.SUCCESS
            ElseIf (tokenReturnValue = AuthenticationResult.CANCELED) Then
                result = TASResult.CANCEL
            Else
                result = TASResult.UNKNOWN_ERROR
            End If
        Catch ex As Exception
            result = TASResult.UNKNOWN_ERROR
            RaiseEvent EventLog("GetLMSParticipants failed", Nothing)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same path as GetListParticipants, but with a different second argument, and the whole
    ''' response is returned as ParticipantListData.
    ''' </summary>
    Public Function GetListParticipantsV2(listId As String, ByRef participantList As ParticipantListData) As TASResult
        Dim result = TASResult.UNKNOWN_ERROR
        Dim request As GetListParticipantsRequest = New GetListParticipantsRequest()
        Dim getParticipantsResponse As ParticipantListData = Nothing

        request.participantListId = listId

        Try
            If (ValidateToken() = AuthenticationResult.AUTHENTICATED) Then
                Dim jsontext As String = JsonConvert.SerializeObject(request, Formatting.None, _jsonSettings)

                jsontext = TASRequest.Legacy.Request(GET_PARTICIPANTS_URI, "02", "POST", jsontext, 10000)

                getParticipantsResponse = CType(JsonConvert.DeserializeObject(jsontext, GetType(ParticipantListData)), ParticipantListData)
                participantList = getParticipantsResponse
                result = TASResult.SUCCESS
            Else
                result = TASResult.CANCEL
            End If
        Catch ex As Exception
            result = TASResult.UNKNOWN_ERROR
            RaiseEvent EventLog("GetListParticipants failed", Nothing)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns only the participants member of the response; participants is left unchanged on
    ''' failure.
    ''' </summary>
    Public Function GetListParticipants(listId As String, ByRef participants As List(Of ParticipantInfo)) As TASResult
        Dim result = TASResult.UNKNOWN_ERROR
        Dim request As GetListParticipantsRequest = New GetListParticipantsRequest()
        Dim getParticipantsResponse As GetListParticipantsResponse = Nothing

        request.participantListId = listId

        Try
            If (ValidateToken() = AuthenticationResult.AUTHENTICATED) Then
                Dim jsontext As String = JsonConvert.SerializeObject(request, Formatting.None, _jsonSettings)

                jsontext = TASRequest.Legacy.Request(GET_PARTICIPANTS_URI, "01", "POST", jsontext, 10000)

                getParticipantsResponse = CType(JsonConvert.DeserializeObject(jsontext, GetType(GetListParticipantsResponse)), GetListParticipantsResponse)
                participants = getParticipantsResponse.participants
                result = TASResult.SUCCESS
            Else
                result = TASResult.CANCEL
            End If
        Catch ex As Exception
            result = TASResult.UNKNOWN_ERROR
            RaiseEvent EventLog("GetListParticipants failed", Nothing)
        End Try
        Return result
    End Function

#End Region

#Region "Refresh Token"

    ''' <summary>
    ''' Sends the session-continuation request on Legacy and ignores the response body; any
    ''' exception counts as an invalid session.
    ''' </summary>
    Private Function VerifyToken() As Boolean
        Dim success As Boolean = False
        Try
            TASRequest.Legacy.Request(REFRESHTOKEN_URI, "01", "POST", Nothing, 10000)
            success = True
        Catch ex As Exception
            success = False
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Makes one check; on failure it raises the reauthentication prompt. OK counts as
    ''' AUTHENTICATED without checking the session again, and any other answer gives CANCELED.
    ''' </summary>
    Private Function ValidateToken() As AuthenticationResult
        Dim result As AuthenticationResult = AuthenticationResult.AUTHENTICATION_FAILED

        If (Not VerifyToken()) Then
            result = AuthenticationResult.AUTHENTICATION_FAILED
        Else
            result = AuthenticationResult.AUTHENTICATED
        End If

        If result = AuthenticationResult.AUTHENTICATION_FAILED Then

            Dim dlgres As DialogResult = RaiseDisplayReauthenticatePrompt()

            If dlgres = DialogResult.OK Then
                'Reauthentication succeeded -- request successful
                result = AuthenticationResult.AUTHENTICATED
            Else
                'reauthentication canceled -- request canceled
                result = AuthenticationResult.CANCELED
            End If
        End If

        Return result
    End Function

#End Region

    ''' <summary>
    ''' Set only by Initialize; Terminate does not reset it.
    ''' </summary>
    Private _initialized As Boolean = False
    Private ReadOnly _jsonDateConverter As New IsoDateTimeConverter()
    Private ReadOnly _jsonSettings As New JsonSerializerSettings()
End Module
