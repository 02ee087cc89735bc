' Connects the application to a Sakai web service to log in, list institutions and courses, import
' a course's student roster and export session grades. Each public operation first copies the
' descriptor's LMSUrl into the shared host field and then calls getSakaiService, which repoints
' one reused SakaiWebService at that URL, so host must be set before the service is fetched.
' Replies arrive as XML strings, are loaded into an XmlDocument and are read under
' /response/responsedata. Failures are mostly rethrown as LMSException with a localized message
' chosen by matching text in the original exception's message.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Net.NetworkInformation
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary


Namespace LMS.Services.Sakai
Public Class SakaiServiceAdapter
	Implements LMSServiceAdapter.ILMSServiceAdapter

	Private help As New Helper.LMSHelper

	''' <summary>
	''' Base URL of the most recent call; every public method that talks to the server overwrites it
	''' before calling getSakaiService.
	''' </summary>
	Dim host As String = ""

	''' <summary>
	''' Appends the service path to host unless host already ends with it. For example, "X" becomes
	''' "X/pridaria-tool/ws/phoenix", while "X/pridaria-tool/ws/phoenix" is used unchanged, so users
	''' may enter either form.
	''' </summary>
	Private Function getSakaiService() As SakaiWebService

		Dim path As String = "/pridaria-tool/ws/phoenix"
		If host IsNot Nothing AndAlso host.EndsWith("pridaria-tool/ws/phoenix") Then
			path = ""
		End If

		' The proxy is created on first use only; later calls just update its Url, so the same
		' instance serves every server this adapter is pointed at.
		If bbService Is Nothing Then
			bbService = New SakaiWebService(host + path)
		Else
			bbService.Url = host + path
		End If

		Return bbService

	End Function

	Private bbService As SakaiWebService

#Region "Participants"

	Private _ParticipantListName As String = ""
	Private _ParticipantListPath As String = ""
	Private _ParticipantListCreationDate As Date

#End Region

#Region "Log on to LMS"

	''' <summary>
	''' key and iv are consumed by the cryptoManager initializer below, which runs later in
	''' declaration order; moving that field above these would build it from Nothing.
	''' </summary>
	Private key As Byte() = Convert.FromBase64String("PLACEHOLDERKEY0000000A==")   'Key 128 bit
	Private iv As Byte() = New Byte(15) {}									' IV 128 bit

	Dim cryptoManager As New AESEncryption(key, iv)

	''' <summary>
	''' Returns whatever cryptoManager produces for the input, using the key and iv fixed at
	''' construction.
	''' </summary>
	Public Function FinalEncrypt(toEncrypt As String) As String

		Return cryptoManager.Encrypt(toEncrypt)

	End Function

	''' <summary>
	''' This adapter uses plain credential login, so the SSO and JSON flags are False, the SSO pages
	''' are Nothing and SetUserToken always reports False.
	''' </summary>
	Public ReadOnly Property UseSSOLogin As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseSSOLogin
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property UseJsonData As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseJsonData
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property SSOLoginPage As String Implements LMSServiceAdapter.ILMSServiceAdapter.SSOLoginPage
		Get
			Return Nothing
		End Get
	End Property

	Public ReadOnly Property SSOAuthenticatedPage As String Implements LMSServiceAdapter.ILMSServiceAdapter.SSOAuthenticatedPage
		Get
			Return Nothing
		End Get
	End Property

	Public Function SetUserToken(token As String) As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.SetUserToken
		Return False
	End Function

	''' <summary>
	''' The only capability flag here that returns True.
	''' </summary>
	Public ReadOnly Property UseLorviLorRegistration As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseLorviLorRegistration
		Get
			Return True
		End Get
	End Property


	''' <summary>
	''' There is no difference between a professor and a student attempting to login.
	''' </summary>
	''' <param name="lmsType"></param>
	''' <returns>True if login is successful</returns>
	Public Function login(lmsType As LMSDescriptor.LMSDescriptor) As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.login

		' Set first so that getSakaiService targets this descriptor's server.
		host = lmsType.LMSUrl

		Dim username As String = lmsType.UserName
		Dim password As String = lmsType.Password
		Dim result As String = Nothing
		Dim doc As XmlElement

		Try
			' The no-network case throws a marker exception so that it reaches the same Catch and
			' is mapped by its message text like any other failure.
			If NetworkInterface.GetIsNetworkAvailable Then
				result = getSakaiService.authenticateUser(username, password)
			Else
				Throw New Exception("Internet not available")
			End If
		Catch ex As Exception
			' Checks run in order and the first substring match wins; any unmatched message
			' becomes LOGIN_FAILED. Because every failure is rethrown as LMSLoginError, login
			' returns False only when the call succeeds but the reply is missing or not "true".
			Dim msg As String
			If (ex.Message.Contains("Internet not available")) Then
				msg = My.Resources.Localization.LMSServices_UnableConnect
			ElseIf (ex.Message.Contains("Invalid URI")) Then
				msg = My.Resources.Localization.LOGIN_FAILED
			ElseIf (ex.Message.Contains("HTTP status 404")) Then
				msg = My.Resources.Localization.LOGIN_FAILED
			ElseIf (ex.Message.Contains("remote name could not be resolved")) Then
				msg = My.Resources.Localization.LOGIN_FAILED
			ElseIf (ex.Message.Contains("Property file could not be loaded")) Then
				msg = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Blackboard", My.Application.Info.ProductName)
			ElseIf (ex.Message.Contains("loader constraints violated when linking")) Then
				msg = My.Resources.Localization.LMSServices_BBLoaderConstraints
			Else
				msg = My.Resources.Localization.LOGIN_FAILED
			End If

			Throw New LMSException(msg, ex, LMSException.Type.LMSLoginError)
		End Try

		' LoadXml below is outside the Try, so a malformed reply surfaces as an unwrapped
		' XmlException rather than an LMSException.
		If (result Is Nothing) Then Return False


		Dim xmlSessionDoc As New XmlDocument()
		xmlSessionDoc.LoadXml(result)

		doc = xmlSessionDoc.SelectSingleNode("/response/responsedata")

		If (doc Is Nothing) Then Return False

		' Exact, case-sensitive match: "True" or " true " yields False.
		If doc.InnerText = "true" Then
			Return True
		End If

		Return False


	End Function

#End Region

	Public Function getInstitutions(lmsType As LMSDescriptor.LMSDescriptor) As System.Collections.Generic.List(Of ELLEREN.LMS.API.ILMSInstitution) Implements LMSServiceAdapter.ILMSServiceAdapter.getInstitutions

		host = lmsType.LMSUrl

		Dim instList As New System.Collections.Generic.List(Of ELLEREN.LMS.API.ILMSInstitution)
		Dim result As String = ""

		Dim xmlSessionDoc As New XmlDocument()  'XML Document for session information

		Dim instituteNodes As XmlNodeList
		Dim iname, iid As String

		Dim instituteEnumerator As System.Collections.IEnumerator

		Try
			result = getSakaiService.getInstitutionList(lmsType.UserName, lmsType.Password)
			xmlSessionDoc.LoadXml(result)

			' Each institute node must have instituteid and institutename children; if one is
			' missing, SelectSingleNode returns Nothing, the InnerText access throws, and the
			' general Catch reports UnableGetInst. With no nodes, the list comes back empty.
			instituteNodes = xmlSessionDoc.SelectNodes("/response/responsedata/institutions/institute")

			instituteEnumerator = instituteNodes.GetEnumerator
			Dim elem As XmlElement

			Do While (instituteEnumerator.MoveNext)
				elem = instituteEnumerator.Current
				iid = elem.SelectSingleNode("instituteid").InnerText
				iname = elem.SelectSingleNode("institutename").InnerText
				Dim institution = New ELLEREN.LMS.API.LMSInstitution(iid, iname)
				instList.Add(institution)
			Loop

		Catch exnet As WebException
			Dim msg As String = My.Resources.Localization.LMSServices_UnableConnect
			Throw New LMSException(msg, exnet, LMSException.Type.LMSGeneral)
		Catch Excep As Exception
			Dim msg As String = My.Resources.Localization.LMSServices_UnableGetInst
			If (Excep.Message.Contains("Property file could not be loaded")) Then
				msg = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, "Blackboard", My.Application.Info.ProductName)
			ElseIf (Excep.Message.Contains("loader constraints violated when linking")) Then
				msg = My.Resources.Localization.LMSServices_BBLoaderConstraints
			End If
			Throw New LMSException(msg, Excep, LMSException.Type.LMSGeneral)

		End Try

		Return instList

	End Function

	''' <summary>
	''' institutionid is not sent to the server; the course list depends only on the user's
	''' credentials.
	''' </summary>
	Public Function GetCourse(lmsType As LMSDescriptor.LMSDescriptor, institutionid As String) As List(Of ILMSCourse) Implements LMSServiceAdapter.ILMSServiceAdapter.GetCourse

		host = lmsType.LMSUrl

		Dim lstCrCourse As New List(Of ILMSCourse)
		Dim result As String = ""
		Dim xmlSessionDoc As New XmlDocument()  'XML Document for session information
		Dim courseNodes As XmlNodeList
		Dim iid, iname As String
		Dim courseEnumerator As System.Collections.IEnumerator

		Try
			result = getSakaiService.getCourseList(lmsType.UserName, lmsType.Password)

			xmlSessionDoc.LoadXml(result)

			courseNodes = xmlSessionDoc.SelectNodes("/response/responsedata/courses/course")

			courseEnumerator = courseNodes.GetEnumerator
			Dim elem As XmlElement
			Do While (courseEnumerator.MoveNext)
				elem = courseEnumerator.Current
				iid = elem.SelectSingleNode("courseid").InnerText
				iname = elem.SelectSingleNode("coursename").InnerText
				Dim course = New ELLEREN.LMS.API.LMSCourse(iid, iname)
				lstCrCourse.Add(course)
			Loop

		Catch exnet As WebException
			' Shows a dialog and also throws, so callers that display the LMSException will show
			' the message a second time.
			MsgBox(My.Resources.Localization.LMSServices_UnableConnect, vbCritical, My.Application.Info.ProductName)
			Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, exnet, LMSException.Type.LMSGeneral)
		Catch Excep As Exception
			MsgBox(My.Resources.Localization.LMSServices_UnableGetCourses, vbCritical, My.Application.Info.ProductName)
			Throw New LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, Excep, LMSException.Type.LMSGeneral)
		End Try

		Return lstCrCourse

	End Function

	Public Function getParticipantList(lmsType As LMSDescriptor.LMSDescriptor, institutionid As String, courseid As String, coursename As String) As TTParticipantList Implements LMSServiceAdapter.ILMSServiceAdapter.getParticipantList

		host = lmsType.LMSUrl

		Dim result As String

		' Only the web call is guarded; XML parsing errors below propagate as they are.
		Try
			result = getSakaiService.getParticipantList(lmsType.UserName, lmsType.Password, courseid)
		Catch exnet As WebException
			Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, exnet, LMSException.Type.LMSGeneral)
		Catch ex As Exception
			Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)

		End Try

		Dim xmlPartDoc As New XmlDocument()
		xmlPartDoc.LoadXml(result)

		Dim memberNodes As XmlNodeList
		Dim root As XmlElement

		memberNodes = xmlPartDoc.SelectNodes("/response/responsedata/participants/participant")

		' An empty roster is treated as an import failure rather than returned as an empty list.
		If (memberNodes.Count = 0) Then
			Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, LMSException.Type.LMSGeneral)
		End If


		Dim participantListFromLMS As New TTParticipantList
		participantListFromLMS.Name = coursename
		participantListFromLMS.LMSSource = courseid
		participantListFromLMS.CreationDate = Now
		participantListFromLMS.ModifiedDate = Now

		' Header order fixes the column order of firstname, lastname and lmsid in the list.
		participantListFromLMS.AddHeader("firstname")
		participantListFromLMS.AddHeader("lastname")
		participantListFromLMS.AddHeader("lmsid")


		Dim memberEnumerator = memberNodes.GetEnumerator
		Dim fname, lname, lmsid As String
		Dim clickerID As String
		Dim SplitString() As String
		Dim iNumOfClickers As Integer = 0

		While (memberEnumerator.MoveNext)

			root = memberEnumerator.Current

			Dim parentNode = (root.SelectSingleNode("participantdetails"))

			' Only STUDENT roles, compared case-insensitively through UCase, are imported. If the
			' reply holds only instructors, the list is returned with headers but no participants.
			If UCase(parentNode.Attributes("roletype").Value) = "STUDENT" Then

				fname = parentNode.Attributes("firstName").Value
				lname = parentNode.Attributes("lastName").Value
				clickerID = parentNode.Attributes("deviceId").Value
				lmsid = root.Attributes("userid").Value  ' note: userid is the LMS ID - but attribute is called "userid"

				Dim participant As TTParticipant = participantListFromLMS.AddParticipant()
				participant.FirstName = fname
				participant.LastName = lname
				participant.LmsId = lmsid

				' deviceId holds comma-separated device IDs, and at most the first 10 are
				' registered. For example, "A,B,C" gives three Register calls, while twelve IDs
				' give ten.
				SplitString = Split(clickerID, ",")
				iNumOfClickers = SplitString.Count
				If iNumOfClickers > 10 Then iNumOfClickers = 10

				For index = 0 To iNumOfClickers - 1
					participant.Register(SplitString(index))
				Next

			End If

		End While

		Return participantListFromLMS

	End Function

	''' <summary>
	''' Builds a repository course from the list, stores LMSSource as both LMS identifiers together
	''' with the list's LMS URL, and saves it. Any exception is logged and reported as False instead
	''' of being thrown.
	''' </summary>
	Public Function SaveIntoRepository(objPartList As TTParticipantList) As Object

		Try

			Dim course As New Turning.Repository.TTCourse()
			Dim imported As TTCourse

			imported = Repository.CreateCourse(objPartList, False)

			imported.UpdateLMSInfo(objPartList.LMSSource, objPartList.LMSSource, objPartList.LmsUrl)
			imported.SaveFile()

			Return True


		Catch ex As Exception
			TTLog.LogMessage(TTLog.LogEventType.ErrorType, "SaveIntoRepository ERROR", ex.ToString())
			Return False
		End Try
	End Function

	''' <summary>
	''' host is set from the descriptor here, so the export goes to that descriptor's server.
	''' </summary>
	Public Function ExportSessionData(lmsType As LMSDescriptor.LMSDescriptor, strxmlsessiondata As String) As String Implements LMSServiceAdapter.ILMSServiceAdapter.ExportSessionData

		host = lmsType.LMSUrl

		Dim result As String

		Try
			Dim strResult As String = ""

			' A responsedata of "true" returns 0, while any other text or a missing node returns
			' 1. These integers are converted to the String return type.
			strResult = getSakaiService.exportGrade(lmsType.UserName, lmsType.Password, strxmlsessiondata)

			If (strResult Is Nothing) Then Return False

			Dim xmlSessionDoc As New XmlDocument()
			xmlSessionDoc.LoadXml(strResult)

			Dim doc As XmlElement = xmlSessionDoc.SelectSingleNode("/response/responsedata")

			If (doc Is Nothing) Then Return 1

			If doc.InnerText = "true" Then
				Return 0

			Else
				Return 1
			End If

		Catch exnet As WebException
			' The connection message is formatted with the product name and the literal
			' "Blackboard", matching the wording used by login and getInstitutions.
			Throw New LMSException(Language.DisplayString(My.Resources.Localization.LMSServices_UnableConnectExport, My.Application.Info.ProductName, "Blackboard"), exnet, LMSException.Type.LMSGeneral)
		Catch excep As Exception
			Throw New LMSException(My.Resources.Localization.LMSServices_UnableToExport, excep, LMSException.Type.LMSGeneral)
		End Try

	End Function

	''' <summary>
	''' This adapter supplies no LDAP data, and AddCookie ignores the cookie it is given.
	''' </summary>
	Public Function GetLDAPData(lmsType As LMSDescriptor.LMSDescriptor) As Hashtable Implements LMSServiceAdapter.ILMSServiceAdapter.GetLDAPData
		Return Nothing
	End Function

#Region "LTI Methods"

	Public Sub AddCookie(cookie As Cookie) Implements LMSServiceAdapter.ILMSServiceAdapter.AddCookie

	End Sub

#End Region

End Class
End Namespace
