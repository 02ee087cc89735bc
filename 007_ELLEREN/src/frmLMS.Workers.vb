Imports Newtonsoft.Json
Imports CefSharp.WinForms
Imports CefSharp
Imports System.Web.Script.Serialization
Imports System.Uri
Imports System.Net
Imports System.IO
Imports Turning.Repository

Partial Public Class frmLMS
    Inherits System.Windows.Forms.Form

#Region "Members"
#End Region

#Region "Login page handling"
	' Cache the pointer to the chrome window so we can set it to be visible
	' when needed.

	Public Sub DisplayLoginPage(ByVal url As String)
		' The browser is created once, on the first call, and kept in brwLogin. Every later call
		' reuses it and only navigates, so the handlers and the panel placement below are set up
		' exactly once.
		If brwLogin Is Nothing Then
			' Create the chromium web browser filling the parent control
			brwLogin = New ChromiumWebBrowser(url)
			' Docking to Fill makes the browser follow pnlAltLogin when HandleShowLoginState
			' anchors the panel and makes the form sizable.
			brwLogin.Dock = DockStyle.Fill

			' Put the context menu handler in to provide custom right click handling.
			brwLogin.MenuHandler = New CEFSharpUtilityClasses.myMenuHandler

			' Register the request handler for the browser.
			brwLogin.RequestHandler = New CEFSharpUtilityClasses.unsecureRequestHandler

			' Adding the browser to the panel is what puts it on screen. Its FrameLoadStart,
			' FrameLoadEnd and LoadError events then drive the handlers further down.
			pnlAltLogin.Controls.Add(brwLogin)
		Else
			' This is the reuse path. The existing browser loads the new address, and the
			' resulting FrameLoadEnd starts a fresh login check.
			brwLogin.Load(url)
		End If
		' This is logged on both paths, so each request to show a login page leaves one debug
		' entry with its URL.
		TTLog.LogMessage(TTLog.LogEventType.Debug, "Attempting to Display Login Page", url)
	End Sub

	''' <summary>
	''' This parameterless delegate type marshals both HandleShowLoginState and HandleShowLoginError
	''' onto the form's thread through Invoke.
	''' </summary>
	Public Delegate Sub ShowLoginState()

	''' <summary>
	''' This undoes HandleHideLoginState. It hides the loading image, re-enables the back and cancel
	''' buttons and raises the browser to the front.
	''' </summary>
	Private Sub HandleShowLoginState()
		loadImage.Visible = False
		btnaltloginback.Enabled = True
		btnaltloginCancel.Enabled = True
		If brwLogin IsNot Nothing Then
			brwLogin.Visible = True
			brwLogin.BringToFront()
		End If
		If pnlAltLogin.Visible Then
			' The outer window size is the non-client overhead plus the panel plus equal margins
			' on both sides. For example, Width 816 with ClientSize.Width 800, panel Left 10 and
			' panel Width 600 gives 16 + 20 + 600 = 636.
			ChangeSize(New Size(Me.Width - Me.ClientSize.Width + (pnlAltLogin.Left * 2) + pnlAltLogin.Width,
				Me.Height - Me.ClientSize.Height + pnlAltLogin.Height + (pnlAltLogin.Top * 2)))
			' Once sized to the panel, the form becomes resizable. The four-way anchor below then
			' lets the panel and the docked browser grow with it.
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
			Me.ShowIcon = False
			pnlAltLogin.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
		End If
	End Sub

	''' <summary>
	''' StartLoginCheck uses this delegate type to run HandleHideLoginState on the form's thread.
	''' </summary>
	Public Delegate Sub HideLoginState()

	''' <summary>
	''' The form's controls are restored before the localized failure message opens, so the user can
	''' go back or cancel after dismissing it.
	''' </summary>
	Private Sub HandleShowLoginError()
		HandleShowLoginState()
		CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.BrowserSSOFailure, MsgBoxStyle.OkOnly, "", Nothing, "OK")
	End Sub

	''' <summary>
	''' This shows the loading image in front of the browser and disables back and cancel while a
	''' loaded page is being examined.
	''' </summary>
	Private Sub HandleHideLoginState()
		loadImage.BringToFront()
		loadImage.Visible = True
		btnaltloginback.Enabled = False
		btnaltloginCancel.Enabled = False
		If brwLogin IsNot Nothing Then
			brwLogin.Visible = False
		End If
	End Sub

	''' <summary>
	''' Example: navPath "/Home" and matchPath "home" fail the case-sensitive Contains. After the
	''' slash is prepended, "/home" equals "/Home" when case is ignored, so the result is True.
	''' </summary>
	Private Function DoPathsMatch(ByVal navPath As String, ByVal matchPath As String) As Boolean
		' We want to allow the match path to match the navigation path, but also to have either
		' the leading / or not or to be trailed with other URL parameters.  This code is designed
		' to match the AbsolutePath property of the URI as set by the LMS or LTI service.
		If navPath.Contains(matchPath) Then
			Return True
		End If

		If (matchPath IsNot Nothing) Then
			If Not matchPath.StartsWith("/") Then
				matchPath = "/" & matchPath
			End If
		End If
		' This comparison is whole-string equality that ignores case under the current culture.
		' Unlike the Contains test, it does not accept extra text around the match path.
		Return String.Equals(navPath, matchPath, StringComparison.CurrentCultureIgnoreCase)
	End Function

	Private Sub btnVerify_Click(sender As System.Object, e As System.EventArgs) Handles btnVerify.Click
		' This rebuilds the SSO login page address from the form's base uri and reloads it in the
		' existing browser. It therefore relies on DisplayLoginPage having already created
		' brwLogin.
		Dim currentUrl As String = LMSRestRequester.RequestApi.ConstructUri(uri.ToString, objILMSService.SSOLoginPage, Nothing)
		brwLogin.Load(currentUrl)
		TTLog.LogMessage(TTLog.LogEventType.Debug, "Attempting to verify login", currentUrl)
	End Sub

	Private Sub brwLogin_FrameLoadStart(ByVal sender As System.Object, ByVal e As CefSharp.FrameLoadStartEventArgs) Handles brwLogin.FrameLoadStart
		' Main-frame and subframe starts are only logged under different labels. No login logic
		' runs here.
		If e.Frame.IsMain Then
			TTLog.LogMessage(TTLog.LogEventType.Debug, "Frame Load Start", e.Url)
		Else
			TTLog.LogMessage(TTLog.LogEventType.Debug, "Subframe Load Start", e.Url)
		End If
	End Sub

	Private Sub brwLogin_LoadError(ByVal sender As System.Object, ByVal e As CefSharp.LoadErrorEventArgs) Handles brwLogin.LoadError
		TTLog.LogMessage(TTLog.LogEventType.Debug, "LoadError of " & e.ErrorCode & " '" & e.ErrorText & "'", e.FailedUrl)
		' Only a main-frame failure switches back to the login state and shows the error. Failed
		' subframes are logged above and otherwise ignored.
		If e.Frame.IsMain Then
			Me.Invoke(New ShowLoginState(AddressOf HandleShowLoginError))
		End If
	End Sub

	''' <summary>
	''' This delegate lets FrameLoadEnd queue StartLoginCheck onto the form's thread with the URL
	''' that just finished loading.
	''' </summary>
	Private Delegate Sub StartLoginCheckDelegate(ByVal currentUrl As String)

	''' <summary>
	''' This is the shape JavaScriptSerializer fills from the OAuth token response. Field names must
	''' match the JSON keys, and user must contain an "id" entry.
	''' </summary>
	<Serializable()> Public Class ReturnData
		Public user As System.Collections.IDictionary
		Public access_token As String
	End Class

	''' <summary>
	''' This runs after every main-frame load. It decides from the loaded URL whether login has
	''' finished, and on success calls Afterauthentication. Otherwise it falls through and re-shows
	''' the browser.
	''' </summary>
	Private Sub StartLoginCheck(ByVal currentUrl As String)
		Try
			' The page is hidden behind the loading image while it is examined. Every path that
			' reaches the end of this method shows it again.
			Dim hideDelegate As HideLoginState = AddressOf HandleHideLoginState
			Me.Invoke(hideDelegate)

			' Examine the current URL for things that may indicate success.
			Dim currentUri As New Uri(currentUrl)
			Dim parts() As String
			' The SSO path succeeds only when the loaded path matches the configured authenticated
			' page. The branches below are tried only when SSO is off or the path does not match.
			If objILMSService.UseSSOLogin AndAlso DoPathsMatch(currentUri.AbsolutePath, objILMSService.SSOAuthenticatedPage) Then
				TTLog.LogMessage(TTLog.LogEventType.Information, "Looking at cookies", Nothing)
				Dim webcookies = New CEFSharpUtilityClasses.webviewCookies
				Dim start As DateTime = Now
				' Cookies arrive asynchronously through the webviewCookies visitor, so the loop
				' below pumps messages until the visitor reports it is done.
				CefSharp.Cef.GetGlobalCookieManager(Nothing).VisitUrlCookies(brwLogin.Address, True, webcookies)
				' The wait is capped at 500 ms of wall-clock time. If the visitor is slower, only
				' the cookies gathered so far are processed.
				While Not webcookies.IsDone AndAlso (Now - start).TotalMilliseconds < 500
					Windows.Forms.Application.DoEvents()
				End While
				Dim readyForMainMenu As Boolean = False
				' Only the cookie names are logged, not their values.
				Dim cookieNames = webcookies.Cookies.Select(Function(cookie) cookie.Name).ToList()
				TTLog.LogMessage(TTLog.LogEventType.Debug, "Found cookies", JsonConvert.SerializeObject(cookieNames, Formatting.Indented))
				' Either of the two token cookie names supplies the user token and marks login as
				' complete. Every other cookie is passed on to the service through AddCookie.
				For Each netcookie In webcookies.Cookies
					If netcookie.Name = "DraleZaUserTokenHash" OrElse
						 netcookie.Name = "DraleZaUserToken" Then
						_token = netcookie.Value
						objILMSService.SetUserToken(netcookie.Value)
						readyForMainMenu = True
					Else
						If nodeMap IsNot Nothing AndAlso netcookie.Name.StartsWith("SAKAIID") Then
							' The tail of the value, as long as nodeMap, is replaced by nodeMap.
							' For example, "abcd.node1" (10 chars) with nodeMap ".node2" (6) keeps
							' "abcd" and gives "abcd.node2". A value shorter than nodeMap throws,
							' and the Catch below logs it.
							netcookie.Value = netcookie.Value.Substring(0, netcookie.Value.Length - nodeMap.Length) & nodeMap
						End If
						objILMSService.AddCookie(netcookie)
					End If
				Next
				' If neither token cookie was seen, the method falls through and shows the browser
				' again, so the user can continue on the page.
				If readyForMainMenu Then
					Me.Invoke(New DelegateAfterAuthentication(AddressOf Afterauthentication))
					Return
				End If
			Else
				' This branch uses the D2L AuthSdk. A URL containing the configured matching
				' fragment is sent back to the authentication address in uri.
				If _CurrentLMS = "Brightspace" Then
					If currentUri.ToString.Contains(strparameters("matchingurl").ToString) Then
						brwLogin.Load(uri.ToString)
						Return
					Else
						If currentUri.ToString.Contains("x_c") Then
							' The host spec is rebuilt from the portal address and port
							' parameters, so CreateUserContext can read the user context from the
							' callback URL.
							Dim hostSpec = New D2L.Extensibility.AuthSdk.HostSpec("https", strparameters("portaladdress").ToString, CInt(strparameters("port").ToString))
							Dim userContext = Me.appContext.CreateUserContext(currentUri, hostSpec)
							If userContext IsNot Nothing Then
								Dim userProperties = userContext.SaveUserContextProperties()
								d2l_userid = userProperties.UserId
								d2l_userkey = userProperties.UserKey
								' Both the user id and the key must be non-empty before they are
								' stored as the descriptor's credentials. This path does not
								' return, so the login state is shown again after
								' Afterauthentication runs.
								If Not d2l_userid = "" And Not d2l_userkey = "" Then
									oDescriptor.UserName = d2l_userid.Trim.ToString
									oDescriptor.Password = d2l_userkey.Trim.ToString
									Me.Invoke(New DelegateAfterAuthentication(AddressOf Afterauthentication))
								End If
							End If

						End If
					End If
				ElseIf _CurrentLMS = "Canvas" Then
					' In this branch the matching fragment also returns the browser to the
					' authorize address that BrowserLoginWorker stored in uri.
					If currentUri.ToString.Contains(strparameters("matchingurl").ToString) Then
						brwLogin.Load(uri.ToString)
						Return
					Else
						' An OAuth authorization code in the query string, as either the first or
						' a later parameter, starts the token exchange.
						If currentUri.ToString.Contains("?code=") OrElse currentUri.ToString.Contains("&code=") Then
							' The exchange runs only while checkauthentication is False.
							If checkauthentication = False Then
								' Everything after the first "?" is appended as-is to the token
								' request. That carries the code, and any other callback
								' parameters, along with the client credentials.
								parts = currentUri.ToString.Split("?"c)
								TTLog.LogMessage(TTLog.LogEventType.Information, "Validating Canvas OAuth code", Nothing)
								Dim req As HttpWebRequest = CType(HttpWebRequest.Create(strparameters("apiuri").ToString & "/" & strparameters("tokenurl").ToString & "?client_id=" & strparameters("clientid").ToString &
								 "&redirect_uri=" & strparameters("redirecturi").ToString & "&client_secret=" & strparameters("clientsecret").ToString & "&" & parts(1)), HttpWebRequest)

								req.Method = "POST"
								req.ContentType = "application/x-www-form-urlencoded"
								req.ProtocolVersion = HttpVersion.Version11
								req.KeepAlive = False
								req.ServicePoint.Expect100Continue = False
								' This blocking call runs on the form's thread. Its exceptions
								' propagate to the outer Catch, which logs them and re-shows the
								' login state.
								Dim res As WebResponse = req.GetResponse()
								Dim strm As Stream = Nothing
								Try
									strm = res.GetResponseStream()
									Dim result As String = New IO.StreamReader(strm).ReadToEnd
									Dim ser As New JavaScriptSerializer
									' A response that deserializes to Nothing leaves the
									' credentials unset. In that case only the loading image is
									' hidden.
									Dim authData As ReturnData = ser.Deserialize(Of ReturnData)(result)

									If authData IsNot Nothing Then
										oDescriptor.UserName = authData.user("id").ToString
										oDescriptor.Password = authData.access_token.ToString
										Me.Invoke(New DelegateAfterAuthentication(AddressOf Afterauthentication))
									Else
										loadImage.Visible = False
									End If
								Finally
									' The stream and the response are closed in Finally, so they
									' are released even when parsing or Afterauthentication
									' throws.
									If strm IsNot Nothing Then strm.Close()
									res.Close()
								End Try
								' Whatever the exchange produced, this returns without the final
								' ShowLoginState call, so the back and cancel buttons stay as
								' HandleHideLoginState left them.
								Return
							End If
						End If
					End If
				End If
			End If
		Catch ex As Exception
			' Any exception in the check is logged with up to three levels of inner exceptions and
			' then swallowed. Control continues to the ShowLoginState call below.
			TTLog.LogMessage(TTLog.LogEventType.Exception, "Frame Load End", CYVIRO.TTExceptionForm.RecursiveExceptionText(ex, 3))
		End Try

		Me.Invoke(New ShowLoginState(AddressOf HandleShowLoginState))
	End Sub

	Public Delegate Sub DelegateAfterAuthentication()

	''' <summary>
	''' Subframe loads are only logged. Only a completed main-frame load triggers a login check.
	''' </summary>
	Private Sub brwLogin_FrameLoadEnd(ByVal sender As System.Object, ByVal e As CefSharp.FrameLoadEndEventArgs) Handles brwLogin.FrameLoadEnd
		If Not e.Frame.IsMain Then
			TTLog.LogMessage(TTLog.LogEventType.Debug, "Subframe Load End", e.Url)
			Return
		End If
		TTLog.LogMessage(TTLog.LogEventType.Debug, "Frame Load End", e.Url)
		' BeginInvoke queues the check on the form's thread without blocking the browser event
		' that raised it.
		Me.BeginInvoke(New StartLoginCheckDelegate(AddressOf StartLoginCheck), e.Url)
	End Sub
#End Region

#Region "Workers"

	''' <summary>
	''' This worker loads the institution list for the given descriptor and fills cboInstitution
	''' once the work completes.
	''' </summary>
	Private Class Instituteworker
		Inherits Util.Worker

#Region "Members"
		Private form As frmLMS
		Private ex As LMSException
		Private lms As LMSDescriptor.LMSDescriptor
		Private inst As LMS.API.ILMSInstitution
		Private InstList As New List(Of LMS.API.ILMSInstitution)
		Private errorMessage As String
#End Region

#Region "Conctrucors"
		Public Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor.LMSDescriptor)
			Me.form = form
			Me.lms = lms
		End Sub
#End Region

#Region "Properties"
		Private _result As Integer
		Public ReadOnly Property Result As Integer
			Get
				Return _result
			End Get
		End Property
		Public ReadOnly Property InstituteError As Exception
			Get
				Return ex
			End Get
		End Property

#End Region

#Region "Methods"

		Protected Overrides Sub Work()
			If form.objILMSService IsNot Nothing Then
				Dim config = form.oDescriptor
			End If
			Try
				errorMessage = Nothing
				' On an LMSException, InstList keeps its earlier contents and the exception is
				' stored in ex for InstituteError.
				InstList = form.objILMSService.getInstitutions(lms)
				_result = InstList.Count
			Catch ex As LMSException
				errorMessage = ex.Message
				Me.ex = ex
			End Try
		End Sub

		''' <summary>
		''' The combo is cleared and refilled from InstList, and the first entry is selected when
		''' there is one.
		''' </summary>
		Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.WorkCompelted
			Dim Failure As String = errorMessage
			form.cboInstitution.Items.Clear()
			For Each inst As LMS.API.ILMSInstitution In InstList
				form.cboInstitution.Items.Add(inst.Name)
			Next
			If form.cboInstitution.Items.Count > 0 Then
				form.cboInstitution.SelectedIndex = 0
			End If
			' The combo is enabled only when there is a real choice. With zero or one institution
			' the user cannot change it.
			If InstList.Count > 1 Then
				form.cboInstitution.Enabled = True
			Else
				form.cboInstitution.Enabled = False
			End If

			form.loadImage.Visible = False
		End Sub

#End Region

	End Class
	''' <summary>
	''' This worker fetches the participant list into the form's objPartList, using the form's
	''' descriptor and its selected institute and course fields.
	''' </summary>
	Private Class ImportParticipantworker
		Inherits Util.Worker

#Region "Members"
		Private form As frmLMS
		Private ex As LMSException
		Private lms As LMSDescriptor.LMSDescriptor
		Private inst As LMS.API.ILMSInstitution
		Private InstList As New List(Of LMS.API.ILMSInstitution)
		Private errorMessage As String
		Private help As New Helper.LMSHelper
#End Region

#Region "Conctrucors"
		Public Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor.LMSDescriptor)
			Me.form = form
			Me.lms = lms
		End Sub
#End Region

#Region "Properties"
		Private _result As Integer
		Public ReadOnly Property Result As Integer
			Get
				Return _result
			End Get
		End Property
		Public ReadOnly Property ImportParticipantError As Exception
			Get
				Return ex
			End Get
		End Property

#End Region

#Region "Methods"

		Protected Overrides Sub Work()
			ex = Nothing
			Try
				errorMessage = Nothing
				' The result is written straight onto the form. Only an LMSException is caught and
				' exposed through ImportParticipantError.
				form.objPartList = form.objILMSService.getParticipantList(form.oDescriptor, form.selected_institute.ToString, form.chkcourseid.ToString, form.chkcoursename.ToString)
				_result = InstList.Count
			Catch ex As LMSException
				Me.ex = ex
			End Try

		End Sub

		Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.WorkCompelted
		End Sub

#End Region

	End Class

	''' <summary>
	''' This worker loads participants for one course and stores them in the form's objPartList. On
	''' completion it restores the update screen's buttons.
	''' </summary>
	Private Class UpdateParticipantworker
		Inherits Util.Worker

#Region "Members"
		Private form As frmLMS
		Private ex As LMSException
		Private lms As LMSDescriptor.LMSDescriptor
		Private inst As String
		Private errorMessage As String
		Private _CourseID As String
		Private _CourseName As String
#End Region

#Region "Conctrucors"
		Public Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor.LMSDescriptor, ByVal CourseId As String, ByVal CourseName As String, ByVal Institute As String)
			Me.form = form
			Me.lms = lms
			Me.inst = Institute
			Me._CourseID = CourseId
			Me._CourseName = CourseName
		End Sub
#End Region

#Region "Properties"
		Private _result As Boolean
		Public ReadOnly Property Result As Boolean
			Get
				Return _result
			End Get
		End Property
		Public ReadOnly Property UpdateParticipantError As Exception
			Get
				Return ex
			End Get
		End Property
#End Region

#Region "Methods"

		Protected Overrides Sub Work()
			If form.objILMSService IsNot Nothing Then
				Dim config = form.oDescriptor
			End If
			Try
				errorMessage = Nothing
				' Only the text before the first "(" is used. For example, "BIO101 (Fall)" becomes
				' "BIO101 ", and only the course name part is trimmed.
				Dim CourseidArr As String() = Split(_CourseID, "(")
				Dim courseNameArr As String() = Split(_CourseName, "(")
				' The fetch runs when either the course id part or the institute is non-empty.
				' Result becomes True only when the fetch returns without throwing.
				If Not String.IsNullOrEmpty(CourseidArr(0).ToString) OrElse Not String.IsNullOrEmpty(inst) Then
					form.objPartList = form.objILMSService.getParticipantList(lms, inst, CourseidArr(0).ToString, Trim(courseNameArr(0).ToString))
					_result = True
				End If
			Catch ex As LMSException
				Me.ex = ex
			Catch generalEx As Exception
				' Exceptions other than LMSException are wrapped in an LMSException with the
				' localized import failure text. As a result, UpdateParticipantError always
				' reports an LMSException.
				Me.ex = New LMSException(My.Resources.Localization.LMSServices_UnableToImport, generalEx, LMSException.Type.LMSGeneral)
			End Try
		End Sub

		''' <summary>
		''' Runs whether or not Work failed. Callers check Result and UpdateParticipantError
		''' afterwards.
		''' </summary>
		Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.WorkCompelted
			form.loadImage.Visible = False
			form.BtnUpdateCancel.Enabled = True
			form.BtnBack.Enabled = True
			form.btnUpdateParticipant.Enabled = True

		End Sub

#End Region

	End Class
	''' <summary>
	''' This worker sends the session XML to the service's ExportSessionData and keeps the returned
	''' string in Result.
	''' </summary>
	Private Class ExportSessionworker
		Inherits Util.Worker

#Region "Members"
		Private form As frmLMS
		Private ex As LMSException
		Private lms As LMSDescriptor.LMSDescriptor
		Private errorMessage As String
		Private _ExportSessionXmlData As String
#End Region

#Region "Constructor"

		Public Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor.LMSDescriptor, ByVal ExportSessionXmlData As String)
			Me.form = form
			Me._ExportSessionXmlData = ExportSessionXmlData
			Me.lms = lms
		End Sub

#End Region

#Region "Properties"
		Private _result As String
		Public ReadOnly Property Result As String
			Get
				Return _result
			End Get
		End Property
		Public ReadOnly Property ExportSessionError As Exception
			Get
				Return ex
			End Get
		End Property
#End Region

#Region "Methods"

		''' <summary>
		''' With no service object, nothing is sent, and Result and ExportSessionError keep their
		''' previous values.
		''' </summary>
		Protected Overrides Sub Work()
			If form.objILMSService IsNot Nothing Then
				Try
					ex = Nothing
					_result = form.objILMSService.ExportSessionData(lms, _ExportSessionXmlData)
				Catch ex As LMSException
					Me.ex = ex
				End Try
			End If
		End Sub

		Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.WorkCompelted
			form.loadImage.Visible = False
		End Sub
#End Region

	End Class

	''' <summary>
	''' This worker checks the given URL through the form's CheckURLExist. Result reports the
	''' outcome and the Connect button is re-enabled afterwards.
	''' </summary>
	Private Class LoginWorker_WRT
		Inherits Util.Worker

#Region "Members"
		Private form As frmLMS
		Private ex As LMSException
		Private url As String
#End Region

#Region "Constructor"

		Public Sub New(ByRef form As frmLMS, ByVal url As String)
			Me.form = form
			Me.url = url
		End Sub

#End Region

#Region "Properties"
		Private _result As Boolean = False
		Public ReadOnly Property Result As Boolean
			Get
				Return _result
			End Get
		End Property
		Public ReadOnly Property LoginError As Exception
			Get
				Return ex
			End Get
		End Property
#End Region

#Region "Methods"

		''' <summary>
		''' Only an LMSException from the check is captured. Result stays False unless the check
		''' returns True.
		''' </summary>
		Protected Overrides Sub Work()
			Try
				ex = Nothing
				_result = form.CheckURLExist(url)
			Catch ex As LMSException
				Me.ex = ex
			End Try
		End Sub

		Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.WorkCompelted
			form.loadImage.Visible = False
			form.btnConnect.Enabled = True
		End Sub
#End Region

	End Class
	''' <summary>
	''' This worker uploads a participant list string for one course through WRT_ServiceAdapter,
	''' using the server name typed on the form.
	''' </summary>
	Private Class UpdateParticipantworkerWRT
		Inherits Util.Worker

#Region "Members"
		Private form As frmLMS
		Private ex As LMSException
		Private _partlist As String
		Private _course As Turning.Repository.TTCourse
		Private errorMessage As String
		''' <summary>
		''' Starts at 0 and is passed to UpdateParticipantListWRT together with the list.
		''' </summary>
		Friend UpdatedCount As Integer = 0
