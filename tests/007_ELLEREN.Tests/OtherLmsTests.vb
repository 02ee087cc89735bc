' The other integrations, each through its own service: Angel, Brightspace, Canvas and Sakai.
Imports System.Windows.Forms
Imports CefSharp.WinForms
Imports ELLEREN
Imports Turning.Repository

Public Class OtherLmsTests
    Inherits Fixture

    ''' <summary>
    ''' Ticks select-all through a simulated user click, then imports every listed course.
    ''' </summary>
    Private Sub ImportAll(form As Form)
        UserClick(Find(Of CheckBox)(form, "chkSelectDeselctAll"))
        Click(form, "btnImport")
    End Sub

    ''' <summary>
    ''' Single throws unless exactly one course has the name.
    ''' </summary>
    Private Shared Function Imported(name As String) As TTCourse
        Return Repository.Courses.Single(Function(c) c.Name = name).OpenCourse
    End Function

    <Fact>
    Public Sub AngelPasswordSignInImportsTheLessonRoster()
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Run(form, Once(Function() True, Sub()
                                            SignInForm(form, "Angel", "ann", "pw-ann")
                                            ImportAll(form)
                                        End Sub))
        Dim course As TTCourse = Imported("Biology")
        ' The Angel source joins the course id and the lesson id with a pilcrow.
        Assert.Equal("101¶101L", course.LMSSource)
        Assert.Equal({"Berg", "Cole"}, course.MasterList.Participants.Select(Function(p) p.LastName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub AngelPasswordWithMarkupSignsInAndImports()
        ' The server-side password is changed to contain &, < and >, so sign-in succeeds only if
        ' these characters reach the server unaltered.
        Teacher.Password = "p&w<ann>"
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Run(form, Once(Function() True, Sub()
                                            SignInForm(form, "Angel", "ann", "p&w<ann>")
                                            ImportAll(form)
                                        End Sub))
        Dim course As TTCourse = Imported("Biology")
        Assert.Equal({"Berg", "Cole"}, course.MasterList.Participants.Select(Function(p) p.LastName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub AngelSendsASessionWhoseNameHasAnAmpersand()
        Dim course As TTCourse = LinkedCourse()
        ' The session name contains an ampersand, which must come back unaltered as the column
        ' name.
        GradedSession(course, "Quiz & Review", "B2=1", "C3=2")
        Dim form As New frmLMS(frmLMS.LMSActionType.UploadGrades, course, New Settings())
        Run(form,
            Once(Function() True, Sub() SignInForm(form, "Angel", "ann", "pw-ann")),
            Once(Function() Find(Of CheckedListBox)(form, "chklstboxexportsession").Items.Count > 0,
                 Sub()
                     ' Export steps match the other upload tests: check and select the first
                     ' session, update participants, then export.
                     Dim list = Find(Of CheckedListBox)(form, "chklstboxexportsession")
                     list.SetItemChecked(0, True)
                     list.SelectedIndex = 0
                     Click(form, "btnUpdateParticipant")
                     Click(form, "btnExportSession")
                 End Sub))
        Dim quiz As LMSServers.LMSServer.Column = LmsCourse.Columns.Single()
        Assert.Equal("Quiz & Review", quiz.Name)
        ' Bo scores 10 and Cy 0, keyed by LMS user ids 2 and 3.
        Assert.Equal({"2=10", "3=0"}, quiz.Scores.Select(Function(s) s.Key & "=" & s.Value))
    End Sub

    <Fact>
    Public Sub BrightspaceWithoutBrowserSignInFallsBackToThePassword()
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Run(form, Once(Function() True, Sub()
                                            ' Sign-in with no credentials first posts "NO LDAP".
                                            ' Entering the username and password and then
                                            ' connecting still signs in, and the import follows.
                                            SignInForm(form, "Brightspace")
                                            Find(Of TextBox)(form, "txtUname").Text = "ann"
                                            Find(Of TextBox)(form, "txtPwd").Text = "pw-ann"
                                            Click(form, "btnConnect")
                                            ImportAll(form)
                                        End Sub))
        ' "NO LDAP" must be the first message, ahead of any import message.
        Assert.Equal("NO LDAP", Messages.First())
        Dim course As TTCourse = Imported("Biology")
        Assert.Equal({"Berg", "Cole"}, course.MasterList.Participants.Select(Function(p) p.LastName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub CanvasSignsInThroughOAuthInTheBrowser()
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Dim browser As ChromiumWebBrowser = Nothing
        Run(form,
            Once(Function() True, Sub() SignInForm(form, "Canvas")),
            Once(Function()
                     ' Waits for the OAuth page in the browser. Its address already carries a
                     ' query string, so the credentials are appended with "&".
                     browser = Find(Of Panel)(form, "pnlAltLogin").Controls.OfType(Of ChromiumWebBrowser)().FirstOrDefault()
                     Return browser IsNot Nothing AndAlso browser.Visible AndAlso Find(Of Button)(form, "btnaltloginback").Enabled
                 End Function,
                 Sub() browser.Load(browser.Address & "&username=ann&password=pw-ann")),
            Once(Function() Find(Of Panel)(form, "pnlselectcourse").Visible, Sub() ImportAll(form)))
        ' Once the course-selection panel shows, every course is imported, and Biology holds both
        ' participants.
        Dim course As TTCourse = Imported("Biology")
        Assert.Equal({"Berg", "Cole"}, course.MasterList.Participants.Select(Function(p) p.LastName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub SakaiSendsASessionColumnWithDevices()
        Dim course As TTCourse = LinkedCourse()
        ' The Sakai upload follows the same path as Angel's: sign in, check the first session,
        ' update participants, export.
        GradedSession(course, "Quiz 1", "B2=1", "C3=2")
        Dim form As New frmLMS(frmLMS.LMSActionType.UploadGrades, course, New Settings())
        Run(form,
            Once(Function() True, Sub() SignInForm(form, "Sakai", "ann", "pw-ann")),
            Once(Function() Find(Of CheckedListBox)(form, "chklstboxexportsession").Items.Count > 0,
                 Sub()
                     Dim list = Find(Of CheckedListBox)(form, "chklstboxexportsession")
                     list.SetItemChecked(0, True)
                     list.SelectedIndex = 0
                     Click(form, "btnUpdateParticipant")
                     Click(form, "btnExportSession")
                 End Sub))
        Dim quiz As LMSServers.LMSServer.Column = LmsCourse.Columns.Single()
        Assert.Equal("Quiz 1", quiz.Name)
        ' Scores are keyed by LMS user id: 2 gets 10 and 3 gets 0.
        Assert.Equal({"2=10", "3=0"}, quiz.Scores.Select(Function(s) s.Key & "=" & s.Value))
    End Sub

    <Fact>
    Public Sub WebRegistrationToolRegistersTheDevicesStudentsRegistered()
        Dim course As TTCourse = LinkedCourse()
        ' An unassigned participant holds device ZZ9, which the LMS reports as registered by
        ' student S2.
        course.Unassigned.AddParticipant().AssignDeviceID("ZZ9")
        Lms.WebRegistrations.Add("ZZ9", "S2")
        ' The form uses AllActions; the Web Registration Tool is chosen with no credentials, and
        ' an update alone is clicked.
        Dim form As New frmLMS(frmLMS.LMSActionType.AllActions, course, New Settings())
        Dim message As String = Nothing
        Run(form, Once(Function() True, Sub()
                                            SignInForm(form, "Web Registration Tool")
                                            Click(form, "btnUpdateParticipant")
                                            message = Find(Of Label)(form, "lblUserMessage").Text
                                            form.Close()
                                        End Sub))
        Assert.Equal("1 participant(s) updated.", message)
        ' ZZ9 ends up among the devices of the participant whose Userinfo is S2, reported as one
        ' participant updated.
        Assert.Contains("ZZ9", course.MasterList.Participants.Single(Function(p) p.Userinfo = "S2").Devices)
    End Sub

End Class
