' Runs one live polling session: it keeps a session, a response source and a polling state, and
' sends everything the response source reports into the session before raising it again as
' controller events for attached viewers. Initialize must run first, because it creates the
' session, takes the response source and its channel manager and presenter objects, and copies the
' settings into them. A presentation poll moves Closed, Opening, Open through StartPolling and
' back through Closing to Closed in EndPolling; incoming responses are kept only while the
' response source's polling mode is not Closed. When a polling object is set, responses and
' feedback go straight to it and the session is left alone.
Imports Turning.Repository
Imports Lorvonia.TTResponseSources
Imports TTUserControls
Imports System.IO
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTSessionLibrary.TTEvents
Imports CYVIRO
Imports System.ComponentModel

''' <summary>
''' Abstract base for concrete controllers: subclasses supply the application name, the backup file,
''' saving, continuing and resetting, and form visibility handling, while this class owns the event
''' relays. Fields declared WithEvents have their Handles methods attached to whatever object is
''' assigned, so replacing one of them moves the handlers to the new object.
''' </summary>
Public MustInherit Class BaseController
    Implements ITTSessionController, ITTPollingController, ITTMessagingController
#Region " Member Variables and Properties "
    Public MustOverride ReadOnly Property ApplicationName As String
    Public MustOverride ReadOnly Property BackupFile As String

    ''' <summary>
    ''' Read by ReadSettings and Initialize, and again on every incoming message, to apply messaging
    ''' and participant-list enforcement.
    ''' </summary>
    Public WithEvents _settings As ITTControllerSettings
    Protected _instance As BaseController
    ''' <summary>
    ''' Replaced by InternalResetSession and InternalContinueSession; because it is WithEvents, the
    ''' session handlers at the end of the class follow each new instance.
    ''' </summary>
    Protected WithEvents _session As TTSession
    ''' <summary>
    ''' Together with _isAnonymous, records the participant mode that InternalResetSession
    ''' reapplies. MakeAutoList and MakeAnonymousList set one flag and clear the other, and reset
    ''' checks auto before anonymous.
    ''' </summary>
    Protected _isAuto As Boolean = False
    Protected _isAnonymous As Boolean = False
    ''' <summary>
    ''' The live participant list of the current session, re-read after every list change so that
    ''' its WithEvents handlers watch the list actually in use.
    ''' </summary>
    Protected WithEvents _sessionParticipants As TTParticipantList
    ''' <summary>
    ''' The participant list chosen by the user, kept so InternalResetSession can apply it to a
    ''' fresh session; it is set to Nothing when auto or anonymous mode is picked.
    ''' </summary>
    Protected WithEvents _participants As TTParticipantList
    Protected _lastBackup As Date
    Protected _questionListName As String
    Protected _wasContinued As Boolean = False
    Protected _originalParticipantList As TTParticipantList = Nothing
    Protected _pollingType As ITTPollingController.PollingType = ITTPollingController.PollingType.None
    ''' <summary>
    ''' Lifecycle of a poll: StartPolling moves it from Closed through Opening to Open, and
    ''' EndPolling moves it through Closing back to Closed, raising PollingStateChanged at each
    ''' step.
    ''' </summary>
    Protected _pollingState As ITTPollingController.PollingState = ITTPollingController.PollingState.Closed
    ''' <summary>
    ''' EndPolling sets this back to None after a presentation poll closes, so
    ''' PollingFromQuestionList reads False until something sets it again.
    ''' </summary>
    Protected _questionSource As ITTPollingController.QuestionSource = ITTPollingController.QuestionSource.None
    ''' <summary>
    ''' Applies to one question only: EndPolling clears it whether or not the question got
    ''' responses.
    ''' </summary>
    Protected _onTheFlyTeamAssignment As Boolean = False
    Protected _useDefaultQuestion As Boolean = False
    ''' <summary>
    ''' True after a presentation question closes with responses and has been saved; False after one
    ''' closes without any.
    ''' </summary>
    Protected _hasFreshData As Boolean = False
    Protected _rePoll As Boolean = False
    Protected _lastQuestion As TTQuestion
    ''' <summary>
    ''' Set to the session's current question when StartPolling runs, and cleared on reset or when a
    ''' question closes without responses.
    ''' </summary>
    Protected _currentResultsQuestion As TTQuestion
    Protected _isCurrentQuestionReadOnly As Boolean = False
    Protected _correctButtonPressCount As Integer = 0
    Protected _startTime As Date
    Protected _stopTime As Date
    ''' <summary>
    ''' Per-question count, set to zero by StartPolling. The total below counts every accepted
    ''' response and is not zeroed by any code in this class.
    ''' </summary>
    Protected _responsesReceived As Integer = 0
    Protected _totalResponsesReceived As Integer = 0
    Protected _usingPresenterCard As Boolean = False
    Protected _anonymousToggle As Boolean = False
    Protected _workingDirectory As String = ""

    'Response Source Support
    Protected WithEvents _responseSource As TTResponseSource
    Protected WithEvents _channelManager As TTChannelManager
    Protected WithEvents _presenterWare As TTPresenterWare
    Protected WithEvents _pollingObject As TTPollingObject

    Public ReadOnly Property PollingFromQuestionList As Boolean
        Get
            Return _questionSource = ITTPollingController.QuestionSource.QuestionList
        End Get
    End Property

    Public ReadOnly Property QuestionSource As ITTPollingController.QuestionSource
        Get
            Return _questionSource
        End Get
    End Property

    Public Property AnonymousToggle As Boolean
        Get
            Return _anonymousToggle
        End Get
        Set(value As Boolean)
            _anonymousToggle = value
        End Set
    End Property

    Public Property PollingObject As TTPollingObject
        Get
            Return _pollingObject
        End Get
        Set(value As TTPollingObject)
            _pollingObject = value
        End Set
    End Property

    Public Property OnTheFlyGroupOrTeamAssignment As Boolean
        Get
            Return _onTheFlyTeamAssignment
        End Get
        Set(value As Boolean)
            _onTheFlyTeamAssignment = value
        End Set
    End Property

    ''' <summary>
    ''' Passes a new ISynchronizeInvoke to the response source for its event marshalling; before
    ''' Initialize sets a response source this does nothing.
    ''' </summary>
    Public Sub ChangeSyncObject(syncObject As ISynchronizeInvoke)
        If _responseSource IsNot Nothing Then
            _responseSource.ChangeSyncSource(syncObject)
        End If
    End Sub

    ''' <summary>
    ''' Reports False when no response source is set yet, instead of failing.
    ''' </summary>
    Public ReadOnly Property PollTest As Boolean
        Get
            If _responseSource IsNot Nothing Then
                Return _responseSource.PollTest
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HasFreshData As Boolean
        Get
            Return _hasFreshData
        End Get
    End Property

    Public Property WorkingDirectory As String
        Get
            Return _workingDirectory
        End Get
        Set(value As String)
            _workingDirectory = value
        End Set
    End Property

#End Region

#Region " Session Interface "

#Region " Session Saved "
    Public Event QuestionPollingCompleted(ByVal lastQuestion As TTQuestion) Implements ITTSessionController.QuestionPollingCompleted
    Public Event SessionChanged() Implements ITTSessionController.SessionChanged
    Public Event SessionSaved() Implements ITTSessionController.SessionSaved
    Public Event QuestionRemoved(ByVal oQuestion As Lorvonia.TTSessionLibrary.TTQuestion) Implements ITTSessionController.QuestionRemoved

    ''' <summary>
    ''' Subscribes the viewer's four handlers to the session events. Call DetachSessionViewer with
    ''' the same viewer to unsubscribe; attaching the same viewer twice makes each event reach it
    ''' twice.
    ''' </summary>
    Public Sub AttachSessionViewer(ByRef viewer As ITTSessionViewer) Implements ITTSessionController.AttachSessionViewer
        AddHandler SessionSaved, AddressOf viewer.OnSessionSaved
        AddHandler SessionChanged, AddressOf viewer.OnSessionChanged
        AddHandler QuestionPollingCompleted, AddressOf viewer.OnQuestionPollingCompleted
        AddHandler QuestionRemoved, AddressOf viewer.OnQuestionRemoved
    End Sub

    Public Sub DetachSessionViewer(ByRef viewer As ITTSessionViewer) Implements ITTSessionController.DetachSessionViewer
        RemoveHandler SessionSaved, AddressOf viewer.OnSessionSaved
        RemoveHandler SessionChanged, AddressOf viewer.OnSessionChanged
        RemoveHandler QuestionPollingCompleted, AddressOf viewer.OnQuestionPollingCompleted
        RemoveHandler QuestionRemoved, AddressOf viewer.OnQuestionRemoved
    End Sub

