Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTResponseSources
Imports CYVIRO

Module ControlModule

#Region " Declaration Section "
    Public Const kValidFinalTestMessage As String = "!""#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~ "
    Public Const kTKBackupFile As String = "TTSession.dat"
    Public AKNAME As String = My.Resources.Localization.SelfPacedPolling
    Public DefaultFileLocation As String
    Public oTestDuration As TimeSpan = Nothing
    Public oTestEndTime As DateTime = DateTime.MinValue
    Public TempIsPolling As Boolean = False
    Public HasLoggedIn As Boolean = False
    Public bTimerSet As Boolean = False
    Private bModuleInitialized As Boolean = False
    Public kValidAnswer As String = "ABCDEFGHIJ"
    Public kValidNumeric As String = "1234567890"
    Public WithEvents m_oSession As TTSession
    Friend m_QuestionPath As String
    Friend m_WorkingSessionPath As String
    Public m_QuestionListFile As String
    Public m_Auto As Boolean
    Public m_Anonymous As Boolean
    Public m_ParticipantList As TTParticipantList
    Public m_CourseInfo As TTCourseInfo
    Public m_QuestionListName As String
    Public WithEvents g_oSettings As ITTTKSettings

    Public m_LocalSettings As TKSettings

    Public WithEvents g_oResponseSource As TTResponseSource

    Public m_ofrmMain As frmMainSelfPaced
    Public m_ofrmProgress As frmProgressMonitor
    Public bRepopulateProgMon As Boolean = True
    Public m_sCurrentFeedback As String = Nothing
    Public m_bNewFeedback As Boolean = False
    Public m_bReceiversChanged As Boolean = False
    Public m_bSetQuestionStartTime As Boolean
    Public m_bEditorCollapsed As Boolean = True
    Public m_iEssayQuestionLimit As Integer = 50
    Public m_oUserIDBuffer As List(Of String)

    Public m_oKeyStrokes As TTKeystrokes
    Public WithEvents m_oCountdownPlayPause As TTKeystrokes.TPKeyShortCuts

    Public WithEvents messagingBridge As MessagingBridge
