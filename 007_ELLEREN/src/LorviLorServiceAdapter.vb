Imports Lorvonia.TTSessionLibrary
Imports VelviTra
Imports ELLEREN.LMS.API


''' <summary>
''' Orders courses by Id in the current culture, ignoring case, so "bio101" and "BIO101" compare as
''' equal.
''' </summary>
Public Class ILMSCourseComparer
    Implements IComparer(Of ILMSCourse)

    Public Function Compare(x As ILMSCourse, y As ILMSCourse) As Integer Implements IComparer(Of ILMSCourse).Compare
        Return String.Compare(x.Id, y.Id, StringComparison.CurrentCultureIgnoreCase)
    End Function
End Class

''' <summary>
''' Orders by last name and then by first name, both case-insensitive. "smith, Anna" sorts before
''' "Smith, bob" because the last names tie and "Anna" comes before "bob".
''' </summary>
Public Class ParticipantInfoComparer
    Implements IComparer(Of ParticipantInfo)

    Public Function Compare(x As ParticipantInfo, y As ParticipantInfo) As Integer Implements IComparer(Of ParticipantInfo).Compare
        Dim result As Integer = String.Compare(x.lastName, y.lastName, StringComparison.CurrentCultureIgnoreCase)
        Return If(result <> 0, result, String.Compare(x.firstName, y.firstName, StringComparison.CurrentCultureIgnoreCase))
    End Function
End Class

Public Class LorviLorServiceAdapter

    ''' <summary>
    ''' Returns a list only on a successful, non-empty result. UNKNOWN_ERROR and an empty list each
    ''' show the user a message and return Nothing; any other result code, or a null list, returns
    ''' Nothing without a message.
    ''' </summary>
    Public Function GetCourse(ByRef parentForm As Form) As List(Of ILMSCourse)
        Dim cCourses As List(Of ILMSCourse) = Nothing
        Dim errorCode As LorviLor.TASResult
        Dim courses As List(Of ParticipantListInfo) = Nothing

        ' courses is filled only through the ByRef argument, and the result code decides whether
        ' it is used.
        errorCode = LorviLor.GetParticipantLists(courses)

        If errorCode = LorviLor.TASResult.UNKNOWN_ERROR Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.RegistrationServerErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.RegistrationServerErrorAlertTitle, parentForm, "OK")
        ElseIf errorCode = LorviLor.TASResult.SUCCESS AndAlso courses IsNot Nothing Then
            If courses.Count > 0 Then

                cCourses = New List(Of ILMSCourse)
                For Each course In courses
                    Dim singleCourse As New LMSCourse(course.id, course.name)
                    singleCourse.StudentCount = course.participantCount  ' return the number of students in the course
                    ' The server's customId is stored as BuildingId.
                    singleCourse.BuildingId = course.customId
                    cCourses.Add(singleCourse)
                Next

                ' Sorting by Id gives callers courses in a fixed order.
                cCourses.Sort(New ILMSCourseComparer())
            Else
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.NoParticipantListsAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.NoParticipantListsAlertTitle, parentForm, "OK")

            End If
        End If

        Return cCourses

    End Function

    ''' <summary>
    ''' Returns Nothing when GetListParticipants does not succeed. Otherwise it returns a list named
    ''' courseName with six columns and one participant per server entry.
    ''' </summary>
    Public Function getParticipantList(courseId As String, courseName As String) As TTParticipantList

        Dim participList As TTParticipantList = Nothing
        Dim participants As List(Of ParticipantInfo) = Nothing

        If LorviLor.GetListParticipants(courseId, participants) = LorviLor.TASResult.SUCCESS Then

            participList = New Lorvonia.TTSessionLibrary.TTParticipantList()
            participList.Name = courseName
            participList.LMSSource = courseId
            participList.LmsUrl = LorviLor.URL
            ' turningid holds the server's participant id and is hidden; the five columns after it
            ' are marked read-only.
            participList.AddHeader("turningid")
            participList.Header("turningid").IsHidden = True
            participList.AddHeader("firstname")
            participList.Header("firstname").IsReadOnly = True
            participList.AddHeader("lastname")
            participList.Header("lastname").IsReadOnly = True
            participList.AddHeader("userid")
            participList.Header("userid").IsReadOnly = True
            participList.AddHeader("email")
            participList.Header("email").IsReadOnly = True
            participList.AddHeader("activelicense")
            participList.Header("activelicense").IsReadOnly = True

            ' Sorts in place, so rows are added by last name and then first name.
            participants.Sort(New ParticipantInfoComparer)
            For Each participant In participants
                Dim newParticipant As Lorvonia.TTSessionLibrary.TTParticipant = participList.AddParticipant
                If participant.responseCards IsNot Nothing Then
                    ' Cards are sorted case-insensitively and registered in that order; Nothing
                    ' entries are skipped.
                    participant.responseCards.Sort(System.StringComparer.CurrentCultureIgnoreCase)
                    For Each register In participant.responseCards
                        If register IsNot Nothing Then newParticipant.Register(register)
                    Next

                End If
                ' The responseWareId, when present, is registered after all response cards.
                If participant.responseWareId IsNot Nothing Then newParticipant.Register(participant.responseWareId)

                ' Stores the server id in the hidden turningid column set up above.
                newParticipant.Header("turningid") = participant.id

                newParticipant.FirstName = participant.firstName
                newParticipant.LastName = participant.lastName
                newParticipant.Email = participant.email
                newParticipant.Userinfo = participant.customId

                newParticipant.IsParticipantLicensed = participant.isLicensed


            Next

        End If

        Return participList

    End Function

    ''' <summary>
    ''' Returns True only for AUTHENTICATED. An unreachable server shows the communication-error
    ''' message, any other result shows the registration-server message, and both return False.
    ''' </summary>
    Public Function login(password As String, ByRef parentForm As Form) As Boolean
        Dim loggedIn As Boolean = False

        Select Case LorviLor.LoginWithCookie()
            Case LorviLor.AuthenticationResult.AUTHENTICATED
                loggedIn = True
            Case LorviLor.AuthenticationResult.SERVER_NOT_REACHABLE
                loggedIn = False
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.CommunicationErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.CommunicationErrorAlertTitle, parentForm, "OK")
            Case Else
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.RegistrationServerErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.RegistrationServerErrorAlertTitle, parentForm, "OK")
                loggedIn = False
        End Select
        Return loggedIn
    End Function

End Class