#End Region

    ''' <summary>
    ''' The time is stored only after the backup call returns, so a backup that throws leaves
    ''' LastBackup at the previous value.
    ''' </summary>
    Public Sub BackupData() Implements ITTSessionController.BackupData 'save data in temp location
        Recovery.BackupSessionData(_session)
        _lastBackup = Date.Now()
    End Sub

    'override existing session with new session
    Protected Sub InternalContinueSession(session As TTSession)
        ' Assigning the WithEvents field moves the session handlers to the continued session, and
        ' the participant list is read again so list events come from its list.
        _session = session
        _sessionParticipants = _session.ParticipantList()
        _session.ProductName = "DraleZa"
        _wasContinued = True
        RaiseEvent SessionChanged()
    End Sub

    ''' <summary>
    ''' Order matters here: analytics close on the outgoing session before it is replaced, the new
    ''' session's working folder is emptied, device and response-source state restart, and the saved
    ''' participant mode is reapplied before viewers hear SessionChanged and MessagesCleared.
    ''' </summary>
    Protected Sub InternalResetSession()
        Analytics.EndPollingSession(_session)

        _currentResultsQuestion = Nothing
        _session = New TTSession(TTSessionType.DraleZa)
        _session.WorkingDirectory = Repository.WorkingSessionPath
        _session.ProductName = "DraleZa"

        ' Clears the shared working path that was just assigned, so no files from an earlier
        ' session remain in it.
        TTDirectory.ClearFolder(_session.WorkingDirectory)

        ' Emptying the registered devices resets the capacity count that IsValidDevice enforces.
        _validDevices.Clear()

        _responseSource.ResetSession()

        ' Auto mode wins over anonymous mode, and an explicit participant list is applied only
        ' when neither flag is set.
        If _isAuto Then
            _session.MakeAutoList()
        ElseIf _isAnonymous Then
            _session.MakeAnonymous()
        ElseIf _participants IsNot Nothing Then
            _session.ApplyParticipantList(_participants, Nothing, False)
        End If

        ' Read again after the mode is applied so the WithEvents list handlers attach to the list
        ' the new session actually uses.
        _sessionParticipants = _session.ParticipantList()

        RaiseEvent SessionChanged()
        RaiseEvent MessagesCleared()
    End Sub

    Public ReadOnly Property CurrentSession As TTSession Implements ITTSessionController.CurrentSession
        Get
            Return _session
        End Get
    End Property

    Public ReadOnly Property LastBackup As Date Implements ITTSessionController.LastBackup
        Get
            Return _lastBackup
        End Get
    End Property

    Public Sub MakeSessionAnonymous() Implements ITTSessionController.MakeSessionAnonymous
        _session.MakeAnonymous()
    End Sub

    ''' <summary>
    ''' Returns a file name without its extension that does not exist yet. The directory is joined
    ''' directly to the name, so it must end with a path separator. Example: directory "C:\S\", name
    ''' "Quiz", extension ".dat"; if Quiz.dat and Quiz (2).dat exist, the loop tests "Quiz (2)" and
    ''' then "Quiz (3)" and returns "Quiz (3)".
    ''' </summary>
    Protected Function HandleDuplicateNames(name As String, directory As String, extension As String) As String
        Dim tempName As String = name
        Dim counter As Integer = 2

        Do While File.Exists(directory & tempName & extension)
            tempName = name & " (" & counter & ")"
            counter = counter + 1
        Loop

        Return tempName
    End Function

    Public ReadOnly Property WasContinued As Boolean Implements ITTSessionController.WasContinued
        Get
            Return _wasContinued
        End Get
    End Property

    ''' <summary>
    ''' Saving, continuing and resetting depend on the concrete application; subclasses typically
    ''' build on the protected InternalContinueSession and InternalResetSession.
    ''' </summary>
    Public MustOverride Sub ContinueSession() Implements ITTSessionController.ContinueSession
    Public MustOverride Function SaveSession(upload As Boolean) As DialogResult Implements ITTSessionController.SaveSession
    Public MustOverride Function SaveSessionPrompt(upload As Boolean) As DialogResult
    Public MustOverride Sub ResetSession() Implements ITTSessionController.ResetSession

#End Region

#Region " Polling Interface "

#Region " Polling State "

    ''' <summary>
    ''' Subscribes the viewer's four polling handlers; pair each call with DetachPollingViewer for
    ''' the same viewer.
    ''' </summary>
    Public Sub AttachPollingViewer(ByRef viewer As ITTPollingViewer) Implements ITTPollingController.AttachPollingViewer
        AddHandler PollingStateChanged, AddressOf viewer.OnPollingStateChanged
        AddHandler ResponseReceived, AddressOf viewer.OnResponseReceived
        AddHandler DevicesChanged, AddressOf viewer.OnDevicesChanged
        AddHandler ResponseCleared, AddressOf viewer.OnResponseCleared
    End Sub

    ''' <summary>
    ''' Shows the response source's connection form, passing the repository's FIPS setting.
    ''' </summary>
    Public Sub ConnectToResponseWare() Implements ITTPollingController.ConnectToResponseWare
        _responseSource.ShowResponseWareForm(Repository.FIPSEnabled)
    End Sub

    Public ReadOnly Property CurrentPollingMode As TTResponseSource.TPPollingMode Implements ITTPollingController.CurrentPollingMode
        Get
            Return _responseSource.PollingMode
        End Get
    End Property

    ''' <summary>
    ''' The setter only stores the value; code that changes the state raises PollingStateChanged
    ''' itself.
    ''' </summary>
    Public Property CurrentPollingState As ITTPollingController.PollingState Implements ITTPollingController.CurrentPollingState
        Get
            Return _pollingState
        End Get
        Set(value As ITTPollingController.PollingState)
            _pollingState = value
        End Set
    End Property

    Public Property CurrentPollingType As ITTPollingController.PollingType Implements ITTPollingController.CurrentPollingType
        Get
            Return _pollingType
        End Get
        Set(value As ITTPollingController.PollingType)
            _pollingType = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the session's current question; the setter stores value.Base, so passing
    ''' Nothing throws a NullReferenceException.
    ''' </summary>
    Public Property CurrentQuestion As ITTQuestion Implements ITTPollingController.CurrentQuestion
        Get
            Return _session.CurrentQuestion
        End Get
        Set(value As ITTQuestion)
            _session.CurrentQuestion = value.Base
        End Set
    End Property

    Public Sub DetachPollingViewer(ByRef viewer As ITTPollingViewer) Implements ITTPollingController.DetachPollingViewer
        RemoveHandler PollingStateChanged, AddressOf viewer.OnPollingStateChanged
        RemoveHandler ResponseReceived, AddressOf viewer.OnResponseReceived
        RemoveHandler DevicesChanged, AddressOf viewer.OnDevicesChanged
        RemoveHandler ResponseCleared, AddressOf viewer.OnResponseCleared
    End Sub

    Public ReadOnly Property CurrentResultsQuestion As ITTQuestion
        Get
            Return _currentResultsQuestion
        End Get
    End Property

    ''' <summary>
    ''' Has three paths: an active polling object is closed with both state events; a presentation
    ''' poll is closed, scored and saved or discarded; any other type with no polling object only
    ''' tells the response source to stop, without changing state or raising events.
    ''' </summary>
    Public Overridable Sub EndPolling() Implements ITTPollingController.EndPolling
        If _pollingObject IsNot Nothing Then
            _responseSource.EndPolling(True, False)
            ' Read before _pollingObject is cleared, because PollingObjectPollType inspects that
            ' field and would return None afterwards.
            Dim lastPollType As ITTPollingController.PollingType = PollingObjectPollType()
            _pollingState = ITTPollingController.PollingState.Closing
            RaiseEvent PollingStateChanged(lastPollType, _pollingState)
            _pollingObject = Nothing
            _pollingState = ITTPollingController.PollingState.Closed
            RaiseEvent PollingStateChanged(lastPollType, _pollingState)
        Else

            If CurrentPollingType = ITTPollingController.PollingType.Presentation Then
                ' The first EndPolling argument is False only when the current question has at
                ' least one response; an empty question ends with True, as the other paths do.
                If _session.CurrentQuestion IsNot Nothing AndAlso _session.CurrentQuestion.ResponseCount > 0 Then
                    _responseSource.EndPolling(False, False)
                Else
                    _responseSource.EndPolling(True, False)
                End If
                _pollingState = ITTPollingController.PollingState.Closing
                RaiseEvent PollingStateChanged(ITTPollingController.PollingType.Presentation, ITTPollingController.PollingState.Closing)

                ' A question with responses is stamped, trimmed, optionally made anonymous,
                ' scored, recorded and saved; one without responses is removed from the session.
                If _session.CurrentQuestion IsNot Nothing Then
                    If _session.CurrentQuestion.ResponseCount > 0 Then
                        _session.CurrentQuestion.EndTime = Now

                        If _onTheFlyTeamAssignment Then
                            Dim multiQuestion As MultiChoiceQuestion = DirectCast(_session.CurrentQuestion, MultiChoiceQuestion)
                            ' Removes unused answers from the end backward so earlier indices stay
                            ' valid. Example: AnswerCount 6 and HighestResponse 2 give i = 5, 4,
                            ' 3, leaving answers 0 to 2; if HighestResponse is AnswerCount - 1 or
                            ' more the loop does nothing. The DirectCast throws
                            ' InvalidCastException if the question is not a MultiChoiceQuestion.
                            For i As Integer = _session.CurrentQuestion.AnswerCount - 1 To multiQuestion.HighestResponse + 1 Step -1
                                _session.CurrentQuestion.RemoveAnswer(i)
                            Next
                        End If
                        _onTheFlyTeamAssignment = False

                        _lastQuestion = _session.CurrentQuestion
                        If _anonymousToggle AndAlso _lastQuestion IsNot Nothing Then
                            _lastQuestion.MakeAnonymous()
                        End If
                        ' Scoring comes after the anonymous conversion and before the question is
                        ' added to the participant list.
                        _lastQuestion.Score()

                        If _lastQuestion.IncludeinParticipantList Then
                            _lastQuestion.AddToParticipantList()
                        End If

                        ' The closed event carries the current question count, matching the opened
                        ' event written by StartPolling.
                        _session.AddEvent(New QuestionPollingClosedEvent(_session.QuestionCount))
                        _session.MakeDirty()
                        ' Writes session data on every close with responses, then marks the data
                        ' as fresh for HasFreshData.
                        TurningFileIO.SaveSessionData(_session)
                        _hasFreshData = True
                    Else
                        ' Closing without responses logs the closed event and then removes the
                        ' question, so unanswered polls do not stay in the session.
                        _onTheFlyTeamAssignment = False
                        _currentResultsQuestion = Nothing
                        _session.AddEvent(New QuestionPollingClosedEvent(_session.QuestionCount))

                        _session.CurrentQuestion.Remove()
                        _hasFreshData = False
                    End If
                End If

                _rePoll = False

                ' Lets pending window messages run before the stop time is taken and viewers are
                ' notified.
                Application.DoEvents()
                _stopTime = Now()
                _pollingState = ITTPollingController.PollingState.Closed
                ' Raised before the Closed state change. After a close with no responses,
                ' _lastQuestion still refers to the previously scored question, or Nothing if
                ' there was none.
                RaiseEvent QuestionPollingCompleted(_lastQuestion)
                RaiseEvent PollingStateChanged(ITTPollingController.PollingType.Presentation, ITTPollingController.PollingState.Closed)
                _questionSource = ITTPollingController.QuestionSource.None
            Else
                ' Stops the source for any other poll type while leaving _pollingState and the
                ' events alone.
                _responseSource.EndPolling(True, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only Open counts as polling; Opening and Closing both report False.
    ''' </summary>
    Public ReadOnly Property IsPolling As Boolean
        Get
            Select Case CurrentPollingState
                Case ITTPollingController.PollingState.Closed : Return False
                Case ITTPollingController.PollingState.Closing : Return False
                Case ITTPollingController.PollingState.Open : Return True
                Case ITTPollingController.PollingState.Opening : Return False
                Case Else : Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Ready when simulated responses are on or a real response source is present; simulation alone
    ''' is enough here.
    ''' </summary>
    Public ReadOnly Property IsReadyToPoll As Boolean Implements ITTPollingController.IsReadyToPoll
        Get
            If Not _responseSource.UseSimulated AndAlso Not _responseSource.HasResponseSource Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public Sub MakeCurrentQuestionAnonymous() Implements ITTPollingController.MakeCurrentQuestionAnonymous
        CurrentQuestion.Base.MakeAnonymous()
    End Sub

    ''' <summary>
    ''' Example: after a close, start 10:00:00 and stop 10:00:45 give 45 seconds; while a poll is
    ''' not Closed, Now is used in place of the stop time. A negative span, such as a stop time
    ''' older than the current start, returns zero.
    ''' </summary>
    Public ReadOnly Property PollingDuration As TimeSpan Implements ITTPollingController.PollingDuration
        Get
            Dim duration As TimeSpan
            If CurrentPollingState = ITTPollingController.PollingState.Closed Then
                duration = PollingStopTime - PollingStartTime
            Else
                duration = Now() - PollingStartTime
            End If
            If duration.CompareTo(New System.TimeSpan(0)) < 0 Then
                Return New TimeSpan(0)
            Else
                Return duration
            End If
        End Get
    End Property

    Public ReadOnly Property PollingStartTime As Date Implements ITTPollingController.PollingStartTime
        Get
            Return _startTime
        End Get
    End Property

    Public Event PollingStateChanged(ByVal pollingType As ITTPollingController.PollingType, ByVal pollingState As ITTPollingController.PollingState) Implements ITTPollingController.PollingStateChanged

    Public ReadOnly Property PollingStopTime As Date Implements ITTPollingController.PollingStopTime
        Get
            Return _stopTime
        End Get
    End Property

    Public Event ResponseReceived(ByVal response As TTResponse) Implements ITTPollingController.ResponseReceived

    Public Event ResponseCleared(ByVal response As TTResponse) Implements ITTPollingController.ResponseCleared

    Public ReadOnly Property ResponsesReceivedCount As Integer Implements ITTPollingController.ResponsesReceivedCount
        Get
            Return _responsesReceived
        End Get
    End Property

    ''' <summary>
    ''' Does nothing unless the state is Closed and IsSessionReady passes. If the question to poll
    ''' is missing or already asked, only the results question is updated and the state stays
    ''' Closed.
    ''' </summary>
    Public Overridable Sub StartPolling(question As ITTQuestion) Implements ITTPollingController.StartPolling
        If CurrentPollingState <> ITTPollingController.PollingState.Closed Then Exit Sub
        If Not IsSessionReady() Then Exit Sub

        If question IsNot Nothing Then
            ' When a question is passed, its base is copied into the session and the session is
            ' marked changed; passing Nothing polls the session's existing current question.
            _session.CopyQuestion(question.Base)
            _session.MakeDirty()
            If AnonymousToggle Then
                _session.CurrentQuestion.Anonymous = True
            End If
        End If

        _currentResultsQuestion = _session.CurrentQuestion

        If _session.CurrentQuestion IsNot Nothing AndAlso Not _session.CurrentQuestion.Asked Then
            Me.CurrentPollingType = ITTPollingController.PollingType.Presentation
            Me.CurrentPollingState = ITTPollingController.PollingState.Opening
            RaiseEvent PollingStateChanged(ITTPollingController.PollingType.Presentation, ITTPollingController.PollingState.Opening)

            ' The read-only flag is cleared only for questions that do not come from a question
            ' list; list questions keep the value set elsewhere.
            If Not PollingFromQuestionList Then
                _isCurrentQuestionReadOnly = False
            End If

            _correctButtonPressCount = 0
            _responsesReceived = 0

            ' One timestamp serves both the question and the controller, so PollingDuration and
            ' the question's own start time agree.
            Dim startTime As Date = Now
            _session.CurrentQuestion.StartTime = startTime
            _startTime = startTime

            ' Emptying the confirmation list lets each device send one "?" again for this
            ' question.
            _gaveFeedbackList.Clear()

            If _session.CurrentQuestion.TPQuestionType = TTQuestionType.Hotspot Then
                Dim whichImage As Image = CType(_session.CurrentQuestion, Lorvonia.TTSessionLibrary.HotSpotQuestion).LoadHotSpotImage()
                ' A hotspot image is sent to the responders as JPEG bytes; a question without one sends none.
                _responseSource.StartPolling(_session.CurrentQuestion, Nothing, If(whichImage Is Nothing, Nothing, ImageToByteArray(whichImage)))
            Else
                _responseSource.StartPolling(_session.CurrentQuestion, Nothing, Nothing)
            End If

            ' Records the account's seat count on the session at each poll start.
            _session.RuntimeSeatCount = Repository.UserAccount.SeatCount
            _session.AddEvent(New QuestionPollingOpenedEvent(_session.QuestionCount))
            _pollingState = ITTPollingController.PollingState.Open
            RaiseEvent PollingStateChanged(ITTPollingController.PollingType.Presentation, ITTPollingController.PollingState.Open)
        End If
    End Sub

    ''' <summary>
    ''' Encodes the image as JPEG into a memory buffer; the caller's image is not disposed here.
    ''' </summary>
    Private Function ImageToByteArray(image As Drawing.Image) As Byte()
        Using ms = New MemoryStream()
            image.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Builds a single-answer multiple-choice question inside a throwaway session that borrows the
    ''' current template fonts, so it displays like session questions while the real session stays
    ''' unchanged. The poll type, taken from PollingObjectPollType, is Test, Registration or None.
    ''' Nothing happens unless the state is Closed.
    ''' </summary>
    Public Overridable Sub StartPolling(ByRef pollingObject As TTPollingObject) Implements ITTPollingController.StartPolling
        If CurrentPollingState = ITTPollingController.PollingState.Closed Then
            _pollingObject = pollingObject
            CurrentPollingType = PollingObjectPollType()
            CurrentPollingState = ITTPollingController.PollingState.Opening
            RaiseEvent PollingStateChanged(CurrentPollingType, ITTPollingController.PollingState.Opening)

            Dim tempSession As New TTSession(TTSessionType.DraleZa)
            tempSession.Template.AnswerFont = _session.Template.AnswerFont
            tempSession.Template.AnswerFontSize = _session.Template.AnswerFontSize
            tempSession.Template.QuestionFont = _session.Template.QuestionFont
            tempSession.Template.QuestionFontSize = _session.Template.QuestionFontSize
            tempSession.Template.RationaleFont = _session.Template.RationaleFont
            tempSession.Template.RationaleFontSize = _session.Template.RationaleFontSize
            tempSession.Template.NarrativeFont = _session.Template.NarrativeFont
            tempSession.Template.NarrativeFontSize = _session.Template.NarrativeFontSize

            Dim question As MultiChoiceQuestion = New MultiChoiceQuestion(tempSession)
            ' A limit of 1 lets each device give one answer to the polling object's question.
            question.ResponseLimit = 1
            question.Text = pollingObject.Title

            For i As Integer = 0 To pollingObject.AnswerCount - 1
                question.AddAnswer(pollingObject.Answer(i))
            Next

            question.BulletStyle = pollingObject.BulletStyle
            ' The polling object's OverrideHTML goes in the second argument, the slot that
            ' question polls fill with Nothing, and no image is sent.
            _responseSource.StartPolling(question, pollingObject.OverrideHTML, Nothing)
            _session.RuntimeSeatCount = Repository.UserAccount.SeatCount


            CurrentPollingState = ITTPollingController.PollingState.Open
            RaiseEvent PollingStateChanged(CurrentPollingType, ITTPollingController.PollingState.Open)
        End If
    End Sub

    Public ReadOnly Property TotalResponsesReceivedCount As Integer Implements ITTPollingController.TotalResponsesReceivedCount
        Get
            Return _totalResponsesReceived
        End Get
    End Property

    Public ReadOnly Property UsingPresenterCard As Boolean Implements ITTPollingController.UsingPresenterCard
        Get
            Return _usingPresenterCard
        End Get
    End Property

    Public ReadOnly Property UsingPresenterWare As Boolean Implements ITTPollingController.UsingPresenterWare
        Get
            ' False before Initialize, and also when the presenter component reports it is not
            ' active.
            If _responseSource IsNot Nothing AndAlso _responseSource.PresenterWare.Active Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property UsingResponseWare As Boolean Implements ITTPollingController.UsingResponseWare
        Get
            If _responseSource IsNot Nothing AndAlso _responseSource.RWWConnected Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Subclasses decide how the controller reacts when one of its forms is shown or hidden.
    ''' </summary>
    Public MustOverride Sub FormVisibilityChanged(changedForm As Form, isVisible As Boolean)

