' TurningGradeUpload: grades sent to the gradebook server after a session save, with the licence check in force.
Imports System.Windows.Forms
Imports ELLEREN
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository

Public Class GradeUploadAfterSaveTests
    Inherits Fixture

    ''' <summary>
    ''' Runs UploadGradesAfterSave while the given UI steps are driven and returns its result. The
    ''' Using block disposes what Drive returns once the call has come back.
    ''' </summary>
    Private Function UploadAfterSave(session As TTSession, ParamArray steps As [Step]()) As Boolean
        ' With no steps, Drive gets one step whose condition is always False, so that step's
        ' Nothing action is never invoked.
        Using Drive(If(steps.Length = 0, {Once(Function() False, Nothing)}, steps))
            Return TurningGradeUpload.UploadGradesAfterSave(session)
        End Using
    End Function

    ''' <summary>The status window's text once the upload is done (at most 10 s).</summary>
    Private Shared Function FinalStatus() As String
        Dim started = Date.Now
        Dim status As Label = Nothing
        ' Pumps messages on each pass so the status window can appear and update. The last label
        ' found is kept even if the window closes, and the loop ends on any text other than the
        ' two in-progress wordings, or at the deadline.
        Do
            Application.DoEvents()
            Dim window = Visible(Of frmTaskStatus)()
            If window IsNot Nothing Then status = Find(Of Label)(window, "lblStatus")
        Loop Until (status IsNot Nothing AndAlso status.Text <> "Uploading Grades" AndAlso status.Text <> "Uploading grades...") OrElse (Date.Now - started).TotalSeconds > 10
        ' Closing the window here keeps later Visible lookups from finding it, such as the
        ' Assert.Null check in the no-licence test.
        Visible(Of frmTaskStatus)()?.Close()
        ' Nothing when no status window appeared before the deadline.
        Return status?.Text
    End Function

    ''' <summary>The upload warning (a Friend form of 007).</summary>
    Private Shared Function Warning() As Form
        ' Gives Nothing while the warning is not shown, so the call can serve directly as a step
        ' condition.
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Name = "frmUploadWarning")
    End Function

    <Fact>
    Public Sub LicensedParticipantsGradesGoToTheGradebookServer()
        Dim course As TTCourse = LinkedCourse()
        Dim session As TTSession = GradedSession(course, "Quiz 1", "B2=1", "C3=2")

        Assert.True(UploadAfterSave(session))

        Assert.Equal("Grades Uploaded", FinalStatus())
        ' The gradebook holds exactly one column, keyed by the course id, a slash, then the column
        ' id.
        Dim column = Lms.Gradebook.Single()
        Assert.StartsWith(course.CourseID.ToString() & "/", column.Key)
        Assert.Equal("Upload of Quiz 1", CStr(column.Value("comment")))
        ' Grades are keyed by Turning id: Bo (t2) gets 10 points and Cy (t3) gets 0.
        Assert.Equal({"t2=10", "t3=0"}, column.Value("grades").Select(Function(g) CStr(g("turningId")) & "=" & CDbl(g("points"))))
        ' The column id taken from the key is the one the course now records against the session's
        ' metadata.
        Assert.Equal(column.Key.Split("/"c)(1), course.SessionColumnId(session.MetaData))
    End Sub

    <Fact>
    Public Sub WithoutLicencesOrSeatsNothingIsUploaded()
        Dim course As TTCourse = LinkedCourse()
        For Each p In course.MasterList.Participants
            p.IsParticipantLicensed = False
        Next
        Dim session As TTSession = GradedSession(course, "Quiz 1", "B2=1", "C3=2")

        ' UploadGradesAfterSave still returns True when it sends nothing. The outcome shows only
        ' in the message, the empty gradebook and the absent status window.
        Assert.True(UploadAfterSave(session))

        Assert.Empty(Lms.Gradebook)
        Assert.Contains(Messages, Function(m) m.Contains("no licensed, registered participants"))
        Assert.Null(Visible(Of frmTaskStatus)())
    End Sub

    <Fact>
    Public Sub UnlicensedParticipantsTakeOnlyTheSeatsTheLicenceGives()
        ' The licence is added before SignIn, so signing in picks up its single seat, valid for 30
        ' days.
        Instructor.licenses.Add(New AccountServer.AccountServer.License With {.product = UserAccount.LicenseProduct, .type = UserAccount.LicenseType,
                                .id = "L1", .seats = 1, .expirationDate = Date.Now.AddDays(30)})
        SignIn()
        Dim course As TTCourse = LinkedCourse()
        For Each p In course.MasterList.Participants
            p.IsParticipantLicensed = False
        Next
        Dim session As TTSession = GradedSession(course, "Quiz 1", "B2=1", "C3=1")
        Dim listed As String() = Nothing

        ' Both unlicensed participants are listed in the warning, which is dismissed with OK
        ' before the upload status is read.
        Assert.True(UploadAfterSave(session, Once(Function() Warning() IsNot Nothing,
                                                  Sub()
                                                      Dim shown As Form = Warning()
                                                      listed = Find(Of ListBox)(shown, "lstUnlicensedDetails").Items.Cast(Of String)().ToArray()
                                                      Click(shown, "btnOk")
                                                  End Sub)))

        Assert.Equal("Grades Uploaded", FinalStatus())
        Assert.Equal({"Berg, Bo", "Cole, Cy"}, listed)
        ' With one seat, grades are sent for only one of the two unlicensed participants, t2.
        Assert.Equal({"t2"}, Lms.Gradebook.Single().Value("grades").Select(Function(g) CStr(g("turningId"))))
    End Sub

    <Fact>
    Public Sub AFailedTotalUploadKeepsItsColumnForTheNextTry()
        Dim course As TTCourse = LinkedCourse()
        GradedSession(course, "Quiz 1", "B2=1", "C3=2")
        ' The first total upload succeeds and stores the points column id under the course's
        ' "points" property.
        Assert.True(TurningGradeUpload.SilentTotalUpload(course, GradebookServer.TotalColumnEnum.Points))
        Dim columnId As String = course.LMSProperty("points")
        GradedSession(course, "Quiz 2", "B2=1", "C3=1")
        ' Pointing the gradebook URL at a path with no gradebook makes the second total upload
        ' fail.
        TTConfig.GradebookUrl = Lms.Url & "/no-gradebook"

        ' SilentTotalUpload returns True even though this upload fails, so the test checks the
        ' course state instead.
        Assert.True(TurningGradeUpload.SilentTotalUpload(course, GradebookServer.TotalColumnEnum.Points))

        Assert.NotNull(columnId)
        ' The failure leaves the stored column id unchanged and the points total still flagged for
        ' upload, so a later try has the same column to send to.
        Assert.Equal(columnId, course.LMSProperty("points"))
        Assert.True(course.Info.TotalColumnRequiresUpload(GradebookServer.TotalColumnEnum.Points))
    End Sub

End Class
