' What every 007 test starts from: an LMS with one institution, a course (teacher Ann, students Bo and Cy) and an
' account server that knows the students; a fresh repository; message boxes recorded and answered OK.
Imports System.Net
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports ELLEREN
Imports LMSServers
Imports Turning.Repository
Imports VelviTra
Imports Lorvonia.TTSessionLibrary
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Settings
    Implements iELLERENSettings
    Public Property UpdateActiveParticipantsOnly As Boolean Implements iELLERENSettings.UpdateActiveParticipantsOnly
    Public Property AllowHTTPCalls As Boolean = True Implements iELLERENSettings.AllowHTTPCalls
    Public Property LMSServicesUseTLS11 As Boolean Implements iELLERENSettings.LMSServicesUseTLS11
    Public Property LMSServicesUseTLS12 As Boolean Implements iELLERENSettings.LMSServicesUseTLS12
End Class

Public MustInherit Class Fixture
    Implements IDisposable

    Protected ReadOnly Lms As New LMSServer()
    Protected ReadOnly Account As New AccountServer.AccountServer()
    Protected ReadOnly Messages As New List(Of String)
    Protected ReadOnly LmsCourse As LMSServer.Course
    Protected ReadOnly Teacher, Bo, Cy As LMSServer.User
    Protected ReadOnly Instructor As AccountServer.AccountServer.User

    Protected Sub New()
        RuntimeHelpers.RunClassConstructor(GetType(CYVIRO.TTMsgBox).TypeHandle)
        TTMessageBox.DisplayHandler = Function(d, owner)
                                          Messages.Add(d.Message)
                                          Return If(d.ActionButtons.Any(Function(b) b.Action = MsgBoxResult.Yes), MsgBoxResult.Yes, MsgBoxResult.Ok)
                                      End Function
        Teacher = AddUser("1", "ann", "Ann", "Teacher")
        Bo = AddUser("2", "bo", "Bo", "Berg")
        Cy = AddUser("3", "cy", "Cy", "Cole")
        LmsCourse = New LMSServer.Course With {.Id = "101", .Name = "Biology"}
        LmsCourse.Members.Add(New LMSServer.Member With {.User = Teacher, .Role = "INSTRUCTOR"})
        LmsCourse.Members.Add(New LMSServer.Member With {.User = Bo})
        LmsCourse.Members.Add(New LMSServer.Member With {.User = Cy})
        Dim inst As New LMSServer.Institution With {.Id = "10", .Name = "North College"}
        inst.Courses.Add(LmsCourse)
        Lms.Institutions.Add(inst)

        Instructor = New AccountServer.AccountServer.User With {.id = Guid.NewGuid().ToString(), .email = "ann@example.com", .firstName = "Ann",
            .lastName = "Teacher", .role = "instructor", .Token = "token-ann"}
        Account.Users.Add(Instructor)
        For Each u In {Bo, Cy}
            Account.Participants.Add(New AccountServer.AccountServer.Participant With {.id = "t" & u.Id, .firstName = u.FirstName, .lastName = u.LastName,
                .email = u.UserName & "@example.com", .customId = "S" & u.Id, .lmsId = u.Id, .LmsUrl = Lms.Url & "/", .LicenseExpiration = Date.Now.AddDays(30)})
        Next

        TTConfig.AccountUrl = Account.Url
        TTConfig.LegacyAccountUrl = Account.LegacyUrl
        TTConfig.GradebookUrl = Lms.Url & "/gradebook"
        Repository.SetRelativePaths()
        TTDirectory.DeleteIfExists(Repository.MasterDirectory)
        LorviLor.Terminate()
        Repository.Initialize()
        SignIn()
    End Sub

    Protected Sub SignIn()
        LorviLor.LoginWithCookie(New List(Of Cookie) From {New Cookie("A_T_session", Instructor.Token), New Cookie("I_T_session", "ident")})
    End Sub

    Private Function AddUser(id As String, name As String, first As String, last As String) As LMSServer.User
        Dim u As New LMSServer.User With {.Id = id, .UserName = name, .Password = "pw-" & name, .FirstName = first, .LastName = last, .Email = name & "@example.com"}
        Lms.Users.Add(u)
        Return u
    End Function

    ''' <summary>A step of a user's work: when its condition holds, its action runs (once).</summary>
    Protected Class [Step]
        Public Cond As Func(Of Boolean)
        Public Act As Action
    End Class

    Protected Shared Function Once(cond As Func(Of Boolean), act As Action) As [Step]
        Return New [Step] With {.Cond = cond, .Act = act}
    End Function

    Protected Shared Function Visible(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>
    ''' Runs the steps from a timer on the test's thread while work runs: each step's action, in order, once its condition
    ''' holds. An error dialog is noted in Messages and closed; whatever is still open after 30 s is closed.
    ''' </summary>
    Protected Function Drive(ParamArray steps As [Step]()) As IDisposable
        Dim started = Date.Now
        Dim index As Integer = 0
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick,
            Sub()
                Dim err = Visible(Of CYVIRO.TTExceptionForm)()
                If err IsNot Nothing Then
                    Messages.Add("ERROR " & Find(Of Label)(err, "lblError").Text)
                    err.Close()
                ElseIf (Date.Now - started).TotalSeconds > 30 Then
                    tm.Stop()
                    For Each open In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                        open.Close()
                    Next
                ElseIf index < steps.Length AndAlso steps(index).Cond() Then
                    ' The action runs from a timer of its own, so this one keeps ticking inside the dialogs the action opens.
                    Dim act As Action = steps(index).Act
                    index += 1
                    Dim once As New Timer With {.Interval = 1}
                    AddHandler once.Tick, Sub()
                                              once.Stop()
                                              act()
                                          End Sub
                    once.Start()
                End If
            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>Shows the dialog and works through the steps; the first waits until the dialog is visible.</summary>
    Protected Sub Run(form As Form, ParamArray steps As [Step]())
        Dim first As [Step] = steps(0)
        steps(0) = Once(Function() form.Visible AndAlso first.Cond(), first.Act)
        Using Drive(steps)
            form.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' The repository course an import of the LMS course leaves (participants with IDs, LMS ids, account ids and
    ''' licences, devices B2 and C3), linked to the course.
    ''' </summary>
    Protected Function LinkedCourse(Optional lmsName As String = "101") As TTCourse
        Dim list As New TTParticipantList With {.Name = "101 - Biology", .LMSSource = lmsName, .LmsUrl = Lms.Url & "/"}
        LMSRegServerMerges.ConfigureLockedParticipantList(list)
        For Each u In {Bo, Cy}
            Dim p As TTParticipant = list.AddParticipant()
            p.ID = "p" & u.Id
            p.FirstName = u.FirstName
            p.LastName = u.LastName
            p.Userinfo = "S" & u.Id
            p.LmsId = u.Id
            p.TurningId = "t" & u.Id
            p.IsParticipantLicensed = True
            p.Register(u.UserName.Substring(0, 1).ToUpper() & u.Id)
            p.AssignDeviceID(u.UserName.Substring(0, 1).ToUpper() & u.Id)
        Next
        Dim course As TTCourse = Repository.CreateCourse(list, False)
        course.UpdateLMSInfo(lmsName, lmsName, Lms.Url & "/")
        course.SaveFile()
        Return course
    End Function

    ''' <summary>A saved session of the course: one question (answer 1 correct, 10 points), answered by the given devices.</summary>
    Protected Shared Function GradedSession(course As TTCourse, name As String, ParamArray answers As String()) As TTSession
        Dim session As New TTSession(TTSessionType.DraleZa) With {.Name = name, .WorkingDirectory = Repository.WorkingSessionPath}
        session.ApplyParticipantList(course.MasterList.MakeCopy(True), New SortedList(Of String, String), False)
        Dim q = DirectCast(session.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.Text = "Which organelle makes energy?"
        q.AddAnswer("Mitochondrion", TTValueType.Correct, 10)
        q.AddAnswer("Nucleus", TTValueType.Incorrect)
        q.StartTime = Date.Now
        For Each a In answers
            q.AddResponse(a.Split("="c)(0), a.Split("="c)(1), Date.Now)
        Next
        q.EndTime = Date.Now
        q.Score()
        session.FileName = (Repository.SessionDirectory & name & ".tpzx").Replace("/"c, "\"c)
        Repository.SaveSessionFile(session, Nothing, session.FileName)
        course.Info.AddSession(session)
        ' As polling does: participants licensed then keep their licence in the session's grades.
        session.MetaData.AllocateInstructorSeats(course.MasterList, 0)
        course.SaveFile()
        Return session
    End Function

    Protected Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    Protected Shared Sub Click(owner As Control, name As String)
        CType(owner.Controls.Find(name, True).Single(), IButtonControl).PerformClick()
    End Sub

    ''' <summary>What a mouse click raises: OnClick (a check box toggles there first).</summary>
    Protected Shared Sub UserClick(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Picks the LMS and types the server, user and password as a user would.</summary>
    Protected Sub SignInForm(f As Form, lmsName As String, Optional user As String = Nothing, Optional password As String = Nothing)
        Find(Of ComboBox)(f, "cboLMS").SelectedItem = lmsName
        Find(Of TextBox)(f, "txtServerName").Text = Lms.Url
        If user IsNot Nothing Then
            Find(Of TextBox)(f, "txtUname").Text = user
            Find(Of TextBox)(f, "txtPwd").Text = password
        End If
        Click(f, "btnConnect")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Lms.Dispose()
        Account.Dispose()
    End Sub
End Class
