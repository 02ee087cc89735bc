' The main program's side of Anywhere polling: its settings object, one response source with a stand-in receiver, and a driver that works the bar while TPAWShowBar.Show runs.
Imports System.Threading
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports LorvoniaHID
Imports Turning.Repository
Imports SyraTix

' WinForms under Mono must not run on two threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The settings object the main program hands to TPAWShowBar.Show (its TCSettings), with the values a test sets.</summary>
Public Class BarSettings
    Implements iTTTPAWSettings, TTUserControls.iTTUserControlSettings, TTMessaging.iTTMessageSettings

    ''' <summary>
    ''' Ten values backing the default Item property, read and written by index 0 to 9; any other
    ''' index throws from the array access.
    ''' </summary>
    Public Slots() As Integer = {41, 46, 51, 56, 61, 66, 71, 76, 81, 82}
    ''' <summary>
    ''' As the Default property, `settings(i)` reads and `settings(i) = v` writes Slots(i), so a
    ''' test can change one slot before the bar starts.
    ''' </summary>
    Default Public Property Item(index As Integer) As Integer Implements ITTResponseSourceSettings.Item
        Get
            Return Slots(index)
        End Get
        Set(value As Integer)
            Slots(index) = value
        End Set
    End Property
    ''' <summary>
    ''' One property implements the member of both interfaces, so both sides always see the same
    ''' value.
    ''' </summary>
    Public Property AllowMessaging As Boolean = True Implements ITTResponseSourceSettings.AllowMessaging, iTTTPAWSettings.AllowMessaging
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

    Public Property EnforceParticipantList As Boolean Implements TTPollingController.ITTControllerSettings.EnforceParticipantList
    Public Property InvalidResponseNotification As Boolean Implements TTPollingController.ITTControllerSettings.InvalidResponseNotification
    Public Property EnableiPadPresenter As Boolean Implements TTPollingController.ITTControllerSettings.EnableiPadPresenter
    ''' <summary>
    ''' Backing field, so the setter can compare the new value with the old one before it raises the
    ''' event.
    ''' </summary>
    Private _presenterPort As Integer = 6090
    ''' <summary>As in the main program's settings, a new port is announced to the bar.</summary>
    Public Property IpadPresenterPort As Integer Implements TTPollingController.ITTControllerSettings.IpadPresenterPort
        Get
            Return _presenterPort
        End Get
        Set(value As Integer)
            ' In this single-line If, both the assignment and the event sit behind the comparison.
            ' Assigning 6091 over 6090 stores it and raises ("IpadPresenterPort", "6091").
            ' Assigning 6090 again does nothing.
            If value <> _presenterPort Then _presenterPort = value : RaiseEvent PW_PropertyChanged("IpadPresenterPort", CStr(value))
        End Set
    End Property
    Public Property BonjourName As String Implements TTPollingController.ITTControllerSettings.BonjourName
    Public Property BonjourInstalled As Boolean Implements TTPollingController.ITTControllerSettings.BonjourInstalled
    Public Property DefaultBulletStyle As TTBulletStyle = TTBulletStyle.ALPHA_UPPER Implements TTPollingController.ITTControllerSettings.DefaultBulletStyle

    Public Property TPResponseGridType As TTQuestion.TTResponseGrid Implements TTResponseGrids.iTTGridSettings.TPResponseGridType
    Public Property TPCellText As TTResponseGrids.iTTGridSettings.eCellText Implements TTResponseGrids.iTTGridSettings.TPCellText
    Public Property TPFontSize As Integer = 10 Implements TTResponseGrids.iTTGridSettings.TPFontSize
    Public Property AWResponseGrid As Boolean Implements TTResponseGrids.iTTGridSettings.AWResponseGrid
    Public Property TPAWResponseGridType As TTQuestion.TTResponseGrid = TTQuestion.TTResponseGrid.TABLE Implements TTResponseGrids.iTTGridSettings.TPAWResponseGridType
    Public Property TPAWCellText As TTResponseGrids.iTTGridSettings.eCellText Implements TTResponseGrids.iTTGridSettings.TPAWCellText
    Public Property TPAWFontSize As Integer = 10 Implements TTResponseGrids.iTTGridSettings.TPAWFontSize

    Public Property TPResponseDivisor As TTChart.ITTChartSettings.TTResponseDivisor Implements TTChart.ITTChartSettings.TPResponseDivisor
    Public Property AWResponseDivisor As TTChart.ITTChartSettings.TTResponseDivisor Implements TTChart.ITTChartSettings.AWResponseDivisor
    Public Property AWShowResults As Boolean Implements TTChart.ITTChartSettings.AWShowResults
    Public Property AWChartType As TTChart.ITTChartSettings.TTChartType Implements TTChart.ITTChartSettings.AWChartType
    Public Property AWChartValueFormat As TTChart.ITTChartSettings.DataValueFormat Implements TTChart.ITTChartSettings.AWChartValueFormat
    Public Property AWChartLabelFormat As TTChart.ITTChartSettings.LabelFormat Implements TTChart.ITTChartSettings.AWChartLabelFormat
    ''' <summary>
    ''' Read-only, with ten colours in a fixed order, made once per BarSettings instance.
    ''' </summary>
    Public ReadOnly Property AWChartColors As Color() = {Color.Blue, Color.Red, Color.Green, Color.Orange, Color.Purple, Color.Teal, Color.Brown, Color.Gray, Color.Olive, Color.Navy} Implements TTChart.ITTChartSettings.AWChartColors
    Public ReadOnly Property TableFont As Font = New Font(FontFamily.GenericSansSerif, 10) Implements TTChart.ITTChartSettings.TableFont

    Public Event ShortcutKeyChanged() Implements iTTTPAWSettings.ShortcutKeyChanged
    Public Event PW_PropertyChanged(PropertyName As String, PropertyValue As String) Implements iTTTPAWSettings.PW_PropertyChanged
    ''' <summary>
    ''' The directory the test run loads from, so anything the bar resolves through EXECPATH is
    ''' looked up beside the test assemblies.
    ''' </summary>
    Public Function EXECPATH() As String Implements iTTTPAWSettings.EXECPATH
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function
    Public Property AutoSaveSessions As Boolean Implements iTTTPAWSettings.AutoSaveSessions
    Public Property DisplayConnectionInfo As Boolean Implements iTTTPAWSettings.DisplayConnectionInfo
    Public Property ShowBarExpanded As Boolean = True Implements iTTTPAWSettings.ShowBarExpanded
    Public Property IncludeScreenshots As Boolean Implements iTTTPAWSettings.IncludeScreenshots
    Public Property ShowStatusItem As Boolean = True Implements iTTTPAWSettings.ShowStatusItem
    Public Property ShowBalloonTip As Boolean Implements iTTTPAWSettings.ShowBalloonTip
    Public Property DefaultQuestionFont As Font = New Font(FontFamily.GenericSansSerif, 12) Implements iTTTPAWSettings.DefaultQuestionFont
    Public Property DefaultAnswerFont As Font = New Font(FontFamily.GenericSansSerif, 12) Implements iTTTPAWSettings.DefaultAnswerFont
    Public Property DefaultAnswersCount As Integer = 4 Implements iTTTPAWSettings.DefaultAnswersCount
    Public Property DefaultResponseLimit As Integer = 1 Implements iTTTPAWSettings.DefaultResponseLimit
    Public Property DefaultAllowDuplicates As Boolean Implements iTTTPAWSettings.DefaultAllowDuplicates
    Public Property DefaultCountdownTime As Integer = 30 Implements iTTTPAWSettings.DefaultCountdownTime
    Public Property DefaultCorrectPointValue As Double = 1 Implements iTTTPAWSettings.DefaultCorrectPointValue
    Public Property DefaultIncorrectPointValue As Double Implements iTTTPAWSettings.DefaultIncorrectPointValue
    Public Property DisplayChartMenu As Boolean = True Implements iTTTPAWSettings.DisplayChartMenu
    Public Property PresentationCardPairedDeviceId As String = "" Implements iTTTPAWSettings.PresentationCardPairedDeviceId
    Public Property PresentationCardProg1 As Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions Implements iTTTPAWSettings.PresentationCardProg1
    Public Property PresentationCardProg2 As Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions Implements iTTTPAWSettings.PresentationCardProg2
    Public Property PresentationCardProg3 As Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions Implements iTTTPAWSettings.PresentationCardProg3
    Public Property DefaultResultsDisplay As iTTTPAWSettings.TTResultsDisplay = iTTTPAWSettings.TTResultsDisplay.CHART Implements iTTTPAWSettings.DefaultResultsDisplay
    Public Property DisplayCorrectRespondersOnly As Boolean Implements iTTTPAWSettings.DisplayCorrectRespondersOnly
    Public Property ParticipantInfo_FastestResponders As iTTTPAWSettings.TTParticipantInfo Implements iTTTPAWSettings.ParticipantInfo_FastestResponders
    Public Property ParticipantCount_FastestResponders As Integer = 5 Implements iTTTPAWSettings.ParticipantCount_FastestResponders
    Public Property ParticipantInfo_ParticipantScores As iTTTPAWSettings.TTParticipantInfo Implements iTTTPAWSettings.ParticipantInfo_ParticipantScores
    Public Property ParticipantCount_ParticipantScores As Integer = 5 Implements iTTTPAWSettings.ParticipantCount_ParticipantScores
    Public Property ScoreCalculation_ParticipantScores As iTTTPAWSettings.TTScoreCalculation Implements iTTTPAWSettings.ScoreCalculation_ParticipantScores
    Public Property TeamDisplayCount As Integer = 5 Implements iTTTPAWSettings.TeamDisplayCount
    Public Property IncludeTeamPointsLessThanOne As Boolean Implements iTTTPAWSettings.IncludeTeamPointsLessThanOne
    Public Property ScoreCalculation_TeamScores As iTTTPAWSettings.TTScoreCalculation Implements iTTTPAWSettings.ScoreCalculation_TeamScores
    Public Property IncludeNonResponders As Boolean Implements iTTTPAWSettings.IncludeNonResponders
    Public Property AcceptFirstResponseOnly As Boolean Implements iTTTPAWSettings.AcceptFirstResponseOnly
    Public Property CountdownTimer As Boolean Implements iTTTPAWSettings.CountdownTimer
    Public Property QuickPollFontFamily As String = "Verdana" Implements iTTTPAWSettings.QuickPollFontFamily
    Public Property QuickPollFontSize As Integer = 12 Implements iTTTPAWSettings.QuickPollFontSize
    Public Property ShowQuestionList As Boolean = True Implements iTTTPAWSettings.ShowQuestionList
    Public Property ShowPresentationWindow As Boolean Implements iTTTPAWSettings.ShowPresentationWindow
    Public Property BackupSessions As Boolean Implements iTTTPAWSettings.BackupSessions
    Public Property ShortcutKey_RepollSlide As String = "" Implements iTTTPAWSettings.ShortcutKey_RepollSlide
    Public Property ShortcutKey_ShowHideCountdownTimer As String = "" Implements iTTTPAWSettings.ShortcutKey_ShowHideCountdownTimer
    Public Property ShortcutKey_PlayPauseCountdownTimer As String = "" Implements iTTTPAWSettings.ShortcutKey_PlayPauseCountdownTimer
    Public Property ShortcutKey_ShowHideResponseGrid As String = "" Implements iTTTPAWSettings.ShortcutKey_ShowHideResponseGrid
    Public Property ShortcutKey_ShowHideConnectionInfo As String = "" Implements iTTTPAWSettings.ShortcutKey_ShowHideConnectionInfo
    Public Property ShortcutKey_ShowHideChart As String = "" Implements iTTTPAWSettings.ShortcutKey_ShowHideChart
    Public Property ShortcutKey_ShowHidePresentationWindow As String = "" Implements iTTTPAWSettings.ShortcutKey_ShowHidePresentationWindow
    Public Property ShortcutKey_ShowHideShowbar As String = "" Implements iTTTPAWSettings.ShortcutKey_ShowHideShowbar
    Public Property ShortcutKey_StartStopPolling As String = "" Implements iTTTPAWSettings.ShortcutKey_StartStopPolling
    Public Property ShortcutKey_ToggleResponses As String = "" Implements iTTTPAWSettings.ShortcutKey_ToggleResponses
    Public Property ShortcutKey_ToggleAttendance As String = "" Implements iTTTPAWSettings.shortcutKey_ToggleAttendance
    ''' <summary>
    ''' Left empty, so a request from the bar to show settings has no effect during a test.
    ''' </summary>
    Public Sub DisplaySettings() Implements iTTTPAWSettings.DisplaySettings
    End Sub

    Public Property AttendanceFontSize As Integer = 12 Implements TTUserControls.iTTUserControlSettings.AttendanceFontSize
    Public Property RegistrationParticipantsPerPage As Integer = 10 Implements TTUserControls.iTTUserControlSettings.RegistrationParticipantsPerPage
    Public Property RecipientColumnWidth As Integer = 150 Implements TTMessaging.iTTMessageSettings.RecipientColumnWidth
    Public Property ZoomLevel As Double = 1 Implements TTMessaging.iTTMessageSettings.ZoomLevel
    Public Property ShowParticipantEvents As Boolean Implements TTMessaging.iTTMessageSettings.ShowParticipantEvents
    ''' <summary>
    ''' One empty method serves all three interfaces. Forms keep their default placement, and
    ''' nothing about them is stored between tests.
    ''' </summary>
    Public Sub SaveFormLocation(oForm As Form) Implements iTTTPAWSettings.SaveFormLocation, TTUserControls.iTTUserControlSettings.SaveFormLocation, TTMessaging.iTTMessageSettings.SaveFormLocation
    End Sub
    Public Sub LoadFormLocation(oForm As Form) Implements iTTTPAWSettings.LoadFormLocation, TTUserControls.iTTUserControlSettings.LoadFormLocation, TTMessaging.iTTMessageSettings.LoadFormLocation
    End Sub
End Class

''' <summary>One response source for the run (001 allows one per process) with a stand-in receiver plugged in, an instructor signed in with 30 seats, and a portable repository.</summary>
Public Class BarFixture
    Implements IDisposable
    ''' <summary>
    ''' Created in the constructor after the receiver is plugged, so its device scan can find the
    ''' receiver.
    ''' </summary>
    Public ReadOnly Source As TTResponseSource
    Public ReadOnly Receiver As StandInReceiver
    ''' <summary>
    ''' Built at field initialisation, before the constructor body runs, because the constructor
    ''' needs its Url and LegacyUrl.
    ''' </summary>
    Public ReadOnly Accounts As New AccountServer.AccountServer()

    ''' <summary>
    ''' Order matters. The repository starts empty, the account server holds one licensed user, and
    ''' the session library signs in as that user. The receiver is plugged before the response
    ''' source exists, and the constructor then waits for the receiver to start listening.
    ''' </summary>
    Public Sub New()
        Repository.SetRelativePaths()
        ' Deleted before Initialize, so every test run begins with an empty master directory.
        TTDirectory.DeleteIfExists(Repository.MasterDirectory)
        Repository.Initialize()
        ' The user's Token is the same value the sign-in cookie carries below. The two key sets
        ' get separate fresh GUIDs from NewKeySet.
        Dim user As New AccountServer.AccountServer.User With {.id = Guid.NewGuid().ToString(), .email = "ada@example.com",
            .firstName = "Ada", .lastName = "Lovelace", .state = "US-NY", .country = "US", .role = "instructor", .Token = "token-ada",
            .OriginalKeySet = NewKeySet(), .DefaultKeySet = NewKeySet()}
        ' Thirty seats, with an expiry one year after the fixture is built, so the licence is
        ' current whenever the suite runs.
        user.licenses.Add(New AccountServer.AccountServer.License With {.product = UserAccount.LicenseProduct, .type = UserAccount.LicenseType,
            .id = "lic-1", .seats = 30, .expirationDate = Date.Now.AddYears(1)})
        Accounts.Users.Add(user)
        ' Terminate runs before Initialize, so the library is initialised from a terminated state
        ' each time a fixture is built.
        VelviTra.LorviLor.Terminate()
        ' A trailing slash is appended to the account server's base Url; the legacy Url is passed
        ' unchanged.
        VelviTra.LorviLor.Initialize(Accounts.Url & "/", Accounts.LegacyUrl, "tests", Nothing)
        ' The A_T1 cookie carries "token-ada", the Token given to the user added above.
        VelviTra.LorviLor.LoginWithCookie(New List(Of Net.Cookie) From {New Net.Cookie("A_T1", "token-ada"), New Net.Cookie("I_T1", "ident")})
        ' Plugged before TTResponseSource.Create, so the device scan that follows creation has a
        ' receiver to find.
        Receiver = StandInReceiver.Plug("RCV023")
        ' This BarSettings instance belongs to the source only. Each test passes its own Settings
        ' to TPAWShowBar.Show.
        Source = TTResponseSource.Create("", New BarSettings(), New InlineSync(), Nothing)
        Source.ListeningToMessages = True
        ' The first device scan runs 3 s after creation; then the receiver listens.
        Dim until = Date.Now.AddSeconds(15)
        While Not Receiver.Polling AndAlso Date.Now < until
            Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>
    ''' Three fresh GUIDs on every call, so the user's original and default key sets never share
    ''' values.
    ''' </summary>
    Private Shared Function NewKeySet() As AccountServer.AccountServer.KeySet
        Return New AccountServer.AccountServer.KeySet With {.id = Guid.NewGuid(), .key = Guid.NewGuid(), .vector = Guid.NewGuid()}
    End Function

    ''' <summary>
    ''' The account server is disposed first, then the response source, then the receiver is
    ''' unplugged.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Accounts.Dispose()
        Source.Dispose()
        Receiver.Unplug()
    End Sub
End Class

''' <summary>
''' xUnit builds one BarFixture for all test classes marked Collection("bar") and disposes it after
''' the last of them. The assembly attribute makes those tests run one at a time.
''' </summary>
<CollectionDefinition("bar")>
Public Class BarCollection
    Implements ICollectionFixture(Of BarFixture)
End Class

''' <summary>Starts the bar as the main program's Anywhere tile does and works it, a step at a time, while it runs.</summary>
Public MustInherit Class BarTestBase
    ''' <summary>
    ''' Shared by every test in the collection: the same source, receiver and signed-in account.
    ''' </summary>
    Protected ReadOnly Fx As BarFixture
    ''' <summary>
    ''' xUnit creates a new test-class instance per test, so each test gets fresh settings and
    ''' changes never carry over.
    ''' </summary>
    Protected ReadOnly Settings As New BarSettings

    Protected Sub New(fx As BarFixture)
        Me.Fx = fx
        ' Runs before every test, for the same per-test-instance reason.
        Recovery.DeleteRecoveryFiles()
    End Sub

    ''' <summary>
    ''' Cond is checked on each driver tick; Act runs at most once, on the first tick where Cond and
    ''' the driver's own gates all hold.
    ''' </summary>
    Protected Class [Step]
        Public Cond As Func(Of Boolean)
        Public Act As Action
    End Class

    ''' <summary>A step of the user's work: once cond holds, act runs (once).</summary>
    Protected Shared Function Once(cond As Func(Of Boolean), act As Action) As [Step]
        Return New [Step] With {.Cond = cond, .Act = act}
    End Function

    ''' <summary>
    ''' The condition is always true, so the step runs as soon as the driver lets the next step go.
    ''' </summary>
    Protected Shared Function [Do](act As Action) As [Step]
        Return Once(Function() True, act)
    End Function

    ''' <summary>
    ''' Returns the first visible open form of type T, or Nothing. Hidden instances of T are
    ''' skipped.
    ''' </summary>
    Protected Shared Function Visible(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>
    ''' True once the bar's Load has run to its end, where it sets the poll button's tip. Load pumps messages
    ''' (ToggleShowbarInformation calls DoEvents) while the bar is already visible, so this timer can tick inside it.
    ''' </summary>
    Private Shared Function Loaded() As Boolean
        ' Bar must not be Nothing here. RunBar checks AnywhereObject and Bar before it calls this.
        Return Bar.ToolTip1.GetToolTip(Bar.btnPoll) <> ""
    End Function

    ''' <summary>
    ''' Read from AnywhereObject.MainForm on every access, so it follows whichever bar is current.
    ''' Callers check AnywhereObject for Nothing first.
    ''' </summary>
    Protected Shared ReadOnly Property Bar As frmMainAnyWhere
        Get
            Return AnywhereObject.MainForm
        End Get
    End Property

    ''' <summary>True while a file open or save dialog waits for the user.</summary>
    Protected Shared Function FileDialogShown() As Boolean
        ' A dialog is found by its runtime type name "DialogForm", and it must be both modal and
        ' visible.
        Return Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Modal AndAlso f.Visible AndAlso f.GetType().Name = "DialogForm")
    End Function

    ''' <summary>Answers the file dialog as the user does: types the file's name and confirms (Save or Open).</summary>
    Protected Shared Sub ChooseFile(file As String)
        ' First throws InvalidOperationException when no such dialog is open, so call this only
        ' from a step whose condition is FileDialogShown().
        Dim dialog = Application.OpenForms.Cast(Of Form)().First(Function(f) f.Modal AndAlso f.Visible AndAlso f.GetType().Name = "DialogForm")
        ' Only the editable (DropDown-style) combo takes the name. DropDownList-style combos in
        ' the same dialog are skipped.
        dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
        ' Matching the caption "Save" or "Open" lets one helper answer both kinds of dialog. It
        ' depends on those exact English captions.
        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    ''' <summary>A key press on a response device, through the stand-in receiver.</summary>
    Protected Function Press(deviceId As String, key As String) As Boolean
        ' Returns whatever Send reports, as a Response report from the given device id carrying
        ' the key.
        Return Fx.Receiver.Send(LorvoniaHID.HIDData.Response, deviceId, key)
    End Function

    ''' <summary>
    ''' Runs TPAWShowBar.Show (list, course) and the steps from a timer while it runs, in order, each once its
    ''' condition holds. After the last step the bar is closed (an unsaved-session prompt is answered Don't Save);
    ''' whatever is still open after 30 s is closed. A failing step closes the bar and its error is thrown here.
    ''' </summary>
    Protected Sub RunBar(questionListFile As String, course As TTCourseInfo, ParamArray steps As [Step]())
        ' The caller's steps are copied, and a final step that presses Close is appended, so every
        ' run ends with the bar closing even when no test step closes it.
        Dim all As New List(Of [Step])(steps)
        all.Add([Do](Sub() Bar.btnClose.PerformClick()))
        ' Only the first exception from any step is kept; later ones are dropped.
        Dim failure As Exception = Nothing
        Dim started = Date.Now
        ' The index of the next step to dispatch. It moves forward when a step starts, not when
        ' the step finishes.
        Dim index As Integer = 0
        Dim stopping As Boolean = False
        ' Counts step actions that have started and not yet returned, including any that are
        ' blocked inside a dialog they opened.
        Dim busy As Integer = 0
        ' A WinForms timer ticks on the UI thread, and only while a message loop runs: the bar's,
        ' a modal dialog's, or a DoEvents call.
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tm.Tick,
            Sub()
                ' First branch: an unsaved-session prompt gets Don't Save only after all steps are
                ' dispatched or a step has failed. Before that, the prompt is left for a step to
                ' answer.
                Dim unsaved = Visible(Of TTUserControls.frmUnsavedSession)()
                If unsaved IsNot Nothing AndAlso (index = all.Count OrElse failure IsNot Nothing) Then
                    CType(unsaved.Controls("btnDontSave"), CYVIRO.TTButton).PerformClick()
                ElseIf Not stopping AndAlso ((Date.Now - started).TotalSeconds > 30 OrElse (failure IsNot Nothing AndAlso index < all.Count)) Then
                    ' Setting index to the end blocks all further steps and lets the first branch
                    ' answer any unsaved-session prompt.
                    index = all.Count
                    stopping = True
                    ' ToList takes a snapshot, because closing a form removes it from OpenForms
                    ' during the loop.
                    For Each open In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                        open.Close()
                    Next
                    ' Closed from a timer of its own, so this one keeps ticking to answer the unsaved-session prompt.
                    Dim closer As New System.Windows.Forms.Timer With {.Interval = 1}
                    AddHandler closer.Tick, Sub()
                                                ' Stopped on its first tick, so the close is
                                                ' attempted only once. The recheck covers a bar that
                                                ' has already closed.
                                                closer.Stop()
                                                If AnywhereObject IsNot Nothing AndAlso Bar IsNot Nothing Then Bar.Close()
                                            End Sub
                    closer.Start()
                ElseIf (busy = 0 OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Modal AndAlso f.Visible)) AndAlso index < all.Count AndAlso AnywhereObject IsNot Nothing AndAlso Bar IsNot Nothing AndAlso Bar.Visible AndAlso Loaded() AndAlso all(index).Cond() Then
                    ' The action runs from a timer of its own, so this one keeps ticking inside the dialogs it opens.
                    Dim act As Action = all(index).Act
                    ' Advanced before the action runs, so a tick that fires while the action pumps
                    ' messages cannot dispatch the same step again.
                    index += 1
                    ' A step runs only after the one before has returned (the bar pumps messages while it works),
                    ' or while the dialog that step opened waits for the user.
                    busy += 1
                    ' One timer per step, stopped on its first tick, so each action runs exactly
                    ' once.
                    Dim one As New System.Windows.Forms.Timer With {.Interval = 1}
                    AddHandler one.Tick, Sub()
                                             one.Stop()
                                             Try
                                                 act()
                                             Catch ex As Exception
                                                 ' The exception is recorded instead of thrown, so
                                                 ' the UI loop keeps running and the second branch
                                                 ' can close the bar on the next tick.
                                                 If failure Is Nothing Then failure = ex
                                             End Try
                                             ' Decremented on both success and failure, so a
                                             ' failed step never blocks the gate in the third
                                             ' branch.
                                             busy -= 1
                                         End Sub
                    one.Start()
                End If
            End Sub
        ' Started before Show, because Show does not return until the bar closes, and this timer
        ' drives that close.
        tm.Start()
        Try
            TPAWShowBar.Show(questionListFile, course, Settings, Fx.Source)
        Finally
            ' The timer is stopped even if Show throws, so it cannot tick into a later test.
            tm.Stop()
        End Try
        ' The step's exception is kept as InnerException, so its stack trace survives in the test
        ' report.
        If failure IsNot Nothing Then Throw New Exception("A step failed: " & failure.Message, failure)
    End Sub

