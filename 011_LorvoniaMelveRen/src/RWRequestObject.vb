''' <summary>
''' Sends one TurningCommMessage to the server over HTTP for its owning ResponseWareServer and turns
''' the outcome into a ResponseWareException, or Nothing on success. HandleMessage builds each
''' request from the owner's URLs, proxy, cookies and JSON settings. It writes the body through
''' WriteRequestStream, which sends it gzipped when the header is set, or through
''' WriteFormRequestStream for multipart uploads. It reads replies through ReadResponseStream and
''' hands them to the message. Every attempt is timed in the owner's Status, and the loop repeats
''' until the message has a Result or its retry count reaches zero.
''' </summary>
Friend Class RWRequestObject
    ''' <summary>
    ''' Every request reads the owner's URLs, proxy, cookies, JSON settings and Status object, so a
    ''' Nothing owner fails on the first HandleMessage call.
    ''' </summary>
    Dim _owner As ResponseWareServer

    Sub New(owner As ResponseWareServer)
        _owner = owner
    End Sub

    Private Function ReadResponseStream(webResponse As Net.WebResponse) As String
        ' The header is compared without regard to case, and a missing header never equals "gzip",
        ' so such replies are read as plain text.
        If String.Compare(webResponse.Headers("Content-Encoding"), "gzip", True) = 0 Then
            Dim uncompressedStream As New IO.Compression.GZipStream(webResponse.GetResponseStream, IO.Compression.CompressionMode.Decompress)
            ReadResponseStream = New IO.StreamReader(uncompressedStream).ReadToEnd
            uncompressedStream.Close()
            webResponse.GetResponseStream.Close()
        Else
            ReadResponseStream = New IO.StreamReader(webResponse.GetResponseStream).ReadToEnd
            webResponse.GetResponseStream.Close()
        End If
    End Function

    Private Sub WriteRequestStream(webRequest As Net.WebRequest, body As String)
        ' The choice rests on the header that HandleMessage adds before calling here, so the
        ' caller decides whether the body is compressed.
        If webRequest.Headers("Content-Encoding") = "gzip" Then
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(body)
            Dim compressedStream As New IO.Compression.GZipStream(webRequest.GetRequestStream, IO.Compression.CompressionMode.Compress)
            compressedStream.Write(bytes, 0, bytes.Length)
            ' Closing the GZipStream writes the gzip trailer, so it must happen before the request
            ' stream closes or the server gets an incomplete body.
            compressedStream.Close()
            webRequest.GetRequestStream.Close()
        Else
            Dim requestStream As IO.Stream
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(body)
            requestStream = webRequest.GetRequestStream
            requestStream.Write(bytes, 0, bytes.Length)
            requestStream.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds a multipart/form-data body: a "json" part holding the serialized message, then one
    ''' JPEG part per dictionary entry, then the closing boundary. An empty dictionary yields just
    ''' the json part.
    ''' </summary>
    Private Sub WriteFormRequestStream(webRequest As Net.WebRequest, body As String, multiPartData As Dictionary(Of String, Byte()))
        Dim formDataBoundary As String = "----------"
        ' The current tick count makes the boundary differ from request to request.
        Dim boundary As String = formDataBoundary & DateTime.Now.Ticks
        Dim startBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(vbCrLf & "--" & boundary & vbCrLf)
        Dim endBytesBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(vbCrLf & "--" & boundary & "--" & vbCrLf)
        Dim headerblockstart As Byte() = System.Text.Encoding.ASCII.GetBytes("--" & boundary & vbCrLf)

        ' The content type must be set before GetRequestStream, because HttpWebRequest rejects
        ' header changes once the stream has been obtained.
        webRequest.ContentType = "multipart/form-data; boundary=" & boundary
        Dim requestStream As IO.Stream = webRequest.GetRequestStream
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes($"Content-Disposition: form-data; name=""{"json"}""{vbCrLf}{vbCrLf}{body}")


        requestStream.Write(startBytes, 0, startBytes.Length)
        requestStream.Write(bytes, 0, bytes.Length)

        'Write the files 
        For Each key As String In multiPartData.Keys
            Dim bytesRead As Integer = 0
            Dim buffer(2047) As Byte
            ' Every file part is named by its dictionary key but always carries the fixed filename
            ' hotspotimage.jpg and type image/jpeg.
            Dim headerbytes As Byte() = System.Text.Encoding.UTF8.GetBytes($"Content-Disposition: form-data; name=""{key}""; filename=""{"hotspotimage.jpg"}"" {vbCrLf}Content-Type: image/jpeg{vbCrLf}{vbCrLf}")
            requestStream.Write(startBytes, 0, startBytes.Length)

            requestStream.Write(headerbytes, 0, headerbytes.Length)
            Dim filedata As Byte() = multiPartData(key)
            ' The bytes are copied in 2048-byte chunks. For example, a 5000-byte image goes out as
            ' 2048, 2048 and 904 bytes, and the next Read returns 0 and ends the loop.
            Using fileStream As New IO.MemoryStream(filedata)
                bytesRead = fileStream.Read(buffer, 0, buffer.Length)
                While (bytesRead <> 0)
                    requestStream.Write(buffer, 0, bytesRead)
                    bytesRead = fileStream.Read(buffer, 0, buffer.Length)
                End While
            End Using
        Next

        ' The trailing "--" after the boundary marks the end of the multipart body.
        requestStream.Write(endBytesBytes, 0, endBytesBytes.Length)
        requestStream.Close()
    End Sub

    ''' <summary>
    ''' Returns Nothing when the message succeeded, either directly or through the polling-closed
    ''' case. Otherwise it returns the last failure seen once retries run out or a non-retryable
    ''' error stops the loop.
    ''' </summary>
    Public Function HandleMessage(message As TurningCommMessage) As ResponseWareServer.ResponseWareException
        Dim request As Net.HttpWebRequest
        Dim response As Net.HttpWebResponse = Nothing
        Dim responseBody As String
        Dim status As RWStatus.MessageStatus = Nothing
        Dim exception As ResponseWareServer.ResponseWareException = Nothing

        ' A success sets message.Result, and some failures set RetryCount to 0, so either one ends
        ' the loop.
        Do While message.RetryCount > 0 AndAlso message.Result Is Nothing
            exception = Nothing
            ' Legacy messages go to the instructor URL and all others go to the base URL, with
            ' message.Uri appended in both cases.
            If message.UseLegacy Then
                request = Net.WebRequest.Create(_owner._instructorUrl & message.Uri)
            Else
                request = Net.WebRequest.Create(_owner._baseUrl & message.Uri)
            End If
            Try
                request.Timeout = ResponseWareServer.DEFAULT_TIMEOUT
                request.Method = message.Method
                request.Proxy = _owner._proxy
                request.ContentType = "application/json"
                request.Accept = "application/json"
                request.Headers.Add("Api-Version", message.APIVersion)
                request.Headers.Add("Accept-Encoding", "gzip")
                request.Headers.Add("Application-Id", ResponseWareServer.APPLICATION_KEY)
                request.Headers.Add("Application-Secret", ResponseWareServer.GetSecret())
                ' The owner's cookies are copied into a fresh container on each attempt with path
                ' "/" and the domain taken from the request's URI.
                If _owner._cookies IsNot Nothing Then
                    If request.CookieContainer Is Nothing Then request.CookieContainer = New Net.CookieContainer
                    For Each cookie As Net.Cookie In _owner._cookies
                        request.CookieContainer.Add(New Uri(_owner._instructorUrl & " /"), New Net.Cookie(cookie.Name, cookie.Value, "/", _owner.ExtractDomainFromURL(request.RequestUri)))
                    Next
                End If

                Try
                    ResponseWareServer.RaiseLogEvent("Sending message " & message.type, Nothing)
                    ' Creates the timing record for this attempt. The same record is finished on
                    ' either the success or the failure path below.
                    status = _owner.Status.SendingMessage(message.type)
                    status.RetryCount = message.RetryCount
                    Dim body As String = Newtonsoft.Json.JsonConvert.SerializeObject(message, Newtonsoft.Json.Formatting.None, _owner._jsonSettings)
                    ' An empty body gets no Content-Encoding header, so WriteRequestStream writes
                    ' it uncompressed. A multipart body is always written uncompressed.
                    If Not String.IsNullOrEmpty(body) AndAlso Not message.IsMultiPartFileRequest Then
                        'We have a body to write out.
                        request.Headers.Add("Content-Encoding", "gzip")
                    End If
                    If message.IsMultiPartFileRequest = True Then
                        WriteFormRequestStream(request, body, message.GetMultiPartFileData)
                    Else
                        WriteRequestStream(request, body)
                    End If
                    ' HttpWebRequest throws a WebException for non-2xx replies, so error statuses
                    ' are handled in the Catch below.
                    response = request.GetResponse

                    ' The reply body is read only when the message can consume it. Otherwise it is
                    ' left unread until the response is closed.
                    If (message.CanHandleBody) Then
                        responseBody = ReadResponseStream(response)
                        message.HandleBody(responseBody)
                    End If
                    status.Success = True
                    status.EndTime = Now
                    ' The elapsed time in milliseconds feeds the running average and the histogram
                    ' buckets in RWStatus.
                    _owner.Status.AddHTTPResponse((status.EndTime - status.StartTime).TotalMilliseconds)
                    ResponseWareServer.RaiseLogEvent("Sent message " & message.type, Nothing)
                Catch ex As net.WebException
                    ' ex.Response carries the server's error reply when there is one, so the
                    ' status-code checks below can still classify it.
                    response = ex.Response
                    If ex.Status = Net.WebExceptionStatus.Timeout Then
                        exception = New ResponseWareServer.ResponseWareException(ErrorCodes.TIME_OUT, Nothing)
                    End If
                End Try
                ' No response at all means a connection-level failure. It stays TIME_OUT if the
                ' Catch recognized a timeout and becomes UNKNOWN_ERROR otherwise.
                If response Is Nothing Then
                    If exception Is Nothing Then
                        exception = New ResponseWareServer.ResponseWareException(ErrorCodes.UNKNOWN_ERROR, Nothing)
                    End If
                ElseIf response.StatusCode = Net.HttpStatusCode.BadRequest Then
                    ' A 400 reply holds a JSON event whose content decides the error code, so the
                    ' body is always read here even when the message cannot handle it.
                    responseBody = ReadResponseStream(response)
                    If message.CanHandleBody Then
                        message.HandleBody(responseBody)
                    End If
                    exception = ResponseWareServer.ResponseWareException.GetErrorResult(Newtonsoft.Json.JsonConvert.DeserializeObject(Of TurningCommEvent)(responseBody, _owner._responsewareJsonConverter, _owner._jsonDateConverter))
                ElseIf response.StatusCode < 200 Or response.StatusCode >= 300 Then
                    ' Maps other non-2xx statuses to codes. For example, 413 becomes
                    ' VALIDATION_ERROR, which lets a StartQuestionPollingMessage retry without its
                    ' HTML.
                    Select Case response.StatusCode
                        Case Net.HttpStatusCode.RequestTimeout
                            exception = New ResponseWareServer.ResponseWareException(ErrorCodes.TIME_OUT, Nothing)
                        Case Net.HttpStatusCode.MethodNotAllowed
                            exception = New ResponseWareServer.ResponseWareException(ErrorCodes.BAD_REQUEST, Nothing)
                        Case Net.HttpStatusCode.Unauthorized
                            exception = New ResponseWareServer.ResponseWareException(ErrorCodes.UNAUTHORIZED, Nothing)
                        Case Net.HttpStatusCode.InternalServerError
                            exception = New ResponseWareServer.ResponseWareException(ErrorCodes.INTERNAL_ERROR, Nothing)
                        Case Net.HttpStatusCode.ProxyAuthenticationRequired
                            exception = New ResponseWareServer.ResponseWareException(ErrorCodes.PROXY_AUTHENTICATION_FAILED, Nothing)
                        Case Net.HttpStatusCode.RequestEntityTooLarge
                            exception = New ResponseWareServer.ResponseWareException(ErrorCodes.VALIDATION_ERROR, Nothing)
                        Case Net.HttpStatusCode.BadGateway
                            exception = New ResponseWareServer.ResponseWareException(ErrorCodes.BAD_GATEWAY, Nothing)
                        Case Else
                            exception = New ResponseWareServer.ResponseWareException(ErrorCodes.UNKNOWN_ERROR, Nothing)
                    End Select
                End If
                ' The response is closed so its connection goes back to the pool.
                If response IsNot Nothing Then response.Close()
                ' Only a clean attempt marks success, and the new Result ends the loop.
                If exception Is Nothing Then
                    message.Result = ResponseWareResult.CreateSuccess
                End If
            Catch ex As Net.WebException
                ' Reached for WebExceptions thrown outside the inner Try. The failure state is
                ' mapped to a code, and anything unrecognized becomes UNKNOWN_ERROR.
                Select Case ex.Status
                    Case Net.WebExceptionStatus.NameResolutionFailure
                        exception = New ResponseWareServer.ResponseWareException(ErrorCodes.NAME_RESOLUTION_FAILED, Nothing)
                    Case Net.WebExceptionStatus.ProxyNameResolutionFailure
                        exception = New ResponseWareServer.ResponseWareException(ErrorCodes.PROXY_RESOLUTION_FAILED, Nothing)
                    Case Net.WebExceptionStatus.Timeout
                        exception = New ResponseWareServer.ResponseWareException(ErrorCodes.TIME_OUT, Nothing)
                    Case Else
                        exception = New ResponseWareServer.ResponseWareException(ErrorCodes.UNKNOWN_ERROR, Nothing)
                End Select
                ResponseWareServer.RaiseErrorLogEvent("Web Error sending " & message.type, "RunUrl = " & request.RequestUri.ToString)
            Catch ex As Exception
                ' Any other exception becomes UNKNOWN_ERROR and then goes through the same retry
                ' rules below.
                exception = New ResponseWareServer.ResponseWareException(ErrorCodes.UNKNOWN_ERROR, Nothing)
                ResponseWareServer.RaiseErrorLogEvent("General Error sending " & message.type, "RunUrl = " & request.RequestUri.ToString)
            End Try

            If exception IsNot Nothing Then
                ' status stays Nothing if the failure happened before SendingMessage ran, so there
                ' is no timing to record then.
                If status IsNot Nothing Then
                    status.Success = False
                    status.EndTime = Now
                    _owner.Status.AddHTTPResponse((status.EndTime - status.StartTime).TotalMilliseconds)
                End If
                ResponseWareServer.RaiseErrorLogEvent("Error sending " & message.type, exception.Message)
                ' A timeout uses up one retry. A 502 leaves the retry count unchanged and logs a
                ' 502 entry, so the loop sends the message again.
                If exception.FailureCode = ErrorCodes.TIME_OUT Then
                    message.RetryCount -= 1
                ElseIf exception.FailureCode = ErrorCodes.BAD_GATEWAY Then
                    'Nothing to do but retry error.
                    _owner.Status.Log502(status)
                Else
                    ' Closing polling or changing presentation mode while polling is already
                    ' closed counts as success and clears the owner's wait-for-queue flag.
                    If exception.FailureCode = ErrorCodes.POLLING_CLOSED AndAlso (TypeOf message Is ClosePollingMessage OrElse TypeOf message Is PresentationModeMessage) Then
                        'Not an error.
                        message.Result = ResponseWareResult.CreateSuccess
                        _owner._waitingForQueueClear = False
                        exception = Nothing
                        ' Result is now set, so the loop condition fails and the function returns
                        ' Nothing.
                        Continue Do
                    End If
                    If exception.FailureCode = ErrorCodes.VALIDATION_ERROR AndAlso TypeOf message Is StartQuestionPollingMessage Then
                        'There is a known issue with some of the client devices that can cause images to
                        'be sent that the device cannot read.  When this happens, we get a VALIDATION_ERROR
                        'from the server.  To compensate, we will resend the question without the images.
                        'In some cases we have missed question images, but at least the question goes out.
                        Dim msg As StartQuestionPollingMessage = message
                        ' Dropping the question HTML removes the images. The next pass serializes
                        ' the question again without them, and this uses up one retry.
                        msg.question.html = Nothing
                        message.RetryCount -= 1
                    Else
                        ' All other failures end the loop at once, with no further retries.
                        message.RetryCount = 0
                    End If
                End If
            End If
        Loop
        Return exception
    End Function

End Class
