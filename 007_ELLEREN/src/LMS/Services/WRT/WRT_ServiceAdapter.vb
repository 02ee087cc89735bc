' Exchanges device registrations with a web registration SOAP service to match device ids with
' course participants. CreatePartListWRT turns a course's master list and unassigned devices into
' an XML payload. The two instance methods send such a payload through getDeviceList on the proxy
' from getWRTService, normalize the reply into a SOAP envelope and stop if it holds an Error node.
' Otherwise they apply the returned assignment nodes to the course, either through the course's
' own update method or by registering and unregistering devices here. The proxy is kept in a field
' and retargeted on each call.
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports System.Xml
Imports CYVIRO
Imports ELLEREN.LMS.Services.WRT
Imports System.Net
Imports ELLEREN.LMS
Imports Turning.Repository

Namespace LMS.Services.WRT
Public Class WRT_ServiceAdapter
    ' Turning Helper Functions
    Dim help As ELLEREN.Helper.LMSHelper = New ELLEREN.Helper.LMSHelper
    ''' <summary>
    ''' Created once by getWRTService and reused, with its Url reset on later calls.
    ''' </summary>
    Private WRTService As WebRegistrationToolwebService

    ''' <summary>
    ''' Produces &lt;data&gt;&lt;students&gt;&lt;student&gt;userid, firstname,
    ''' lastname&lt;/student&gt;…&lt;/students&gt;&lt;devices&gt;&lt;deviceid&gt;…&lt;/deviceid&gt;…&lt;/devices&gt;&lt;/data&gt;.
    ''' User ids and names are escaped, and device ids are trimmed. On any exception a message box is
    ''' shown and Nothing is returned.
    ''' </summary>
    Public Shared Function CreatePartListWRT(ByVal oCourse As TTCourse) As String
        Dim createString As String
        Try
            Dim sPartXML As String = ""
            sPartXML = "<data>"

            sPartXML = sPartXML + "<students>"
            For Each part As TTParticipant In oCourse.MasterList.Participants
                sPartXML = sPartXML + "<student>"
                ' Escape turns XML special characters into entities, so a name like A&B becomes
                ' A&amp;B and cannot break the payload.
                sPartXML = sPartXML + "<userid>" + System.Security.SecurityElement.Escape(part.Userinfo) + "</userid> "
                sPartXML = sPartXML + "<firstname>" + System.Security.SecurityElement.Escape(part.FirstName) + "</firstname>"
                sPartXML = sPartXML + "<lastname>" + System.Security.SecurityElement.Escape(part.LastName) + "</lastname>"
                sPartXML = sPartXML + "</student>"
            Next
            sPartXML = sPartXML + "</students>"

            sPartXML = sPartXML + "<devices>"
            ' Device ids come from the unassigned participants, trimmed but not escaped.
            For i As Integer = 0 To oCourse.Unassigned.Count - 1
                sPartXML = sPartXML + "<deviceid>" + oCourse.Unassigned.Participants(i).AssignedDeviceID.Trim + "</deviceid>"
            Next
            sPartXML = sPartXML + "</devices>"

            sPartXML = sPartXML + "</data>"
            createString = sPartXML

        Catch ex As Exception
            ' The error is shown to the user here, so callers get Nothing instead of an exception.
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Return Nothing
        End Try
        Return createString
    End Function

    Public Function UpdateParticipantListWRT(ByVal _partlist As String, ByVal Course As TTCourse, ByVal url As String, ByRef UpdatedCount As Integer) As Boolean
        Dim httpData As String
        Dim xmlDoc As New XmlDocument
        Dim errCode As String = ""

        Try
            ' The payload is normally a string from CreatePartListWRT.
            httpData = getWRTService(url).getDeviceList(_partlist)
        Catch e As WebException
            'the server could not be reached 
            Throw New ELLEREN.LMSException(Language.DisplayString(My.Resources.Localization.UnableConnect_WRT, My.Application.Info.ProductName), e, LMSException.Type.LMSGeneral)
        Catch e As Exception
            'there was a problem during the transaction
            'inform user
            If e.Message.Contains("<?xml version='1.0' encoding='utf-8'?>") Then
                ' Some service errors arrive as an exception whose message contains the full SOAP
                ' reply; that envelope is cut out and parsed like a normal reply.
                httpData = ReturnXML(e.Message, "<?xml version='1.0' encoding='utf-8'?>", "</soapenv:Envelope>")
            Else
                Throw New ELLEREN.LMSException(My.Resources.Localization.Update_Participant_Fail, e, LMSException.Type.LMSGeneral)
            End If
        End Try

        'convert xml data into xml document
        If Not httpData.StartsWith("<?xml version='1.0' encoding='utf-8'?>") Then
            ' A bare reply without the XML prolog is wrapped in the service's envelope, so one set
            ' of XPath queries serves both forms.
            httpData = "<?xml version='1.0' encoding='utf-8'?><soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/""><soapenv:Body><ns:getDeviceListResponse xmlns:ns=""http://webreg""><ns:return>" & httpData & "</ns:return></ns:getDeviceListResponse></soapenv:Body></soapenv:Envelope>"
        End If

        xmlDoc.LoadXml(httpData)
        Dim xRoot As XmlElement = xmlDoc.DocumentElement
        ' soap and ns must be registered because the envelope elements are namespaced; Error,
        ' ErrorCode, response and assignment are queried without a prefix, which means no
        ' namespace.
        Dim xmlnsMgr As XmlNamespaceManager = New XmlNamespaceManager(xmlDoc.NameTable)
        xmlnsMgr.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
        xmlnsMgr.AddNamespace("ns", "http://webreg")

        Dim ErrorList As XmlNodeList = xmlDoc.SelectNodes("soap:Envelope/soap:Body/ns:getDeviceListResponse/ns:return/Error", xmlnsMgr)
        ' With several Error nodes the last ErrorCode is kept, and any non-empty code skips the
        ' update.
        For Each item As XmlNode In ErrorList
            errCode = item.SelectSingleNode("ErrorCode").InnerText
        Next

        If errCode = "" Then
            Dim assignmentList As XmlNodeList = xmlDoc.SelectNodes("soap:Envelope/soap:Body/ns:getDeviceListResponse/ns:return/response/assignment", xmlnsMgr)
            ' UpdatedCount is set only here, from the count the course's update method returns.
            UpdatedCount = Course.UpdateParticipantListFromWRT(assignmentList)
        End If
        ' Returns False when the service reported an error. In that case UpdatedCount keeps
        ' its incoming value.
        Return errCode = ""
    End Function


    Public Function getparticipantlistWRT(ByVal _partlist As String, ByVal Course As TTCourse, ByVal url As String) As TTParticipantList
        Dim httpData As String
        Dim xmlDoc As New XmlDocument
        Dim errCode As String = ""

        Try
            httpData = getWRTService(url).getDeviceList(_partlist)
        Catch e As WebException
            'the server could not be reached 
            Throw New ELLEREN.LMSException(Language.DisplayString(My.Resources.Localization.UnableConnect_WRT, My.Application.Info.ProductName), e, LMSException.Type.LMSGeneral)
        Catch e As Exception
            'there was a problem during the transaction
            'inform user
            If e.Message.Contains("<?xml version='1.0' encoding='utf-8'?>") Then
                httpData = ReturnXML(e.Message, "<?xml version='1.0' encoding='utf-8'?>", "</soapenv:Envelope>")
            Else
                Throw New ELLEREN.LMSException(My.Resources.Localization.Update_Participant_Fail, e, LMSException.Type.LMSGeneral)
            End If
        End Try

        If Not httpData.StartsWith("<?xml version='1.0' encoding='utf-8'?>") Then
            httpData = "<?xml version='1.0' encoding='utf-8'?><soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/""><soapenv:Body><ns:getDeviceListResponse xmlns:ns=""http://webreg""><ns:return>" & httpData & "</ns:return></ns:getDeviceListResponse></soapenv:Body></soapenv:Envelope>"
        End If

        xmlDoc.LoadXml(httpData)
        Dim xRoot As XmlElement = xmlDoc.DocumentElement
        Dim xmlnsMgr As XmlNamespaceManager = New XmlNamespaceManager(xmlDoc.NameTable)
        xmlnsMgr.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
        xmlnsMgr.AddNamespace("ns", "http://webreg")


        Dim ErrorList As XmlNodeList = xmlDoc.SelectNodes("soap:Envelope/soap:Body/ns:getDeviceListResponse/ns:return/Error", xmlnsMgr)
        For Each item As XmlNode In ErrorList
            errCode = item.SelectSingleNode("ErrorCode").InnerText
        Next

        If errCode = "" Then
            Dim assignmentList As XmlNodeList = xmlDoc.SelectNodes("soap:Envelope/soap:Body/ns:getDeviceListResponse/ns:return/response/assignment", xmlnsMgr)
            ' Each assignment is checked against every device of every master-list participant.
            For Each assignedevice As XmlNode In assignmentList
                For Each participant As TTParticipant In Course.MasterList.Participants
                    For j As Integer = 0 To participant.DeviceCount - 1
                        ' A device assigned to a different user id is removed from this
                        ' participant: with assignment D1 for u2 while u1 holds D1, u1 loses D1.
                        If assignedevice.SelectSingleNode("deviceid").InnerText = participant.Devices(j) Then
                            If assignedevice.SelectSingleNode("userid").InnerText <> participant.Userinfo Then
                                participant.Unregister(assignedevice.SelectSingleNode("deviceid").InnerText)
                            End If
                        End If
                    Next
                    ' The device is registered only when user id, first name and last name all
                    ' equal the assignment's, compared case-sensitively.
                    If participant.Userinfo = assignedevice.SelectSingleNode("userid").InnerText Then
                        If participant.FirstName = assignedevice.SelectSingleNode("firstname").InnerText Then
                            If participant.LastName = assignedevice.SelectSingleNode("lasttname").InnerText Then
                                participant.Register(assignedevice.SelectSingleNode("deviceid").InnerText)
                            End If
                        End If
                    End If
                Next
            Next
        End If
        Dim newPartList As New TTParticipantList
        ' Returns a copy of the updated master list; the course itself keeps the changes.
        Return Course.MasterList.MakeCopy(True)
    End Function
    Private Function getWRTService(ByVal url As String) As WebRegistrationToolwebService
        Dim sUrl As String
        Dim endpointURLPath As String
        sUrl = help.AdjustServerName(Trim(url))
        ' A url already ending in wrt.wrtHttpSoap11Endpoint/ is used as is, "server/" gains
        ' "services/wrt.wrtHttpSoap11Endpoint/", and "server" gains
        ' "/services/wrt.wrtHttpSoap11Endpoint/".
        If sUrl IsNot Nothing AndAlso sUrl.EndsWith("wrt.wrtHttpSoap11Endpoint/") Then
            endpointURLPath = ""
        ElseIf sUrl.EndsWith("/") Then
            endpointURLPath = ("/services/wrt.wrtHttpSoap11Endpoint/").Substring(1)
        Else
            endpointURLPath = "/services/wrt.wrtHttpSoap11Endpoint/"
        End If
        If WRTService Is Nothing Then
            WRTService = New WebRegistrationToolwebService(sUrl + endpointURLPath)
        Else
            WRTService.Url = sUrl + endpointURLPath
        End If

        Dim wrtServicePoint As ServicePoint
        ' ServicePoint settings apply to every request to this host in the process; a lease
        ' timeout of 0 closes each connection after its request, and MaxIdleTime 0 drops idle
        ' connections at once.
        wrtServicePoint = System.Net.ServicePointManager.FindServicePoint(New Uri(WRTService.Url))
        wrtServicePoint.ConnectionLimit = 1
        wrtServicePoint.ConnectionLeaseTimeout = 0
        wrtServicePoint.MaxIdleTime = 0

        wrtServicePoint.ConnectionLimit = 10

        Return WRTService
    End Function

    Private Function ReturnXML(ByVal Inputstr As String, ByVal StartTag As String, ByVal EndTag As String) As String
        Dim startIndex As Integer
        Dim length As Integer
        ' Returns from the first StartTag through the end of the first EndTag: "ab<x>c</y>z" with
        ' "<x>" and "</y>" gives startIndex 2, length 6+4-2 = 8 and the result "<x>c</y>".
        startIndex = Inputstr.IndexOf(StartTag)
        length = Inputstr.IndexOf(EndTag) + EndTag.Length - startIndex
        Return Inputstr.Substring(startIndex, length)

    End Function
End Class

End Namespace
