' Connects the application to the response-device layer and to the session repository through
' module-level event handlers. Initialize creates the TTResponseSource and takes its channel
' manager and remote-poll host from it. Because all three fields are WithEvents, assigning them
' attaches the Handles subs below, and Terminate disposes the source. SetRepositoryHandlers wires
' the repository's shared progress, message and duplicate events to the progress form, the message
' box and the main form. Device changes switch RCAW session management on or off, and the
' EnableRCAW and DisableRCAW handlers share m_bRCAWSessionMgt so stored RCAW sessions are imported
' once per switch-on.
Imports System.Collections.Generic
Imports Lorvonia.TTResponseSources
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTCore.TTImport
Imports Turning.TTUtils

Module ResponseDevices
    Friend WithEvents m_oResponseSource As TTResponseSource
    Friend WithEvents m_oChannelManager As TTChannelManager
    Friend WithEvents m_oRemotePollHost As RemotePoll

    ''' <summary>
    ''' AddHandler on shared events adds one more subscription on every call, so running this twice
    ''' makes each handler run twice per event.
    ''' </summary>
    Public Sub SetRepositoryHandlers()
        'Set up with the repository
        AddHandler Turning.Repository.Repository.StartProgress, AddressOf Repository_StartProgress
        AddHandler Turning.Repository.Repository.UpdateProgress, AddressOf Repository_UpdateProgress
        AddHandler Turning.Repository.Repository.StopProgress, AddressOf Repository_StopProgress
        AddHandler Turning.Repository.Repository.DisplayMessage, AddressOf Repository_DisplayMessage
        AddHandler Turning.Repository.Repository.RemovedDuplicates, AddressOf HandleRemovedDuplicates
        ' Duplicates removed by the repository and by the TPZ import both go to the same handler.
        AddHandler TTImportTPZ.RemovedDuplicates, AddressOf HandleRemovedDuplicates
    End Sub

    Public Sub Initialize()
        ' Must run before Terminate, ReadDevices or any handler here that uses m_oResponseSource.
        m_oResponseSource = TTResponseSource.Create("", g_oSettings, g_frmMainNew, Nothing)

        'These reduce flicker on the Attendance screen 
        m_oResponseSource.AcceptUserData = False
        m_oChannelManager = m_oResponseSource.ChannelManager
        m_oRemotePollHost = m_oResponseSource.RemotePoll
    End Sub

    Public Sub Terminate()
        m_oResponseSource.Dispose()
    End Sub

    Private Sub Repository_DisplayMessage(ByVal Message As String, ByVal Style As MsgBoxStyle, ByVal Title As String, ByRef Result As MsgBoxResult)
        Dim res As DialogResult = CYVIRO.TTMsgBox.ShowForm(Message, Style, Title, Nothing, "OK")
        ' The cast keeps the numeric value, and DialogResult and MsgBoxResult use the same numbers
        ' for the standard buttons, so the repository receives the button that was clicked.
        Result = CType(res, MsgBoxResult)
    End Sub

    Friend Sub HandleRemovedDuplicates(Removed As SortedList(Of String, List(Of TTParticipant)))
        ' Invoke runs the display delegate on the main form's UI thread and waits for it to
        ' finish, whichever thread raised the event.
        g_frmMainNew.Invoke(frmDuplicatesRemoved._delegateDisplay, {Removed})
    End Sub

    Private Sub Repository_StartProgress(ByVal [Message] As String, ByVal UseDelay As Boolean, ByVal UseKillTimer As Boolean, ByRef Lock As Integer)
        Dim frmProgress As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm
        ' The lock number from the progress form goes back to the repository through the ByRef
        ' parameter; Repository_StopProgress takes such a number to end a progress display.
        Lock = frmProgress.StartProgress(Message, UseDelay, UseKillTimer)
    End Sub

    Private Sub Repository_UpdateProgress(ByVal [Message] As String)
        Dim frmProgress As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm
        frmProgress.UpdateProgressText(Message)
    End Sub

    Private Sub Repository_StopProgress(ByVal Lock As Integer)
        Dim frmProgress As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm
        frmProgress.StopProgress(Lock)
    End Sub

    Private Sub m_oChannelManager_DevicesChanged() Handles m_oChannelManager.DevicesChanged

        Try

            ' Session management is on only when exactly one RCAW unit is attached; with none, or
            ' with two, DisableRCAWSessionMgt runs.
            If m_oChannelManager.RCAWCount = 1 Then
                m_oResponseSource.EnableRCAWSessionMgt()
            Else
                m_oResponseSource.DisableRCAWSessionMgt()
            End If

            ' The analytics receiver list is cleared and rebuilt from the RF receivers and then
            ' the IR receivers, so it matches the devices currently reported.
            Analytics.ClearReceivers()
            For Each Receiver As TPReceiverInfo In m_oChannelManager.RFReceivers
                Analytics.AddReceiver(Receiver.SerialNumber, Receiver.Type, Receiver.IsFTDI, Receiver.Version)
            Next
            For Each Receiver As TPReceiverInfo In m_oChannelManager.IRReceivers
                Analytics.AddReceiver(Receiver.SerialNumber, Receiver.Type, Receiver.IsFTDI, Receiver.Version)
            Next
        Catch ex As Exception
            ' Any failure while switching or rebuilding the list leaves session management off.
            m_oResponseSource.DisableRCAWSessionMgt()
        End Try

    End Sub

    ''' <summary>
    ''' Every device refresh raises EnableRCAW again while the unit stays attached (the import
    ''' itself asks for one), so its stored sessions are read once each time session management
    ''' turns on.
    ''' </summary>
    Private m_bRCAWSessionMgt As Boolean

    Private Sub m_oResponseSource_EnableRCAW() Handles m_oResponseSource.EnableRCAW
        ' The flag is set before the import, so an EnableRCAW raised again during
        ' ImportRCAWSessions returns here at once.
        If m_bRCAWSessionMgt Then Return
        m_bRCAWSessionMgt = True
        Dim oSessions As List(Of TTSession) = m_oResponseSource.ImportRCAWSessions()
        ' With no sessions the flag stays set, so nothing is imported again until DisableRCAW
        ' clears it, and no refresh or message happens.
        If oSessions.Count = 0 Then Return
        ' Saved and filed as a recovered polling session is: the repository picks the course.
        For Each oSession As TTSession In oSessions
            oSession.FileName = TTDirectory.FreeFileName(Repository.SessionDirectory & oSession.Name & ".tpzx")
            ' UpdateSession runs only when SaveSessionFile returns True, so a session whose save
            ' fails is not registered with the repository.
            If Repository.SaveSessionFile(oSession, Nothing, oSession.FileName) Then Repository.UpdateSession(oSession, Nothing)
        Next
        g_frmMainNew.RefreshCourseView()
        ' The count shown includes every imported session, even any whose save failed; three
        ' sessions show as "3".
        CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.RCAW_XSessionsDetected, CStr(oSessions.Count)), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
    End Sub

    Private Sub m_oResponseSource_DisableRCAW() Handles m_oResponseSource.DisableRCAW
        m_bRCAWSessionMgt = False
    End Sub

    Public Sub ReadDevices()
        ' Only flags that device work needs updating; the response source does the reading itself.
        m_oResponseSource.WorkNeedsUpdated = True
    End Sub

    ''' <summary>
    ''' Bound to NewUserData; the user details are ignored and only the running ResponseWare
    ''' connection total is copied to analytics.
    ''' </summary>
    Private Sub m_oResponseSource_ConnectionRequest(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String, ByVal Email As String) Handles m_oResponseSource.NewUserData
        Analytics.ResponseWareConnections = m_oResponseSource.RWWTotalConnections
    End Sub

    Private Sub m_oResponseSource_ErrorMessage(ErrorCode As TTResponseSourceCodes, Data As String, ByRef response As String) Handles m_oResponseSource.ErrorMessage
        ' Only a ResponseWare host disconnect and code 2001 are acted on; other codes and data are
        ' ignored, and response is never set.
        Select Case ErrorCode
            Case TTResponseSourceCodes.ERROR_RWW

                Select Case Data
                    Case "RWHOSTDISCONNECT"

                        ' The ResponseWare form is reopened with the repository's FIPS setting.
                        m_oResponseSource.ShowResponseWareForm(Turning.Repository.Repository.FIPSEnabled)

                End Select

            Case 2001
                ' Data is inserted into the localized not-licensed warning.
                CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.NotLicensedWarning, Data), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End Select
    End Sub

    Private Sub m_oResponseSource_NewPresentationData(ByRef Source As String, ByRef DeviceID As String, ByRef PresentationData As String) Handles m_oResponseSource.NewPresentationData
        Dim PresentationString As String = PresentationData.ToLower
        Dim KeyField As String = g_oSettings.PresentationCardPairedDeviceId
        Dim KeyString As New ArrayList
        KeyString.AddRange(New String() {"2", "4", "6", "7", "8", "9", ":"})
        ' Only data equal to one of these seven values after lowercasing goes on; "4" passes,
        ' while "44" or "4 " exits.
        If KeyString.Contains(PresentationString) = False Then
            Exit Sub
        End If
        ' Pairing happens only while the pairing form is open and not disposed; otherwise the data
        ' is dropped.
        If (Common.m_ofrmPresenterCardPair IsNot Nothing AndAlso Common.m_ofrmPresenterCardPair.IsDisposed = False) Then
            Common.m_ofrmPresenterCardPair.PairNewPresenterCard(DeviceID)
        End If
    End Sub

    Private Sub m_oRemotePollHost_OnDataIn(e As RemotePoll.DataInEventArgs) Handles m_oRemotePollHost.OnDataIn
        ' Any incoming remote-poll data marks the current polling session as having used remote
        ' poll; nothing here resets it.
        Analytics.PollingSession.usedRemotePoll = True
    End Sub

    Private Sub m_oResponseSource_RWWRemotePollUsed(ByVal Value As Boolean) Handles m_oResponseSource.RWWRemotePollUsed
        ' Mirrors the source's flag into analytics, so the value can turn off as well as on.
        Analytics.UsingRWWRemotePoll = Value
    End Sub
End Module
