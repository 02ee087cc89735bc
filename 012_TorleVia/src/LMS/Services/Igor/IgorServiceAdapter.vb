' Connects the application to the IGOR DataWarehouse web service to log a user in, look up their
' district and upload test responses as XML. Only test import and test export are supported; the
' grade, course, institution and participant operations have empty bodies. authenticate must run
' before addResponses. It rebuilds the service proxy and fills _DistrictCode, which the export
' header needs. Results are reported through the inherited Success and ErrorMessage values and by
' raising display steps. StepBack maps each of those steps to the previous one.
Imports System.Net
Imports System.Web.Services.Protocols
Imports System.Xml
Imports TorleVia.LMS.API
Namespace LMS.Services.Igor

    Class IgorServiceAdapter
        Inherits LMSServiceAdapter
        ''' <summary>
        ''' Set to -1 on each failed login; nothing in this class assigns any other value.
        ''' </summary>
        Private _UserID As Long = 0
        Private _DistrictCode As String = ""
        ''' <summary>
        ''' Replaced with a new proxy on every authenticate call, so the URL and cookies from an
        ''' earlier login do not carry over.
        ''' </summary>
        Private WithEvents _IgorService As IgorService.DataWarehouse = New IgorService.DataWarehouse

        ''' <summary>
        ''' Connection settings start as empty strings; callers set URL, Username and Password
        ''' before calling authenticate.
        ''' </summary>
        Public Sub New()
            URL = ""
            Username = ""
            Password = ""
        End Sub
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "IGOR"
            End Get
        End Property
        Public ReadOnly Property WebService() As IgorService.DataWarehouse
            Get
                Return _IgorService
            End Get
        End Property
        Public ReadOnly Property UserID() As Long
            Get
                Return _UserID
            End Get
        End Property
		Public ReadOnly Property DistrictCode() As String
			Get
				Return _DistrictCode
			End Get
		End Property

		Public Overrides Sub addGrades()

		End Sub

		Public Overrides Sub emailGrades()

		End Sub

		''' <summary>
		''' Compares by reference against the shared LMSTask instances, while StartTask switches on
		''' TaskType instead.
		''' </summary>
		Public Overrides Function SupportsTask(oTask As LMSTask) As Boolean
			If oTask Is LMSTask.ImportTests Then
				Return True
			ElseIf oTask Is LMSTask.ExportTests Then
				Return True
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Task types other than import and export raise no step.
		''' </summary>
		Public Overrides Sub StartTask(oTask As LMSTask)
			Select Case oTask.TaskType
				Case LMSTask.Type.ImportTests
					RaiseDisplayStep(LMSStep.Igor_SelectTest)
				Case LMSTask.Type.ExportTests
					RaiseDisplayStep(LMSStep.ExportTest)
			End Select
		End Sub

		Public Overrides Sub authenticate()
            _IgorService = New IgorService.DataWarehouse

            Dim sURL As String = Me.URL
			If sURL.EndsWith("/") Then
				sURL = sURL.Remove(sURL.LastIndexOf("/"))
			End If

			_IgorService.Url = sURL & "/WebServices/DataWarehouse.asmx"
            ' The cookie container keeps cookies returned by AuthenticateUser and sends them on
            ' later calls through this proxy.
            _IgorService.CookieContainer = New CookieContainer


            Try
			Dim sStat As String = _IgorService.AuthenticateUser(Username, Password)
			Dim xStudentDoc As New XmlDocument
			xStudentDoc.LoadXml(sStat)
                ' The reply must be a ResponseMessage root holding an AuthenticateUser element;
                ' any text other than exactly "True" counts as a failed login.
                If xStudentDoc.SelectSingleNode("ResponseMessage").SelectSingleNode("AuthenticateUser").InnerText <> "True" Then
                    _UserID = -1
                    Success = False
                    ErrorMessage = My.Resources.Localization.InvalidLoginInfo
                    RaiseDisplayStep(LMS.API.LMSStep.Authenticate)
                Else
                    RaiseAuthenticated()
                    Success = True
                    ErrorMessage = ""
                    RaiseDisplayStep(LMS.API.LMSStep.SelectLMSTask)
                End If

			' now get the district
			sStat = _IgorService.GetUserDistrict(Username)
			xStudentDoc = New XmlDocument
			xStudentDoc.LoadXml(sStat)
			_DistrictCode = xStudentDoc.SelectSingleNode("/ResponseMessage/DistrictCode").InnerText
			Catch ex As WebException
                _UserID = -1
                Success = False
                ErrorMessage = My.Resources.Localization.UnableToConnect
                RaiseDisplayStep(LMS.API.LMSStep.Authenticate)
            Catch ex As Exception
                _UserID = -1
                Success = False
                ErrorMessage = My.Resources.Localization.UnableToConnect
                RaiseDisplayStep(LMS.API.LMSStep.Authenticate)
            End Try
        End Sub

        Public Overrides Sub getCourses()

        End Sub

        Public Overrides Sub getGradebookDescriptors()

        End Sub

        Public Overrides Sub getInstitutions()

        End Sub

        Public Overrides Sub getParticipantList()

        End Sub

		''' <summary>
		''' Builds a SessionData document with header fields and one Student element per answering
		''' participant, then uploads it with InsertResponses.
		''' </summary>
		Public Overrides Sub addResponses()

			Dim xExportDoc As New XmlDocument
			Dim xExportData As XmlNode
			' add header
			xExportData = xExportDoc.AppendChild(xExportDoc.CreateElement("SessionData"))
			xExportData.AppendChild(xExportDoc.CreateElement("DistrictCode")).InnerText = Me._DistrictCode
			' Header values come from keys in the session's QuestionListSource.
			xExportData.AppendChild(xExportDoc.CreateElement("SchoolCode")).InnerText = Me._Session.QuestionListSource("schoolcode")
			xExportData.AppendChild(xExportDoc.CreateElement("TeacherId")).InnerText = Me._Session.QuestionListSource("teacherid")
			xExportData.AppendChild(xExportDoc.CreateElement("TCSId")).InnerText = Me._Session.QuestionListSource("tcsid")
			xExportData.AppendChild(xExportDoc.CreateElement("AssessmentTerm")).InnerText = Me._Session.QuestionListSource("assessmentterm")
			xExportData.AppendChild(xExportDoc.CreateElement("AssessmentId")).InnerText = Me._Session.QuestionListSource("assessmentid")
			' From here on xExportData points at StudentList, so the later ChildNodes check counts
			' students.
			xExportData = xExportData.AppendChild(xExportDoc.CreateElement("StudentList"))
			Dim xParticipant As XmlNode
			Dim xResponse As XmlNode
			Dim oResponse As Lorvonia.TTSessionLibrary.TTResponse

			For Each participant As Lorvonia.TTSessionLibrary.TTParticipant In _Session.ParticipantList.Participants
				' Participants with no responses or an empty Userinfo are skipped; Userinfo
				' becomes the student id.
				If participant.ResponseCount > 0 AndAlso Not String.IsNullOrEmpty(participant.Userinfo) Then
					xParticipant = xExportData.AppendChild(xExportDoc.CreateElement("Student"))
					xParticipant.Attributes.Append(xExportDoc.CreateAttribute("id"))
					xParticipant.Attributes("id").Value = participant.Userinfo
					' now start adding the responses
					For i As Integer = 0 To ControlModule.m_oSession.QuestionCount - 1
						If ControlModule.m_oSession.Question(i).TPQuestionType = Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
							' Responses are looked up by the participant's AssignedDeviceID.
							oResponse = ControlModule.m_oSession.Question(i).Responses(participant.AssignedDeviceID)
							If oResponse IsNot Nothing AndAlso oResponse.Invalid = False Then
								xResponse = xParticipant.AppendChild(xExportDoc.CreateElement("Question"))
								xResponse.Attributes.Append(xExportDoc.CreateAttribute("id")).Value = i + 1
								' A response of "0" is sent as "10"; any other response is sent
								' unchanged.
								If oResponse.Response = "0" Then
									xResponse.Attributes.Append(xExportDoc.CreateAttribute("response")).Value = "10"
								Else
									xResponse.Attributes.Append(xExportDoc.CreateAttribute("response")).Value = oResponse.Response
								End If
								If oResponse.State = Lorvonia.TTSessionLibrary.TTValueType.Correct Then
									xResponse.Attributes.Append(xExportDoc.CreateAttribute("correct")).Value = 1
								Else
									xResponse.Attributes.Append(xExportDoc.CreateAttribute("correct")).Value = 0
								End If
							Else ' No responses from current student
								xResponse = xParticipant.AppendChild(xExportDoc.CreateElement("Question"))
								xResponse.Attributes.Append(xExportDoc.CreateAttribute("id")).Value = i + 1
								xResponse.Attributes.Append(xExportDoc.CreateAttribute("response")).Value = "-"
								xResponse.Attributes.Append(xExportDoc.CreateAttribute("correct")).Value = 0
							End If
						Else 'Insert placeholder
							' Questions that are not single-response are sent with the same "-"
							' placeholder, so every student carries one entry per question.
							xResponse = xParticipant.AppendChild(xExportDoc.CreateElement("Question"))
							xResponse.Attributes.Append(xExportDoc.CreateAttribute("id")).Value = i + 1
							xResponse.Attributes.Append(xExportDoc.CreateAttribute("response")).Value = "-"
							xResponse.Attributes.Append(xExportDoc.CreateAttribute("correct")).Value = 0
						End If
					Next
				End If
			Next
			' test for at least one student
			If xExportData.ChildNodes.Count > 0 Then
				Try
					' FirstChild is the SessionData root, so the whole document is sent.
					_IgorService.InsertResponses(xExportDoc.FirstChild.OuterXml)
					Success = True
					ErrorMessage = My.Resources.Localization.SessionExportSuccess
					RaiseDisplayStep(LMSStep.TestExported)
				Catch ex As Exception
					ErrorMessage = My.Resources.Localization.SessionTransmissionError
					Success = False
				End Try
			Else
				ErrorMessage = ControlModule.DisplayString(My.Resources.Localization.SessionExportFail_NoParticipants, "IGOR")
				Success = False
			End If
		End Sub

		Public Overrides Sub StartTestImport()
			RaiseDisplayStep(LMSStep.Igor_SelectTest)
		End Sub

		''' <summary>
		''' Returns True only when it raised an earlier step. The cases with empty bodies fall
		''' through to return False.
		''' </summary>
		Public Overrides Function StepBack() As Boolean
			Select Case CurrentStep
				Case LMSStep.SelectLMS

				Case LMSStep.SelectLMSTask
                    RaiseDisplayStep(LMSStep.SelectLMS)
                    Return True
                Case LMSStep.SelectCourse

				Case LMSStep.UploadSessions

				Case LMS.API.LMSStep.ExportTest
					RaiseDisplayStep(LMSStep.SelectLMSTask)
					Return True
                Case LMS.API.LMSStep.Igor_SelectTest
                    RaiseDisplayStep(LMSStep.SelectLMSTask)
                    Return True
			End Select
			Return False
		End Function

		Public Overrides Sub updateGrades()

		End Sub

		Public Overrides Function IsValidSession(oSession As Lorvonia.TTSessionLibrary.TTSession) As Boolean
			If oSession Is Nothing Then Return False
            ' Only sessions whose "lmsname" value equals "IGOR" are accepted; a Nothing session
            ' was already rejected above.
            Return oSession.QuestionListSource("lmsname") = Name
        End Function
    End Class
End Namespace
