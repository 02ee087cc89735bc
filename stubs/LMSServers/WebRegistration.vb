' Part of the LMS servers stand-in: the web registration tool, where students register their response devices; its
' service (/services/wrt.wrtHttpSoap11Endpoint/) answers getDeviceList with the registrations of the course's devices.
Imports System.Xml.Linq

Partial Public Class LMSServer

    Public Const WebRegistrationEndpoint As String = "/services/wrt.wrtHttpSoap11Endpoint/"
    ''' <summary>Devices students registered on the web site: device id to user id.</summary>
    Public ReadOnly WebRegistrations As New Dictionary(Of String, String)

    Private Function WebRegistration(c As SoapCall) As XElement
        Dim ns As XNamespace = "http://webreg"
        If c.Operation <> "getDeviceList" Then Return Nothing
        Dim data As XElement = XElement.Parse(c.Text("xml"))
        Dim students = data.Element("students").Elements("student").ToDictionary(Function(s) CStr(s.Element("userid")))
        Dim response As New XElement("response")
        For Each device In data.Element("devices").Elements("deviceid").Select(Function(d) d.Value)
            Dim userId As String = Nothing
            If WebRegistrations.TryGetValue(device, userId) AndAlso students.ContainsKey(userId) Then
                response.Add(New XElement("assignment", New XElement("deviceid", device), New XElement("userid", userId),
                    New XElement("firstname", CStr(students(userId).Element("firstname"))), New XElement("lasttname", CStr(students(userId).Element("lastname")))))
            End If
        Next
        Return New XElement(ns + "getDeviceListResponse", New XElement(ns + "return", response.ToString()))
    End Function

End Class
