' Performance Matters: a session mapped to a district test before its results are sent.
Imports System.Windows.Forms
Imports ELLEREN
Imports Turning.Repository

Public Class PerformanceMattersTests
    Inherits Fixture

    <Fact>
    Public Sub SessionMappedToADistrictTestIsSentUnderThatTest()
        ' Only subject 7 and grade 9 are defined. Test 5002 has subject 8, which is not among the
        ' subjects, and only 5001 is expected in the test list.
        Lms.Subjects.Add("7", "Science")
        Lms.GradeLevels.Add("9", "Grade 9")
        Lms.DistrictTests.Add(New LMSServers.LMSServer.Test With {.Id = "5001", .Name = "Unit 1 Biology", .Subject = "7", .Grade = "9"})
        Lms.DistrictTests.Add(New LMSServers.LMSServer.Test With {.Id = "5002", .Name = "Unit 1 Physics", .Subject = "8", .Grade = "9"})
        Dim course As TTCourse = LinkedCourse()
        GradedSession(course, "Quiz 1", "B2=1", "C3=2")
        Dim form As New frmLMS(frmLMS.LMSActionType.UploadGrades, course, New Settings())
        Dim tests As String() = Nothing, mapped As Object = Nothing
        Run(form,
            Once(Function() True, Sub() SignInForm(form, "Performance Matters", "ann", "pw-ann")),
            Once(Function() Find(Of CheckedListBox)(form, "chklstboxexportsession").Items.Count > 0,
                 Sub()
                     Dim list = Find(Of CheckedListBox)(form, "chklstboxexportsession")
                     list.SetItemChecked(0, True)
                     list.SelectedIndex = 0
                     Click(form, "btnUpdateParticipant")
                     ' The first export row is selected before test selection opens, and the test
                     ' chosen in the dialog then appears in that row.
                     Find(Of DataGridView)(form, "dgvExportInfo").Rows(0).Selected = True
                     Click(form, "btnSelectTest")
                 End Sub),
            Once(Function() Visible(Of frmPM_TestSelection)() IsNot Nothing,
                 Sub()
                     Dim dialog = Visible(Of frmPM_TestSelection)()
                     ' Chooses district tests, then the first grade level (Grade 9, the only one),
                     ' then the first listed test. The list items are DictionaryEntry values with
                     ' the test name as Value.
                     Find(Of RadioButton)(dialog, "rdoDistrict").Checked = True
                     Find(Of ListBox)(dialog, "lstGradeLevels").SelectedIndex = 0
                     Dim choices = Find(Of ListBox)(dialog, "lstTests")
                     tests = choices.Items.Cast(Of DictionaryEntry)().Select(Function(t) CStr(t.Value)).ToArray()
                     choices.SelectedIndex = 0
                     Click(dialog, "btnApply")
                 End Sub),
            Once(Function() Visible(Of frmPM_TestSelection)() Is Nothing,
                 Sub()
                     ' Runs once the dialog has closed. Cell 3 of the first row is read for the
                     ' mapped test name before exporting.
                     mapped = Find(Of DataGridView)(form, "dgvExportInfo").Rows(0).Cells(3).Value
                     Click(form, "btnExportSession")
                 End Sub))

        Assert.Equal({"Unit 1 Biology"}, tests)
        Assert.Equal("Unit 1 Biology", mapped)
        ' Results are stored under the mapped test's id, 5001.
        Dim results = Lms.TestResults("5001")
        Assert.Equal("Unit 1 Biology", CStr(results.Element("test").Element("testName")))
        ' Students appear by LMS id 2 and 3, and responses by student code, S2 with 10 points and
        ' S3 with 0.
        Assert.Equal({"2", "3"}, results.Element("students").Elements("student").Select(Function(s) CStr(s.Element("PMStudentId"))))
        Assert.Equal({"S2=10", "S3=0"}, results.Element("responses").Elements("response").Select(Function(r) CStr(r.Element("responseStudentCode")) & "=" & CStr(r.Element("pointsEarned"))))
    End Sub

End Class
