Imports CefSharp

Namespace CEFSharpUtilityClasses
Public Class ResourceRequestHandler
    Implements IResourceRequestHandler
    ''' <summary>
    ''' Culture code added as the Accept-Language value of each request in OnBeforeResourceLoad; it
    ''' is set once in the constructor and not changed afterwards.
    ''' </summary>
    Private _cultureCode As String

    ''' <summary>
    ''' Raised from OnResourceRedirect with the redirect target; the argument is passed by value, so
    ''' handlers can see the new URL but cannot change where the redirect goes.
    ''' </summary>
    Public Event Redirect(newUrl As String)

    Private cookieFilter As ICookieAccessFilter

    Public Sub New(cultureCode As String)
        _cultureCode = cultureCode
    End Sub

    Public Sub OnResourceRedirect(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, response As IResponse, ByRef newUrl As String) Implements IResourceRequestHandler.OnResourceRedirect
        ' newUrl is ByRef here but is only read, so the redirect continues to the URL the browser
        ' supplied.
        RaiseEvent Redirect(newUrl)
    End Sub

    Public Sub OnResourceLoadComplete(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, response As IResponse, status As UrlRequestStatus, receivedContentLength As Long) Implements IResourceRequestHandler.OnResourceLoadComplete
    End Sub

    Public Function GetCookieAccessFilter(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest) As ICookieAccessFilter Implements IResourceRequestHandler.GetCookieAccessFilter
        Return cookieFilter
    End Function

    Public Function OnBeforeResourceLoad(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, callback As IRequestCallback) As CefReturnValue Implements IResourceRequestHandler.OnBeforeResourceLoad

        'add the accept-language header to the request
        Dim newHeaders As System.Collections.Specialized.NameValueCollection = request.Headers

        ' NameValueCollection.Add appends rather than replaces, so a request that already has
        ' Accept-Language "en-US" with _cultureCode "de-DE" ends up sending "en-US,de-DE".
        newHeaders.Add("Accept-Language", _cultureCode)

        ' Assigns the collection back through the Headers setter so the added entry is applied to
        ' the request.
        request.Headers = newHeaders

        ' Continue lets the load go ahead at once, and the callback is not used.
        Return CefReturnValue.Continue
    End Function

    Public Function GetResourceHandler(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest) As IResourceHandler Implements IResourceRequestHandler.GetResourceHandler
        ' No custom resource handler is given, so each resource loads through the browser's normal
        ' network path.
        Return Nothing
    End Function

    Public Function OnResourceResponse(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, response As IResponse) As Boolean Implements IResourceRequestHandler.OnResourceResponse
        Return False
    End Function

    Public Function GetResourceResponseFilter(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, response As IResponse) As IResponseFilter Implements IResourceRequestHandler.GetResourceResponseFilter
        Return Nothing
    End Function

    Public Function OnProtocolExecution(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest) As Boolean Implements IResourceRequestHandler.OnProtocolExecution
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub
End Class
End Namespace
