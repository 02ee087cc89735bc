' Connects the application to a Brightspace registration web service and turns its XML replies
' into login results, institution and course lists, participant lists and grade-export results.
' Each public operation first copies the descriptor's LMSUrl into the shared host field and then
' calls getD2LService. That method builds one cached D2LWebService, or re-points it, at that host
' plus a fixed SOAP endpoint path. Replies are parsed with XPath under a d2l root, where a status
' element signals the outcome. Service and parse failures are mostly rethrown as LMSException,
' with a localized message chosen by matching the original exception text. Imported participant
' lists can be written to the local repository through SaveIntoRepository.
Imports System.Net
Imports System.Collections.Generic
Imports System.Xml
Imports System.EventArgs
Imports System.Net.NetworkInformation
Imports Turning
Imports System.IO
Imports ELLEREN.LMS.Services
Imports ELLEREN.LMS.API
Imports ELLEREN.LMSServiceAdapter

Namespace LMS.Services.D2L
Partial Public Class D2LServiceAdapter
    Implements ILMSServiceAdapter

    Dim help As New ELLEREN.Helper.LMSHelper
    ''' <summary>
    ''' Base address of the LMS last used. Every public operation sets it from the descriptor before
    ''' calling getD2LService, which reads it to build the endpoint address.
    ''' </summary>
    Dim host As String = ""
    ''' <summary>
    ''' Created on first use by getD2LService and reused afterwards; only its Url changes between
    ''' calls.
    ''' </summary>
    Private d2lService As D2LWebService


    'Implements the list variables for participant file (not used since the objects are passed instead of files for D2L)
    Private _ParticipantListName As String = ""   'is the name of the courseid_shortname.pl2 file
    Private _ParticipantListPath As String = ""   'is the full path and filename + extension
    Private _ParticipantListCreationDate As Date  'this is used to update the repository file

    ''' <summary>
    ''' Fixed answers to the interface's capability questions: no SSO login, no JSON data, and
    ''' UseLorviLorRegistration returns True.
    ''' </summary>
    Public ReadOnly Property UseSSOLogin() As Boolean Implements ILMSServiceAdapter.UseSSOLogin
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UseJsonData() As Boolean Implements ILMSServiceAdapter.UseJsonData
        Get
            Return False
        End Get
    End Property

    Public Sub AddCookie(cookie As Cookie) Implements ILMSServiceAdapter.AddCookie

    End Sub

    Public ReadOnly Property UseLorviLorRegistration As Boolean Implements ILMSServiceAdapter.UseLorviLorRegistration
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the reply's d2l/response/status text is exactly "success", compared
    ''' case-sensitively. A Nothing reply, a missing status or any other text gives False, while
    ''' failures of the call itself throw LMSException of type LMSLoginError.
    ''' </summary>
    Public Function login(ByVal lmsType As LMSDescriptor.LMSDescriptor) As Boolean Implements ILMSServiceAdapter.login

        Dim loginResult_str As String = Nothing
        host = lmsType.LMSUrl
        Dim username As String = lmsType.UserName
        Dim password As String = lmsType.Password

        Try
            ' Checking network availability first lets an offline machine get the
            ' unable-to-connect message instead of a generic login failure. The thrown text is
            ' matched again in the Catch below.
            If NetworkInterface.GetIsNetworkAvailable Then
                loginResult_str = getD2LService.authenticateUser(username, password)
            Else
                Throw New Exception("Internet not available")
            End If
        Catch ex As Exception
            Dim exString As String
            ' The user message is picked by searching the original exception text, so these
            ' substrings must keep matching what the service or framework reports. Any unmatched
            ' error falls back to LOGIN_FAILED.
            If ex.Message.Contains("Internet not available") Then
                exString = My.Resources.Localization.LMSServices_UnableConnect
            ElseIf ex.Message.Contains("Invalid URI") Then
                exString = My.Resources.Localization.LOGIN_FAILED
            ElseIf ex.Message.Contains("HTTP status 404") Then
                exString = My.Resources.Localization.LOGIN_FAILED
            ElseIf ex.Message.Contains("remote name could not be resolved") Then
                exString = My.Resources.Localization.LOGIN_FAILED
            ElseIf ex.Message.Contains("Property file could not be loaded") Then
                ' Fills the properties-not-set message with the platform name and this product's
                ' name.
                exString = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Brightspace", My.Application.Info.ProductName)
            ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                exString = My.Resources.Localization.LMSServices_BBLoaderConstraints
            Else
                exString = My.Resources.Localization.LOGIN_FAILED
            End If
            Throw New LMSException(exString, ex, LMSException.Type.LMSLoginError)
        End Try

        If loginResult_str Is Nothing Then
            Return False
        End If

        Dim loginResult_doc As New XmlDocument
        ' Parsing happens outside the Try, so malformed XML surfaces as an XmlException rather
        ' than an LMSException.
        loginResult_doc.LoadXml(loginResult_str)

        Dim loginResult_el As XmlElement
        loginResult_el = CType(loginResult_doc.SelectSingleNode("d2l/response/status"), Xml.XmlElement)


        If loginResult_el Is Nothing Then
            Return False
        Else
            If loginResult_el.InnerText = "success" Then
                Return True
            Else
                Return False
            End If
        End If

    End Function


    ''' <summary>
    ''' Each institute element gives its ID from its first child and its name from its second, read
    ''' by position, not by element name. A WebException maps to the connect message; other errors
    ''' get a message matched from their text.
    ''' </summary>
    Function getInstitutions(ByVal lmsType As LMSDescriptor.LMSDescriptor) As List(Of LMS.API.ILMSInstitution) Implements ILMSServiceAdapter.getInstitutions

        Dim institutions As New List(Of LMS.API.ILMSInstitution)
        host = lmsType.LMSUrl
        Dim strXML As String = ""
        Try
            strXML = getD2LService.getInstitutionList(lmsType.UserName, lmsType.Password, lmsType.ChkLDAP)

            Dim xdoc As New Xml.XmlDocument
            xdoc.LoadXml(strXML)

            ' This path includes a response level, unlike the course and participant paths below.
            ' A reply with no matching nodes gives an empty list.
            Dim xnoColl As XmlNodeList = xdoc.SelectNodes("d2l/response/responsedata/institutions/institute")

            For Each xel As XmlElement In xnoColl
                Dim id As String = xel.ChildNodes(0).InnerText
                Dim name As String = xel.ChildNodes(1).InnerText
                Dim inst As New LMS.API.LMSInstitution(id, name)
                institutions.Add(inst)
            Next
        Catch webEx As WebException
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, webEx, LMSException.Type.LMSGeneral)
        Catch xEx As Exception
            Dim exString As String
            If xEx.Message.Contains("Property file could not be loaded") Then
                exString = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Brightspace", My.Application.Info.ProductName)
            ElseIf xEx.Message.Contains("loader constraints violated when linking") Then
                exString = My.Resources.Localization.LMSServices_BBLoaderConstraints
            Else
                exString = My.Resources.Localization.LMSServices_UnableConnect
            End If
            Throw New LMSException(exString, xEx, LMSException.Type.LMSGeneral)
        End Try

        Return institutions
    End Function

    ''' <summary>
    ''' Courses are requested with the credentials alone. The first three children of each course
    ''' element are read by position as ID, name and an enabled flag, and only enabled courses are
    ''' returned.
    ''' </summary>
    Function GetCourse(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal institutionid As String) As List(Of ILMSCourse) Implements ILMSServiceAdapter.GetCourse
        host = lmsType.LMSUrl
        Dim courses As New List(Of ILMSCourse)

        Dim strXML As String = ""
        Try
            strXML = getD2LService.getCourseList(lmsType.UserName, lmsType.Password, lmsType.ChkLDAP)

            Dim xdoc As New Xml.XmlDocument
            xdoc.LoadXml(strXML)

            Dim xnoColl As XmlNodeList = xdoc.SelectNodes("d2l/responsedata/courses/course")

            For Each xel As XmlElement In xnoColl
                Dim courseid As String = xel.ChildNodes(0).InnerText
                Dim coursename As String = xel.ChildNodes(1).InnerText
                ' CBool accepts "True" or "False" in any case, and numeric text, so "1" keeps a
                ' course and "0" drops it. Any other text throws and lands in the UnableGetCourses
                ' branch.
                If CBool(xel.ChildNodes(2).InnerText) Then 'course explicitly enabled
                    Dim course As New LMS.API.LMSCourse(courseid, coursename)
                    courses.Add(course)
                End If
            Next
        Catch webEx As WebException
            ' Unlike the other operations, this one shows a message box itself before rethrowing,
            ' so the user sees the error before the caller handles the LMSException.
            MsgBox(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, webEx, LMSException.Type.LMSGeneral)
        Catch xEx As Exception
            MsgBox(My.Resources.Localization.LMSServices_UnableGetCourses, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, xEx, LMSException.Type.LMSGeneral)

        End Try
        Return courses
    End Function

    ''' <summary>
    ''' Builds a participant list named after the course, with headers firstname, lastname, userid
    ''' and lmsid, and adds one participant per student entry in the reply. Only the web call is
    ''' wrapped, so XML or attribute errors escape without becoming an LMSException.
    ''' </summary>
    Public Function getParticipantList(ByVal lmsType As ELLEREN.LMSDescriptor.LMSDescriptor, ByVal institutionid As String, ByVal courseid As String, ByVal coursename As String) As TTSessionLibrary.TTParticipantList Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.getParticipantList

        Dim xmlString As String

        Dim userid As String = ""
        Dim fname As String = ""
        Dim lname As String = ""

        Dim courses() As String = {courseid}
        Dim devices() As String
        Dim devcount As Integer = 0


        host = lmsType.LMSUrl

        Try
            ' Every failure of the service call, web or otherwise, becomes the same UnableToImport
            ' LMSException.
            xmlString = getD2LService().getParticipantList(lmsType.UserName, lmsType.Password, courseid, lmsType.ChkLDAP)
        Catch ex As WebException
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
        End Try

        Dim xmldoc As New XmlDocument
        'now we have the xmlString, we need to process it to get the record informatoin
        Dim partList As New TTSessionLibrary.TTParticipantList
        partList.Name = coursename
        partList.LMSSource = courseid  'for D2L, don't store course name because it's not unique!
        ' Both dates are set to the moment of import.
        partList.CreationDate = Now()
        partList.ModifiedDate = Now()

        partList.AddHeader("firstname")
        partList.AddHeader("lastname")
        partList.AddHeader("userid")
        partList.AddHeader("lmsid")

        xmldoc.LoadXml(xmlString)
        Dim xnode As XmlNode = xmldoc.SelectSingleNode("/d2l/response/status")

        ' Any status element under d2l/response is treated as a service error, and its inner XML
        ' is carried in the inner exception. A reply with participants has only d2l/responsedata.
        If xnode Is Nothing Then
            Dim xnoColl As XmlNodeList = xmldoc.SelectNodes("/d2l/responsedata/participants/participant")
            If Not xnoColl Is Nothing Then
                Dim xel As XmlElement
                Dim detailsElement As XmlElement
            For Each xel In xnoColl
                ' The role comes from the first child's roletype attribute after upper-casing, so
                ' "Student", "student" or any value containing that word qualifies. Other roles
                ' are skipped.
                If UCase(xel.FirstChild.Attributes("roletype").Value).Contains("STUDENT") Then
                    detailsElement = xel.FirstChild
                    ' The details element must carry firstname, lastname, deviceId and email; a
                    ' missing Username only leaves Userinfo empty.
                    fname = detailsElement.Attributes("firstname").InnerText
                    lname = detailsElement.Attributes("lastname").InnerText
                    Dim devs As String = detailsElement.Attributes("deviceId").InnerText
                    Dim pEmail As String = detailsElement.Attributes("email").Value

                    ' The LMS user ID is read from the participant element itself, not from its
                    ' details child, and becomes LmsId.
                    userid = xel.Attributes("userid").Value
                    Dim userinfo As String
                    If detailsElement.HasAttribute("Username") Then
                        userinfo = detailsElement.Attributes("Username").InnerText
                    Else
                        userinfo = ""
                    End If
                    Dim objPart As TTSessionLibrary.TTParticipant
                    objPart = partList.AddParticipant()

                    objPart.FirstName = fname
                    objPart.LastName = lname

                    objPart.Userinfo = userinfo
                    objPart.LmsId = userid

                    ' deviceId holds a comma-separated list: "A1,B2,C3" registers three devices,
                    ' while a list of 12 registers only the first 10. An empty string still splits
                    ' into one empty entry, and that entry is registered.
                    devices = Split(devs, ",")
                    devcount = devices.Count
                    If devcount > 10 Then
                        devcount = 10
                    End If

                    For i = 0 To devcount - 1
                        objPart.Register(devices(i))
                    Next
                End If
            Next
            Else
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, New Exception("No participants"), LMSException.Type.LMSGeneral)
            End If
        Else
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, New Exception("Failure code of '" & xnode.InnerXml & "'"), LMSException.Type.LMSGeneral)
        End If

        Return partList

    End Function

    ''' <summary>
    ''' Turns the list into a repository course, records its LMS source (passed as both identifiers)
    ''' and URL, then saves the file. Returns True on success; otherwise it logs the exception and
    ''' returns False.
    ''' </summary>
    Public Function SaveIntoRepository(ByVal objPartList As TTSessionLibrary.TTParticipantList)
        Try
            Dim course As New Repository.TTCourse
            course = Repository.Repository.CreateCourse(objPartList, False)

            'update TurningLMSInfo record to set the platform
            course.UpdateLMSInfo(objPartList.LMSSource, objPartList.LMSSource, objPartList.LmsUrl)
            course.SaveFile()
            Return True

        Catch ex As Exception
            Global.Turning.Repository.TTLog.LogMessage(Global.Turning.Repository.TTLog.LogEventType.ErrorType, "SaveIntoRepository ERROR", ex.ToString())
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Strips the folder and extension, so "C:\lists\101_Bio.pl2" gives "101_Bio". With no
    ''' backslash the whole name is kept; with no dot, Remove(-1) throws and the original string is
    ''' returned unchanged.
    ''' </summary>
    Private Function GetPListNameFromFilename(ByVal sFilename As String) As String
        Dim sName As String = sFilename
        Try
            sName = sName.Substring((sName.LastIndexOf("\") + 1))
            sName = sName.Remove((sName.LastIndexOf(".")))
        Catch
            Return sFilename
        End Try

        Return sName
    End Function

    ''' <summary>
    ''' Sends the session XML to exportGrade and maps the reply status. "success" returns 0 and any
    ''' other status 1, while a Nothing reply or a missing status returns False; each value is
    ''' converted to the String return type.
    ''' </summary>
    Public Function ExportSessionData(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal strxmlsessiondata As String) As String Implements ILMSServiceAdapter.ExportSessionData
        Try
            Dim result_str As String = ""
            host = lmsType.LMSUrl

            result_str = getD2LService().exportGrade(lmsType.UserName, lmsType.Password, strxmlsessiondata, lmsType.ChkLDAP)

            If result_str Is Nothing Then
                Return False
            End If

            Dim result_doc As New XmlDocument

            result_doc.LoadXml(result_str)

            Dim result_el As XmlElement
            result_el = CType(result_doc.SelectSingleNode("/d2l/response/status"), Xml.XmlElement)

            If result_el Is Nothing Then
                Return False
            Else
                If result_el.InnerText = "success" Then
                    'If we get to this point, everything was imported.
                    Return 0
                Else
                    Return 1
                End If
            End If
        Catch ex As WebException
            ' Connection failures name both the product and Brightspace in the message; every
            ' other error becomes the generic export failure.
            Throw New LMSException(Language.DisplayString(My.Resources.Localization.LMSServices_UnableConnectExport, My.Application.Info.ProductName, "Brightspace"), ex, LMSException.Type.LMSGeneral)
        Catch ex As Exception
            Throw New LMSException(My.Resources.Localization.LMSServices_UnableToExport, ex, LMSException.Type.LMSGeneral)
        End Try

    End Function

    ''' <summary>
    ''' Appends the SOAP endpoint path to host unless host already ends in it, so both a bare server
    ''' address and a full endpoint address work. For example, host "H" becomes
    ''' "H/registrationsystem/services/d2LSync.d2LSyncHttpSoap11Endpoint/". Because host is read
    ''' here, callers must set it first.
    ''' </summary>
    Private Function getD2LService() As D2LWebService
        Dim fileName As String = "/registrationsystem/services/d2LSync.d2LSyncHttpSoap11Endpoint/"
        If Not host Is Nothing AndAlso host.EndsWith("d2LSync.d2LSyncHttpSoap11Endpoint/") Then
            fileName = ""
        End If

        ' Reuses one proxy instance and re-points its Url on every call, since host may differ
        ' between calls.
        If d2lService Is Nothing Then
            d2lService = New D2LWebService(host & fileName)
        Else
            d2lService.Url = host & fileName
        End If
        Return d2lService
    End Function

    ''' <summary>
    ''' Returns a Hashtable whose "values" key reports the outcome: "Y" with all six settings
    ''' copied, "C" when the reply lacks any of them, "N" for no response or a non-web error, and
    ''' "I" for a WebException.
    ''' </summary>
    Public Function GetLDAPData(ByVal lmsType As LMSDescriptor.LMSDescriptor) As Hashtable Implements ILMSServiceAdapter.GetLDAPData
        Dim ldapData As New Hashtable
        Try
            host = lmsType.LMSUrl
            Dim service As getLdapDetailsResponse = getD2LService.getLdapDetails
            Dim stringsuccess As Boolean = True
            If Not service Is Nothing Then
                ' The reply wraps an XML string whose root is authenticationinfo.
                Dim xmlString As String = service.[return]

                Dim dataDoc As New XmlDocument
                dataDoc.LoadXml(xmlString)


                Dim loginType As XmlElement = CType(dataDoc.SelectSingleNode("/authenticationinfo/type"), Xml.XmlElement)
                Dim portalAddress As XmlElement = CType(dataDoc.SelectSingleNode("/authenticationinfo/portaladdress"), Xml.XmlElement)
                Dim strPort As XmlElement = CType(dataDoc.SelectSingleNode("/authenticationinfo/port"), Xml.XmlElement)
                Dim strAppId As XmlElement = CType(dataDoc.SelectSingleNode("/authenticationinfo/appid"), Xml.XmlElement)
                Dim strAppKey As XmlElement = CType(dataDoc.SelectSingleNode("/authenticationinfo/appkey"), Xml.XmlElement)
                ' homePageKey is stored below under the "matchingurl" key.
                Dim strMatchingURL As XmlElement = CType(dataDoc.SelectSingleNode("/authenticationinfo/homePageKey"), Xml.XmlElement)


                ' All six elements must exist before any is copied, so a partial reply yields only
                ' "values" set to "C".
                If IsNothing(loginType) Then stringsuccess = False
                If IsNothing(portalAddress) Then stringsuccess = False
                If IsNothing(strPort) Then stringsuccess = False
                If IsNothing(strAppId) Then stringsuccess = False
                If IsNothing(strAppKey) Then stringsuccess = False
                If IsNothing(strMatchingURL) Then stringsuccess = False

                If stringsuccess = True Then
                    ldapData.Add("values", "Y")
                    ldapData.Add("type", loginType.InnerText)
                    ldapData.Add("portaladdress", portalAddress.InnerText)
                    ldapData.Add("port", strPort.InnerText)
                    ldapData.Add("appid", strAppId.InnerText)
                    ldapData.Add("appkey", strAppKey.InnerText)
                    ldapData.Add("matchingurl", strMatchingURL.InnerText)
                Else
                    ldapData.Add("values", "C")
                End If
            Else
                ldapData.Add("values", "N")
            End If
        Catch ex As WebException
            ldapData.Add("values", "I")
        Catch ex As Exception
            ldapData.Add("values", "N")
        End Try
        Return ldapData
    End Function
End Class
End Namespace