End Class

''' <summary>Files and courses a test polls from, made as the main program makes them.</summary>
Public Module Made

    ''' <summary>A .tpqx question list in the repository: one multiple-choice question per text, with answers A, B and C.</summary>
    Public Function QuestionListFile(name As String, ParamArray questions() As String) As String
        ' A session of type QuestionList, holding one question per text, in the order given. With
        ' no texts, an empty list is saved.
        Dim oList As New TTSession(TTSessionType.QuestionList)
        For Each sText In questions
            ' CType throws InvalidCastException if AddQuestion returns something other than a
            ' MultiChoiceQuestion.
            Dim q = CType(oList.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
            q.Text = sText
            For Each a In {"A", "B", "C"}
                q.AddAnswer(a)
            Next
        Next
        ' ".tpqx" is appended to name, and the file goes in the repository's question-list
        ' directory.
        Dim file As String = Path.Combine(Repository.QuestionListDirectory, name & ".tpqx")
        ' The test fails right here if the repository reports the save failed.
        Assert.True(Repository.SaveQuestionListFile(oList, file))
        Return file
    End Function

    ''' <summary>A repository course whose participants (first names) hold the devices 1A0001, 1A0002 ...</summary>
    Public Function Course(ParamArray names() As String) As TTCourseInfo
        ' The list is always named "Biology", and its only header is "firstname".
        Dim list As New TTParticipantList With {.Name = "Biology"}
        list.AddHeader("firstname")
        For i As Integer = 0 To names.Length - 1
            Dim p = list.AddParticipant()
            ' Participant ids run p1, p2 and so on; names(0) gets p1.
            p.ID = "p" & (i + 1)
            p.FirstName = names(i)
            ' Device ids are "1A000" plus the position: names(1) gets 1A0002. A tenth name would
            ' get 1A00010, which is seven characters long.
            p.Register("1A000" & (i + 1))
        Next
        ' False is passed through to CreateCourse unchanged. Only the created course's Info
        ' reaches the caller.
        Return Repository.CreateCourse(list, False).Info
    End Function

End Module
