' Binds keyboard shortcuts to the showbar's actions. Initialize takes the shared TTKeystrokes
' registry, clears it, and calls SetupShortcuts. SetupShortcuts builds one TPKeyShortCuts per
' action, using keys from g_oSettings or fixed keys, and registers each one. Presses reach the
' matching handler in one of two ways: a Handles clause on the WithEvents field, or, for the data
' slicing keys, AddHandler to a single shared method. Most handlers delegate to ControlModule,
' which sends presenter commands or toggles forms. m_oKeyStrokes must be assigned by Initialize
' before SetupShortcuts or Dispose runs.
Imports Turning
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports Turning.AccessibilityAPI
Friend Module TPShortcutKeys
    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new instance in SetupShortcuts moves the
    ''' Handles-clause handlers below onto that instance with no explicit wiring.
    ''' </summary>
    Public WithEvents m_oRepollSlide As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleCountdown As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleConnectionInfo As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleChart As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oTogglePresentation As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleResponses As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oCountdownPlayPause As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oShowHideShowbar As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleResponseGrid As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleNonResponseGrid As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleAttendance As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oTabKey As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSNone As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer1 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer2 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer3 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer4 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer5 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer6 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer7 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer8 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer9 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer10 As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSGroup As Repository.TTKeystrokes.TPKeyShortCuts

    ''' <summary>
    ''' Shared registry taken from TTKeystrokes.Keystrokes in Initialize. SetupShortcuts and Dispose
    ''' both call Clear on it, so either one fails with a NullReferenceException if Initialize has
    ''' not run.
    ''' </summary>
    Public m_oKeyStrokes As Turning.Repository.TTKeystrokes
    Public WithEvents showbarKey As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents powerPointKey As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents statusKey As Repository.TTKeystrokes.TPKeyShortCuts


    ''' <summary>
    ''' Clears the registry and then rebuilds every shortcut from the current g_oSettings values, so
    ''' a later call picks up keys that were reconfigured. Each call creates fresh objects, and the
    ''' AddHandler wiring is attached to those new instances.
    ''' </summary>
    Public Sub SetupShortcuts()
        m_oKeyStrokes.Clear()

        'Shortcut for slide control window
        'Toggle presentation countdown timer.
        m_oCountdownPlayPause = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_PlayPauseCountdownTimer)
        m_oKeyStrokes.AddShortCut(m_oCountdownPlayPause)

        m_oShowHideShowbar = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideShowbar)
        m_oKeyStrokes.AddShortCut(m_oShowHideShowbar)

        'Toggle response grid.
        m_oToggleResponseGrid = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideResponseGrid)
        m_oKeyStrokes.AddShortCut(m_oToggleResponseGrid)

        'Shortcut for RepollSlide
        m_oRepollSlide = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_RepollSlide)
        m_oKeyStrokes.AddShortCut(m_oRepollSlide)

        m_oToggleResponses = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ToggleResponses)
        m_oKeyStrokes.AddShortCut(m_oToggleResponses)

        m_oToggleCountdown = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideCountdownTimer)
        m_oKeyStrokes.AddShortCut(m_oToggleCountdown)

        m_oToggleConnectionInfo = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideConnectionInfo)
        m_oKeyStrokes.AddShortCut(m_oToggleConnectionInfo)

        m_oToggleChart = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideConnectionInfo)
        m_oKeyStrokes.AddShortCut(m_oToggleChart)

        m_oTogglePresentation = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHidePresentationWindow)
        m_oKeyStrokes.AddShortCut(m_oTogglePresentation)

        'Shortcut for toggle Attendance
        m_oToggleAttendance = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ToggleAttendance)
        m_oKeyStrokes.AddShortCut(m_oToggleAttendance)

        'Shortcut for slide control window that might not be usable from PowerPoint
        m_oTabKey = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.Tab, False, False, False)
        m_oKeyStrokes.AddShortCut(m_oTabKey)

        'DataSlicing
        m_oDSNone = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.N, False, False, False)
        AddHandler m_oDSNone.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSNone)

        m_oDSGroup = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.G, False, False, False)
        AddHandler m_oDSGroup.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSGroup)

        m_oDSAnswer1 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D1, False, False, False)
        AddHandler m_oDSAnswer1.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer1)

        m_oDSAnswer2 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D2, False, False, False)
        AddHandler m_oDSAnswer2.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer2)

        m_oDSAnswer3 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D3, False, False, False)
        AddHandler m_oDSAnswer3.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer3)

        m_oDSAnswer4 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D4, False, False, False)
        AddHandler m_oDSAnswer4.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer4)

        m_oDSAnswer5 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D5, False, False, False)
        AddHandler m_oDSAnswer5.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer5)

        m_oDSAnswer6 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D6, False, False, False)
        AddHandler m_oDSAnswer6.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer6)

        m_oDSAnswer7 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D7, False, False, False)
        AddHandler m_oDSAnswer7.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer7)

        m_oDSAnswer8 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D8, False, False, False)
        AddHandler m_oDSAnswer8.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer8)

        m_oDSAnswer9 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D9, False, False, False)
        AddHandler m_oDSAnswer9.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer9)

        ' The tenth answer uses the zero key. DataSlicingHandler therefore passes "D0" for it, not
        ' "D10".
        m_oDSAnswer10 = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.D0, False, False, False)
        AddHandler m_oDSAnswer10.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer10)

        'Shortcuts for screen reader
        showbarKey = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.T, True, True, False)
        m_oKeyStrokes.AddShortCut(showbarKey)

        powerPointKey = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.P, True, True, False)
        m_oKeyStrokes.AddShortCut(powerPointKey)

        statusKey = New Repository.TTKeystrokes.TPKeyShortCuts(Keys.S, True, True, False)
        m_oKeyStrokes.AddShortCut(statusKey)

    End Sub

    Private Sub DataSlicingHandler(Sender As Repository.TTKeystrokes.TPKeyShortCuts)
        ' Forwards the enum name of the key rather than a character. For example, Keys.D3 arrives
        ' as "D3" and Keys.N as "N", and frmDataSlicingBar.Keystoke interprets that string.
        frmDataSlicingBar.Keystoke(Sender.Key.ToString)
    End Sub

    ''' <summary>
    ''' Entry point: fetches the shared registry and then builds the shortcuts. SetupShortcuts
    ''' clears the registry again itself, so the order here is harmless.
    ''' </summary>
    Public Sub Initialize()
        m_oKeyStrokes = Turning.Repository.TTKeystrokes.Keystrokes
        m_oKeyStrokes.Clear()
        SetupShortcuts()

    End Sub
    ''' <summary>
    ''' Clears the registry and then calls Remove on the play/pause and response grid shortcut
    ''' objects.
    ''' </summary>
    Public Sub Dispose()
        m_oKeyStrokes.Clear()

        m_oToggleResponseGrid.Remove()
        m_oCountdownPlayPause.Remove()
    End Sub

