' Stand-in for the two LMS servers self-paced testing (012) signs in to: the Acuity clicker service (/WebServices/Clicker)
' and the IGOR data warehouse (/WebServices/DataWarehouse.asmx), document/literal SOAP on 127.0.0.1 (HttpListener).
' One server holds what both serve; each service is a Partial file (Acuity.vb, Igor.vb).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq

Public Class LMSServer
    Implements IDisposable

    Friend Shared ReadOnly SoapEnv As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const SessionCookie As String = "LMSSESSION"

    ''' <summary>Signed-in sessions: cookie value to the user name.</summary>
    Private ReadOnly _sessions As New Dictionary(Of String, String)
    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _base As String

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _base = "http://127.0.0.1:" & port
        _listener.Prefixes.Add(_base & "/")
        _listener.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    ''' <summary>The address a user types as the LMS server.</summary>
    Public ReadOnly Property Url As String
        Get
            Return _base
        End Get
    End Property

    ''' <summary>One SOAP call: the operation (the body's first element) and its parameters by local name.</summary>
    Friend Class SoapCall
        Public ReadOnly Operation As String
        Public ReadOnly Element As XElement
        ''' <summary>The user name of the caller's session, Nothing when not signed in.</summary>
        Public SessionUser As String
        ''' <summary>A new session cookie to hand back.</summary>
        Public NewSession As String

        Public Sub New(text As String)
            Element = XDocument.Parse(text).Root.Element(SoapEnv + "Body").Elements().First()
            Operation = Element.Name.LocalName
        End Sub

        Public Function Text(name As String) As String
            Dim e = Element.Elements().FirstOrDefault(Function(x) x.Name.LocalName = name)
            Return If(e Is Nothing, Nothing, e.Value)
        End Function

        ''' <summary>The repeated elements of an array parameter.</summary>
        Public Function Items(name As String) As List(Of XElement)
            Return Element.Elements().Where(Function(x) x.Name.LocalName = name).ToList()
        End Function
    End Class

    ''' <summary>Starts a session for the user; the reply carries its cookie.</summary>
    Friend Sub SignIn(c As SoapCall, userName As String)
        c.NewSession = Guid.NewGuid().ToString("N")
        _sessions(c.NewSession) = userName
    End Sub

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim status As Integer = 200
            Dim body As String
            Dim c As SoapCall = Nothing
            Try
                Dim text As String
                Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                    text = reader.ReadToEnd()
                End Using
                c = New SoapCall(text)
                Dim cookie As Cookie = context.Request.Cookies(SessionCookie)
                SyncLock Me
                    If cookie IsNot Nothing Then _sessions.TryGetValue(cookie.Value, c.SessionUser)
                    Dim result As XElement
                    Select Case context.Request.Url.AbsolutePath
                        Case "/WebServices/Clicker"
                            result = Acuity(c)
                        Case "/WebServices/DataWarehouse.asmx"
                            result = Igor(c)
                        Case Else
                            Throw New InvalidOperationException("No service at " & context.Request.Url.AbsolutePath)
                    End Select
                    body = Envelope(result)
                End SyncLock
            Catch ex As Exception
                status = 500
                body = Envelope(New XElement(SoapEnv + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message)))
            End Try
            Try
                Dim response As HttpListenerResponse = context.Response
                response.StatusCode = status
                response.ContentType = "text/xml; charset=utf-8"
                If c IsNot Nothing AndAlso c.NewSession IsNot Nothing Then response.AppendHeader("Set-Cookie", SessionCookie & "=" & c.NewSession & "; Path=/")
                Dim data As Byte() = Encoding.UTF8.GetBytes(body)
                response.ContentLength64 = data.Length
                response.OutputStream.Write(data, 0, data.Length)
                response.Close()
            Catch ex As Exception
                ' The caller went away or the server was stopped.
            End Try
        End While
    End Sub

    Private Shared Function Envelope(content As XElement) As String
        Return New XDocument(New XElement(SoapEnv + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", SoapEnv.NamespaceName),
            New XElement(SoapEnv + "Body", content))).ToString(SaveOptions.DisableFormatting)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub

End Class
