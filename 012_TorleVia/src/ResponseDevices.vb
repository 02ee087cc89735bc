' Bridges a response-device source to the test being polled. It turns device events for chat,
' feedback, self-paced logins, single answers and whole-test uploads into responders,
' participants, responses, scores and session events. StartTestPolling must run first: it stores
' the test in oTest, seeds the TKLoginInfo store from existing responders and builds the
' per-version question bytes, and only then starts polling. Device test messages then move a
' device through start, version choice, user ID, block request and answer submission, with
' oDeviceBuffer and m_oUserIDBuffer tracking which devices still owe a join event or a
' participant. The handlers that take TestSemaphore run one at a time, and progress reaches the UI
' through queued progress events and the shared participant queue.
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTResponseSources
Imports System.Collections.Generic
Imports LorvoniaHID.HIDDevice
Imports System.Threading
Imports System.Reflection

Module ResponseDevices

    ''' <summary>
    ''' Test being polled. Every device test handler exits early while it is Nothing, so
    ''' StartTestPolling must set it, and ClearTestInfo resets it.
    ''' </summary>
    Public oTest As TTSession = Nothing

    ''' <summary>
    ''' Low-nibble question type codes for the device question byte. SetbQuestion writes the same
    ''' values as literals, for example &amp;H6 for essay and &amp;HC for multi-answer alpha.
    ''' </summary>
    Public Enum QType As Byte
        SNGL_ALPHA = &H0
        SNGL_NUM_BASE0 = &H1
        SNGL_NUM = &H2
        TRUE_FALSE = &H3
        FILL_IN = &H4
        NUMERIC = &H5
        ESSAY = &H6
        MULTI_NUM_BASE0_DUP = &H7
        MULTI_NUM_DUP = &H8
        MULTI_NUM_BASE0 = &H9
        MULTI_NUM = &HA
        MULTI_ALPHA_DUP = &HB
        MULTI_ALPHA = &HC
        FRACTION = &HD
        EQUATION = &HE
        UNUSED = &HF
    End Enum

    ''' <summary>
    ''' High-nibble answer counts that are added to a QType code to form one question byte. ZERO is
    ''' used for types with no choice list, so an essay byte becomes &amp;H6 + &amp;HF0 = &amp;HF6.
    ''' </summary>
    Public Enum AnsCnt As Byte
        ZERO = &HF0
        TWO = &H20
        THREE = &H30
        FOUR = &H40
        FIVE = &H50
        SIX = &H60
        SEVEN = &H70
        EIGHT = &H80
        NINE = &H90
        TEN = &HA0
    End Enum

    ''' <summary>
    ''' Matches the integer completion setting passed to StartTestPolling as TestComplete. It picks
    ''' the text shown in the &amp;HF6 results reply, and None also turns result display off.
    ''' </summary>
    Public Enum NXTTestComplete
        None
        PointTotal
        Percentage
        PointTotalPercentage
        Custom
    End Enum

    Public Const MASTERVERSION As Integer = 0

    ''' <summary>
    ''' Only reached through PollingState; nothing in this module reads it.
    ''' </summary>
    Private ePollingState As TTPollingState
    Public ReadOnly Property ConnectionInfo() As String
        Get
            Return m_oResponseSource.SelfPacedConnectionInfo
        End Get
    End Property

    ''' <summary>
    ''' Device source whose events drive the handlers below. Initialize sets it and Dispose drops
    ''' it.
    ''' </summary>
    Friend WithEvents m_oResponseSource As TTResponseSource
    Private WithEvents m_oChannelManager As TTChannelManager
    ''' <summary>
    ''' Module-wide flag sent in every test reply. The new-test part of the &amp;HF1 branch rewrites
    ''' it from the test's version count, so it reflects the last device that started a test.
    ''' </summary>
    Private bRequestVersion As Boolean = True
    ''' <summary>
    ''' bUseHighStakes and the version-input, name-verify, timed, wipe and seconds settings below
    ''' keep their declared values in this module and are passed unchanged in every test reply.
    ''' </summary>
    Private bUseHighStakes As Boolean = False

    ''' <summary>
    ''' StartTestPolling sets this from the completion setting and the results-prompt flag.
    ''' </summary>
    Private eResultMode As ResultsMode = ResultsMode.PerQuestionConfirmation
    Private iTestComplete As Integer = 0
    Private sCustomTestCompleteMessage As String = ""
    Private eStudentIDRequest As StudentIDMode = StudentIDMode.AllTests
    Private eUserIDInput As UserIDInput = UserIDInput.Alphanumeric
    Private eVersionInput As VersionInput = VersionInput.NotRequired

    Private bNameVerify As Boolean = False
    Private bTimed As Boolean = False
    Private bWipe As Boolean = False
    Private iTotalSeconds As Integer = 0

    ''' <summary>
    ''' Trimmed device IDs that still owe a JoinedTestEvent or EnteredTestEvent. They are added on
    ''' test start, user ID entry or clearing, and removed when the device logs in or sends its
    ''' first answer.
    ''' </summary>
    Private oDeviceBuffer As New List(Of String)
    ''' <summary>
    ''' Devices that started a test and still need a participant. This is the list passed to
    ''' StartTestPolling and is shared by reference. Entries leave when the device sends a user ID,
    ''' or when an &amp;HE3 message or a block request adds the participant.
    ''' </summary>
    Private m_oUserIDBuffer As List(Of String)
    ''' <summary>
    ''' Queue given to StartTestPolling (PollTest passes the main form's queue). Every participant
    ''' whose state changes here is enqueued on it.
    ''' </summary>
    Private m_qParticipants As Queue(Of TTParticipant)

    ''' <summary>
    ''' Question bytes keyed by version code, one byte per question. BuildQuestionBlocks fills it
    ''' and block requests read it; a test without versions is stored under key "0".
    ''' </summary>
    Private oVersionBytes As New SortedList(Of String, Byte())

    ''' <summary>
    ''' Binary semaphore that serializes the block, message, answer and upload handlers. Each of
    ''' them releases it in Finally, so an Exit Sub inside its Try does not leave it held.
    ''' </summary>
    Private TestSemaphore As New System.Threading.Semaphore(1, 1)

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub Initialize(ByVal oRS As TTResponseSource)
        Try
            m_oResponseSource = oRS
            m_oResponseSource.RIDeviceStart()
            m_oChannelManager = m_oResponseSource.ChannelManager
            m_oResponseSource.AcceptUserData = True
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Drops both references only when a source is set; any exception in here is ignored.
    ''' </summary>
    Public Sub Dispose()
        Try
            If (Not m_oResponseSource Is Nothing) Then
                m_oResponseSource = Nothing
                m_oChannelManager = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works out the user ID input mode from the test's participants, makes sure a user-ID buffer
    ''' exists, and starts test polling with the stored local settings. The UserIDLogin setting goes
    ''' in as the student ID mode and CompletedTestMessage as the completion mode.
    ''' </summary>
    Public Sub PollTest(ByVal oTest As TTSession, ByVal bQuestionEnabled As Boolean)
        Dim iUserIDInput As Integer
        iUserIDInput = GetUserIDInputMode(oTest)
        If (m_oUserIDBuffer Is Nothing) Then
            m_oUserIDBuffer = New List(Of String)
        End If
        StartTestPolling(ControlModule.m_ofrmMain.qParticipants, oTest, iUserIDInput, _
                            ControlModule.m_LocalSettings.UserIDLogin, _
                            ControlModule.m_LocalSettings.CompletedTestMessage, _
                            ControlModule.m_LocalSettings.PromptBeforeDisplaying, _
                            ControlModule.m_LocalSettings.CustomMessage, _
                            m_oUserIDBuffer, bQuestionEnabled)
    End Sub

    ''' <summary>
    ''' Switches device test polling on or off, records the account's seat count on the test, then
    ''' starts self-paced pulse polling. It uses pulseVersion for a versioned test and the whole
    ''' test otherwise. pulseDevices is emptied so that EndPolling finalizes only devices registered
    ''' after this call.
    ''' </summary>
    Public Sub ToggleTestStart(ByVal bShouldAllow As Boolean)
        m_oResponseSource.StartTestPolling(bShouldAllow)
        oTest.RuntimeSeatCount = Turning.Repository.Repository.UserAccount.SeatCount
        If oTest.HasVersions Then
            m_oResponseSource.StartPulseSelfPacedPolling(pulseVersion)
        Else
            m_oResponseSource.StartPulseSelfPacedPolling(oTest)
        End If
        pulseDevices.Clear()
    End Sub

    ''' <summary>
    ''' Ends polling, then finalizes each pulse-registered device that answered at least one
    ''' question and marks its participant's submission valid. Devices that never answered keep
    ''' their state.
    ''' </summary>
    Public Sub EndPolling()
        m_oResponseSource.EndPolling(True, True)
        For Each d As TTResponder In pulseDevices
            If d.ResponseCount > 0 Then
                d.TestState = TTResponder.TTTestState.Finalized
                d.Participant.TestSubmitStatus = TTSubmitStatus.SubmitValid
                ParticipantInfoChanged(d.Participant)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns 3 when every participant's user info is numeric and 2 otherwise, including for an
    ''' empty list. For example, user info "1001" and "1002" gives 3, while adding "ab12" gives 2.
    ''' StartTestPolling casts the result to UserIDInput.
    ''' </summary>
    Private Function GetUserIDInputMode(ByRef oTest As TTSession) As Integer
        Dim iToReturn As Integer = 3
        If oTest.ParticipantCount = 0 Then
            iToReturn = 2
        Else
            For i As Integer = 0 To oTest.ParticipantCount - 1
                If Not IsNumeric(oTest.Participants(i).Userinfo) Then
                    iToReturn = 2
                    Exit For
                End If
            Next
        End If
        Return iToReturn
    End Function

    Public ReadOnly Property ChannelManager() As TTChannelManager
        Get
            Return m_oResponseSource.ChannelManager
        End Get
    End Property

    Public ReadOnly Property IsPolling() As Boolean
        Get
            If m_oResponseSource Is Nothing Then
                Return False
            End If
            Return m_oResponseSource.IsPolling
        End Get
    End Property

    ''' <summary>
    ''' Appends each receiver's channel followed by ", " and then cuts the last two characters, so
    ''' channels 41 and 43 give "41, 43". With no receivers the result is an empty string.
    ''' </summary>
    Public ReadOnly Property Channels() As String
        Get
            Dim sToReturn As String = ""
            If Not m_oResponseSource.ChannelManager.RFReceivers.Count = 0 Then
                Dim oCurrent As TPReceiverInfo
                For i As Integer = 0 To m_oResponseSource.ChannelManager.RFReceivers.Count - 1
                    oCurrent = m_oResponseSource.ChannelManager.RFReceivers(i)
                    sToReturn &= oCurrent.Channel & ", "
                Next
                sToReturn = sToReturn.Substring(0, sToReturn.Length - 2)
            End If
            Return sToReturn
        End Get
    End Property

    Public ReadOnly Property HasReceiver() As Boolean
        Get
            If m_oChannelManager.RFReceivers.Count > 0 Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property UnlimitedLicense() As Boolean
        Get
            Return m_oResponseSource.Unlimited
        End Get
    End Property

    Public ReadOnly Property PresenterLicense() As Boolean
        Get
            Return m_oResponseSource.LabEnabled
        End Get
    End Property

    Public ReadOnly Property Capacity() As Integer
        Get
            Return m_oResponseSource.Capacity
        End Get
    End Property

    Public Property PollingState() As TTPollingState
        Get
            Return ePollingState
        End Get
        Set(ByVal value As TTPollingState)
            ePollingState = value
        End Set
    End Property

    Public Sub ReadDevices()
        m_oResponseSource.WorkerNeedsUpdated = True
    End Sub

    ''' <summary>
    ''' Names the sender by its device ID without leading zeros. In anonymous sessions it uses the
    ''' responder's anonymous ID instead, and leaves the name empty when no session or responder is
    ''' found. The chat is then recorded as feedback and forwarded to the messaging bridge.
    ''' </summary>
    Private Sub m_oResponseSource_NewChat(ByVal Source As String, ByVal deviceID As String, ByVal message As String, ByVal timeStamp As Date) Handles m_oResponseSource.NewChat
        Dim sDeviceID As String = ""
        If (Not ControlModule.m_Anonymous) Then
            sDeviceID = LTrimZeros(deviceID)
        Else
            If Not (IsNothing(ControlModule.m_oSession)) Then
                Dim oResponder As TTResponder = ControlModule.m_oSession.Responder(deviceID)
                If Not (IsNothing(oResponder)) Then
                    sDeviceID = oResponder.AnonymousID
                End If
            End If
        End If
        ControlModule.m_oSession.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, _
                                                           message, _
                                                           sDeviceID, _
                                                           ""))
        ControlModule.messagingBridge.RaiseMessageReceived(sDeviceID, message, timeStamp, TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER)
    End Sub

    ''' <summary>
    ''' Ignores events when there is no session. Otherwise it stores the event and, if the event
    ''' produces a message, forwards that message to the messaging bridge.
    ''' </summary>
    Public Sub ResponseSource_NewEvent(ByVal newEvent As TTEvents.ITTEvent) Handles m_oResponseSource.NewEvent
        If newEvent Is Nothing OrElse ControlModule.m_oSession Is Nothing Then
            Exit Sub
        End If
        ControlModule.m_oSession.AddEvent(newEvent)
        Dim oMessage As TTMessage = newEvent.CreateEventMessage()
        If Not oMessage Is Nothing Then
            ControlModule.messagingBridge.RaiseMessageReceived(oMessage.SourceDeviceID,
                                                               oMessage.GetDescription(),
                                                               oMessage.TimeStamp,
                                                               oMessage.Type)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the sender the same way as the chat handler. A lone "?" is recorded and forwarded
    ''' as empty feedback. Any other text is recorded only when a session exists and is forwarded
    ''' either way.
    ''' </summary>
    Private Sub m_oResponseSource_NewFeedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String, ByVal timeStamp As Date) Handles m_oResponseSource.NewFeedback
        Dim sDeviceID As String = ""
        If (Not ControlModule.m_Anonymous) Then
            sDeviceID = LTrimZeros(DeviceID)
        Else
            If Not (IsNothing(ControlModule.m_oSession)) Then
                Dim oResponder As TTResponder = ControlModule.m_oSession.Responder(DeviceID)
                If Not (IsNothing(oResponder)) Then
                    sDeviceID = oResponder.AnonymousID
                End If
            End If
        End If
        If Feedback = "?" Then
            Feedback = ""
            ControlModule.m_oSession.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, Feedback, sDeviceID, ""))
        Else
            If Not ControlModule.m_oSession Is Nothing Then
                ControlModule.m_oSession.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, Feedback, sDeviceID, ""))
            End If
        End If
        ControlModule.messagingBridge.RaiseMessageReceived(sDeviceID, Feedback, timeStamp, TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER)
    End Sub

    ''' <summary>
    ''' Applies a whole-test answer list for one known participant. Each answer is matched to a
    ''' question by position, missing trailing answers count as empty, changed answers replace
    ''' stored ones, each question is rescored, and a SubmittedTestEvent closes the submission. A
    ''' versioned test treats ControlNumber as the version code and sends an unknown code to the
    ''' invalid-version list. FromXR converts letter answers to digits.
    ''' </summary>
    Private Sub ProcessNewTestData(ByVal Source As String,
                                   ByVal ControlNumber As String,
                                   ByVal DeviceID As String,
                                   ByVal Data() As String,
                                   Optional ByVal FromXR As Boolean = False)
        If oTest Is Nothing Then
            Exit Sub
        End If
        ' Devices without a participant are ignored entirely.
        If oTest.ParticipantList.Participants(DeviceID) Is Nothing Then
            Exit Sub
        End If

        Dim oParticipant As TTParticipant = oTest.ParticipantList.Participants(DeviceID)
        Dim i As Integer
        Dim oAnswers As New List(Of String)
        For i = 0 To Data.Length - 1
            oAnswers.Add(Data(i))
        Next
        ' With no responder registered, the first character after trimming is dropped and Val
        ' strips leading zeros, so "X07" becomes "7".
        If oTest.Responder(DeviceID) Is Nothing Then
            ControlNumber = Val(ControlNumber.Trim.Substring(1)).ToString
        End If
        ' The device's test index is kept so that every responder touched below carries it.
        Dim iIndex As Integer = 0
        Dim currDev As TTResponder = oTest.Responder(DeviceID)
        If Not currDev Is Nothing Then
            iIndex = currDev.DeviceTestIndex
        End If
        Dim oVersion As TTVersion = Nothing
        If oTest.HasVersions Then
            oVersion = oTest.Version(ControlNumber)
            If Not oVersion Is Nothing Then
                ' A recognized version marks the submission valid and removes the device from the
                ' invalid-version list before any answers are stored.
                oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitValid
                ControlModule.m_ofrmMain.qParticipants.Enqueue(oParticipant)
                frmInvalidVersion.RemoveInvalid(DeviceID)
                oParticipant.ValidVersionRef = oVersion
                currDev.SetVersion(oVersion)

                Dim sAnsw As String
                Dim oResponse As TTResponse

                ' The loop walks the version's questions, not the answer list, so surplus answers
                ' are ignored and absent ones become empty strings.
                For i = 0 To oVersion.QuestionCount - 1
                    If i < oAnswers.Count Then
                        sAnsw = oAnswers.Item(i)
                    Else
                        sAnsw = ""
                    End If
                    If FromXR Then
                        If oVersion.Questions(i).Base.BaseQuestionType = TTQuestionType.SingleResponse Then
                            If CType(oVersion.Questions(i).Base, MultiChoiceQuestion).TrueFalse Then
                                If sAnsw.StartsWith("T") OrElse sAnsw.StartsWith("A") Then
                                    sAnsw = "1"
                                ElseIf sAnsw.StartsWith("F") OrElse sAnsw.StartsWith("B") Then
                                    sAnsw = "2"
                                End If
                            Else
                                sAnsw = sAnsw.Replace("A", "1")
                                sAnsw = sAnsw.Replace("B", "2")
                                sAnsw = sAnsw.Replace("C", "3")
                                sAnsw = sAnsw.Replace("D", "4")
                                sAnsw = sAnsw.Replace("E", "5")
                                sAnsw = sAnsw.Replace("F", "6")
                                sAnsw = sAnsw.Replace("G", "7")
                                sAnsw = sAnsw.Replace("H", "8")
                                sAnsw = sAnsw.Replace("I", "9")
                                sAnsw = sAnsw.Replace("J", "0")
                            End If
                        End If
                    End If

                    oResponse = oVersion.Questions(i).Responses(DeviceID)

                    ' A non-empty answer is stored only when it differs from the stored raw
                    ' response, and for multi-response and priority-ranking questions the old
                    ' response is removed first. An empty answer over an existing response stores
                    ' an empty response in its place. An empty answer with nothing stored leaves
                    ' the question untouched.
                    If sAnsw <> "" And (oResponse Is Nothing OrElse _
                       (Not oResponse Is Nothing AndAlso oResponse.RawResponse <> sAnsw)) Then
                        If oVersion.Questions(i).TPQuestionType = TTQuestionType.MultiResponse OrElse _
                           oVersion.Questions(i).TPQuestionType = TTQuestionType.MultiResponse OrElse _
                           oVersion.Questions(i).TPQuestionType = TTQuestionType.PriorityRanking Then
                            oResponse = oVersion.Questions(i).Responses(DeviceID)
                            If Not oResponse Is Nothing Then
                                oResponse.Remove()
                            End If
                        End If
                        oResponse = oVersion.Questions(i).AddResponse(DeviceID, sAnsw, Now)
                    ElseIf sAnsw = "" And Not oResponse Is Nothing Then
                        oResponse = oVersion.Questions(i).AddResponse(DeviceID, "", Now)
                    End If
                    ' Whatever response is now current for the question is tied to this version,
                    ' this test index and the finalized state, then reported to the progress form.
                    If Not oResponse Is Nothing Then
                        oResponse.Responder.SetVersion(oVersion)
                        oResponse.Responder.DeviceTestIndex = iIndex
                        oResponse.Responder.TestState = TTResponder.TTTestState.Finalized
                        UpdateResponse(oResponse, i)
                    End If
                    ' Scoring runs for every question, even those whose answer did not change.
                    oVersion.Questions(i).Score()
                Next
                ParticipantInfoChanged(oParticipant)
            Else
                ' An unknown version code leaves the participant and its responses unchanged, and
                ' no SubmittedTestEvent is raised.
                frmInvalidVersion.AddInvalid(DeviceID, oParticipant)
                Exit Sub
            End If
        Else ' No versions
            ' Without versions, answers are matched to the questions of ControlModule.m_oSession
            ' rather than oTest.
            oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitValid
            ControlModule.m_ofrmMain.qParticipants.Enqueue(oParticipant)
            Dim sAnswer As String
            Dim oResponse As TTResponse
            For i = 0 To ControlModule.m_oSession.QuestionCount - 1
                If i < oAnswers.Count Then
                    sAnswer = oAnswers(i)
                Else
                    sAnswer = ""
                End If
                If FromXR Then
                    If ControlModule.m_oSession.Question(i).BaseQuestionType = TTQuestionType.SingleResponse Then
                        If CType(ControlModule.m_oSession.Question(i), MultiChoiceQuestion).TrueFalse Then
                            If sAnswer.StartsWith("T") OrElse sAnswer.StartsWith("A") Then
                                sAnswer = "1"
                            ElseIf sAnswer.StartsWith("F") OrElse sAnswer.StartsWith("B") Then
                                sAnswer = "2"
                            End If
                        Else
                            sAnswer = sAnswer.Replace("A", "1")
                            sAnswer = sAnswer.Replace("B", "2")
                            sAnswer = sAnswer.Replace("C", "3")
                            sAnswer = sAnswer.Replace("D", "4")
                            sAnswer = sAnswer.Replace("E", "5")
                            sAnswer = sAnswer.Replace("F", "6")
                            sAnswer = sAnswer.Replace("G", "7")
                            sAnswer = sAnswer.Replace("H", "8")
                            sAnswer = sAnswer.Replace("I", "9")
                            sAnswer = sAnswer.Replace("J", "0")
                        End If
                    End If
                End If
                oResponse = ControlModule.m_oSession.Question(i).Responses(DeviceID)
                ' The replace rules are the same as in the versioned branch, but the comparison
                ' uses the response's Response value instead of RawResponse.
                If sAnswer <> "" And (oResponse Is Nothing OrElse _
                   (Not oResponse Is Nothing AndAlso oResponse.Response <> sAnswer)) Then
                    If ControlModule.m_oSession.Question(i).TPQuestionType = TTQuestionType.MultiResponse OrElse _
                        ControlModule.m_oSession.Question(i).TPQuestionType = TTQuestionType.MultiResponse OrElse _
                        ControlModule.m_oSession.Question(i).TPQuestionType = TTQuestionType.PriorityRanking Then
                        oResponse = ControlModule.m_oSession.Question(i).Responses(DeviceID)
                        If Not oResponse Is Nothing Then oResponse.Remove()
                    End If
                    oResponse = ControlModule.m_oSession.Question(i).AddResponse(DeviceID, sAnswer, Now)
                ElseIf sAnswer = "" And Not oResponse Is Nothing Then
                    oResponse = ControlModule.m_oSession.Question(i).AddResponse(DeviceID, "", Now)
                End If
                If Not oResponse Is Nothing Then
                    oResponse.Responder.DeviceTestIndex = iIndex
                    oResponse.Responder.TestState = TTResponder.TTTestState.Finalized
                    UpdateResponse(oResponse, i)
                End If
                ControlModule.m_oSession.Question(i).Score()
            Next
        End If
        ' The event carries the version code for a versioned test and an empty code otherwise.
        ParticipantInfoChanged(oParticipant)
        If IsNothing(oVersion) Then
            ControlModule.m_oSession.AddEvent(New TTEvents.SubmittedTestEvent(oParticipant.AssignedDeviceID,
                                                                              ""))
        Else
            ControlModule.m_oSession.AddEvent(New TTEvents.SubmittedTestEvent(oParticipant.AssignedDeviceID,
                                                                              oVersion.Code))
        End If
    End Sub

    ''' <summary>
    ''' Accepts user data only for a participant whose responder has no user ID yet, so the first
    ''' details received win. The participant is then queued and reported.
    ''' </summary>
    Private Sub m_oResponseSource_NewUserData(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String, ByVal email As String) Handles m_oResponseSource.NewUserData
        Dim oParticipant As TTParticipant = ControlModule.m_oSession.ParticipantList.Participants(DeviceID)
        If Not oParticipant Is Nothing AndAlso Not oParticipant.Responder Is Nothing AndAlso _
           String.IsNullOrEmpty(oParticipant.Responder.UserID) Then
            oParticipant.Responder.AddUserData(FirstName, LastName, UserInfo, email)
            m_qParticipants.Enqueue(oParticipant)
            ParticipantInfoChanged(oParticipant)
        End If
    End Sub

    ''' <summary>
    ''' Both progress helpers queue an event on the progress form only while that form exists;
    ''' otherwise the change goes unreported.
    ''' </summary>
    Private Sub TestResponseReceived(ByRef Response As TTResponse, ByVal QuestionIndex As Integer)
        Dim oProgress As New AKProgress(Response, QuestionIndex)
        If ControlModule.m_ofrmProgress IsNot Nothing Then
            ControlModule.m_ofrmProgress.QueueEvent(oProgress)
        End If
    End Sub

    Private Sub TestResponseCleared(ByVal Participant As TTParticipant, ByVal QuestionIndex As Integer)
        Dim oProgress As New AKProgress(Participant, QuestionIndex)
        If ControlModule.m_ofrmProgress IsNot Nothing Then
            ControlModule.m_ofrmProgress.QueueEvent(oProgress)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the main form's channel display and menu when receivers change. The pulse question
    ''' list is checked only when a self-paced pulse receiver is present.
    ''' </summary>
    Private Sub m_oChannelManager_DevicesChanged() Handles m_oChannelManager.DevicesChanged
        If ControlModule.m_ofrmMain IsNot Nothing Then
            ControlModule.m_ofrmMain.UpdateReceiverChannels()
            ControlModule.m_ofrmMain.ResponseWareEndedCheckDisableResponseWareMenu()
            If m_oResponseSource.HasSelfPacedPulseReceiver Then
                ControlModule.CheckPulseQuestionListWarning()
            End If
        End If
    End Sub

    Public Sub ParticipantInfoChanged(ByVal oParticipant As TTParticipant)
        If ControlModule.m_ofrmProgress IsNot Nothing Then
            Dim oProgress As New AKProgress(oParticipant)
            ControlModule.m_ofrmProgress.QueueEvent(oProgress)
        End If
    End Sub

    Public Sub UpdateResponse(ByVal oResponse As TTResponse, ByVal QuestionIndex As Integer)
        If oResponse IsNot Nothing AndAlso ControlModule.m_ofrmProgress IsNot Nothing Then
            Dim oProgress As New AKProgress(oResponse, QuestionIndex)
            ControlModule.m_ofrmProgress.QueueEvent(oProgress)
        End If
    End Sub

    ''' <summary>
    ''' Ignored until Initialize has supplied a source.
    ''' </summary>
    Public Sub SetParticipantList(ByVal oList As TTParticipantList)
        If m_oResponseSource IsNot Nothing Then
            m_oResponseSource.ParticipantList = oList
        End If
    End Sub

    ''' <summary>
    ''' Handles a whole-test submission from a device while polling. An unknown device gets a bare
    ''' responder, any earlier version on the device is cleared, and the answers go to
    ''' ProcessNewTestData with letter conversion on. The version code comes from the control string
    ''' minus its first character, otherwise from the device's version, otherwise from 0.
    ''' </summary>
    Private Sub m_oResponseSource_TestData(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Control As String, ByVal Data() As String) Handles m_oResponseSource.NewTestData
        If oTest Is Nothing OrElse Not IsPolling Then
            Exit Sub
        End If
        oTest.MakeDirty()
        Dim sNA As String = My.Resources.Localization.NA
        Dim oDevice As TTResponder
        Dim sNewID As String = LTrimZeros(DeviceID)

        ' The lookup uses the trimmed ID, but a new responder is created with the raw ID, and
        ' later calls pass oDevice.DeviceID.
        oDevice = oTest.Responder(sNewID)
        If oDevice Is Nothing Then
            'make dumb device
            oDevice = oTest.AddResponder(DeviceID, "", "", "", "")
        End If
        If Not oDevice Is Nothing Then
            oDevice.ClearVersion()
        End If
        If Not Control Is Nothing AndAlso Not Control = "" Then
            ProcessNewTestData(ReceiverID, Control.Substring(1).Trim, oDevice.DeviceID, Data, True)
        Else
            If Not oDevice.Version Is Nothing Then
                ProcessNewTestData(ReceiverID, oDevice.Version.Code, oDevice.DeviceID, Data, True)
            Else
                ProcessNewTestData(ReceiverID, 0, oDevice.DeviceID, Data, True)
            End If
        End If
        ' The device is finalized after processing, even when ProcessNewTestData returned early
        ' because the device had no participant.
        oDevice.TestState = TTResponder.TTTestState.Finalized
    End Sub

    ''' <summary>
    ''' Answers a device's request for question blocks. A device with stored login info is
    ''' registered as a responder with its names, user ID and version. A device still waiting for a
    ''' participant gets one. Then the question bytes for its version code, or for key "0" when it
    ''' has no version, are sent. A device that is neither logged in nor already a responder gets no
    ''' reply.
    ''' </summary>
    Friend Sub m_oResponseSource_NewTestBlock(ByVal e As NXTTestResponseEventArgs) Handles m_oResponseSource.NewTestBlock
        If oTest Is Nothing Then
            Exit Sub
        End If

        TestSemaphore.WaitOne()

        Dim selectedItem As TKLoginInfo = Nothing
        Try
            oTest.MakeDirty()
            Dim sNewID As String = LTrimZeros(e.DeviceId)

            ' Login info gathered during the login messages becomes a responder here, so a device
            ' that finished logging in is registered before its blocks are sent.
            If TKLoginInfo.Contains(sNewID) Then
                selectedItem = TKLoginInfo.GetInfo(sNewID)
                oTest.AddResponder(sNewID, selectedItem.FirstName,
                                   selectedItem.LastName, selectedItem.UserId, "")

                If selectedItem.Version IsNot Nothing Then
                    oTest.Responder(sNewID).SetVersion(selectedItem.Version)
                End If
            End If

            If oTest.Responder(sNewID) IsNot Nothing Then
                ' A device still in the user-ID buffer gets its participant here, before the
                ' blocks go out.
                If m_oUserIDBuffer.Contains(sNewID) Then
                    m_oUserIDBuffer.Remove(sNewID)
                    Dim oPart As TTParticipant = oTest.ParticipantList.CheckAddParticipant(e.DeviceId)
                    If Not oPart Is Nothing Then
                        m_qParticipants.Enqueue(oPart)
                    End If
                End If

                If oTest.Responder(sNewID).Version IsNot Nothing Then
                    m_oResponseSource.SendTestBlock(e.DeviceId, e.SubCommand,
                                                    oVersionBytes(oTest.Responder(sNewID).Version.Code))
                Else
                    m_oResponseSource.SendTestBlock(e.DeviceId, e.SubCommand,
                                                    oVersionBytes(0))
                End If
            End If
        Catch ex As Exception

        Finally
            ' Released in Finally, so an exception from a missing version key or a failed send is
            ' dropped without blocking the other handlers.
            TestSemaphore.Release()
        End Try
    End Sub

    ''' <summary>
    ''' Registers a device that has finished logging in. It reuses the existing responder or builds
    ''' one from the login info, adds it to the participant list, marks the participant in progress
    ''' and queues it. The oParticipant argument is only overwritten locally, so callers may pass
    ''' Nothing.
    ''' </summary>
    Private Sub SetLogin(ByVal sDeviceID As String, ByVal oParticipant As TTParticipant,
                         ByVal Info As TKLoginInfo)
        Dim oDevice As TTResponder = oTest.Responder(sDeviceID)
        If oDevice Is Nothing Then
            oDevice = New TTResponder(oTest)
            oDevice.DeviceID = Info.DeviceId
            oDevice.AddUserData(Info.FirstName, Info.LastName, Info.UserId, Nothing)
        End If

        oParticipant = oTest.ParticipantList.AddParticipant(oDevice, False)
        oParticipant.TestSubmitStatus = TTSubmitStatus.InProgress
        m_qParticipants.Enqueue(oParticipant)
    End Sub

    ''' <summary>
    ''' Clears a device out of the running test. Its login info and responder are removed, and it
    ''' goes back into oDeviceBuffer so its next login raises a join event again. Its participant
    ''' returns to not submitted and is reported, and a ClearedTestEvent is recorded. Devices
    ''' without a participant are ignored.
    ''' </summary>
    Friend Sub ClearDeviceOut(ByVal deviceId As String)
        If oTest Is Nothing OrElse oTest.ParticipantList Is Nothing OrElse
                oTest.ParticipantList.Participants(deviceId) Is Nothing Then
            Exit Sub
        End If
        If TKLoginInfo.Contains(deviceId) Then
            TKLoginInfo.Remove(deviceId)
        End If
        Dim oParticipant As TTParticipant = oTest.ParticipantList.Participants(deviceId)
        oTest.RemoveResponder(deviceId)

        If Not oDeviceBuffer.Contains(deviceId) Then
            oDeviceBuffer.Add(deviceId)
        End If

        If oParticipant IsNot Nothing Then
            oParticipant.TestSubmitStatus = TTSubmitStatus.NoSubmit
            m_qParticipants.Enqueue(oParticipant)
            ParticipantInfoChanged(oParticipant)
        End If
        ControlModule.m_oSession.AddEvent(New TTEvents.ClearedTestEvent(deviceId))
    End Sub

    ''' <summary>
    ''' Handles the self-paced login conversation, one message per device, dispatched on SubCommand.
    ''' Each branch reads or updates the device's TKLoginInfo entry and replies through the response
    ''' source using the module-level test settings. Messages are ignored once polling has stopped.
    ''' </summary>
    Friend Sub m_oResponseSource_NewTestMessage(ByVal e As NXTTestResponseEventArgs) Handles m_oResponseSource.NewTestMessage
        If oTest Is Nothing Then
            Exit Sub
        End If

        ' Held for the whole message so that login-state changes cannot interleave with answers or
        ' block requests.
        TestSemaphore.WaitOne()

        Try
            If Not m_oResponseSource.IsPolling Then
                Exit Sub
            End If
            oTest.MakeDirty()
            Dim oInfo As TKLoginInfo = Nothing
            Dim send_id As String = LTrimZeros(e.DeviceId)
            Dim user_id As String = send_id
            ' The input mode follows each device's participant: numeric stored user info asks for
            ' a numeric ID, anything else for an alphanumeric one. Devices without a participant
            ' use the mode set by StartTestPolling.
            Dim userInput As UserIDInput = eUserIDInput
            Dim checkPart As TTParticipant = oTest.Participants(send_id)

            If checkPart IsNot Nothing Then
                'If possible to make integer, Numeric, Else Alphanumeric
                If IsNumeric(checkPart.Userinfo) Then
                    userInput = UserIDInput.Numeric
                Else
                    userInput = UserIDInput.Alphanumeric
                End If
            End If

            ' Anonymous tests log events under the participant's assigned device ID instead of the
            ' hardware ID, or under an empty ID when there is no participant.
            If oTest.IsAnonymous Then
                If Not IsNothing(checkPart) Then
                    user_id = checkPart.AssignedDeviceID
                Else
                    user_id = ""
                End If
            End If

            Select Case e.SubCommand
                ' Marks the participant in progress. When login info exists, it registers the
                ' responder with its names, version and test index in the LoggedIn state, and a
                ' device still in oDeviceBuffer raises its JoinedTestEvent here. Devices without a
                ' participant are ignored.
                Case &HE1
                    If oTest Is Nothing OrElse oTest.ParticipantList Is Nothing OrElse
                            oTest.ParticipantList.Participants(e.DeviceId) Is Nothing Then
                        Exit Sub
                    End If
                    Dim oPart As TTParticipant = oTest.ParticipantList.Participants(e.DeviceId)
                    oPart.TestSubmitStatus = TTSubmitStatus.InProgress
                    If TKLoginInfo.Contains(send_id) Then
                        oInfo = TKLoginInfo.GetInfo(send_id)
                        oTest.AddResponder(oInfo.DeviceId, oInfo.FirstName, oInfo.LastName,
                                            oInfo.UserId, "")

                        If oInfo.Version IsNot Nothing Then
                            oTest.Responder(send_id).SetVersion(oInfo.Version)
                        End If
                        oTest.Responder(send_id).DeviceTestIndex = oInfo.DeviceTestIndex
                        oTest.Responder(send_id).TestState = TTResponder.TTTestState.LoggedIn
                        If oDeviceBuffer.Contains(send_id) Then
                            oDeviceBuffer.Remove(send_id)
                            If oInfo.Version IsNot Nothing Then
                                ControlModule.m_oSession.AddEvent(New TTEvents.JoinedTestEvent(user_id, oInfo.Version.Code))
                            Else
                                ControlModule.m_oSession.AddEvent(New TTEvents.JoinedTestEvent(user_id, ""))
                            End If
                        End If
                    End If
                ' Clears the device the same way ClearDeviceOut does, but records no
                ' ClearedTestEvent.
                Case &HE2
                    If oTest Is Nothing OrElse oTest.ParticipantList Is Nothing OrElse
                            oTest.ParticipantList.Participants(e.DeviceId) Is Nothing Then
                        Exit Sub
                    End If
                    If TKLoginInfo.Contains(send_id) Then
                        TKLoginInfo.Remove(send_id)
                    End If
                    Dim oParticipant As TTParticipant = oTest.ParticipantList.Participants(send_id)
                    oTest.RemoveResponder(send_id)

                    If Not oDeviceBuffer.Contains(send_id) Then
                        oDeviceBuffer.Add(send_id)
                    End If

                    If Not oParticipant Is Nothing Then
                        oParticipant.TestSubmitStatus = TTSubmitStatus.NoSubmit
                        m_qParticipants.Enqueue(oParticipant)
                        ParticipantInfoChanged(oParticipant)
                    End If
                ' Works like &HE1 but leaves the responder Provisional. It also creates a pending
                ' participant from the user-ID buffer, raises the join event if it is still owed,
                ' and always records an EnteredTestEvent with the login info's version code.
                Case &HE3
                    If TKLoginInfo.Contains(send_id) Then
                        oInfo = TKLoginInfo.GetInfo(send_id)
                        oTest.AddResponder(oInfo.DeviceId, oInfo.FirstName, oInfo.LastName,
                                            oInfo.UserId, "")
                        If oInfo.Version IsNot Nothing Then
                            oTest.Responder(send_id).SetVersion(oInfo.Version)
                        End If
                        oTest.Responder(send_id).DeviceTestIndex = oInfo.DeviceTestIndex
                        oTest.Responder(send_id).TestState = TTResponder.TTTestState.Provisional
                    End If
                    If m_oUserIDBuffer.Contains(send_id) Then
                        m_oUserIDBuffer.Remove(send_id)
                        Dim oPart As TTParticipant = oTest.ParticipantList.CheckAddParticipant(e.DeviceId)
                        If Not oPart Is Nothing Then
                            m_qParticipants.Enqueue(oPart)
                        End If
                    End If

                    If oDeviceBuffer.Contains(send_id) Then
                        oDeviceBuffer.Remove(send_id)
                        If Not oInfo.Version Is Nothing Then
                            ControlModule.m_oSession.AddEvent(New TTEvents.JoinedTestEvent(user_id, oInfo.Version.Code))
                        Else
                            ControlModule.m_oSession.AddEvent(New TTEvents.JoinedTestEvent(user_id, ""))
                        End If
                    End If

                    If Not oInfo.Version Is Nothing Then
                        ControlModule.m_oSession.AddEvent(New TTEvents.EnteredTestEvent(user_id, oInfo.Version.Code))
                    Else
                        ControlModule.m_oSession.AddEvent(New TTEvents.EnteredTestEvent(user_id, ""))
                    End If

                ' Test start. It reads a three-character language code from bytes 11 to 13 and
                ' builds a Version from bytes 8 to 10, sets the device's language, and clears the
                ' device from the invalid-response list. e.Status holds the test index the device
                ' reports, and which TestStartMode the reply uses depends on how that index
                ' compares with the responder's.
                Case &HF1
                    'version number being returned as string
                    Dim sLanguage As String = System.Text.ASCIIEncoding.ASCII.GetString(e.Data, 11, 3)
                    Dim oVer As New Version(CInt(e.Data(8)), CInt(e.Data(9)), CInt(e.Data(10)))

                    m_oResponseSource.SetLanguage(e.DeviceId, sLanguage)
                    frmInvalidResponse.RemoveInvalid(e.DeviceId)

                    ' A responder left in the Invalid state is removed and its participant reset
                    ' to not submitted, so the device is handled as new below.
                    Dim oInvalid As TTResponder = oTest.Responder(send_id)
                    If Not oInvalid Is Nothing AndAlso oInvalid.TestState = ResponderStates.Invalid Then
                        Dim oPart As TTParticipant = oInvalid.Participant
                        If Not oPart Is Nothing Then
                            oPart.TestSubmitStatus = TTSubmitStatus.NoSubmit
                            m_qParticipants.Enqueue(oPart)
                            ParticipantInfoChanged(oPart)
                        End If
                        oTest.RemoveResponder(send_id)
                        oInvalid = Nothing
                    End If

                    ' The device reports a nonzero index and a responder exists. If the index
                    ' matches, the reply is UnknownDevice while the responder is Provisional or
                    ' LoggedIn and KnownDevice otherwise, with the stored index. If it differs,
                    ' the reply is ClearDevice with the device's own index.
                    If Not oInvalid Is Nothing AndAlso Val(e.Status) <> 0 Then
                        If Val(e.Status) = oInvalid.DeviceTestIndex Then 'Same test, same device
                            If oInvalid.TestState = TTResponder.TTTestState.Provisional OrElse
                               oInvalid.TestState = TTResponder.TTTestState.LoggedIn Then

                                m_oResponseSource.SendTestStartResponse(e.DeviceId, bRequestVersion,
                                                                        bUseHighStakes, eStudentIDRequest,
                                                                        eResultMode, userInput, eVersionInput, bNameVerify, bTimed, bWipe,
                                                                        iTotalSeconds, TestStartMode.UnknownDevice,
                                                                        oInvalid.DeviceTestIndex)
                            Else
                                m_oResponseSource.SendTestStartResponse(e.DeviceId, bRequestVersion,
                                                                        bUseHighStakes, eStudentIDRequest,
                                                                        eResultMode, userInput, eVersionInput, bNameVerify, bTimed, bWipe,
                                                                        iTotalSeconds, TestStartMode.KnownDevice,
                                                                        oInvalid.DeviceTestIndex)
                            End If
                        Else 'Different Test
                            m_oResponseSource.SendTestStartResponse(e.DeviceId, bRequestVersion,
                                                                    bUseHighStakes, eStudentIDRequest,
                                                                    eResultMode, userInput, eVersionInput, bNameVerify, bTimed, bWipe,
                                                                    iTotalSeconds, TestStartMode.ClearDevice,
                                                                    CInt(Val(e.Status)))
                        End If
                    Else ' New test
                        ' A device that reports no index while its responder exists and is not
                        ' LoggedIn is told ClearDevice, and nothing else changes.
                        If Val(e.Status) = 0 AndAlso Not oInvalid Is Nothing AndAlso oInvalid.TestState <> TTResponder.TTTestState.LoggedIn Then
                            m_oResponseSource.SendTestStartResponse(e.DeviceId, bRequestVersion, bUseHighStakes, eStudentIDRequest, eResultMode, userInput, eVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, TestStartMode.ClearDevice, CInt(Val(e.Status)))
                            Exit Sub
                        End If
                        'increment and pass it back in teststartresponse before testinfo request
                        Dim iNewTestIndex As Integer = 0
                        ' The next index is the reported one plus one, with 999999 wrapping to 1.
                        ' A reported "41" gives 42, and "0" gives 1.
                        If Val(e.Status) = 999999 Then
                            iNewTestIndex = 1
                        Else
                            iNewTestIndex = CInt(Val(e.Status) + 1)
                        End If

                        Dim iStartMode As TestStartMode
                        ' When a student ID is requested, the device is always queued for a
                        ' participant. When it is not, the device is queued only if the
                        ' participant list can take it, and otherwise it is told ClearDevice.
                        If eStudentIDRequest <> StudentIDMode.NoTest Then
                            If Not m_oUserIDBuffer.Contains(send_id) Then
                                m_oUserIDBuffer.Add(send_id)
                            End If
                            iStartMode = TestStartMode.UnknownDevice
                        Else
                            If oTest.ParticipantList.CanAddParticipant(e.DeviceId) Then
                                m_oUserIDBuffer.Add(send_id)
                                iStartMode = TestStartMode.UnknownDevice
                            Else
                                iStartMode = TestStartMode.ClearDevice
                            End If
                        End If
                        ' Login info is created or reused, then reset for the new index with no
                        ' version, so a restarted device chooses its version again.
                        If TKLoginInfo.Contains(send_id) Then
                            oInfo = TKLoginInfo.GetInfo(send_id)
                        Else
                            oInfo = TKLoginInfo.Add(send_id)
                        End If

                        oInfo.DeviceId = send_id
                        oInfo.DeviceTestIndex = iNewTestIndex
                        oInfo.Version = Nothing
                        ' A test without versions never asks for a version, and when no student ID
                        ' is asked it logs the device in at once. A test with fewer than two
                        ' versions assigns oTest.Version(0) without asking. Two or more versions
                        ' make the device ask.
                        If Not oTest.HasVersions Then
                            bRequestVersion = False
                            If eStudentIDRequest = StudentIDMode.NoTest Then
                                SetLogin(send_id, oTest.ParticipantList.Participants(send_id), oInfo)
                            End If
                        Else ' Test has versions
                            If oTest.VersionCount < 2 Then
                                bRequestVersion = False
                                oInfo.Version = oTest.Version(0)
                            Else
                                bRequestVersion = True
                            End If
                        End If
                        ' Added so that the first login or answer after this start raises the join
                        ' or enter event.
                        If Not oDeviceBuffer.Contains(send_id) Then
                            oDeviceBuffer.Add(send_id)
                        End If
                        m_oResponseSource.SendTestStartResponse(e.DeviceId, bRequestVersion, bUseHighStakes, eStudentIDRequest, eResultMode, userInput, eVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, iStartMode, oInfo.DeviceTestIndex)
                    End If
                Case &HF2    'version selected
                    If Not TKLoginInfo.Contains(send_id) Then
                        Exit Sub
                    End If
                    oInfo = TKLoginInfo.GetInfo(send_id)

                    ' The whole payload is read as ASCII and trimmed. Leading zeros are then
                    ' stripped while keeping a lone "0", so "007" becomes "7" and "000" becomes
                    ' "0".
                    Dim iLen As Integer = e.Data.Length
                    Dim newversion As String = Trim(System.Text.ASCIIEncoding.ASCII.GetString(e.Data, 0, iLen))

                    Dim iQuestionCount As Integer = oTest.QuestionCount
                    While newversion.Length > 0 AndAlso newversion.Chars(0) = "0"
                        If newversion.Length = 1 AndAlso newversion = "0" Then
                            Exit While
                        Else
                            newversion = newversion.Remove(0, 1)
                        End If
                    End While
                    ' The choice is accepted only for a known, non-empty, numeric code whose
                    ' version has questions. The reply carries that version's question count when
                    ' accepted and the test's count otherwise.
                    Dim bContains As Boolean = oTest.ContainsVersion(newversion)
                    If newversion = "" OrElse Not IsNumeric(newversion) Then
                        bContains = False
                    End If
                    'If the version exist but the question list is empty, then show the "This version is not available" message on the device.
                    If bContains AndAlso (oTest.Version(newversion).QuestionCount = 0) Then bContains = False
                    If bContains Then
                        oInfo.Version = oTest.Version(newversion)
                        iQuestionCount = oInfo.Version.QuestionCount
                        ' Without student ID entry, choosing a version completes the login.
                        If eStudentIDRequest = StudentIDMode.NoTest Then
                            SetLogin(send_id, oTest.ParticipantList.Participants(send_id), oInfo)
                        End If
                    End If
                    m_oResponseSource.SendTestVersionResponse(e.DeviceId, bRequestVersion, bUseHighStakes, eStudentIDRequest, eResultMode, userInput, eVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, bContains, iQuestionCount)

                Case &HF3 'id
                    Dim iLen As Integer = e.Data.Length
                    ' The ID bytes are decoded with the NXT character map from DeviceLanguage and
                    ' trimmed. A device without login info is always refused.
                    Dim sUserID As String = Trim(DeviceLanguage.BuildString(e.Data, DeviceLanguage.GetNXTMap(), 0, iLen))

                    Dim bUnique As Boolean
                    Dim oPart As TTParticipant = Nothing
                    If TKLoginInfo.Contains(send_id) Then
                        oInfo = TKLoginInfo.GetInfo(send_id)
                        oInfo.UserId = sUserID
                        If Not oDeviceBuffer.Contains(send_id) Then
                            oDeviceBuffer.Add(send_id)
                        End If
                        If m_oUserIDBuffer.Contains(send_id) Then m_oUserIDBuffer.Remove(send_id)
                        ' With an enforced, named, non-automatic participant list, the ID must
                        ' belong to a listed participant who is either unassigned or already
                        ' assigned to this device. For example, an ID held by a participant
                        ' assigned to device 12 is refused on device 15. Otherwise every ID is
                        ' accepted, and SetLogin receives Nothing as the participant.
                        If oTest.ParticipantList.EnforceParticipantList AndAlso Not oTest.IsAutoList AndAlso Not oTest.IsAnonymous Then
                            oPart = oTest.ParticipantList.FindParticipantByUserID(sUserID)
                            If oPart Is Nothing Then
                                bUnique = False
                            Else
                                If Not String.IsNullOrEmpty(oPart.AssignedDeviceID) Then
                                    If oPart.AssignedDeviceID = oInfo.DeviceId Then
                                        bUnique = True
                                    Else
                                        bUnique = False
                                    End If
                                Else
                                    bUnique = True
                                End If
                            End If
                        Else
                            bUnique = True
                        End If
                        If bUnique Then
                            SetLogin(send_id, oPart, oInfo)
                        End If
                    Else
                        bUnique = False
                    End If

                    ' The verify reply carries the question count of the device's chosen version
                    ' when that version is known, and the test's count otherwise.
                    Dim iNum As Integer = oTest.QuestionCount
                    If oTest.HasVersions AndAlso TKLoginInfo.Contains(send_id) AndAlso Not TKLoginInfo.GetInfo(send_id).Version Is Nothing Then
                        iNum = TKLoginInfo.GetInfo(send_id).Version.QuestionCount
                    Else
                        iNum = oTest.QuestionCount
                    End If
                    m_oResponseSource.SendTestUserIDVerifyResponse(e.DeviceId, bRequestVersion, bUseHighStakes, eStudentIDRequest, eResultMode, userInput, eVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, bUnique, iNum)
                Case &HF4 'blocks
                    Dim iNum As Integer = oTest.QuestionCount
                    ' The reply carries the question count of the login info's version for a
                    ' versioned test with login info, and the test's count otherwise.
                    If oTest.HasVersions AndAlso TKLoginInfo.Contains(send_id) Then
                        iNum = TKLoginInfo.GetInfo(send_id).Version.QuestionCount
                    Else
                        iNum = oTest.QuestionCount
                    End If

                    m_oResponseSource.SendTestInfoResponse(e.DeviceId, bRequestVersion, bUseHighStakes, eStudentIDRequest, eResultMode, userInput, eVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, TestStartMode.KnownDevice, iNum)
                Case &HF5 'description
                    Dim sLongName As String
                    If oTest IsNot Nothing Then
                        'For nXT requirements
                        'Description limited to 16 Characters
                        sLongName = ControlModule.m_QuestionListName
                    Else
                        sLongName = ""
                    End If
                    ' Names longer than 16 characters are cut to 13 characters plus "...", so a
                    ' 20-character name becomes exactly 16 characters.
                    If sLongName.Length > 16 Then
                        sLongName = sLongName.Substring(0, 13) & "..."
                    End If

                    m_oResponseSource.SendTestDescriptionResponse(e.DeviceId, bRequestVersion, bUseHighStakes, _
                                                                  eStudentIDRequest, eResultMode, userInput, eVersionInput, _
                                                                  bNameVerify, bTimed, bWipe, TestStartMode.KnownDevice, _
                                                                  m_oResponseSource.BuildStringDown(sLongName, _
                                                                    m_oResponseSource.GetLanguageLookup(e.DeviceId)))

                ' Builds the results text chosen by the completion setting; None and unknown
                ' values leave the localized N/A text. The combined points-and-percentage text
                ' puts the percentage on a second line.
                Case &HF6
                    Dim sResults As String = My.Resources.Localization.NA
                    If oTest.ParticipantList.Participants(e.DeviceId) Is Nothing Then
                        Exit Sub
                    End If
                    Select Case iTestComplete
                        Case NXTTestComplete.PointTotal
                            sResults = My.Resources.Localization.PointsColon & CalculatePoints(oTest.ParticipantList.Participants(e.DeviceId))
                        Case NXTTestComplete.Percentage
                            sResults = My.Resources.Localization.PercentColon & CalculatePercentage(oTest.ParticipantList.Participants(e.DeviceId))
                        Case NXTTestComplete.PointTotalPercentage
                            sResults = My.Resources.Localization.PtsColon & CalculatePoints(oTest.ParticipantList.Participants(e.DeviceId)) & vbCrLf & _
                                        CalculatePercentage(oTest.ParticipantList.Participants(e.DeviceId))
                        Case NXTTestComplete.Custom
                            sResults = sCustomTestCompleteMessage

                    End Select
                    Dim sBlocks() As String
                    ' Text longer than 16 characters is split into two blocks. The split point is
                    ' the last whitespace between indexes 10 and 15, and that whitespace starts
                    ' the second block; if none is found, the loop ends at 9 and the split falls
                    ' at 15. For a 20-character text whose only space is at index 12, the blocks
                    ' are 12 and 8 characters long. Line breaks count as whitespace.
                    If sResults.Length > 16 Then
                        ReDim sBlocks(1)
                        Dim ascii() As Char = sResults.ToCharArray
                        Dim i As Integer = 15
                        While i >= 10
                            If Char.IsWhiteSpace(ascii(i)) Then Exit While
                            i -= 1
                        End While
                        If i = 9 Then i = 15
                        sBlocks(0) = sResults.Substring(0, i)
                        sBlocks(1) = sResults.Substring(i)
                    Else
                        ReDim sBlocks(0)
                        sBlocks(0) = sResults
                    End If
                    ' Both lines are encoded with the device's language table before sending, and
                    ' a single line is paired with an empty second line.
                    Dim oLang As SortedList(Of Char, Byte) = m_oResponseSource.GetLanguageLookup(e.DeviceId)

                    If sBlocks.Length = 2 Then
                        'two lines
                        'Block 1
                        'Block 2
                        m_oResponseSource.SendTestResults(e.DeviceId, _
                                m_oResponseSource.BuildStringDown(sBlocks(0), oLang), _
                                m_oResponseSource.BuildStringDown(sBlocks(1), oLang))
                    ElseIf sBlocks.Length = 1 Then
                        'single line
                        'Block 1
                        'Blank
                        m_oResponseSource.SendTestResults(e.DeviceId, _
                                m_oResponseSource.BuildStringDown(sBlocks(0), oLang), _
                                m_oResponseSource.BuildStringDown("", oLang))
                    Else
                        'Blank
                        'Blank
                        m_oResponseSource.SendTestResults(e.DeviceId, _
                                m_oResponseSource.BuildStringDown("", oLang), _
                                m_oResponseSource.BuildStringDown("", oLang))
                    End If
            End Select
        Catch ex As Exception
        Finally
            TestSemaphore.Release()
        End Try
        ' Pumped once the semaphore is free: a test message dispatched from here waits on it.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Decodes one answer with the device's NXT map. e.Status is the one-based question number, so
    ''' status 3 stores the answer at question index 2.
    ''' </summary>
    Friend Sub m_oResponseSource_NewTestResponse(ByVal e As NXTTestResponseEventArgs) Handles m_oResponseSource.NewTestResponse
        Dim sResponse As String = Trim(m_oResponseSource.BuildString(e.Data, m_oResponseSource.GetNXTMap(e.DeviceId), 0, e.Data.Length))
        AddNewTestResponse(e.DeviceId, e.Status - 1, sResponse)
    End Sub

    ''' <summary>
    ''' Version given to pulse devices in a versioned test. ToggleTestStart passes it to pulse
    ''' polling, and new pulse responders adopt it.
    ''' </summary>
    Friend pulseVersion As TTVersion = Nothing
    ''' <summary>
    ''' Responders registered from pulse answers since the last ToggleTestStart; EndPolling
    ''' finalizes those that have answers.
    ''' </summary>
    Private pulseDevices As New List(Of TTResponder)
    ''' <summary>
    ''' Pulse devices need no login. An unknown device gets a bare LoggedIn responder with index 0,
    ''' plus pulseVersion for a versioned test, before its one-based question number is turned into
    ''' an index.
    ''' </summary>
    Private Sub m_oResponseSource_NewTestPulseResponse(ByVal Source As String, ByVal DeviceID As String, ByVal Question As Integer, ByVal Response As String) Handles m_oResponseSource.NewTestPulseResponse
        If oTest Is Nothing Then
            Exit Sub
        End If

        If oTest.Responder(DeviceID) Is Nothing Then
            Dim pulse As TTResponder = oTest.AddResponder(DeviceID, "", "", "", "")
            If oTest.HasVersions Then
                pulse.SetVersion(pulseVersion)
            End If
            pulse.DeviceTestIndex = 0
            pulse.TestState = TTResponder.TTTestState.LoggedIn
            pulseDevices.Add(pulse)
            ParticipantInfoChanged(pulse.Participant)
        End If

        AddNewTestResponse(DeviceID, Question - 1, Response)
    End Sub

    ''' <summary>
    ''' Stores one answer from a known responder as a provisional response, then rescores the
    ''' question and reports progress. The first answer from a device still in oDeviceBuffer records
    ''' its EnteredTestEvent. Answers from unknown devices go to the invalid-response list, and a
    ''' responder without a participant is ignored.
    ''' </summary>
    Friend Sub AddNewTestResponse(deviceId As String, questionIndex As Integer, response As String)
        If oTest Is Nothing Then
            Exit Sub
        End If
        TestSemaphore.WaitOne()

        Try
            oTest.MakeDirty()
            Dim newResponse As TTResponse
            Dim data As String
            Dim dev As TTResponder = oTest.Responder(deviceId)
            If dev IsNot Nothing Then

                Dim userId As String = LTrimZeros(deviceId)
                Dim eventId As String = userId

                If oDeviceBuffer.Contains(userId) Then
                    oDeviceBuffer.Remove(userId)
                    If oTest.IsAnonymous Then
                        eventId = dev.AnonymousID
                    End If
                    ControlModule.m_oSession.AddEvent(New TTEvents.EnteredTestEvent(eventId,
                                                                                    dev.Version.Code))
                End If

                ' The test index from login info replaces the responder's own, so the responder
                ' carries the index assigned at test start.
                If TKLoginInfo.Contains(userId) Then
                    dev.DeviceTestIndex = TKLoginInfo.GetInfo(userId).DeviceTestIndex
                End If
                dev.TestState = TTResponder.TTTestState.Provisional

                data = response
                Dim oPart As TTParticipant = oTest.ParticipantList.Participants(userId)
                If oPart Is Nothing Then
                    Exit Sub
                End If
                oPart.TestSubmitStatus = TTSubmitStatus.InProgress

                Dim oQ As ITTQuestion

                ' For a versioned test, the question is looked up by index within the device's
                ' version, and the participant is tied to that version so CalculatePercentage uses
                ' that version's points.
                If oTest.HasVersions Then
                    Dim vr As TTVersion = oTest.Version(dev.Version.Code)
                    Dim vq As TTVersionedQuestion = vr.Questions(questionIndex)
                    oQ = vq
                    oPart.ValidVersionRef = vr

                    'MultipleAnswer Clear the all the responses, if new response comes
                    If vq.TPQuestionType = TTQuestionType.MultiResponse OrElse
                        vq.TPQuestionType = TTQuestionType.MultiResponse OrElse
                        vq.TPQuestionType = TTQuestionType.PriorityRanking OrElse
                        vq.TPQuestionType = TTQuestionType.Matching Then
                        ' In this branch, matching questions lose their old response before the
                        ' new one is added, just like multi-response and priority-ranking
                        ' questions.
                        newResponse = vq.Responses(userId)
                        If (Not newResponse Is Nothing) Then
                            newResponse.Remove()
                        End If
                    End If

                    newResponse = vq.AddResponse(userId, data, Now)
                    If Not newResponse Is Nothing Then
                        newResponse.Responder.SetVersion(vr)
                        newResponse.Responder.DeviceTestIndex = dev.DeviceTestIndex
                        newResponse.Responder.TestState = TTResponder.TTTestState.Provisional
                    End If
                    vq.Score()
                Else
                    Dim q As TTQuestion = oTest.Question(questionIndex)
                    oQ = q
                    If q.TPQuestionType = TTQuestionType.MultiResponse OrElse
                        q.TPQuestionType = TTQuestionType.MultiResponse OrElse
                        q.TPQuestionType = TTQuestionType.PriorityRanking Then
                        ' For multi-response and priority ranking without versions, a non-empty
                        ' answer removes the old response only when at least one of its characters
                        ' is in the question's Valid set. For instance, with valid choices A to D,
                        ' "AX" replaces the old response while "XY" leaves it in place. An empty
                        ' answer always removes it. The unfiltered answer is still passed to
                        ' AddResponse.
                        If Not String.IsNullOrEmpty(data) Then
                            Dim sValidChoices As String = ""
                            Dim mq As MultiChoiceQuestion = CType(q, MultiChoiceQuestion)
                            For i As Integer = 0 To data.Length - 1
                                If mq.Valid.Contains(data.Chars(i)) Then
                                    sValidChoices &= data.Chars(i)
                                End If
                            Next

                            If Not String.IsNullOrEmpty(sValidChoices) Then
                                newResponse = q.Responses(userId)
                                If (Not newResponse Is Nothing) Then
                                    newResponse.Remove()
                                End If
                            End If
                        Else
                            newResponse = q.Responses(userId)
                            If (Not newResponse Is Nothing) Then
                                newResponse.Remove()
                            End If

                        End If
                    ElseIf q.TPQuestionType = TTQuestionType.Matching Then
                        newResponse = q.Responses(userId)
                        If (Not newResponse Is Nothing) Then
                            newResponse.Remove()
                        End If
                    End If

                    newResponse = q.AddResponse(userId, data, Now)
                    If Not newResponse Is Nothing Then newResponse.Responder.TestState = TTResponder.TTTestState.Provisional
                    q.Score()
                End If
                ' When AddResponse returns nothing and the question now holds no response for this
                ' device, progress shows the answer as cleared.
                If Not newResponse Is Nothing Then
                    TestResponseReceived(newResponse, questionIndex)
                ElseIf oQ.Base.Responses(userId) Is Nothing Then
                    TestResponseCleared(oPart, questionIndex)
                End If
                ' Queued on every stored answer so the participant's in-progress status reaches
                ' the main form.
                m_qParticipants.Enqueue(oPart)
            Else
                ' A responder that is not registered is reported as an invalid response, together
                ' with its participant if one exists.
                Dim sNewID As String = LTrimZeros(deviceId)
                If Not oTest Is Nothing Then
                    frmInvalidResponse.AddInvalid(sNewID, oTest.ParticipantList.Participants(sNewID))
                Else
                    frmInvalidResponse.AddInvalid(sNewID, Nothing)
                End If
            End If
        Catch ex As Exception
        Finally
            TestSemaphore.Release()
        End Try
    End Sub

    ''' <summary>
    ''' Handles a whole-test upload. The payload is split into one answer per question, decoded with
    ''' the device's NXT map, and handed to ProcessNewTestData under the device's version code, or
    ''' under 0 when it has none, all while the semaphore is held. Unknown devices are reported as
    ''' invalid responses.
    ''' </summary>
    Friend Sub m_oResponseSource_NewTestSend(ByVal e As NXTTestResponseEventArgs) Handles m_oResponseSource.NewTestSend
        If oTest Is Nothing OrElse Not IsPolling Then
            Exit Sub
        End If

        TestSemaphore.WaitOne()

        Try
            oTest.MakeDirty()
            Dim sResponse As String
            Dim iSub As Integer
            Dim iStart As Integer = 0
            Dim sUserResponse As String
            Dim lUserResponses As New List(Of String)
            Dim sCurrentQuestionNo As String
            Dim oDevice As TTResponder

            Dim newId As String = LTrimZeros(e.DeviceId)
            oDevice = oTest.Responder(newId)
            If Not oDevice Is Nothing Then
                sCurrentQuestionNo = "1"

                ' e.Status is the payload length, and byte 28 separates answers. Data x, 28, y,
                ' 28, z with status 5 yields three one-byte segments. After the loop iSub equals
                ' e.Status, so the final segment runs to the end of the payload.
                For iSub = 0 To e.Status - 1
                    If e.Data(iSub) = 28 Then
                        sResponse = Trim(m_oResponseSource.BuildString(e.Data, m_oResponseSource.GetNXTMap(e.DeviceId), iStart, iSub - iStart))
                        lUserResponses.Add(sResponse)
                        sCurrentQuestionNo = CStr(CDbl(sCurrentQuestionNo) + 1)
                        iStart = iSub + 1
                    End If
                Next
                sUserResponse = Trim(m_oResponseSource.BuildString(e.Data, m_oResponseSource.GetNXTMap(e.DeviceId), iStart, iSub - iStart))
                ' The final segment is kept unless it decodes to a single null character.
                If sUserResponse <> vbNullChar Then lUserResponses.Add(sUserResponse)

                Dim sAnswers(lUserResponses.Count - 1) As String
                For iSub = 0 To lUserResponses.Count - 1
                    sAnswers(iSub) = lUserResponses.Item(iSub)
                Next

                If Not oDevice.Version Is Nothing Then
                    ProcessNewTestData("", oDevice.Version.Code, oDevice.DeviceID, sAnswers)
                Else
                    ProcessNewTestData("", 0, oDevice.DeviceID, sAnswers)
                End If
                oDevice.TestState = TTResponder.TTTestState.Finalized
            Else
                If Not oTest Is Nothing Then
                    frmInvalidResponse.AddInvalid(e.DeviceId, oTest.ParticipantList.Participants(newId))
                Else
                    frmInvalidResponse.AddInvalid(e.DeviceId, Nothing)
                End If
            End If
        Catch ex As Exception
        Finally
            TestSemaphore.Release()
        End Try
    End Sub

    ''' <summary>
    ''' RunningPoints is returned as text, and a missing participant reports "0".
    ''' </summary>
    Private Function CalculatePoints(ByVal oParticipant As TTParticipant) As String
        If Not oParticipant Is Nothing Then
            Return oParticipant.RunningPoints
        Else
            Return "0"
        End If
    End Function

    ''' <summary>
    ''' Divides running points by the points available in the participant's version, or in the whole
    ''' test, and formats the percentage to two decimals. 17 of 20 points gives 85.00, and a zero
    ''' total or a missing participant gives 0.
    ''' </summary>
    Private Function CalculatePercentage(ByVal oParticipant As TTParticipant) As String
        If Not oParticipant Is Nothing Then
            Dim dbDenominator As Double = 0.0
            If (Not oParticipant.ValidVersionRef Is Nothing) Then
                dbDenominator = oParticipant.ValidVersionRef.CalculatedPoints
            Else
                dbDenominator = oTest.CalculatedPoints
            End If

            If dbDenominator = 0 Then
                ' Guard against the possibility of divide-by-zero operation
                Return DisplayString(My.Resources.Localization.XPercent, 0)
            End If

            Return DisplayString(My.Resources.Localization.XPercent,
                                 Format(oParticipant.RunningPoints / dbDenominator * 100, "0.00"))
        Else
            Return DisplayString(My.Resources.Localization.XPercent, 0)
        End If
    End Function

    ''' <summary>
    ''' Fills oVersionBytes with one question byte per question: a single array under key "0" for a
    ''' test with no versions, otherwise one array per version code. Clearing first lets a later
    ''' polling start rebuild the list without a duplicate-key exception from SortedList.Add.
    ''' </summary>
    Private Sub BuildQuestionBlocks(ByVal oTest As TTSession)
        Dim eAnswerCount As AnsCnt = AnsCnt.ZERO
        oVersionBytes.Clear()
        If oTest.VersionCount = 0 Then
            Dim b(oTest.QuestionCount - 1) As Byte
            For i As Integer = 0 To oTest.QuestionCount - 1
                eAnswerCount = GetAnswerCountEnum(oTest.Question(i))
                b(i) = SetbQuestion(oTest.Question(i), eAnswerCount)
            Next
            ' The integer 0 becomes the string key "0", the same key NewTestBlock reads for
            ' devices without a version.
            oVersionBytes.Add(0, b)
        Else
            For Each oVer As TTVersion In oTest.Versions
                Dim b(oVer.QuestionCount - 1) As Byte
                For i As Integer = 0 To oVer.QuestionCount - 1
                    eAnswerCount = GetAnswerCountEnum(oVer.Questions(i).Base)
                    b(i) = SetbQuestion(oVer.Questions(i).Base, eAnswerCount)
                Next
                oVersionBytes.Add(oVer.Code, b)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the question-type code to the answer-count nibble. A single-response question with five
    ''' choices and a plain numeric bullet style gives &amp;H2 + &amp;H50 = &amp;H52, and a
    ''' true/false question with AnswerCount 2 gives &amp;H3 + &amp;H20 = &amp;H23. Types not listed
    ''' fall back to the essay code.
    ''' </summary>
    Private Function SetbQuestion(ByVal oQuestion As TTQuestion, ByVal eAnswerCount As AnsCnt) As Byte
        Dim bToReturn As Byte = 0
        Select Case oQuestion.TPQuestionType
            Case TTQuestionType.Essay
                bToReturn = CType(&H6 + eAnswerCount, Byte)
            Case TTQuestionType.ShortAnswer
                bToReturn = CType(&H4 + eAnswerCount, Byte)
            Case TTQuestionType.Matching
                Dim match As MatchingQuestion = CType(oQuestion, MatchingQuestion)
                ' Matching uses the bullet style: letters give MULTI_ALPHA_DUP (&HB), NUMERIC_ZERO
                ' gives MULTI_NUM_BASE0_DUP (&H7), and any other style gives MULTI_NUM_DUP (&H8).
                If match.BulletStyle = TTBulletStyle.ALPHA_UPPER Or match.BulletStyle = TTBulletStyle.ALPHA_LOWER Then
                    bToReturn = CType(&HB + eAnswerCount, Byte)
                ElseIf match.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                    bToReturn = CType(&H7 + eAnswerCount, Byte)
                Else
                    bToReturn = CType(&H8 + eAnswerCount, Byte)
                End If
            Case TTQuestionType.MultiResponse, TTQuestionType.SingleResponse
                Dim multi As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                Select Case multi.TPQuestionType
                    Case TTQuestionType.SingleResponse
                        If multi.TrueFalse Then
                            bToReturn = CType(&H3 + eAnswerCount, Byte)
                        ElseIf multi.BulletStyle = TTBulletStyle.ALPHA_UPPER Or
                                multi.BulletStyle = TTBulletStyle.ALPHA_LOWER Then
                            bToReturn = CType(&H0 + eAnswerCount, Byte)
                        ElseIf multi.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                            bToReturn = CType(&H1 + eAnswerCount, Byte)
                        Else
                            bToReturn = CType(&H2 + eAnswerCount, Byte)
                        End If
                    Case TTQuestionType.MultiResponse
                        If multi.BulletStyle = TTBulletStyle.ALPHA_UPPER Or
                                multi.BulletStyle = TTBulletStyle.ALPHA_LOWER Then
                            bToReturn = CType(&HC + eAnswerCount, Byte)
                        ElseIf multi.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                            bToReturn = CType(&H9 + eAnswerCount, Byte)
                        Else
                            bToReturn = CType(&HA + eAnswerCount, Byte)
                        End If
                End Select
            Case TTQuestionType.Numeric
                bToReturn = CType(&H5 + eAnswerCount, Byte)
            Case TTQuestionType.PriorityRanking
                Dim pr As PriorityRankingQuestion = CType(oQuestion, PriorityRankingQuestion)
                ' Priority ranking with a response limit above 1 is coded like a multi-response
                ' question, and otherwise like a single-response one.
                If pr.ResponseLimit > 1 Then
                    If pr.BulletStyle = TTBulletStyle.ALPHA_UPPER Or
                    pr.BulletStyle = TTBulletStyle.ALPHA_LOWER Then
                        bToReturn = CType(&HC + eAnswerCount, Byte)
                    ElseIf pr.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                        bToReturn = CType(&H9 + eAnswerCount, Byte)
                    Else
                        bToReturn = CType(&HA + eAnswerCount, Byte)
                    End If
                Else
                    If pr.BulletStyle = TTBulletStyle.ALPHA_UPPER Or
                    pr.BulletStyle = TTBulletStyle.ALPHA_LOWER Then
                        bToReturn = CType(&H0 + eAnswerCount, Byte)
                    ElseIf pr.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                        bToReturn = CType(&H1 + eAnswerCount, Byte)
                    Else
                        bToReturn = CType(&H2 + eAnswerCount, Byte)
                    End If
                End If
            Case Else
                bToReturn = CType(&H6 + eAnswerCount, Byte)
        End Select
        Return bToReturn
    End Function

    ''' <summary>
    ''' For choice questions the count is the response limit when it is above 1, and the answer
    ''' count otherwise. Matching uses the response limit, and other types get ZERO. Only counts 2
    ''' to 9 map to their own value; anything else, including 0, 1 or 12, becomes TEN.
    ''' </summary>
    Private Function GetAnswerCountEnum(ByVal oQuestion As TTQuestion) As AnsCnt
        Dim iCount As Integer
        Select Case oQuestion.TPQuestionType
            Case TTQuestionType.SingleResponse, TTQuestionType.MultiResponse
                Dim mc As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                If mc.ResponseLimit > 1 Then
                    iCount = mc.ResponseLimit
                Else
                    iCount = mc.AnswerCount
                End If
            Case TTQuestionType.Matching
                iCount = CType(oQuestion, MatchingQuestion).ResponseLimit
            Case TTQuestionType.PriorityRanking
                Dim pr As PriorityRankingQuestion = CType(oQuestion, PriorityRankingQuestion)
                If pr.ResponseLimit > 1 Then
                    iCount = pr.ResponseLimit
                Else
                    iCount = pr.AnswerCount
                End If
            Case Else
                Return AnsCnt.ZERO
        End Select
        Select Case iCount
            Case 2
                Return AnsCnt.TWO
            Case 3
                Return AnsCnt.THREE
            Case 4
                Return AnsCnt.FOUR
            Case 5
                Return AnsCnt.FIVE
            Case 6
                Return AnsCnt.SIX
            Case 7
                Return AnsCnt.SEVEN
            Case 8
                Return AnsCnt.EIGHT
            Case 9
                Return AnsCnt.NINE
            Case Else
                Return AnsCnt.TEN
        End Select
    End Function

    ''' <summary>
    ''' Prepares module state for a new test, then starts device polling. It stores the modes,
    ''' result mode, custom message, buffers and test, and resets the device buffer and login store.
    ''' It seeds a login entry from each existing responder so a returning device keeps its names,
    ''' user ID, index and version, and builds the question bytes. Polling starts last, so early
    ''' device messages already see this state.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026")> _
   Public Sub StartTestPolling(ByRef qParticipants As Queue(Of TTParticipant), _
                          ByVal Test As TTSession, ByVal UserIDInput As Integer, _
                          ByVal StudentIDRequest As Integer, ByVal TestComplete As Integer, _
                          ByVal bResultsPrompt As Boolean, _
                          ByVal CustomTestCompleteMessage As String, _
                          ByVal UserIDBuffer As List(Of String), bQuestionEnabled As Boolean)

        eUserIDInput = CType(UserIDInput, UserIDInput)
        eStudentIDRequest = CType(StudentIDRequest, StudentIDMode)
        iTestComplete = TestComplete
        ' A completion setting of None turns results off whatever the prompt flag says.
        If iTestComplete = NXTTestComplete.None Then
            eResultMode = ResultsMode.NoResults
        Else
            If bResultsPrompt Then
                eResultMode = ResultsMode.PerQuestionConfirmation
            Else
                eResultMode = ResultsMode.AutoProgression
            End If
        End If
        sCustomTestCompleteMessage = CustomTestCompleteMessage

        ' Both collections are kept by reference, so the caller sees the entries the handlers add
        ' and remove.
        m_oUserIDBuffer = UserIDBuffer
        m_qParticipants = qParticipants

        oTest = Test
        oDeviceBuffer.Clear()
        TKLoginInfo.Clear()

        For Each r As TTResponder In oTest.Responders
            Dim info As TKLoginInfo = TKLoginInfo.Add(r.DeviceID)
            info.FirstName = r.FirstName
            info.LastName = r.LastName
            info.UserId = r.UserID
            info.DeviceTestIndex = r.DeviceTestIndex
            info.Version = r.Version
        Next

        BuildQuestionBlocks(oTest)

        m_oResponseSource.StartTestPolling(bQuestionEnabled)
    End Sub

    ''' <summary>
    ''' Only unsets the test, after which the device handlers exit early; the device source and the
    ''' buffers stay as they were.
    ''' </summary>
    Public Sub ClearTestInfo()
        oTest = Nothing
    End Sub

End Module
