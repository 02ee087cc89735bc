' Rebuilds a self-paced test session that already exists on the ResponseWare service so that this
' presenter can control it again. TryReclaimSelfPacedSession maps the server's state string to a
' test status and raises events so that handlers can approve each stage. It then fetches the
' server's question-id mappings and passes them to BuildTestLookups, which ties local test and
' question guids to server ids. SetupClients then restores participants and version assignments.
' Finally the method opens the websocket and replays every stored response in batches. The file
' also holds an exception type that maps server error names to codes, the REST endpoint paths and
' the JSON request and response shapes.
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Net
Imports Repository
Imports Repository.Turning.Shared.MessagingFramework.Interfaces
Imports WebSocket4Net
Imports Newtonsoft.Json
Imports System.Collections.Concurrent

Partial Public Class ResponseWareServer
    Implements ResponseWareSelfPaced

#Region "Declarations"

    ' cookie storage for authenticating

    ' this collection is kept so we can accurately handle connection updates from the server, and know
    ' what we are safely allowed to send to each connected client

#End Region

#Region "Public Enums"

    ''' <summary>
    ''' Values are grouped by tens: 0–1 mean there is no active activity, 10–12 are presentation
    ''' polling states and 20–29 are self-paced states. A failed recovery resets the server to
    ''' NO_SESSION.
    ''' </summary>
    Public Enum ResponseWareState
        NO_SESSION = 0
        WAITING = 1

        PRESENTATION_POLLING_OPEN = 10
        PRESENTATION_REVIEW = 11
        PRESENTATION_POLLING_CLOSED = 12

        SELF_PACED = 20
        SELF_PACED_ACCEPTING_LOGINS = 21
        SELF_PACED_TEST_STARTED = 22
        SELF_PACED_TEST_ENDED = 23

        SELF_PACED_TEST_CLOSED = 29
    End Enum

#End Region

#Region "Public Events"

    Public Delegate Sub SessionStartedEventHandler()
    Public Delegate Sub SessionEndedEventHandler()

    Public Delegate Sub AuthenticationTimeoutEventHandler()

    Public Delegate Sub PublicChatReceivedEventHandler(deviceID As String, message As String, timeStamp As DateTime)
    Public Delegate Sub PrivateChatReceivedEventHandler(deviceId As String, message As String, timeStamp As String)
    Public Delegate Sub ClearResponseReceivedEventHandler(deviceId As String, timeStamp As DateTime)
    Public Delegate Sub PointResponseReceivedEventHandler(deviceID As String, response As RWPoint, timeStamp As DateTime)
    Public Delegate Sub ResponseReceivedEventHandler(deviceID As String, response As String, timeStamp As DateTime)

    Public Delegate Sub ProccessingErrorEventHandler(data As String)

#End Region

#Region "Raise Event Implementations"

    'must delegate to specific control thread for GUI
    Private Delegate Sub RaisePublicChatReceivedDelegate(deviceID As String, message As String, timeStamp As DateTime)
    Private Delegate Sub RaisePrivateChatReceivedDelegate(deviceID As String, message As String, timeStamp As DateTime)
    Private Delegate Sub RaiseClearResponseReceivedDelegate(deviceID As String, timeStamp As DateTime)
    Private Delegate Sub RaisePointResponseReceivedDelegate(deviceID As String, response As RWPoint, timeStamp As DateTime)
    Private Delegate Sub RaiseResponseReceivedDelegate(deviceID As String, response As String, timeStamp As DateTime)
    Private Delegate Sub RaiseParticipantEventReceivedDelegate(newEvent As RWParticipantEventInfo)

#End Region

#Region "Response Handlers"

#End Region

#Region "Self Paced Handlers"

    ''' <summary>
    ''' Signatures used to marshal self-paced test events to the GUI thread, in the same way as the
    ''' response delegates above.
    ''' </summary>
    Private Delegate Sub RaiseTestResponseReceivedDelegate(DeviceId As String, QuestionId As String, Response As String, TimeStamp As DateTime)
    Private Delegate Sub RaiseTestResponseClearedDelegate(DeviceId As String, QuestionId As String, TimeStamp As DateTime)
    Private Delegate Sub RaiseTestSubmittedDelegate(DeviceId As String)
    Private Delegate Sub RaiseUserInfoReceivedDelegate(
    deviceID As String,
    firstName As String, lastName As String,
    userID As String, email As String)
    Private Delegate Sub RaiseParameterResponseDelegate(DeviceId As String, FieldId As String, Value As String)
    Private Delegate Sub RaiseFailedMessageSendDelegate(message As TurningCommMessage)


#End Region

    ''' <summary>
    ''' Returns a ResponseWareResult rather than throwing for service or JSON errors. A
    ''' ResponseWareException keeps its own failure code, and any other exception becomes
    ''' INVALID_RESPONSE. Recovery has two phases. The first verifies state and fetches mappings
    ''' without changing any session fields. The second commits session state, and it is undone if
    ''' any later step fails.
    ''' </summary>
    Private Function TryReclaimSelfPacedSession(sessionId As String, currentState As String) As ResponseWareResult
        Dim result As ResponseWareResult
        ' recovery starts as NotSelfPaced, so unless a VerifyState handler sets it to Success, the
        ' method fails at the check below.
        Dim recovery As ResponseWareSelfPaced.RecoveryResult = ResponseWareSelfPaced.RecoveryResult.NotSelfPaced
        Dim mappings As TestMappings = Nothing
        Dim json As String

        Try
            ' These are the two strings accepted by ActiveSessionInfo.IsSelfPacedRecoverableState.
            ' Any other state string leaves _testState unchanged.
            Select Case currentState
                Case "SELF_PACED_POLLING"
                    _testState = ResponseWareSelfPaced.TestStatus.Started
                Case "SELF_PACED_FINISHED"
                    _testState = ResponseWareSelfPaced.TestStatus.Ended
            End Select

            RaiseEvent VerifyState(recovery)

            If recovery <> ResponseWareSelfPaced.RecoveryResult.Success Then
                ' The failure code is SELF_PACED_SESSION offset by the numeric value of the
                ' RecoveryResult, so each recovery outcome gets its own error code. The same
                ' pattern is used at every recovery check in this file.
                result = ResponseWareResult.CreateFailure(CType(ErrorCodes.SELF_PACED_SESSION + recovery, ErrorCodes), Nothing)
            Else
                Dim waitingMessage As String = ""
                Dim questionIdsRequest As GetSelfPacedQuestionIds

                ' StartingRecovery is raised only once VerifyState has passed, but EndingRecovery
                ' is raised on both the failure and the success path below.
                RaiseEvent StartingRecovery(waitingMessage)

                questionIdsRequest = New GetSelfPacedQuestionIds(sessionId)
                Try
                    json = JsonConvert.SerializeObject(questionIdsRequest, Formatting.None, _jsonSettings)
                    ' The request's own Uri is used as the endpoint here. The JSON reply replaces
                    ' the request text in the same variable before it is deserialized into
                    ' TestMappings.
                    json = ResponseWareRequest(questionIdsRequest.Uri, "POST", json)
                    mappings = CType(JsonConvert.DeserializeObject(json, GetType(TestMappings)), TestMappings)

                    ' A VerifyQuestions handler can still veto the recovery through recovery even
                    ' though the HTTP call succeeded. This is checked just after the inner Try.
                    RaiseEvent VerifyQuestions(mappings, recovery)

                    result = ResponseWareResult.CreateSuccess()
                Catch ex As ResponseWareException
                    result = ResponseWareResult.CreateFailure(ex.FailureCode, ex)
                Catch ex As Exception
                    result = ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
                End Try

                If result.Success AndAlso recovery <> ResponseWareSelfPaced.RecoveryResult.Success Then
                    result = ResponseWareResult.CreateFailure(CType(ErrorCodes.SELF_PACED_SESSION + recovery, ErrorCodes), Nothing)
                End If
            End If
        Catch ex As ResponseWareException
            result = ResponseWareResult.CreateFailure(ex.FailureCode, ex)
        Catch ex As Exception
            result = ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
        End Try

        ' When the first phase fails, no session fields, queues or connections have been touched
        ' yet, so only EndingRecovery is needed.
        If Not result.Success Then
            RaiseEvent EndingRecovery()
        Else
            Dim clientsResult As ResponseWareResult
            Dim possibleResponders As List(Of String)
            Dim responsesRequest As GetSelfPacedResponsesRequest
            Dim responsesResponse As GetSelfPacedResponsesResponse

            Try
                ' Session identity, timing, participant collections and work queues are reset
                ' before the lookups are rebuilt. The later steps, and the response replay, rely
                ' on these fresh collections.
                _sessionId = sessionId
                _sessionStartTime = Now
                _testsUpload = ResponseWareSelfPaced.TestUploadStatus.Completed
                ActiveParticipants.Clear()
                SessionParticipants.Clear()
                JoinAwaitingConnect.Clear()
                _parameterRequestQueue = New Queue(Of ParamRequest)
                _testAssignmentQueue = New Queue(Of KeyValuePair(Of String, String))
                _messageQueue = New Queue(Of KeyValuePair(Of String, String))
                _pollingStartTime = Now

                ' BuildTestLookups must run before SetupClients, because SetupClients translates
                ' server version ids through _testReverseLookup.
                recovery = BuildTestLookups(mappings)

                ' SetupClients fills this list with the device id of each version assignment.
                ' These become the devices whose stored responses are fetched below.
                possibleResponders = New List(Of String)
                If recovery <> ResponseWareSelfPaced.RecoveryResult.Success Then
                    result = ResponseWareResult.CreateFailure(CType(ErrorCodes.SELF_PACED_SESSION + recovery, ErrorCodes), Nothing)
                Else
                    clientsResult = SetupClients(possibleResponders)
                    If Not clientsResult.Success Then
                        result = clientsResult
                    End If
                End If

                If result.Success Then
                    _parameterWorker = New BackgroundWorker
                    _parameterWorker.RunWorkerAsync()

                    ' recovery is reset to Success so that BuildState handlers only need to change
                    ' it to report a problem.
                    recovery = ResponseWareSelfPaced.RecoveryResult.Success
                    RaiseEvent BuildState(_testState, recovery)

                    ' A fresh hold queue is created before the socket connects. It is drained
                    ' after the fetched responses are applied, and then cleared.
                    _selfPacedResponseHold = New Queue(Of TurningCommEvent)

                    ' An existing Atmosphere instance is reused. A new one is created only when
                    ' none is present.
                    If _atmosphere Is Nothing Then
                        _atmosphere = New Atmosphere
                    End If

                    If recovery <> ResponseWareSelfPaced.RecoveryResult.Success Then
                        result = ResponseWareResult.CreateFailure(CType(ErrorCodes.SELF_PACED_SESSION + recovery, ErrorCodes), Nothing)
                    ElseIf _atmosphere.Connect(New Uri(_webSocketUrl), _cookies) Then
                        _orphanedId = Nothing
                        _messageWorker.RunWorkerAsync()
                        RefreshParticipants()
                    Else
                        _atmosphere = Nothing
                        _sessionId = Nothing
                        result = ResponseWareResult.CreateFailure(ErrorCodes.UNKNOWN_ERROR, Nothing)
                    End If
                End If

                If result.Success Then
                    responsesRequest = New GetSelfPacedResponsesRequest
                    responsesRequest.id = _sessionId

                    ' Stored responses are requested in batches of at most 11 device ids. For
                    ' example, 25 responders produce three requests holding 11, 11 and 3 ids. The
                    ' list is consumed from the front until it is empty.
                    While possibleResponders.Count > 0
                        ' The same request object is reused for every batch, so its id list is
                        ' cleared before refilling.
                        responsesRequest.deviceIds.Clear()
                        While possibleResponders.Count > 0 AndAlso responsesRequest.deviceIds.Count < 11
                            responsesRequest.deviceIds.Add(possibleResponders(0))
                            possibleResponders.RemoveAt(0)
                        End While

                        json = JsonConvert.SerializeObject(responsesRequest, Formatting.None, _jsonSettings)
                        json = ResponseWareRequest(MethodUris.GetSelfPacedResponses, "POST", json)
                        responsesResponse = CType(JsonConvert.DeserializeObject(json, GetType(GetSelfPacedResponsesResponse)), GetSelfPacedResponsesResponse)

                        ' Each stored response goes through the same HandleSelfPacedResponse path
                        ' as a live one.
                        For Each response As SelfPacedResponseMessage In responsesResponse.responses
                            HandleSelfPacedResponse(response)
                        Next
                    End While

                    ' Held items are applied after all fetched responses, and each is cast to
                    ' SelfPacedResponseMessage. An item of any other type makes the cast throw,
                    ' which the Catch below reports as INVALID_RESPONSE.
                    While _selfPacedResponseHold.Count > 0
                        HandleSelfPacedResponse(CType(_selfPacedResponseHold.Dequeue(), SelfPacedResponseMessage))
                    End While
                    _selfPacedResponseHold = Nothing

                    result = ResponseWareResult.CreateSuccess()
                    RaiseEvent SessionStarted()
                End If
            Catch ex As ResponseWareException
                result = ResponseWareResult.CreateFailure(ex.FailureCode, ex)
            Catch ex As Exception
                result = ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
            End Try

            ' Second-phase failure undoes the commit: the session id is cleared, a connected
            ' socket is closed and the state returns to NO_SESSION.
            If Not result.Success Then
                _sessionId = Nothing
                If _atmosphere IsNot Nothing AndAlso _atmosphere.IsConnected Then
                    _atmosphere.Disconnect()
                End If
                _currentState = ResponseWareState.NO_SESSION
            End If

            RaiseEvent EndingRecovery()
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the result that BuildTests handlers leave in result. The mapping loops run whatever
    ''' that result is.
    ''' </summary>
    Private Function BuildTestLookups(mappings As TestMappings) As ResponseWareSelfPaced.RecoveryResult
        Dim result As ResponseWareSelfPaced.RecoveryResult = ResponseWareSelfPaced.RecoveryResult.Success
        Dim test As RWTestDefinition
        Dim versionIndex, questionIndex As Integer

        ' A new UUID is generated on every rebuild of the lookups.
        _testUUID = Guid.NewGuid().ToString()

        ' All four lookups are cleared before a BuildTests handler refills _tests, so no entries
        ' from an earlier session survive.
        _tests.Clear()
        _testLookup.Clear()
        _testReverseLookup.Clear()
        _questionLookup.Clear()

        RaiseEvent BuildTests(_tests, result)

        ' For each server version, a linear search finds the local test whose guid matches.
        ' Versions with no match are skipped, and those tests keep their previous
        ' responsewareGuid.
        For versionIndex = 0 To mappings.versions.Count - 1
            Dim testIndex As Integer = 0
            While testIndex < _tests.Count AndAlso _tests(testIndex).guid <> mappings.versions(versionIndex).guid
                testIndex += 1
            End While

            If testIndex < _tests.Count Then
                test = _tests(testIndex)
                test.responsewareGuid = mappings.versions(versionIndex).versionId
                ' Question ids are assigned by position. The server's nth id goes to the test's
                ' nth question, and if there are more ids than questions, the indexer throws.
                For questionIndex = 0 To mappings.versions(versionIndex).ids.Count - 1
                    test.questions(questionIndex).responsewareGuid = mappings.versions(versionIndex).ids(questionIndex)
                Next
            End If
        Next

        ' Each test is entered both ways: local guid to server guid in _testLookup, and server
        ' guid to local guid in _testReverseLookup.
        For Each test In _tests
            _testLookup.Add(test.guid, test.responsewareGuid)
            _testReverseLookup.Add(test.responsewareGuid, test.guid)

            Dim questionNumber As Integer = 0
            For Each question As RWBaseQuestion In test.questions
                Dim questionGuid As String = Nothing
                ' questionNumber is zero-based. A GetQuestionGuid handler may supply a replacement
                ' guid for that position, and when it returns Nothing, the question's own guid is
                ' used.
                RaiseEvent GetQuestionGuid(test.guid, questionNumber, questionGuid)

                If questionGuid IsNot Nothing Then
                    _questionLookup.Add(question.responsewareGuid, questionGuid)
                Else
                    _questionLookup.Add(question.responsewareGuid, question.guid)
                End If

                questionNumber += 1
                ' html is cleared only after the question has been mapped.
                question.html = Nothing
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Adds to the caller's list instead of returning one, so possibleResponders holds only devices
    ''' that have a version assignment. Both service calls send the same request carrying the
    ''' current _sessionId, so _sessionId must already be set.
    ''' </summary>
    Private Function SetupClients(possibleResponders As List(Of String)) As ResponseWareResult
        Dim result As ResponseWareResult
        Dim recovery As ResponseWareSelfPaced.RecoveryResult = ResponseWareSelfPaced.RecoveryResult.Success
        Dim request As New GenericSessionRequest
        request.id = _sessionId
        Dim participantsResponse As GetSelfPacedParticipantsResponse
        Dim json As String
        Dim assignmentsResponse As GetVersionAssignmentsResponse

        Try
            json = JsonConvert.SerializeObject(request, Formatting.None, _jsonSettings)
            json = ResponseWareRequest(MethodUris.GetSelfPacedParticipants, "POST", json)
            participantsResponse = CType(JsonConvert.DeserializeObject(json, GetType(GetSelfPacedParticipantsResponse)), GetSelfPacedParticipantsResponse)

            Dim participants As New List(Of ParticipantInfo)
            For Each participant As ParticipantConnectedMessage In participantsResponse.participants
                ' Each server participant message is converted to a ParticipantInfo before
                ' RecoverClients handlers see the list.
                participants.Add(participant.BuildParticipantInformation())
            Next

            ' A RecoverClients handler can report failure through recovery, and if it does, the
            ' assignments request is never sent.
            RaiseEvent RecoverClients(participants, recovery)
        Catch ex As ResponseWareException
            Return ResponseWareResult.CreateFailure(ex.FailureCode, ex)
        Catch ex As Exception
            Return ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
        End Try

        If recovery <> ResponseWareSelfPaced.RecoveryResult.Success Then
            result = ResponseWareResult.CreateFailure(CType(ErrorCodes.SELF_PACED_SESSION + recovery, ErrorCodes), Nothing)
        Else
            assignmentsResponse = New GetVersionAssignmentsResponse
            Try
                json = JsonConvert.SerializeObject(request, Formatting.None, _jsonSettings)
                json = ResponseWareRequest(MethodUris.GetVersionAssignments, "POST", json)
                assignmentsResponse = CType(JsonConvert.DeserializeObject(json, GetType(GetVersionAssignmentsResponse)), GetVersionAssignmentsResponse)

                ' Each device id is collected before its version is rewritten in place from the
                ' server version id to the local test guid. RecoverVersionAssignments handlers
                ' therefore receive local guids.
                For Each assignment As VersionAssignment In assignmentsResponse.assignments
                    possibleResponders.Add(assignment.deviceId)
                    assignment.version = _testReverseLookup(assignment.version)
                Next

                RaiseEvent RecoverVersionAssignments(assignmentsResponse.assignments, recovery)
            Catch ex As ResponseWareException
                Return ResponseWareResult.CreateFailure(ex.FailureCode, ex)
            Catch ex As Exception
                Return ResponseWareResult.CreateFailure(ErrorCodes.INVALID_RESPONSE, ex)
            End Try

            If recovery <> ResponseWareSelfPaced.RecoveryResult.Success Then
                result = ResponseWareResult.CreateFailure(CType(ErrorCodes.SELF_PACED_SESSION + recovery, ErrorCodes), Nothing)
            Else
                result = ResponseWareResult.CreateSuccess()
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Carries an ErrorCodes value and an optional url, and sets no message text.
    ''' TryReclaimSelfPacedSession and SetupClients catch it and keep FailureCode instead of
    ''' reporting INVALID_RESPONSE.
    ''' </summary>
    Public Class ResponseWareException
        Inherits Exception

        Friend _FailureCode As ErrorCodes
        Friend _url As String

        Public Sub New(ErrorCode As ErrorCodes, Optional url As String = Nothing)
            _FailureCode = ErrorCode
            _url = url
        End Sub

        Public ReadOnly Property FailureCode As ErrorCodes
            Get
                Return _FailureCode
            End Get
        End Property

        ''' <summary>
        ''' Translates a server error event's type string into an exception without throwing it, so
        ''' the caller decides whether to throw. Some names differ from their codes: CONVERTER_ERROR
        ''' gives INTERNAL_ERROR and OVER_LIMIT_ERROR gives RESERVED_LIMIT_EXCEEDED.
        ''' </summary>
        Friend Shared Function GetErrorResult(errorResponse As TurningCommEvent) As ResponseWareException
            Dim result As ResponseWareException

            Select Case errorResponse.type
                Case "CONVERTER_ERROR"
                    result = New ResponseWareException(ErrorCodes.INTERNAL_ERROR)
                Case "VALIDATION_ERROR"
                    result = New ResponseWareException(ErrorCodes.VALIDATION_ERROR)
                Case "POLLING_CLOSED"
                    result = New ResponseWareException(ErrorCodes.POLLING_CLOSED)
                Case "POLLING_CURRENTLY_OPEN"
                    result = New ResponseWareException(ErrorCodes.POLLING_IS_OPEN)
                Case "SESSION_NOT_FOUND"
                    result = New ResponseWareException(ErrorCodes.SESSION_NOT_FOUND)
                Case "SESSION_IN_USE"
                    result = New ResponseWareException(ErrorCodes.SESSION_IN_USE)
                Case "SESSION_NOT_AVAILABLE"
                    result = New ResponseWareException(ErrorCodes.SESSION_NOT_AVAILABLE)
                Case "OVER_LIMIT_ERROR"
                    result = New ResponseWareException(ErrorCodes.RESERVED_LIMIT_EXCEEDED)
                Case "PARTICIPANT_NOT_IN_SESSION"
                    result = New ResponseWareException(ErrorCodes.PARTICIPANT_NOT_IN_SESSION)
                Case "INVALID_STATE"
                    result = New ResponseWareException(ErrorCodes.INVALID_STATE)
                Case "COMPLETED_WITH_ERRORS"
                    result = New ResponseWareException(ErrorCodes.COMPLETED_WITH_ERRORS)
                ' Any type not listed, including Nothing, becomes UNKNOWN_ERROR.
                Case Else
                    result = New ResponseWareException(ErrorCodes.UNKNOWN_ERROR)
            End Select

            Return result
        End Function
    End Class

End Class


#Region "REST API Classes"

''' <summary>
''' Relative endpoint paths for the ResponseWare REST service. These are Public fields rather than
''' constants, so other code can reassign them.
''' </summary>
Module MethodUris

#Region "OldMethods"
    Public RefreshToken As String = "/continueSession"

    Public GetActiveSessions As String = "/sessionApi/activeList"

    Public GetParticipants As String = "/sessionApi/getParticipants"

    ''' <summary>
    ''' The two presenter paths end in a slash, unlike the other paths.
    ''' </summary>
    Public AtmospherePresenterService As String = "/legacy/pollingPresenter/"
    Public OldAtmospherePresenterService As String = "/pollingPresenter/"

