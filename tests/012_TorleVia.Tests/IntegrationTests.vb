' Tools > Integrations of the self-paced window against the stand-ins of its two LMS servers (Acuity and IGOR).
Imports TorleViaLMS

<Collection("selfpaced")>
Public Class IntegrationTests
    Private ReadOnly fx As SelfPacedFixture

    ''' <summary>
    ''' xUnit makes a new instance of this class for each test while the fixture and its
    ''' HostSettings are shared by the whole collection, so these two settings are set again before
    ''' every test rather than once.
    ''' </summary>
    Public Sub New(fixture As SelfPacedFixture)
        fx = fixture
        fx.Settings.ShowLoginWindow = False
        fx.Settings.TKTimeLimit = ITTTKSettings.TimeLimit.NONE
    End Sub

    ''' <summary>
    ''' Read through OnUi on each use, so it gives whatever session ControlModule holds at that
    ''' moment, for example the one present after an import rather than the one present when the
    ''' test began.
    ''' </summary>
    Private ReadOnly Property Session As TTSession
        Get
            Return fx.OnUi(Function() ControlModule.m_oSession)
        End Get
    End Property

    ''' <summary>Opens Integrations and signs in to the LMS; returns the dialog on its task step.</summary>
    Private Function SignIn(form As frmMainSelfPaced, lms As String, server As LMSServer) As frmNewLMS
        ' Later rather than OnUi: the menu opens the dialog modally, and an Invoke would not
        ' return until that dialog closed.
        fx.Later(Sub() form.mnuIntegrations.PerformClick())
        Dim dlg = fx.WaitForForm(Of frmNewLMS)()
        fx.OnUi(Sub()
                    dlg.cboLMS.SelectedItem = lms
                    dlg.txtServerName.Text = server.Url
                    dlg.txtUname.Text = "teacher"
                    dlg.txtPwd.Text = "secret"
                    dlg.btnConnect.PerformClick()
                End Sub)
        ' Uses WaitUntil's default 10-second limit; the action panel becoming visible is the only
        ' sign the sign-in succeeded.
        Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() dlg.pnlSelectAction.Visible)), "signed in")
        Return dlg
    End Function

    ''' <summary>The dialog closes itself while it is disabled during the transfer; Mono ignores a close then, so it is closed after.</summary>
    Private Sub CloseLeftOpen(dlg As frmNewLMS)
        ' The pause gives the dialog time to try closing itself before the test checks whether it
        ' is still visible.
        Thread.Sleep(300)
        fx.OnUi(Sub() If dlg.Visible Then dlg.Close())
    End Sub

    ''' <summary>Chooses a task on the task step.</summary>
    Private Sub Perform(dlg As frmNewLMS, task As RadioButton)
        ' Posted without waiting, because performing the chosen task may open a modal step or
        ' message box that the test must answer from this thread.
        fx.Later(Sub()
                     task.Checked = True
                     dlg.btnPerformAction.PerformClick()
                 End Sub)
    End Sub

    ''' <summary>
    ''' One user whose credentials match the "teacher"/"secret" that SignIn types, and exactly one
    ''' district, school, class and assessment, so each level of the dialog's cascade has a single
    ''' choice; its two students form the roster.
    ''' </summary>
    Private Shared Function AcuityServer() As LMSServer
        Dim lms As New LMSServer()
        Dim cls As New LMSServer.AcuityClass With {.Id = 111, .Name = "Algebra 1"}
        cls.Students.Add(New LMSServer.Student With {.Id = "1001", .FirstName = "Ana", .LastName = "Diaz"})
        cls.Students.Add(New LMSServer.Student With {.Id = "1002", .FirstName = "Ben", .LastName = "Ode"})
        Dim test As New LMSServer.Assessment With {.TestId = "T-100", .TestName = "Unit Test", .SubjectId = 5, .SubjectName = "Math"}
        test.Questions.Add(New KeyValuePair(Of Integer, String)(4, "B"))
        test.Questions.Add(New KeyValuePair(Of Integer, String)(4, "D"))
        test.Assignments.Add(New LMSServer.Assignment With {.Id = "AS-1", .Name = "Period 1", .StartDate = "2024-01-10 08:00", .EndDate = "2024-01-12 15:00"})
        cls.Assessments.Add(test)
        Dim user As New LMSServer.AcuityUser With {.Id = 7, .UserName = "teacher", .Password = "secret"}
        Dim district As New LMSServer.District With {.Id = 1, .Name = "North"}
        Dim school As New LMSServer.School With {.Id = 11, .Name = "Central High"}
        school.Classes.Add(cls)
        district.Schools.Add(school)
        user.Districts.Add(district)
        lms.AcuityUsers.Add(user)
        Return lms
    End Function

    <Fact>
    Public Sub SignIn_WithAWrongPassword_StaysOnTheLoginStep()
        ' The server outlives the window: Finish runs in the Finally block before Using disposes
        ' the server.
        Using lms = AcuityServer()
            Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz8", "A"))
            ' Try/Finally closes the self-paced window even when an assertion fails, so the next
            ' test sharing the fixture starts with no window open.
            Try
                fx.Later(Sub() form.mnuIntegrations.PerformClick())
                Dim dlg = fx.WaitForForm(Of frmNewLMS)()
                fx.OnUi(Sub()
                            dlg.cboLMS.SelectedItem = "Acuity"
                            dlg.txtServerName.Text = lms.Url
                            dlg.txtUname.Text = "teacher"
                            ' "guess" differs from the stored "secret", so the server refuses the
                            ' sign-in.
                            dlg.txtPwd.Text = "guess"
                            dlg.btnConnect.PerformClick()
                        End Sub)
                Assert.Equal("Invalid Login Info", fx.AnswerMessage("OK"))
                ' After the refusal the dialog must still show the login panel and must not
                ' advance to the action panel.
                Assert.True(fx.OnUi(Function() dlg.pnlLogin.Visible AndAlso Not dlg.pnlSelectAction.Visible))
                CloseLeftOpen(dlg)
            Finally
                fx.Finish()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Acuity_ImportsATestWithItsRoster_AndTakesTheResponsesBack()
        Using lms = AcuityServer()
            Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz6", "A"))
            Try
                ' Import: the cascade picks the only district, school, class, subject and assessment.
                Dim dlg = SignIn(form, "Acuity", lms)
                Perform(dlg, dlg.rdoSelectAssessment)
                ' 20 seconds here, longer than the default, because the cascade loads each level
                ' from the server before import is enabled.
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() dlg.btnAcuityImport.Enabled), 20000), "import ready")
                fx.Later(Sub() dlg.btnAcuityImport.PerformClick())
                Assert.Equal("Import Success", fx.AnswerMessage("OK"))
                CloseLeftOpen(dlg)
                ' The imported session records its source under the key "lmsname"; waiting on this
                ' shows the import replaced the session.
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Session.QuestionListSource("lmsname")) = "Acuity"), "imported")
                Assert.Equal(2, fx.OnUi(Function() Session.QuestionCount))
                ' Each roster participant's Userinfo is the student's server ID; sorting makes the
                ' comparison independent of roster order.
                Assert.Equal({"1001", "1002"}, fx.OnUi(Function() Session.Participants.Select(Function(p) p.Userinfo).OrderBy(Function(x) x).ToArray()))
                ' A keypad logs in as Ana (her Acuity ID, 1001) and answers B and A.
                Dim k As New Keypad(fx, "100041")
                ' Click sleeps 600 ms first, so successive presses of the poll button clear its
                ' 500 ms guard and are not ignored.
                fx.Click("btnPoll")
                k.NewTest()
                k.UserId("1001")
                ' Logging in binds the keypad to the roster entry: its ID becomes the
                ' participant's AssignedDeviceID.
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Session.ParticipantList.FindParticipantByUserID("1001").AssignedDeviceID) = k.Id), "logged in")
                fx.Click("btnPoll")
                k.FetchTest()
                ' Keys 1 to 4 stand for A to D, so "2","1" are B and A: the first matches the
                ' first question's B, the second misses the second question's D.
                k.Submit("2", "1")
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Session.ParticipantList.FindParticipantByUserID("1001").TestSubmitStatus) = TTSubmitStatus.SubmitValid), "submitted")
                fx.Click("btnPoll")
                ' Export: the current session goes back to Acuity.
                dlg = SignIn(form, "Acuity", lms)
                Perform(dlg, dlg.rdoExportTest)
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() dlg.pnlExport.Visible AndAlso dlg.rdoCurrentSession.Checked)), "current session offered")
                fx.Later(Sub() dlg.btnExport.PerformClick())
                Assert.Equal("Acuity Session Submitted Msg", fx.AnswerMessage("OK"))
                ' Single also asserts that the export made exactly one submission.
                Dim sent = lms.SubmittedResponses.Single()
                ' The server receives the test ID with "_TT" appended, then the student ID, then
                ' the answers as letters: T-100_TT, 1001, B, A.
                Assert.Equal({"T-100_TT", "1001", "B", "A"}, {sent.TestId, sent.StudentId}.Concat(sent.Answers).ToArray())
            Finally
                fx.Finish()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The user's DistrictCode "D7" matches the district's Code, and every level below holds a
    ''' single entry, so the cascade again resolves without a choice.
    ''' </summary>
    Private Shared Function IgorServer() As LMSServer
        Dim lms As New LMSServer()
        lms.IgorUsers.Add(New LMSServer.IgorUser With {.UserName = "teacher", .Password = "secret", .DistrictCode = "D7"})
        Dim section As New LMSServer.Section With {.Id = "TCS1", .Name = "Period 2"}
        section.Students.Add(New LMSServer.Student With {.Id = "2001", .FirstName = "Cal", .LastName = "Reyes"})
        section.Students.Add(New LMSServer.Student With {.Id = "2002", .FirstName = "Dee", .LastName = "Moss"})
        Dim quiz As New LMSServer.IgorAssessment With {.Id = "A-9", .Name = "Quiz 9", .Term = "Fall 2024"}
        quiz.Questions.Add(New KeyValuePair(Of Integer, Integer)(4, 3))
        quiz.Questions.Add(New KeyValuePair(Of Integer, Integer)(4, 1))
        section.Assessments.Add(quiz)
        Dim teacher As New LMSServer.Teacher With {.Id = "T1", .Name = "Ms Park"}
        teacher.Sections.Add(section)
        Dim school As New LMSServer.IgorSchool With {.Code = "S1", .Name = "Central High"}
        school.Teachers.Add(teacher)
        Dim district As New LMSServer.IgorDistrict With {.Code = "D7"}
        district.Terms.Add("Fall 2024")
        district.Schools.Add(school)
        lms.IgorDistricts.Add(district)
        Return lms
    End Function

    <Fact>
    Public Sub Igor_ImportsATestWithItsRoster_AndTakesTheResponsesBack()
        Using lms = IgorServer()
            Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz7", "A"))
            Try
                ' Import: the cascade picks the only school, teacher, class section, term and assessment.
                Dim dlg = SignIn(form, "IGOR", lms)
                Perform(dlg, dlg.rdoSelectAssessment)
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() dlg.btnIgorImport.Enabled), 20000), "import ready")
                fx.Later(Sub() dlg.btnIgorImport.PerformClick())
                Assert.Equal("Import Success", fx.AnswerMessage("OK"))
                CloseLeftOpen(dlg)
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Session.QuestionListSource("assessmentid")) = "A-9"), "imported")
                Assert.Equal(2, fx.OnUi(Function() Session.QuestionCount))
                Assert.Equal({"2001", "2002"}, fx.OnUi(Function() Session.Participants.Select(Function(p) p.Userinfo).OrderBy(Function(x) x).ToArray()))
                ' A keypad logs in as Cal (2001) and answers C and B.
                Dim k As New Keypad(fx, "100051")
                fx.Click("btnPoll")
                k.NewTest()
                k.UserId("2001")
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Session.ParticipantList.FindParticipantByUserID("2001").AssignedDeviceID) = k.Id), "logged in")
                ' The roster is enforced: an ID not on it is refused (the verify frame's top bits are 0).
                Dim stranger As New Keypad(fx, "100052")
                stranger.NewTest()
                stranger.UserId("9999")
                ' 243 is &HF3, the command UserId sends; LastFrame picks the receiver's reply with
                ' that command for this keypad.
                Assert.True(SelfPacedFixture.WaitUntil(Function() stranger.LastFrame(243) IsNot Nothing), "verify frame")
                ' The top two bits of byte 9 of each reply are compared: 0 for the refused ID, 1
                ' for the rostered one.
                Assert.Equal(0, stranger.LastFrame(243)(9) >> 6)
                Assert.Equal(1, k.LastFrame(243)(9) >> 6)
                fx.Click("btnPoll")
                k.FetchTest()
                ' Responses 3 and 2, compared with the questions' second values 3 and 1, should
                ' grade as correct then incorrect, giving "3:1" and "2:0".
                k.Submit("3", "2")
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Session.ParticipantList.FindParticipantByUserID("2001").TestSubmitStatus) = TTSubmitStatus.SubmitValid), "submitted")
                fx.Click("btnPoll")
                ' Export: the current IGOR session is offered and its responses go back, graded.
                dlg = SignIn(form, "IGOR", lms)
                Perform(dlg, dlg.rdoExportTest)
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() dlg.pnlExport.Visible AndAlso dlg.rdoCurrentSession.Checked)), "current session offered")
                fx.Later(Sub() dlg.btnExport.PerformClick())
                Assert.Equal("Session Export Success", fx.AnswerMessage("OK"))
                ' The server stores the inserted XML; Single asserts that exactly one student
                ' appears in its StudentList.
                Dim student = lms.InsertedResponses.Single().Element("StudentList").Elements("Student").Single()
                Assert.Equal("2001", student.Attribute("id").Value)
                Assert.Equal({"3:1", "2:0"}, student.Elements("Question").Select(Function(q) q.Attribute("response").Value & ":" & q.Attribute("correct").Value).ToArray())
            Finally
                fx.Finish()
            End Try
        End Using
    End Sub
    <Fact>
    Public Sub Igor_AssessmentsFailToLoadForANewTerm_TheEarlierAssessmentIsNotLeftReady()
        Using lms = IgorServer()
            ' Added before Start so that the dialog lists two terms.
            lms.IgorDistricts(0).Terms.Add("Spring 2025")
            Dim form = fx.Start(SelfPacedFixture.QuestionList("Quiz10", "A"))
            Try
                ' Two terms: the user picks Fall 2024, whose one assessment is selected and ready to import.
                Dim dlg = SignIn(form, "IGOR", lms)
                Perform(dlg, dlg.rdoSelectAssessment)
                Dim cboTerm = dlg.IgorImportControl.cboTerm
                ' Three items for two terms, so index 1 is the first term and index 2 the term
                ' added above.
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() cboTerm.Items.Count) = 3), "terms listed")
                fx.OnUi(Sub() cboTerm.SelectedIndex = 1)
                ' With the first term chosen, its single assessment is selected and import is
                ' enabled.
                Assert.True(fx.OnUi(Function() dlg.btnIgorImport.Enabled))
                ' The server goes away; the assessments of Spring 2025 cannot be loaded.
                lms.Dispose()
                ' Posted without waiting, because the failed load shows a modal message box that
                ' AnswerMessage must press.
                fx.Later(Sub() cboTerm.SelectedIndex = 2)
                Assert.Equal("Error Loading Data", fx.AnswerMessage("OK"))
                ' After the failure import must be disabled while the term choice stays on the new
                ' term, so the earlier term's assessment cannot be imported under it.
                Assert.True(SelfPacedFixture.WaitUntil(Function() fx.OnUi(Function() Not dlg.btnIgorImport.Enabled AndAlso cboTerm.SelectedIndex = 2)), "import not ready")
                CloseLeftOpen(dlg)
            Finally
                fx.Finish()
            End Try
        End Using
    End Sub
End Class