#End Region

    Public Sub InitializeControlModule()

        m_LocalSettings = New TKSettings

        ' g_oSettings and g_oResponseSource must be assigned before this runs;
        ' InitializeShortcutKeys reads the play/pause shortcut from g_oSettings.
        ResponseDevices.Initialize(g_oResponseSource)

        ResponseDevices.PollingState = TTPollingState.PollingClosed
        InitializeShortcutKeys()

        bModuleInitialized = True
    End Sub

    Private Sub InitializeShortcutKeys()
        m_oKeyStrokes = TTKeystrokes.Keystrokes

        m_oCountdownPlayPause = New TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_PlayPauseCountdownTimer)
        m_oKeyStrokes.AddShortCut(m_oCountdownPlayPause)
    End Sub

    ''' <summary>
    ''' Clearing before re-registering keeps the old key combination from still firing after the
    ''' setting changes.
    ''' </summary>
    Private Sub ShortcutKeyChangedHandler() Handles g_oSettings.ShortcutKeyChanged
        m_oKeyStrokes.Clear()
        InitializeShortcutKeys()
    End Sub

    ''' <summary>
    ''' Relies on m_ofrmMain being set; it is used without a null check.
    ''' </summary>
    Public Sub TerminateControlModule()
        'clear invalid responses, messaging forms, etc.
        frmInvalidResponse.Clear()
        frmInvalidDevice.Clear()
        frmInvalidVersion.Clear()

        'clear RW questions
        If ResponseDevices.m_oResponseSource.HasResponseWare Then ResponseWare.CloseTest()

        If ResponseDevices.IsPolling Then ResponseDevices.EndPolling()
        ResponseDevices.ClearTestInfo()

        'Reset all backup files
        m_ofrmMain.ResetAllBackupFiles()

        'Clear the shortcut keys.
        m_oKeyStrokes.Clear()

    End Sub

    Public Function TrimAnswerValZeros(ByVal AnswerVal As String) As String
        'This function checks the answer value to see if there is anything but
        'zeros after the decimal point.  If so, it will just trim off the
        'leading zeros.  If there is nothing but zeros, then we will display
        'zero.
        Dim ReturnString As String
        'Check if there is anything but zeros past the decimal point.
        If Double.Parse(AnswerVal) <> 0 Then
            ' Round-trips through Double so trailing zeros drop, e.g. "2.500" gives "2.5" and
            ' "0.000" gives "0". Non-numeric text throws a FormatException.
            ReturnString = Double.Parse(AnswerVal).ToString()
        Else
            ReturnString = "0"
        End If
        Return ReturnString
    End Function

    Friend Sub CheckPulseQuestionListWarning()
        ' The flag is set only when a warning is actually shown, so a clean list does not suppress
        ' the check for a later list until ClearPulseQuestionListWarning runs.
        If Not pulseQuestionListWarning Then
            Dim message As String = String.Empty

            Dim hasEssay As Boolean = False
            For Each q As TTQuestion In m_oSession.Questions
                ' Any essay question adds the PulseEssayWarning text once; the loop keeps
                ' going but the result is the same.
                If q.TPQuestionType = TTQuestionType.Essay Then
                    hasEssay = True
                End If
            Next
            If hasEssay = True Then
                message = My.Resources.Localization.PulseEssayWarning
            End If

            'check if versions
            If m_oSession.HasVersions AndAlso m_oSession.VersionCount > 1 Then
                ' Each further warning is separated from the previous one by a blank line.
                If Not String.IsNullOrEmpty(message) Then
                    message &= vbCrLf
                    message &= vbCrLf
                End If
                message &= My.Resources.Localization.PulseVersionWarning
            End If


            ' The limit is strict: exactly 200 questions does not warn. With versions, one version
            ' over 200 is enough.
            Dim manyQuestions As Boolean = False
            'check if quesitons > 200
            If Not m_oSession.HasVersions AndAlso m_oSession.QuestionCount > 200 Then
                manyQuestions = True
            ElseIf m_oSession.HasVersions Then
                For Each v As TTVersion In m_oSession.Versions
                    If v.QuestionCount > 200 Then
                        manyQuestions = True
                    End If
                Next
            End If
            If manyQuestions Then
                If Not String.IsNullOrEmpty(message) Then
                    message &= vbCrLf
                    message &= vbCrLf
                End If
                message &= My.Resources.Localization.PulseQuestionCountWarning
            End If

            'show message
            If Not String.IsNullOrEmpty(message) Then
                pulseQuestionListWarning = True
                TTMsgBox.ShowForm(message, MsgBoxStyle.OkOnly, , Nothing, "OK")
            End If
        End If
    End Sub
    Private pulseQuestionListWarning As Boolean = False
    Friend Sub ClearPulseQuestionListWarning()
        pulseQuestionListWarning = False
    End Sub

    Public Function ReplaceSpecialChars(ByVal SpecialCharString As String) As String

        Dim i As Integer
        Dim ReturnString As New Text.StringBuilder

        ' Nothing yields an empty string rather than an error.
        If SpecialCharString Is Nothing Then
            Return ""
        End If

        ' Search through data for special characters.
        For i = 0 To SpecialCharString.Length - 1
            ' Each control character becomes exactly one space, so the result has the same length
            ' as the input.
            If Not Char.IsControl(SpecialCharString(i)) Then
                ' if this is not a control character, keep it
                ReturnString.Append(SpecialCharString(i).ToString())
            Else
                ' if it is a control character, replace it with a space
                ReturnString.Append(" ")
            End If
        Next
        Return ReturnString.ToString()
    End Function

    ''' <summary>
    ''' Wraps after the row passes 70 characters, counting the trailing space, so lines run slightly
    ''' over 70. Nothing as input throws on Split.
    ''' </summary>
    Friend Function SplitToolTip(ByVal sOrig As String) As String
        Dim sSplit As String = " "
        Dim sNewLine As String = vbCrLf
        Dim sWord As String
        Dim sRow As String = ""
        Dim sNewString As String = Nothing
        For Each sWord In sOrig.Split(sSplit)
            sRow = sRow & sWord & sSplit
            If Len(sRow) > 70 Then
                sNewString = sNewString & sRow & sNewLine
                sRow = ""
            End If
        Next
        ' A tail under 8 characters is pulled back onto the previous line by dropping that line's
        ' CrLf (2 characters).
        If Len(sRow) < 8 AndAlso sNewString IsNot Nothing Then
            sNewString = sNewString.Substring(0, sNewString.Length - 2)
        End If
        Return sNewString & sRow
    End Function

    Private Sub m_oSession_ParticipantListChanged() Handles m_oSession.ParticipantListChanged
        'Call RepopulateIndividualGrid anytime Participant info changes
        If (Not m_ofrmProgress Is Nothing) AndAlso (bRepopulateProgMon) Then
            m_ofrmProgress.RepopulateIndividualGrid()
        End If
    End Sub

    Private Sub m_oSession_QuestionAdded(ByVal oQues As TTQuestion) Handles m_oSession.QuestionAdded
        If Not m_ofrmProgress Is Nothing Then
            m_ofrmProgress.CreateQuestionColumns()
        End If
    End Sub

    Private Sub m_oSession_QuestionRemoved() Handles m_oSession.QuestionRemoved
        If Not m_ofrmProgress Is Nothing Then
            m_ofrmProgress.CreateQuestionColumns()
        End If
    End Sub

    Private Sub m_oSession_ResponsesCleared() Handles m_oSession.ResponsesCleared
        'Responses have been cleared.  Need to clear out columns.
        If Not m_ofrmProgress Is Nothing Then
            m_ofrmProgress.InitIndividualGrid()
        End If
    End Sub


    Private Sub m_oSession_PartipantInfoChanged(ByVal oParticipant As TTParticipant) Handles m_oSession.ParticipantInfoChanged
        If Not m_ofrmProgress Is Nothing Then
            ' The same participant goes both to the progress monitor queue and to the main form
            ' queue.
            Dim oEvent As New AKProgress(oParticipant)
            'if the main form has been closed and opened again after initialization the Self-paced form may not exist yet
            'if so, stuff in the processing queue of the progress monitor form and it will redraw all participant at load time.
            m_ofrmProgress.QueueEvent(oEvent)
        End If
        If Not m_ofrmMain Is Nothing Then
            m_ofrmMain.qParticipants.Enqueue(oParticipant)
        End If
    End Sub

    Private Sub m_oSession_VersionCountChanged(ByVal oVersion As TTVersion) Handles m_oSession.VersionChanged
        If Not m_ofrmProgress Is Nothing Then
            m_ofrmProgress.InitOverallGrid()
        End If
    End Sub

    Private Sub m_oSession_FeedbackAdded(ByVal oUserFeedback As TTMessage) Handles m_oSession.FeedbackAdded
        Dim oEvent As AKProgress = Nothing

        ' One event object serves both the progress monitor and the main form, so it is built at
        ' most once.
        If Not m_ofrmProgress Is Nothing Then
            oEvent = New AKProgress(oUserFeedback.SourceDeviceID, oUserFeedback.Text, oUserFeedback.TimeStamp)

            'If the main form has been closed and opened again after initialization the Self-paced form may not exist yet
            'If so, stuff in the processing queue of the progress monitor form and it will redraw all participant at load time.
            m_ofrmProgress.QueueEvent(oEvent)
        Else
            'Add to the m_sCurrentFeedback only if the progress monitor is not loaded otherwise it will be 
            'appended again when progress monitor tries to fire new feedback event.
            AddToFeedbackString(oUserFeedback.SourceDeviceID, oUserFeedback.Text, oUserFeedback.TimeStamp)
        End If

        'Add the user feedback in main form msg queue
        'Remote apps might be awaiting this notification
        If oEvent Is Nothing Then
            oEvent = New AKProgress(oUserFeedback.SourceDeviceID, oUserFeedback.Text, oUserFeedback.TimeStamp)
        End If
        ' The main form always receives the feedback and count, whether or not the progress
        ' monitor exists; m_ofrmMain must not be Nothing here.
        m_ofrmMain.QueueEvent(oEvent)
        m_ofrmMain.IncrementFeedbackCount(1)

    End Sub

    Private Sub m_oSession_AnswersChanged(ByVal oQuestion As TTQuestion) Handles m_oSession.AnswersChanged
        If Not m_ofrmProgress Is Nothing Then
            Dim oEvent As New AKProgress(oQuestion)

            'Put the raw question Type in the current Event
            m_ofrmProgress.QueueEvent(oEvent)
        End If
    End Sub

    Friend Function PulseVersionPrompt(ByVal test As TTSession) As Boolean
        'ResponseDevices.pulseVersion is the currently selected version
        'must use these instead of TTTestSelection.selectQuestionList
        '  for some reason selectQuestionList.questionList is never populated
        If m_oSession.VersionCount = 1 Then
            ResponseDevices.pulseVersion = m_oSession.Version(0)
            Return True
        End If


        Dim versionNames As New List(Of String)
        For Each v As TTVersion In m_oSession.Versions
            versionNames.Add(v.Code)
        Next

        ' Needs at least one version; with none, Item(0) throws. The first version is the
        ' preselected choice.
        Dim selection As String = versionNames.Item(0)
        If TTSelectionBox.ShowFormWithPrompt(Application.ProductName, My.Resources.Localization.PulseVersionSelectionDescription, DisplayString(My.Resources.Localization.VersionColonNumber, String.Empty), versionNames.ToArray, selection) = DialogResult.OK Then
            ResponseDevices.pulseVersion = m_oSession.Version(selection)
            Return True
        Else
            ' On cancel pulseVersion keeps its previous value.
            Return False
        End If
    End Function

    Public Sub AddToFeedbackString(ByVal DeviceID As String, ByVal Feedback As String, ByVal TimeStamp As DateTime)
        ' Marks new feedback even when no text ends up stored.
        m_bNewFeedback = True
        If m_sCurrentFeedback Is Nothing Then
            m_sCurrentFeedback = ""
        End If

        Dim sName As String
        If Not m_oSession.IsAnonymous Then
            'look up the name associated with this dude.
            Dim oParticipant As TTParticipant = m_oSession.ParticipantList.Participants(DeviceID)
            If Not oParticipant Is Nothing AndAlso oParticipant.Userinfo <> "" Then
                sName = oParticipant.Userinfo
            Else
                sName = DisplayString(My.Resources.Localization.DeviceIdX, PublicMethods.LTrimZeros(DeviceID))
            End If
        Else
            sName = My.Resources.Localization.AnonymousDeviceId
        End If
        m_sCurrentFeedback &= TimeStamp.ToString() & " " & sName & ": " & Feedback & vbCrLf
    End Sub

    Public Function ValidateString(ByVal sText As String) As String
        'The purpose of this function is to strip out non-standard
        'text characters like tab and return.
        'Use Trim characters (space) instead.
        Dim sCleanText As String = sText

        Try
            If Not (sText Is Nothing) Then
                sCleanText = sCleanText.Replace(ControlChars.Tab, " ")
                ' Only CrLf pairs are replaced; a lone CR or LF stays. Null characters are removed
                ' instead of spaced.
                sCleanText = sCleanText.Replace(ControlChars.CrLf, " ")
                sCleanText = sCleanText.Replace(ControlChars.VerticalTab, " ")
                sCleanText = sCleanText.Replace((Chr(0).ToString), "")
            End If
            Return sCleanText
        Catch ex As Exception
            ' On any failure the partly processed string is returned instead of throwing.
            Return sCleanText
        End Try
    End Function

    Public Function GetParticipantDeviceID(ByVal oPart As TTParticipant) As String

        Dim sDeviceID As String = PublicMethods.LTrimZeros(oPart.AssignedDeviceID).ToUpper
        ' When the assigned ID is empty after trimming zeros, fall back to the first device; with
        ' no devices the result is "".
        If sDeviceID = "" Then
            If oPart.DeviceCount > 0 Then
                sDeviceID = PublicMethods.LTrimZeros(oPart.Device(0)).ToUpper
            End If
        End If
        Return sDeviceID
    End Function

#Region "Used to replace static string we cannot dynamically edit in .net V1.0"
    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
        ' Placeholders are literal {1}, {2}, {3}. Replacement runs in order, so a "{2}" inside
        ' Param1 is also replaced by Param2. A Nothing parameter removes its placeholder.
        Return Message.Replace("{1}", Param1)
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String) As String
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2)
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String) As String
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3)
    End Function
#End Region


    Private Sub m_oCountdownPlayPause_ShortCutPressed() Handles m_oCountdownPlayPause.ShortCutPressed
        ' Acts only while polling is open and the main form can take focus.
        If m_ofrmMain.CanFocus AndAlso ResponseDevices.PollingState = TTPollingState.PollingOpen AndAlso Not IsNothing(oTestDuration) Then
            m_ofrmMain.PlayPauseTimer()
        End If
    End Sub

    Private Sub messagingBridge_RaiseNotification() Handles messagingBridge.RaiseNotification
    End Sub


    Public Enum eValueType
        NoValue
        Correct
        Incorrect
        Value
    End Enum
    Public Property NewFeedbackDismissed As Boolean = False

    Public ReadOnly Property DisplayNewFeedback As Boolean
        Get
            ' The counter persists across calls, so True is returned only once per increase in the
            ' feedback count. It also follows the count down, so growth after a reset is noticed
            ' again.
            Static iDisplayCounter As Integer = 0

            If (m_oSession Is Nothing) Then
                Return False
            Else
                If iDisplayCounter < m_oSession.UserSubmittedFeedbackCount Then
                    iDisplayCounter = m_oSession.UserSubmittedFeedbackCount
                    ' Show the notice unless the messaging form is visible and holds focus.
                    Return (messagingBridge.MessagingForm.Visible = False OrElse (messagingBridge.MessagingForm.Focused = False And messagingBridge.MessagingForm.ContainsFocus = False))
                Else
                    iDisplayCounter = m_oSession.UserSubmittedFeedbackCount
                    Return False
                End If
            End If
        End Get
    End Property
End Module