#End Region

#Region "Conctrucors"
		Public Sub New(ByRef form As frmLMS, ByVal partlist As String, ByVal Course As Turning.Repository.TTCourse)
			Me.form = form
			Me._partlist = partlist
			Me._course = Course
		End Sub
#End Region

#Region "Properties"
		Private _result As Boolean
		Public ReadOnly Property Result As Boolean
			Get
				Return _result
			End Get
		End Property
		Public ReadOnly Property UpdateParticipantError As Exception
			Get
				Return ex
			End Get
		End Property
#End Region

#Region "Methods"

		''' <summary>
		''' An empty or Nothing participant list skips the upload and leaves Result False.
		''' </summary>
		Protected Overrides Sub Work()
			Try
				errorMessage = Nothing
				If Not String.IsNullOrEmpty(_partlist) Then
					Dim updateClass As New LMS.Services.WRT.WRT_ServiceAdapter
					' The server name is trimmed of surrounding spaces before it is used.
					_result = updateClass.UpdateParticipantListWRT(_partlist, _course, Trim(form.txtServerName.Text), UpdatedCount)
				End If
			Catch ex As LMSException
				Me.ex = ex
			End Try
		End Sub

		Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.WorkCompelted
			form.loadImage.Visible = False
			form.BtnUpdateCancel.Enabled = True
			form.BtnBack.Enabled = True
			form.btnUpdateParticipant.Enabled = True
		End Sub

#End Region

	End Class

	''' <summary>
	''' These are bit flags that can be combined with Or. For example, Update Or Download = &amp;H5.
	''' AllActions sets all eight low bits, so it contains each named action.
	''' </summary>
	<Flags()> Public Enum LMSActionType
		AllActions = &HFF
		Update = &H1
		UploadGrades = &H2
		Download = &H4
	End Enum

	''' <summary>
	''' This worker calls the service's login with the given descriptor, then hides the loading
	''' image and re-enables Connect.
	''' </summary>
	Private Class LoginWorker
		Inherits Util.Worker

#Region "Members"
		Private form As frmLMS
		Private ex As LMSException
		Private lms As LMSDescriptor.LMSDescriptor
#End Region

#Region "Constructor"

		Public Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor.LMSDescriptor)
			Me.form = form
			Me.lms = lms
		End Sub

#End Region

#Region "Properties"
		Private _result As Boolean = False
		Public ReadOnly Property Result As Boolean
			Get
				Return _result
			End Get
		End Property
		Public ReadOnly Property LoginError As Exception
			Get
				Return ex
			End Get
		End Property
#End Region

#Region "Methods"

		''' <summary>
		''' With no service object, login is never attempted and Result stays False.
		''' </summary>
		Protected Overrides Sub Work()
			If form.objILMSService IsNot Nothing Then
				Try
					ex = Nothing
					_result = form.objILMSService.login(lms)
				Catch ex As LMSException
					Me.ex = ex
				End Try
			End If
		End Sub

		Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.WorkCompelted
			form.loadImage.Visible = False
			form.btnConnect.Enabled = True
		End Sub
