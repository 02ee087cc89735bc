' Signing in (password and single sign-on), listing institutions and importing a course roster through frmLMS.
Imports System.Windows.Forms
Imports CefSharp.WinForms
Imports ELLEREN
Imports Turning.Repository

Public Class ImportTests
    Inherits Fixture

    ''' <summary>
    ''' Single throws if no course, or more than one, has that name, so each test expects exactly
    ''' one import.
    ''' </summary>
    Private Function ImportedCourse(name As String) As TTCourse
        Return Repository.Courses.Single(Function(c) c.Name = name).OpenCourse
    End Function

    <Fact>
    Public Sub PasswordSignInImportsTheCourseRosterWithRegistrations()
        ' The Download action is built without a course; the import itself creates one.
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Run(form, Once(Function() True, Sub()
                                            SignInForm(form, "Blackboard", "ann", "pw-ann")
                                            ' Select-all is ticked through a simulated user click
                                            ' before Import. With one course on offer, this
                                            ' imports one participant list.
                                            UserClick(Find(Of CheckBox)(form, "chkSelectDeselctAll"))
                                            Click(form, "btnImport")
                                        End Sub))

        ' Password sign-in names the course "id - name", here "101 - Biology", while the single
        ' sign-on test below finds plain "Biology".
        Dim imported As TTCourse = ImportedCourse("101 - Biology")
        Assert.Equal("101", imported.LMSSource)
        Assert.Equal({"Berg", "Cole"}, imported.MasterList.Participants.Select(Function(p) p.LastName).OrderBy(Function(n) n))
        ' Registration data comes across with the roster, so Berg's Turning id is t2.
        Assert.Equal("t2", imported.MasterList.Participants.First(Function(p) p.LastName = "Berg").TurningId)
        Assert.Contains(Messages, Function(m) m.Contains("imported 1 participant list"))
        ' The form's last participant-list id is the imported course's id.
        Assert.Equal(form.LastParticipantListId, imported.CourseID)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedAndTheLoginPanelStays()
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Dim loginVisible As Boolean
        Run(form, Once(Function() True, Sub()
                                            SignInForm(form, "Blackboard", "ann", "wrong")
                                            ' Read before Close, while the form's controls are
                                            ' still live.
                                            loginVisible = Find(Of Panel)(form, "pnlLogin").Visible
                                            form.Close()
                                        End Sub))
        ' The failed login leaves exactly one message, and no Biology course is imported.
        Assert.Equal({"LOGIN FAILED"}, Messages)
        Assert.True(loginVisible)
        Assert.Empty(Repository.Courses.Where(Function(c) c.Name.Contains("Biology")))
    End Sub

    <Fact>
    Public Sub SingleSignOnInTheBrowserImportsTheRoster()
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Dim browser As ChromiumWebBrowser = Nothing
        ' The browser is captured inside the condition so the next action can load into it.
        ' Loading the SSO login page with the credentials as query parameters completes sign-in,
        ' after which the course-selection panel appears.
        Run(form,
            Once(Function() True, Sub() SignInForm(form, "Blackboard SSO")),
            Once(Function()
                     browser = CefSharpBrowser(form)
                     ' Waits for the browser to be shown and the back button enabled before
                     ' loading anything.
                     Return browser IsNot Nothing AndAlso browser.Visible AndAlso Find(Of Button)(form, "btnaltloginback").Enabled
                 End Function,
                 Sub() browser.Load(Lms.Url & "/" & LMSServers.LMSServer.BlackboardSSOPath & "/loginpage?username=ann&password=pw-ann")),
            Once(Function() Find(Of Panel)(form, "pnlselectcourse").Visible,
                 Sub()
                     UserClick(Find(Of CheckBox)(form, "chkSelectDeselctAll"))
                     Click(form, "btnImport")
                 End Sub))

        Dim imported As TTCourse = ImportedCourse("Biology")
        Assert.Equal("101", imported.LMSSource)
        Assert.Equal({"Berg", "Cole"}, imported.MasterList.Participants.Select(Function(p) p.LastName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub InstitutionsAreListedAndTheChosenOneGivesItsCourses()
        ' A second institution, South College, offers Chemistry with the teacher enrolled as
        ' instructor.
        Dim south As New LMSServers.LMSServer.Institution With {.Id = "20", .Name = "South College"}
        Dim chem As New LMSServers.LMSServer.Course With {.Id = "201", .Name = "Chemistry"}
        chem.Members.Add(New LMSServers.LMSServer.Member With {.User = Teacher, .Role = "INSTRUCTOR"})
        south.Courses.Add(chem)
        Lms.Institutions.Add(south)
        Dim form As New frmLMS(frmLMS.LMSActionType.Download, New Settings())
        Dim institutions As String() = Nothing, courses As String() = Nothing
        Run(form, Once(Function() True, Sub()
                                            SignInForm(form, "Blackboard", "ann", "pw-ann")
                                            Dim box = Find(Of ComboBox)(form, "cboInstitution")
                                            institutions = box.Items.Cast(Of String)().ToArray()
                                            box.SelectedItem = "South College"
                                            ' Connecting after choosing an institution lists that
                                            ' institution's courses as "id - name".
                                            Click(form, "btnConnect")
                                            courses = Find(Of CheckedListBox)(form, "chkCourseImport").Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                                            form.Close()
                                        End Sub))
        ' North College is not added by this test; South College follows it in the list.
        Assert.Equal({"North College", "South College"}, institutions)
        Assert.Equal({"201 - Chemistry"}, courses)
    End Sub

    Private Shared Function CefSharpBrowser(form As Form) As ChromiumWebBrowser
        ' Looks only at the direct children of pnlAltLogin, and returns Nothing until a browser
        ' has been placed there.
        Return Find(Of Panel)(form, "pnlAltLogin").Controls.OfType(Of ChromiumWebBrowser)().FirstOrDefault()
    End Function

End Class
