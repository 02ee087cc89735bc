' HTTP client of the account server: Instance for the current API, Legacy for the participant and session API.
Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Two shared clients exist. Instance and Legacy return Nothing until Initialize or
''' InitializeLegacy has run. Calling either again replaces that client, and the cookies and proxy
''' set on the old one are lost.
''' </summary>
Friend Class TASRequest
    Implements ITASRequestHandler

    Private Shared _instance As TASRequest
    Private Shared _legacy As TASRequest

    Public url As String
    Public proxy As IWebProxy
    ''' <summary>
    ''' Only each cookie's name and value are sent, and they go out on every request whatever their
    ''' domain or path.
    ''' </summary>
    Public cookies As New List(Of Cookie)
    Private ReadOnly _applicationId As String

    Private Sub New(ByVal url As String, ByVal applicationId As String)
        Me.url = url
        _applicationId = applicationId
    End Sub

    Public Shared Sub Initialize(ByVal url As String, ByVal applicationId As String)
        _instance = New TASRequest(url, applicationId)
    End Sub

    Public Shared Sub InitializeLegacy(ByVal url As String, ByVal applicationId As String)
        _legacy = New TASRequest(url, applicationId)
    End Sub

    Public Shared ReadOnly Property Instance() As TASRequest
        Get
            Return _instance
        End Get
    End Property

    Public Shared ReadOnly Property Legacy() As TASRequest
        Get
            Return _legacy
        End Get
    End Property

    ''' <summary>
    ''' Sends the call with the API version, application id and the sign-in cookies, and returns the
    ''' reply text. An HTTP error status throws LorviLorException with that status.
    ''' </summary>
    Public Function Request(ByVal uri As String, ByVal version As String, ByVal method As String, ByVal body As String, Optional ByVal timeout As Integer = 10000) As String Implements ITASRequestHandler.Request
        ' Plain string concatenation with no separator added, so url and uri must agree on where
        ' the slash goes.
        Dim address As New Uri(url & uri)
        Dim web As HttpWebRequest = CType(WebRequest.Create(address), HttpWebRequest)
        web.Method = method
        ' HttpWebRequest.Timeout is in milliseconds, so the default waits 10 seconds.
        web.Timeout = timeout
        web.Proxy = proxy
        web.Accept = "application/json"
        web.Headers("X-Api-Version") = version
        web.Headers("X-Application-Id") = _applicationId
        If cookies.Count > 0 Then
            ' For example, cookies a=1 and b=2 give the header "a=1; b=2".
            web.Headers(HttpRequestHeader.Cookie) = String.Join("; ", cookies.Select(Function(c) c.Name & "=" & c.Value))
        End If
        ' Any method other than GET writes a body. A Nothing body is sent as zero bytes with
        ' ContentLength 0.
        If method <> "GET" Then
            Dim data As Byte() = Encoding.UTF8.GetBytes(If(body, ""))
            web.ContentType = "application/json"
            ' ContentLength must be set before the request stream is opened.
            web.ContentLength = data.Length
            Using stream As Stream = web.GetRequestStream()
                stream.Write(data, 0, data.Length)
            End Using
        End If
        Try
            Using response As WebResponse = web.GetResponse(), reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
            Throw LorviLorException.CreateException(CType(ex.Response, HttpWebResponse).StatusCode, address)
        End Try
    End Function
End Class
