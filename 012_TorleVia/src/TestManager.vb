' Wraps the Windows high-resolution performance counter for timing, and tracks each responding
' device through a testing session with TestClient. TestClient keeps two shared tables: clients
' keyed by device id, and reservations that map a participant key to the one client holding it. A
' client moves from Joined through AcceptedTest (Commit) and StartedTest (StartTest) to
' FinishedTest (FinishTest), and PurgeNonCommitted drops any client still below AcceptedTest.
' Commit, StartTest and FinishTest each enqueue the participant on the main form's queue, notify
' ResponseDevices and add a session event carrying the version code, or an empty code when no
' version is set.
Imports Lorvonia.TTSessionLibrary
Imports System.Runtime.InteropServices


Public NotInheritable Class Win32
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Both declarations write their result through the ByRef argument and return nonzero on
    ''' success.
    ''' </summary>
    Declare Auto Function QueryPerformanceCounter Lib "kernel32.dll" _
        (ByRef Counter As Long) As Integer


    Declare Auto Function QueryPerformanceFrequency Lib "kernel32.dll" _
        (ByRef counter As Long) As Integer
End Class

''' <summary>
''' TotalSeconds divides the raw tick count by the ticks per second read once at type
''' initialisation.
''' </summary>
Public NotInheritable Class HPCounter
    Private Shared m_Frequency As Long
    ''' <summary>
    ''' The shared constructor runs once, before first use, so every later read reuses the cached
    ''' frequency.
    ''' </summary>
    Shared Sub New()
        Win32.QueryPerformanceFrequency(m_Frequency)
    End Sub

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Counter() As Long
        Get
            Dim _Counter As Long = 0
            ' Each read queries the counter afresh; if the call fails, the value stays at its
            ' initial 0.
            Win32.QueryPerformanceCounter(_Counter)
            Return _Counter
        End Get
    End Property


    Public Shared ReadOnly Property Frequency() As Long
        Get
            Return m_Frequency
        End Get
    End Property


    Public Shared ReadOnly Property TotalSeconds() As Double
        Get
            ' In VB, "/" on two Longs yields a Double, so fractions are kept: 25,000,000 ticks at
            ' 10,000,000 per second gives 2.5.
            Return Counter() / m_Frequency
        End Get
    End Property

End Class