#End Region

#Region " Messaging "

    ''' <summary>
    ''' The sender argument is not used. The message is stored in the session as presenter-to-all
    ''' feedback before it is sent, and MessageSent uses an empty destination to mean everyone.
    ''' </summary>
    Public Sub BroadcastMessage(ByVal sender As String, ByVal message As String) Implements ITTMessagingController.BroadcastMessage

        CurrentSession.AddFeedback(New TTMessage(TTMessage.MessageType.PRESENTER_TO_ALL, message, "", ""))
        _responseSource.SendSessionMessage(message)

        RaiseEvent MessageSent("", message, Now)

    End Sub

    ''' <summary>
    ''' Clearing the confirmation list also lets every device send another "?" before the next poll.
    ''' </summary>
    Public Sub ClearMessages() Implements ITTMessagingController.ClearMessages
        If _gaveFeedbackList IsNot Nothing Then
            _gaveFeedbackList.Clear()
            RaiseEvent MessagesCleared()
        End If
    End Sub

    Public Event MessageReceived(ByVal sourceDeviceID As String, ByVal messageText As String, ByVal timestamp As Date, ByVal messageType As TTMessage.MessageType) Implements ITTMessagingController.MessageReceived

    Public Event MessageSent(ByVal destination As String, ByVal messageText As String, ByVal timestamp As Date) Implements ITTMessagingController.MessageSent

    Public Event MessagesCleared() Implements ITTMessagingController.MessagesCleared

    Public Event FailedChatSend(ByVal errorCode As ITTMessagingController.ChatErrorCode, ByVal messageText As String) Implements ITTMessagingController.FailedChatSend

    ''' <summary>
    ''' The timestamp is taken before the send, and a null or empty destination returns silently
    ''' without storing or raising anything.
    ''' </summary>
    Public Sub SendMessage(ByVal sender As String, ByVal destination As String, ByVal message As String) Implements ITTMessagingController.SendMessage
        Dim messageTime As Date = Now

        If String.IsNullOrEmpty(destination) Then Exit Sub

        CurrentSession.AddFeedback(New TTMessage(TTMessage.MessageType.PRESENTER_TO_INDIVIDUAL, message, String.Empty, destination))
        _responseSource.SendDeviceMessage(destination, message)

        RaiseEvent MessageSent(destination, message, messageTime)
    End Sub

    ''' <summary>
    ''' Subscribes the viewer's four messaging handlers; pair each call with DetachMessagingViewer
    ''' for the same viewer.
    ''' </summary>
    Public Sub AttachMessagingViewer(ByRef viewer As ITTMessagingViewer) Implements ITTMessagingController.AttachMessagingViewer
        AddHandler MessageReceived, AddressOf viewer.OnMessageReceived
        AddHandler MessageSent, AddressOf viewer.OnMessageSent
        AddHandler MessagesCleared, AddressOf viewer.OnMessagesCleared
        AddHandler FailedChatSend, AddressOf viewer.OnFailedChatSend
    End Sub

    Public Sub DetachMessagingViewer(ByRef viewer As ITTMessagingViewer) Implements ITTMessagingController.DetachMessagingViewer
        RemoveHandler MessageReceived, AddressOf viewer.OnMessageReceived
        RemoveHandler MessageSent, AddressOf viewer.OnMessageSent
        RemoveHandler MessagesCleared, AddressOf viewer.OnMessagesCleared
        RemoveHandler FailedChatSend, AddressOf viewer.OnFailedChatSend
    End Sub

#End Region

#End Region

#Region " Participant List "

    Public ReadOnly Property ActiveParticipantList As IEnumerable(Of TTParticipant) Implements ITTParticipantListController.ActiveParticipantList
        Get
            Return _session.ActiveParticipants
        End Get
    End Property

    ''' <summary>
    ''' Drops the chosen list, so a later reset builds an auto list and does not reapply the old
    ''' explicit one.
    ''' </summary>
    Public Sub MakeAutoList()
        _participants = Nothing
        _session.MakeAutoList()
        _sessionParticipants = _session.ParticipantList()
        _isAuto = True
        _isAnonymous = False
        RaiseEvent ParticipantListChanged()
    End Sub

    Public Sub MakeAnonymousList()
        _participants = Nothing
        _session.MakeAnonymous()
        _sessionParticipants = _session.ParticipantList()
        _isAuto = False
        _isAnonymous = True
        RaiseEvent ParticipantListChanged()
    End Sub

    ''' <summary>
    ''' Keeps the result of MakeCopy for reapplication on reset, while the session and response
    ''' source receive the passed list itself. The live list is read again so its WithEvents
    ''' handlers follow the new list.
    ''' </summary>
    Public Sub ChangeParticipantList(newParticipantList As TTParticipantList) Implements ITTParticipantListController.ChangeParticipantList
        _participants = newParticipantList.MakeCopy(False)
        If _session IsNot Nothing Then _session.ApplyParticipantList(newParticipantList, Nothing, False)
        If _responseSource IsNot Nothing Then _responseSource.ParticipantList = newParticipantList
        _sessionParticipants = _session.ParticipantList()
        RaiseEvent ParticipantListChanged()
    End Sub

    Public Event ParticipantInserted(newParticipant As TTParticipant) Implements ITTParticipantListController.ParticipantInserted

    Public Event ParticipantListChanged() Implements ITTParticipantListController.ParticipantListChanged

    Public Event ParticipantRemoved(oldParticipant As TTParticipant) Implements ITTParticipantListController.ParticipantRemoved

    Public Event ParticipantInfoChanged(changedParticipant As TTParticipant) Implements ITTParticipantListController.ParticipantInfoChanged

    Public Sub AttachParticipantListViewer(ByRef viewer As ITTParticipantListViewer) Implements ITTParticipantListController.AttachParticipantListViewer
        AddHandler ParticipantListChanged, AddressOf viewer.OnParticipantListChanged
        AddHandler ParticipantInserted, AddressOf viewer.OnParticipantInserted
        AddHandler ParticipantRemoved, AddressOf viewer.OnParticipantRemoved
        AddHandler ParticipantInfoChanged, AddressOf viewer.OnParticipantInfoChanged
    End Sub

    Public Sub DetachParticipantListViewer(ByRef viewer As ITTParticipantListViewer) Implements ITTParticipantListController.DetachParticipantListViewer
        RemoveHandler ParticipantListChanged, AddressOf viewer.OnParticipantListChanged
        RemoveHandler ParticipantInserted, AddressOf viewer.OnParticipantInserted
        RemoveHandler ParticipantRemoved, AddressOf viewer.OnParticipantRemoved
        RemoveHandler ParticipantInfoChanged, AddressOf viewer.OnParticipantInfoChanged

    End Sub

