' Classes that will be serialized to send to the central LMS server
Public Class LMSGradeUpload
    Public token As String
    Public instituteId As String

    ''' <summary>
    ''' Starts as an empty list, so grade sets can be added right after construction.
    ''' </summary>
    Public grades As New List(Of GradesModel)
End Class
Public Class GradesModel
	Public courseId As String, courseName As String, gradeName As String, maxValue As String
	''' <summary>
	''' Stays Nothing until the first AddScore call, so code that reads it must handle a null list.
	''' </summary>
	Public participants As List(Of GradeModel)

    Public Class GradeModel
        Public userId As String
        Public score As String

        Public Sub New(newUserId As String, newScore As String)
            userId = newUserId
            score = newScore
        End Sub
    End Class

	Public Sub AddScore(userId As String, score As String)
		If (participants Is Nothing) Then
			participants = New List(Of GradeModel)
		End If

		' Each call appends a new entry, so adding the same userId twice leaves two entries for
		' that user.
		participants.Add(New GradeModel(userId, score))
	End Sub

End Class