#Region " Key Strokes (All shortcuts start here) "

    ''' <summary>
    ''' Starts or pauses the countdown through ControlModule, whatever the polling state.
    ''' </summary>
    Private Sub m_oCountdownPlayPause_ShortCutPressed() Handles m_oCountdownPlayPause.ShortCutPressed
        ControlModule.ToggleTimer()
    End Sub

    'Toggle Non voting grid
    Private Sub m_oToggleNonResponseGrid_ShortCutPressed() Handles m_oToggleNonResponseGrid.ShortCutPressed
        ' Acts only while g_oResponseSource reports polling; otherwise the key press is ignored.
        If g_oResponseSource.IsPolling = True Then
            ResponseGrids.ToggleResponseGrid(TTQuestion.TTResponseGrid.NONRESPONSE)
        End If

    End Sub

    'Toggle Response grid respository
    Private Sub m_oToggleResponseGrid_ShortCutPressed() Handles m_oToggleResponseGrid.ShortCutPressed
        If g_oResponseSource.IsPolling = True Then
            ' Records whether the main form had focus before the grid toggles. If it did, focus is
            ' handed back afterwards so the shortcuts keep working from the showbar.
            Dim bFormFocused As Boolean = ControlModule.m_ofrmMain.Focused
            ResponseGrids.ToggleResponseGrid(TTQuestion.TTResponseGrid.TABLE)
            If bFormFocused Then ControlModule.m_ofrmMain.Focus()
        End If


    End Sub

    'The tab key can active the tool that we are demoing.
    Private Sub m_oTabKey_ShortCutPressed() Handles m_oTabKey.ShortCutPressed
        ' Sends the "advanceleaderboard" command with an empty argument.
        ControlModule.SendPresenterWareCommand("advanceleaderboard", "")

    End Sub

    Private Sub m_oShowHideShowbar_ShortCutPressed() Handles m_oShowHideShowbar.ShortCutPressed
        ' The main form may not exist yet or may already be disposed, so the toggle runs only for
        ' a live form. It flips TryShow and does not call Show or Hide directly.
        If ControlModule.m_ofrmMain IsNot Nothing AndAlso Not ControlModule.m_ofrmMain.IsDisposed Then
            If ControlModule.m_ofrmMain.TryShow Then
                ControlModule.m_ofrmMain.TryShow = False
            Else
                ControlModule.m_ofrmMain.TryShow = True
            End If
        End If

    End Sub

    Private Sub m_oRepollSlide_ShortCutPressed() Handles m_oRepollSlide.ShortCutPressed
        ' Repolling is sent only when response devices are not polling. During an active poll the
        ' key does nothing.
        Dim bResponseDevicePolling As Boolean = ResponseDevices.IsPolling
        If bResponseDevicePolling = False Then
            ControlModule.SendPresenterCommand("REPOLL")
        End If

    End Sub

    Private Sub m_oToggleChart_ShortCutPressed() Handles m_oToggleChart.ShortCutPressed
    End Sub

    Private Sub m_oToggleConnectionInfo_ShortCutPressed() Handles m_oToggleConnectionInfo.ShortCutPressed
        ' Unlike the show/hide handler, this one assumes m_ofrmMain has been created.
        ControlModule.m_ofrmMain.ToggleConnectionInformation()
    End Sub

    Private Sub m_oToggleCountdown_ShortCutPressed() Handles m_oToggleCountdown.ShortCutPressed
        ' Follows the toolbar button's state: the timer is shown or hidden only when
        ' tsbCountdownTimer is enabled, so the shortcut cannot do what the button currently
        ' disallows.
        If ControlModule.m_ofrmMain.tsbCountdownTimer.Enabled Then
            ControlModule.ShowHideTimer()
        End If
    End Sub

    Private Sub m_oTogglePresentation_ShortCutPressed() Handles m_oTogglePresentation.ShortCutPressed
        ' Sends TOGGLEBLACKOUT to the presenter; the same key shows and hides.
        ControlModule.SendPresenterCommand("TOGGLEBLACKOUT")
    End Sub

    Private Sub m_oToggleResponses_ShortCutPressed() Handles m_oToggleResponses.ShortCutPressed
        ' Sends TOGGLECHARTVALUE to the presenter.
        ControlModule.SendPresenterCommand("TOGGLECHARTVALUE")
    End Sub

    ''' <summary>
    ''' This handler takes Sender while several above take no parameters. Visual Basic allows a
    ''' Handles method to omit the event's parameters.
    ''' </summary>
    Private Sub m_oToggleAttendance_ShortCutPressed(Sender As Repository.TTKeystrokes.TPKeyShortCuts) Handles m_oToggleAttendance.ShortCutPressed
        ControlModule.ToggleAttendance()
    End Sub
#End Region 'Key Strokes (All shortcuts start here)

#Region "Screenreader Keys Events"


    Private Sub showbarKey_ShortCutPressed(ByVal Sender As Repository.TTKeystrokes.TPKeyShortCuts) Handles showbarKey.ShortCutPressed
        ' Acts only when the showbar is visible. It brings the window to the foreground through
        ' its handle and then focuses the main tool strip, so keyboard and screen reader input
        ' lands on the toolbar.
        If ControlModule.m_ofrmMain.Visible = True Then
            WindowsAPI.SetForegroundWindow(ControlModule.m_ofrmMain.Handle)
            ControlModule.m_ofrmMain.tspToolStripMain.Focus()
        End If
    End Sub

    Private Sub powerPointKey_ShortCutPressed(ByVal Sender As Repository.TTKeystrokes.TPKeyShortCuts) Handles powerPointKey.ShortCutPressed
        ' Hands focus back to PowerPoint, the counterpart of showbarKey.
        WindowsAPI.FocusPowerPoint()
    End Sub

    Private Sub statusKey_ShortCutPressed(ByVal Sender As Repository.TTKeystrokes.TPKeyShortCuts) Handles statusKey.ShortCutPressed
        ' Has the screen reader announce the current status on demand.
        ScreenReader.ReadStatus()
    End Sub

#End Region 'Screenreader Keys Events

End Module