#End Region

#Region " Startup & ShutDown "

    ''' <summary>
    ''' Must run before anything else that touches the response source or the session. The settings
    ''' field is set before ReadSettings because that method reads it.
    ''' </summary>
    Public Overridable Sub Initialize(ByVal responseSource As TTResponseSource, settings As ITTControllerSettings)
        _session = New TTSession(TTSessionType.Unknown)
        _participants = New TTParticipantList
        _responseSource = responseSource
        _responseSource.RIDeviceStart()
        ' Simulated polling with no participant list that assigns devices answers from one device per licensed seat.
        _responseSource.SimulateCount = Repository.UserAccount.SeatCount
        _settings = settings

        ReadSettings()

        _validDevices.Clear()

        ' Assigning these WithEvents fields attaches ChannelManagerDevicesChanged and any
        ' presenter handlers to the response source's own objects.
        _channelManager = _responseSource.ChannelManager
        _presenterWare = _responseSource.PresenterWare
        _presenterWare.PollingApp = Lorvonia.TTResponseSources.TTPresenterWare.ePollingApp.TPAW
        ' The listener takes the saved port and name; the mobile presenter only accepts data when the setting allows it.
        _presenterWare.LocalPort = _settings.IpadPresenterPort
        _presenterWare.BonjourName = _settings.BonjourName
        _presenterWare.AcceptData = _settings.EnableiPadPresenter

    End Sub

    ''' <summary>
    ''' Shuts down the presenter listener before the fields are set to Nothing; clearing WithEvents
    ''' fields also detaches their handlers. Afterwards, members that use the session or response
    ''' source throw.
    ''' </summary>
    Public Overridable Sub Dispose(ByRef Cancel As Boolean)
        _presenterWare.Shutdown()
        _presenterWare = Nothing
        _channelManager = Nothing
        _responseSource = Nothing
        _session = Nothing
        _participants = Nothing
    End Sub

#End Region

#Region " Polling Hardware "

    ''' <summary>
    ''' Logs every code under its enum name. For the three Bad codes, the message is split on "|"
    ''' and the halves are passed in reverse order: "ABC|hello" becomes an event built with
    ''' ("hello", "ABC"), and a message without "|" gives ("", whole message).
    ''' </summary>
    Private Sub ResponseSource_ErrorMessage(errorCode As TTResponseSourceCodes, message As String, ByRef response As String) Handles _responseSource.ErrorMessage

        TTLog.LogMessage(TTLog.LogEventType.Warning, [Enum].GetName(errorCode.GetType, errorCode), message)

        Select Case errorCode
            Case TTResponseSourceCodes.BadDeviceID
                If _session IsNot Nothing Then
                    _session.AddEvent(New BadDeviceIdEvent(message))
                End If
            Case TTResponseSourceCodes.BadFeedback
                If _session IsNot Nothing Then
                    Dim parts() As String = Split(message, "|", , CompareMethod.Binary)
                    If parts.Length > 0 Then
                        If parts.Length > 1 Then
                            _session.AddEvent(New BadFeedbackEvent(parts(1), parts(0)))
                        Else
                            _session.AddEvent(New BadFeedbackEvent("", parts(0)))
                        End If
                    Else
                        _session.AddEvent(New BadFeedbackEvent("", ""))
                    End If
                End If
            Case TTResponseSourceCodes.BadResponse
                If _session IsNot Nothing Then
                    Dim parts() As String = Split(message, "|", , CompareMethod.Binary)
                    If parts.Length > 0 Then
                        If parts.Length > 1 Then
                            _session.AddEvent(New BadResponseEvent(parts(1), parts(0)))
                        Else
                            _session.AddEvent(New BadResponseEvent("", parts(0)))
                        End If
                    Else
                        _session.AddEvent(New BadResponseEvent("", ""))
                    End If
                End If
            Case TTResponseSourceCodes.BadUserInfo
                If _session IsNot Nothing Then
                    Dim parts() As String = Split(message, "|", , CompareMethod.Binary)
                    If parts.Length > 0 Then
                        If parts.Length > 1 Then
                            _session.AddEvent(New BadUserInfoEvent(parts(1), parts(0)))
                        Else
                            _session.AddEvent(New BadUserInfoEvent("", parts(0)))
                        End If
                    Else
                        _session.AddEvent(New BadUserInfoEvent("", ""))
                    End If
                End If
            ' For any other code, only the literal "RWHOSTDISCONNECT" message shows a dialog;
            ' everything else is only logged.
            Case Else
                Select Case message
                    Case "RWHOSTDISCONNECT"
                        TTMsgBox.ShowForm(My.Resources.Localization.RWWDisconnectMsg, MsgBoxStyle.OkOnly, "", Nothing, "OK")
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Acts only while polling is not Closed and a current question exists; a device with no stored
    ''' response is ignored. The received-response counters are not lowered.
    ''' </summary>
    Private Sub ResponseSource_ClearResponse(ByRef deviceID As String) Handles _responseSource.ClearResponse
        If _responseSource.PollingMode <> TTResponseSource.TPPollingMode.Closed AndAlso _session.CurrentQuestion IsNot Nothing Then
            Dim response As TTResponse = _session.CurrentQuestion.Responses(deviceID)
            If response IsNot Nothing Then
                response.Remove()
                RaiseEvent ResponseCleared(response)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty feedback is dropped. While a polling object is active it receives the raw feedback
    ''' without checks; otherwise the device must pass the source-specific checks before the message
    ''' is stored and raised.
    ''' </summary>
    Public Sub ResponseSource_NewFeedback(source As String, deviceID As String, feedback As String, timeStamp As Date) Handles _responseSource.NewFeedback
        If feedback = "" Then Exit Sub

        If _pollingObject IsNot Nothing Then
            _pollingObject.Feedback(source, deviceID, feedback)
        Else

            If source = "ResponseWare" Then
                If Not isValidRWDevice(deviceID) Then Exit Sub
            Else
                ' The messaging setting is tested first, so with messaging off a device is never
                ' registered by IsValidDevice. AllowFeedback runs only for "?", so a device's
                ' second "?" in the same poll is dropped while other text still passes.
                If Not _settings.AllowMessaging OrElse Not IsValidDevice(deviceID) OrElse (feedback = "?" AndAlso Not AllowFeedback(deviceID)) Then Exit Sub
            End If

            _session.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, feedback, deviceID, ""))
            RaiseEvent MessageReceived(deviceID, feedback, timeStamp, TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER)
        End If
    End Sub

    ''' <summary>
    ''' Unlike feedback, chat is ignored entirely while a polling object is active. Accepted chat is
    ''' stored as individual-to-all.
    ''' </summary>
    Public Sub ResponseSource_NewChat(Source As String, deviceID As String, message As String, timeStamp As Date) Handles _responseSource.NewChat
        If message = "" OrElse _pollingObject IsNot Nothing Then Exit Sub

        If Source = "ResponseWare" Then
            If Not isValidRWDevice(deviceID) Then Exit Sub
        Else
            If Not _settings.AllowMessaging OrElse Not IsValidDevice(deviceID) OrElse (message = "?" AndAlso Not AllowFeedback(deviceID)) Then Exit Sub
        End If

        _session.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_ALL, message, deviceID, ""))
        RaiseEvent MessageReceived(deviceID, message, timeStamp, TTMessage.MessageType.INDIVIDUAL_TO_ALL)
    End Sub

    ''' <summary>
    ''' Every event is stored in the session; only events that produce a message are also raised to
    ''' messaging viewers.
    ''' </summary>
    Public Sub ResponseSource_NewEvent(newEvent As ITTEvent) Handles _responseSource.NewEvent
        If newEvent Is Nothing OrElse _session Is Nothing Then Exit Sub
        _session.AddEvent(newEvent)

        Dim [message] As TTMessage = newEvent.CreateEventMessage()
        If [message] Is Nothing Then Exit Sub
        RaiseEvent MessageReceived([message].SourceDeviceID, [message].GetDescription, [message].TimeStamp, [message].Type)
    End Sub

    ''' <summary>
    ''' A polling object receives every response without device checks. For session questions, the
    ''' counters rise only for responses that pass the device check.
    ''' </summary>
    Public Sub ResponseSource_NewResponse(ByRef source As String, ByRef deviceID As String, ByRef response As String) Handles _responseSource.NewResponse
        If _responseSource.PollingMode <> TTResponseSource.TPPollingMode.Closed Then
            If _pollingObject IsNot Nothing Then
                _pollingObject.Response(source, deviceID, response)
            Else
                If source = "ResponseWare" Then
                    If Not isValidRWDevice(deviceID) Then Exit Sub
                Else
                    If Not IsValidDevice(deviceID) Then Exit Sub
                End If
                Dim whichResponse As TTResponse = _session.CurrentQuestion.AddResponse(deviceID, response, Now)

                _responsesReceived += 1
                _totalResponsesReceived += 1
                RaiseEvent ResponseReceived(whichResponse)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The point is stored only when the current question is a hotspot question, after the same
    ''' source-specific device check used for text responses.
    ''' </summary>
    Public Sub ResponseSource_NewPointResponse(ByRef source As String, ByRef deviceID As String, ByRef response As PointF) Handles _responseSource.NewPointResponse
        If _responseSource.PollingMode <> TTResponseSource.TPPollingMode.Closed Then
            If source = "ResponseWare" Then
                If Not isValidRWDevice(deviceID) Then Exit Sub
            Else
                If Not IsValidDevice(deviceID) Then Exit Sub
            End If

            Dim whichResponse As TTResponse
            If _session.CurrentQuestion.TPQuestionType = TTQuestionType.Hotspot Then
                whichResponse = DirectCast(_session.CurrentQuestion, HotSpotQuestion).AddPointResponse(deviceID, response.X, response.Y, Now)
            End If

            _responsesReceived += 1
            _totalResponsesReceived += 1
            RaiseEvent ResponseReceived(whichResponse)
        End If
    End Sub

    ''' <summary>
    ''' The userInfo value is passed as the user ID, so a listed participant on an unassigned new
    ''' device can be accepted. The responder is created on first data and updated afterwards.
    ''' </summary>
    Public Sub ResponseSource_NewUserData(source As String, deviceID As String, firstName As String, lastName As String, userInfo As String, email As String) Handles _responseSource.NewUserData
        If source = "ResponseWare" Then
            If Not isValidRWDevice(deviceID) Then Exit Sub
        Else
            If Not IsValidDevice(deviceID, userInfo) Then Exit Sub
        End If

        If _session.Responder(deviceID) Is Nothing Then
            _session.AddResponder(deviceID, firstName, lastName, userInfo, email)
        Else
            _session.Responder(deviceID).AddUserData(firstName, lastName, userInfo, email)
        End If
    End Sub

    Private Sub ResponseSource_WarningMessage(Message As String) Handles _responseSource.WarningMessage
    End Sub

    Public ReadOnly Property IsResponseWareConnected As Boolean
        Get
            Return _responseSource.RWWConnected
        End Get
    End Property

    ''' <summary>
    ''' Maps the three known send-failure codes to messaging error codes; any other code raises
    ''' nothing.
    ''' </summary>
    Public Sub ResponseSource_FailedChatSend(errorCode As TTResponseSourceCodes, messageText As String) Handles _responseSource.FailedChatSend
        Select Case errorCode
            Case TTResponseSourceCodes.RWWMessageTooLong
                RaiseEvent FailedChatSend(ITTMessagingController.ChatErrorCode.MessageTooLong, messageText)
            Case TTResponseSourceCodes.RWWParticipantNotInSession
                RaiseEvent FailedChatSend(ITTMessagingController.ChatErrorCode.ParticipantNotInSession, messageText)
            Case TTResponseSourceCodes.RWWUnknownMessageError
                RaiseEvent FailedChatSend(ITTMessagingController.ChatErrorCode.UnknownMessageError, messageText)
        End Select
    End Sub

    Public Event DevicesChanged() Implements ITTPollingController.DevicesChanged

    ''' <summary>
    ''' Relays the channel manager's device change to polling viewers.
    ''' </summary>
    Private Sub ChannelManagerDevicesChanged() Handles _channelManager.DevicesChanged
        RaiseEvent DevicesChanged()
    End Sub

    Public ReadOnly Property ConnectionInfo As String
        Get
            Return _responseSource.ConnectionInfo
        End Get
    End Property

    Public Sub ShowResponseWareForm(fipsEnabled As Boolean)
        _responseSource.ShowResponseWareForm(fipsEnabled)
    End Sub

    Public ReadOnly Property ResponseWareServer As String Implements ITTPollingController.ResponseWareServer
        Get
            Return _responseSource.ResponseWareServerURL
        End Get
    End Property

    Public ReadOnly Property ResponseWareSessionId As String Implements ITTPollingController.ResponseWareSessionId
        Get
            Return _responseSource.SessionID
        End Get
    End Property

