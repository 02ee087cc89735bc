' Registers keyboard shortcuts and forwards each press over a named pipe as a DATA_SLICE message
' whose "Key" value is that shortcut's key string. Initialize takes the shared Keystrokes
' collection, clears it and calls SetupShortcuts. SetupShortcuts builds each TPKeyShortCuts from a
' settings value or a fixed key string and adds it to that collection. Most handlers are bound
' through WithEvents Handles clauses, while the data-slicing keys are bound with AddHandler to
' DataSlicingHandler. All of them end in Funnel. Dispose unhooks the keyboard and removes some
' shortcuts, so it assumes Initialize has already run.
Imports System.Windows.Forms
Imports Turning.Repository.TTKeystrokes
Imports Turning.TTNamedPipe

Module TPShortcutKeys
#Region "Declarations"

    ''' <summary>
    ''' Shared keystroke collection. It is Nothing until Initialize assigns it, so calling
    ''' SetupShortcuts or Dispose earlier throws a NullReferenceException.
    ''' </summary>
    Public m_oKeyStrokes As TTKeystrokes

#End Region 'Declarations

#Region "Internal Shortcuts"

    ''' <summary>
    ''' These are WithEvents fields, so assigning a new instance in SetupShortcuts moves the
    ''' matching Handles methods onto the new object without any explicit AddHandler.
    ''' </summary>
    Public WithEvents m_oRepollSlide As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleCountdown As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleConnectionInfo As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleChart As TTKeystrokes.TPKeyShortCuts

    Public WithEvents m_oTogglePresentation As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleResponses As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oCountdownPlayPause As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oShowHideShowbar As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleResponseGrid As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleNonResponseGrid As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleAttendance As TTKeystrokes.TPKeyShortCuts
    ''' <summary>
    ''' The data-slicing fields from here on (except m_oTabKey) have no Handles methods.
    ''' SetupShortcuts wires each one with AddHandler instead, so a single handler receives the
    ''' pressed shortcut as its sender.
    ''' </summary>
    Public WithEvents m_oDSNone As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer1 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer2 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer3 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer4 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer5 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer6 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer7 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer8 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer9 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSAnswer10 As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oDSGroup As TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oTabKey As TTKeystrokes.TPKeyShortCuts

    Public WithEvents m_oTPLog As TTKeystrokes.TPKeyShortCuts
    Public WithEvents showbarKey As TTKeystrokes.TPKeyShortCuts

    ''' <summary>
    ''' Rebuilds every shortcut. Clearing first stops shortcuts from an earlier call staying
    ''' registered next to the new ones, for example after the settings keys change.
    ''' </summary>
    Public Sub SetupShortcuts()

        'Clear all keystrokes before adding
        'new ones
        m_oKeyStrokes.Clear()

        ' Settings-driven keys are read only here, so a changed setting takes effect only on the
        ' next call to SetupShortcuts.
        m_oCountdownPlayPause = New TPKeyShortCuts(g_oSettings.ShortcutKey_PlayPauseCountdownTimer)
        m_oKeyStrokes.AddShortCut(m_oCountdownPlayPause)

        m_oShowHideShowbar = New TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideShowbar)
        m_oKeyStrokes.AddShortCut(m_oShowHideShowbar)

        m_oToggleResponseGrid = New TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideResponseGrid)
        m_oKeyStrokes.AddShortCut(m_oToggleResponseGrid)

        m_oRepollSlide = New TPKeyShortCuts(g_oSettings.ShortcutKey_RepollSlide)
        m_oKeyStrokes.AddShortCut(m_oRepollSlide)

        m_oToggleResponses = New TPKeyShortCuts(g_oSettings.ShortcutKey_ToggleResponses)
        m_oKeyStrokes.AddShortCut(m_oToggleResponses)

        m_oToggleCountdown = New TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideCountdownTimer)
        m_oKeyStrokes.AddShortCut(m_oToggleCountdown)

        m_oToggleConnectionInfo = New TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideConnectionInfo)
        m_oKeyStrokes.AddShortCut(m_oToggleConnectionInfo)

        m_oToggleChart = New TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideChart)
        m_oKeyStrokes.AddShortCut(m_oToggleChart)

        m_oTogglePresentation = New TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHidePresentationWindow)
        m_oKeyStrokes.AddShortCut(m_oTogglePresentation)

        m_oToggleAttendance = New TPKeyShortCuts(g_oSettings.ShortcutKey_ToggleAttendance)
        m_oKeyStrokes.AddShortCut(m_oToggleAttendance)

        ' Unlike the others, Tab is built from a Keys value plus three flags rather than from a
        ' key string. Its KeyString is still what Funnel sends.
        m_oTabKey = New TPKeyShortCuts(Keys.Tab, False, False, False)
        m_oKeyStrokes.AddShortCut(m_oTabKey)

        'None
        m_oDSNone = New TPKeyShortCuts("N")
        ' The handler is attached before the shortcut is added to the collection.
        AddHandler m_oDSNone.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSNone)

        'Group
        m_oDSGroup = New TPKeyShortCuts("G")
        AddHandler m_oDSGroup.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSGroup)

        'Answer 1
        m_oDSAnswer1 = New TPKeyShortCuts("1")
        AddHandler m_oDSAnswer1.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer1)

        'Answer 2
        m_oDSAnswer2 = New TPKeyShortCuts("2")
        AddHandler m_oDSAnswer2.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer2)

        'Answer 3
        m_oDSAnswer3 = New TPKeyShortCuts("3")
        AddHandler m_oDSAnswer3.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer3)

        'Answer 4
        m_oDSAnswer4 = New TPKeyShortCuts("4")
        AddHandler m_oDSAnswer4.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer4)

        'Answer 5
        m_oDSAnswer5 = New TPKeyShortCuts("5")
        AddHandler m_oDSAnswer5.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer5)

        'Answer 6
        m_oDSAnswer6 = New TPKeyShortCuts("6")
        AddHandler m_oDSAnswer6.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer6)

        'Answer 7
        m_oDSAnswer7 = New TPKeyShortCuts("7")
        AddHandler m_oDSAnswer7.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer7)

        'Answer 8
        m_oDSAnswer8 = New TPKeyShortCuts("8")
        AddHandler m_oDSAnswer8.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer8)

        'Answer 9
        m_oDSAnswer9 = New TPKeyShortCuts("9")
        AddHandler m_oDSAnswer9.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer9)

        'Answer 10
        m_oDSAnswer10 = New TPKeyShortCuts("0")
        AddHandler m_oDSAnswer10.ShortCutPressed, AddressOf DataSlicingHandler
        m_oKeyStrokes.AddShortCut(m_oDSAnswer10)

        ' This shortcut is registered, but its handler below sends no message.
        m_oTPLog = New TPKeyShortCuts("ALT+L")
        m_oKeyStrokes.AddShortCut(m_oTPLog)

        ' This fixed CTRL+ALT+T key exists alongside the settings-driven m_oShowHideShowbar. Each
        ' one forwards its own key string, so the receiver sees different Key values for the two.
        showbarKey = New TPKeyShortCuts("CTRL+ALT+T")
        m_oKeyStrokes.AddShortCut(showbarKey)

    End Sub

    ''' <summary>
    ''' Order matters: the collection must be assigned before SetupShortcuts uses it.
    ''' </summary>
    Public Sub Initialize()

        m_oKeyStrokes = Keystrokes
        m_oKeyStrokes.Clear()
        SetupShortcuts()

    End Sub

    ''' <summary>
    ''' The keyboard is unhooked first so that no press arrives while shortcuts are being removed.
    ''' Only m_oToggleNonResponseGrid is checked for Nothing, so the other two must already exist
    ''' from SetupShortcuts.
    ''' </summary>
    Public Sub Dispose()

        m_oKeyStrokes.UnhookKeyboard()
        If m_oToggleNonResponseGrid IsNot Nothing Then m_oToggleNonResponseGrid.Remove()
        m_oToggleResponseGrid.Remove()
        m_oCountdownPlayPause.Remove()

    End Sub

    ''' <summary>
    ''' One handler serves all twelve data-slicing keys (N, G, 1–9 and 0). The sender's KeyString is
    ''' the only thing that tells them apart.
    ''' </summary>
    Private Sub DataSlicingHandler(ByVal Sender As TPKeyShortCuts)

        Funnel(Sender.KeyString)

    End Sub

    ''' <summary>
    ''' Every shortcut goes through here and sends the same message type, so the receiving side must
    ''' decide the action from the "Key" value alone. This needs g_oPipeClient to be set up.
    ''' </summary>
    Private Sub Funnel(sKey As String)

        Dim oMessage As TTMessage
        oMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.DATA_SLICE)
        oMessage.Value("Key") = sKey
        g_oPipeClient.SendMessage(oMessage)

    End Sub

    ''' <summary>
    ''' Handlers without a sender read the key string from their own field, which holds the instance
    ''' raising the event.
    ''' </summary>
    Private Sub m_oCountdownPlayPause_ShortCutPressed() Handles m_oCountdownPlayPause.ShortCutPressed
        Funnel(m_oCountdownPlayPause.KeyString)
    End Sub

    Private Sub m_oToggleNonResponseGrid_ShortCutPressed() Handles m_oToggleNonResponseGrid.ShortCutPressed
        Funnel(m_oToggleNonResponseGrid.KeyString)
    End Sub

    Private Sub m_oToggleResponseGrid_ShortCutPressed() Handles m_oToggleResponseGrid.ShortCutPressed
        Funnel(m_oToggleResponseGrid.KeyString)
    End Sub

    Private Sub m_oTabKey_ShortCutPressed() Handles m_oTabKey.ShortCutPressed
        Funnel(m_oTabKey.KeyString)
    End Sub

    Private Sub m_oShowHideShowbar_ShortCutPressed() Handles m_oShowHideShowbar.ShortCutPressed
        Funnel(m_oShowHideShowbar.KeyString)
    End Sub

    Private Sub m_oRepollSlide_ShortCutPressed() Handles m_oRepollSlide.ShortCutPressed
        Funnel(m_oRepollSlide.KeyString)
    End Sub

    Private Sub m_oToggleChart_ShortCutPressed() Handles m_oToggleChart.ShortCutPressed
        Funnel(m_oToggleChart.KeyString)
    End Sub

    Private Sub m_oToggleConnectionInfo_ShortCutPressed() Handles m_oToggleConnectionInfo.ShortCutPressed
        Funnel(m_oToggleConnectionInfo.KeyString)
    End Sub

    Private Sub m_oToggleCountdown_ShortCutPressed() Handles m_oToggleCountdown.ShortCutPressed
        Funnel(m_oToggleCountdown.KeyString)
    End Sub

    Private Sub m_oTogglePresentation_ShortCutPressed() Handles m_oTogglePresentation.ShortCutPressed
        Funnel(m_oTogglePresentation.KeyString)
    End Sub

    Private Sub m_oToggleResponses_ShortCutPressed() Handles m_oToggleResponses.ShortCutPressed
        Funnel(m_oToggleResponses.KeyString)
    End Sub

    ''' <summary>
    ''' The sender is ignored, and no message is sent for ALT+L.
    ''' </summary>
    Private Sub m_oTPLog_ShortCutPressed(ByVal Sender As TPKeyShortCuts) Handles m_oTPLog.ShortCutPressed
    End Sub

    ''' <summary>
    ''' The sender and m_oToggleAttendance are the same object here, so reading the field gives the
    ''' same key string.
    ''' </summary>
    Private Sub m_oToggleAttendance_ShortCutPressed(ByVal Sender As TPKeyShortCuts) Handles m_oToggleAttendance.ShortCutPressed
        Funnel(m_oToggleAttendance.KeyString)
    End Sub

    Private Sub showbarKey_ShortCutPressed(ByVal Sender As TPKeyShortCuts) Handles showbarKey.ShortCutPressed
        Funnel(showbarKey.KeyString)
    End Sub

#End Region

End Module
