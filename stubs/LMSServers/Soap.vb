' Part of the LMS servers stand-in: reads a SOAP request (RPC or document style, multiRef parameters) and writes the reply envelope.
Imports System.Net
Imports System.Xml.Linq

Partial Public Class LMSServer

    Friend Shared ReadOnly SoapEnv As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Friend Shared ReadOnly SoapEnc As XNamespace = "http://schemas.xmlsoap.org/soap/encoding/"
    Friend Shared ReadOnly Xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
    Friend Shared ReadOnly Xsd As XNamespace = "http://www.w3.org/2001/XMLSchema"

    Friend Class SoapCall
        Public ReadOnly Operation As String
        ''' <summary>Why the call is refused (a SOAP fault), if it is.</summary>
        Public FaultText As String
        Private ReadOnly _element As XElement
        Private ReadOnly _body As XElement

        Public Sub New(request As HttpListenerRequest, text As String)
            _body = XDocument.Parse(text).Root.Element(SoapEnv + "Body")
            _element = _body.Elements().FirstOrDefault()
            ' A call without parameters in bare style has an empty body: the SOAPAction names it.
            Operation = If(_element Is Nothing, request.Headers("SOAPAction").Trim(""""c).Split(":"c, "/"c).Last(), _element.Name.LocalName)
            If _element Is Nothing Then _element = New XElement("none")
        End Sub

        ''' <summary>The parameter's element, following an href to its multiRef.</summary>
        Private Function Param(name As String) As XElement
            Dim e As XElement = _element.Elements().FirstOrDefault(Function(x) x.Name.LocalName = name)
            Dim href As String = If(e Is Nothing, Nothing, CStr(e.Attribute("href")))
            If href IsNot Nothing Then e = _body.Elements().First(Function(x) "#" & CStr(x.Attribute("id")) = href)
            Return e
        End Function

        Public Function Text(name As String) As String
            Dim e As XElement = Param(name)
            Return If(e Is Nothing OrElse CStr(e.Attribute(Xsi + "nil")) = "true", Nothing, e.Value)
        End Function

        ''' <summary>The items of an array parameter.</summary>
        Public Function List(name As String) As List(Of String)
            Dim e As XElement = Param(name)
            Return If(e Is Nothing, New List(Of String), e.Elements().Select(Function(x) x.Value).ToList())
        End Function

        Public Function Envelope(content As XElement) As String
            Return New XDocument(New XElement(SoapEnv + "Envelope",
                New XAttribute(XNamespace.Xmlns + "soap", SoapEnv.NamespaceName), New XAttribute(XNamespace.Xmlns + "xsi", Xsi.NamespaceName),
                New XAttribute(XNamespace.Xmlns + "xsd", Xsd.NamespaceName), New XAttribute(XNamespace.Xmlns + "soapenc", SoapEnc.NamespaceName),
                New XElement(SoapEnv + "Body", content))).ToString(SaveOptions.DisableFormatting)
        End Function

        Public Function Fault(message As String) As String
            Return Envelope(New XElement(SoapEnv + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", message)))
        End Function
    End Class

    ''' <summary>An RPC/encoded reply: {ns}opResponse holding opReturn.</summary>
    Friend Shared Function RpcReply(ns As XNamespace, operation As String, value As Object) As XElement
        Return New XElement(ns + (operation & "Response"), New XAttribute(SoapEnv + "encodingStyle", SoapEnc.NamespaceName), EncodedValue(operation & "Return", value))
    End Function

    ''' <summary>A string, a string array, or a list of key/value pairs (a StructMap), SOAP-encoded.</summary>
    Friend Shared Function EncodedValue(name As String, value As Object) As XElement
        If value Is Nothing Then Return New XElement(name, New XAttribute(Xsi + "nil", "true"))
        If TypeOf value Is String Then Return New XElement(name, New XAttribute(Xsi + "type", "xsd:string"), value)
        If TypeOf value Is String() Then
            Dim items = CType(value, String())
            Return New XElement(name, New XAttribute(Xsi + "type", "soapenc:Array"), New XAttribute(SoapEnc + "arrayType", "xsd:string[" & items.Length & "]"),
                                items.Select(Function(s) EncodedValue("item", s)))
        End If
        Dim map = CType(value, List(Of KeyValuePair(Of String, String)))
        Dim wsTypes As XNamespace = "http://wstypes.newatlanta.com"
        Return New XElement(name, New XAttribute(XNamespace.Xmlns + "wst", wsTypes.NamespaceName), New XAttribute(Xsi + "type", "wst:StructMap"),
            New XElement("item", New XAttribute(Xsi + "type", "soapenc:Array"), New XAttribute(SoapEnc + "arrayType", "wst:StructMapItem[" & map.Count & "]"),
                map.Select(Function(p) New XElement("item", New XAttribute(Xsi + "type", "wst:StructMapItem"), EncodedValue("key", p.Key), EncodedValue("val", p.Value)))))
    End Function

End Class
