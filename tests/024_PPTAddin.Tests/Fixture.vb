Imports PP = Microsoft.Office.Interop.PowerPoint
Imports PowerPointHost

''' <summary>The add-in registered as the main program registers it, the main program's end of the pipe (answering the
''' add-in's requests as they arrive: a second message loop in the process isn't needed for that) and the slide program
''' stand-in on a UI thread of its own.</summary>
Public Class AddinFixture
    Implements IDisposable

    Public Server As TTPipeServer
    Public Host As HostForm
    Public ReadOnly Received As New List(Of KeyValuePair(Of ClientMessages, TTMessage))
    Public ReadOnly Errors As New List(Of Exception)
    ''' <summary>Extra values a test puts into the reply to a request of that kind.</summary>
    Public ReadOnly Replies As New Dictionary(Of ClientMessages, Dictionary(Of String, String))
    Private uiForm As Form
    Private ReadOnly uiThread As Thread
    ''' <summary>The last call to the host's thread that did not end in time; later calls fail at once with its reason.</summary>
    Private stuck As String

    Public Const SettingsXml As String = "<Settings><DefaultCountdownTime>30</DefaultCountdownTime><CountdownTimer>-1</CountdownTimer>" &
        "<TPChartType>0</TPChartType><TPChartValueFormat>0</TPChartValueFormat><TPShowResults>True</TPShowResults><AutoOpenPolling>True</AutoOpenPolling>" &
        "<TPResponseGrid>False</TPResponseGrid><TeamDisplayCount>5</TeamDisplayCount><ParticipantCount_ParticipantScores>5</ParticipantCount_ParticipantScores>" &
        "<ParticipantCount_FastestResponders>5</ParticipantCount_FastestResponders></Settings>"

    Public Sub New()
        Globalization.CultureInfo.DefaultThreadCurrentUICulture = New Globalization.CultureInfo("en-US")
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("en-US")
        VallaNor.RegisterAddIn.RegisterTP()
        VallaNor.RegisterAddIn.EnableLoadBehavior()
        Server = New TTPipeServer(New InlineSync())
        AddHandler Server.ClientConnected, Sub() Server.SendMessage(Server.CreateMessage(ServerMessages.ServerConnected))
        AddHandler Server.ReceivedMessage, AddressOf Answer
        Dim ready As New ManualResetEvent(False)
        uiThread = New Thread(Sub()
                                  AddHandler Application.ThreadException, AddressOf OnThreadException
                                  uiForm = New Form
                                  Dim h = uiForm.Handle
                                  Host = New HostForm(New String() {})
                                  ready.Set()
                                  Application.Run()
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        ready.WaitOne(10000)
        OnUI(Sub() Host.Start())
    End Sub

    Private Sub OnThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        SyncLock Errors
            Errors.Add(e.Exception)
        End SyncLock
    End Sub

    ''' <summary>The main program's side: every request gets a reply with the values a test set for its kind.</summary>
    Private Sub Answer(ByVal id As ClientMessages, ByVal msg As TTMessage)
        SyncLock Received
            Received.Add(New KeyValuePair(Of ClientMessages, TTMessage)(id, msg))
        End SyncLock
        If msg.ID = 0 Then Return
        Dim reply = Server.CreateMessage(ServerMessages.Response, msg.ID)
        If id = ClientMessages.Settings Then reply.Value("Settings") = SettingsXml
        If id = ClientMessages.GetCourseAndListInfo Then reply.Value("participantlisttype") = "AUTO"
        If id = ClientMessages.GetStartingContent Then reply.Value("HasBackupData") = "False"
        If id = ClientMessages.DLG_ShowResponseWare Then reply.Value("Handle") = "0"
        SyncLock Replies
            If Replies.ContainsKey(id) Then
                For Each kv In Replies(id)
                    reply.Value(kv.Key) = kv.Value
                Next
            End If
        End SyncLock
        Server.SendMessage(reply)
    End Sub

    Public Sub OnUI(ByVal a As Action)
        OnUI(Function()
                 a()
                 Return True
             End Function)
    End Sub

    ''' <summary>Starts the action on the host's thread without waiting (for one that opens a dialog).</summary>
    Public Function BeginOnUI(ByVal a As Action) As IAsyncResult
        Return uiForm.BeginInvoke(Sub()
                                      English()
                                      a()
                                  End Sub)
    End Function

    ''' <summary>Runs f on the host's thread and returns its result (or throws its exception). A call that hasn't ended
    ''' after a minute fails with what was open and what the main program's end last received, and so does every later
    ''' call, so that the tests end instead of the run.</summary>
    Public Function OnUI(Of T)(ByVal f As Func(Of T)) As T
        If Not uiForm.InvokeRequired Then Return f() ' called from a call already on that thread
        If stuck IsNot Nothing Then Throw New TimeoutException(stuck)
        Dim r = uiForm.BeginInvoke(Function()
                                       English()
                                       Return f()
                                   End Function)
        If Not r.AsyncWaitHandle.WaitOne(60000) Then
            Dim open As String = "(not readable)"
            Try
                open = String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(Function(x) x.Name & If(x.Modal, " (modal)", "")))
            Catch ex As InvalidOperationException
            End Try
            SyncLock Received
                stuck = "The slide program's thread did not finish a call within 60 s. Open windows: " & open &
                    ". Last messages the main program's end received: " & String.Join(", ", Received.Skip(Math.Max(0, Received.Count - 5)).Select(Function(kv) kv.Key.ToString()))
            End SyncLock
            Throw New TimeoutException(stuck)
        End If
        Return CType(uiForm.EndInvoke(r), T)
    End Function

    ''' <summary>The user's slide program runs in English (a call made on its thread carries the caller's culture).</summary>
    Private Shared Sub English()
        Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
    End Sub

    Public ReadOnly Property App As PP.Application
        Get
            Return Host.App
        End Get
    End Property

    ''' <summary>Messages of that kind the add-in sent since the given count of received messages.</summary>
    Public Function MessagesOf(ByVal id As ClientMessages) As List(Of TTMessage)
        SyncLock Received
            Return Received.Where(Function(kv) kv.Key = id).Select(Function(kv) kv.Value).ToList()
        End SyncLock
    End Function

    ''' <summary>Waits (the UI threads go on working) until the condition, checked on the host's thread, holds.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 10000) As Boolean
        Dim clock = Diagnostics.Stopwatch.StartNew()
        Do
            If OnUI(condition) Then Return True
            Thread.Sleep(50)
        Loop While clock.ElapsedMilliseconds < ms
        Return False
    End Function

    ''' <summary>Ends any slide show a test left running, so editing events reach the add-in again.</summary>
    Public Sub EndShows()
        OnUI(Sub()
                 Do While App.SlideShowWindows.Count > 0
                     App.SlideShowWindows(1).View.Exit()
                 Loop
             End Sub)
    End Sub

    Public Sub Send(ByVal id As ServerMessages, ByVal ParamArray values As String())
        Dim m = Server.CreateMessage(id)
        For i = 0 To values.Length - 2 Step 2
            m.Value(values(i)) = values(i + 1)
        Next
        Server.SendMessage(m)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            OnUI(Sub() Host.Close())
        Catch ex As Exception
        End Try
        uiForm.BeginInvoke(New Action(AddressOf Application.ExitThread))
        uiThread.Join(5000)
    End Sub
End Class
