' Connects a session to the response-display form. It builds, shows and closes the roll-call grid
' form, and it answers the polling-controller and participant-list-controller interfaces for that
' form. SetSession must run before ShowRollCallGrid, because the form is built from the stored
' session's participant list and current question. Participant changes arrive through WithEvents
' handlers on the session and its list, and are re-raised as this class's own interface events.
' StartPolling and EndPolling stamp the start and stop times that PollingDuration compares.
Imports Lorvonia.TTSessionLibrary
Imports System.Windows.Forms
Imports TTPollingController


Namespace Bridges
Partial Public Class ResponseDisplayBridge
    Implements ITTPollingController, ITTParticipantListController

    ''' <summary>
    ''' Starts as Closed. StartPolling and EndPolling leave it alone; they only stamp times and
    ''' raise PollingStateChanged.
    ''' </summary>
    Private _pollingMode As Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode = Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.Closed
    ''' <summary>
    ''' Both times start at construction time, so PollingDuration measures from creation until
    ''' StartPolling first runs.
    ''' </summary>
    Private _pollingStartTime As Date = Now
    Private _pollingStopTime As Date = Now

    ''' <summary>
    ''' Declared WithEvents so the FormClosing handler below follows whichever form instance is
    ''' assigned here.
    ''' </summary>
    Private WithEvents _frmResponseDisplay As TTResponseGrids.frmResponseDisplay
    ''' <summary>
    ''' Assigning these WithEvents fields in SetSession moves the Handles handlers from the old
    ''' session and list to the new ones.
    ''' </summary>
    Private WithEvents _session As TTSession
    Private WithEvents _sessionParticipants As TTParticipantList

    Public ReadOnly Property ResponseDisplayForm As TTResponseGrids.frmResponseDisplay
        Get
            Return _frmResponseDisplay
        End Get
    End Property

    ''' <summary>
    ''' Reuses a live form. It builds a new form only when none exists or the previous one was
    ''' closed and disposed.
    ''' </summary>
    Public Sub ShowRollCallGrid()
        If _frmResponseDisplay Is Nothing OrElse _frmResponseDisplay.IsDisposed Then
            ' Needs SetSession to have run first, because _session.CurrentQuestion throws a
            ' NullReferenceException while _session is Nothing.
            _frmResponseDisplay = New TTResponseGrids.frmResponseDisplay(_sessionParticipants, g_oSettings, _session.CurrentQuestion)

            AttachParticipantListViewer(_frmResponseDisplay)
            AttachPollingViewer(_frmResponseDisplay)
        End If

        ' Show is called on both paths, so a hidden but live form is simply shown again.
        _frmResponseDisplay.Show()
    End Sub

    ''' <summary>
    ''' Does nothing when no live form exists, so it is harmless to call repeatedly or before any
    ''' grid was shown.
    ''' </summary>
    Public Sub CloseRollCallGrid()
        If _frmResponseDisplay IsNot Nothing AndAlso _frmResponseDisplay.IsDisposed = False Then
            DetachParticipantListViewer(_frmResponseDisplay)
            DetachPollingViewer(_frmResponseDisplay)

            _frmResponseDisplay.Close()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without a live form, so clearing before the grid is opened has no effect.
    ''' </summary>
    Public Sub ClearResponseData()
        If _frmResponseDisplay Is Nothing OrElse _frmResponseDisplay.IsDisposed Then
            Return
        End If

        _frmResponseDisplay.ClearResponseData()
    End Sub

    ''' <summary>
    ''' Dropping the reference makes the next ShowRollCallGrid build a fresh form.
    ''' </summary>
    Public Sub Dispose()
        CloseRollCallGrid()
        _frmResponseDisplay = Nothing
    End Sub

    ''' <summary>
    ''' True only when a form exists and its Visible flag is set; a missing form reports False.
    ''' </summary>
    Function isResponseDisplayVisible() As Boolean
        Dim argb_InSessionReview As Boolean

        argb_InSessionReview = False

        If _frmResponseDisplay IsNot Nothing Then
            If _frmResponseDisplay.Visible = True Then
                argb_InSessionReview = True
            End If
        End If

        isResponseDisplayVisible = argb_InSessionReview
    End Function

    ''' <summary>
    ''' Runs for every close, including one started by the user, so the viewers are detached however
    ''' the grid goes away.
    ''' </summary>
    Private Sub _frmResponseDisplay_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles _frmResponseDisplay.FormClosing
        DetachParticipantListViewer(_frmResponseDisplay)
        DetachPollingViewer(_frmResponseDisplay)
    End Sub

    Public Sub ConnectToResponseWare() Implements ITTPollingController.ConnectToResponseWare

    End Sub

    Public ReadOnly Property CurrentPollingMode() As Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode Implements ITTPollingController.CurrentPollingMode
        Get
            Return _pollingMode
        End Get
    End Property

    Public Property CurrentPollingState() As ITTPollingController.PollingState Implements ITTPollingController.CurrentPollingState

    Public Property CurrentPollingType() As ITTPollingController.PollingType Implements ITTPollingController.CurrentPollingType

    Public Property CurrentQuestion() As Lorvonia.TTSessionLibrary.ITTQuestion Implements ITTPollingController.CurrentQuestion

    Public Event DevicesChanged As ITTPollingController.DevicesChangedEventHandler Implements ITTPollingController.DevicesChanged
    ''' <summary>
    ''' Only the stop time changes. The event always reports the Presentation type and the Closed
    ''' state.
    ''' </summary>
    Public Sub EndPolling() Implements ITTPollingController.EndPolling
        _pollingStopTime = Now
        RaiseEvent PollingStateChanged(ITTPollingController.PollingType.Presentation, ITTPollingController.PollingState.Closed)
    End Sub

    ''' <summary>
    ''' Delegates entirely to ResponseDevices.PollingAvailable.
    ''' </summary>
    Public ReadOnly Property IsReadyToPoll() As Boolean Implements ITTPollingController.IsReadyToPoll
        Get
            Return ResponseDevices.PollingAvailable
        End Get
    End Property

    ''' <summary>
    ''' Closes the roll-call grid without changing the question, matching what StartPolling does
    ''' when the current question is anonymous.
    ''' </summary>
    Public Sub MakeCurrentQuestionAnonymous() Implements ITTPollingController.MakeCurrentQuestionAnonymous
        CloseRollCallGrid()
    End Sub

    ''' <summary>
    ''' Uses the stop time only when it is later than the start time. Example: start at 10:00:00 and
    ''' stop at 10:00:45 gives 45 seconds. After a new StartPolling at 10:05:00, the old stop time
    ''' of 10:00:45 is earlier, so the duration runs live as Now minus 10:05:00.
    ''' </summary>
    Public ReadOnly Property PollingDuration() As TimeSpan Implements ITTPollingController.PollingDuration
        Get
            If _pollingStopTime.CompareTo(_pollingStartTime) > 0 Then
                Return _pollingStopTime.Subtract(_pollingStartTime)
            Else
                Return Now.Subtract(_pollingStartTime)
            End If
        End Get
    End Property

    Public ReadOnly Property PollingStartTime() As Date Implements ITTPollingController.PollingStartTime
        Get
            Return _pollingStartTime
        End Get
    End Property

    Public Event PollingStateChanged As ITTPollingController.PollingStateChangedEventHandler Implements ITTPollingController.PollingStateChanged

    Public ReadOnly Property PollingStopTime() As Date Implements ITTPollingController.PollingStopTime
        Get
            Return _pollingStopTime
        End Get
    End Property

    ''' <summary>
    ''' Counts the IR receivers held by ResponseDevices.ChannelManager.
    ''' </summary>
    Public ReadOnly Property ReceiverCount() As Integer Implements ITTPollingController.ReceiverCount
        Get
            Return ResponseDevices.ChannelManager.IRReceivers.Count
        End Get
    End Property

    Public Event ResponseCleared As ITTPollingController.ResponseClearedEventHandler Implements ITTPollingController.ResponseCleared
    Public Event ResponseReceived As ITTPollingController.ResponseReceivedEventHandler Implements ITTPollingController.ResponseReceived
    ''' <summary>
    ''' Falls back to 0 when m_oSession or its current question is Nothing, so callers never see a
    ''' null reference here.
    ''' </summary>
    Public ReadOnly Property ResponsesReceivedCount() As Integer Implements ITTPollingController.ResponsesReceivedCount
        Get
            If m_oSession IsNot Nothing AndAlso m_oSession.CurrentQuestion IsNot Nothing Then
                Return m_oSession.CurrentQuestion.ResponseCount
            Else
                Return 0
            End If

        End Get
    End Property

    Public ReadOnly Property ResponseWareServer() As String Implements ITTPollingController.ResponseWareServer
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property ResponseWareSessionId() As String Implements ITTPollingController.ResponseWareSessionId
        Get
            Return ""
        End Get
    End Property
    Public Sub StartPolling(ByRef pollingObject As TTUserControls.TTPollingObject) Implements ITTPollingController.StartPolling

    End Sub
    ''' <summary>
    ''' Records the start time before raising the Open state, so a handler reading PollingStartTime
    ''' or PollingDuration sees the new poll.
    ''' </summary>
    Public Sub StartPolling(ByVal question As Lorvonia.TTSessionLibrary.ITTQuestion) Implements ITTPollingController.StartPolling
        _pollingStartTime = Now
        RaiseEvent PollingStateChanged(ITTPollingController.PollingType.Presentation, ITTPollingController.PollingState.Open)
        ' Clears the shared continued-session flag that ContinueSession sets, so only the first
        ' poll after a continuation sees it as True.
        TTResponseGrids.frmResponseDisplay.SessionContinued = False
        If _frmResponseDisplay IsNot Nothing AndAlso _frmResponseDisplay.IsDisposed = False Then
            _frmResponseDisplay.SetQuestion(question)
            ' The anonymity check reads m_oSession's current question, and a True result closes
            ' the grid that was just given the question.
            If m_oSession.CurrentQuestion.Anonymous = True Then
                CloseRollCallGrid()
            End If
        End If
    End Sub

    Public ReadOnly Property TotalResponsesReceivedCount() As Integer Implements ITTPollingController.TotalResponsesReceivedCount
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Fixed values: the bridge reports no presenter card, PresenterWare or ResponseWare in use.
    ''' </summary>
    Public ReadOnly Property UsingPresenterCard() As Boolean Implements ITTPollingController.UsingPresenterCard
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UsingPresenterWare() As Boolean Implements ITTPollingController.UsingPresenterWare
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UsingResponseWare() As Boolean Implements ITTPollingController.UsingResponseWare
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Public raisers let other code push responses out through this bridge's ResponseCleared and
    ''' ResponseReceived events.
    ''' </summary>
    Public Sub RaiseResponseCleared(ByVal response As Lorvonia.TTSessionLibrary.TTResponse)
        RaiseEvent ResponseCleared(response)
    End Sub
    Public Sub RaiseResponseReceived(ByVal response As Lorvonia.TTSessionLibrary.TTResponse)
        RaiseEvent ResponseReceived(response)
    End Sub

    ''' <summary>
    ''' Reads from m_oSession, not from the session stored by SetSession.
    ''' </summary>
    Public ReadOnly Property ActiveParticipantList As System.Collections.Generic.IEnumerable(Of TTParticipant) Implements ITTParticipantListController.ActiveParticipantList
        Get
            Return m_oSession.ParticipantList.Participants
        End Get
    End Property

