' The main program's side of the slide show (013 in the program): a signed-in repository, one response source with
' a stand-in receiver, and a window whose pipe server runs the showbar while the add-in is connected.
Imports Lorvonia.TTResponseSources
Imports LorvoniaHID
Imports Turning.Repository

Public Class ShowbarFixture
    Implements IDisposable

    Public ReadOnly Settings As New ShowbarSettings With {.AutoSaveSessions = True, .DisplayShowbar = True, .AllowMessaging = True,
        .DefaultCountdownTime = 30, .TPFontSize = 10, .AttendanceFontSize = 10, .TPResponseGridType = TTQuestion.TTResponseGrid.TABLE}
    Public ReadOnly Accounts As New AccountServer.AccountServer()
    Public ReadOnly Receiver As StandInReceiver
    Public Host As Form
    Public Server As TTPipeServer
    Public Source As TTResponseSource
    ''' <summary>Set while no showbar session runs: before the first connection and after Show returns.</summary>
    Public ReadOnly Idle As New ManualResetEvent(True)
    Private ReadOnly _ui As Thread

    Public Sub New()
        Repository.SetRelativePaths()
        TTDirectory.DeleteIfExists(Repository.MasterDirectory)
        Repository.Initialize()
        TTLog.Initialize(True)
        ' An instructor signed in with a 30-seat licence.
        Dim user As New AccountServer.AccountServer.User With {.id = Guid.NewGuid().ToString(), .email = "ada@example.com",
            .firstName = "Ada", .lastName = "Lovelace", .state = "US-NY", .country = "US", .role = "instructor", .Token = "token-ada",
            .OriginalKeySet = NewKeySet(), .DefaultKeySet = NewKeySet()}
        user.licenses.Add(New AccountServer.AccountServer.License With {.product = UserAccount.LicenseProduct, .type = UserAccount.LicenseType,
            .id = "lic-1", .seats = 30, .expirationDate = Date.Now.AddYears(1)})
        Accounts.Users.Add(user)
        VelviTra.LorviLor.Terminate()
        VelviTra.LorviLor.Initialize(Accounts.Url & "/", Accounts.LegacyUrl, "tests", Nothing)
        VelviTra.LorviLor.LoginWithCookie(New List(Of Net.Cookie) From {New Net.Cookie("A_T1", "token-ada"), New Net.Cookie("I_T1", "ident")})
        Receiver = StandInReceiver.Plug("RCV003")
        Dim ready As New ManualResetEvent(False)
        _ui = New Thread(Sub()
                             Host = New Form
                             Dim h = Host.Handle
                             Server = New TTPipeServer(Host)
                             Source = TTResponseSource.Create("", Settings, Host, Nothing)
                             Source.ListeningToMessages = True
                             ' As 013's g_oPipeServer_ClientConnected: the showbar runs until the add-in goes away.
                             AddHandler Server.ClientConnected, Sub()
                                                                    Idle.Reset()
                                                                    PPTAddInShowbar.TPShowBar.Show(Server, Settings, Source)
                                                                    Idle.Set()
                                                                End Sub
                             ready.Set()
                             Application.Run()
                         End Sub)
        _ui.SetApartmentState(ApartmentState.STA)
        _ui.Start()
        ready.WaitOne(20000)
        ' The first device scan runs 3 s after the source is made; then the receiver listens.
        Dim until = Date.Now.AddSeconds(15)
        While Not Receiver.Polling AndAlso Date.Now < until
            Thread.Sleep(50)
        End While
    End Sub

    Private Shared Function NewKeySet() As AccountServer.AccountServer.KeySet
        Return New AccountServer.AccountServer.KeySet With {.id = Guid.NewGuid(), .key = Guid.NewGuid(), .vector = Guid.NewGuid()}
    End Function

    ''' <summary>Reads the showbar's state on its own thread.</summary>
    Public Function OnUi(Of T)(f As Func(Of T)) As T
        Return CType(Host.Invoke(f), T)
    End Function

    ''' <summary>Answers the next window the showbar shows that isIt picks (a modal dialog), from the showbar's thread.</summary>
    Public Sub Answer(isIt As Func(Of Form, Boolean), act As Action(Of Form))
        Host.BeginInvoke(New Action(Sub()
                                        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
                                        AddHandler t.Tick, Sub()
                                                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                                   If f.Visible AndAlso isIt(f) Then
                                                                       t.Stop()
                                                                       t.Dispose()
                                                                       act(f)
                                                                       Return
                                                                   End If
                                                               Next
                                                           End Sub
                                        t.Start()
                                    End Sub))
    End Sub

    ''' <summary>Fills the next file dialog with this file and presses its Open or Save button (Mono's dialog window).</summary>
    Public Sub AnswerFileDialog(sFile As String)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim ownerOf As Func(Of Form, Object) = Function(f)
                                                   Dim t = f.GetType()
                                                   While t IsNot Nothing AndAlso t.GetField("owner", flags) Is Nothing
                                                       t = t.BaseType
                                                   End While
                                                   Return t?.GetField("owner", flags).GetValue(f)
                                               End Function
        Answer(Function(f) TypeOf ownerOf(f) Is FileDialog,
               Sub(f)
                   Dim dlg = ownerOf(f)
                   CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dlg), ComboBox).Text = sFile
                   CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dlg), Button).PerformClick()
               End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Idle.WaitOne(20000)
        Accounts.Dispose()
        Host.BeginInvoke(New Action(Sub()
                                        Source.Dispose()
                                        Application.ExitThread()
                                    End Sub))
        _ui.Join(10000)
        Receiver.Unplug()
    End Sub
