' Polling controller contract: StartPolling opens a question or a prepared polling object, and
' EndPolling closes it. The current type and state are reported through PollingStateChanged and
' the matching viewer method. Response and device events, together with the counters, describe
' progress during the poll. Start and stop times and the duration time the poll, and the
' ResponseWare and presenter properties show which response channels are in use.
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports TTUserControls

Public Interface ITTPollingController

    Event PollingStateChanged(ByVal newType As PollingType, ByVal newState As PollingState)

    Event ResponseReceived(ByVal response As TTResponse)

    Event ResponseCleared(ByVal response As TTResponse)

    Event DevicesChanged()

    ReadOnly Property IsReadyToPoll() As Boolean

    Property CurrentPollingType() As PollingType

    Property CurrentPollingState() As PollingState

    ReadOnly Property CurrentPollingMode() As TTResponseSource.TPPollingMode

    Property CurrentQuestion() As ITTQuestion

    ReadOnly Property UsingPresenterWare() As Boolean

    ReadOnly Property UsingResponseWare() As Boolean
    ReadOnly Property ResponseWareSessionId() As String
    ReadOnly Property ResponseWareServer() As String

    ReadOnly Property ReceiverCount() As Integer

    ReadOnly Property UsingPresenterCard() As Boolean

    ReadOnly Property ResponsesReceivedCount() As Integer

    ReadOnly Property TotalResponsesReceivedCount() As Integer

    ReadOnly Property PollingStartTime() As Date

    ReadOnly Property PollingStopTime() As Date

    ReadOnly Property PollingDuration() As TimeSpan

    Sub StartPolling(ByVal question As ITTQuestion)
    ''' <summary>
    ''' Because the object is passed ByRef, the implementation may replace the caller's reference.
    ''' </summary>
    Sub StartPolling(ByRef pollingObject As TTPollingObject)
    Sub EndPolling()
    Sub MakeCurrentQuestionAnonymous()

    Sub AttachPollingViewer(ByRef viewer As ITTPollingViewer)
    Sub DetachPollingViewer(ByRef viewer As ITTPollingViewer)

    Sub ConnectToResponseWare()

    ''' <summary>
    ''' With explicit integer values the type can be stored or compared as a number. None = 0 is
    ''' also the default of an uninitialised field.
    ''' </summary>
    Enum PollingType As Integer
        None = 0
        Presentation = 1
        SelfPaced = 2
        Registration = 3
        Test = 4
    End Enum

    ''' <summary>
    ''' Includes the transitional Opening and Closing states. The numbering does not follow
    ''' lifecycle order: Closing is 1 and Opening is 3.
    ''' </summary>
    Enum PollingState As Integer
        Closed = 0
        Closing = 1
        Open = 2
        Opening = 3
    End Enum

    Enum QuestionSource As Integer
        None = 0
        QuestionList = 1
        CustomQuestion = 2
    End Enum

End Interface
