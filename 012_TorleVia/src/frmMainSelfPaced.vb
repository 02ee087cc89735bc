' Handles the lifecycle of a self-paced session on the main form: it detects unsaved work, saves
' the session to a file, resets session and screen state, and loads a new test. LoadTest checks
' for unsaved data first and then calls ResetSession(False), so the user is prompted only once
' before the new session replaces m_oSession. CheckUnsavedData either auto-saves through
' SaveSession or asks the user which way to go. These methods share form-level state such as
' m_oSession, HasLoggedIn, the poll button captions and the participant grid, and they reset it
' together.
Imports System.IO.Path
Imports System.IO.File
Imports Turning.Repository
Imports Turning.TTMessaging
Imports Lorvonia.TTSessionLibrary
Imports TorleVia.ControlModule
Imports TorleVia.frmMainSelfPaced

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMainSelfPaced
    Inherits System.Windows.Forms.Form

    Private dClickTime As DateTime
    Private oEventQueue As Queue(Of AKProgress)
    Private Const kALL As String = "ABCDEFGHIJ"
    Private Const SELF_PACED_CONTEXT_HELP_LINK As String = "http://help.example/PC/Polling/SPP/SPP.htm"
    ''' <summary>
    ''' Emptied by ResetSession together with the participant grid data, so queued participants do
    ''' not carry over into the next session.
    ''' </summary>
    Public qParticipants As Queue(Of Lorvonia.TTSessionLibrary.TTParticipant)
    ''' <summary>
    ''' ResetSession sets this to a zero-length array rather than Nothing, so code that checks its
    ''' length after a reset sees 0.
    ''' </summary>
    Private aLogins() As String
    Private bTimerCounting As Boolean
    Private bAddingTime As Boolean
    Private oHoldStamp As DateTime
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents lblCompactTime As System.Windows.Forms.Label
    Friend WithEvents mnuSaveAsNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblLoginsData As System.Windows.Forms.Label
    Friend WithEvents mnuIntegrations As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnPauseTimer As CYVIRO.TTButton
    Friend WithEvents btnPauseTimerCompact As CYVIRO.TTButton
    Friend WithEvents colParticipantID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDeviceID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFirstName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLastName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplete As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents mnuResponseWare As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClient As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuClearTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tipSPMainTips As System.Windows.Forms.ToolTip
    Friend WithEvents mnuSelfPacedHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTutorials As System.Windows.Forms.ToolStripMenuItem
    Private iCurrentPList As Integer
    Private bCompactMode As Boolean
    Private oControlInfo As Dictionary(Of String, TPControlInfo)
    Private ilComplete As System.Windows.Forms.ImageList
    Private ilInvalid As System.Windows.Forms.ImageList


    ''' <summary>
    ''' Returns False only when the user cancels or a save is cancelled, which tells the caller to
    ''' abandon its action. It returns True when there is no session, the session is not dirty, or
    ''' the dirty session has neither responses nor responders.
    ''' </summary>
    Public Function CheckUnsavedData() As Boolean
        If Not m_oSession Is Nothing Then
            If m_oSession.IsDirty = True Then
                If m_oSession.HasResponses = True OrElse m_oSession.ResponderCount > 0 Then
                    If g_oSettings.AutoSaveSessions = True Then
                        'auto save
                        If m_oSession.FileName = "" Then
                            ' The name is built from the question list name and the current short
                            ' date and time, with slashes and colons replaced by hyphens because
                            ' neither is allowed in a Windows file name.
                            m_oSession.FileName = Turning.Repository.Repository.SessionDirectory & m_QuestionListName & " " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-") & ".tpzx"
                        End If
                        ' Because a file name is always set by this point, SaveSession skips its
                        ' save dialog and saves through the auto-save path.
                        If SaveSession(False, True) = Windows.Forms.DialogResult.Cancel Then
                            Return False
                        End If
                        Return True
                    Else
                        'ask to save
                        Dim oSaveDialog = New TTUserControls.frmUnsavedSession
                        oSaveDialog.Text = AKNAME
                        Dim oResult = oSaveDialog.ShowDialog(Me)
                        ' Forms shown with ShowDialog are not disposed when they close, so it is
                        ' disposed here once the result has been read.
                        oSaveDialog.Dispose()
                        If oResult = System.Windows.Forms.DialogResult.Cancel Then
                            Return False
                        ElseIf oResult = System.Windows.Forms.DialogResult.Yes Then
                            If SaveSession(False) = Windows.Forms.DialogResult.Cancel Then Return False
                        ElseIf oResult = System.Windows.Forms.DialogResult.No Then
                            ' Choosing No discards the session: the test is closed and a backup
                            ' file is written, and the method then returns True so the caller can
                            ' continue.
                            ResponseWare.CloseTest()
                            TurningFileIO.SaveBackupSessionFile(m_oSession)
                        End If
                    End If
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' When ShowSavePrompt is True and the user cancels the unsaved-data check, nothing is reset
    ''' and False is returned. In every other case the reset completes and True is returned.
    ''' </summary>
    Private Function ResetSession(ShowSavePrompt As Boolean) As Boolean
        If ShowSavePrompt = True Then
            If Not CheckUnsavedData() Then
                Return False
            End If
        End If

        ' Analytics is ended before any clearing, so it receives the session while it still holds
        ' its responses, responders and feedback.
        Call Turning.Repository.Analytics.EndPollingSession(m_oSession)
        bResetSessionPrompt = False
        ResetAllBackupFiles()
        m_oSession.MetaData = Nothing
        m_oSession.Clean()
        m_oSession.ClearResponses()
        m_oSession.ClearResponders()
        m_oSession.ClearUserFeedback()
        m_oSession.FileName = ""
        m_oSession.ProductName = AKNAME

        btnPoll.Image = My.Resources.acceptLogins_32
        picPoll.Image = My.Resources.acceptLogins_32
        picPoll.ButtonText = My.Resources.Localization.AcceptLogins
        tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)

        btnPoll.ButtonText = My.Resources.Localization.AcceptLogins
        tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)
        HasLoggedIn = False

        'New responseware can be loaded for this next session, therefore reset
        If ResponseDevices.m_oResponseSource.HasResponseWare Then
            Call ResponseWare.ResetResponseWare()
        End If

        ParticipantData.Clear()
        dgvParticipants.Refresh()
        qParticipants.Clear()
        ReDim aLogins(-1)
        iLoggedIn = 0
        iFeedbackCount = 0
        m_bNewFeedback = False
        m_sCurrentFeedback = ""
        m_sCurrentFeedback = Nothing
        frmInvalidResponse.Clear()
        frmInvalidDevice.Clear()
        frmInvalidVersion.Clear()

        bRepopulateProgMon = False
        m_oSession.ApplyParticipantList(New TTParticipantList, Nothing, False)
        If m_Auto Then
            m_oSession.MakeAutoList()
        Else
            m_oSession.ApplyParticipantList(m_ParticipantList, Nothing, False) 'Not from a burn
        End If
        ' Anonymity is applied after the list is chosen, so it covers whichever list was applied.
        If m_Anonymous Then m_oSession.MakeAnonymous()

        messagingBridge.ResetSession(m_oSession)
        m_oUserIDBuffer = New List(Of String)

        UpdatePartGrid()
        lblTestsReceivedData.Text = My.Resources.Localization.CompletedTests & " " & CStr(m_oSession.ResponderCount)
        lblLoginsData.Text = CStr(m_oSession.UserSubmittedFeedbackCount)
        ' Held False while the participant lists are replaced and set back to True only after the
        ' grid and labels have been refreshed.
        bRepopulateProgMon = True
        If Not m_ofrmProgress Is Nothing Then
            m_ofrmProgress.RepopulateIndividualGrid()
            m_ofrmProgress.InitOverallGrid()
        End If
        bTimerSet = False
        oTestDuration = Nothing
        oTestEndTime = Nothing
        'reset timer skew
        CalculateTimeRemaining()

        Return True
    End Function

    ''' <summary>
    ''' Returns Cancel when there is no session, when the test cannot be closed, or when no file
    ''' name is available after the dialog. Otherwise it returns the result reported by the file
    ''' save.
    ''' </summary>
    Private Function SaveSession(ByVal AlwaysRename As Boolean, Optional ByVal isAuto As Boolean = False) As DialogResult
        If m_oSession Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel

        If Not TryCloseTest() Then
            Return DialogResult.Cancel
        End If

        Dim plainName As String = m_oSession.Name
        If String.IsNullOrEmpty(m_oSession.FileName) Or AlwaysRename = True Then
            Dim bDone As Boolean = False
            ' The dialog is shown again only after an exception. If the user cancels, the loop
            ' still ends. A session without a name then returns Cancel, while an existing name is
            ' kept and that file is saved.
            While bDone = False
                Try
                    Dim oFileBrowser As New System.Windows.Forms.SaveFileDialog
                    oFileBrowser.InitialDirectory = Turning.Repository.Repository.SessionDirectory
                    If Not m_QuestionListName = "" Then
                        oFileBrowser.FileName = m_QuestionListName & " " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")
                    Else
                        oFileBrowser.FileName = My.Resources.Localization.DefaultNewSessionFilename & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")
                    End If

                    oFileBrowser.Filter = Turning.Repository.Repository.SessionFilter
                    Dim oResult As DialogResult = oFileBrowser.ShowDialog()
                    If Not oResult = Windows.Forms.DialogResult.Cancel Then
                        m_oSession.FileName = oFileBrowser.FileName
                    End If
                    bDone = True
                Catch ex As Exception
                    TTLog.LogMessage(TTLog.LogEventType.Error, "Error naming session", CYVIRO.TTExceptionForm.RecursiveExceptionText(ex, 3))
                    CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.OkOnly, My.Application.Info.ProductName, Nothing, "OK")
                    bDone = False
                End Try
            End While
        End If
        If Not String.IsNullOrEmpty(m_oSession.FileName) Then
            ' The session's name is set to the file name only for the duration of the save. It is
            ' restored from plainName before returning, so the in-memory name is left unchanged.
            m_oSession.Name = m_oSession.PlainFileName
            For Each oQuestion As TTQuestion In m_oSession.Questions
                If oQuestion.IncludeinParticipantList = True Then
                    oQuestion.AddToParticipantList()
                End If
            Next
            Dim eResult As DialogResult
            If isAuto = True Then
                eResult = TurningFileIO.AutoSaveSessionFile(m_oSession, m_oSession.FileName, True)
            Else
                eResult = TurningFileIO.SaveSessionFile(m_oSession, Nothing, m_oSession.FileName, True)
            End If
            ' The secondary save runs only when the result is OK, but the poll buttons are reset
            ' for any result other than Cancel.
            If eResult = DialogResult.OK Then
                Turning.Repository.Repository.SecondarySave(m_oSession.FileName)
            End If

            If Not eResult = Windows.Forms.DialogResult.Cancel Then
                btnPoll.Image = My.Resources.acceptLogins_32
                picPoll.Image = My.Resources.acceptLogins_32
                picPoll.ButtonText = My.Resources.Localization.AcceptLogins
                tipSPMainTips.SetToolTip(picPoll, picPoll.ButtonText)

                btnPoll.ButtonText = My.Resources.Localization.AcceptLogins
                tipSPMainTips.SetToolTip(btnPoll, btnPoll.ButtonText)
                HasLoggedIn = False
            End If
            m_oSession.Name = plainName
            Return eResult
        End If

        Return System.Windows.Forms.DialogResult.Cancel
    End Function

    ''' <summary>
    ''' Does nothing if the user cancels the unsaved-data check. ResetSession is passed False
    ''' because that prompt has already been handled here.
    ''' </summary>
    Private Sub LoadTest(test As Lorvonia.TTSessionLibrary.TTSession, participantList As TTParticipantList)
        If Not CheckUnsavedData() Then Exit Sub

        'Reset the program
        ResetSession(False)

        bResetSessionPrompt = False
        HasLoggedIn = False
        m_bSetQuestionStartTime = False
        m_oSession = test
        ' The messaging bridge is switched to the new session before the session is configured, so
        ' later setup applies to the session the bridge is using.
        messagingBridge.SetSession(m_oSession)

        m_oSession.SessionType = (TTSessionType.TorleVia)

        m_oSession.WorkingDirectory = Turning.Repository.Repository.ActiveSessionPath

        m_oSession.ApplyParticipantList(participantList, Nothing, False)

        m_QuestionListName = m_oSession.Name
        InitializeSession()

        ' Clean is called only after the participant list and InitializeSession have run, which is
        ' the state CheckUnsavedData later compares against through IsDirty.
        m_oSession.Clean()

        UpdateTestInfo(m_oSession)

        UpdatePartGrid()

        ' ResetSession set iFeedbackCount to 0, so the count is incremented from zero to the
        ' loaded session's submitted-feedback count.
        IncrementFeedbackCount(m_oSession.UserSubmittedFeedbackCount)

        If Not m_ofrmProgress Is Nothing Then
            m_ofrmProgress.RepopulateIndividualGrid()
            m_ofrmProgress.InitOverallGrid()
        End If
    End Sub

End Class
