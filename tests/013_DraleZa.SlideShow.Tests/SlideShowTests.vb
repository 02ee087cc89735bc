' Slide-show polling from the main window: LaunchPPT starts the slide program stand-in (stubs/PowerPointHost), whose add-in (024) joins over the pipe;
' the slide-show tests run the stand-in in this process, to work its slides and shows.
Imports System.Threading
Imports System.Reflection
Imports Turning.TTNamedPipe
Imports LorvoniaHID
Imports PowerPointHost
Imports PP = Microsoft.Office.Interop.PowerPoint

''' <summary>The main window on its own UI thread, as the program runs it (one per process: it holds the pipe's name).</summary>
Public Class SlideShowFixture
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013pp_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _ui As Thread
    Public Main As frmMain
    Public ReadOnly Received As New List(Of Messages.ClientMessages)
    Public ReadOnly Accounts As New AccountServer.AccountServer()
    Public ReadOnly Receiver As StandInReceiver

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Repository.SetRelativePaths()
        Repository.Initialize()
        ' An instructor signed in with a 30-seat licence (without one the showbar polls simulated only), and a receiver plugged in.
        Dim user As New AccountServer.AccountServer.User With {.id = Guid.NewGuid().ToString(), .email = "ada@example.com",
            .firstName = "Ada", .lastName = "Lovelace", .state = "US-NY", .country = "US", .role = "instructor", .Token = "token-ada",
            .OriginalKeySet = NewKeySet(), .DefaultKeySet = NewKeySet()}
        user.licenses.Add(New AccountServer.AccountServer.License With {.product = UserAccount.LicenseProduct, .type = UserAccount.LicenseType,
            .id = "lic-1", .seats = 30, .expirationDate = Date.Now.AddYears(1)})
        Accounts.Users.Add(user)
        VelviTra.LorviLor.Terminate()
        VelviTra.LorviLor.Initialize(Accounts.Url & "/", Accounts.LegacyUrl, "tests", Nothing)
        VelviTra.LorviLor.LoginWithCookie(New List(Of Net.Cookie) From {New Net.Cookie("A_T1", "token-ada"), New Net.Cookie("I_T1", "ident")})
        Receiver = StandInReceiver.Plug("RCV013")
        ' Installed as the program installs it: the slide program's App Paths key, the add-in beside DraleZa.exe.
        Using p = Process.Start(New ProcessStartInfo(Path.Combine(Path.GetDirectoryName(GetType(SlideShowFixture).Assembly.Location), "POWERPNT.exe"), "/register") With {.UseShellExecute = False})
            p.WaitForExit(20000)
        End Using
        Dim ready As New ManualResetEvent(False)
        _ui = New Thread(Sub()
                             Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US")
                             Common.g_oSettings = New TCSettings()
                             Common.g_oSettings.SetPath(Path.Combine(_dir, ".settings"))
                             Main = OpenMain()
                             AddHandler Common.g_oPipeServer.ReceivedMessage, Sub(id, m) Received.Add(id)
                             ready.Set()
                             Application.Run()
                         End Sub)
        _ui.SetApartmentState(ApartmentState.STA)
        _ui.Start()
        ready.WaitOne(30000)
        ' The first device scan runs 3 s after the response source is made; then the receiver listens.
        SpinWait.SpinUntil(Function() Receiver.Polling, 15000)
    End Sub

    Private Shared Function NewKeySet() As AccountServer.AccountServer.KeySet
        Return New AccountServer.AccountServer.KeySet With {.id = Guid.NewGuid(), .key = Guid.NewGuid(), .vector = Guid.NewGuid()}
    End Function

    Public Function OnUI(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Main.Invoke(f), T)
    End Function

    Public Function WaitFor(ByVal condition As Func(Of Boolean), ByVal ms As Integer) As Boolean
        Return SpinWait.SpinUntil(Function() OnUI(condition), ms)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The other tests of this process find no main window and make their own response source.
        Main.Invoke(Sub()
                        DropResponseSource()
                        Common.g_frmMainNew = Nothing
                        Main.Dispose()
                        Application.ExitThread()
                    End Sub)
        _ui.Join(10000)
        Accounts.Dispose()
        Receiver.Unplug()
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub
End Class

Public Class SlideShowTests
    Implements IClassFixture(Of SlideShowFixture), IDisposable

    Private ReadOnly fx As SlideShowFixture
    Private _host As Process

    Public Sub New(ByVal fixture As SlideShowFixture)
        fx = fixture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _host IsNot Nothing AndAlso Not _host.HasExited Then _host.Kill()
        If _ppt IsNot Nothing Then CloseSlideProgram()
    End Sub

    ' The slide program stand-in in this process (so that its slides and shows can be worked), with the add-in on the pipe.
    Private _ppt As HostForm
    Private _pptThread As Thread

    Private Sub OnHost(ByVal a As Action)
        _ppt.Invoke(a)
    End Sub

    Private Function OnHost(Of T)(ByVal f As Func(Of T)) As T
        Return CType(_ppt.Invoke(f), T)
    End Function

    ''' <summary>The slide program starts, as POWERPNT.exe runs it, with the add-in registered; the add-in joins and the showbar runs.</summary>
    Private Sub OpenSlideProgram()
        Assert.True(fx.WaitFor(Function() Not Common.g_oPipeServer.IsConnected AndAlso PPTAddInShowbar.ControlModule.g_oPipeServer Is Nothing, 15000), "no slide program left")
        fx.OnUI(Function()
                    Common.g_oSettings.AutoSaveSessions = True
                    VallaNor.RegisterAddIn.RegisterTP()
                    VallaNor.RegisterAddIn.EnableLoadBehavior()
                    Return True
                End Function)
        Dim shown As New ManualResetEvent(False)
        _pptThread = New Thread(Sub()
                                    Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US")
                                    _ppt = New HostForm(New String() {})
                                    AddHandler _ppt.Shown, Sub() shown.Set()
                                    Application.Run(_ppt)
                                End Sub)
        _pptThread.SetApartmentState(ApartmentState.STA)
        _pptThread.Start()
        ' Shown, it loads the add-ins and then opens a blank presentation.
        Assert.True(shown.WaitOne(20000) AndAlso SpinWait.SpinUntil(Function() OnHost(Function() _ppt.App.Presentations.Count > 0), 20000), "slide program")
        Assert.True(fx.WaitFor(Function() PPTAddInShowbar.ControlModule.m_oSession IsNot Nothing AndAlso PPTAddin.ControlModule.ServerFound, 30000), "add-in joined")
    End Sub

    ''' <summary>The slide program's window closes, as a person closes it (not within the half second after a slide change,
    ''' whose end-of-show check the add-in runs then); the showbar session ends.</summary>
    Private Sub CloseSlideProgram()
        Thread.Sleep(1000)
        OnHost(Sub() _ppt.Close())
        Assert.True(_pptThread.Join(20000), "slide program ended")
        _ppt = Nothing
        Assert.True(fx.WaitFor(Function() PPTAddInShowbar.ControlModule.g_oPipeServer Is Nothing, 30000), "showbar ended")
    End Sub

    ''' <summary>Clicks a control of the add-in's ribbon; returns the slide then being edited.</summary>
    Private Function Click(ByVal id As String) As PP.Slide
        Return OnHost(Function()
                          _ppt.ClickControl(id)
                          Return _ppt.App.ActiveWindow.View.Slide
                      End Function)
    End Function

    Private Function Show() As PP.SlideShowView
        Return OnHost(Function() _ppt.App.SlideShowWindows(1).View)
    End Function

    Private Shared Function ShowbarPolling() As Boolean
        Return PPTAddInShowbar.ControlModule.IsPolling
    End Function

    Private Shared Function SlidesViewed() As Integer()
        Dim index As FieldInfo = GetType(Lorvonia.TTSessionLibrary.TTEvents.SlideViewedEvent).GetField("_index", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return PPTAddInShowbar.ControlModule.m_oSession.TTSessionEvents.OfType(Of Lorvonia.TTSessionLibrary.TTEvents.SlideViewedEvent)().Select(Function(e) CInt(index.GetValue(e))).ToArray()
    End Function

    ''' <summary>The lines the program has logged so far.</summary>
    Private Shared Function LogLines() As String()
        Dim sDir As String = Path.Combine(Repository.MasterDirectory, "Logs")
        Return If(Directory.Exists(sDir), Directory.GetFiles(sDir, "*.log").SelectMany(Function(f) File.ReadAllLines(f)).ToArray(), New String() {})
    End Function

    <Fact>
    Public Sub PollingSlide_PolledWithKeypadsAndLeft_RecordsTheViewClosesTheOverlayAndKeepsTheQuestionForReview()
        OpenSlideProgram()
        Dim logged As Integer = LogLines().Length
        Dim sessions As String() = Directory.GetFiles(Repository.SessionDirectory, "*.tpzx")
        Click("MultipleChoice")
        OnHost(Sub() _ppt.App.ActivePresentation.Slides.Add(2, PP.PpSlideLayout.ppLayoutText))
        OnHost(Sub() _ppt.StartSlideShow())
        Assert.True(fx.WaitFor(AddressOf ShowbarPolling, 15000), "polling")

        ' Made anonymous (its overlay shows), then three keypads answer.
        fx.OnUI(Function()
                    PPTAddInShowbar.ControlModule.m_ofrmMain.tsbAnonymous.PerformClick()
                    Return True
                End Function)
        Assert.True(fx.WaitFor(Function() PPTAddInShowbar.ControlModule.m_ofrmAnonymousQuestion IsNot Nothing AndAlso PPTAddInShowbar.ControlModule.m_ofrmAnonymousQuestion.Visible, 5000), "overlay")
        For Each keypad In {"1A2B01", "1A2B02", "1A2B03"}
            Assert.True(fx.Receiver.Send(HIDData.Response, keypad, "1"))
        Next
        Assert.True(fx.WaitFor(Function() PPTAddInShowbar.ControlModule.ResponseCount = 3, 5000), "three responses")

        ' The presenter moves on to the plain slide: the poll closes, both slides were viewed, the overlay goes.
        OnHost(Sub() Show().GotoSlide(2))
        Assert.True(fx.WaitFor(Function() Not ShowbarPolling() AndAlso SlidesViewed().Length = 2, 10000), "slide 2 viewed")
        Assert.Equal({1, 2}, fx.OnUI(AddressOf SlidesViewed))
        Assert.False(fx.OnUI(Function() PPTAddInShowbar.ControlModule.m_ofrmAnonymousQuestion.Visible))

        ' Back on the polled slide, once the add-in has handled it: the slide has the results of the poll left, and polls no more.
        Assert.True(OnHost(Function()
                               Show().GotoSlide(1)
                               Dim shown As PPTAddin.TPPollingSlide = GetType(PPTAddin.TPPollingSlide).Assembly.GetType("PPTAddin.TPSlides").GetField("g_oCurrentShowTPSlide").GetValue(Nothing)
                               Return shown.HasResults AndAlso Not shown.IsPolling
                           End Function), "results, not polled again")
        ' The showbar has its question (with the three responses) for review.
        Assert.True(fx.WaitFor(Function() PPTAddInShowbar.ControlModule.DisplayedQuestion IsNot Nothing, 10000), "question for review")
        Assert.Equal(3, fx.OnUI(Function() PPTAddInShowbar.ControlModule.DisplayedQuestion.ResponseCount))
        Assert.False(ShowbarPolling())
        Assert.DoesNotContain(LogLines().Skip(logged), Function(l) l.Contains("Exception"))
        OnHost(Sub() Show().Exit())
        CloseSlideProgram()
        ' The saved session holds one poll of the question, with its three responses.
        Dim saved = Repository.LoadSessionFile(Directory.GetFiles(Repository.SessionDirectory, "*.tpzx").Except(sessions).Single(), Repository.WorkingSessionPath & Guid.NewGuid().ToString() & Path.DirectorySeparatorChar)
        Assert.Equal(3, saved.Questions.Single().ResponseCount)
    End Sub

    ''' <summary>Picks an entry of a drop-down of the add-in's ribbon in the slide program's menus, as the user does.</summary>
    Private Sub Choose(ByVal id As String, ByVal index As Integer)
        Dim found As ToolStripComboBox = Nothing
        Dim walk As Action(Of ToolStripItemCollection) = Nothing
        walk = Sub(items)
                   For Each i As ToolStripItem In items
                       If TypeOf i Is ToolStripComboBox AndAlso i.Name = id Then found = CType(i, ToolStripComboBox)
                       If TypeOf i Is ToolStripMenuItem Then walk(CType(i, ToolStripMenuItem).DropDownItems)
                   Next
               End Sub
        Assert.True(SpinWait.SpinUntil(Function() OnHost(Function()
                                                             walk(_ppt.MainMenuStrip.Items)
                                                             Return found IsNot Nothing AndAlso found.Items.Count > index
                                                         End Function), 10000), id)
        OnHost(Sub() found.SelectedIndex = index)
    End Sub

    ''' <summary>The picture file the chart shape's fill was last given (the chart the add-in drew).</summary>
    Private Function ChartPicture(ByVal s As PP.Slide) As String
        Return OnHost(Function()
                          Dim f = s.Shapes("TPChart").Fill
                          Return CStr(f.GetType().GetField("PictureFile", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                      End Function)
    End Function

    <Fact>
    Public Sub SimulatedPolling_WithTheAutoList_AnswersFromEachLicensedSeat_AndTheChartShowsIt()
        OpenSlideProgram()
        Choose("PollingSource", 1)
        Assert.True(fx.WaitFor(Function() PPTAddInShowbar.ResponseDevices.UseSimulated, 10000), "simulated")
        Dim s = Click("MultipleChoice")
        Dim before = ChartPicture(s)
        OnHost(Sub() _ppt.StartSlideShow())
        Assert.True(fx.WaitFor(AddressOf ShowbarPolling, 15000), "polling")
        ' One simulated device per seat of the 30-seat licence answers.
        Assert.True(fx.WaitFor(Function() PPTAddInShowbar.ControlModule.ResponseCount = 30, 15000), "30 responses")

        ' The presenter clicks on: polling closes and the slide's chart shows the results.
        OnHost(Sub() Show().Next())
        Assert.True(SpinWait.SpinUntil(Function() OnHost(Function() s.Tags("HasResults") = "True"), 15000), "results")
        Assert.Equal(30, OnHost(Function() Lorvonia.TTSessionLibrary.TTResults.Load(s.Tags("Results")).Responses))
        Assert.NotEqual(before, ChartPicture(s))
        OnHost(Sub() Show().Exit())
        CloseSlideProgram()
    End Sub

    <Fact>
    Public Sub PlainSlide_WithAWebSession_ItsImageReachesTheParticipants_UntilTheShowMovesOn()
        Dim web As New ResponseWareStandIn.StandInServer()
        web.AddInstructor("token-ada", "Ada", "Lovelace").Reserved.Add("ROOM42")
        Repository.TTConfig.ResponsewareUrl = web.Url
        Try
            OpenSlideProgram()
            ' The presenter starts the web session ROOM42 from the add-in's ResponseWare button, then closes that window.
            Click("ResponseWare")
            fx.OnUI(Function()
                        Dim form = Application.OpenForms.OfType(Of Lorvonia.TTResponseSources.frmResponseWareLogin)().Single()
                        DirectCast(form.Controls.Find("cboSessionIDs", True).Single(), ComboBox).SelectedIndex = 1
                        DirectCast(form.Controls.Find("btnStart", True).Single(), Button).PerformClick()
                        DirectCast(form.Controls.Find("btnCloseStatus", True).Single(), Button).PerformClick()
                        Return True
                    End Function)
            Assert.True(fx.WaitFor(Function() PPTAddin.ControlModule.RWWSessionID = "ROOM42", 15000), "web session")
            Dim session As ResponseWareStandIn.StandInServer.Session = web.Sessions("ROOM42")
            OnHost(Sub() _ppt.App.ActivePresentation.Slides.Add(1, PP.PpSlideLayout.ppLayoutText))

            ' On the plain slide, a participant's view shows the slide's picture, read from the web server.
            OnHost(Sub() _ppt.StartSlideShow())
            Assert.True(SpinWait.SpinUntil(Function() session.State = "PRESENTATION_POLLING", 15000), "slide shown")
            Assert.Equal("INFO_SLIDE", CStr(session.Question("type")))
            Dim url As String = CStr(session.Question("files")(0))
            Assert.Contains(url, CStr(session.Question("html")))
            Using picture = Image.FromStream(New MemoryStream(New Net.WebClient().DownloadData(url)))
                Assert.Equal(OnHost(Function() New Size(CInt(_ppt.App.ActivePresentation.PageSetup.SlideWidth), CInt(_ppt.App.ActivePresentation.PageSetup.SlideHeight))), picture.Size)
            End Using

            ' Moving on (past the last slide, to the end of the show) takes it off the participants' view.
            OnHost(Sub()
                       Do While _ppt.App.SlideShowWindows.Count > 0
                           _ppt.App.SlideShowWindows(1).View.Next()
                       Loop
                   End Sub)
            Assert.True(SpinWait.SpinUntil(Function() session.State = "POLLING_CLOSED", 15000), "slide ended")
            CloseSlideProgram()
        Finally
            ' The web session ends, as the sign-in window's End Session button ends it.
            fx.OnUI(Function()
                        If Lorvonia.MelveRen.ResponseWareServer.GetInstance().IsConnected Then Lorvonia.MelveRen.ResponseWareServer.GetInstance().DestroySession()
                        ResponseDevices.m_oResponseSource.HideResponseWareForm()
                        Return True
                    End Function)
            web.Dispose()
        End Try
    End Sub

    ''' <summary>What the slide-show tile does (its polling page holds WPF controls, which Mono can't load).</summary>
    Private Function Launch(ByVal bRegister As Boolean) As Boolean
        Return fx.OnUI(Function()
                           If bRegister Then VallaNor.RegisterAddIn.RegisterTP()
                           fx.Main.Hide()
                           Dim bLaunched As Boolean = Common.LaunchPPT("", Repository.Auto)
                           _host = Common.g_oPPTProcess
                           Return bLaunched
                       End Function)
    End Function

    <Fact>
    Public Sub SlideShowTile_AddinJoins_ShowbarRunsUntilTheSlideProgramCloses()
        Assert.False(fx.OnUI(Function() Common.g_oPipeServer.IsDisabled OrElse Common.g_oPipeServer.IsConnected))
        Assert.True(Launch(True))
        ' The add-in has joined (its last start-up request came and the progress window is gone): the showbar runs here, the main window is hidden.
        Assert.True(fx.WaitFor(Function() fx.Received.Contains(Messages.ClientMessages.GetStartingContent) AndAlso Not Application.OpenForms.OfType(Of CYVIRO.frmProgress)().Any(Function(f) f.Visible), 25000), "add-in")
        Assert.True(fx.OnUI(Function() Common.g_oPipeServer.IsConnected AndAlso Not PPTAddInShowbar.ControlModule.m_ofrmMain.IsDisposed AndAlso Not fx.Main.Visible))

        _host.Kill()
        Assert.True(fx.WaitFor(Function() fx.Main.Visible AndAlso PPTAddInShowbar.ControlModule.g_oPipeServer Is Nothing, 15000), "main window back")
        Assert.True(fx.OnUI(Function() PPTAddInShowbar.ControlModule.m_ofrmMain.IsDisposed AndAlso Not Common.g_oPipeServer.IsConnected))
    End Sub

    <Fact>
    Public Sub AddinNeverJoins_TimeoutShowsTheMainWindowAndPPTFail()
        fx.OnUI(Function()
                    VallaNor.RegisterAddIn.ClearTP()
                    Return True
                End Function)
        Assert.True(Launch(False))
        fx.OnUI(Function()
                    Common.PPTTimeout.Interval = 500 ' instead of 15 s
                    Return True
                End Function)
        Assert.True(fx.WaitFor(Function() Application.OpenForms.OfType(Of CYVIRO.PPTFail)().Any(Function(f) f.Visible), 15000), "PPTFail")
        Assert.True(fx.OnUI(Function()
                                Dim bBack As Boolean = fx.Main.Visible AndAlso Common.g_oPPTProcess Is Nothing
                                Application.OpenForms.OfType(Of CYVIRO.PPTFail)().Single().Close()
                                Return bBack
                            End Function))
        Assert.False(_host.HasExited)
    End Sub
End Class
