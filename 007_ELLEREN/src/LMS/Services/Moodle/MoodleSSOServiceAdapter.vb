Imports ELLEREN.LMSServiceAdapter
Imports System.Web
Imports ELLEREN.Helper
Imports System.Text
Imports Lorvonia.TTSessionLibrary.ExportImport
Imports ELLEREN.LMS.API
Imports ELLEREN.MoodleFunctionalCapabilitiesWS
Imports ELLEREN.MoodleCourseWS
Imports Lorvonia.TTSessionLibrary
Imports ELLEREN.MoodleGradeWS
Imports Turning.Repository
Imports System.Security.Cryptography
Imports System.IO

Namespace LMS.Services.Moodle
    ''' <summary>
    ''' Moodle adapter for single sign-on sessions: after login, the course, roster and export calls
    ''' authenticate with the token passed to SetUserToken rather than with the descriptor's user
    ''' name and password.
    ''' </summary>
    Public Class MoodleSSOServiceAdapter
        Implements ILMSServiceAdapter

        Private help As New LMSHelper
        ''' <summary>
        ''' Base LMS URL. Each public service method overwrites it from the descriptor before
        ''' calling a service getter, because the getters build their endpoint URLs from it.
        ''' </summary>
        Private host As String = ""
        ''' <summary>
        ''' Web service proxies, created lazily by the get...Service functions and then reused
        ''' across calls.
        ''' </summary>
        Private capabilitiesService As FunctionalCapabilityService
        Private gradeService As GradesService
        Private courseService As CoursesService
        ''' <summary>
        ''' Key bytes for cryptoManager, decoded from Base64 once per adapter instance.
        ''' </summary>
        Private key As Byte() = Convert.FromBase64String("UExBQ0VIT0xERVJLRVkxMg==")
        ''' <summary>
        ''' New Byte(15) allocates 16 bytes, the AES block length, which AESEncryption receives as
        ''' its IV.
        ''' </summary>
        Private iv As Byte() = New Byte(15) {}
        ''' <summary>
        ''' Shared by every FinalEncrypt call. The constructor switches it to ECB through
        ''' UseECBChipher before any encryption can happen.
        ''' </summary>
        Private cryptoManager As New AESEncryption(key, iv)
        Private _ParticipantListName As String = ""
        Private _ParticipantListPath As String = ""
        Private _ParticipantListCreationDate As Date
        ''' <summary>
        ''' Stays Nothing until SetUserToken runs. GetCourse, getParticipantList and
        ''' ExportSessionData each send it as their user name, so SetUserToken must be called before
        ''' them.
        ''' </summary>
        Private _userToken As String = Nothing

        Public ReadOnly Property UseSSOLogin As Boolean Implements ILMSServiceAdapter.UseSSOLogin
            Get
                ' Marks this adapter as the single sign-on variant; the non-SSO Moodle adapter
                ' returns False here.
                Return True
            End Get
        End Property

        Public ReadOnly Property UseJsonData As Boolean Implements ILMSServiceAdapter.UseJsonData
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SSOLoginPage As String Implements ILMSServiceAdapter.SSOLoginPage
            Get
                ' The login page and the authenticated page are the same plugin path, relative to
                ' host.
                Return "/mod/garbeno/valdturning.php"
            End Get
        End Property

        Public ReadOnly Property SSOAuthenticatedPage As String Implements ILMSServiceAdapter.SSOAuthenticatedPage
            Get
                Return "/mod/garbeno/valdturning.php"
            End Get
        End Property

        ''' <summary>
        ''' Stores the token without checking it and always reports success. Later calls send the
        ''' token as the user name and its GenerateHash result as the password.
        ''' </summary>
        Public Function SetUserToken(token As String) As Boolean Implements ILMSServiceAdapter.SetUserToken
            _userToken = token
            Return True
        End Function

        ''' <summary>
        ''' Cookies are ignored, because this adapter authenticates only with the token.
        ''' </summary>
        Public Sub AddCookie(cookie As Net.Cookie) Implements ILMSServiceAdapter.AddCookie

        End Sub

        Public ReadOnly Property UseLorviLorRegistration As Boolean Implements ILMSServiceAdapter.UseLorviLorRegistration
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Checks credentials by calling getFunctionalCapabilities and discarding the result, so
        ''' any exception means failure. Unlike the data calls, this check uses the descriptor's
        ''' user name and password, encrypted with FinalEncrypt.
        ''' </summary>
        Public Function login(lmsType As LMSDescriptor.LMSDescriptor) As Boolean Implements ILMSServiceAdapter.login
            ' Must come before getCapabilitiesService, which reads host to build its URL.
            host = lmsType.LMSUrl
            Dim encryptedUsername As String = FinalEncrypt(lmsType.UserName)
            Dim encryptedPassword As String = FinalEncrypt(lmsType.Password)
            Try
                getCapabilitiesService().getFunctionalCapabilities(encryptedUsername, encryptedPassword)
            Catch ex As Exception
                Dim strMessage As String
                ' Messages are matched in this order, and the first matching substring picks the
                ' localized text. A message containing both "Invalid URI" and "HTTP status 404"
                ' takes the Invalid URI branch, and any message that matches nothing falls to
                ' LOGIN_FAILED.
                If ex.Message.Contains("Internet not available") Then
                    strMessage = My.Resources.Localization.LMSServices_UnableConnect
                ElseIf ex.Message.Contains("Invalid URI") Then
                    strMessage = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("HTTP status 404") Then
                    strMessage = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("remote name could not be resolved") Then
                    strMessage = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("Property file could not be loaded") Then
                    strMessage = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Moodle", My.Application.Info.ProductName)
                ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                    strMessage = My.Resources.Localization.LMSServices_BBLoaderConstraints
                Else
                    strMessage = My.Resources.Localization.LOGIN_FAILED
                End If
                ' Keeps the original exception as the inner exception and types the result as a
                ' login error.
                Throw New LMSException(strMessage, ex, LMSException.Type.LMSLoginError)
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Always returns a single institution named Default and never reads the descriptor.
        ''' </summary>
        Public Function getInstitutions(lmsType As LMSDescriptor.LMSDescriptor) As List(Of ILMSInstitution) Implements ILMSServiceAdapter.getInstitutions
            Dim institutions As New List(Of ILMSInstitution)
            Dim defaultInstitution As New LMSInstitution("Default", "Default")
            institutions.Add(defaultInstitution)
            Return institutions
        End Function

        ''' <summary>
        ''' institutionid is not read. Courses come from getTaughtCoursesExt for the user identified
        ''' by the token.
        ''' </summary>
        Public Function GetCourse(lmsType As LMSDescriptor.LMSDescriptor, institutionid As String) As List(Of ILMSCourse) Implements ILMSServiceAdapter.GetCourse
            host = lmsType.LMSUrl
            Dim encryptedUsername As String = _userToken
            ' The password is derived from the token, so calling SetUserToken again changes both
            ' credentials together.
            Dim encryptedPassword = LMSHelper.GenerateHash(_userToken)
            Dim courses As New List(Of ILMSCourse)
            Try
                Dim lmsCourses As courseSiteView() = getCourseService().getTaughtCoursesExt(encryptedUsername, encryptedPassword)
                ' A Nothing reply gives an empty list rather than an error.
                If lmsCourses Is Nothing Then Return courses
                For Each lmsCourse As courseSiteView In lmsCourses
                    ' Only the id and title of each courseSiteView are kept.
                    courses.Add(New LMSCourse(lmsCourse.id, lmsCourse.title))
                Next
            Catch ex As System.Net.WebException
                MsgBox(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, ex, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                MsgBox(My.Resources.Localization.LMSServices_UnableGetCourses, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, ex, LMSException.Type.LMSGeneral)
            End Try
            Return courses
        End Function

        ''' <summary>
        ''' Fetches the roster for courseid and builds a participant list named after coursename.
        ''' LMSSource is set to courseid, which SaveIntoRepository later stores as the course's LMS
        ''' identifiers.
        ''' </summary>
        Public Function getParticipantList(lmsType As LMSDescriptor.LMSDescriptor, institutionid As String, courseid As String, coursename As String) As TTParticipantList Implements ILMSServiceAdapter.getParticipantList
            host = lmsType.LMSUrl
            Dim devices As String()
            Dim num_dev As Integer = 0
            Dim encryptedUsername As String = _userToken
            Dim encryptedPassword = LMSHelper.GenerateHash(_userToken)
            Dim courseParticipants As courseParticipantDto()
            Try
                ' Any failure here stops the method before a list is built, and the caller
                ' receives only an LMSException with the import message.
                courseParticipants = getCourseService().getClassRosterExt(encryptedUsername, encryptedPassword, courseid)
            Catch ex As System.Net.WebException
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
            End Try
            Dim ParticipantList As New TTParticipantList
            ParticipantList.Name = coursename
            ParticipantList.LMSSource = courseid
            ParticipantList.CreationDate = Now
            ParticipantList.ModifiedDate = Now
            ' Adds three columns in this order, matching the first name, last name and LmsId set
            ' on each participant.
            ParticipantList.AddHeader("firstname")
            ParticipantList.AddHeader("lastname")
            ParticipantList.AddHeader("lmsid")

            If Not courseParticipants Is Nothing Then
                For Each participant As courseParticipantDto In courseParticipants
                    Dim firstname As String = participant.firstName
                    Dim lastname As String = participant.lastName
                    ' deviceId holds a comma-separated list of device ids, while LmsId receives
                    ' userId.
                    Dim lms_id As String = participant.deviceId
                    Dim user_id As String = participant.userId
                    Dim ttParticipant As TTParticipant = ParticipantList.AddParticipant
                    ttParticipant.FirstName = firstname
                    ttParticipant.LastName = lastname
                    ttParticipant.LmsId = user_id
                    ' Splitting "A1,B2,C3" gives three ids and three Register calls. VB Split
                    ' returns one empty string for an empty or Nothing deviceId, so Register is
                    ' then called once with "".
                    devices = Split(lms_id, ",")
                    num_dev = devices.Count
                    ' limit the participant devices to 10
                    If num_dev > 10 Then
                        num_dev = 10
                    End If
                    ' With 12 ids, num_dev is capped at 10, so only the first ten are registered
                    ' and the rest are dropped.
                    For iDev As Integer = 0 To num_dev - 1
                        ttParticipant.Register(devices(iDev))
                    Next
                Next
            End If
            Return ParticipantList
        End Function

        ''' <summary>
        ''' Creates a repository course from the list, stores LMSSource as both LMS identifiers
        ''' together with LmsUrl, and saves the file. Returns True on success, or False after
        ''' logging if any step throws.
        ''' </summary>
        Public Function SaveIntoRepository(objPartList As TTParticipantList) As Object
            Try
                ' The TTCourse created here is replaced by the CreateCourse result on the next
                ' line.
                Dim objCourse = New TTCourse()
                objCourse = Repository.CreateCourse(objPartList, False)
                objCourse.UpdateLMSInfo(objPartList.LMSSource, objPartList.LMSSource, objPartList.LmsUrl)
                objCourse.SaveFile()
                Return True
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorType, "SaveIntoRepository ERROR", ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Strips the folder and extension from a path, so "C:\lists\Biology 101.tpl" gives
        ''' "Biology 101". A path without a backslash keeps its whole name, because -1 + 1 = 0. A
        ''' name without a dot makes Remove(-1) throw, and the original string is returned.
        ''' </summary>
        Private Function GetPListNameFromFilename(sFilename As String) As String
            Dim sName As String = sFilename
            Try
                sName = sName.Substring(sName.LastIndexOf("\") + 1)
                sName = sName.Remove(sName.LastIndexOf("."))
            Catch
                Return (sFilename)
            End Try
            Return (sName)
        End Function

        ''' <summary>
        ''' Sends session XML to the grades service and returns the first error code of the first
        ''' response item. A code of "0" returns 0, which the String return type turns into "0". A
        ''' Nothing response returns False, which becomes "False".
        ''' </summary>
        Public Function ExportSessionData(lmsType As LMSDescriptor.LMSDescriptor, strxmlsessiondata As String) As String Implements ILMSServiceAdapter.ExportSessionData
            Try
                host = lmsType.LMSUrl
                Dim encryptedUsername As String = _userToken
                Dim encryptedPassword = LMSHelper.GenerateHash(_userToken)
                Dim response As exportSessionDataResponseDto() = getGradeService().exportSessionData(encryptedUsername, encryptedPassword, strxmlsessiondata)
                If response Is Nothing Then Return False
                ' An empty response or an empty error array throws here and is reported as the
                ' general export failure below.
                If (response(0).ExportedData.error(0).code = "0") Then
                    Return 0
                Else
                    Return response(0).ExportedData.error(0).code
                End If
            Catch ex As System.Net.WebException
                Throw New LMSException(Language.DisplayString(My.Resources.Localization.LMSServices_UnableConnectExport, My.Application.Info.ProductName, "Moodle"), ex, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToExport, ex, LMSException.Type.LMSGeneral)
            End Try
        End Function

        ''' <summary>
        ''' Encrypts one credential with the shared cryptoManager; within this class only login
        ''' calls it.
        ''' </summary>
        Public Function FinalEncrypt(toEncrypt As String) As String
            Return cryptoManager.Encrypt(toEncrypt)
        End Function

        Private m_AES As New AesCryptoServiceProvider
        Private m_utf8 As New UTF8Encoding
        Private m_key As Byte()
        Private m_iv As Byte()

        ''' <summary>
        ''' Reuses a single proxy but reassigns Url on every call, so a host change between calls
        ''' takes effect. The URL comes from ConstructUri with an empty parameter list.
        ''' </summary>
        Private Function getCapabilitiesService() As FunctionalCapabilityService
            If capabilitiesService Is Nothing Then
                capabilitiesService = New FunctionalCapabilityService()
            End If
            Dim params As New List(Of DictionaryEntry)
            capabilitiesService.Url = LMSRestRequester.RequestApi.ConstructUri(host, "/mod/garbeno/soap/functionalCapabilityService.php", params)
            Return capabilitiesService
        End Function

        ''' <summary>
        ''' Follows the same lazy pattern as getCapabilitiesService, pointing at the courses
        ''' endpoint under the current host.
        ''' </summary>
        Private Function getCourseService() As CoursesService
            If courseService Is Nothing Then
                courseService = New CoursesService()
            End If
            Dim params As New List(Of DictionaryEntry)
            courseService.Url = LMSRestRequester.RequestApi.ConstructUri(host, "/mod/garbeno/soap/coursesService.php", params)
            Return courseService
        End Function

        ''' <summary>
        ''' Follows the same lazy pattern, pointing at the grades endpoint used by
        ''' ExportSessionData.
        ''' </summary>
        Private Function getGradeService() As GradesService
            If gradeService Is Nothing Then
                gradeService = New GradesService()
            End If
            Dim params As New List(Of DictionaryEntry)
            gradeService.Url = LMSRestRequester.RequestApi.ConstructUri(host, "/mod/garbeno/soap/gradesService.php", params)
            Return gradeService
        End Function

        Public Function GetLDAPData(lmsType As LMSDescriptor.LMSDescriptor) As Hashtable Implements ILMSServiceAdapter.GetLDAPData
            ' This adapter supplies no LDAP data.
            Return Nothing
        End Function

        ''' <summary>
        ''' Field initializers run before this body, so cryptoManager already exists here. Switching
        ''' it to ECB now means every FinalEncrypt uses that mode.
        ''' </summary>
        Public Sub New()
            cryptoManager.UseECBChipher()
        End Sub

    End Class
End Namespace
