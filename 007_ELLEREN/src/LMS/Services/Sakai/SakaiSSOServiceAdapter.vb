Imports ELLEREN.LMS.API
Imports ELLEREN.LMS.BaseSSOServiceAdapter
Imports Lorvonia.TTSessionLibrary

Namespace LMS.Services.Sakai
''' <summary>
''' SSO variant. The base class does the requests, and this class maps Sakai fields onto courses and
''' participants.
''' </summary>
Friend Class SakaiSSOServiceAdapter
	Inherits BaseSSOServiceAdapter

	Public Overrides ReadOnly Property EndPointPath As String
		Get
			Return "garbeno-tool"
		End Get
	End Property

	Protected Overrides Sub PostProcessInstitutions(institutions As List(Of ILMSInstitution))

		' Sakai 2.4 does not require that the user has specified an institution.
		' In 2.5 makes it required, but we need to trick it to work.
		' Any value can be specified here. For simplicity it is set to "Default"
		' Actually, it is required also in 2.4, but the UI has not implemented it. It automatically adds the value "Default".
		If (institutions.Count = 0) Then
			institutions.Add(New LMSInstitution("Default", "Default"))
		End If

	End Sub

	''' <summary>
	''' Adds one LMSCourse per entry in the response, with id and name copied unchanged.
	''' </summary>
	Protected Overrides Sub ProcessCourse(data As GetCourseListResponse.CourseInnerModel, courses As List(Of ILMSCourse))
		Dim course = New LMSCourse(data.courseId, data.courseName)
		courses.Add(course)
	End Sub

	Protected Overrides Sub ProcessParticipant(data As GetParticipantListResponse.ParticipantModel, part As TTParticipant)
		part.FirstName = data.firstName
		part.LastName = data.lastName
		' The LMS ID comes from batchUserId.
		part.LmsId = data.batchUserId
	End Sub

End Class
End Namespace
