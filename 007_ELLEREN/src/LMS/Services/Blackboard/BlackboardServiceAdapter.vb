' Implements ILMSServiceAdapter by forwarding LMS operations to one cached BlackBoardWebService
' client and parsing the XML text it returns. Each operation that calls the service first copies
' lmsType.LMSUrl into the shared host field. It then goes through getBlackboardService, which
' builds the endpoint from host, so host has to be set before that helper runs. Replies are read
' with XPath under a DraleZa_BB root (ExportedData for exports) and turned into institution,
' course or participant objects. Call failures are wrapped in LMSException with localized text.
' The SSO members report no SSO use and throw NotImplementedException, while SaveIntoRepository
' writes an imported participant list out as a course file.
Imports ELLEREN.LMSServiceAdapter
Imports ELLEREN.Helper
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports System.Xml

Namespace LMS.Services.Blackboard

''' <summary>
''' Provides a Blackboard specific implementation for <see cref="ILMSServiceAdapter"></see>
''' </summary>
''' <remarks></remarks>
Public Class BlackboardServiceAdapter
    Implements ILMSServiceAdapter

    Private help As New LMSHelper
    ''' <summary>
    ''' login, getInstitutions, GetCourse, getParticipantList and ExportSessionData set this from
    ''' lmsType.LMSUrl.
    ''' </summary>
    Private host As String = ""
    ''' <summary>
    ''' Created lazily by getBlackboardService and retargeted on each later call, so one adapter
    ''' instance talks to a single endpoint at a time.
    ''' </summary>
    Private bbService As BlackBoardWebService


    ''' <summary>
    ''' Provides Namess of the participant list imported from Blackboard
    ''' </summary>
    ''' <remarks></remarks>

    Private _ParticipantListName As String = ""

    ''' <summary>
    '''  Provides participant list path
    ''' </summary>
    ''' <remarks></remarks>
    Private _ParticipantListPath As String = ""
    ''' <summary>
    ''' Provides participant list Creation Date
    ''' </summary>
    ''' <remarks></remarks>
    Private _ParticipantListCreationDate As DateTime

    'Use TA to for login and instituion list
    Public ReadOnly Property UseSSOLogin As Boolean Implements ILMSServiceAdapter.UseSSOLogin
        Get
            ' Reports False, matching the SSO members below that throw NotImplementedException.
            Return False
        End Get
    End Property

    Public ReadOnly Property UseJsonData As Boolean Implements ILMSServiceAdapter.UseJsonData
        Get
            ' Reports False; every reply this class handles is parsed as XML text.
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
    ''' Ignores the cookie; the service calls here take credentials as arguments instead.
    ''' </summary>
    Public Sub AddCookie(cookie As Net.Cookie) Implements ILMSServiceAdapter.AddCookie
    End Sub

    Public ReadOnly Property UseLorviLorRegistration As Boolean Implements ILMSServiceAdapter.UseLorviLorRegistration
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the reply has /DraleZa_BB/ValidUser with text exactly "true". A
    ''' Nothing reply or a missing node gives False. Any failure of the call becomes an LMSException
    ''' of type LMSLoginError.
    ''' </summary>
    Public Function login(ByVal lmsType As LMSDescriptor.LMSDescriptor) As Boolean Implements ILMSServiceAdapter.login

        ' Must run before getBlackboardService, which reads host to build the endpoint URL.
        host = lmsType.LMSUrl

        Dim user = lmsType.UserName
        Dim pass = lmsType.Password
        Dim returnData As String = Nothing

        Try
            ' With no network, a plain Exception is thrown whose message the Catch below matches,
            ' so it maps to the UnableConnect text instead of the generic login failure.
            If (System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable) Then
                returnData = getBlackboardService.validateUser(host, "", user, pass)
            Else
                Throw New Exception("Internet not available")
            End If

        Catch ex As Exception

            Dim msg As String

            ' Substring tests on ex.Message, first match wins, and unrecognized text falls through
            ' to LOGIN_FAILED. For example, "The remote name could not be resolved: 'x'" hits the
            ' fourth branch.
            If ex.Message.Contains("Internet not available") Then
                msg = My.Resources.Localization.LMSServices_UnableConnect

            ElseIf ex.Message.Contains("Invalid URI") Then
                msg = My.Resources.Localization.LOGIN_FAILED

            ElseIf ex.Message.Contains("HTTP status 404") Then
                msg = My.Resources.Localization.LOGIN_FAILED

            ElseIf ex.Message.Contains("remote name could not be resolved") Then
                msg = My.Resources.Localization.LOGIN_FAILED

            ElseIf ex.Message.Contains("Property file could not be loaded") Then
                ' Fills the localized template with the LMS name and the application's product
                ' name.
                msg = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Blackboard", My.Application.Info.ProductName)

            ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                msg = My.Resources.Localization.LMSServices_BBLoaderConstraints

            Else
                msg = My.Resources.Localization.LOGIN_FAILED
            End If

            ' The original exception is kept as the inner exception so its details are not lost.
            Throw New LMSException(msg, ex, LMSException.Type.LMSLoginError)
        End Try

        ' A Nothing reply counts as a failed login, not an error.
        If returnData Is Nothing Then
            Return False
        End If

        Dim loginXml = New XmlDocument()
        ' This parse sits outside the Try, so a malformed reply surfaces as an XmlException rather
        ' than an LMSException.
        loginXml.LoadXml(returnData)
        Dim validUserElement = CType(loginXml.SelectSingleNode("/DraleZa_BB/ValidUser"), XmlElement)

        If validUserElement Is Nothing Then
            Return False
        ElseIf validUserElement.InnerText = "true" Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds the endpoint from host. With host H the Url is H +
    ''' "/webapps/bb32-Blackboard-DraleZa-bb_bb60/services/bbtp_v3_2". A host that already ends
    ''' in "services/bbtp_v3_2" is used as is. A trailing slash on H gives a double slash.
    ''' </summary>
    Private Function getBlackboardService() As BlackBoardWebService

        Dim urlExtension = "/webapps/bb32-Blackboard-DraleZa-bb_bb60/services/bbtp_v3_2"

        ' EndsWith here is case-sensitive, so a host ending in "Services/BBTP_v3_2" still gets the
        ' extension appended.
        If (host IsNot Nothing AndAlso host.EndsWith("services/bbtp_v3_2")) Then
            urlExtension = ""
        End If

        ' Only the first call constructs the client; later calls change Url alone, so settings on
        ' the existing instance carry over.
        If (bbService Is Nothing) Then
            bbService = New BlackBoardWebService(host + urlExtension)
        Else
            bbService.Url = host + urlExtension
        End If

        Return bbService
    End Function

    Public Function getInstitutions(ByVal lmsType As LMSDescriptor.LMSDescriptor) As System.Collections.Generic.List(Of API.ILMSInstitution) Implements ILMSServiceAdapter.getInstitutions

        Dim institutions = New List(Of API.ILMSInstitution)()

        host = lmsType.LMSUrl
        Dim returnXml = ""
        Dim instXml = New XmlDocument()

        Try
            ' Unlike login, parsing happens inside the Try, so a malformed reply also becomes an
            ' LMSException.
            returnXml = getBlackboardService.getInstitutionsList(host)
            instXml.LoadXml(returnXml)

            Dim listInsNodes As XmlNodeList = instXml.SelectNodes("/DraleZa_BB/BB_Institutions/Institution")
            For Each instNode As Xml.XmlElement In listInsNodes
                ' Each Institution element's text is used as both id and name. Repeated names give
                ' repeated entries, and no matching nodes give an empty list.
                Dim sName = instNode.InnerText
                Dim institution As New API.LMSInstitution(sName, sName)
                institutions.Add(institution)
            Next

        Catch wex As Net.WebException
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, wex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            ' Defaults to UnableConnect, and only the two recognized messages replace that text.
            Dim msg = My.Resources.Localization.LMSServices_UnableConnect
            If ex.Message.Contains("Property file could not be loaded") Then
                msg = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Blackboard", My.Application.Info.ProductName)
            ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                msg = My.Resources.Localization.LMSServices_BBLoaderConstraints
            End If
            Throw New LMSException(msg, ex, LMSException.Type.LMSGeneral)
        End Try

        Return institutions
    End Function

    Public Function GetCourse(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal institutionid As String) As System.Collections.Generic.List(Of ILMSCourse) Implements ILMSServiceAdapter.GetCourse

        host = lmsType.LMSUrl

        Dim courses = New List(Of ILMSCourse)()

        Dim returnXml = ""
        Dim courseXml = New XmlDocument()

        Try
            returnXml = getBlackboardService.getCourseList(host, institutionid, lmsType.UserName)
            courseXml.LoadXml(returnXml)

            Dim listInsNodes As XmlNodeList = courseXml.SelectNodes("/DraleZa_BB/BB_Courses/Course")

            For Each courseNode As Xml.XmlElement In listInsNodes
                ' GetAttribute returns an empty string when batch_uid is missing, so such a course
                ' gets an empty id.
                Dim courseid As String = courseNode.GetAttribute("batch_uid")
                Dim coursename As String = courseNode.InnerText

                ' A course is kept only when both attributes exist and either role is INSTRUCTOR
                ' or act_as_instructor is TRUE, ignoring case. For example, role="Student" with
                ' act_as_instructor="true" is kept, but role="instructor" with no
                ' act_as_instructor is dropped.
                If (courseNode.HasAttribute("role") And courseNode.HasAttribute("act_as_instructor")) Then
                    If (UCase(courseNode.GetAttribute("role")) = "INSTRUCTOR" Or UCase(courseNode.GetAttribute("act_as_instructor")) = "TRUE") Then
                        ': Adding Courseid in the course Name like " courseid - coursename", as same coursename in multiple course /multiple Institution
                        Dim course = New API.LMSCourse(courseid, String.Concat(courseid, " - ", coursename))
                        courses.Add(course)
                    End If
                End If
            Next

        Catch wex As Net.WebException
            ' A modal message box is shown before the exception is thrown, so the call blocks
            ' until the user dismisses it.
            MsgBox(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, wex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            MsgBox(My.Resources.Localization.LMSServices_UnableGetCourses, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, ex, LMSException.Type.LMSGeneral)
        End Try

        Return courses
    End Function

    Public Function getParticipantList(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal institutionid As String, ByVal courseid As String, ByVal coursename As String) As TTParticipantList Implements ILMSServiceAdapter.getParticipantList

        host = lmsType.LMSUrl

        ' The service takes an array of course ids; this passes a one-element array.
        Dim courses() As String = New String() {courseid}

        Dim returnXml As String
        ' Only the service call is guarded. The parse and node reads below can throw XmlException
        ' or NullReferenceException unwrapped.
        Try
            returnXml = getBlackboardService.importParticipantListExt(host, institutionid, lmsType.UserName, courses)
        Catch wex As Net.WebException
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, wex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
        End Try

        Dim partListXml = New XmlDocument()
        partListXml.LoadXml(returnXml)

        Dim listInsNodes As XmlNodeList = partListXml.SelectNodes("/DraleZa_BB/BB_Users/BB_User")

        ' The list takes the course name, keeps courseid as LMSSource, and gets the same timestamp
        ' for creation and modification.
        Dim partList As New TTParticipantList
        partList.Name = coursename
        partList.LMSSource = courseid
        partList.CreationDate = Now
        partList.ModifiedDate = Now
        ' Header order matches the three values set on each participant below.
        partList.AddHeader("firstname")
        partList.AddHeader("lastname")
        partList.AddHeader("lmsid")

        Dim instId As String
        Dim firstname As String
        Dim lastname As String
        Dim devices As String


        Dim numdevices As Integer = 0
        Dim regdevices As String()

        'Set the LMS Instituion Id
        For Each instNode As Xml.XmlElement In listInsNodes

            ' Users whose act_as_instructor converts to True are skipped. CBool accepts
            ' "true"/"false" text, while a missing BB_Course element or attribute throws.
            If Not CBool(instNode.SelectSingleNode("BB_Course").Attributes("act_as_instructor").Value) Then
                firstname = instNode.SelectSingleNode("First_Name").InnerText
                lastname = instNode.SelectSingleNode("Last_Name").InnerText
                devices = instNode.SelectSingleNode("Device_Id").InnerText
                instId = instNode.SelectSingleNode("BB_User_Id").InnerText

                Dim newParticipant As TTParticipant = partList.AddParticipant
                newParticipant.FirstName = firstname
                newParticipant.LastName = lastname
                newParticipant.LmsId = instId
                ' Entries are split on commas without trimming, so "A1, B2" registers "A1" and "
                ' B2". An empty Device_Id still yields one empty entry.
                regdevices = Split(devices, ",")
                numdevices = regdevices.Count
                ' Caps registrations at ten: a list of 12 ids registers only the first 10.
                If (numdevices > 10) Then
                    numdevices = 10
                End If
                For d As Integer = 0 To numdevices - 1
                    newParticipant.Register(regdevices(d))
                Next
            End If

        Next

        Return partList
    End Function

    Public Function SaveIntoRepository(ByVal objPartList As TTParticipantList) As Object
        ' Creating Course and Saving participant list ' to make ttl  compatible with TWA
        Try

            Dim objcourse As New TTCourse
            ' Builds the course from the list; LMSSource, which getParticipantList sets to the
            ' course id, is then passed as both LMS identifiers.
            objcourse = Repository.CreateCourse(objPartList, False)
            objcourse.UpdateLMSInfo(objPartList.LMSSource, objPartList.LMSSource, objPartList.LmsUrl)
            objcourse.SaveFile()
            ' Returns True or False as Object. Failures are logged and not rethrown, so callers
            ' must check the value.
            Return True
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorType, "SaveIntoRepository ERROR", ex.ToString())
            Return False
        End Try
    End Function

    Private Function GetPListNameFromFilename(ByVal sFilename As String) As String
        Dim strReturnName As String = sFilename
        Try
            ' Keeps the text after the last backslash and then drops everything from the last dot.
            ' For example, "C:\lists\Bio 101.tpl" becomes "Bio 101".
            strReturnName = strReturnName.Substring(strReturnName.LastIndexOf("\") + 1)
            strReturnName = strReturnName.Remove(strReturnName.LastIndexOf("."))
        Catch
            ' With no dot, Remove(-1) throws, and the original string, path included, is returned
            ' unchanged.
            Return sFilename
        End Try
        Return strReturnName
    End Function

    Public Function ExportSessionData(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal strxmlsessiondata As String) As String Implements ILMSServiceAdapter.ExportSessionData
        Dim errorcode As String = ""
        Dim resData As String = ""

        ' exportGradesExt takes no host argument, but getBlackboardService still needs host to
        ' build the endpoint.
        host = lmsType.LMSUrl

        Try

            resData = getBlackboardService.exportGradesExt(lmsType.UserName, lmsType.Password, strxmlsessiondata)
            ' Returns False, which the String return type turns into the text "False".
            If resData Is Nothing Then
                Return False
            End If

            Dim doc As XmlDocument = New XmlDocument()
            doc.LoadXml(resData)
            Dim errorNode As XmlElement = (CType(doc.SelectSingleNode("/ExportedData/error"), Xml.XmlElement))

            If errorNode IsNot Nothing Then
                ' Reads the first attribute whatever its name. An error element with no attributes
                ' gives Nothing here and the next access throws, ending as UnableToExport.
                errorcode = errorNode.Attributes.Item(0).Value
            End If

            ' Numeric returns become text: no error element gives "1", code "0" gives "0", and any
            ' other code is returned as is, so <error code="3"/> gives "3".
            If errorNode Is Nothing Then
                Return 1
            ElseIf errorcode <> "0" Then
                Return errorcode
            Else
                Return 0
            End If

        Catch wex As Net.WebException
            Throw New LMSException(Language.DisplayString(My.Resources.Localization.LMSServices_UnableConnectExport, My.Application.Info.ProductName, "Blackboard"), wex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToExport, ex, LMSException.Type.LMSGeneral)
        End Try

    End Function

    Public Function GetLDAPData(ByVal lmsType As LMSDescriptor.LMSDescriptor) As Hashtable Implements ILMSServiceAdapter.GetLDAPData

        ' This adapter supplies no directory data and returns Nothing.
        Return Nothing
    End Function

End Class

End Namespace
