' Tests of the main program's start (013): start-up with its licence agreement, the main window, files opened by argument, participant editor, standards, about.
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Xml
Imports System.Collections
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>Answers the program's dialogs as a user would: the licence (accept or decline), message boxes (OK), name prompts.</summary>
Public MustInherit Class DialogAnswerer
    Implements IDisposable

    ''' <summary>
    ''' Each instance makes its own temporary folder, created in the constructor.
    ''' </summary>
    Protected ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013s_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Holds the type name of every modal form answered and, for message boxes, their text as well.
    ''' </summary>
    Protected ReadOnly _seen As New List(Of String)
    ''' <summary>
    ''' Decides the licence answer when its accept box is visible. _inputText is what any name
    ''' prompt receives.
    ''' </summary>
    Protected _acceptEula As Boolean = True
    Protected _inputText As String = ""

    Public Sub New()
        Directory.CreateDirectory(_dir)
        ' Answer stays on Idle for the object's whole life, so any modal dialog shown while a test
        ' pumps messages is answered without the test waiting on it.
        AddHandler Application.Idle, AddressOf Answer
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf Answer
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>The program's application object; its handler of unhandled exceptions (which shows the error box) is taken off again.</summary>
    Protected Shared Function NewApp() As WindowsFormsApplicationBase
        Return DropErrorHandler(New Global.DraleZa.My.MyApplication())
    End Function

    Protected Shared Function DropErrorHandler(ByVal oApp As WindowsFormsApplicationBase) As WindowsFormsApplicationBase
        Dim oMethod As MethodInfo = oApp.GetType().GetMethod("MyApplication_UnhandledException", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Removal needs a delegate equal to the one subscribed: the same private method bound to
        ' the same instance, hence the lookup by name and binding to oApp. If the method is not
        ' found, oMethod is Nothing and CreateDelegate throws.
        GetType(WindowsFormsApplicationBase).GetEvent("UnhandledException").RemoveEventHandler(oApp, [Delegate].CreateDelegate(GetType(UnhandledExceptionEventHandler), oApp, oMethod))
        Return oApp
    End Function

    Protected Shared Sub Click(ByVal oForm As Form, ByVal sName As String)
        ' Find searches nested containers. Single throws unless exactly one control has the name,
        ' and the cast needs a button-like control.
        CType(oForm.Controls.Find(sName, True).Single(), IButtonControl).PerformClick()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        ' OpenForms is copied first because clicking a button may close a form during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Only visible modal forms are handled, each once. Tag is set before clicking, so
            ' later Idle events while the form closes skip it. "Is" compares references, and both
            ' uses are the same literal.
            If Not f.Modal OrElse Not f.Visible OrElse f.Tag Is "answered" Then Continue For
            f.Tag = "answered"
            _seen.Add(f.GetType().Name)
            Select Case f.GetType().Name
                Case "frmEULA"
                    Dim chk As CheckBox = f.Controls.Find("chkAccept", True).OfType(Of CheckBox).Single()
                    ' With the accept box hidden there is no choice to make, and the same button
                    ' closes the agreement.
                    If Not chk.Visible Then
                        Click(f, "btnAcceptClose")
                    ElseIf _acceptEula Then
                        chk.Checked = True
                        Click(f, "btnAcceptClose")
                    Else
                        Click(f, "btnDecline")
                    End If
                Case "TTMessageBox"
                    _seen.Add(f.Controls.Find("lblMessage", True).Single().Text)
                    Dim oButtons = f.Controls.Find("ButtonTable", True).Single().Controls.OfType(Of IButtonControl)
                    ' Clicks the first button in ButtonTable whose tagged action is OK or Yes. A
                    ' box with neither would make First throw.
                    oButtons.First(Function(b) {MsgBoxResult.Ok, MsgBoxResult.Yes}.Contains(CType(CType(b, Control).Tag, TTMessageBoxDetails.ActionButton).Action)).PerformClick()
                Case "TTInputBox"
                    ' Empty unless a test set it, as the template test does with the course name.
                    f.Controls.Find("txtInput", True).Single().Text = _inputText
                    Click(f, "btnOK")
                Case Else
                    ' Other modal dialogs go to OnDialog; by default they are closed unanswered.
                    OnDialog(f)
            End Select
        Next
    End Sub

    Protected Overridable Sub OnDialog(ByVal f As Form)
        f.Close()
    End Sub
End Class

''' <summary>
''' Each test starts or runs parts of the program's application object by reflection, while the
''' inherited Idle handler answers the licence, message boxes and the error form.
''' </summary>
Public Class StartTests
    Inherits DialogAnswerer

    ''' <summary>Starts the program as the application framework does: its Startup event with the command line; False when the start is cancelled.</summary>
    Private Shared Function Start(ParamArray args() As String) As Boolean
        Dim oApp As WindowsFormsApplicationBase = NewApp()
        Dim oArgs As New StartupEventArgs(New ReadOnlyCollection(Of String)(args))
        ' OnStartup is protected, so it is invoked by reflection with the command line wrapped as
        ' the framework does. The program refuses a start by setting Cancel, which is read back.
        GetType(WindowsFormsApplicationBase).GetMethod("OnStartup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oApp, {oArgs})
        Return Not oArgs.Cancel
    End Function

    <Fact>
    Public Sub Start_Portable_ShowsLicenceUntilAccepted()
        ' Portable: the settings file is the executable's path plus ".settings" (here the test runner's).
        Dim sSettings As String = Application.ExecutablePath & ".settings"
        ' Without a settings file the start behaves as a first run. The file is deleted again in
        ' Finally.
        File.Delete(sSettings)
        Try
            _acceptEula = False
            ' Declining the licence cancels the start, yet the settings are already portable, with
            ' their path beside the executable.
            Assert.False(Start())
            Assert.Equal(TCSettings.eInstallType.Relative, Common.g_oSettings.InstallType)
            Assert.Equal(sSettings, Common.g_oSettings._SettingsPath)
            _acceptEula = True
            ' Accepting shows the licence a second time, so the count is 2.
            Assert.True(Start())
            Assert.Equal(2, _seen.Where(Function(s) s = "frmEULA").Count())
            Common.g_oSettings.Save()
            ' Once Save has written the settings file, a third start shows no licence and the
            ' count stays 2.
            Assert.True(Start())
            Assert.Equal(2, _seen.Where(Function(s) s = "frmEULA").Count())
        Finally
            File.Delete(sSettings)
        End Try
    End Sub

    <Fact>
    Public Sub Start_Installed_ReadsUserSettingsAndSaveFolder()
        ' On Unix .NET reads XDG_CONFIG_HOME for the ApplicationData folder, so pointing it into
        ' _dir keeps user settings inside the test folder.
        Dim sOld As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        ' This file's presence makes the start an installed one; Finally removes it.
        Dim sInstall As String = Path.Combine(Common.g_oAppPath, "install.")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(_dir, "config"))
        Try
            Dim sSave As String = Path.Combine(_dir, "Saved")
            Directory.CreateDirectory(sSave)
            ' Settings are saved beforehand at the user location with a save folder and the Leave
            ' import action, which the start must read back.
            Dim oExisting As New TCSettings()
            oExisting.SetPath(Path.Combine(_dir, "config", "TTRepository", ".settings"))
            oExisting.DefaultSaveLocation = sSave
            oExisting.DefaultImportAction = TCSettings.ImportAction.Leave
            oExisting.Save()
            File.WriteAllText(sInstall, "")

            Assert.True(Start())
            Assert.Equal(TCSettings.eInstallType.Install, Common.g_oSettings.InstallType)
            Assert.Equal(TCSettings.ImportAction.Leave, Common.g_oSettings.DefaultImportAction)
            Assert.StartsWith(Path.Combine(_dir, "config"), Repository.MasterDirectory)
            ' The start must create "Question Lists" under the saved location.
            Assert.True(Directory.Exists(Path.Combine(sSave, "Question Lists")))
            ' An installed program does not ask for the licence agreement.
            Assert.DoesNotContain("frmEULA", _seen)
        Finally
            File.Delete(sInstall)
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOld)
            ' Finally also restores the variable and resets the repository to relative paths, so
            ' later tests do not use the installed layout.
            Repository.SetRelativePaths()
            Repository.Initialize()
        End Try
    End Sub

    <Fact>
    Public Sub MainWindow_Closed_EndsTheProgramsRun()
        ' Closing runs Common.Terminate, which ends with the response source: that stops the remote-poll server.
        UseProgramFolder(_dir)
        Dim oMain As frmMain = OpenMain()
        Try
            ' The window must end disposed. Finally clears the global window and the response
            ' source even if the assertion fails.
            oMain.Close()
            Assert.True(oMain.IsDisposed)
        Finally
            Common.g_frmMainNew = Nothing
            DropResponseSource()
        End Try
    End Sub

    ''' <summary>
    ''' The name of the button OnDialog clicks on the error form; set before each raised exception.
    ''' </summary>
    Private _errorAnswer As String

    Protected Overrides Sub OnDialog(ByVal f As Form)
        ' The error form gets the chosen button; any other dialog is closed.
        If TypeOf f Is CYVIRO.TTExceptionForm Then Click(f, _errorAnswer) Else f.Close()
    End Sub

    <Fact>
    Public Sub ErrorBox_ContinueKeepsTheProgram_ExitEndsIt()
        UseProgramFolder(_dir)
        Dim oMain As frmMain = OpenMain()
        ' The program's application object: the application framework hands it each error that WinForms caught on the window thread.
        Dim oApp As New Global.DraleZa.My.MyApplication()
        Try
            _errorAnswer = "btnContinue"
            ' The error form is answered during this call, through Idle of its modal loop, so the
            ' assertions right after see the outcome.
            Application.OnThreadException(New InvalidOperationException("uncaught"))
            Assert.Contains("TTExceptionForm", _seen)
            Assert.False(oMain.IsDisposed)
            ' After Continue the window still responds: switching tab takes effect.
            oMain.ShowDataManagerTab()
            Assert.Equal("tpDataManager", oMain.tcMain.SelectedTab.Name)
            _errorAnswer = "btnExit"
            Application.OnThreadException(New InvalidOperationException("uncaught"))
            ' Exit disposes the main window.
            Assert.True(oMain.IsDisposed)
        Finally
            ' Removes the new application object's handler so it does not catch errors raised in
            ' later tests.
            DropErrorHandler(oApp)
            Common.g_frmMainNew = Nothing
            DropResponseSource()
        End Try
    End Sub
End Class

''' <summary>The main window, opened once for the tests below as after a start (its WPF tab contents stay empty under Mono).</summary>
Public Class MainWindowFixture
    Implements IDisposable

    ''' <summary>
    ''' xUnit shares one fixture instance across all tests of MainWindowTests, so this window is
    ''' opened once for the class.
    ''' </summary>
    Public ReadOnly Main As frmMain
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "draleza013m_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        UseProgramFolder(Dir)
        Main = OpenMain()
        ' Recorded right after opening, before any test switches tabs, because the tests share the
        ' window and run in any order.
        FirstTab = Main.tcMain.SelectedTab.Name
    End Sub

    Public ReadOnly FirstTab As String

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing would run Common.Terminate, which ends the program's run once per process (StartTests closes a window of its own).
        ' The tab pages' transition timers (021) still tick after their page is disposed: let them finish first.
        Dim dEnd As Date = Now.AddSeconds(1)
        While Now < dEnd
            Application.DoEvents()
        End While
        Main.Dispose()
        DropResponseSource()
        ' Cleared after disposal so later code does not find this disposed window.
        Common.g_frmMainNew = Nothing
        Try
            Directory.Delete(Dir, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' xUnit makes a new instance per test but passes it the same fixture. _main is the one shared
''' window, while each test gets its own DialogAnswerer folder and Idle handler.
''' </summary>
Public Class MainWindowTests
    Inherits DialogAnswerer
    Implements IClassFixture(Of MainWindowFixture)

    Private ReadOnly _main As frmMain

    Private ReadOnly _fixture As MainWindowFixture

    Public Sub New(ByVal oFixture As MainWindowFixture)
        _fixture = oFixture
        _main = oFixture.Main
    End Sub

    ''' <summary>A second start with a file hands it to the running program (the application framework's StartupNextInstance).</summary>
    Private Shared Sub OpenByArgument(ByVal sFile As String)
        Dim oApp As WindowsFormsApplicationBase = NewApp()
        ' A fresh application object receives the second start; True sets BringToForeground.
        Dim oArgs As New StartupNextInstanceEventArgs(New ReadOnlyCollection(Of String)({sFile}), True)
        ' OnStartupNextInstance is protected, so it is invoked by reflection.
        GetType(WindowsFormsApplicationBase).GetMethod("OnStartupNextInstance", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oApp, {oArgs})
    End Sub

    Private Shared Function CourseNamed(ByVal sName As String) As TTCourse
        ' Single throws unless exactly one course has the name. The tests add a GUID fragment so
        ' courses from earlier tests do not clash.
        Return Repository.Courses.Single(Function(c) c.Name = sName).OpenCourse
    End Function

    ''' <summary>A file of the user's, its path as given here (with "/").</summary>
    Private Function UserFile(ByVal sName As String) As String
        Return Path.Combine(_dir, sName)
    End Function

    <Fact>
    Public Sub MainWindow_OpensOnPollingTab()
        ' Uses the tab recorded at opening, since other tests may already have changed the
        ' selection.
        Dim oFirstTab As String = _fixture.FirstTab
        Assert.Same(_main, Common.g_frmMainNew)
        Assert.Equal("tpPollingManager", oFirstTab)
        Assert.True(_main.Visible)
    End Sub

    <Fact>
    Public Sub OpenFile_ParticipantList_BecomesCourse()
        Dim oList As New TTParticipantList()
        oList.Name = "Biology " & Guid.NewGuid().ToString("N").Substring(0, 6)
        oList.AddHeader(TTParticipantList.FIRST_NAME)
        oList.AddParticipant().FirstName = "Ann"
        Dim sFile As String = UserFile("biology.tplx")
        Using w As XmlWriter = XmlWriter.Create(sFile)
            oList.Save(w)
        End Using
        ' The file must become a course holding the one participant, and the data tab must be
        ' shown.
        OpenByArgument(sFile)
        Dim oCourse As TTCourse = CourseNamed(oList.Name)
        Assert.Equal("Ann", oCourse.MasterList.Participants.Single().FirstName)
        Assert.Equal("tpDataManager", _main.tcMain.SelectedTab.Name)
    End Sub

    <Fact>
    Public Sub OpenFile_Session_ImportedIntoRepository()
        Dim oSession As New TTSession(TTSessionType.DraleZa)
        oSession.AddQuestion(TTQuestionType.SingleResponse).Text = "Capital?"
        oSession.Name = "Opened " & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim sFile As String = UserFile(oSession.Name & ".tpzx")
        oSession.FileName = sFile
        Assert.True(Repository.SaveSessionFile(oSession, Nothing, sFile, False))
        ' Move makes the program list the session under its own name in the repository's session
        ' folder.
        Common.g_oSettings.DefaultImportAction = TCSettings.ImportAction.Move
        OpenByArgument(sFile)
        Assert.Contains(Repository.Auto.Sessions, Function(s) s.Name = oSession.Name AndAlso s.FilePath = Repository.SessionDirectory & oSession.Name & ".tpzx")
        Assert.Equal("tpDataManager", _main.tcMain.SelectedTab.Name)
    End Sub

    <Fact>
    Public Sub OpenFile_QuestionList_ImportedUnderItsName()
        Dim sName As String = "Week " & Guid.NewGuid().ToString("N").Substring(0, 6) & ".tpqx"
        Dim oList As New TTSession(TTSessionType.QuestionList)
        oList.AddQuestion(TTQuestionType.SingleResponse).Text = "Which river?"
        Repository.SaveQuestionListFile(oList, UserFile(sName))
        OpenByArgument(UserFile(sName))
        ' The list must be copied into the list directory under the same file name, and the
        ' content tab shown.
        Assert.Equal("Which river?", Repository.LoadQuestionListFile(Repository.QuestionListDirectory & sName, Repository.WorkingQuestionListPath, True).Question(0).Text)
        Assert.Equal("tpContentManager", _main.tcMain.SelectedTab.Name)
    End Sub

    <Fact>
    Public Sub OpenFile_Scheme_MovedToSchemes()
        Dim sName As String = "scheme" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".tpex"
        File.WriteAllText(UserFile(sName), "<scheme version=""1""><import included=""true""><guid>s1</guid></import></scheme>")
        ' The scheme must move into the schemes folder; the success text reaches _seen through the
        ' message-box answer.
        OpenByArgument(UserFile(sName))
        Assert.True(File.Exists(Repository.SchemesDirectory & sName))
        Assert.Contains(Global.DraleZa.My.Resources.Localization.SchemeImportSuccess, _seen)
    End Sub

    <Fact>
    Public Sub OpenFile_Template_ParticipantEditorSavesCourse()
        Dim oTemplate As New TTParticipantList()
        oTemplate.AddHeader(TTParticipantList.FIRST_NAME)
        Dim sFile As String = UserFile("class.tptx")
        Using w As XmlWriter = XmlWriter.Create(sFile)
            oTemplate.Save(w, "participantlist", True)
        End Using
        _inputText = "Chemistry " & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' The name prompt is answered with _inputText, and the participant editor opens inside the
        ' data tab.
        OpenByArgument(sFile)
        Dim oEditor As TTParticipantEditor.frmParticipantEditor = _main.tpDataManager.Controls.OfType(Of TTParticipantEditor.frmParticipantEditor).Single()
        Assert.Equal(_inputText, oEditor.oTTParticipantEditor.ParticipantListName)
        oEditor.oTTParticipantEditor.btnAddParticipant.PerformClick()
        Dim oGrid As DataGridView = oEditor.oTTParticipantEditor.dgvParticipants
        oGrid.Rows(0).Cells(TTParticipantList.FIRST_NAME).Value = "Bea"
        ' Saving must create a course with the prompted name and the typed participant.
        oEditor.btnSave.PerformClick()
        Assert.Equal("Bea", CourseNamed(_inputText).MasterList.Participants.Single().FirstName)
    End Sub

    <Fact>
    Public Sub ParticipantEditor_NewList_SavedAsCourse()
        _main.ShowDataManagerTab()
        _main.ShowParticipantEditor()
        Dim oEditor As TTParticipantEditor.frmParticipantEditor = _main.tpDataManager.Controls.OfType(Of TTParticipantEditor.frmParticipantEditor).Single()
        Dim sName As String = "History " & Guid.NewGuid().ToString("N").Substring(0, 6)
        oEditor.oTTParticipantEditor.txtName.Text = sName
        oEditor.oTTParticipantEditor.btnAddParticipant.PerformClick()
        oEditor.oTTParticipantEditor.dgvParticipants.Rows(0).Cells(TTParticipantList.LAST_NAME).Value = "Cole"
        ' Saving must create a course under the typed name with the one participant.
        oEditor.btnSave.PerformClick()
        Assert.Equal("Cole", CourseNamed(sName).MasterList.Participants.Single().LastName)
    End Sub

    Private Class ListView
        Implements ITTQuestionListForm
        ''' <summary>
        ''' Records which list the standards view handed back, so the test can check it is the same
        ''' list.
        ''' </summary>
        Public Shown As ITTQuestionList
        Public Sub ShowQuestionList(questionList As ITTQuestionList, bSelectFirst As Boolean) Implements ITTQuestionListForm.ShowQuestionList
            Shown = questionList
        End Sub
    End Class

    <Fact>
    Public Sub Standards_OpenedLibraryAddsStandardToQuestion()
        Dim sName As String = "lib" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".tps"
        File.WriteAllText(UserFile(sName), "<standardslist><standard id=""M1"" category=""Math"">Adds fractions</standard></standardslist>")
        OpenByArgument(UserFile(sName))
        Assert.True(File.Exists(Repository.CustomStandardsDirectory & sName))

        Dim oList As New TTSession(TTSessionType.QuestionList)
        oList.AddQuestion(TTQuestionType.SingleResponse).Text = "1/2 + 1/4?"
        Dim oView As New ListView()
        _main.ShowStandardsView(oView, oList)
        Dim oForm As frmStandards = _main.tpContentManager.Controls.OfType(Of frmStandards).Single()
        Assert.True(oForm.Enabled)
        oForm.lstvQuestions.Items(0).Selected = True
        Dim oStandards As MivoRia.MivoRia = oForm.ucStandards
        ' The opened library is listed under its file name without extension.
        oStandards.cboLists.SelectedIndex = oStandards.cboLists.Items.IndexOf(Path.GetFileNameWithoutExtension(sName))
        oStandards.lstAvailable.SelectedIndex = 0
        oStandards.btnAdd.PerformClick()
        ' Adding a standard changes the question's image to index 0.
        Assert.Equal(0, oForm.lstvQuestions.Items(0).ImageIndex)
        oStandards.btnSave.PerformClick()
        ' Save must write the standard to the question and hand the list back to the view.
        Assert.Equal("Adds fractions", oList.Question(0).Standards.Single().Text)
        Assert.Same(oList, oView.Shown)
    End Sub

    <Fact>
    Public Sub About_ShowsVersionAndLicence()
        ' About is modal and handled by OnDialog below. The agreement it opens is recorded and
        ' closed by Answer.
        _main.btnAbout.PerformClick()
        Assert.Contains("frmAbout", _seen)
        Assert.Contains("frmEULA", _seen)
        Assert.Contains(GetType(frmAbout).Assembly.GetName().Version.ToString(), _aboutVersion)
    End Sub

    ''' <summary>
    ''' Set by OnDialog; it stays Nothing if About never appears, and the Contains assertion then
    ''' fails.
    ''' </summary>
    Private _aboutVersion As String = Nothing

    Protected Overrides Sub OnDialog(ByVal f As Form)
        Dim oAbout As frmAbout = TryCast(f, frmAbout)
        If oAbout Is Nothing Then
            f.Close()
            Return
        End If
        _aboutVersion = oAbout.lblVersion.Text
        ' Its licence button opens the agreement (answered by closing it), then the dialog is closed.
        oAbout.btnLicenseAgreement.PerformClick()
        oAbout.Close()
    End Sub
End Class