End Class

<CollectionDefinition("showbar")>
Public Class ShowbarCollection
    Implements ICollectionFixture(Of ShowbarFixture)
End Class

''' <summary>The add-in's end of the pipe (024 in the slide program): sends its messages and keeps what the showbar sends back.</summary>
Public Class AddIn
    Implements IDisposable

    Public ReadOnly Client As TTPipeClient
    Private ReadOnly _got As New List(Of KeyValuePair(Of ServerMessages, TTMessage))
    Private ReadOnly _fx As ShowbarFixture

    ''' <summary>Connects and waits for the showbar's ServerConnected, as the add-in's Initialize does.</summary>
    Public Sub New(fx As ShowbarFixture)
        _fx = fx
        Assert.True(fx.Idle.WaitOne(20000), "the previous showbar session ended")
        Dim connected As New ManualResetEvent(False)
        Client = New TTPipeClient(New InlineSync(), "TPPipe_")
        AddHandler Client.ServerConnected, Sub() connected.Set()
        AddHandler Client.ReceivedMessage, Sub(id, msg)
                                               SyncLock _got
                                                   _got.Add(New KeyValuePair(Of ServerMessages, TTMessage)(id, msg))
                                                   Monitor.PulseAll(_got)
                                               End SyncLock
                                           End Sub
        Assert.True(connected.WaitOne(30000), "ServerConnected")
    End Sub

    Public Function Message(kind As ClientMessages, ParamArray values() As String) As TTMessage
        Dim msg = Client.CreateMessage(kind)
        For i As Integer = 0 To values.Length - 1 Step 2
            msg.Value(values(i)) = values(i + 1)
        Next
        Return msg
    End Function

    Public Sub Send(kind As ClientMessages, ParamArray values() As String)
        Client.SendMessage(Message(kind, values))
    End Sub

    ''' <summary>Sends a request and waits for the showbar's reply, as the add-in's GetData does.</summary>
    Public Function Request(kind As ClientMessages, ParamArray values() As String) As TTMessage
        Return Client.GetData(Message(kind, values), 20000)
    End Function

    ''' <summary>The first message of this kind the showbar sent (taking it), waiting for it when none came yet.</summary>
    Public Function WaitFor(kind As ServerMessages, Optional timeout As Integer = 10000) As TTMessage
        Dim until = Date.Now.AddMilliseconds(timeout)
        SyncLock _got
            Do
                Dim i = _got.FindIndex(Function(p) p.Key = kind)
                If i >= 0 Then
                    Dim msg = _got(i).Value
                    _got.RemoveAt(i)
                    Return msg
                End If
                Dim left = until - Date.Now
                If left <= TimeSpan.Zero Then Return Nothing
                Monitor.Wait(_got, left)
            Loop
        End SyncLock
    End Function

    ''' <summary>The slide program closes: the pipe goes and the showbar session ends.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Client.Disconnect()
        Assert.True(_fx.Idle.WaitOne(30000), "the showbar session ended")
    End Sub
End Class
