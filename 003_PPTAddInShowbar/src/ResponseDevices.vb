' Connects a response source (hardware receivers, simulated devices and a remote presenter client)
' to the shared session held in ControlModule. Initialize must run first: it stores the source,
' applies settings and takes the source's channel manager and presenter object, and because these
' are WithEvents fields, their events reach the handlers below. StartPolling readies the session's
' current question and hands it to the source; NewResponse, NewPointResponse and ClearResponse
' then keep the question, the response counter label and the response grid current until
' EndPolling scores, saves and backs up the question. Incoming device IDs pass through NewDeviceID
' and are filtered by IsValidDevice or IsValidRWDevice, and admitted IDs are cached in
' oValidDevices until ResetSession or Terminate. Presenter-client requests are answered with small
' XML documents sent as ASCII bytes.
Imports Turning
Imports Lorvonia.TTSessionLibrary

Imports Turning.ResponseGrids


Module ResponseDevices
    ''' <summary>
    ''' Set by Initialize and cleared by Terminate. EndPolling, Capacity, PollingAvailable, the
    ''' message senders and the validators read it without a null check, so they can only be used
    ''' after Initialize.
    ''' </summary>
    Private WithEvents m_oResponseSource As Lorvonia.TTResponseSources.TTResponseSource
    ''' <summary>
    ''' Taken from the response source in Initialize so that DevicesChanged reaches
    ''' m_oChannelManager_DevicesChanged.
    ''' </summary>
    Private WithEvents m_oChannelManager As Lorvonia.TTResponseSources.TTChannelManager
    ''' <summary>
    ''' Taken from the response source in Initialize; every presenter-client request handler in the
    ''' PresenterWare region is wired to this field.
    ''' </summary>
    Friend WithEvents m_oPresenterware As Lorvonia.TTResponseSources.TTPresenterWare

    Private _bOverWriteUserData As Boolean
    ''' <summary>
    ''' The last question that EndPolling closed with at least one response, after it has been
    ''' scored and saved.
    ''' </summary>
    Private oLastQuestion As TTQuestion

    Private bPresenterCardShowHide As Boolean = True
    ''' <summary>
    ''' Time of the last accepted presenter-card key. Starting at DateTime.MinValue means the first
    ''' key press always passes the 500 ms check in presenterCardCheckTime.
    ''' </summary>
    Private oPresenterCardLastKeyPress As DateTime = DateTime.MinValue
    ''' <summary>
    ''' When True, EndPolling removes the trailing unanswered answers from the closed question and
    ''' then resets this flag to False.
    ''' </summary>
    Private m_bOnTheFlyTeamSlide As Boolean = False
    ''' <summary>
    ''' Reset to False at the end of the session-question StartPolling.
    ''' </summary>
    Private bPollingFromQuestionList As Boolean = False
    ''' <summary>
    ''' Result of the most recent EndPolling that actually closed a poll, exposed through
    ''' HasFreshData.
    ''' </summary>
    Private bHasFreshData As Boolean = False

    Private bCountdownTimerLastState As Boolean = True


    Private bUseDefaultQuestion As Boolean
    ''' <summary>
    ''' When set, feedback, chat and text responses go to this object instead of the session, and
    ''' its StartPolling and EndPolling events run the handlers near the end of the module. Set by
    ''' SetPollingObject and cleared by the session-question StartPolling.
    ''' </summary>
    Private WithEvents oPollingObject As TTUserControls.TTPollingObject
    ''' <summary>
    ''' Used as a set: the keys are admitted device IDs with leading zeros trimmed, and the values
    ''' are always empty strings. Its Count is what IsValidDevice compares against the licensed
    ''' Capacity.
    ''' </summary>
    Private oValidDevices As New Dictionary(Of String, String)


    ''' <summary>
    ''' Forwards the synchronizing object to the response source, which uses it to decide how events
    ''' are marshalled. Does nothing before Initialize.
    ''' </summary>
    Public Sub ChangeSyncObject(oSync As System.ComponentModel.ISynchronizeInvoke)
        If m_oResponseSource IsNot Nothing Then
            m_oResponseSource.ChangeSyncSource(oSync)
        End If
    End Sub
    ''' <summary>
    ''' Hands the participant list to the response source. Does nothing before Initialize.
    ''' </summary>
    Public Sub SetParticipantList(oList As TTSessionLibrary.TTParticipantList)
        If m_oResponseSource IsNot Nothing Then
            m_oResponseSource.ParticipantList = oList
        End If
    End Sub
    Public Sub SetPollTest(bIsPollTest As Boolean)
        If m_oResponseSource IsNot Nothing Then
            m_oResponseSource.PollTest = bIsPollTest
        End If
    End Sub
    ''' <summary>
    ''' Reports False when no source has been set, so callers can ask before Initialize.
    ''' </summary>
    Public ReadOnly Property PollTest() As Boolean
        Get
            If m_oResponseSource IsNot Nothing Then
                Return m_oResponseSource.PollTest
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' True when simulation is on or a real response source is present. Reads the source directly,
    ''' so it needs Initialize to have run.
    ''' </summary>
    Public ReadOnly Property PollingAvailable As Boolean
        Get
            If Not m_oResponseSource.UseSimulated AndAlso Not m_oResponseSource.HasResponseSource Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Runs a poll for a polling object instead of a slide question. It builds a new session and a
    ''' single-answer multiple-choice question from the object's title, bullet style and answers,
    ''' then starts the source polling on it with the object's override HTML.
    ''' </summary>
    Public Sub StartPolling(ByVal oPollObject As TTUserControls.TTPollingObject)

        Dim iCount As Integer
        ' Only the template fonts and sizes are copied from the live session, so the ad hoc
        ' question renders like the presentation's questions without being built against
        ' ControlModule.m_oSession.
        Dim oSession As New Lorvonia.TTSessionLibrary.TTSession
        oSession.Template.AnswerFont = ControlModule.m_oSession.Template.AnswerFont
        oSession.Template.AnswerFontSize = ControlModule.m_oSession.Template.AnswerFontSize
        oSession.Template.QuestionFont = ControlModule.m_oSession.Template.QuestionFont
        oSession.Template.QuestionFontSize = ControlModule.m_oSession.Template.QuestionFontSize
        oSession.Template.RationaleFont = ControlModule.m_oSession.Template.RationaleFont
        oSession.Template.RationaleFontSize = ControlModule.m_oSession.Template.RationaleFontSize
        oSession.Template.NarrativeFont = ControlModule.m_oSession.Template.NarrativeFont
        oSession.Template.NarrativeFontSize = ControlModule.m_oSession.Template.NarrativeFontSize

        Dim oQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
        oQuestion = New Lorvonia.TTSessionLibrary.MultiChoiceQuestion(oSession)
        ' A limit of 1 lets each device give one answer to this question.
        oQuestion.ResponseLimit = 1
        oQuestion.Text = oPollObject.Title
        oQuestion.BulletStyle = oPollObject.BulletStyle
        ' Copies answers 0 to AnswerCount - 1 in order. For example, a polling object with 3
        ' answers adds indexes 0, 1 and 2.
        For iCount = 0 To oPollObject.AnswerCount - 1
            oQuestion.AddAnswer(oPollObject.answer(iCount))
        Next
        m_oResponseSource.StartPolling(oQuestion, oPollObject.OverrideHTML)
        ' The live session still records the account's seat count, even though the question
        ' belongs to the new session.
        ControlModule.m_oSession.RuntimeSeatCount = Turning.Repository.Repository.UserAccount.SeatCount
    End Sub
    ''' <summary>
    ''' True when a polling object was set locally; otherwise the source's own flag is returned,
    ''' which needs Initialize.
    ''' </summary>
    Public ReadOnly Property HasPollingObject As Boolean
        Get
            If oPollingObject IsNot Nothing Then
                Return True
            Else
                Return m_oResponseSource.HasPollingObject
            End If

        End Get
    End Property
    Public Sub SetPollingObject(ByVal oPollObject As TTUserControls.TTPollingObject)
        oPollingObject = oPollObject
    End Sub
    ''' <summary>
    ''' This method and the next few pass straight through to the source and need Initialize to have
    ''' run.
    ''' </summary>
    Public Sub SendSessionMessage(Message As String)
        m_oResponseSource.SendSessionMessage(Message)
    End Sub
    Public Sub SendDeviceMessage(Destination As String, Message As String)
        m_oResponseSource.SendDeviceMessage(Destination, Message)
    End Sub
    Public ReadOnly Property ResponseWareHandle() As IntPtr
        Get
            Return m_oResponseSource.ResponseWareHandle
        End Get
    End Property
    Public Sub ShowResponseWare()
        m_oResponseSource.ShowResponseWareForm(Turning.Repository.Repository.FIPSEnabled)
    End Sub
    ''' <summary>
    ''' Closes the current poll and returns True only when a non-wager question with responses was
    ''' scored, saved and backed up. If no poll is open, it hides the response grid and returns
    ''' False, and bHasFreshData stays as it was.
    ''' </summary>
    Public Function EndPolling(Optional fromPollingObject As Boolean = False) As Boolean

        If Not IsPolling Then
            If ResponseGrids.m_oGrid IsNot Nothing Then ResponseGrids.m_oGrid.Hide()
            Return False
        End If
        ' The source gets EndPolling(True) for polling-object polls and for slide polls with no
        ' current question or zero responses. It gets the no-argument call only when a current
        ' question has at least one response.
        If fromPollingObject Then
            m_oResponseSource.EndPolling(True)
        ElseIf ControlModule.m_oSession.CurrentQuestion IsNot Nothing AndAlso ControlModule.m_oSession.CurrentQuestion.ResponseCount > 0 Then
            m_oResponseSource.EndPolling()
        Else
            m_oResponseSource.EndPolling(True)
        End If

        ' The slide-closed event is logged against ControlModule.m_iSlideIndex only for
        ' slide-driven polls, not polling-object ones.
        If Not fromPollingObject Then
            ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.SlidePollingClosedEvent(ControlModule.m_iSlideIndex))
        End If

        ' A wager poll, or a poll with no current question, skips scoring and saving and reports
        ' no fresh data.
        If Not ControlModule.IsWagerPolling AndAlso ControlModule.m_oSession.CurrentQuestion IsNot Nothing Then
            If ControlModule.m_oSession.CurrentQuestion.ResponseCount > 0 Then   'only add to outline when we receive a response
                ControlModule.m_oSession.CurrentQuestion.EndTime = Now
                If m_bOnTheFlyTeamSlide Then
                    'Need to remove unused questions
                    Dim oQ As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
                    oQ = ControlModule.m_oSession.CurrentQuestion
                    ' Walks down from the last answer to one above the highest answered index, so
                    ' removing an answer never shifts an index still to be visited. Example: 6
                    ' answers with HighestResponse 2 removes indexes 5, 4 and 3, leaving 0 to 2.
                    For i As Integer = oQ.AnswerCount - 1 To oQ.HighestResponse + 1 Step -1
                        oQ.RemoveAnswer(i)
                    Next
                End If
                m_bOnTheFlyTeamSlide = False

                ' Kept so the delete-last-question button, enabled next, can act on this question.
                oLastQuestion = ControlModule.m_oSession.CurrentQuestion
                ControlModule.m_ofrmMain.tsbDeleteLastQuestion.Enabled = True

                If Not ControlModule.IsWagerPolling Then
                    ' A pending wager is applied to the question just closed and then cleared, so
                    ' it is used up by exactly one question.
                    If ControlModule.m_oActiveWager IsNot Nothing Then
                        ControlModule.m_oActiveWager.ApplyWager(oLastQuestion)
                        ControlModule.m_oActiveWager = Nothing
                    End If
                End If

                'Score the Question
                oLastQuestion.Score()

                ' Anonymizing comes after scoring, so scores are computed before responder
                ' identities are removed.
                If oLastQuestion.Anonymous Then
                    oLastQuestion.MakeAnonymous()
                End If

                ' One read-only question marks the whole session read-only; nothing here turns the
                ' flag back off.
                If oLastQuestion.IsReadOnly Then
                    ControlModule.m_oSession.IsReadOnly = True
                End If

                If oLastQuestion.IncludeinParticipantList Then
                    oLastQuestion.AddToParticipantList()
                End If
                ' The session is marked dirty and flagged as simulated before the save, so the
                ' saved file carries both.
                ControlModule.m_oSession.MakeDirty()
                If UseSimulated Then ControlModule.m_oSession.Simulated = True
                ' The session is written to its file first and then copied to the recovery backup.
                Repository.TurningFileIO.SaveSessionData(ControlModule.m_oSession)
                Repository.Recovery.BackupSessionData(ControlModule.m_oSession)

                bHasFreshData = True
            Else
                ' A question that closed with no responses is removed from the session rather than
                ' kept in the outline.
                ControlModule.m_oSession.CurrentQuestion.Remove()
                bHasFreshData = False
            End If
        Else
            bHasFreshData = False
        End If
        ' The wager flag is reset on every path that really ended a poll, so the next poll starts
        ' out as a normal one.
        ControlModule.IsWagerPolling = False
        ControlModule.m_ofrmMain.UpdateStatus()
        Return bHasFreshData
    End Function
    ''' <summary>
    ''' The order matters: the source must be stored before ReadSettings writes settings into it.
    ''' ReadSettings also reads ControlModule.m_oSession.Anonymous before its null check, so a
    ''' session must already exist.
    ''' </summary>
    Public Sub Initialize(ByVal oRS As Lorvonia.TTResponseSources.TTResponseSource)
        m_oResponseSource = oRS

        m_oResponseSource.RIDeviceStart()


        ReadSettings()

        ' Assigning the WithEvents field attaches the DevicesChanged handler.
        m_oChannelManager = m_oResponseSource.ChannelManager
        UseSimulated = False
        ' Simulated polling with no participant list that assigns devices answers from one device per licensed seat.
        m_oResponseSource.SimulateCount = Turning.Repository.Repository.UserAccount.SeatCount
        ' Emptying the cache makes every device be checked again, and against capacity, under the
        ' new source.
        oValidDevices.Clear()
        m_oPresenterware = m_oResponseSource.PresenterWare
        ' Identifies this host to the presenter client as the add-in polling application, and
        ' takes the data-acceptance switch from the settings.
        m_oPresenterware.PollingApp = Lorvonia.TTResponseSources.TTPresenterWare.ePollingApp.TPADDIN
        m_oPresenterware.AcceptData = g_oSettings.EnableiPadPresenter

    End Sub
    ''' <summary>
    ''' Simulation is switched off before the source reference is dropped. The presenter object is
    ''' shut down, but the field still refers to it.
    ''' </summary>
    Public Sub Terminate()
        m_oResponseSource.UseSimulated = False
        m_oResponseSource = Nothing
        m_oChannelManager = Nothing
        oValidDevices.Clear()
        m_oPresenterware.Shutdown()
    End Sub
    ''' <summary>
    ''' Clearing the cache frees the licensed capacity that the old session's devices used and makes
    ''' each device pass validation again.
    ''' </summary>
    Public Sub ResetSession()
        oValidDevices.Clear()
        m_oResponseSource.ResetSession()

    End Sub
    Public ReadOnly Property ChannelManager As Lorvonia.TTResponseSources.TTChannelManager
        Get
            If m_oResponseSource Is Nothing Then Return Nothing
            Return m_oResponseSource.ChannelManager
        End Get
    End Property
    ''' <summary>
    ''' Joins the RF receiver channels with ", " and cuts the trailing separator. Example: channels
    ''' 41 and 12 give "41, 12, ", which is trimmed to "41, 12". With no source or no receivers the
    ''' result is "", so Substring never runs on an empty string.
    ''' </summary>
    Public ReadOnly Property Channels() As String
        Get
            Dim sChannels As String = ""
            If m_oResponseSource IsNot Nothing AndAlso m_oResponseSource.ChannelManager.RFReceivers.Count > 0 Then
                Dim oDevice As Lorvonia.TTResponseSources.TPReceiverInfo
                For i As Integer = 0 To m_oResponseSource.ChannelManager.RFReceivers.Count - 1
                    oDevice = m_oResponseSource.ChannelManager.RFReceivers(i)
                    sChannels = sChannels & oDevice.Channel & ", "
                Next
                sChannels = sChannels.Substring(0, sChannels.Length - 2)
            End If
            Return sChannels
        End Get
    End Property
    Public ReadOnly Property Session() As String
        Get
            If m_oResponseSource Is Nothing Then Return ""
            Return m_oResponseSource.SessionID
        End Get
    End Property
    ''' <summary>
    ''' The getter reports False and the setter is ignored until a source exists.
    ''' </summary>
    Public Property UseSimulated() As Boolean
        Get
            If m_oResponseSource Is Nothing Then Return False
            Return m_oResponseSource.UseSimulated
        End Get
        Set(ByVal value As Boolean)
            If m_oResponseSource IsNot Nothing Then
                m_oResponseSource.UseSimulated = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' True when the channel manager lists at least one IR receiver.
    ''' </summary>
    Public ReadOnly Property UsingIR() As Boolean
        Get
            If m_oResponseSource Is Nothing Then Return False
            Return m_oResponseSource.ChannelManager.IRReceivers.Count > 0
        End Get
    End Property
    Public ReadOnly Property IsPolling() As Boolean
        Get
            If m_oResponseSource Is Nothing Then Return False
            Return m_oResponseSource.IsPolling
        End Get

    End Property
    ''' <summary>
    ''' These license flags report False before Initialize.
    ''' </summary>
    Public ReadOnly Property UnlimitedLicense() As Boolean
        Get
            If m_oResponseSource Is Nothing Then Return False
            Return m_oResponseSource.Unlimited
        End Get
    End Property
    Public ReadOnly Property PresenterLicense() As Boolean
        Get
            If m_oResponseSource Is Nothing Then Return False
            Return m_oResponseSource.LabEnabled
        End Get
    End Property
    ''' <summary>
    ''' Read without a null check, so it needs Initialize.
    ''' </summary>
    Public ReadOnly Property Capacity() As Integer
        Get
            Return m_oResponseSource.Capacity
        End Get
    End Property
    Public ReadOnly Property HasFreshData() As Boolean
        Get
            Return bHasFreshData
        End Get
    End Property

    ''' <summary>
    ''' Warnings from the source are deliberately ignored.
    ''' </summary>
    Private Sub m_oResponseSource_WarningMessage(ByVal Message As String) Handles m_oResponseSource.WarningMessage
    End Sub
    ''' <summary>
    ''' Every error is first logged under the name of its enum value. Three device-data codes then
    ''' become session events, and other codes are only checked for the host-disconnect message.
    ''' </summary>
    Private Sub m_oResponseSource_ErrorMessage(ByVal ErrorCode As Lorvonia.TTResponseSources.TTResponseSourceCodes, ByVal Message As String, ByRef response As String) Handles m_oResponseSource.ErrorMessage
        Turning.Repository.TTLog.LogMessage(Turning.Repository.TTLog.LogEventType.Error, System.Enum.GetName(ErrorCode.GetType, ErrorCode), Message)
        Select Case ErrorCode
            Case Lorvonia.TTResponseSources.TTResponseSourceCodes.BadDeviceId  '2002
                If ControlModule.m_oSession IsNot Nothing Then
                    ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadDeviceIdEvent(Message))

                End If
            Case Lorvonia.TTResponseSources.TTResponseSourceCodes.BadFeedback  '2005
                If ControlModule.m_oSession IsNot Nothing Then
                    ' A message "A|B" becomes an event built with ("B", "A"), the second part
                    ' first. A message without a pipe becomes ("", whole message). The same split
                    ' rule is used for the two codes below.
                    Dim aMessageParts As String() = Message.Split("|")
                    If aMessageParts.Length > 0 Then
                        If aMessageParts.Length > 1 Then
                            ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadFeedbackEvent(aMessageParts(1), aMessageParts(0)))
                        Else
                            ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadFeedbackEvent("", aMessageParts(0)))
                        End If
                    Else
                        ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadFeedbackEvent("", ""))
                    End If
                End If
            Case Lorvonia.TTResponseSources.TTResponseSourceCodes.BadResponse   '2003
                If ControlModule.m_oSession IsNot Nothing Then
                    Dim aMessageParts As String() = Message.Split("|")
                    If aMessageParts.Length > 0 Then
                        If aMessageParts.Length > 1 Then
                            ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadResponseEvent(aMessageParts(1), aMessageParts(0)))
                        Else
                            ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadResponseEvent("", aMessageParts(0)))
                        End If
                    Else
                        ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadResponseEvent("", ""))
                    End If
                End If
            Case Lorvonia.TTResponseSources.TTResponseSourceCodes.BadUserInfo  '2004
                If ControlModule.m_oSession IsNot Nothing Then
                    Dim aMessageParts As String() = Message.Split("|")
                    If aMessageParts.Length > 0 Then
                        If aMessageParts.Length > 1 Then
                            ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadUserInfoEvent(aMessageParts(1), aMessageParts(0)))
                        Else
                            ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadUserInfoEvent("", aMessageParts(0)))
                        End If
                    Else
                        ControlModule.m_oSession.AddEvent(New Lorvonia.TTSessionLibrary.TTEvents.BadUserInfoEvent("", ""))
                    End If
                End If

            Case Else
                ' For codes not listed above only the message text is checked, and only the
                ' host-disconnect string shows an error dialog.
                Select Case Message
                    Case "RWHOSTDISCONNECT"
                        ControlModule.DisplayError(My.Resources.Localization.RWWDisconnectMsg, "", MessageBoxButtons.OK, "")
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Each event from the source is stored in the session. If it produces a message, that message
    ''' is also raised on the optional messaging bridge; the null-conditional call makes the bridge
    ''' optional.
    ''' </summary>
    Public Sub ResponseSource_NewEvent(newEvent As Lorvonia.TTSessionLibrary.TTEvents.ITTEvent) Handles m_oResponseSource.NewEvent
        If newEvent IsNot Nothing Then
            If ControlModule.m_oSession IsNot Nothing Then
                ControlModule.m_oSession.AddEvent(newEvent)
                Dim oMessage As TTSessionLibrary.TTMessage = newEvent.CreateEventMessage()
                If oMessage IsNot Nothing Then
                    ControlModule.messagingBridge?.RaiseMessageReceived(oMessage.SourceDeviceID, oMessage.GetDescription(), oMessage.TimeStamp, oMessage.Type)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Polling objects get the feedback with no device check. Otherwise the device must pass the
    ''' validator for its source type. The session stores the ID with leading zeros trimmed, while
    ''' the bridge gets the untrimmed ID.
    ''' </summary>
    Public Sub m_oResponseSource_NewFeedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String, ByVal timeStamp As DateTime) Handles m_oResponseSource.NewFeedback
        DeviceID = NewDeviceID(DeviceID)
        If Not oPollingObject Is Nothing Then
            oPollingObject.Feedback(Source, DeviceID, Feedback)
        Else
            If Source = "ResponseWare" Then
                If Not IsValidRWDevice(DeviceID) Then
                    Exit Sub
                End If
            Else
                If Not IsValidDevice(DeviceID) Then
                    Exit Sub
                End If
            End If
            ' The empty last argument is passed as is for every incoming feedback message.
            ControlModule.m_oSession.AddFeedback(New TTSessionLibrary.TTMessage(TTSessionLibrary.TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, Feedback, Common.LTrimZeros(DeviceID), ""))
            ControlModule.messagingBridge?.RaiseMessageReceived(DeviceID, Feedback, timeStamp, TTSessionLibrary.TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER)

        End If

    End Sub
    ''' <summary>
    ''' Empty chat messages are dropped first. Unlike feedback, the device ID is used as received,
    ''' without NewDeviceID.
    ''' </summary>
    Public Sub m_oResponseSource_NewChat(ByVal Source As String, ByVal DeviceID As String, ByVal message As String, ByVal timeStamp As DateTime) Handles m_oResponseSource.NewChat
        If message <> "" Then
            If Not oPollingObject Is Nothing Then
                oPollingObject.Feedback(Source, DeviceID, message)
            Else
                If Source = "ResponseWare" Then
                    If Not IsValidRWDevice(DeviceID) Then
                        Exit Sub
                    End If
                Else
                    ' The AllowMessaging setting applies only on the branch checked by
                    ' IsValidDevice; sources routed to IsValidRWDevice skip it.
                    If Not g_oSettings.AllowMessaging OrElse Not IsValidDevice(DeviceID) Then
                        Exit Sub
                    End If
                End If

                ControlModule.m_oSession.AddFeedback(New TTSessionLibrary.TTMessage(TTSessionLibrary.TTMessage.MessageType.INDIVIDUAL_TO_ALL, message, DeviceID, ""))
                ControlModule.messagingBridge?.RaiseMessageReceived(DeviceID, message, timeStamp, TTSessionLibrary.TTMessage.MessageType.INDIVIDUAL_TO_ALL)
            End If
        End If
    End Sub
    Public Sub m_oResponseSoure_FailedChatSend(ByVal errorCode As Lorvonia.TTResponseSources.TTResponseSourceCodes, ByVal messageText As String) Handles m_oResponseSource.FailedChatSend
        ControlModule.messagingBridge?.RaiseFailedChatSend(errorCode, messageText)
    End Sub
    ''' <summary>
    ''' The parameters are ByRef, so the ID prefixed by NewDeviceID is written back to the variable
    ''' of the code that raised the event.
    ''' </summary>
    Public Sub m_oResponseSource_NewResponse(ByRef Source As String, ByRef DeviceID As String, ByRef Response As String) Handles m_oResponseSource.NewResponse
        DeviceID = NewDeviceID(DeviceID)
        ' Responses that arrive while the source is in Closed mode are ignored, including those
        ' meant for a polling object.
        If m_oResponseSource.PollingMode = Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.Closed Then Exit Sub

        If Not oPollingObject Is Nothing Then
            oPollingObject.Response(Source, DeviceID, Response)
        Else
            If Source = "ResponseWare" Then
                If Not IsValidRWDevice(DeviceID) Then
                    Exit Sub
                End If
            Else
                If Not IsValidDevice(DeviceID) Then
                    Exit Sub
                End If
            End If

            ' Nothing is recorded when no question is current, even if the device passed
            ' validation.
            If ControlModule.m_oSession.CurrentQuestion Is Nothing Then Exit Sub
            Dim oResponse As TTResponse
            ' The returned response can be Nothing. The grid code below handles that case by
            ' looking up the participant and any stored response.
            oResponse = ControlModule.m_oSession.CurrentQuestion.AddResponse(DeviceID, Response, Now)

            ControlModule.m_ofrmMain.lblResponses.Text = ControlModule.m_oSession.CurrentQuestion.ResponseCount()
            ' Runs after every recorded response, so auto-close sees the count that was just shown
            ' on the label.
            ControlModule.CheckResponseCountForAutoClosePolling()
            If ControlModule.responseDisplayBridge IsNot Nothing Then
                ControlModule.responseDisplayBridge.RaiseResponseReceived(oResponse)
            End If
            ' If AddResponse returned Nothing, the grid cell of the participant for this device is
            ' set to that device's stored response, or cleared if none is stored. Otherwise the
            ' cell of the responder's participant shows the new response.
            If Not ResponseGrids.m_oGrid Is Nothing Then
                If oResponse Is Nothing Then
                    Dim oParticipant As TTParticipant = ControlModule.m_oSession.Participants(DeviceID)
                    If oParticipant IsNot Nothing Then
                        oResponse = ControlModule.m_oSession.CurrentQuestion.Responses(DeviceID)
                        If oResponse Is Nothing Then
                            ResponseGrids.m_oGrid.Toggle(oParticipant.Key, Nothing)
                        Else
                            ResponseGrids.m_oGrid.Toggle(oParticipant.Key, oResponse.Response)
                        End If
                    End If
                ElseIf (oResponse.Responder IsNot Nothing) AndAlso (oResponse.Responder.Participant IsNot Nothing) Then
                    ResponseGrids.m_oGrid.Toggle(oResponse.Responder.Participant.Key, oResponse.Response)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles click-on-image responses. These never go to a polling object, and they are recorded
    ''' only when the current question is a HotSpot question.
    ''' </summary>
    Public Sub m_oResponseSource_NewPointResponse(ByRef Source As String, ByRef DeviceID As String, ByRef Response As System.Drawing.PointF) Handles m_oResponseSource.NewPointResponse
        Dim oResponse As TTResponse
        DeviceID = NewDeviceID(DeviceID)
        If m_oResponseSource.PollingMode = Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.Closed Then Exit Sub

        If oPollingObject Is Nothing Then
            If Source = "ResponseWare" Then
                If Not IsValidRWDevice(DeviceID) Then
                    Exit Sub
                End If
            Else
                If Not IsValidDevice(DeviceID) Then
                    Exit Sub
                End If
            End If

            If ControlModule.m_oSession.CurrentQuestion Is Nothing Then Exit Sub
            If ControlModule.m_oSession.CurrentQuestion.TPQuestionType = TTQuestionType.HotSpot Then
                ' The X and Y of the point are stored separately on the hot-spot question, stamped
                ' with the current time.
                oResponse = CType(ControlModule.m_oSession.CurrentQuestion, HotSpotQuestion).AddPointResponse(DeviceID, Response.X, Response.Y, Now)
                ControlModule.m_ofrmMain.lblResponses.Text = ControlModule.m_oSession.CurrentQuestion.ResponseCount()
                ControlModule.CheckResponseCountForAutoClosePolling()
                If ControlModule.responseDisplayBridge IsNot Nothing Then
                    ControlModule.responseDisplayBridge.RaiseResponseReceived(oResponse)
                End If
                If Not ResponseGrids.m_oGrid Is Nothing Then
                    If oResponse Is Nothing Then
                        Dim oParticipant As TTParticipant = ControlModule.m_oSession.Participants(DeviceID)
                        If oParticipant IsNot Nothing Then
                            oResponse = ControlModule.m_oSession.CurrentQuestion.Responses(DeviceID)
                            If oResponse Is Nothing Then
                                ResponseGrids.m_oGrid.Toggle(oParticipant.Key, Nothing)
                            Else
                                ResponseGrids.m_oGrid.Toggle(oParticipant.Key, oResponse.Response)
                            End If
                        End If
                    ElseIf (oResponse.Responder IsNot Nothing) AndAlso (oResponse.Responder.Participant IsNot Nothing) Then
                        ResponseGrids.m_oGrid.Toggle(oResponse.Responder.Participant.Key, oResponse.Response)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes a device's stored response while polling is open. Unlike the response handlers, the
    ''' ID is prefixed only after the mode and question checks.
    ''' </summary>
    Private Sub m_oResponseSource_ClearResponse(ByRef DeviceID As String) Handles m_oResponseSource.ClearResponse

        Dim oResponse As TTResponse

        If m_oResponseSource.PollingMode = Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.Closed Then Exit Sub
        If ControlModule.m_oSession.CurrentQuestion Is Nothing Then Exit Sub

        DeviceID = NewDeviceID(DeviceID)
        oResponse = ControlModule.m_oSession.CurrentQuestion.Responses(DeviceID)
        If oResponse Is Nothing Then Exit Sub
        oResponse.Remove()
        ' The grid cell is cleared only when the removed response can be traced to a participant.
        If Not ResponseGrids.m_oGrid Is Nothing AndAlso (oResponse.Responder IsNot Nothing) AndAlso (oResponse.Responder.Participant IsNot Nothing) Then
            ResponseGrids.m_oGrid.Toggle(oResponse.Responder.Participant.Key, Nothing)
        End If
        ControlModule.responseDisplayBridge.RaiseResponseCleared(oResponse)
    End Sub
    ''' <summary>
    ''' Lets a key through at most once per 500 ms, and only a key that gets through moves the
    ''' timestamp. Example: presses at 0, 300 and 600 ms give True, False, True, because the 600 ms
    ''' press is measured from 0.
    ''' </summary>
    Private Function presenterCardCheckTime() As Boolean
        Dim ts As TimeSpan = DateTime.Now.Subtract(oPresenterCardLastKeyPress)

        If ts.TotalMilliseconds > 500 Then
            oPresenterCardLastKeyPress = DateTime.Now
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns presenter-card key codes into slide commands and programmable actions. The code is
    ''' lowercased before matching, and the device ID is compared without NewDeviceID to the paired
    ''' ID stored in settings.
    ''' </summary>
    Private Sub m_oResponseSource_PresentationData(ByRef Source As String, ByRef DeviceID As String, ByRef PresentationData As String) Handles m_oResponseSource.NewPresentationData
        Dim sPresentationData As String = PresentationData.ToLower
        Dim sPresenterCardDeviceId As String = g_oSettings.PresentationCardPairedDeviceId

        Dim oAllowed As New ArrayList
        ' Only these codes are acted on. Anything else is dropped before the form, device and
        ' timing checks run.
        oAllowed.AddRange(New String() {"2", "4", "6", "7", "8", "9", ":"})
        If oAllowed.Contains(sPresentationData) Then
            ' AndAlso runs the timing check last, so keys from unpaired devices, or keys sent
            ' while the form is gone, never use up the 500 ms window.
            If Not ControlModule.m_ofrmMain Is Nothing AndAlso Not ControlModule.m_ofrmMain.IsDisposed AndAlso DeviceID = sPresenterCardDeviceId AndAlso presenterCardCheckTime() Then
                Select Case sPresentationData
                    Case "2"      'Next Slide
                        ControlModule.SendPresenterCommand("Forward")
                    Case "4"      'Previous SLide
                        ControlModule.SendPresenterCommand("Back")
                    Case "6"      'Next Slide
                        ControlModule.SendPresenterCommand("Forward")
                    Case "7"      'Custom 1 
                        ControlModule.DoActionProgButton(g_oSettings.PresentationCardProg1)
                    Case "8"      'Custom 2
                        ControlModule.DoActionProgButton(g_oSettings.PresentationCardProg2)       'Custom2
                    Case "9"      'Custom 3
                        ControlModule.DoActionProgButton(g_oSettings.PresentationCardProg3)       'Custom3
                    Case ":"      'Freeze
                        ControlModule.SendPresenterCommand("ToggleBlackout")
                    Case Else
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Switches the main form between Normal and Minimized, and leaves Maximized as it is.
    ''' Minimizing also hides the response grid so it is not left on screen alone.
    ''' </summary>
    Private Sub PresenterCardShowHide()
        Dim eNewState As FormWindowState = ControlModule.m_ofrmMain.WindowState
        Select Case eNewState
            Case FormWindowState.Normal
                eNewState = FormWindowState.Minimized
            Case FormWindowState.Minimized
                eNewState = FormWindowState.Normal
        End Select

        ControlModule.m_ofrmMain.WindowState = eNewState

        If eNewState = FormWindowState.Minimized AndAlso ResponseGrids.m_oGrid IsNot Nothing Then
            ResponseGrids.m_oGrid.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Attaches name, user info and email to a device. The device is first checked with the
    ''' validator for its source type; IsValidDevice gets UserInfo as the user ID so that an
    ''' unlisted device can still be matched to a participant.
    ''' </summary>
    Public Sub m_oResponseSource_NewUserData(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String, email As String) Handles m_oResponseSource.NewUserData
        DeviceID = NewDeviceID(DeviceID)
        If Source = "ResponseWare" Then
            If Not IsValidRWDevice(DeviceID) Then
                Exit Sub
            End If
        Else
            If Not IsValidDevice(DeviceID, UserInfo) Then
                Exit Sub
            End If
        End If

        ' A device with no responder yet gets a new one; an existing responder has the data added
        ' to it.
        If ControlModule.m_oSession.Responder(DeviceID) Is Nothing Then
            '-- Moved to new device
            'Our session is best suited to deal with the devices. He's got all the tables required
            'and logic used to validate and otherwise mess with devices. The response source has some as well but 
            'it's not sole purpose in life is to invalidate and link up new devices like the session does. 
            'He'll determine if it's legal and if so he will initialize it if needed.
            ControlModule.m_oSession.AddResponder(DeviceID, FirstName, LastName, UserInfo, email)
        Else
            ' Moved to new device
            ControlModule.m_oSession.Responder(DeviceID).AddUserData(FirstName, LastName, UserInfo, email)
        End If

    End Sub
    ''' <summary>
    ''' Decides whether a device may answer, caching devices that pass. A cached device passes at
    ''' once. A new device is refused when the license is neither unlimited nor simulated and the
    ''' cache already holds Capacity devices: with Capacity 30 and 30 cached, a 31st device fails
    ''' while the first 30 still pass.
    ''' </summary>
    Private Function IsValidDevice(ByVal DeviceID As String, Optional ByVal UserId As String = Nothing) As Boolean
        Dim blnResult As Boolean = True
        DeviceID = Common.LTrimZeros(DeviceID)
        If oValidDevices.ContainsKey(DeviceID) Then
            Return True
        End If

        If Not m_oResponseSource.Unlimited AndAlso Not UseSimulated AndAlso m_oResponseSource.Capacity <= oValidDevices.Count Then
            Return False
        End If


        ' The participant-list check applies only when enforcement is on and the session is
        ' neither an auto list nor anonymous. An unlisted device then passes only if its user ID
        ' matches a participant with no assigned device ID.
        If g_oSettings.EnforceParticipantList AndAlso Not ControlModule.m_oSession.IsAutoList AndAlso Not ControlModule.m_oSession.IsAnonymous Then
            If ControlModule.m_oSession.ParticipantList.Participants(DeviceID) Is Nothing Then
                blnResult = False
                If UserId IsNot Nothing Then

                    Dim oParticipant As TTParticipant = ControlModule.m_oSession.ParticipantList.FindParticipantByUserID(UserId)
                    If oParticipant IsNot Nothing Then
                        If oParticipant.AssignedDeviceID Is Nothing OrElse oParticipant.AssignedDeviceID = "" Then
                            blnResult = True
                        End If
                    End If
                End If
            End If
        End If
        ' Devices that fail are not cached, so they are checked again on every message. The
        ' earlier ContainsKey check means Add never meets a duplicate key.
        If blnResult Then

            oValidDevices.Add(DeviceID, "")
        End If

        Return blnResult

    End Function
    ''' <summary>
    ''' Checks devices for the other source type with no cache and no capacity limit. It uses the
    ''' enforcement flag stored on the source and the session's Anonymous property, and the ID keeps
    ''' any leading zeros.
    ''' </summary>
    Private Function IsValidRWDevice(ByVal DeviceID As String) As Boolean
        If m_oResponseSource.EnforceParticipantList AndAlso Not ControlModule.m_oSession.IsAutoList AndAlso Not ControlModule.m_oSession.Anonymous AndAlso ControlModule.m_oSession.ParticipantList.Participants(DeviceID) Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Copies settings into the source. The session accepts new devices exactly when the
    ''' participant list is not enforced.
    ''' </summary>
    Private Sub ReadSettings()
        m_oResponseSource.EnforceParticipantList = g_oSettings.EnforceParticipantList
        m_oResponseSource.InvalidResponseNotification = g_oSettings.InvalidResponseNotification
        m_oResponseSource.AcceptUserData = Not ControlModule.m_oSession.Anonymous

        If ControlModule.m_oSession IsNot Nothing Then
            ControlModule.m_oSession.AcceptNewDevices = Not m_oResponseSource.EnforceParticipantList
        End If
    End Sub
    ''' <summary>
    ''' Starts polling the session's current question. Clearing oPollingObject first sends every
    ''' later response to the session instead of to a polling object.
    ''' </summary>
    Friend Sub StartPolling(Optional ByVal overrideHTML As String = Nothing, Optional ByVal hsImage As Byte() = Nothing)
        oPollingObject = Nothing
        ControlModule.m_ofrmMain.lblResponses.text = "0"

        Dim sAnswers As String()
        Dim oAnswer As Lorvonia.TTSessionLibrary.TTAnswer

        Dim iIndex As Integer
        sAnswers = Nothing

        ' Single- and multi-response questions collect their answer texts. The text, numeric and
        ' hot-spot types fall through with no answers. Priority ranking and any other type leave
        ' without starting a poll.
        Select Case ControlModule.m_oSession.CurrentQuestion.TPQuestionType
            ' 015 has no wager or Likert question type (both are multiple choice there), and its numeric
            ' question has no answers or response limit: it polls with the text types below.
#If SESSION_LIBRARY_WAGER_LIKERT_TYPES Then
            Case Lorvonia.TTSessionLibrary.TTQuestionType.Wager
                iIndex = 0
                ReDim sAnswers(ControlModule.m_oSession.CurrentQuestion.AnswerCount - 1)
                For Each oAnswer In ControlModule.m_oSession.CurrentQuestion.Answers
                    sAnswers(iIndex) = oAnswer.Text
                    iIndex += 1
                Next

            Case Lorvonia.TTSessionLibrary.TTQuestionType.LikertScale
                ReDim sAnswers(4)
                sAnswers = {"1", "2", "3", "4", "5"}
#End If

            Case Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse, Lorvonia.TTSessionLibrary.TTQuestionType.MultiResponse
                iIndex = 0
                ReDim sAnswers(CType(ControlModule.m_oSession.CurrentQuestion, MultiChoiceQuestion).AnswerCount - 1)
                For Each oAnswer In CType(ControlModule.m_oSession.CurrentQuestion, MultiChoiceQuestion).Answers
                    sAnswers(iIndex) = oAnswer.Text
                    iIndex += 1
                Next

#If SESSION_LIBRARY_WAGER_LIKERT_TYPES Then
            Case Lorvonia.TTSessionLibrary.TTQuestionType.NumericResponse
                Dim iResponseLimit As Integer = ControlModule.m_oSession.CurrentQuestion.ResponseLimit

                iIndex = 0
                ReDim sAnswers(ControlModule.m_oSession.CurrentQuestion.AnswerCount - 1)
                For Each oAnswer In ControlModule.m_oSession.CurrentQuestion.Answers
                    sAnswers(iIndex) = oAnswer.Text
                    iIndex += 1
                Next
#End If

            ' This case is empty on purpose, so these types go on to start polling.
            Case Lorvonia.TTSessionLibrary.TTQuestionType.ShortAnswer, Lorvonia.TTSessionLibrary.TTQuestionType.Essay, _
                Lorvonia.TTSessionLibrary.TTQuestionType.Numeric, Lorvonia.TTSessionLibrary.TTQuestionType.HotSpot
            Case Lorvonia.TTSessionLibrary.TTQuestionType.PriorityRanking
                Exit Sub
            Case Else
                Exit Sub
        End Select

        If UseSimulated Then
            ControlModule.m_oSession.Simulated = True
        End If

        ' The start time is stamped before the source starts, so it comes before any response
        ' time.
        ControlModule.m_oSession.CurrentQuestion.StartTime = Now
        m_oResponseSource.StartPolling(ControlModule.m_oSession.CurrentQuestion, overrideHTML, hsImage)
        ControlModule.m_oSession.RuntimeSeatCount = Turning.Repository.Repository.UserAccount.SeatCount
        ControlModule.m_ofrmMain.tsbDeleteLastQuestion.Enabled = False
        ' The grid is emptied from the previous question and shown again only if this question
        ' asks for one.
        If Not ResponseGrids.m_oGrid Is Nothing Then ResponseGrids.m_oGrid.Clear()
        If ControlModule.m_oSession.CurrentQuestion.ResponseGrid <> TTSessionLibrary.TTQuestion.TTResponseGrid.NONE Then
            ResponseGrids.ShowResponseGrid(ControlModule.m_oSession.CurrentQuestion.ResponseGrid)
        End If
        ControlModule.responseDisplayBridge.StartPolling(ControlModule.m_oSession.CurrentQuestion)
        bPollingFromQuestionList = False



    End Sub

    ''' <summary>
    ''' Prepares the session for polling, creating one if needed. It returns False with a warning
    ''' when the session is simulated but the source is not, or when there is neither a real source
    ''' nor simulation.
    ''' </summary>
    Private Function IsSessionReady() As Boolean
        Static bDone As Boolean

        ' The Static flag is reset on every call, so each call starts the wait loop fresh.
        bDone = False
        If ControlModule.m_oSession Is Nothing Then
            ControlModule.m_oSession = New Lorvonia.TTSessionLibrary.TTSession
        End If
        If ControlModule.m_oSession.Simulated AndAlso Not m_oResponseSource.UseSimulated Then
            ControlModule.DisplayWarning(My.Resources.Localization.SimulatedWarning, MessageBoxButtons.OK, "")
            Return False
        End If

        ' Processes window messages and sleeps 100 ms per pass until the source reports that its
        ' work no longer needs updating.
        Do Until bDone
            System.Windows.Forms.Application.DoEvents()
            If Not m_oResponseSource.WorkNeedsUpdated Then bDone = True
            Threading.Thread.Sleep(100)
        Loop

        If Not m_oResponseSource.UseSimulated AndAlso Not m_oResponseSource.HasResponseSource Then
            ControlModule.DisplayWarning(My.Resources.Localization.NoResponseSourceWarning, MessageBoxButtons.OK, "")
            Return False
        End If
        Return True
    End Function
    Public ReadOnly Property HasNetworkConnection() As Boolean
        Get
            ' Reports whether any network connection is available, using the framework's network
            ' check.
            Return My.Computer.Network.IsAvailable
        End Get
    End Property

    ''' <summary>
    ''' In right-to-left mode a fixed character is put in front of every ID. Handlers call this
    ''' before looking anything up, so session keys and grid lookups hold the prefixed form.
    ''' </summary>
    Private Function NewDeviceID(ByVal sDeviceID As String) As String
        If Common.m_bRightToLeft Then
            Return ChrW(8206) & sDeviceID
        Else
            Return sDeviceID
        End If
    End Function
    Private Sub m_oChannelManager_DevicesChanged() Handles m_oChannelManager.DevicesChanged
        ' Refreshes the connection-info window only while it is open and not disposed.
        If ControlModule.m_ofrmConnectionInfo IsNot Nothing AndAlso Not ControlModule.m_ofrmConnectionInfo.IsDisposed Then ControlModule.m_ofrmConnectionInfo.UpdateConnectionInfo()
    End Sub
    Private Sub oPollingObject_EndPolling() Handles oPollingObject.EndPolling
        ' A poll ended from a polling object ends with fromPollingObject True, so no slide-closed
        ' event is logged.
        EndPolling(True)
    End Sub
    Private Sub oPollingObject_StartPolling(ByVal oPollingObject As TTUserControls.TTPollingObject) Handles oPollingObject.StartPolling
        StartPolling(oPollingObject)
    End Sub