#End Region

	End Class

	''' <summary>
	''' This worker works out which login page to show, SSO or per LMS, and loads it through
	''' DisplayLoginPage.
	''' </summary>
	Private Class BrowserLoginWorker
		Inherits Util.Worker

#Region "Members"
		Private form As frmLMS
		Private ex As LMSException
		Private lms As LMSDescriptor.LMSDescriptor
#End Region

#Region "Constructor"

		Public Sub New(ByRef form As frmLMS)
			Me.form = form
			Me.lms = lms
		End Sub

#End Region

#Region "Properties"
		Private _result As Boolean = False
		Public ReadOnly Property Result As Boolean
			Get
				Return _result
			End Get
		End Property
		Public ReadOnly Property LoginError As Exception
			Get
				Return ex
			End Get
		End Property
#End Region

#Region "Methods"

		''' <summary>
		''' SyncWork runs the same steps directly on the caller's thread, without going through the
		''' worker.
		''' </summary>
		Public Sub SyncWork()
			Work()
		End Sub
		Protected Overrides Sub Work()
			If form.objILMSService IsNot Nothing Then
				Try
					ex = Nothing
					' When SSO is on, the SSO login page built from the form's base uri is shown,
					' and the LMS-specific setup below is skipped.
					If form.objILMSService.UseSSOLogin Then
						form.DisplayLoginPage(LMSRestRequester.RequestApi.ConstructUri(form.uri.ToString, form.objILMSService.SSOLoginPage, Nothing))
					Else
						If form._CurrentLMS = "Brightspace" Then
							' This creates the AuthSdk application context from the app id and
							' key, then builds the authentication URL stored in form.uri.
							' StartLoginCheck later redirects to that URL.
							form.appContext = form.factory.Create(form.strparameters("appid").ToString, form.strparameters("appkey").ToString)
							form.resultUri = New UriBuilder("http://ldap.vendor.example").Uri
							form.uri = form.appContext.CreateUrlForAuthentication(New D2L.Extensibility.AuthSdk.HostSpec("https", form.strparameters("portaladdress"), CInt(form.strparameters("port").ToString)), form.resultUri)
							' The "type" parameter is compared in upper case. LDAP opens the
							' generated authentication URL, CAS and SHIBBOLETH open the portal
							' address, and any other value shows no page.
							Select Case UCase(form.strparameters("type"))
								Case "LDAP"
									form.DisplayLoginPage(form.uri.ToString)
								Case "CAS"
									form.DisplayLoginPage(form.strparameters("portaladdress").ToString)
								Case "SHIBBOLETH"
									form.DisplayLoginPage(form.strparameters("portaladdress").ToString)
							End Select
						ElseIf form._CurrentLMS = "Canvas" Then
							' The authorize URL is assembled from the stored parameters. form.uri
							' keeps it so StartLoginCheck can return to it.
							Dim Url As String = form.strparameters("apiuri").ToString & "/" & form.strparameters("authtype").ToString & "?client_id=" & form.strparameters("clientid").ToString & "&response_type=" & form.strparameters("responsetype").ToString & "&redirect_uri=" & form.strparameters("redirecturi").ToString
							form.uri = New Uri(Url)
							form.DisplayLoginPage(form.uri.ToString)
						End If
					End If
				Catch ex As LMSException
					Me.ex = ex
				End Try
			End If
		End Sub

		Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.WorkCompelted
		End Sub

		''' <summary>
		''' This shows the localized connection-lost message whenever it is attached to an event and
		''' that event fires.
		''' </summary>
		Public Sub AddressChangedCallback(ByVal sender As Object, ByVal e As System.EventArgs)
			MessageBox.Show(My.Resources.Localization.LMS_ConnectLost)
		End Sub
#End Region

	End Class

	''' <summary>
	''' CCBoxItem is a name and value pair for list controls. The name is what gets displayed and
	''' the value travels with it.
	''' </summary>
	Public Class CCBoxItem

#Region "Members"
		Private val As String
		Private m_name As String
#End Region

#Region "Constructors"
		Public Sub New()
		End Sub

		Public Sub New(ByVal name As String, ByVal val As String)
			m_name = name
			Me.val = val
		End Sub

#End Region

#Region "Properties"
		Public Property Value() As String
			Get
				Return val
			End Get
			Set(ByVal value As String)
				val = value
			End Set
		End Property

		Public Property Name() As String
			Get
				Return m_name
			End Get
			Set(ByVal value As String)
				m_name = value
			End Set
		End Property
#End Region

#Region "Methods"
		''' <summary>
		''' List controls display an item through ToString, so the name is shown and the value stays
		''' hidden.
		''' </summary>
		Public Overrides Function ToString() As String
			Return m_name
		End Function
#End Region

	End Class


#End Region

End Class