#Disable Warning BC42301 ' XML comment block must be immediately preceded by a language element
    ''' <summary>
    ''' Changes what Participant List is shown on the screen
    ''' </summary>
    ''' <param name="newParticipantList">The new Participant list to show.</param>
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a language element
    ''' <summary>
    ''' Does nothing until a live form exists; otherwise it reloads the form's participants from
    ''' m_oSession.ParticipantList.
    ''' </summary>
    Public Sub ChangeParticipantList(ByVal newParticipantList As Lorvonia.TTSessionLibrary.TTParticipantList) Implements ITTParticipantListController.ChangeParticipantList
        If _frmResponseDisplay IsNot Nothing AndAlso _frmResponseDisplay.IsDisposed = False Then
            _frmResponseDisplay.LoadParticipants(m_oSession.ParticipantList)
        End If

    End Sub

    Public Event ParticipantInfoChanged As ITTParticipantListController.ParticipantInfoChangedEventHandler Implements ITTParticipantListController.ParticipantInfoChanged
    Public Event ParticipantInserted As ITTParticipantListController.ParticipantInsertedEventHandler Implements ITTParticipantListController.ParticipantInserted
    Public Event ParticipantListChanged As ITTParticipantListController.ParticipantListChangedEventHandler Implements ITTParticipantListController.ParticipantListChanged
    Public Event ParticipantRemoved As ITTParticipantListController.ParticipantRemovedEventHandler Implements ITTParticipantListController.ParticipantRemoved

    ''' <summary>
    ''' A Nothing session throws at session.ParticipantList after _session has already been
    ''' assigned.
    ''' </summary>
    Public Sub SetSession(session As TTSession)
        _session = session
        _sessionParticipants = session.ParticipantList
        ChangeParticipantList(_sessionParticipants)
    End Sub

    ''' <summary>
    ''' Wired to both the session's and the list's add events, and each of them raises
    ''' ParticipantInserted once.
    ''' </summary>
    Public Sub SessionParticipantInserted(participant As TTParticipant) Handles _session.ParticipantAdded, _sessionParticipants.AddedParticipant
        RaiseEvent ParticipantInserted(participant)
    End Sub

    Private Sub SessionParticipantInfoChanged(participant As TTParticipant) Handles _sessionParticipants.ParticipantInfoChanged
        RaiseEvent ParticipantInfoChanged(participant)
    End Sub

    Private Sub SessionParticipantRemoved(participant As TTParticipant) Handles _sessionParticipants.RemovedParticipant
        RaiseEvent ParticipantRemoved(participant)
    End Sub

    ''' <summary>
    ''' Sets the shared flag before SetSession, so it is already True while the new session is wired
    ''' and the list is reloaded. The next StartPolling resets it.
    ''' </summary>
    Public Sub ContinueSession(session As TTSession)
        TTResponseGrids.frmResponseDisplay.SessionContinued = True
        SetSession(session)
    End Sub
End Class
End Namespace
