' The main program's side of self-paced testing (013 in the program): a signed-in repository, one response source with a
' stand-in receiver, the host's settings, and a UI thread on which TKShowBar.Show runs as 013's polling manager calls it.
Imports System.Reflection
' WinForms under Mono must not run on two threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The host's settings object (013's TCSettings in the program).</summary>
Public Class HostSettings
    Implements ITTResponseSourceSettings, ITTTKSettings, TTMessaging.iTTMessageSettings
    Private ReadOnly _slots() As Integer = {21, 26, 31, 36, 41, 46, 51, 56, 61, 66}
    Default Public Property Item(index As Integer) As Integer Implements ITTResponseSourceSettings.Item
        Get
            Return _slots(index)
        End Get
        Set(value As Integer)
            _slots(index) = value
        End Set
    End Property
    Public Property AllowMessaging As Boolean = True Implements ITTResponseSourceSettings.AllowMessaging
    Public Property EnableRemotePoll As Boolean Implements ITTResponseSourceSettings.EnableRemotePoll
    Public Property RemotePollPort As Integer Implements ITTResponseSourceSettings.RemotePollPort
    Public Property ForceChannelChange As Boolean Implements ITTResponseSourceSettings.ForceChannelChange
    Public Property PulseJoinCode As Integer = 1 Implements ITTResponseSourceSettings.PulseJoinCode
    Public Property LanguageCode As String = "en" Implements ITTResponseSourceSettings.LanguageCode
    Public Property ResponseWareProxyUrl As String Implements ITTResponseSourceSettings.ResponseWareProxyUrl
    Public Property ResponseWareTimeoutModifier As Double = 1 Implements ITTResponseSourceSettings.ResponseWareTimeoutModifier
    Public Property ProxyInfo As New ProxyInfo Implements ITTResponseSourceSettings.ProxyInfo
    Public Property PreferOriginalWebsockets As Boolean Implements Lorvonia.MelveRen.IMelveRenSettings.PreferOriginalWebsockets
    Public Property AlwaysDisconnectOnNetworkChange As Boolean = True Implements Lorvonia.MelveRen.IMelveRenSettings.AlwaysDisconnectOnNetworkChange

    Public Event ShortcutKeyChanged() Implements ITTTKSettings.ShortcutKeyChanged
    Public Property AutoSaveSessions As Boolean Implements ITTTKSettings.AutoSaveSessions
    Public Property TKEnforceParticipantList As Boolean Implements ITTTKSettings.TKEnforceParticipantList
    Public Property TKTimeLimit As ITTTKSettings.TimeLimit Implements ITTTKSettings.TKTimeLimit
    Public Property TKHours As Integer Implements ITTTKSettings.TKHours
    Public Property TKMinutes As Integer = 30 Implements ITTTKSettings.TKMinutes
    Public Property ShowLoginWindow As Boolean Implements ITTTKSettings.ShowLoginWindow
    Public Property UserIDLogin As Integer Implements ITTTKSettings.UserIDLogin
    Public Property TestComplete As ITTTKSettings.TestEndMessage Implements ITTTKSettings.TestComplete
    Public Property CustomTestCompleteMessage As String = "" Implements ITTTKSettings.CustomTestCompleteMessage
    Public Property PromptDisplayMessage As Boolean Implements ITTTKSettings.PromptDisplayMessage
    Public Property ShortcutKey_PlayPauseCountdownTimer As String = "Ctrl+Shift+P" Implements ITTTKSettings.ShortcutKey_PlayPauseCountdownTimer
    Public Sub DisplaySettings() Implements ITTTKSettings.DisplaySettings
    End Sub
    Public Sub SaveFormLocation(oForm As Form) Implements ITTTKSettings.SaveFormLocation, TTMessaging.iTTMessageSettings.SaveFormLocation
    End Sub
    Public Sub LoadFormLocation(oForm As Form) Implements ITTTKSettings.LoadFormLocation, TTMessaging.iTTMessageSettings.LoadFormLocation
    End Sub
    Public Property RecipientColumnWidth As Integer = 150 Implements TTMessaging.iTTMessageSettings.RecipientColumnWidth
    Public Property ZoomLevel As Double = 1 Implements TTMessaging.iTTMessageSettings.ZoomLevel
    Public Property ShowParticipantEvents As Boolean = True Implements TTMessaging.iTTMessageSettings.ShowParticipantEvents
End Class

Public Class SelfPacedFixture
    Implements IDisposable

    Public ReadOnly Settings As New HostSettings
    Public ReadOnly Accounts As New AccountServer.AccountServer()
    Public ReadOnly Receiver As StandInReceiver
    Public Host As Form
    Public Source As TTResponseSource
    ''' <summary>Set while no self-paced window runs.</summary>
    Public ReadOnly Idle As New ManualResetEvent(True)
    ''' <summary>The first exception Show or an action run by Later threw.</summary>
    Public ShowError As Exception
    Private ReadOnly _ui As Thread
    Private _uiContext As SynchronizationContext

    Public Sub New()
        Repository.SetRelativePaths()
        TTDirectory.DeleteIfExists(Repository.MasterDirectory)
        Repository.Initialize()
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
        Receiver = StandInReceiver.Plug("RCV012")
        Dim ready As New ManualResetEvent(False)
        _ui = New Thread(Sub()
                             Host = New Form
                             Dim h = Host.Handle
                             _uiContext = New WindowsFormsSynchronizationContext()
                             Source = TTResponseSource.Create("", Settings, Host, Nothing)
                             Source.ListeningToMessages = True
                             ready.Set()
                             Application.Run()
                         End Sub)
        _ui.SetApartmentState(ApartmentState.STA)
        _ui.Start()
        ready.WaitOne(20000)
        ' The first device scan runs 3 s after the source is made; then the receiver is connected.
        WaitUntil(Function() Receiver.Owner IsNot Nothing, 15000)
    End Sub

    Private Shared Function NewKeySet() As AccountServer.AccountServer.KeySet
        Return New AccountServer.AccountServer.KeySet With {.id = Guid.NewGuid(), .key = Guid.NewGuid(), .vector = Guid.NewGuid()}
    End Function

    ''' <summary>A question list file of multiple-choice questions whose correct answers are the given letters.</summary>
    Public Shared Function QuestionList(name As String, ParamArray correct() As String) As String
        ' Answers A to D: a keypad answers with the keys 1 to 4.
        Dim list As New TTSession(TTSessionType.QuestionList)
        For Each letter In correct
            Dim q = CType(list.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
            q.Text = "Question " & (list.QuestionCount)
            For Each a In {"A", "B", "C", "D"}
                q.AddAnswer(a, If(a = letter, TTValueType.Correct, TTValueType.Incorrect))
            Next
        Next
        Dim file = Path.Combine(Repository.QuestionListDirectory, name & ".tpqx")
        Assert.True(Repository.SaveQuestionListFile(list, file))
        Return file
    End Function

    ''' <summary>Runs TKShowBar.Show on the UI thread as 013 does and waits for the self-paced window.</summary>
    Public Function Start(questionListFile As String) As frmMainSelfPaced
        ShowError = Nothing
        Idle.Reset()
        Host.BeginInvoke(New Action(Sub()
                                        Try
                                            TKShowBar.Show(questionListFile, Repository.Auto, Settings, Source)
                                        Catch ex As Exception
                                            ShowError = ex
                                        Finally
                                            Idle.Set()
                                        End Try
                                    End Sub))
        Dim shown = WaitUntil(Function() Idle.WaitOne(0) OrElse OnUi(Function() ControlModule.m_ofrmMain IsNot Nothing AndAlso ControlModule.m_ofrmMain.Visible), 20000)
        If ShowError IsNot Nothing Then Throw New Exception("Show failed", ShowError)
        Assert.True(shown AndAlso Not Idle.WaitOne(0), "The self-paced window did not open")
        Return OnUi(Function() ControlModule.m_ofrmMain)
    End Function

    ''' <summary>Closes the self-paced window (polling ended, session marked clean) and waits for Show to return.</summary>
    Public Sub Finish()
        ' Show may have ended early with an error (the window's message loop runs inside it): that error is the test's, once.
        If Idle.WaitOne(0) Then
            Dim ex = ShowError
            ShowError = Nothing
            If ex IsNot Nothing Then Throw New Exception("Show ended with an error", ex)
            Return
        End If
        ' A dialog a failed test left open goes first (its modal loop runs inside the window's).
        For i = 1 To 3
            Later(Sub()
                      For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                          f.Close()
                      Next
                  End Sub)
            Thread.Sleep(300)
        Next
        OnUi(Sub()
                 If ResponseDevices.PollingState = TTPollingState.PollingOpen Then ControlModule.m_ofrmMain.EndPolling(True)
                 ' Nothing is left to ask about on closing: the tests save what they keep.
                 ControlModule.m_oSession.Clean()
                 ControlModule.m_ofrmMain.Close()
             End Sub)
        Assert.True(Idle.WaitOne(20000))
        If ShowError IsNot Nothing Then Throw New Exception("A UI action failed", ShowError)
    End Sub

    ''' <summary>Runs f on the UI thread as its own events run there: with the thread's one WinForms synchronization context
    ''' (Mono runs an invoked delegate in the caller's context, and background workers would report to the thread pool).</summary>
    Public Function OnUi(Of T)(f As Func(Of T)) As T
        Return CType(Host.Invoke(New Func(Of T)(Function()
                                                    SynchronizationContext.SetSynchronizationContext(_uiContext)
                                                    Return f()
                                                End Function)), T)
    End Function

    Public Sub OnUi(a As Action)
        OnUi(Function()
                 a()
                 Return 0
             End Function)
    End Sub

    ''' <summary>Clicks a button of the self-paced window; the poll buttons ignore a click within 500 ms of the last.</summary>
    Public Sub Click(name As String)
        Thread.Sleep(600)
        OnUi(Sub() CType(ControlModule.m_ofrmMain.Controls.Find(name, True).Single(), IButtonControl).PerformClick())
    End Sub

    ''' <summary>Runs an action on the UI thread without waiting for it (one that opens a modal dialog).</summary>
    Public Sub Later(a As Action)
        Host.BeginInvoke(New Action(Sub()
                                        SynchronizationContext.SetSynchronizationContext(_uiContext)
                                        Try
                                            a()
                                        Catch ex As Exception
                                            If ShowError Is Nothing Then ShowError = ex
                                        End Try
                                    End Sub))
    End Sub

    ''' <summary>The open form of type T that matches, once it is shown.</summary>
    Public Function WaitForForm(Of T As Form)(Optional match As Func(Of T, Boolean) = Nothing) As T
        Dim found As T = Nothing
        Assert.True(WaitUntil(Function()
                                  found = OnUi(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (match Is Nothing OrElse match(f))))
                                  Return found IsNot Nothing
                              End Function, 15000), "No " & GetType(T).Name & " was shown")
        Return found
    End Function

    ''' <summary>Answers the open or save dialog: types the path and presses its Open/Save button.</summary>
    Public Sub AnswerFileDialog(file As String)
        Dim dlg = WaitForForm(Of Form)(Function(f) f.GetType().Name = "DialogForm")
        OnUi(Sub()
                 All(dlg).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                 dlg.AcceptButton.PerformClick()
             End Sub)
    End Sub

    ''' <summary>Presses the button with this text on the message box that is shown; returns the message.</summary>
    Public Function AnswerMessage(button As String) As String
        Dim box = WaitForForm(Of CYVIRO.TTMessageBox)()
        Return OnUi(Function()
                        Dim text = All(box).Single(Function(c) c.Name = "lblMessage").Text
                        All(box).OfType(Of IButtonControl)().First(Function(b) CType(b, Control).Text = button).PerformClick()
                        Return text
                    End Function)
    End Function

    ''' <summary>A press and release of the mouse on the control.</summary>
    Public Sub Press(c As Control)
        OnUi(Sub()
                 Dim e As New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)
                 GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
                 GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
             End Sub)
    End Sub

    Public Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grandChild In All(child)
                Yield grandChild
            Next
        Next
    End Function

    Public Shared Function WaitUntil(cond As Func(Of Boolean), Optional timeout As Integer = 10000) As Boolean
        Dim stopAt = Date.Now.AddMilliseconds(timeout)
        While Not cond()
            If Date.Now > stopAt Then Return False
            Thread.Sleep(50)
        End While
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Finish()
        Accounts.Dispose()
        Host.BeginInvoke(New Action(Sub()
                                        Source.Dispose()
                                        Application.ExitThread()
                                    End Sub))
        _ui.Join(10000)
        Receiver.Unplug()
    End Sub
End Class

<CollectionDefinition("selfpaced")>
Public Class SelfPacedCollection
    Implements ICollectionFixture(Of SelfPacedFixture)
End Class

''' <summary>A keypad in self-paced mode: sends its test frames through the stand-in receiver.</summary>
Public Class Keypad
    Public ReadOnly Id As String
    Private ReadOnly _fx As SelfPacedFixture
    Private ReadOnly _r As StandInReceiver

    Public Sub New(fx As SelfPacedFixture, id As String)
        _fx = fx
        _r = fx.Receiver
        Me.Id = id
    End Sub

    ''' <summary>Asks for a new test (F1): firmware 1.2.3, language ENG, its last test index.</summary>
    Public Sub NewTest(Optional testIndex As Integer = 0)
        Dim data(13) As Byte
        data(8) = 1 : data(9) = 2 : data(10) = 3
        Text.Encoding.ASCII.GetBytes("ENG", 0, 3, data, 11)
        Assert.True(_r.SendTest(HIDData.NXTTestMessage, Id, data, &HF1, testIndex))
    End Sub

    ''' <summary>Types the participant's user ID (F3).</summary>
    Public Sub UserId(text As String)
        Dim b = _fx.Source.BuildStringDown(text, _fx.Source.GetLanguageLookup(Id))
        Assert.True(_r.SendTest(HIDData.NXTTestMessage, Id, b.Take(b.Length - 1).ToArray(), &HF3))
    End Sub

    ''' <summary>Asks for the test's size (F4) and downloads its first block of question layouts.</summary>
    Public Sub FetchTest()
        Assert.True(_r.SendTest(HIDData.NXTTestMessage, Id, New Byte() {}, &HF4))
        Assert.True(_r.SendTest(HIDData.NXTTestBlock, Id, New Byte() {}, 0))
    End Sub

    ''' <summary>The last test frame the receiver sent this keypad with that command (Nothing before one came).</summary>
    Public Function LastFrame(command As Byte) As Byte()
        Return _r.SentFrames.ToArray().LastOrDefault(Function(f) f(8) = command AndAlso Text.Encoding.ASCII.GetString(f, 2, 6) = Id)
    End Function

    ''' <summary>Sends every answer at once (the test's submit).</summary>
    Public Sub Submit(ParamArray answers() As String)
        ' Each answer in the keypad's character set (as the response source encodes text for it), 28 between answers.
        Dim data As New List(Of Byte)
        For Each a In answers
            If data.Count > 0 Then data.Add(28)
            Dim b = _fx.Source.BuildStringDown(a, _fx.Source.GetLanguageLookup(Id))
            data.AddRange(b.Take(b.Length - 1))
        Next
        Assert.True(_r.SendTest(HIDData.NXTTestSend, Id, data.ToArray(), 0, data.Count))
    End Sub
End Class
