' Adapts a JSON REST learning-management service to the ILMSServiceAdapter interface, with derived
' classes supplying only EndPointPath, from which every request path is built. Each request method
' sets the host field from the descriptor's LMSUrl and adds the token stored by SetUserToken as a
' query parameter. It then sends through the shared RequestApi instance, deserializes the reply
' into the response classes at the end of the file and turns each entry into a course, institution
' or participant object, with overridable hooks for filtering and mapping. GetLDAPData fetches the
' single sign-on page address that SSOLoginPage later returns. Request failures surface as
' LMSException wrapping the original error.
Imports System.Net
Imports ELLEREN.LMS.API
Imports Newtonsoft.Json
Imports Turning.Repository

''' <summary>
''' Token, login page and host live on the instance, so separate instances hold separate sessions,
''' while cookies go to the shared RequestApi instance used by all of them.
''' </summary>
Friend MustInherit Class BaseSSOServiceAdapter
    Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter

    ' Turning Helper Functions
    Private help As Helper.LMSHelper = New Helper.LMSHelper

    ' LMS API specific variables
    Private host As String = ""
    ''' <summary>
    ''' Stays Nothing until SetUserToken runs; the institution, course and participant requests send
    ''' it as the token query parameter.
    ''' </summary>
    Private _userToken As String = Nothing
    ''' <summary>
    ''' Field initializers run inside the base constructor, so EndPointPath is called before a
    ''' derived class's own fields are set and an override must not depend on them; with
    ''' EndPointPath "abc" this starts as "/abc/loginpage" and is replaced by ssoAuthUrl when
    ''' GetLDAPData succeeds.
    ''' </summary>
    Private _authorizationPage As String = "/" & EndPointPath & "/loginpage"

    ''' <summary>
    ''' Each path is rooted at the derived EndPointPath and is passed together with host to
    ''' ConstructUri.
    ''' </summary>
    Private GET_AUTHORIZATION_PATH As String = "/" & EndPointPath & "/login"
    Private GET_INSTITUTION_PATH As String = "/" & EndPointPath & "/institute"
    Private GET_COURSE_LIST_PATH As String = "/" & EndPointPath & "/course"
    Private GET_PARTICIPANT_LIST_PATH As String = "/" & EndPointPath & "/participant"
    Private POST_ADD_GRADES_PATH As String = "/" & EndPointPath & "/grades"

    Public MustOverride ReadOnly Property EndPointPath() As String

    #Region "Properties"
    ''' <summary>
    ''' Fixed at True for every subclass, as are UseJsonData and UseLorviLorRegistration.
    ''' </summary>
    Public ReadOnly Property UseSSOLogin As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseSSOLogin
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property UseJsonData As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseJsonData
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns the default loginpage path until GetLDAPData replaces it with the server's
    ''' ssoAuthUrl, so GetLDAPData must run first for the server-supplied page.
    ''' </summary>
    Public ReadOnly Property SSOLoginPage As String Implements LMSServiceAdapter.ILMSServiceAdapter.SSOLoginPage
        Get
            Return _authorizationPage
        End Get
    End Property

    ''' <summary>
    ''' Returns the same value as SSOLoginPage.
    ''' </summary>
    Public ReadOnly Property SSOAuthenticatedPage As String Implements LMSServiceAdapter.ILMSServiceAdapter.SSOAuthenticatedPage
        Get
            Return _authorizationPage
        End Get
    End Property

    ''' <summary>
    ''' Always reports success; the token is not checked here, and later requests send it as given,
    ''' including Nothing.
    ''' </summary>
    Public Function SetUserToken(ByVal token As String) As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.SetUserToken
        _userToken = token
        Return True
    End Function

    Public Sub AddCookie(ByVal cookie As System.Net.Cookie) Implements LMSServiceAdapter.ILMSServiceAdapter.AddCookie
        ' The cookie is added to the shared RequestApi instance, so it accompanies requests from
        ' any adapter that uses that instance.
        LMSRestRequester.RequestApi.Instance.AddCookie(cookie)
    End Sub

    Public ReadOnly Property UseLorviLorRegistration As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseLorviLorRegistration
        Get
            Return True
        End Get
    End Property
    #End Region

    ''' <summary>
    ''' Always returns False; this adapter authenticates through SSO and the stored token instead.
    ''' </summary>
    Public Function login(ByVal lmsType As LMSDescriptor.LMSDescriptor) As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.login
        Return False
    End Function

    ''' <summary>
    ''' Sends one GET carrying only the token, expects a JSON body with an institutes array and
    ''' builds one LMSInstitution per entry; PostProcessInstitutions then sees the whole list before
    ''' it is returned.
    ''' </summary>
    Public Function getInstitutions(ByVal lmsType As LMSDescriptor.LMSDescriptor) As List(Of ILMSInstitution) Implements LMSServiceAdapter.ILMSServiceAdapter.getInstitutions
        Dim institutionList As New List(Of ILMSInstitution)
        ' host is overwritten on every call, so the error log below reports this call's URL.
        host = lmsType.LMSUrl
        Dim httpData As String = ""

        ' build the URL parameters to be added
        Dim parameters As New List(Of DictionaryEntry)
        Dim uri As String = ""

        Try
            parameters.Add(New DictionaryEntry("token", _userToken))
            uri = LMSRestRequester.RequestApi.ConstructUri(host, GET_INSTITUTION_PATH, parameters)
            httpData = LMSRestRequester.RequestApi.Instance.Request(uri, "GET", Nothing, 10000)

            ' deserialize data
            Dim institutionResponse As GetInstitutionListResponse = JsonConvert.DeserializeObject(Of GetInstitutionListResponse)(httpData)
            ' An empty or unparsable reply leaves the response or its institutes Nothing, and the
            ' loop then throws into the generic catch below.
            For Each insDatas As GetInstitutionListResponse.InstitutionInnerModel In institutionResponse.institutes
                Dim lmsInstitution As New LMSInstitution(insDatas.instituteName, insDatas.instituteId)
                institutionList.Add(lmsInstitution)
            Next
        Catch e As WebException
            'the server could not be reached 
            TTLog.LogMessage(TTLog.LogEventType.ErrorType, "getInstitutions ERROR DATA", "URL = '" & host & GET_INSTITUTION_PATH & vbCrLf & "RESPONSE ****" & httpData)
            Throw New ELLEREN.LMSException(My.Resources.Localization.LMSServices_UnableConnect, e, LMSException.Type.LMSGeneral)
        Catch e As Exception
            'there was a problem during the transaction
            TTLog.LogMessage(TTLog.LogEventType.ErrorType, "getInstitutions ERROR DATA", "URL = '" & host & GET_INSTITUTION_PATH & vbCrLf & "RESPONSE ****" & httpData)

            Dim msg As String = My.Resources.Localization.LMSServices_UnableConnect
            ' Server error texts are matched by substring to pick a more specific localized
            ' message; any other text keeps the generic connection message.
            If e.Message.Contains("Property file could not be loaded") Then
                msg = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Blackboard", My.Application.Info.ProductName)
            ElseIf e.Message.Contains("loader constraints violated when linking") Then
                msg = My.Resources.Localization.LMSServices_BBLoaderConstraints
            End If
            Throw New ELLEREN.LMSException(msg, e, LMSException.Type.LMSGeneral)
        End Try

        ' Runs only after a successful fetch; because the same list is returned, the hook can
        ' change or remove entries in place.
        PostProcessInstitutions(institutionList)
        Return institutionList
    End Function

    ''' <summary>
    ''' Empty by default; subclasses override it to adjust the fetched institutions.
    ''' </summary>
    Protected Overridable Sub PostProcessInstitutions(ByVal institutions As List(Of ILMSInstitution))
    End Sub

    'Get all courses for specified institution
    Public Function GetCourse(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal institutionid As String) As List(Of ILMSCourse) Implements LMSServiceAdapter.ILMSServiceAdapter.GetCourse
        ' Sends token and institutionId, then hands each course entry to ProcessCourse, which
        ' decides whether it enters the list.
        host = lmsType.LMSUrl
        Dim courses As New List(Of ILMSCourse)

        Try
            Dim parameters As New List(Of DictionaryEntry)
            parameters.Add(New DictionaryEntry("token", _userToken))
            parameters.Add(New DictionaryEntry("institutionId", institutionid))

            Dim response As GetCourseListResponse = JsonConvert.DeserializeObject(Of GetCourseListResponse)(LMSRestRequester.RequestApi.Instance.Request(LMSRestRequester.RequestApi.ConstructUri(host, GET_COURSE_LIST_PATH, parameters), "GET", Nothing, 300000))
            'parse course information
            For Each courseInfo As GetCourseListResponse.CourseInnerModel In response.courses
                ProcessCourse(courseInfo, courses)
            Next
        Catch e As WebException
            'the server could not be reached 
            CYVIRO.TTExceptionForm.DisplayError(e, My.Resources.Localization.LMSServices_UnableConnect, Nothing)
            ' The user sees an error form before the caller receives the LMSException.
            Throw New ELLEREN.LMSException(My.Resources.Localization.LMSServices_UnableConnect, e, LMSException.Type.LMSGeneral)
        Catch e As Exception
            'there was a problem
            CYVIRO.TTExceptionForm.DisplayError(e, My.Resources.Localization.LMSServices_UnableGetCourses, Nothing)
            Throw New ELLEREN.LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, e, LMSException.Type.LMSGeneral)
        End Try

        Return courses
    End Function

    Protected Overridable Sub ProcessCourse(ByVal data As GetCourseListResponse.CourseInnerModel, ByVal courses As List(Of ILMSCourse))
        ' Case-sensitive match: courses with roles INSTRUCTOR and STUDENT yield a one-item list,
        ' and "Instructor" would also be dropped.
        If data.role = "INSTRUCTOR" Then
            Dim course As New LMSCourse(data.courseId, data.courseName)
            courses.Add(course)
        End If
    End Sub

    '-------------------------------------------------------------------------------------
    ' getParticipantList
    '   
    ' PARAMETERS: lmsType as LMSDescriptor, institutionid as String, courseid as String, coursename as String
    ' Return TTParticipantList
    '
    ' Description : Gets the student list of the given course from the restful service
    '-------------------------------------------------------------------------------------
    Public Function getParticipantList(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal institutionid As String, ByVal courseid As String, ByVal coursename As String) As Lorvonia.TTSessionLibrary.TTParticipantList Implements LMSServiceAdapter.ILMSServiceAdapter.getParticipantList
        ' Sends token, instituteId and courseId; only the first course of the reply is read, so a
        ' reply with an empty courses array throws and is reported as an import failure.
        host = lmsType.LMSUrl

        Try
            Dim parameters As New List(Of DictionaryEntry)
            parameters.Add(New DictionaryEntry("token", _userToken))
            parameters.Add(New DictionaryEntry("instituteId", institutionid))
            parameters.Add(New DictionaryEntry("courseId", courseid))

            Dim response As GetParticipantListResponse = JsonConvert.DeserializeObject(Of GetParticipantListResponse)(LMSRestRequester.RequestApi.Instance.Request(LMSRestRequester.RequestApi.ConstructUri(host, GET_PARTICIPANT_LIST_PATH, parameters), "GET", Nothing, 300000))

            ' The list is named after the course, and LMSSource holds the course id, which
            ' SaveIntoRepository later passes to UpdateLMSInfo.
            Dim participantlist As New Lorvonia.TTSessionLibrary.TTParticipantList
            participantlist.Name = coursename
            participantlist.LMSSource = courseid
            participantlist.CreationDate = Now
            participantlist.ModifiedDate = Now

            ' Three header columns in this order, matching the fields ProcessParticipant fills.
            participantlist.AddHeader("firstname")
            participantlist.AddHeader("lastname")
            participantlist.AddHeader("lmsid")

            For Each data As GetParticipantListResponse.ParticipantModel In response.courses(0).participants
                ' A missing flag or any casing of "false" counts as a student; for flags Nothing,
                ' "False" and "true", only the first two entries are added.
                If data.isInstructor Is Nothing OrElse UCase(data.isInstructor) = "FALSE" Then
                    ' The participant row comes from the list itself and is then filled by the
                    ' overridable ProcessParticipant.
                    Dim participant As Lorvonia.TTSessionLibrary.TTParticipant = participantlist.AddParticipant
                    ProcessParticipant(data, participant)
                End If
            Next

            Return participantlist
        Catch e As WebException
            ' Network and other errors give the same import message; unlike GetCourse, nothing is
            ' shown or logged here.
            Throw New ELLEREN.LMSException(My.Resources.Localization.LMSServices_UnableToImport, e, LMSException.Type.LMSGeneral)
        Catch e As Exception
            Throw New ELLEREN.LMSException(My.Resources.Localization.LMSServices_UnableToImport, e, LMSException.Type.LMSGeneral)
        End Try
    End Function

    ''' <summary>
    ''' userId becomes LmsId, matching the lmsid header; an override can map other reply fields.
    ''' </summary>
    Protected Overridable Sub ProcessParticipant(ByVal data As GetParticipantListResponse.ParticipantModel, ByVal part As Lorvonia.TTSessionLibrary.TTParticipant)
        part.FirstName = data.firstName
        part.LastName = data.lastName
        part.LmsId = data.userId
    End Sub

    'save CLS file ino repository
    Public Function SaveIntoRepository(ByVal objPartList As Lorvonia.TTSessionLibrary.TTParticipantList) As Object
        Try
            Dim oCourse As New Turning.Repository.TTCourse
            ' UpdateLMSInfo receives the course id from LMSSource for its first two arguments and
            ' the list's LmsUrl; SaveFile writes the course afterwards.
            oCourse = Global.Turning.Repository.Repository.CreateCourse(objPartList, False)
            oCourse.UpdateLMSInfo(objPartList.LMSSource, objPartList.LMSSource, objPartList.LmsUrl)
            oCourse.SaveFile()
            ' Returns a Boolean boxed as Object; failures are logged rather than thrown.
            Return True
        Catch oEx As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorType, "SaveIntoRepository ERROR", oEx.ToString())
            Return False
        End Try
    End Function

    ' parget file filename from provide file name
    Private Function GetPListNameFromFilename(ByVal sFilename As String) As String
        Dim sName As String = sFilename
        Try
            ' "C:\Lists\Math101.tpl" becomes "Math101"; a name with no backslash keeps its start,
            ' and one with no dot makes Remove throw, so the whole input is returned.
            sName = sName.Substring(sName.LastIndexOf("\") + 1)
            sName = sName.Remove(sName.LastIndexOf("."))
        Catch ex As Exception
            Return sFilename
        End Try
        Return sName
    End Function

    Public Function ExportSessionData(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal strxmlsessiondata As String) As String Implements LMSServiceAdapter.ILMSServiceAdapter.ExportSessionData
        Try
            Dim result As String = ""
            host = lmsType.LMSUrl
            ' The session data is sent as the request body unchanged.
            result = LMSRestRequester.RequestApi.Instance.Request(LMSRestRequester.RequestApi.ConstructUri(host, POST_ADD_GRADES_PATH, Nothing), "POST", strxmlsessiondata, 300000)
            ' Returns "0" when the reply's status code is 200; any other code is logged as a
            ' warning and execution falls through to return "1", while a reply without a status
            ' object throws into the generic export exception.
            If JsonConvert.DeserializeObject(Of StatusResponse)(result).status.statusCode = 200 Then
                Return 0
            Else
                TTLog.LogMessage(TTLog.LogEventType.Warning, "ExportSessionData returned error", result)
            End If
        Catch e As WebException
            ' Only connection failures get the message that names the product and the LMS.
            Throw New ELLEREN.LMSException(Language.DisplayString(My.Resources.Localization.LMSServices_UnableConnectExport, My.Application.Info.ProductName, "Blackboard"), e, LMSException.Type.LMSGeneral)
        Catch e As Exception
            Throw New ELLEREN.LMSException(My.Resources.Localization.LMSServices_UnableToExport, e, LMSException.Type.LMSGeneral)
        End Try

        Return 1
    End Function

    ''' <summary>
    ''' Requests the login endpoint without a token and stores ssoAuthUrl for SSOLoginPage and
    ''' SSOAuthenticatedPage; on success the return value is Nothing, and failures throw.
    ''' </summary>
    Public Function GetLDAPData(ByVal lmsType As LMSDescriptor.LMSDescriptor) As System.Collections.Hashtable Implements LMSServiceAdapter.ILMSServiceAdapter.GetLDAPData
        host = lmsType.LMSUrl
        Dim httpData As String = ""

        Try
            httpData = LMSRestRequester.RequestApi.Instance.Request(LMSRestRequester.RequestApi.ConstructUri(host, GET_AUTHORIZATION_PATH, Nothing), "GET", Nothing, 10000)

            ' The raw reply is written to the log at error level on every call that gets a reply.
            Global.Turning.Repository.TTLog.LogMessage(TTLog.LogEventType.ErrorType, "Authentication Data", httpData)

            'deserialize data
            Dim authenticationInfo As GetDefaultSSOAuthenticationPageResponse = JsonConvert.DeserializeObject(Of GetDefaultSSOAuthenticationPageResponse)(httpData)

            ' If the reply has no ssoAuthUrl, the page becomes Nothing.
            _authorizationPage = authenticationInfo.ssoAuthUrl
        Catch e As WebException
            'the server could not be reached 
            MsgBox(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            ' Unlike the other methods, a message box appears before the throw, so this call needs
            ' a context where UI can be shown.
            Throw New ELLEREN.LMSException(My.Resources.Localization.LMSServices_UnableConnect, e, LMSException.Type.LMSGeneral)
        Catch e As Exception
            'there was a problem during the transaction
            MsgBox(My.Resources.Localization.LMSServices_UnableGetCourses, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            ' inform user
            Throw New ELLEREN.LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, e, LMSException.Type.LMSGeneral)
        End Try
        Return Nothing
    End Function
End Class

''' <summary>
''' Status envelope inherited by every reply type below; ExportSessionData reads status.statusCode
''' directly, and the fields bind to JSON properties of the same names.
''' </summary>
Friend Class StatusResponse
    Public Class StatusModel
        Public statusCode As String
        Public statusValue As String
        Public message As String
    End Class

    Public status As StatusModel
End Class

''' <summary>
''' Reply of the course endpoint; ProcessCourse filters each entry by role.
''' </summary>
Friend Class GetCourseListResponse
    Inherits StatusResponse

    Public Class CourseInnerModel
        Public courseId As String
        Public courseName As String
        Public courseBatchId As String
        Public role As String
    End Class

    Public courses As List(Of CourseInnerModel)
End Class

''' <summary>
''' Reply of the login endpoint; ssoAuthUrl becomes the SSO page.
''' </summary>
Friend Class GetDefaultSSOAuthenticationPageResponse
    Inherits StatusResponse

    Public ssoAuthUrl As String
End Class

''' <summary>
''' Reply of the institute endpoint; each institutes entry yields one LMSInstitution.
''' </summary>
Friend Class GetInstitutionListResponse
    Inherits StatusResponse

    Public Class InstitutionInnerModel
        Public instituteId As String
        Public instituteName As String
        Public instituteDesc As String
    End Class

    Public institutes As List(Of InstitutionInnerModel)
End Class

''' <summary>
''' Courses nest their participants, and getParticipantList reads only courses(0).participants.
''' </summary>
Friend Class GetParticipantListResponse
    Inherits StatusResponse

    Public Class CourseModel
        Public courseId As String
        Public courseName As String
        Public courseBatchId As String
        Public role As String
        Public participants As List(Of ParticipantModel)
    End Class

    Public Class ParticipantModel
        Public userId As String
        Public batchUserId As String
        Public firstName As String
        Public lastName As String
        ''' <summary>
        ''' Text flag rather than Boolean, compared case-insensitively with "FALSE".
        ''' </summary>
        Public isInstructor As String
        Public emailAddress As String
        Public role As String
    End Class

    Public courses As List(Of CourseModel)
End Class
