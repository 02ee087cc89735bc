' Moodle: its own services, with encrypted credentials (password sign-in) or a single-sign-on token.
Imports System.Windows.Forms
Imports CefSharp.WinForms
Imports ELLEREN
Imports Turning.Repository

Public Class MoodleTests
    Inherits Fixture

    <Fact>
    Public Sub PasswordSignInImportsTheTaughtCourse()
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Dim courses As String() = Nothing
        Run(form, Once(Function() True, Sub()
                                            SignInForm(form, "Moodle", "ann", "pw-ann")
                                            ' The course list is read right after sign-in, within
                                            ' the same step as the import.
                                            courses = Find(Of CheckedListBox)(form, "chkCourseImport").Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                                            UserClick(Find(Of CheckBox)(form, "chkSelectDeselctAll"))
                                            Click(form, "btnImport")
                                        End Sub))

        ' Moodle lists the course by name alone, unlike the "id - name" entries of the Blackboard
        ' password tests.
        Assert.Equal({"Biology"}, courses)
        Dim imported As TTCourse = Repository.Courses.Single(Function(c) c.Name = "Biology").OpenCourse
        Assert.Equal("101", imported.LMSSource)
        Assert.Equal({"Berg", "Cole"}, imported.MasterList.Participants.Select(Function(p) p.LastName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub SingleSignOnTokenSendsASessionColumn()
        Dim course As TTCourse = LinkedCourse()
        GradedSession(course, "Quiz 1", "B2=1", "C3=2")
        Dim form As New frmLMS(frmLMS.LMSActionType.UploadGrades, course, New Settings())
        Dim browser As ChromiumWebBrowser = Nothing
        Run(form,
            Once(Function() True, Sub() SignInForm(form, "Moodle SSO")),
            Once(Function()
                     ' Same wait as the Blackboard single sign-on: the browser in pnlAltLogin must
                     ' be visible and the back button enabled. MoodleSSOPage is then appended
                     ' directly to Lms.Url, with the credentials as query parameters.
                     browser = Find(Of Panel)(form, "pnlAltLogin").Controls.OfType(Of ChromiumWebBrowser)().FirstOrDefault()
                     Return browser IsNot Nothing AndAlso browser.Visible AndAlso Find(Of Button)(form, "btnaltloginback").Enabled
                 End Function,
                 Sub() browser.Load(Lms.Url & LMSServers.LMSServer.MoodleSSOPage & "?username=ann&password=pw-ann")),
            Once(Function() Find(Of CheckedListBox)(form, "chklstboxexportsession").Items.Count > 0,
                 Sub()
                     Dim list = Find(Of CheckedListBox)(form, "chklstboxexportsession")
                     ' The single session in the export list is checked and selected, and
                     ' participants are updated before the export.
                     list.SetItemChecked(0, True)
                     list.SelectedIndex = 0
                     Click(form, "btnUpdateParticipant")
                     Click(form, "btnExportSession")
                 End Sub))

        Dim quiz As LMSServers.LMSServer.Column = LmsCourse.Columns.Single()
        Assert.Equal("Quiz 1", quiz.Name)
        ' Scores are keyed by LMS user id: user 2 gets 10 and user 3 gets 0.
        Assert.Equal({"2=10", "3=0"}, quiz.Scores.Select(Function(s) s.Key & "=" & s.Value))
    End Sub

End Class
