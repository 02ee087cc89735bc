' Connects the application to a Canvas registration SOAP service through the ILMSServiceAdapter
' contract, turning the XML strings the service returns into institutions, courses, a participant
' list, an export status and a table of authorization details. Each public operation first copies
' the descriptor's LMSUrl into the shared host field and then calls getCanvasService, which reuses
' one Canvas proxy and points it at host plus the service path, so host must be set before every
' proxy call. Credentials travel as the descriptor's Password and UserName arguments on each call
' instead of through a login step. Failures of the service calls are rethrown as LMSException with
' a localized message, except in GetLDAPData, which reports every outcome as a code in its
' returned table.
Imports System.Net
Imports Newtonsoft.Json.Linq
Imports System.Xml.Linq
Imports ELLEREN.Helper
Imports ELLEREN.LMS.API
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.VisualBasic.Strings
Imports System.Runtime.InteropServices

Imports System.Xml
Imports ELLEREN.LMSServiceAdapter
Imports ELLEREN.LMSDescriptor
Imports ELLEREN.LMS.Services.Canvas
Imports ELLEREN.LMS.Services

Namespace LMS.Services.Canvas

Public Class CanvasServiceAdapter
    Implements ILMSServiceAdapter
    Dim help As New ELLEREN.Helper.LMSHelper()
    ''' <summary>
    ''' Base address shared by all operations: each public method overwrites it from its descriptor,
    ''' and getCanvasService reads it to build the proxy URL.
    ''' </summary>
    Dim host As String = ""

    ''' <summary>
    ''' Created on first use by getCanvasService and reused afterwards, with only its Url reassigned
    ''' on each call.
    ''' </summary>
    Private _Service As Canvas         'main LMS communication
    Private _ParticipantListName As String = ""
    Private _ParticipantListPath As String = ""
    Private _ParticipantListCreationDate As DateTime

    Public ReadOnly Property UseSSOLogin As Boolean Implements ILMSServiceAdapter.UseSSOLogin
        Get
            ' Returns False; the SSO page properties and SetUserToken below throw
            ' NotImplementedException if they are called.
            Return False
        End Get
    End Property

    Public ReadOnly Property UseJsonData As Boolean Implements ILMSServiceAdapter.UseJsonData
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SSOLoginPage As String Implements ILMSServiceAdapter.SSOLoginPage
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SSOAuthenticatedPage As String Implements ILMSServiceAdapter.SSOAuthenticatedPage
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Function SetUserToken(token As String) As Boolean Implements ILMSServiceAdapter.SetUserToken
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Does nothing, so no cookie is passed to the proxy.
    ''' </summary>
    Public Sub AddCookie(cookie As Cookie) Implements ILMSServiceAdapter.AddCookie

    End Sub

    Public ReadOnly Property UseLorviLorRegistration As Boolean Implements ILMSServiceAdapter.UseLorviLorRegistration
        Get
            Return True
        End Get
    End Property

    Public Function login(ByVal lmsType As ELLEREN.LMSDescriptor.LMSDescriptor) As Boolean Implements ILMSServiceAdapter.login
        Return False    'There is no login for canvas
    End Function

    ''' <summary>
    ''' Gets the list of institutions
    ''' </summary>
    Public Function getInstitutions(lmsType As LMSDescriptor.LMSDescriptor) As List(Of API.ILMSInstitution) Implements ILMSServiceAdapter.getInstitutions
        Dim _institutions As New List(Of API.ILMSInstitution)
        host = lmsType.LMSUrl

        Dim institutionstring As String = ""
        ' Setting XmlResolver to Nothing stops the parser from fetching external DTDs or entities
        ' referenced by the reply.
        Dim xmlreturn As New XmlDocument With {.XmlResolver = Nothing}
        Dim attr As XmlElement
        Dim singleinstance As XmlNodeList
        Dim institutionname As String, institutionid As String

        Try
            ' Only the descriptor's Password is sent, and the service answers with an XML string.
            institutionstring = getCanvasService().getInstitutionList(lmsType.Password)
            xmlreturn.LoadXml(institutionstring)

            ' Each institute element is read by position: child 0 is the id and child 1 the name.
            ' If the service reorders them, the values swap; if there are fewer than two children,
            ' the read fails and the generic Catch below reports it.
            singleinstance = xmlreturn.SelectNodes("/canvas/response/responsedata/institutions/institute")
            For Each attr In singleinstance
                institutionid = attr.ChildNodes(0).InnerText
                institutionname = attr.ChildNodes(1).InnerText
                Dim institution = New LMSInstitution(institutionid, institutionname)
                _institutions.Add(institution)
            Next

        Catch ex As Net.WebException
            ' Take note, many Exchange users will see this error running the Installer, or via Assessment Manager
            ' This is a known bug with the way Exchange works with SSL and WSE
            ' The Foreign Certificate Trust Chain Could Not be Established. 

            'Many people using oracle's java-based SSL also have problems since it is somewhat conservative when trusting certificates.
            'When using java it may be necessary to register your ssl certificate/fingerprint through your java installation.
            'We have seen certain java-based services fail to accept ssl fingerprints that are generated/signed by certain certificate authorities.

            Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, ex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            ' Chooses the user message by matching text in the exception. A property-file error
            ' gets the Blackboard properties message filled with the product name, a
            ' loader-constraint error gets its own message, and anything else keeps the generic
            ' connect failure.
            Dim message = My.Resources.Localization.LMSServices_UnableConnect
            If ex.Message.Contains("Property file could not be loaded") Then
                message = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Blackboard", My.Application.Info.ProductName)
            ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                message = My.Resources.Localization.LMSServices_BBLoaderConstraints
            End If
            Throw New LMSException(message, ex, LMSException.Type.LMSGeneral)
        End Try

        Return _institutions
    End Function

    Public Function GetCourse(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal institutionid As String) As List(Of ILMSCourse) Implements ILMSServiceAdapter.GetCourse
        host = lmsType.LMSUrl

        Dim _courses As New List(Of ILMSCourse)

        Dim userstring As String = ""
        Dim xmlreturn As New XmlDocument With {.XmlResolver = Nothing}
        Dim attr As XmlElement
        Dim singlecourse As XmlNodeList
        Dim userid As String, coursename As String

        Try
            ' Sends Password and UserName; the reply lists the user's courses, with child elements
            ' read by position below.
            userstring = getCanvasService().getCourseList(lmsType.Password, lmsType.UserName)

            xmlreturn.LoadXml(userstring)

            singlecourse = xmlreturn.SelectNodes("/canvas/responsedata/courses/course")

            For Each attr In singlecourse
                userid = attr.ChildNodes(0).InnerText
                coursename = attr.ChildNodes(1).InnerText

                ' Child 0 is the id, 1 the name, 2 a flag and 3 a role, both compared
                ' case-insensitively. Example: role Student with flag true is kept, and role
                ' Student with flag false is skipped. VB's Or evaluates both sides, so every
                ' course element needs four children or the read fails into the generic Catch.
                If UCase(attr.ChildNodes(3).InnerText) = "INSTRUCTOR" Or UCase(attr.ChildNodes(2).InnerText) = "TRUE" Then
                    Dim course = New LMSCourse(userid, coursename)
                    _courses.Add(course)
                End If

            Next

        Catch ex As Net.WebException
            ' Take note, many Exchange users will see this error running the Installer, or via Assessment Manager
            ' This is a known bug with the way Exchange works with SSL and WSE
            ' The Foreign Certificate Trust Chain Could Not be Established. 
            MsgBox(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            ' The critical message box above has already been shown by the time this is thrown, so
            ' the user sees the error even if the caller also reports the LMSException.
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, ex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            MsgBox(My.Resources.Localization.LMSServices_UnableGetCourses, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, ex, LMSException.Type.LMSGeneral)
        End Try

        Return _courses
    End Function

    Public Function getParticipantList(ByVal lmsType As LMSDescriptor.LMSDescriptor, institutionid As String, courseid As String, coursename As String) As TTParticipantList Implements ILMSServiceAdapter.getParticipantList
        host = lmsType.LMSUrl

        Dim strxmlusersstring As String
        Dim participantregisters As String()
        Dim lintparticipantregister As Integer = 0

        Try
            ' Only the service call is inside the Try. The XML parsing and attribute reads below
            ' run outside it, so malformed XML or a missing attribute escapes as its own exception
            ' rather than as an LMSException.
            strxmlusersstring = getCanvasService().getParticipantList(lmsType.Password, lmsType.UserName, courseid)
        Catch ex As WebException
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
        End Try

        Dim xmlreturn As New XmlDocument With {.XmlResolver = Nothing}
        xmlreturn.LoadXml(strxmlusersstring)
        Dim singleuser As XmlNodeList
        singleuser = xmlreturn.SelectNodes("/canvas/responsedata/participants/participant")

        Dim attrListData As XmlElement
        Dim username As String, lastname As String, firstname As String

        Dim _participantList As TTParticipantList
        _participantList = New TTParticipantList()

        Dim _participant As TTParticipant

        ' The list is named after the course and tagged with the course id as LMSSource; the
        ' creation and modified dates are both the current time.
        _participantList.Name = coursename
        _participantList.LMSSource = courseid
        _participantList.CreationDate = Now
        _participantList.ModifiedDate = Now
        ' These headers name the columns that each participant fills through FirstName, LastName
        ' and LmsId below.
        _participantList.AddHeader("firstname")
        _participantList.AddHeader("lastname")
        _participantList.AddHeader("lmsid")

        For Each attrListData In singleuser
            ' Only participants whose first child has roletype PARTNER_STUDENT, in any case, are
            ' added. Names, role and device ids come from that first child's attributes, while the
            ' LMS id comes from the participant element's own userid attribute.
            If UCase(attrListData.FirstChild.Attributes("roletype").Value) = "PARTNER_STUDENT" Then
                firstname = attrListData.FirstChild.Attributes("firstname").Value
                lastname = attrListData.FirstChild.Attributes("lastname").Value
                Dim deviceId = attrListData.FirstChild.Attributes("deviceId").Value
                username = attrListData.Attributes("userid").Value
                _participant = _participantList.AddParticipant
                _participant.FirstName = firstname
                _participant.LastName = lastname
                _participant.LmsId = username
                ' deviceId holds comma-separated ids, and at most the first ten are registered.
                ' Example: "a,b,c" registers three ids, while twelve ids register only the first
                ' ten. An empty deviceId splits into one empty string, which is still passed to
                ' Register.
                participantregisters = Split(deviceId, ",")
                'fix Buzz Id update
                lintparticipantregister = participantregisters.Count
                If lintparticipantregister > 10 Then lintparticipantregister = 10

                For x As Integer = 0 To lintparticipantregister - 1
                    _participant.Register(participantregisters(x))
                Next
            End If
        Next

        Return _participantList
    End Function

    Public Function ExportSessionData(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal strxmlsessiondata As String) As String Implements ILMSServiceAdapter.ExportSessionData
        Dim strResponse As String = ""
        Dim lintReturnCode As String = ""

        'please note that this is only supported in canvas-enterprise
        Try

            Dim strHost As String
            ' The URL is built from this descriptor's LMSUrl.
            host = lmsType.LMSUrl
            strHost = getCanvasService.Url

            Dim exportResult As String = ""

            ' attempting to export based on grade information from LMS
            exportResult = getCanvasService.exportGrade(lmsType.Password, strxmlsessiondata, lmsType.UserName)

            ' A Nothing reply returns False, which the String return type turns into the text
            ' "False".
            If exportResult Is Nothing Then
                Return False
            End If

            Dim xmlreturn As New XmlDocument With {.XmlResolver = Nothing}
            xmlreturn.LoadXml(exportResult)

            ' The status element decides the outcome. A missing element, or any value other than
            ' SUCCESS or FAIL, gives ExportStatus.Exceptional; SUCCESS gives ExportStatus.Success.
            ' Both are converted to the String return type.
            Dim responseNode As XmlElement = xmlreturn.SelectSingleNode("/canvas/response/status")

            If responseNode IsNot Nothing Then strResponse = responseNode.InnerText

            If responseNode Is Nothing Then
                Return Lorvonia.TTSessionLibrary.ExportStatus.Exceptional
            Else
                If UCase(strResponse) = "SUCCESS" Then
                    Return Lorvonia.TTSessionLibrary.ExportStatus.Success
                ElseIf UCase(strResponse) = "FAIL" Then
                    ' On FAIL, the service's error code text is returned unchanged, and an empty
                    ' code falls back to Exceptional. A missing errorcode element makes the
                    ' InnerText read throw, and the generic Catch turns that into the export
                    ' LMSException.
                    Dim errorNode As XmlElement
                    errorNode = xmlreturn.SelectSingleNode("/canvas/response/responsedata/error/errorcode")
                    lintReturnCode = errorNode.InnerText

                    If String.IsNullOrEmpty(lintReturnCode) Then
                        Return Lorvonia.TTSessionLibrary.ExportStatus.Exceptional
                    Else
                        Return lintReturnCode
                    End If
                Else
                    Return Lorvonia.TTSessionLibrary.ExportStatus.Exceptional
                End If
            End If

        Catch ex As WebException
            ' Connection failures get a message naming the product and Canvas; every other error,
            ' XML parse errors included, gets the generic export failure message.
            Throw New LMSException(Language.DisplayString(My.Resources.Localization.LMSServices_UnableConnectExport, My.Application.Info.ProductName, "Canvas"), ex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToExport, ex, LMSException.Type.LMSGeneral)
        End Try
    End Function

    Private Function getCanvasService() As Canvas
        ' Appended to host unless host already ends with the endpoint name, so the descriptor's
        ' LMSUrl may hold either the server root or the full endpoint address.
        Dim servicePath As String = "/CanvasRegistrationSystem/services/canvasSync.canvasSyncHttpSoap11Endpoint/"

        'if host contains the full service path do not append anything.
        If Not host Is Nothing AndAlso host.EndsWith("canvasSyncHttpSoap11Endpoint/") Then
            servicePath = ""
        End If

        ' The proxy is built once and then only retargeted, so a changed LMSUrl between calls
        ' takes effect by resetting Url rather than by creating a new proxy.
        If _Service Is Nothing Then
            _Service = New Canvas(host + servicePath)
        Else
            _Service.Url = host + servicePath
        End If

        Return _Service
    End Function

    Public Function GetLDAPData(ByVal lmsType As LMSDescriptor.LMSDescriptor) As Hashtable Implements ILMSServiceAdapter.GetLDAPData
        ' The returned table always has a "values" key. It is Y when all details are present, C
        ' when the reply lacks any detail element, N when there is no reply or a non-network error
        ' occurs, and F on a network error.
        Dim values = New Hashtable

        Try

            host = lmsType.LMSUrl
            ' getAuthorizationDetails takes no arguments, so the only thing used from the
            ' descriptor here is its LMSUrl.
            Dim strResponse As getAuthorizationDetailsResponse = getCanvasService.getAuthorizationDetails

            ' bError starts True and any missing element sets it False, so it is True only when
            ' all ten elements exist.
            Dim bError As Boolean = True

            If Not strResponse Is Nothing Then
                Dim strxmlusersstring = strResponse.Return

                Dim xmlreturn As New XmlDocument With {.XmlResolver = Nothing}
                xmlreturn.LoadXml(strxmlusersstring)

                Dim typeNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/type")
                Dim authtypeNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/authtype")
                Dim tokenurlNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/tokenurl")
                Dim clientidNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/clientid")
                Dim clientsecretNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/clientsecret")
                Dim responsetypeNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/responsetype")
                Dim redirecturiNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/redirecturi")
                Dim homepagekeyNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/homepagekey")
                Dim urlkeyNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/urlkey")
                Dim apiuriNode As XmlElement = xmlreturn.SelectSingleNode("/authenticationinfo/apiuri")

                If IsNothing(typeNode) Then
                    bError = False
                End If

                If IsNothing(authtypeNode) Then
                    bError = False
                End If

                If IsNothing(tokenurlNode) Then
                    bError = False
                End If

                If IsNothing(clientidNode) Then
                    bError = False
                End If

                If IsNothing(clientsecretNode) Then
                    bError = False
                End If

                If IsNothing(responsetypeNode) Then
                    bError = False
                End If

                If IsNothing(redirecturiNode) Then
                    bError = False
                End If

                If IsNothing(homepagekeyNode) Then
                    bError = False
                End If

                If IsNothing(urlkeyNode) Then
                    bError = False
                End If

                If IsNothing(apiuriNode) Then
                    bError = False
                End If


                If bError Then
                    values.Add("values", "Y")
                    values.Add("type", typeNode.InnerText)
                    values.Add("authtype", authtypeNode.InnerText)
                    values.Add("tokenurl", tokenurlNode.InnerText)
                    values.Add("clientid", clientidNode.InnerText)
                    values.Add("clientsecret", clientsecretNode.InnerText)
                    values.Add("responsetype", responsetypeNode.InnerText)
                    values.Add("redirecturi", redirecturiNode.InnerText)
                    ' The homepagekey element is stored under the key matchingurl rather than
                    ' under its element name.
                    values.Add("matchingurl", homepagekeyNode.InnerText)
                    values.Add("urlkey", urlkeyNode.InnerText)
                    values.Add("apiuri", apiuriNode.InnerText)
                Else
                    values.Add("values", "C")
                End If
            Else
                values.Add("values", "N")
            End If
        Catch wex As Net.WebException
            values.Add("values", "F")
        Catch ex As Exception
            values.Add("values", "N")
        End Try

        Return values

    End Function

End Class

End Namespace
