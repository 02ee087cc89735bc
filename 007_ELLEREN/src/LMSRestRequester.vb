' Sends JSON HTTP requests through one lazily created RequestApi and keeps the cookies returned by
' responses so later requests replay them. ConstructUri builds the address. Request attaches the
' stored cookies whose domain occurs in that address, writes the body and waits for the response.
' It then merges any returned cookies through AddCookie and reads the reply text. The cookie lists
' live on the shared instance, so they persist across calls until KillInstance drops it.
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Imports Turning.Repository

Friend Module LMSRestRequester
    'This class wants to be a singleton, but you can't create static classes inside a module
    Friend Class RequestApi
        ''' <summary>
        ''' HttpWebRequest.Timeout is in milliseconds, so this is ten seconds.
        ''' </summary>
        Friend Const DEFAULT_TIMEOUT As Long = 10000L
        ''' <summary>
        ''' Cookies replayed on every request; AddCookie matches entries by name plus domain.
        ''' </summary>
        Private _cookies As New List(Of Cookie)
        ''' <summary>
        ''' Keyed by cookie name and filled only by AddDomainCookie; AddCookie ignores any name
        ''' already present here.
        ''' </summary>
        Private _domaincookies As New SortedList(Of String, Cookie)
        Public jsonSettings As JsonSerializerSettings
        Public Shared ReadOnly jsonDateConverter As New IsoDateTimeConverter
        Private Shared _instance As RequestApi = Nothing

        ''' <summary>
        ''' The next Instance access builds a fresh object with empty cookie lists.
        ''' </summary>
        Public Shared Sub KillInstance()
            _instance = Nothing
        End Sub
        Public Shared ReadOnly Property Instance() As RequestApi
            Get
                If _instance Is Nothing Then _instance = New RequestApi
                Return _instance
            End Get
        End Property
        Private Sub New()
            jsonSettings = New JsonSerializerSettings
            ' With these settings, null and default-valued members are left out of serialized
            ' JSON, and dates use ISO 8601 text.
            jsonSettings.NullValueHandling = NullValueHandling.Ignore
            jsonSettings.DefaultValueHandling = DefaultValueHandling.Ignore
            jsonSettings.Converters.Add(jsonDateConverter)
        End Sub

        Public Shared Function ConstructUri(host As String, path As String, parameters As List(Of DictionaryEntry))
            Dim url As String
            If host.EndsWith("/") AndAlso path.StartsWith("/") Then url = host & path.Substring(1) _
            Else If Not host.EndsWith("/") AndAlso Not path.StartsWith("/") Then url = host & "/" & path _
            Else url = host & path

            Dim parameterString As String = Nothing
            If Not parameters Is Nothing Then
                For Each de As DictionaryEntry In parameters

                    ' The first pair gets "?" and later pairs get "&". Values are cast to String
                    ' and escaped, but keys go in raw. A null or empty list leaves parameterString
                    ' Nothing, so the bare url is returned.
                    If parameterString Is Nothing Then parameterString = "?" & de.Key & "=" & Uri.EscapeDataString(CType(de.Value, String)) _
                    Else parameterString &= "&" & de.Key & "=" & Uri.EscapeDataString(CType(de.Value, String))
                Next
            End If
            Return url & parameterString
        End Function

        ''' <summary>
        ''' Returns the response body, or Nothing when the reply is gzip-encoded.
        ''' </summary>
        Public Function Request(uri As String, method As String, body As String, _
                                       Optional timeout As Integer = DEFAULT_TIMEOUT) As String
            Dim resp As HttpWebResponse = Nothing
            Dim respText As String = Nothing
            Dim reqText As String = body

            Dim req As HttpWebRequest = CType(WebRequest.Create(uri), HttpWebRequest)
            req.Timeout = timeout
            req.Method = method
            ' Sends the running process's Windows credentials when the server asks for them.
            req.UseDefaultCredentials = True
            req.ContentType = "application/json"
            req.Accept = "application/json"

            'Send through the cookies we've most recently gotten (if we have any)
            If _cookies IsNot Nothing Then
                If req.CookieContainer Is Nothing Then req.CookieContainer = New CookieContainer
                For Each c As Cookie In _cookies
                    ' A plain substring test on the whole URI, so the domain text matching
                    ' anywhere, even in the query, counts.
                    If uri.Contains(c.Domain) Then 'only send cookies for the domains the cookies are from
                        Try   'add one at a time so that one badly formed cookie doesn't destroy the whole thing
                            ' Each cookie is rebuilt with path "/" and bound to the request URI.
                            req.CookieContainer.Add(req.RequestUri, New Cookie(c.Name, c.Value, "/", c.Domain))
                        Catch ex As Exception
                            TTLog.LogMessage(TTLog.LogEventType.Error, c.Name, ex.Message & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                Next
            End If

            ' Without a body, ContentLength 0 lets the request go out empty. Otherwise the body
            ' must be written before GetResponse is called.
            If reqText Is Nothing Then req.ContentLength = 0 _
            Else WriteRequestStream(req, reqText)

            'Send the Http Request out
            Try
                resp = CType(req.GetResponse, HttpWebResponse)
                If resp.Cookies.Count > 0 Then
                    ' Only cookie names are logged, not their values.
                    TTLog.LogMessage(TTLog.LogEventType.Informational, "Cookies update", JsonConvert.SerializeObject(resp.Cookies.Cast(Of Cookie)().Select(Function(ck) ck.Name), Newtonsoft.Json.Formatting.Indented))
                    For Each cookie As Cookie In resp.Cookies
                        AddCookie(cookie)
                    Next
                End If
            Catch ex As WebException
                ' Error statuses such as 4xx and 5xx land here with a response attached. Its body
                ' is logged, and the exception is always rethrown to the caller.
                resp = CType(ex.Response, HttpWebResponse)
                req.Abort()

                If resp IsNot Nothing Then
                    TTLog.LogTrace(TTLog.LogEventType.Error, "Common Server Request error: " & CInt(resp.StatusCode), New StreamReader(resp.GetResponseStream).ReadToEnd)
                Else
                    TTLog.LogTrace(TTLog.LogEventType.Error, "Error communicating with '" & req.RequestUri.ToString & "': " & ex.Message, ex.StackTrace)
                End If
                Throw ex
            End Try
            'Open one end of the pipe to get the data
            respText = ReadResponseStream(resp)
            Return respText
        End Function
        Private Function ReadResponseStream(webResponse As WebResponse) As String
            Dim resultString As String = Nothing
            ' Note: gzip-encoded responses are not read; compression is kept turned off
            '          until a performance problem is actually reported from the wire.
            If String.Compare(webResponse.Headers("Content-Encoding"), "gzip", True) <> 0 Then
                Try
                    resultString = New StreamReader(webResponse.GetResponseStream()).ReadToEnd()
                Finally
                    webResponse.Close()
                End Try
            End If
            Return resultString
        End Function

        ''' <summary>
        ''' Emits two uppercase hex digits per byte, e.g. 10 gives "0A" and 255 gives "FF".
        ''' </summary>
        Private Function GetHexString(data As Byte()) As String
            Dim s As New StringBuilder
            For Each b As Byte In data
                If b < 16 Then
                    s.Append("0" & Hex(b))
                Else
                    s.Append(Hex(b) & "")
                End If
            Next
            Return s.ToString
        End Function

        Private Sub WriteRequestStream(webRequest As WebRequest, body As String)
            ' Note: gzip-encoded requests are not written; compression is kept turned off
            '          until a performance problem is actually reported from the wire.
            If webRequest.Headers("Content-Encoding") <> "gzip" Then
                Dim reqStream As IO.Stream = webRequest.GetRequestStream()
                Dim bodyBytes As Byte() = Encoding.UTF8.GetBytes(body)
                reqStream.Write(bodyBytes, 0, bodyBytes.Length)
                reqStream.Close()
            End If
        End Sub
        ''' <summary>
        ''' Drops every stored cookie with this name, whatever its domain, then stores a copy scoped
        ''' to the URL's domain. Recording the original in _domaincookies makes AddCookie ignore
        ''' later cookies of that name.
        ''' </summary>
        Private Sub AddDomainCookie(cookie As Net.Cookie, url As String)
            RemoveCookie(cookie.Name)
            _cookies.Add(New Cookie(cookie.Name, cookie.Value, Nothing, ExtractDomainFromURL(New Uri(url))))
            If Not _domaincookies.ContainsKey(cookie.Name) Then
                _domaincookies.Add(cookie.Name, cookie)
            Else
                _domaincookies(cookie.Name) = cookie
            End If
        End Sub

        Private Sub RemoveCookie(name As String)
            Dim index As Integer = 0
            ' The index advances only when nothing was removed, so adjacent duplicates are all
            ' deleted.
            While index < _cookies.Count
                If String.Equals(_cookies(index).Name, name) Then
                    _cookies.RemoveAt(index)
                Else
                    index += 1
                End If
            End While
        End Sub
        ''' <summary>
        ''' A cookie with the same name and domain has its value overwritten in place; any other
        ''' cookie is appended.
        ''' </summary>
        Public Sub AddCookie(cookie As Net.Cookie)
            If Not _domaincookies.ContainsKey(cookie.Name) Then
                For Each storedCookie As Cookie In _cookies
                    If storedCookie.Name = cookie.Name AndAlso storedCookie.Domain = cookie.Domain Then
                        storedCookie.Value = cookie.Value
                        Return
                    End If
                Next
                _cookies.Add(cookie)
            End If
        End Sub

        Private Function ExtractDomainFromURL(myUri As Uri) As String
            Dim hostAddress As Net.IPAddress = Nothing
            ' IP hosts and single-label hosts such as "localhost" are returned unchanged.
            If Net.IPAddress.TryParse(myUri.Host, hostAddress) Then
                Return myUri.Host
            ElseIf Not myUri.Host.Contains(".") Then
                Return myUri.Host
            End If
            Return myUri.Host.Substring(myUri.Host.IndexOf("."))
        End Function
    End Class

End Module
