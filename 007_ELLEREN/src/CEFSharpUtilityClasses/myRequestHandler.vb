Imports CefSharp
Imports CefSharp.WinForms
Imports System.Windows.Forms.Design

Namespace CEFSharpUtilityClasses
''' <summary>
''' Gives the browser one shared ResourceRequestHandler, built with the culture code, and re-raises
''' its Redirect event so listeners only need to subscribe here.
''' </summary>
Public Class myRequestHandler
	Implements IRequestHandler

	Public Event ProxyAuthentication(ByVal realm As String, ByRef result As Boolean)
	Public Event Redirect(ByVal newPage As String)

	Private _cultureCode As String

	Private _resourceRequestHandler As ResourceRequestHandler

	Public Sub New(cultureCode As String)
		_cultureCode = cultureCode

		_resourceRequestHandler = New ResourceRequestHandler(_cultureCode)
		' Subscribed once for the life of this object. The shared handler is only assigned in the
		' constructor, so this subscription is never moved to another handler.
		AddHandler _resourceRequestHandler.Redirect, AddressOf Me.RedirectHandler
	End Sub

	Private Sub RedirectHandler(ByVal newUrl As String)
		RaiseEvent Redirect(newUrl)
	End Sub

	''' <summary>
	''' False lets every navigation proceed, redirects included.
	''' </summary>
	Public Function OnBeforeBrowse(browserControl As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, userGesture As Boolean, isRedirect As Boolean) As Boolean Implements IRequestHandler.OnBeforeBrowse
		'// Perform any logic required to be performed before the browser request
		'// You can disable a request by returning true and notifying the callback of success/failure
		'// A custom schema is a good use of this place
		Return False
	End Function

	''' <summary>
	''' False makes CEF cancel the request when the certificate fails.
	''' </summary>
	Public Function OnCertificateError(browserControl As IWebBrowser, browser As IBrowser, errorCode As CefErrorCode, requestUrl As String, sslInfo As ISslInfo, callback As IRequestCallback) As Boolean Implements IRequestHandler.OnCertificateError
		Return False
	End Function

	Public Function OnOpenUrlFromTab(ByVal browserControl As IWebBrowser, browser As IBrowser, frame As IFrame, targetUrl As String, ByVal targetDisposition As WindowOpenDisposition, ByVal userGesture As Boolean) As Boolean Implements IRequestHandler.OnOpenUrlFromTab
		Return False
	End Function

	''' <summary>
	''' False turns down the storage quota request.
	''' </summary>
	Public Function OnQuotaRequest(browserControl As IWebBrowser, browser As IBrowser, originUrl As String, newSize As Long, ByVal callback As IRequestCallback) As Boolean Implements IRequestHandler.OnQuotaRequest
		Return False
	End Function

	Public Sub OnRenderProcessTerminated(browserControl As IWebBrowser, browser As IBrowser, status As CefTerminationStatus) Implements IRequestHandler.OnRenderProcessTerminated
		'// This event will be called on the CEF UI Thread so you'll need to use Invoke if you
		'// want to access any UI elements.

	End Sub

	Public Sub OnRenderViewReady(browserControl As IWebBrowser, browser As IBrowser) Implements IRequestHandler.OnRenderViewReady
		'// The render view is ready. In this event you can safely make CefSharp.Browser method calls (Eg, browser.SetZoomLevel(true)).
		'// This event will be called on the CEF UI Thread so you'll need to use Invoke if you
		'// want to access any UI elements.
	End Sub

	Public Function OnSelectClientCertificate(browserControl As IWebBrowser, browser As IBrowser, isProxy As Boolean, host As String, port As Integer, certificates As Security.Cryptography.X509Certificates.X509Certificate2Collection, callback As ISelectClientCertificateCallback) As Boolean Implements IRequestHandler.OnSelectClientCertificate
		Return False
	End Function

	''' <summary>
	''' Every request gets this same instance, whether it is a navigation or not. Anything it stores
	''' is shared across all requests and frames, and disableDefaultHandling stays False.
	''' </summary>
	Public Function GetResourceRequestHandler(chromiumWebBrowser As IWebBrowser, browser As IBrowser, frame As IFrame, request As IRequest, isNavigation As Boolean, isDownload As Boolean, requestInitiator As String, ByRef disableDefaultHandling As Boolean) As IResourceRequestHandler Implements IRequestHandler.GetResourceRequestHandler
		Return _resourceRequestHandler
	End Function

	''' <summary>
	''' False cancels the authentication request, so servers or proxies asking for credentials get
	''' none.
	''' </summary>
	Public Function GetAuthCredentials(chromiumWebBrowser As IWebBrowser, browser As IBrowser, originUrl As String, isProxy As Boolean, host As String, port As Integer, realm As String, scheme As String, callback As IAuthCallback) As Boolean Implements IRequestHandler.GetAuthCredentials
		'//Eg. Basic authentication
		Return False
	End Function

	Public Sub OnDocumentAvailableInMainFrame(chromiumWebBrowser As IWebBrowser, browser As IBrowser) Implements IRequestHandler.OnDocumentAvailableInMainFrame

	End Sub
End Class
End Namespace