#Region " Valid Devices "

    ''' <summary>
    ''' Keys are device IDs after Common.LTrimZeros; the values are unused. Its count is checked
    ''' against the response source capacity, and InternalResetSession and Initialize empty it.
    ''' </summary>
    Protected _validDevices As New Dictionary(Of String, String)
    'Only the keys are important: they record which devices have already given a confirmation.
    Private _gaveFeedbackList As New SortedList(Of String, Integer)

    ''' <summary>
    ''' Needs Initialize to have set the channel manager.
    ''' </summary>
    Public ReadOnly Property ReceiverCount As Integer Implements ITTPollingController.ReceiverCount
        Get
            Return _channelManager.RFReceivers.Count
        End Get
    End Property

    ''' <summary>
    ''' Registers nothing and checks no capacity. It rejects a device only when enforcement is on,
    ''' the session uses an explicit list, and the device is not on that list; userId is not
    ''' consulted.
    ''' </summary>
    Private Function isValidRWDevice(deviceID As String, Optional userId As String = Nothing) As Boolean
        If _responseSource.EnforceParticipantList AndAlso Not _session.IsAutoList AndAlso Not _session.IsAnonymous AndAlso _session.ParticipantList.Participants(deviceID) Is Nothing Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Registered devices always pass. For a new device, capacity is checked first: with Capacity
    ''' 40 and 40 registered, a 41st device is rejected while the first 40 still pass. Each new
    ''' device that passes is registered, so this check also uses up capacity.
    ''' </summary>
    Private Function IsValidDevice(deviceID As String, Optional userId As String = Nothing) As Boolean
        Dim valid As Boolean = True
        deviceID = Common.LTrimZeros(deviceID)
        If _validDevices.ContainsKey(deviceID) Then
            valid = True
        Else
            If Not _responseSource.Unlimited AndAlso _responseSource.Capacity <= _validDevices.Count Then
                valid = False
            ElseIf _settings.EnforceParticipantList AndAlso Not _session.IsAutoList AndAlso Not _session.IsAnonymous AndAlso _session.ParticipantList.Participants(deviceID) Is Nothing Then
                valid = False
                ' Check username to see if they are a true active user that switched devices.
                If userId IsNot Nothing Then
                    ' A device not on the list is still accepted when its user ID matches a listed
                    ' participant with no assigned device; it is then registered like any other
                    ' valid device.
                    Dim part As TTParticipant = _session.ParticipantList.FindParticipantByUserID(userId)
                    If part IsNot Nothing Then
                        If String.IsNullOrEmpty(part.AssignedDeviceID) Then
                            valid = True
                        End If
                    End If
                End If
            End If

            ' Only add the device if it is valid and it is not already in the list of valid devices.
            If valid Then
                _validDevices.Add(deviceID, "")
            End If
        End If

        Return valid
    End Function

    ''' <summary>
    ''' Returns True the first time a device ID is seen since the list was last emptied and records
    ''' it; every later call returns False until StartPolling or ClearMessages empties the list.
    ''' </summary>
    Private Function AllowFeedback(deviceID As String) As Boolean
        'see if this device has already given a confirmation. If it has, return False, otherwise add it the to the "already given" list
        If _gaveFeedbackList.ContainsKey(deviceID) Then
            Return False
        Else
            _gaveFeedbackList.Add(deviceID, 0)
            Return True
        End If
    End Function

#End Region

    ''' <summary>
    ''' Copies the enforcement and notification settings into the response source, accepts user data
    ''' unless the session is anonymous, and lets the session take new devices only when the
    ''' participant list is not enforced.
    ''' </summary>
    Private Sub ReadSettings()
        _responseSource.EnforceParticipantList = _settings.EnforceParticipantList
        _responseSource.InvalidResponseNotification = _settings.InvalidResponseNotification
        _responseSource.AcceptUserData = Not _session.Anonymous
        If _session IsNot Nothing Then
            _session.AcceptNewDevices = Not _responseSource.EnforceParticipantList
        End If
    End Sub

    ''' <summary>
    ''' By default only a real response source counts as ready, so simulation alone is not enough to
    ''' start a question poll even though IsReadyToPoll accepts it.
    ''' </summary>
    Protected Overridable Function IsSessionReady() As Boolean
        Return _responseSource.HasResponseSource
    End Function

    ''' <summary>
    ''' A Nothing polling object, or one that is neither form type, maps to None, because TypeOf on
    ''' Nothing is False.
    ''' </summary>
    Private Function PollingObjectPollType() As ITTPollingController.PollingType
        If TypeOf _pollingObject Is frmPollingTest Then
            Return ITTPollingController.PollingType.Test
        ElseIf TypeOf _pollingObject Is frmRegistration Then
            Return ITTPollingController.PollingType.Registration
        Else
            Return ITTPollingController.PollingType.None
        End If
    End Function

