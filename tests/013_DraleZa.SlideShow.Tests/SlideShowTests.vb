' Slide-show polling from the main window: LaunchPPT starts the slide program stand-in (stubs/PowerPointHost), whose add-in (024) joins over the pipe.
Imports System.Threading
Imports System.Reflection
Imports Turning.TTNamedPipe

''' <summary>The main window on its own UI thread, as the program runs it (one per process: it holds the pipe's name).</summary>
Public Class SlideShowFixture
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013pp_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _ui As Thread
    Public Main As frmMain
    Public ReadOnly Received As New List(Of Messages.ClientMessages)

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Repository.SetRelativePaths()
        Repository.Initialize()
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
    End Sub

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