#Region "ResponseWare"
#Region "PresenterWare"

    ''' <summary>
    ''' Answers with a fixed list of 18 slide templates, ids "1" to "18", but only for an
    ''' authenticated client. Any other client gets an empty "availableslides" root.
    ''' </summary>
    Private Sub m_oPresenterware_AvailableSlidesRequest() Handles m_oPresenterware.AvailableSlidesRequest
        Dim Response As Xml.XmlDocument = New Xml.XmlDocument()
        Dim root As Xml.XmlElement = Response.CreateElement("availableslides")
        Response.AppendChild(root)
        Dim oSlide As Xml.XmlElement
        Dim oNode As Xml.XmlElement
        If m_oPresenterware.oClient.Authenticated Then
            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "1")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "2 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "2")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "3 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "3")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "4 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "4")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "5 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "5")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "6 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "6")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "7 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "7")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "8 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "8")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "9 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "9")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "10 Answers"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "10")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "Short Answer"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "11")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "Numeric Response"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "12")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "Essay"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "13")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "True/False"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "14")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "Likert 7 Scale"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "15")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "Fastest Responders"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "16")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "Participant Leader Board"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "17")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "Team Leader Board"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

            oSlide = Response.CreateElement("slide")
            oSlide.SetAttribute("id", "18")
            oNode = Response.CreateElement("title")
            oNode.InnerText = "Team MVP Board"
            root.AppendChild(oSlide)
            oSlide.AppendChild(oNode)

        End If

        ' ASCII encoding is lossless here because every title is plain ASCII.
        Dim ByteResponse As Byte() = Text.Encoding.ASCII.GetBytes(Response.InnerXml)
        m_oPresenterware.Send(ByteResponse)
        Response = Nothing
        oSlide = Nothing
        oNode = Nothing
        ByteResponse = Nothing
        root = Nothing
    End Sub

    Private Delegate Function DetectCanFocus() As Boolean

    ''' <summary>
    ''' Used with Invoke so the form's MakeAnonymous runs on the form's own thread rather than on
    ''' the thread that raised the event.
    ''' </summary>
    Private Delegate Sub MakeAnonymous()
    Private Delegate Sub ToggleCountdown()
    Private Delegate Sub ToggleCountdownMain()


    ''' <summary>
    ''' Makes the session anonymous for authenticated clients. The acknowledgement is sent either
    ''' way.
    ''' </summary>
    Private Sub m_oPresenterware_BeginAnonymous() Handles m_oPresenterware.BeginAnonymous
        If m_oPresenterware.oClient.Authenticated Then
            ControlModule.m_ofrmMain.Invoke(New MakeAnonymous(AddressOf ControlModule.m_ofrmMain.MakeAnonymous))
        End If
        m_oPresenterware.SendACK()
    End Sub
    ''' <summary>
    ''' Accepts a client whose version attribute reads as 1 through Val ("1" or "1.0" both give 1)
    ''' and otherwise sends "denied". An accepted client gets an id made of the Windows user name
    ''' and the first baseboard serial number with its dots removed.
    ''' </summary>
    Private Sub m_oPresenterware_Connect(ByRef oCommandNode As Xml.XmlNode) Handles m_oPresenterware.Connect
        Dim Response As Xml.XmlDocument = New Xml.XmlDocument()
        Dim oElement As Xml.XmlElement


        If oCommandNode.Attributes("version") IsNot Nothing AndAlso Val(oCommandNode.Attributes("version").Value) = 1 Then
            Dim sId As String = ""
            Dim oSearch As New System.Management.ManagementObjectSearcher("Select * From Win32_BaseBoard")
            Dim oCollection As System.Management.ManagementObjectCollection = oSearch.Get
            ' Exit For stops after the first baseboard object, so only one serial number is used.
            For Each oObject As System.Management.ManagementObject In oCollection
                sId = oObject.Item("SerialNumber")
                sId = Replace(sId, ".", "")
                oObject.Dispose()
                Exit For
            Next
            oCollection.Dispose()
            oSearch.Dispose()

            sId = Environment.UserName() & sId
            oElement = Response.CreateElement("accept")
            oElement.SetAttribute("type", "1")
            oElement.SetAttribute("version", "1.0")
            oElement.SetAttribute("id", sId)
            Response.AppendChild(oElement)
            oCollection = Nothing
        Else
            oElement = Response.CreateElement("denied")
            Response.AppendChild(oElement)
        End If
        Dim ByteResponse As Byte() = Text.Encoding.ASCII.GetBytes(Response.InnerXml)
        m_oResponseSource.PresenterWare.Send(ByteResponse)
        Response = Nothing
        oElement = Nothing
        ByteResponse = Nothing
    End Sub
    ''' <summary>
    ''' For an authenticated client, reports the RF channels and, when one exists, the session ID.
    ''' Any exception is caught, so a reply is still sent with whatever XML was built up to that
    ''' point.
    ''' </summary>
    Private Sub m_oPresenterware_ConnectionRequest() Handles m_oPresenterware.ConnectionRequest
        Dim Response As Xml.XmlDocument = New Xml.XmlDocument()
        Dim root As Xml.XmlElement = Response.CreateElement("connection")
        Response.AppendChild(root)
        Dim oNode As Xml.XmlElement
        Dim oSubNode As Xml.XmlElement
        Dim i As Integer

        Try

            If m_oPresenterware.oClient.Authenticated Then
                oNode = Response.CreateElement("channels")

                If ChannelManager.RFReceivers.Count > 0 Then
                    For i = 0 To ChannelManager.RFReceivers.Count - 1
                        oSubNode = Response.CreateElement("channel")
                        oSubNode.InnerText = ChannelManager.RFReceivers.Item(i).Channel
                        oNode.AppendChild(oSubNode)
                    Next
                End If
                root.AppendChild(oNode)

                If Session <> "" Then 'Response Ware Session
                    oNode = Response.CreateElement("responsewaresession")
                    oNode.InnerText = Session
                End If
                root.AppendChild(oNode) 'Response Ware Session
            End If
        Catch ex As Exception
        End Try
        Dim ByteResponse As Byte() = Text.Encoding.ASCII.GetBytes(Response.InnerXml)
        m_oPresenterware.Send(ByteResponse)
        Response = Nothing
        oNode = Nothing
        oSubNode = Nothing
        root = Nothing
        ByteResponse = Nothing
    End Sub
    ''' <summary>
    ''' Forwards the raw command XML to the presentation side. The acknowledgement is sent whether
    ''' or not the client is authenticated.
    ''' </summary>
    Private Sub m_oPresenterware_InsertSlide(ByRef oCommandNode As System.Xml.XmlNode) Handles m_oPresenterware.InsertSlide
        If m_oPresenterware.oClient.Authenticated Then
            ControlModule.SendPresenterWareRequest("INSERTSLIDE", oCommandNode.OuterXml)
        End If

        m_oPresenterware.SendACK()
        oCommandNode = Nothing
    End Sub
    ''' <summary>
    ''' Slide navigation runs only for authenticated clients; every request is acknowledged.
    ''' </summary>
    Private Sub m_oPresenterware_MoveBack() Handles m_oPresenterware.MoveBack
        If m_oPresenterware.oClient.Authenticated Then
            ControlModule.SendPresenterCommand("BACK")
        End If
        m_oPresenterware.SendACK()

    End Sub

    Private Sub m_oPresenterware_MoveForward() Handles m_oPresenterware.MoveForward

        If m_oPresenterware.oClient.Authenticated Then
            ControlModule.SendPresenterCommand("FORWARD")
        End If
        m_oPresenterware.SendACK()
    End Sub
    ''' <summary>
    ''' A repoll is sent only when no poll is open.
    ''' </summary>
    Private Sub m_oPresenterware_Repoll() Handles m_oPresenterware.Repoll
        If m_oPresenterware.oClient.Authenticated Then
            If Not IsPolling Then ControlModule.SendPresenterCommand("REPOLL")
        End If
        m_oPresenterware.SendACK()
    End Sub
    ''' <summary>
    ''' For an authenticated client with a single- or multi-response question, sends the percentage
    ''' divisor chosen in settings and one "result" element per answer count. Example: counts 3, 5
    ''' and 0 give three elements in that order. Unauthenticated clients get an empty reply, because
    ''' root is only appended inside the authenticated branch.
    ''' </summary>
    Private Sub m_oPresenterware_ResultsRequest() Handles m_oPresenterware.ResultsRequest
        Dim Response As Xml.XmlDocument = New Xml.XmlDocument()
        Dim root As Xml.XmlElement = Response.CreateElement("results")
        Dim oNode As Xml.XmlElement

        Try

            If m_oPresenterware.oClient.Authenticated Then 'soc 1030
                If ControlModule.m_oSession IsNot Nothing AndAlso ControlModule.m_oSession.CurrentQuestion IsNot Nothing Then
                    If ControlModule.m_oSession.CurrentQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse ControlModule.m_oSession.CurrentQuestion.TPQuestionType = TTQuestionType.MultiResponse Then
                        Dim oResults As TTSessionLibrary.TTResults
                        Dim dData As Double()
                        Dim i As Integer

                        oResults = ControlModule.m_oSession.CurrentQuestion.GetResults
                        dData = oResults.GetCounts

                        'Calculate the percentages
                        Select Case ControlModule.g_oSettings.AWResponseDivisor
                            Case TTChart.ITTChartSettings.TTResponseDivisor.ResponsesPerParticipant
                                root.SetAttribute("divisor", oResults.Participants)
                            Case TTChart.ITTChartSettings.TTResponseDivisor.ResponsesPerResponder
                                root.SetAttribute("divisor", oResults.Responders)
                            Case TTChart.ITTChartSettings.TTResponseDivisor.ResponsesPerResponse
                                root.SetAttribute("divisor", oResults.Responses)
                        End Select
                        Response.AppendChild(root)

                        For i = 0 To dData.Length - 1
                            oNode = Response.CreateElement("result")
                            oNode.InnerText = dData(i)
                            root.AppendChild(oNode)
                        Next
                    Else
                        Response.AppendChild(root)
                    End If
                Else
                    Response.AppendChild(root)
                End If
            End If
        Catch ex As Exception

        End Try
        Dim ByteResponse As Byte() = System.Text.Encoding.ASCII.GetBytes(Response.InnerXml)
        m_oPresenterware.Send(ByteResponse)
        Response = Nothing
        ByteResponse = Nothing
        root = Nothing
        oNode = Nothing
    End Sub
    ''' <summary>
    ''' Forwards the index as its raw string, but only when Val reads it as zero or more.
    ''' </summary>
    Private Sub m_oPresenterware_SelectSlide(ByRef oCommandNode As System.Xml.XmlNode) Handles m_oPresenterware.SelectSlide
        If m_oPresenterware.oClient.Authenticated AndAlso oCommandNode.Attributes("index") IsNot Nothing AndAlso Val(oCommandNode.Attributes("index").Value) >= 0 Then
            ControlModule.SendPresenterWareRequest("SELECTSLIDE", oCommandNode.Attributes("index").Value)


        End If
        m_oPresenterware.SendACK()
        oCommandNode = Nothing
    End Sub
    ''' <summary>
    ''' The slide list XML comes back from the presentation side in the reply's "XML" value. If that
    ''' request returns Nothing, no reply is sent to the client at all.
    ''' </summary>
    Private Sub m_oPresenterware_SlideListRequest() Handles m_oPresenterware.SlideListRequest
        Dim oMessage As TTNamedPipe.TTMessage
        Dim Response As Xml.XmlDocument = New Xml.XmlDocument()

        If m_oPresenterware.oClient.Authenticated Then
            oMessage = ControlModule.SendPresenterWareRequest("SLIDELISTREQUEST", "")
            If oMessage Is Nothing Then Exit Sub
            Response.LoadXml(oMessage.Value("XML"))
        End If
        Dim ByteResponse As Byte() = System.Text.Encoding.ASCII.GetBytes(Response.InnerXml)
        m_oPresenterware.Send(ByteResponse)
        Response = Nothing
        ByteResponse = Nothing
    End Sub
    Private Sub m_oPresenterware_SlideRequest(ByRef oCommandNode As System.Xml.XmlNode) Handles m_oPresenterware.SlideRequest
        Dim oMessage As TTNamedPipe.TTMessage
        Dim Response As Xml.XmlDocument = New Xml.XmlDocument()
        Dim iIndex As Integer

        If m_oPresenterware.oClient.Authenticated Then
            If oCommandNode.Attributes("index") IsNot Nothing AndAlso oCommandNode.Attributes("index").Value <> "" Then
                ' Val followed by CInt rounds fractions, so "3.7" asks for slide 4. A missing or
                ' empty index sends an empty reply.
                iIndex = CInt(Val(oCommandNode.Attributes("index").Value))
                oMessage = ControlModule.SendPresenterWareRequest("SLIDEREQUEST", iIndex)
                If oMessage Is Nothing Then Exit Sub
                Response.LoadXml(oMessage.Value("XML"))
            End If
        End If
        Dim ByteResponse As Byte() = System.Text.Encoding.ASCII.GetBytes(Response.InnerXml)
        m_oPresenterware.Send(ByteResponse)
        Response = Nothing
        ByteResponse = Nothing
        oCommandNode = Nothing
    End Sub
    ''' <summary>
    ''' Marks presenter-client use for analytics and asks the presentation side for slide state even
    ''' before authentication is checked. An empty SlideIndex or SlideCount counts as 0, and index
    ''' and count are reported only when the index is above 0.
    ''' </summary>
    Private Sub m_oPresenterware_StateRequest() Handles m_oPresenterware.StateRequest
        Dim Response As Xml.XmlDocument = New Xml.XmlDocument()
        Dim root As Xml.XmlElement

        Turning.Repository.Analytics.PollingSession.used_presenterware = True

        Dim oMessage As TTNamedPipe.TTMessage = ControlModule.SendPresenterWareRequest("STATEREQUEST", "")
        If oMessage Is Nothing Then Exit Sub
        Dim iIndex As Integer = If(oMessage.Value("SlideIndex") = "", 0, oMessage.Value("SlideIndex"))
        Dim iCount As Integer = If(oMessage.Value("SlideCount") = "", 0, oMessage.Value("SlideCount"))


        root = Response.CreateElement("state")
        Try

            If m_oPresenterware.oClient.Authenticated Then
                If m_oResponseSource.IsPolling Then
                    ' A poll test is reported as closed with zero responses and zero feedback,
                    ' even though the source is polling.
                    If Not m_oResponseSource.PollTest Then
                        root.SetAttribute("polling", "open")
                        root.SetAttribute("response", ControlModule.m_oSession.CurrentQuestion.ResponseCount())
                        root.SetAttribute("feedback", ControlModule.m_oSession.UserSubmittedFeedbackCount())
                        If iIndex > 0 Then
                            root.SetAttribute("index", iIndex)
                            root.SetAttribute("count", iCount)
                        End If
                    Else
                        root.SetAttribute("polling", "closed")
                        root.SetAttribute("response", "0")
                        root.SetAttribute("feedback", "0")
                    End If
                Else
                    root.SetAttribute("polling", "closed")

                    If ControlModule.m_oSession IsNot Nothing Then
                        If ControlModule.m_oSession.CurrentQuestion IsNot Nothing Then
                            root.SetAttribute("response", ControlModule.m_oSession.CurrentQuestion.ResponseCount())
                        Else
                            root.SetAttribute("response", "0")
                        End If
                        root.SetAttribute("feedback", ControlModule.m_oSession.UserSubmittedFeedbackCount())
                    Else
                        root.SetAttribute("response", "0")
                        root.SetAttribute("feedback", "0")
                    End If
                    If iIndex > 0 Then
                        root.SetAttribute("index", iIndex)
                        root.SetAttribute("count", iCount)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Response.AppendChild(root)
        Dim ByteResponse As Byte() = System.Text.Encoding.ASCII.GetBytes(Response.InnerXml)
        m_oPresenterware.Send(ByteResponse)
        Response = Nothing
        root = Nothing
        ByteResponse = Nothing
    End Sub


    ''' <summary>
    ''' Unlike the other handlers, these two acknowledge before acting, and both toggle the same
    ''' grid display.
    ''' </summary>
    Private Sub m_oPresenterware_ToggleNonResponseGrid() Handles m_oPresenterware.ToggleNonResponseGrid
        m_oPresenterware.SendACK()
        If m_oPresenterware.oClient.Authenticated Then ControlModule.m_ofrmMain.ToggleGrids()
    End Sub
    Private Sub m_oPresenterware_ToggleResponseGrid() Handles m_oPresenterware.ToggleResponseGrid
        m_oPresenterware.SendACK()
        If m_oPresenterware.oClient.Authenticated Then ControlModule.m_ofrmMain.ToggleGrids()
    End Sub

#End Region

#End Region
    ''' <summary>
    ''' Passes the source's connection text straight through; needs Initialize.
    ''' </summary>
    Public ReadOnly Property ConnectionInfo() As String
        Get
            Return m_oResponseSource.ConnectionInfo
        End Get
    End Property


End Module
