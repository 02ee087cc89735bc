' Updating a course roster and sending grades from frmLMS.
Imports System.Windows.Forms
Imports ELLEREN
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository

Public Class GradeTests
    Inherits Fixture

    ''' <summary>
    ''' Checks and selects the first export-list entry whose text starts with the given prefix, so
    ''' "Total Points" matches "Total Points DraleZa". If nothing matches, FindIndex gives -1 and
    ''' SetItemChecked throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Shared Sub CheckItem(form As Form, text As String)
        Dim list = Find(Of CheckedListBox)(form, "chklstboxexportsession")
        Dim index As Integer = list.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString().StartsWith(text))
        list.SetItemChecked(index, True)
        list.SelectedIndex = index
    End Sub

    <Fact>
    Public Sub SessionAndTotalColumnsAreSentToTheLMS()
        Dim course As TTCourse = LinkedCourse()
        ' Quiz 1 gives Bo 10 of 10 and Cy 0. Quiz 2 below gives each of them 10, so the points
        ' total later works out to Bo 10+10=20 and Cy 0+10=10, out of 10+10=20.
        GradedSession(course, "Quiz 1", "B2=1", "C3=2")
        GradedSession(course, "Quiz 2", "B2=1", "C3=1")
        Dim form As New frmLMS(frmLMS.LMSActionType.UploadGrades, course, New Settings())
        Dim items As String() = Nothing
        ' The second step waits until the export list has been filled after sign-in. It then
        ' copies the list's texts, checks two entries, updates participants and exports.
        Run(form,
            Once(Function() True, Sub() SignInForm(form, "Blackboard", "ann", "pw-ann")),
            Once(Function() Find(Of CheckedListBox)(form, "chklstboxexportsession").Items.Count > 0,
                 Sub()
                     items = Find(Of CheckedListBox)(form, "chklstboxexportsession").Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                     CheckItem(form, "Quiz 1")
                     CheckItem(form, "Total Points")
                     Click(form, "btnUpdateParticipant")
                     Click(form, "btnExportSession")
                 End Sub))

        ' Both sessions are listed first, followed by three total columns whose names carry the
        ' DraleZa suffix.
        Assert.Equal({"Quiz 1", "Quiz 2", "Total Performance DraleZa", "Total Participation DraleZa", "Total Points DraleZa"}, items)
        Dim quiz As LMSServers.LMSServer.Column = LmsCourse.Columns.Single(Function(c) c.Name = "Quiz 1")
        Assert.Equal(10.0, quiz.MaxScore)
        Assert.Equal(10.0, quiz.Scores(Bo.Id))
        Assert.Equal(0.0, quiz.Scores(Cy.Id))
        Dim total As LMSServers.LMSServer.Column = LmsCourse.Columns.Single(Function(c) c.Name.StartsWith("Total Points"))
        Assert.Equal(20.0, total.MaxScore)
        Assert.Equal(20.0, total.Scores(Bo.Id))
        Assert.Equal(10.0, total.Scores(Cy.Id))
        ' Two entries were checked (Quiz 1 and Total Points), hence the count of 2; Quiz 2 is
        ' listed but not sent.
        Assert.Contains(Messages, Function(m) m.Contains("sent 2 grade column(s)"))
        ' Sending the session stamps its LastUpload, so it is no longer Date.MinValue.
        Assert.NotEqual(Date.MinValue, course.Sessions.Single(Function(m) m.Name = "Quiz 1").LastUpload)
    End Sub

    <Fact>
    Public Sub UpdateBringsTheRosterInLineWithTheLMSAndShowsTheCourse()
        Dim course As TTCourse = LinkedCourse()
        Dim di As New LMSServers.LMSServer.User With {.Id = "4", .UserName = "di", .FirstName = "Di", .LastName = "Dunn"}
        Lms.Users.Add(di)
        ' The LMS side now differs from the course in three ways: Bo leaves the course, Di joins
        ' it, and Cy's last name changes.
        LmsCourse.Members.RemoveAll(Function(m) m.User Is Bo)
        LmsCourse.Members.Add(New LMSServers.LMSServer.Member With {.User = di})
        Cy.LastName = "Cole-Smith"
        ' Cy's account record is renamed as well. Di is added to the LMS users alone, not to
        ' Account.Participants, and is the only one expected in the unlicensed notice.
        Account.Participants.Single(Function(p) p.lmsId = Cy.Id).lastName = "Cole-Smith"
        Dim form As New frmLMS(frmLMS.LMSActionType.Update, course, New Settings())
        Dim message As String = Nothing
        Dim unlicensed As String() = Nothing
        ' Steps: sign in, then read and dismiss the unlicensed-participants notice. Last, wait
        ' until the update button is disabled and the label reports "updated" before reading the
        ' message and closing the form.
        Run(form,
            Once(Function() True, Sub() SignInForm(form, "Blackboard", "ann", "pw-ann")),
            Once(Function() Visible(Of frmUnlicensedParticipantsNotification)() IsNot Nothing,
                 Sub()
                     Dim notice = Visible(Of frmUnlicensedParticipantsNotification)()
                     unlicensed = Find(Of ListBox)(notice, "lstUnlicensedParticipants").Items.Cast(Of String)().ToArray()
                     Click(notice, "btnOK")
                 End Sub),
            Once(Function() Not Find(Of Button)(form, "btnUpdateParticipant").Enabled AndAlso Find(Of Label)(form, "lblUserMessage").Text.Contains("updated"),
                 Sub()
                     message = Find(Of Label)(form, "lblUserMessage").Text
                     form.Close()
                 End Sub))

        Assert.Equal({"Dunn, Di"}, unlicensed)
        ' The roster ends with Cy under the new name and Di added, while Bo is no longer in it.
        Assert.Equal({"Cole-Smith", "Dunn"}, course.MasterList.Participants.Select(Function(p) p.LastName).OrderBy(Function(n) n))
        Assert.Equal("2 participant(s) updated.", message)
        ' After the update, the course is the one handed to the results manager.
        Assert.Same(course, DraleZa.frmResultsManager.Shown)
    End Sub

End Class
