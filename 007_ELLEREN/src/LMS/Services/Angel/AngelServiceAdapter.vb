' Connects the application to an Angel LMS by sending SOAP requests to a Phoenix web service, and
' fulfils the LMS adapter interface used elsewhere. Each service operation first stores the
' descriptor's LMSUrl in the shared host field and builds the endpoint URL from it with
' getAngelServiceurl. It then builds an XML body for that operation and passes it to
' getresponsefromservice. That method wraps the body in a SOAP envelope, posts it, and returns the
' text of the matching Result element. The caller loads that text as a second XML document and
' reads /response/status and /response/responsedata. Because host is instance state, each
' operation must set it before building the URL, and calls on one instance use whichever host was
' set last.
Imports ELLEREN.LMS.API
Imports System.Text
Imports System.Xml
Imports System.Collections.Generic
Imports System.Net.NetworkInformation
Imports System.Web.Services
Imports System.ComponentModel
Imports System.Net
Imports System.IO
Imports System.Collections
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports Turning.VelviTra

Namespace LMS.Services.Angel

    Public Class AngelServiceAdapter
        Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter
        ''' <summary>
        ''' Normalises the LMS URL through Adjusturl before it is placed inside request bodies; the
        ''' endpoint URL is still built from the raw host.
        ''' </summary>
        Dim help As ELLEREN.Helper.LMSHelper = New ELLEREN.Helper.LMSHelper
        ''' <summary>
        ''' Assigned at the start of every service operation and read by getAngelServiceurl and
        ''' getAngelService, so its value must be current before either is called.
        ''' </summary>
        Private host As String = ""
        ''' <summary>
        ''' Proxy created on the first call to getAngelService; later calls only re-point its Url at
        ''' the current host.
        ''' </summary>
        Private _Service As Phoenix
        Private _ParticipantListName As String = ""
        Private _ParticipantListPath As String = ""
        Private _ParticipantListCreationDate As Date

        ''' <summary>
        ''' No single sign-on is offered, so SSOLoginPage, SSOAuthenticatedPage and SetUserToken
        ''' throw NotImplementedException if used.
        ''' </summary>
        Public ReadOnly Property UseSSOLogin As Boolean Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.UseSSOLogin
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Every response is parsed as XML, not JSON.
        ''' </summary>
        Public ReadOnly Property UseJsonData As Boolean Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.UseJsonData
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SSOLoginPage() As String Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.SSOLoginPage
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property SSOAuthenticatedPage() As String Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.SSOAuthenticatedPage
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function SetUserToken(token As String) As Boolean Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.SetUserToken
            Throw New NotImplementedException()
        End Function

        Public Sub AddCookie(cookie As Cookie) Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.AddCookie
            ' do nothing. Angel is SOAP-based - it does not care about incoming application cookies. Normal server-2-server call.
        End Sub

        Public ReadOnly Property UseLorviLorRegistration As Boolean Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.UseLorviLorRegistration
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Authenticates by calling UserAuthentication and reading /response/status from the inner
        ''' result. Only the exact text "success" yields True; a missing status node or any other
        ''' text yields False. A missing network and any other failure become an LMSException of
        ''' type LMSLoginError. Its message is chosen by matching substrings of the original
        ''' exception's message.
        ''' </summary>
        Public Function login(lmsType As LMSDescriptor.LMSDescriptor) As Boolean Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.login
            host = lmsType.LMSUrl
            Dim userName As String = lmsType.UserName
            Dim password As String = lmsType.Password
            Dim response As String = Nothing
            Dim lmsUserAuthenticationServiceurl As String = getAngelServiceurl()
            Dim result As Boolean
            Try
                ' The network check throws a plain exception whose message text is matched in the
                ' Catch block below, which selects the connect-failure message.
                If NetworkInterface.GetIsNetworkAvailable = True Then
                    response = getresponsefromservice(lmsUserAuthenticationServiceurl, GetLoginString(help.Adjusturl(host), userName, password), "UserAuthentication")
                Else
                    Throw New Exception("Internet not available")
                End If
                ' A Nothing result counts as a failed login rather than an error.
                If response Is Nothing Then
                    result = False
                Else
                    Dim loginResponseDoc As New XmlDocument
                    loginResponseDoc.LoadXml(response)

                    Dim loginResponseNode As XmlElement = loginResponseDoc.SelectSingleNode("/response/status")
                    If loginResponseNode Is Nothing Then
                        result = False
                    ElseIf loginResponseNode.InnerText = "success" Then
                        result = True
                    Else
                        result = False
                    End If
                End If
            Catch ex As Exception
                ' The first matching substring wins. Only the network, property-file and
                ' loader-constraint messages get distinct text; 404, unresolved names, invalid
                ' URIs and anything unmatched all fall back to LOGIN_FAILED. The property-file
                ' text is formatted with "Angel" and the product name.
                Dim loginFailedMessage As String
                If ex.Message.Contains("Internet not available") Then
                    loginFailedMessage = My.Resources.Localization.LMSServices_UnableConnect
                ElseIf ex.Message.Contains("Invalid URI") Then
                    loginFailedMessage = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("HTTP status 404") Then
                    loginFailedMessage = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("remote name could not be resolved") Then
                    loginFailedMessage = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("Property file could not be loaded") Then
                    loginFailedMessage = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Angel", My.Application.Info.ProductName)
                ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                    loginFailedMessage = My.Resources.Localization.LMSServices_BBLoaderConstraints
                Else
                    loginFailedMessage = My.Resources.Localization.LOGIN_FAILED
                End If
                ' The original exception is kept as the inner exception, so its details stay
                ' available to whoever catches this.
                Throw New LMSException(loginFailedMessage, ex, LMSException.Type.LMSLoginError)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Values are escaped and concatenated into the XML. The element order is userName,
        ''' userPassword, host.
        ''' </summary>
        Function GetLoginString(ByVal host As String, ByVal username As String, ByVal password As String) As String
            Dim strBuilder As New StringBuilder
            ' The root element name must equal the methodname passed to getresponsefromservice,
            ' because the SOAPAction header and the Result tag read back are both built from that
            ' name.
            strBuilder.Append("<UserAuthentication xmlns=""http://tempuri.org/"">")
            strBuilder.Append("<userName>" & System.Security.SecurityElement.Escape(username) & "</userName>")
            strBuilder.Append("<userPassword>" & System.Security.SecurityElement.Escape(password) & "</userPassword>")
            strBuilder.Append("<host>" & System.Security.SecurityElement.Escape(host) & "</host>")
            strBuilder.Append("</UserAuthentication>")
            Return strBuilder.ToString
        End Function

        ''' <summary>
        ''' Calls GetInstituteList, which takes no credentials, and turns each institute element's
        ''' instituteid and institutename attributes into an LMSInstitution. A status other than
        ''' success returns an empty list, not an error. A missing status node, a missing attribute
        ''' or malformed XML throws, and is rethrown as LMSInstitutionNotFound.
        ''' </summary>
        Public Function getInstitutions(lmsType As LMSDescriptor.LMSDescriptor) As System.Collections.Generic.List(Of ILMSInstitution) Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.getInstitutions
            Dim institutions As New List(Of ILMSInstitution)
            Dim id As String
            Dim name As String
            host = lmsType.LMSUrl
            Dim lmsGetInstituteListServiceurl As String = getAngelServiceurl()
            Dim responseString As String = ""
            Dim responseDoc As New XmlDocument
            Try
                If NetworkInterface.GetIsNetworkAvailable = True Then
                    responseString = getresponsefromservice(lmsGetInstituteListServiceurl, GetInstituteString(), "GetInstituteList")
                Else
                    Throw New Exception("Internet not available")
                End If

                responseDoc.LoadXml(responseString)
                Dim status As String = responseDoc.SelectSingleNode("/response/status").InnerText
                ' Upper-casing makes the check case-insensitive, so "success" and "Success" both
                ' match.
                status = UCase(status)
                If status = "SUCCESS" Then
                    Dim institutionNodes As XmlNodeList = responseDoc.SelectNodes("/response/responsedata/institutes/institute")
                    For Each institutionElement As XmlElement In institutionNodes
                        id = institutionElement.Attributes("instituteid").Value
                        name = institutionElement.Attributes("institutename").Value
                        Dim LMSInstitute As New LMSInstitution(id, name)
                        institutions.Add(LMSInstitute)
                    Next
                End If
            Catch ex As Exception
                ' Preset to the connect message so that exceptions matching no branch still carry
                ' user-facing text.
                Dim errorMessage As String
                errorMessage = My.Resources.Localization.LMSServices_UnableConnect
                If ex.Message.Contains("Internet not available") Then
                    errorMessage = My.Resources.Localization.LMSServices_UnableConnect
                ElseIf ex.Message.Contains("Property file could not be loaded") Then
                    errorMessage = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Angel", My.Application.Info.ProductName)
                ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                    errorMessage = My.Resources.Localization.LMSServices_BBLoaderConstraints
                End If
                Throw New LMSException(errorMessage, ex, LMSException.Type.LMSInstitutionNotFound)
            End Try
            Return institutions
        End Function

        ''' <summary>
        ''' Returns an empty GetInstituteList element, since the operation takes no parameters.
        ''' </summary>
        Function GetInstituteString() As String
            Dim strBuilder As New StringBuilder
            strBuilder.Append(" <GetInstituteList xmlns=""http://tempuri.org/"" />")
            Return strBuilder.ToString
        End Function

        ''' <summary>
        ''' Lists lessons from GetCourseList. Each course id combines COURSE_ID and LESSON_ID joined
        ''' by '¶', so course 12 with lesson 7 gives "12¶7". getParticipantList later splits on that
        ''' character and sends only the course part. A non-success status returns an empty list.
        ''' </summary>
        Function GetCourse(ByVal lmsType As LMSDescriptor.LMSDescriptor, ByVal institutionid As String) As List(Of ILMSCourse) Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.GetCourse
            Dim courses As New List(Of ILMSCourse)
            Dim id As String
            Dim name As String
            host = lmsType.LMSUrl
            Dim lmsGetCourseListServiceurl As String = getAngelServiceurl()
            Dim responseString As String = ""
            Dim responseDoc As New XmlDocument
            Try
                responseString = getresponsefromservice(lmsGetCourseListServiceurl, GetCourseString(help.Adjusturl(host), lmsType.UserName, lmsType.Password), "GetCourseList")
                responseDoc.LoadXml(responseString)
                Dim status As String = responseDoc.SelectSingleNode("/response/status").InnerText
                status = UCase(status)
                If status = "SUCCESS" Then
                    Dim courseNodes As XmlNodeList = responseDoc.SelectNodes("/response/responsedata/lessons/lesson")
                    For Each courseElement As XmlElement In courseNodes
                        id = courseElement.Attributes("COURSE_ID").Value & "¶" & courseElement.Attributes("LESSON_ID").Value
                        name = courseElement.Attributes("LESSON_TITLE").Value
                        Dim LMSCourse As New LMSCourse(id, name)
                        courses.Add(LMSCourse)
                    Next
                End If
            Catch ex As WebException
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, ex, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                MsgBox(My.Resources.Localization.LMSServices_UnableGetCourses, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, ex, LMSException.Type.LMSGeneral)
            End Try
            Return courses
        End Function

        Function GetCourseString(ByVal host As String, ByVal username As String, ByVal password As String) As String
            Dim strBuilder As New StringBuilder
            strBuilder.Append("<GetCourseList xmlns=""http://tempuri.org/"">")
            ' Values are escaped, so characters such as & or < in a password cannot break the body
            ' XML.
            strBuilder.Append("<host>" & System.Security.SecurityElement.Escape(host) & "</host>")
            strBuilder.Append("<userName>" & System.Security.SecurityElement.Escape(username) & "</userName>")
            strBuilder.Append("<userPassword>" & System.Security.SecurityElement.Escape(password) & "</userPassword>")
            strBuilder.Append("</GetCourseList>")
            Return strBuilder.ToString
        End Function

        ''' <summary>
        ''' Fetches the participants of the course part of a composite id and builds a
        ''' TTParticipantList with firstname, lastname and userid headers. Only participants whose
        ''' rights attribute equals "2" are added. Their comma-separated deviceId value is split,
        ''' and at most the first ten ids are registered. Only the request is inside the Try.
        ''' Parsing happens afterwards, so malformed XML or a missing attribute propagates as its
        ''' own exception type, not as LMSException.
        ''' </summary>
        Function getParticipantList(lmsType As LMSDescriptor.LMSDescriptor, institutionid As String, courseid As String, coursename As String) As Lorvonia.TTSessionLibrary.TTParticipantList Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.getParticipantList
            host = lmsType.LMSUrl
            Dim lmsGetParticipantListServiceurl As String = getAngelServiceurl()
            Dim Responsestring As String
            Dim DeviceIDArray() As String
            Dim ActiveListdeviceCount As Integer = 0

            Try

                ' Element 0 is the text before '¶'. An id without that character is passed whole,
                ' so both "12¶7" and "12" send 12.
                Dim courseidarray() As String = courseid.Split("¶"c)
                Responsestring = getresponsefromservice(lmsGetParticipantListServiceurl, GetParticipantString(help.Adjusturl(host), lmsType.UserName, lmsType.Password, courseidarray(0).ToString), "GetParticipantList")
            Catch webService As WebException
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, webService, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
            End Try


            Dim responseDoc As New XmlDocument
            responseDoc.LoadXml(Responsestring)

            Dim ParticipantsList As XmlNodeList = responseDoc.SelectNodes("/response/responsedata/participants/participant")
            Dim participantList As New Lorvonia.TTSessionLibrary.TTParticipantList
            participantList.Name = coursename
            ' The full composite id, lesson part included, is stored as the list's source rather
            ' than only the course part sent to the service.
            participantList.LMSSource = courseid
            participantList.CreationDate = Now()
            participantList.ModifiedDate = Now()

            ' The header order firstname, lastname, userid matches the three fields set on each
            ' participant below.
            participantList.AddHeader("firstname")
            participantList.AddHeader("lastname")
            participantList.AddHeader("userid")

            Dim value As String
            Dim userid As String
            Dim firstName As String
            Dim LastName As String
            For Each participantElement As XmlElement In ParticipantsList
                ' Every participant element must carry Role and rights attributes, even one that
                ' is skipped; if either is missing, reading .Value throws NullReferenceException.
                Dim role As String = participantElement.Attributes("Role").Value
                Dim rights As String = participantElement.Attributes("rights").Value
                If rights = "2" Then
                    firstName = participantElement.Attributes("firstName").Value
                    LastName = participantElement.Attributes("lastName").Value
                    value = participantElement.Attributes("deviceId").Value
                    userid = participantElement.Attributes("userId").Value
                    Dim participant As Lorvonia.TTSessionLibrary.TTParticipant = participantList.AddParticipant
                    participant.FirstName = firstName
                    participant.LastName = LastName
                    participant.Userinfo = userid

                    ' Split keeps empty entries, so "A,,B" gives three ids including an empty one,
                    ' and an empty deviceId gives one empty id. With twelve ids, for example, the
                    ' count is capped at 10 and indices 0 to 9 are registered.
                    DeviceIDArray = Split(value, ",")
                    ActiveListdeviceCount = DeviceIDArray.Count
                    If ActiveListdeviceCount > 10 Then
                        ActiveListdeviceCount = 10
                    End If
                    For deviceIndex As Integer = 0 To ActiveListdeviceCount - 1
                        participant.Register(DeviceIDArray(deviceIndex))
                    Next

                End If
            Next
            Return participantList
        End Function

        Function GetParticipantString(ByVal host As String, ByVal username As String, ByVal password As String, ByVal courseid As String) As String
            Dim strBuilder As New StringBuilder
            strBuilder.Append("<GetParticipantList xmlns=""http://tempuri.org/"">")
            strBuilder.Append("<host>" & System.Security.SecurityElement.Escape(host) & "</host>")
            strBuilder.Append("<userName>" & System.Security.SecurityElement.Escape(username) & "</userName>")
            strBuilder.Append("<userPassword>" & System.Security.SecurityElement.Escape(password) & "</userPassword>")
            strBuilder.Append("<courseId>" & courseid & "</courseId>")
            strBuilder.Append("</GetParticipantList>")
            Return strBuilder.ToString
        End Function

        ''' <summary>
        ''' Creates a repository course from the participant list, records the list's LMSSource in
        ''' both LMS id slots along with its LmsUrl, and saves the course file. It returns True on
        ''' success. Any exception is logged with its full text and returned as False instead of
        ''' being thrown.
        ''' </summary>
        Function SaveIntoRepository(ByVal objPartList As TTParticipantList)
            Try
                Dim objCourse As Turning.Repository.TTCourse
                objCourse = New Turning.Repository.TTCourse
                objCourse = Global.Turning.Repository.Repository.CreateCourse(objPartList, False)
                objCourse.UpdateLMSInfo(objPartList.LMSSource, objPartList.LMSSource, objPartList.LmsUrl)
                objCourse.SaveFile()
                Return True
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorType, "SaveIntoRepository ERROR", ex.ToString())
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Strips the directory and extension, so "C:\lists\Math 101.tpl" becomes "Math 101".
        ''' Without a backslash, LastIndexOf gives -1, so the whole name is kept. Without a dot,
        ''' Remove(-1) throws, and the original argument, path included, is returned.
        ''' </summary>
        Private Function GetPListNameFromFilename(ByVal sFilename As String) As String

            Dim sTempFileName As String

            ' Strip off path and extension
            sTempFileName = sFilename
            Try
                ' Strip path.
                sTempFileName = sTempFileName.Substring(sTempFileName.LastIndexOf("\") + 1)
                ' Strip extension.
                sTempFileName = sTempFileName.Remove(sTempFileName.LastIndexOf("."))
                Return sTempFileName
            Catch
                Return sFilename
            End Try

        End Function

        ''' <summary>
        ''' Sends session XML to ExportGrades and returns a string code. It returns "0" for SUCCESS
        ''' and the service's errorcode text for FAILURE. It returns "1" when the status node is
        ''' missing, the status is unrecognised, or FAILURE has an empty code. Status checks are
        ''' case-insensitive. Web failures become an LMSException with the export-connect message.
        ''' Everything else becomes the generic export failure, including a FAILURE response with no
        ''' errorcode element, whose CType result is Nothing.
        ''' </summary>
        Public Function ExportSessionData(lmsType As LMSDescriptor.LMSDescriptor, ByVal strxmlsessiondata As String) As String Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.ExportSessionData
            Dim ReturnedErrorCode As String = ""
            Dim responseErrorCode As String = ""
            Try
                host = lmsType.LMSUrl
                Dim exportServiceurl As String = getAngelServiceurl()
                Dim result As String = ""
                result = getresponsefromservice(exportServiceurl, GetExportString(help.Adjusturl(lmsType.LMSUrl), lmsType.UserName, lmsType.Password, strxmlsessiondata), "ExportGrades")
                If result Is Nothing Then
                    Return False
                Else
                    'need to parse the response xml
                    Dim exportResponseDoc As New XmlDocument
                    exportResponseDoc.LoadXml(result)


                    Dim responseNode As XmlElement = exportResponseDoc.SelectSingleNode("/response/status")
                    ' ReturnedErrorCode stays empty when the node is absent, and the next check
                    ' returns "1" before it is compared.
                    If responseNode IsNot Nothing Then ReturnedErrorCode = responseNode.InnerText
                    If responseNode Is Nothing Then
                        'an error occured.
                        Return "1"
                    ElseIf UCase(ReturnedErrorCode) = "SUCCESS" Then
                        Return "0"
                    ElseIf UCase(ReturnedErrorCode) = "FAILURE" Then
                        responseErrorCode = CType(exportResponseDoc.SelectSingleNode("/response/responsedata/error/errorcode"), XmlElement).InnerText
                        If String.IsNullOrEmpty(responseErrorCode) Then
                            Return "1"
                        Else
                            Return responseErrorCode
                        End If
                    Else
                        Return "1"
                    End If
                End If
            Catch webservice As WebException
                Throw New LMSException(Language.DisplayString(My.Resources.Localization.LMSServices_UnableConnectExport, My.Application.Info.ProductName, "Angel"), webservice, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToExport, ex, LMSException.Type.LMSGeneral)
            End Try
        End Function

        Function GetExportString(ByVal host As String, ByVal username As String, ByVal password As String, ByVal Exportdata As String) As String
            Dim strBuilder As New StringBuilder
            strBuilder.Append("<ExportGrades xmlns=""http://tempuri.org/"">")
            strBuilder.Append("<host>" & System.Security.SecurityElement.Escape(host) & "</host>")
            strBuilder.Append("<userName>" & System.Security.SecurityElement.Escape(username) & "</userName>")
            strBuilder.Append("<userPassword>" & System.Security.SecurityElement.Escape(password) & "</userPassword>")
            ' Escaping the markup characters makes the session XML travel as the text of exportValue rather than
            ' as child elements.
            strBuilder.Append("<exportValue>" & System.Security.SecurityElement.Escape(Exportdata) & "</exportValue>")
            strBuilder.Append("</ExportGrades>")
            Return strBuilder.ToString
        End Function

        ''' <summary>
        ''' Appends the default service path unless host already ends with "Phoenix.asmx": "H" gets
        ''' "/api/V8.0/Phoenix.asmx?wsdl" added, and "H/Phoenix.asmx" is used as is. One proxy is
        ''' kept per adapter, and only its Url changes between calls.
        ''' </summary>
        Private Function getAngelService() As Phoenix
            Dim remote As String = "/api/V8.0/Phoenix.asmx?wsdl"
            If ((host IsNot Nothing) AndAlso host.EndsWith("Phoenix.asmx", StringComparison.OrdinalIgnoreCase)) Then
                remote = ""
            End If

            If _Service Is Nothing Then
                _Service = New Phoenix(host & remote)
            Else
                _Service.Url = host & remote
            End If
            Return _Service
        End Function
        Private Function getAngelServiceurl() As String
            Dim remote As String = "/api/V8.0/Phoenix.asmx?wsdl"
            ' A host already ending in "Phoenix.asmx?wsdl" is used as is, and one ending in
            ' "Phoenix.asmx" gets only "?wsdl". Otherwise the path is
            ' appended, so "H" becomes "H/api/V8.0/Phoenix.asmx?wsdl".
            If ((host IsNot Nothing) AndAlso host.EndsWith("Phoenix.asmx?wsdl", StringComparison.OrdinalIgnoreCase)) Then
                remote = ""
            ElseIf ((host IsNot Nothing) AndAlso host.EndsWith("Phoenix.asmx", StringComparison.OrdinalIgnoreCase)) Then
                remote = "?wsdl"
            End If
            ' A host of Nothing concatenates as empty, so only the relative path
            ' "/api/V8.0/Phoenix.asmx?wsdl" is returned.
            Return (host & remote)
        End Function
        ''' <summary>
        ''' Wraps param in a SOAP 1.1 envelope and posts it to url with a quoted SOAPAction built
        ''' from methodname. It reads the whole reply and returns the value read from the first
        ''' methodname plus "Result" element. For "GetCourseList", the action ends in GetCourseList
        ''' and the element read is GetCourseListResult. HTTP error statuses surface from
        ''' GetResponse as WebException, which callers map to LMSException.
        ''' </summary>
        Public Function getresponsefromservice(ByVal url As String, ByVal param As String, ByVal methodname As String) As String
            Dim strBuilder As New StringBuilder
            strBuilder.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
            strBuilder.Append("<soap:Envelope  xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">")
            strBuilder.Append("<soap:Body>")
            strBuilder.Append(param)
            strBuilder.Append("</soap:Body>")
            strBuilder.Append("</soap:Envelope>")
            Dim webRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            ' Turning KeepAlive off closes the connection after each call instead of reusing it
            ' for the next operation.
            webRequest.KeepAlive = False
            webRequest.Headers.Add("SOAPAction", """http://tempuri.org/" & methodname & """")
            webRequest.ContentType = "text/xml;charset=""utf-8"""
            webRequest.Accept = "text/xml"
            webRequest.Method = "POST"
            Dim stm As Stream
            ' Disposing the writer and request stream flushes the body and completes the upload,
            ' which must happen before GetResponse is called.
            Using requestStream As Stream = webRequest.GetRequestStream()
                Using writer As StreamWriter = New StreamWriter(requestStream)
                    ' CObj selects Write(Object), which writes the builder's ToString text, the
                    ' complete envelope.
                    writer.Write(CObj(strBuilder))
                End Using
            End Using
            Dim Response As System.Net.WebResponse
            Response = webRequest.GetResponse
            Dim resp As String = Nothing
            stm = Nothing
            ' Closing the stream and response in Finally releases the connection even if reading
            ' fails partway.
            Try
                stm = Response.GetResponseStream()
                Dim myreader As New StreamReader(stm)
                resp = myreader.ReadToEnd()
            Finally
                If stm IsNot Nothing Then stm.Close()
                Response.Close()
            End Try
            Dim outerResult As String = ParseResponsefromService(resp, methodname & "Result")
            Return outerResult
        End Function
        ''' <summary>
        ''' Returns the Value of the first child of the first element with the given tag. When the
        ''' Result element holds the inner document as escaped text, this is the unescaped XML
        ''' string that callers load next. No matching tag, or an element with no children, throws
        ''' NullReferenceException. An element child yields Nothing, which login and
        ''' ExportSessionData check for.
        ''' </summary>
        Private Function ParseResponsefromService(ByVal response As String, ByVal tagname As String) As String
            Dim oRDoc As New XmlDocument
            oRDoc.LoadXml(response)
            Return oRDoc.GetElementsByTagName(tagname).Item(0).FirstChild.Value
        End Function

        ''' <summary>
        ''' Returns Nothing, since this adapter supplies no LDAP data.
        ''' </summary>
        Public Function GetLDAPData(lmsType As LMSDescriptor.LMSDescriptor) As Hashtable Implements ELLEREN.LMSServiceAdapter.ILMSServiceAdapter.GetLDAPData
            GetLDAPData = Nothing
        End Function

    End Class

End Namespace