#End Region

#Region "New Methods"

    Public GetLicenseInformation As String = "/participantApi/license"
    Public GetParticipantInformation As String = "/participantApi/detail"

    Public CreateReservedSession As String = "/participantApi/createReservedSessionId"
    Public DeleteReservedSession As String = "/participantApi/removeReservedSessionId"
    Public GetReservedSessions As String = "/participantApi/reservedSessionIds"

    Public DefaultSessionOptions As String = "/participantApi/getDefaultOptions"
    Public UpdateSessionOptions As String = "/participantApi/updateOptions"
    Public GetSessionOptions As String = "/participantApi/getOptions"

    Public GenerateSession As String = "/sessionApi/create"
    Public DestorySession As String = "/sessionApi/end"
    ''' <summary>
    ''' TryReclaimSelfPacedSession sends this request through the request object's own Uri rather
    ''' than through this field.
    ''' </summary>
    Public GetSelfPacedQuestionIds As String = "/sessionApi/getSelfPacedQuestionIds"

    Public GetSelfPacedParticipants As String = "/sessionApi/getSelfPacedParticipants"
    Public GetVersionAssignments As String = "/sessionApi/getVersionAssignments"

    ''' <summary>
    ''' Used once for each batch of device ids during recovery.
    ''' </summary>
    Public GetSelfPacedResponses As String = "/sessionApi/getSelfPacedResponsesForSession"

    Public HealthCheck As String = "/instructor-polling/healthCheck"

#End Region


End Module

''' <summary>
''' Public lowercase fields in these shapes are serialized and deserialized by name through
''' Json.NET.
''' </summary>
Class AuthenticateRequest
    Public username As String
    Public password As String
End Class

Class AuthenticateResponse
    Public token As String
End Class

Class GetReservedSessionsResponse

    Public ids As List(Of String)
End Class

Class GetLicenseInformationResponse
    Public type As String
    Public timeRemaining As Long
    Public expiration As DateTime
End Class

Class GenericSessionRequest
    Public id As String
End Class

Class GenerateSessionRequest
    Public id As String
    Public message As String
End Class

Class GenerateSessionResponse
    Public id As String
    Public webSocketUrl As String
End Class

''' <summary>
''' After SetupClients, version holds the local test guid instead of the server version id it
''' arrived with.
''' </summary>
Public Class VersionAssignment
    Public deviceId As String
    Public version As String
End Class


''' <summary>
''' Defaults apply to a newly constructed instance: the question is shown, login is required,
''' messaging is enabled and each identity field is optional.
''' </summary>
Public Class SessionOptions
    Public displayQuestion As Boolean = True
    Public requireLogin As Boolean = True
    Public messagingMode As String = "ENABLED"
    Public firstName As String = "OPTIONAL"
    Public lastName As String = "OPTIONAL"
    Public userId As String = "OPTIONAL"
    Public email As String = "OPTIONAL"
End Class

Public Class ParticipantInfo
    Public firstName As String
    Public lastName As String
    Public userId As String
    Public email As String
    Public deviceId As String

End Class

Public Class ActiveSessionInfo
    Public id As String
    Public currentState As String
    Public isOrphaned As Boolean
    Public cleanUpTime As DateTime
    Public apiVersion As String
    Public webSocketUrl As String

    ''' <summary>
    ''' True only for the two server states that TryReclaimSelfPacedSession maps to a test status.
    ''' </summary>
    Friend ReadOnly Property IsSelfPacedRecoverableState As Boolean
        Get
            Select Case currentState
                Case "SELF_PACED_POLLING", "SELF_PACED_FINISHED"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
End Class

Class GetActiveSessionsResponse
    Public sessions As List(Of ActiveSessionInfo)
End Class

Class GetParticipantsResponse
    Public participants As List(Of ParticipantConnectedMessage)
End Class

Class GetVersionAssignmentsResponse
    Public assignments As List(Of VersionAssignment)
End Class

Class GetSelfPacedParticipantsResponse
    Public participants As List(Of ParticipantConnectedMessage)
End Class

''' <summary>
''' deviceIds is created with the object, so the recovery loop can call Clear and Add on it without
''' a null check.
''' </summary>
Class GetSelfPacedResponsesRequest
    Public id As String
    Public deviceIds As New List(Of String)
End Class

Class GetSelfPacedResponsesResponse
    Public responses As List(Of SelfPacedResponseMessage)
End Class


#End Region
