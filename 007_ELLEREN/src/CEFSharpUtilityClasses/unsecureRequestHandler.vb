Imports CefSharp
Imports System.Security.Cryptography.X509Certificates


Namespace CEFSharpUtilityClasses
''' <summary>
''' Every member returns False or Nothing or does nothing, so navigation, certificate, quota and
''' authentication decisions stay with the browser's built-in handling.
''' </summary>
Friend Class unsecureRequestHandler
    Implements IRequestHandler

    Public Function OnBeforeBrowse(browserControl As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, userGesture As Boolean, isRedirect As Boolean) As Boolean Implements IRequestHandler.OnBeforeBrowse
        ' False allows every navigation, including redirects and navigations without a user
        ' gesture.
        Return False
    End Function

    'by default Cef will not allow loading of a URL with an untrusted SSL certificate.  Returning False keeps that default handling.
    Public Function OnCertificateError(browserControl As IWebBrowser, browser As IBrowser, errorCode As CefErrorCode, requestUrl As String, sslInfo As ISslInfo, callback As IRequestCallback) As Boolean Implements IRequestHandler.OnCertificateError
        Return False
    End Function

    Public Function OnOpenUrlFromTab(browserControl As IWebBrowser, browser As IBrowser, frame As IFrame, targetUrl As String, targetDisposition As WindowOpenDisposition, userGesture As Boolean) As Boolean Implements IRequestHandler.OnOpenUrlFromTab
        ' False leaves new-tab and new-window link opens on the normal popup path.
        Return False
    End Function

    Public Function OnQuotaRequest(browserControl As IWebBrowser, browser As IBrowser, originUrl As String, newSize As Long, callback As IRequestCallback) As Boolean Implements IRequestHandler.OnQuotaRequest
        ' False rejects each storage quota request immediately, and the callback is not called.
        Return False
    End Function

    Public Sub OnRenderProcessTerminated(browserControl As IWebBrowser, browser As IBrowser, status As CefTerminationStatus) Implements IRequestHandler.OnRenderProcessTerminated
        ' nada
    End Sub

    Public Sub OnRenderViewReady(browserControl As IWebBrowser, browser As IBrowser) Implements IRequestHandler.OnRenderViewReady
        ' nada
    End Sub

    Public Function OnSelectClientCertificate(browserControl As IWebBrowser, browser As IBrowser, isProxy As Boolean, host As String, port As Integer, certificates As X509Certificate2Collection, callback As ISelectClientCertificateCallback) As Boolean Implements IRequestHandler.OnSelectClientCertificate
        ' False leaves client certificate selection to the browser's default behavior, and the
        ' callback is not used.
        Return False
    End Function

    Public Function GetResourceRequestHandler(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, isNavigation As Boolean, isDownload As Boolean, requestInitiator As String, ByRef disableDefaultHandling As Boolean) As IResourceRequestHandler Implements IRequestHandler.GetResourceRequestHandler
        ' No per-request handler is returned and disableDefaultHandling is not changed, so
        ' resource requests get default handling.
        Return Nothing
    End Function

    Public Function GetAuthCredentials(chromiumWebBrowser As IWebBrowser, browser As IBrowser, originUrl As String, isProxy As Boolean, host As String, port As Integer, realm As String, scheme As String, callback As IAuthCallback) As Boolean Implements IRequestHandler.GetAuthCredentials
        ' False cancels each HTTP or proxy authentication challenge instead of supplying
        ' credentials.
        Return False
    End Function

    Public Sub OnDocumentAvailableInMainFrame(chromiumWebBrowser As IWebBrowser, browser As IBrowser) Implements IRequestHandler.OnDocumentAvailableInMainFrame
        'nada
    End Sub
End Class
End Namespace