' A test client is created as soon as a responder first
' connects. It serves as a place to put version
Public Class TestClient
    ' if you change values here be sure to sync changes with the enum in wsTestingService
    Public Enum TestLoginState
        ''' <summary>
        ''' The numeric order matters because the shared methods compare states by range: below 400
        ''' is purged, 300 and up is started, and below 1000 counts as not finished.
        ''' </summary>
        Rejected = -1
        Joined = 0

        AssignedTest = 300
        AcceptedTest = 400
        StartedTest = 500

        FinishedTest = 1000
    End Enum

    ''' <summary>
    ''' _clientLookup is keyed by device id; _reserveLookup maps a participant key to the client
    ''' that holds that participant.
    ''' </summary>
    Private Shared _clientLookup As New SortedList(Of String, TestClient)
    Private Shared _reserveLookup As New SortedList(Of Integer, TestClient)

    Public deviceId As String
    Public State As TestLoginState = TestClient.TestLoginState.Joined
    Public DeviceTestIndex As Integer = 0

    Public firstName As String
    Public lastName As String
    Public UserId As String
    Public email As String

    Public Version As TTVersion

    Public Participant As TTParticipant
    Private _createdParticipant As Boolean = False

    Public Responder As TTResponder

    Public Language As String = ""

    Public Shared PromptForUserId As Boolean = True   ' set to False if UserId is hidden
    Public Shared EnforcingPList As Boolean = False ' if we are, user must be logged in using UserID
    ' before they are allowed to advance to question 2

    Public Shared ReadOnly Property Clients() As IList(Of TestClient)
        Get
            ' SortedList.Values is a live view ordered by device id, so later additions and
            ' removals show through it.
            Return _clientLookup.Values()
        End Get

    End Property


    ''' <summary>
    ''' The removals happen in a second pass because removing from a SortedList while enumerating
    ''' its values throws. Clear releases each dropped client's reservation before the client leaves
    ''' the table.
    ''' </summary>
    Public Shared Sub PurgeNonCommitted()
        Dim rejectedList As New List(Of String)
        For Each client As TestClient In _clientLookup.Values
            If client.State < TestLoginState.AcceptedTest Then
                client.Clear()
                rejectedList.Add(client.deviceId)
            End If
        Next
        For Each device As String In rejectedList
            _clientLookup.Remove(device)
        Next
    End Sub

    ''' <summary>
    ''' The comparison also takes in clients at AcceptedTest, StartedTest and FinishedTest;
    ''' StartTest sets each of them to StartedTest.
    ''' </summary>
    Public Shared Sub StartTesting()
        For Each client As TestClient In _clientLookup.Values
            If client.State >= TestLoginState.AssignedTest Then
                client.StartTest()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike PurgeNonCommitted, this empties both tables without releasing reservations or
    ''' updating any participant.
    ''' </summary>
    Public Shared Sub ClearClients()
        _clientLookup.Clear()
        _reserveLookup.Clear()
    End Sub

    ''' <summary>
    ''' Rejected clients count as not finished, since -1 is below FinishedTest.
    ''' </summary>
    Public Shared ReadOnly Property NotFinishedCount() As Integer
        Get
            Dim counter As Integer = 0
            For Each test As TestClient In _clientLookup.Values
                If test.State < TestLoginState.FinishedTest Then
                    counter += 1
                End If
            Next
            Return counter
        End Get
    End Property


    ''' <summary>
    ''' Get-or-create: an unknown device gets a new client in the Joined state. A Nothing key makes
    ''' SortedList throw.
    ''' </summary>
    Public Shared Function FindClient(ByVal deviceId As String) As TestClient
        Dim newClient As TestClient
        If Not _clientLookup.ContainsKey(deviceId) Then
            newClient = New TestClient(deviceId)
            _clientLookup.Add(deviceId, newClient)
        Else
            newClient = _clientLookup(deviceId)
        End If
        Return newClient
    End Function

    Public Sub New(ByVal device As String)
        Me.deviceId = device
    End Sub

    ''' <summary>
    ''' Tries, in order, to keep the current participant, claim the participant listed under this
    ''' device id, and then match by UserId. A preassigned participant that is already reserved or
    ''' bound to another device leads to a new participant being created. Every path leaves assigned
    ''' True, and Commit runs whatever the outcome.
    ''' </summary>
    Public Function AssignTest(ByVal assignVersion As ITTQuestionList) As Boolean
        Dim assigned As Boolean = False
        If Not Participant Is Nothing Then
            ' second version assigned to the same user
            assigned = True
        Else
            ' This lookup uses the device id as the key, so a participant filed under the device
            ' comes ahead of any UserId match.
            Dim checkP As TTParticipant = m_oSession.ParticipantList.Participants(deviceId)
            If (Not checkP Is Nothing) AndAlso ReserveParticipant(checkP) Then
                assigned = True
            End If

            ' need to reserve one
            If Not assigned Then
                If String.IsNullOrEmpty(UserId) Then
                    CreateParticipant()
                    assigned = True
                Else
                    ' reserve the one for this user ID if it is available
                    checkP = m_oSession.ParticipantList.FindParticipantByUserID(UserId)
                    If checkP Is Nothing Then
                        ' the user id is not preassigned
                        CreateParticipant()
                        assigned = True
                    ElseIf _reserveLookup.ContainsKey(checkP.Key) OrElse Not String.IsNullOrEmpty(checkP.AssignedDeviceID) Then
                        If String.Equals(deviceId, checkP.AssignedDeviceID) Then
                            Participant = Responder.Participant
                            assigned = True
                        Else
                            CreateParticipant()
                            assigned = True
                        End If
                    Else
                        ReserveParticipant(checkP)
                        assigned = True
                    End If
                End If
            End If
        End If
        ' CType throws if assignVersion is some other ITTQuestionList type. Nothing passes
        ' through, and Commit then logs an empty version code.
        Version = CType(assignVersion, TTVersion)
        Commit()
        Return assigned
    End Function

    ''' <summary>
    ''' ReleaseReservation must run before Participant is set to Nothing, because it reads
    ''' Participant.Key.
    ''' </summary>
    Private Sub Clear()
        If Not Responder Is Nothing Then
            Dim part As TTParticipant = Responder.Participant
            If Not part Is Nothing Then
                part.TestSubmitStatus = TTSubmitStatus.NoSubmit
                m_ofrmMain.qParticipants.Enqueue(part)
                ResponseDevices.ParticipantInfoChanged(part)
            End If
        End If
        If Not Participant Is Nothing Then
            ReleaseReservation()
        End If
        _createdParticipant = False
        Participant = Nothing
        State = TestLoginState.Joined
        DeviceTestIndex = 0
    End Sub


    ''' <summary>
    ''' Requires Responder and Participant to be set, since both are dereferenced. The valid version
    ''' is written through Responder.Participant, while Participant itself is what gets queued and
    ''' logged.
    ''' </summary>
    Public Sub Commit()
        If Not Version Is Nothing Then
            Responder.SetVersion(Version)
        End If

        Responder.DeviceTestIndex = DeviceTestIndex

        Responder.TestState = TTResponder.TTTestState.LoggedIn
        Responder.Participant.ValidVersionRef = Responder.Version
        m_ofrmMain.qParticipants.Enqueue(Participant)
        ResponseDevices.ParticipantInfoChanged(Participant)
        If Not Version Is Nothing Then

            m_oSession.AddEvent(New TTEvents.JoinedTestEvent(Participant.FormatedDeviceID, Version.Code))
        Else
            m_oSession.AddEvent(New TTEvents.JoinedTestEvent(Participant.FormatedDeviceID, ""))
        End If
        State = TestLoginState.AcceptedTest
    End Sub

    ''' <summary>
    ''' Rebuilds a client from an existing responder but adds no reservation entry. A TestState
    ''' other than the three mapped here leaves State as it was.
    ''' </summary>
    Public Sub BuildFromResponder(ByVal source As TTResponder)
        Responder = source
        Version = source.Version
        Participant = source.Participant
        DeviceTestIndex = source.DeviceTestIndex

        firstName = source.FirstName
        lastName = source.LastName
        UserId = source.UserID
        Select Case Responder.TestState
            Case TTResponder.TTTestState.LoggedIn
                State = TestLoginState.AcceptedTest
            Case TTResponder.TTTestState.Provisional
                State = TestLoginState.StartedTest
            Case TTResponder.TTTestState.Finalized
                State = TestLoginState.FinishedTest
        End Select

    End Sub

    ''' <summary>
    ''' Requires Responder and Participant; it marks the submission as in progress and the responder
    ''' as provisional.
    ''' </summary>
    Public Sub StartTest()
        Responder.TestState = TTResponder.TTTestState.Provisional
        Participant.TestSubmitStatus = TTSubmitStatus.InProgress
        m_ofrmMain.qParticipants.Enqueue(Participant)
        ResponseDevices.ParticipantInfoChanged(Participant)
        If Not Version Is Nothing Then
            m_oSession.AddEvent(New TTEvents.EnteredTestEvent(Participant.FormatedDeviceID, Version.Code))
        Else
            m_oSession.AddEvent(New TTEvents.EnteredTestEvent(Participant.FormatedDeviceID, ""))
        End If
        State = TestLoginState.StartedTest
    End Sub

    ''' <summary>
    ''' State is set before the participant is published, and the submission is marked valid.
    ''' </summary>
    Public Sub FinishTest()
        Responder.TestState = TTResponder.TTTestState.Finalized
        Participant.TestSubmitStatus = TTSubmitStatus.SubmitValid
        State = TestLoginState.FinishedTest
        m_ofrmMain.qParticipants.Enqueue(Participant)
        ResponseDevices.ParticipantInfoChanged(Participant)
        If Not Version Is Nothing Then
            m_oSession.AddEvent(New TTEvents.SubmittedTestEvent(Participant.FormatedDeviceID, Version.Code))
        Else
            m_oSession.AddEvent(New TTEvents.SubmittedTestEvent(Participant.FormatedDeviceID, ""))
        End If
    End Sub

    ''' <summary>
    ''' One version, or none, needs no prompt, because the choice is fixed.
    ''' </summary>
    Public ReadOnly Property RequiresVersionPrompt() As Boolean
        Get
            If m_oSession.HasVersions AndAlso m_oSession.VersionCount > 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property



    ''' <summary>
    ''' The flag is set first so that ReleaseReservation later removes this added participant from
    ''' the list instead of only unbinding it.
    ''' </summary>
    Public Sub CreateParticipant()
        _createdParticipant = True
        If Responder Is Nothing Then
            Responder = New TTResponder(m_oSession)
            Responder.DeviceID = deviceId
        End If


        Responder.AddUserData(firstName, lastName, UserId, email)
        Participant = m_oSession.ParticipantList.AddParticipant(Responder, True)
        ReserveParticipant(Participant)
    End Sub

    ''' <summary>
    ''' If the key is already reserved, this succeeds only when this client holds it, and it then
    ''' just re-adopts the participant. On failure, Participant is left as it was. A new reservation
    ''' creates a responder if needed and binds it to the participant.
    ''' </summary>
    Public Function ReserveParticipant(ByVal newParticipant As TTParticipant) As Boolean
        Dim bSuccess As Boolean = False
        If _reserveLookup.ContainsKey(newParticipant.Key) Then
            If _reserveLookup(newParticipant.Key) Is Me Then
                Participant = newParticipant
                bSuccess = True
            Else
                bSuccess = False
            End If
        Else
            _reserveLookup.Add(newParticipant.Key, Me)
            If Responder Is Nothing Then
                Responder = New TTResponder(m_oSession)
                Responder.DeviceID = deviceId
            End If
            Participant = newParticipant

            Responder.AddUserData(firstName, lastName, UserId, email)
            Participant.AssignResponder(Responder)
            newParticipant.TestSubmitStatus = TTSubmitStatus.InProgress
            m_ofrmMain.qParticipants.Enqueue(newParticipant)
            ResponseDevices.ParticipantInfoChanged(newParticipant)
            bSuccess = True
        End If


        Return bSuccess
    End Function

    ''' <summary>
    ''' Reads Participant.Key, so Participant must not be Nothing. It acts only when the reservation
    ''' is recorded, and otherwise leaves Participant in place. The responder is removed from the
    ''' session by its device id.
    ''' </summary>
    Public Sub ReleaseReservation()
        If _reserveLookup.ContainsKey(Participant.Key) Then
            _reserveLookup.Remove(Participant.Key)
            Participant.TestSubmitStatus = TTSubmitStatus.NoSubmit
            If _createdParticipant Then
                Participant.Remove()
            End If
            _createdParticipant = False

            Participant.AssignDeviceID(Nothing)
            If Not Responder Is Nothing Then
                m_oSession.RemoveResponder(Responder.DeviceID)
            End If
            m_ofrmMain.qParticipants.Enqueue(Participant)

            Participant = Nothing
        End If
    End Sub
End Class