#End Region

#Region " Session "

    ''' <summary>
    ''' Both the session's ParticipantAdded event and the live list's AddedParticipant event are
    ''' relayed as ParticipantInserted.
    ''' </summary>
    Private Sub SessionParticipantAdded(oParticipant As TTParticipant) Handles _session.ParticipantAdded, _sessionParticipants.AddedParticipant
        RaiseEvent ParticipantInserted(oParticipant)
    End Sub

    Private Sub SessionParticipantListChanged() Handles _session.ParticipantListChanged
        RaiseEvent ParticipantListChanged()
    End Sub

    Private Sub SessionParticipantInfoChanged(participant As TTParticipant) Handles _sessionParticipants.ParticipantInfoChanged
        RaiseEvent ParticipantInfoChanged(participant)
    End Sub

    Private Sub SessionParticipantRemoved(participant As TTParticipant) Handles _sessionParticipants.RemovedParticipant
        RaiseEvent ParticipantRemoved(participant)
    End Sub

    ''' <summary>
    ''' When removing the question leaves no current question, the response source's review ends
    ''' before viewers hear of the removal.
    ''' </summary>
    Private Sub SessionQuestionRemoved(question As TTQuestion) Handles _session.QuestionRemoved
        If Me._session.CurrentQuestion Is Nothing Then
            _responseSource.EndReview()
        End If

        RaiseEvent QuestionRemoved(question)
    End Sub

#End Region

End Class
