' Simulates handset traffic against the shared m_oSession. Test-block, test-message, test-response
' and feedback calls look up or create responders by device ID, update participants and push them
' onto m_ofrmMain.qParticipants for the main form. Responders created here are added to the
' session and also parked in oIndexBuffer until Simulate_TestBlock adds them to the session again.
' Simulated answers are added to a question and scored, then reported through
' NewTestResponse_Simulated and the progress form's event queue.
Imports Lorvonia.TTSessionLibrary

Public Class UILoadTest
  ''' <summary>
  ''' Responders created by the simulation, keyed by device ID exactly as each caller passes it.
  ''' Adding an existing key replaces its responder.
  ''' </summary>
  Private oIndexBuffer As New Dictionary(Of String, TTResponder)
  Private bRequestVersion As Boolean = True
  Public Event NewTestData_Simulated(ByVal Source As String, ByVal ControlNumber As String, ByVal DeviceID As String, ByVal Data() As String)
  Public Event NewTestResponse_Simulated(ByRef Response As TTResponse, ByVal QuestionIndex As Integer)
  Private Sub RaiseNewTestResponse_Simulated(ByVal Response As TTResponse, ByVal QuestionIndex As Integer)
    RaiseEvent NewTestResponse_Simulated(Response, QuestionIndex)
  End Sub
  Public Event NewFeedback_Simulated(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String)
  Private Sub RaiseNewFeedback_Simulated(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String)
    RaiseEvent NewFeedback_Simulated(Source, DeviceID, Feedback)
  End Sub

#Region " Simulation Methods "
#Region " Test Methods "
  ''' <summary>
  ''' Takes any buffered responder for the trimmed ID out of oIndexBuffer and adds it to the session
  ''' again with its names and user ID. Then, if the device is a session responder still listed in
  ''' m_oUserIDBuffer, its participant is created or fetched and queued for the main form.
  ''' </summary>
  Public Sub Simulate_TestBlock(ByVal e_DeviceID As String)
    m_oSession.MakeDirty()

    Dim e_oTestResponder As TTResponder
    Dim ldeviceid As String = PublicMethods.LTrimZeros(e_DeviceID)

    If oIndexBuffer.ContainsKey(ldeviceid) Then
      e_oTestResponder = oIndexBuffer(ldeviceid)
      oIndexBuffer.Remove(ldeviceid)
      m_oSession.AddResponder(e_oTestResponder.DeviceID, e_oTestResponder.FirstName, e_oTestResponder.LastName, e_oTestResponder.UserID, "")
    End If
    If m_oSession.Responder(ldeviceid) IsNot Nothing Then
      ' Removing the ID first means a later block for the same device does not queue the
      ' participant again.
      If m_oUserIDBuffer.Contains(ldeviceid) Then
        m_oUserIDBuffer.Remove(ldeviceid)
        Dim oParticipant As TTParticipant = m_oSession.ParticipantList.CheckAddParticipant(e_DeviceID)
        If oParticipant IsNot Nothing Then m_ofrmMain.qParticipants.Enqueue(oParticipant)
      End If
    End If
  End Sub
  ''' <summary>
  ''' e_SubCommand selects the action. &amp;HF1 registers the device and sets its participant
  ''' details, &amp;HF3 only queues the participant again, and the other listed codes do nothing.
  ''' </summary>
  Public Sub Simulate_TestMessage(ByVal e_DeviceID As String, ByVal e_SubCommand As Byte, ByRef e_Status As Integer, ByVal e_FirstName As String, ByVal e_LastName As String, ByVal e_UserID As String)
    m_oSession.MakeDirty()

    Dim oTestResponder As TTResponder
    Dim ldeviceid As String = PublicMethods.LTrimZeros(e_DeviceID)
    Dim oParticipant As TTParticipant = m_oSession.Participants(ldeviceid)

    ' get the first participant with this ID. Remember that they get added to the Queue in order
    Dim sUserInfo As String
    If oParticipant IsNot Nothing Then
      sUserInfo = oParticipant.Userinfo
      If IsNumeric(sUserInfo) Then
      End If
    End If
    Select Case e_SubCommand
      Case &HF1
        oTestResponder = m_oSession.Responder(ldeviceid)
        ' A responder is built only when the session has none for this ID. Its DeviceTestIndex
        ' comes from e_Status, so a status of 3 gives index 3.
        If oTestResponder Is Nothing Then
          oTestResponder = New TTResponder(m_oSession)
          oTestResponder.DeviceID = ldeviceid
          oTestResponder.DeviceTestIndex = CInt(Val(e_Status))
          If oTestResponder.Version IsNot Nothing Then oTestResponder.Version.Code = 0
          m_oSession.AddResponder(oTestResponder.DeviceID, oTestResponder.FirstName, oTestResponder.LastName, oTestResponder.UserID, "")
          If oIndexBuffer.ContainsKey(ldeviceid) Then
            oIndexBuffer(ldeviceid) = oTestResponder
          Else
            oIndexBuffer.Add(ldeviceid, oTestResponder)
          End If
        End If
        ' The participant is added by the raw device ID but queued by the trimmed one.
        Dim oPart As TTParticipant = m_oSession.ParticipantList.CheckAddParticipant(e_DeviceID)
        If oPart IsNot Nothing Then
          oPart.FirstName = e_FirstName
          oPart.LastName = e_LastName
          oPart.Userinfo = e_UserID
          bRequestVersion = False
          ' When the responder already existed, this resets its version code as well.
          If oTestResponder.Version IsNot Nothing Then oTestResponder.Version.Code = 0
          m_ofrmMain.qParticipants.Enqueue(m_oSession.ParticipantList.Participants(ldeviceid))
        End If
      Case &HF2
      Case &HF3
        ' Participants may return Nothing here if the device was never added.
        m_ofrmMain.qParticipants.Enqueue(m_oSession.ParticipantList.Participants(ldeviceid))
      Case &HF4, &HF5, &HF6
    End Select
  End Sub
  ''' <summary>
  ''' e_Status is a 1-based question number. A status of 3 selects question index 2, and that index
  ''' is also used for the event and the progress entry.
  ''' </summary>
  Public Sub Simulate_TestResponse(ByVal e_DeviceID As String, ByRef e_Status As Integer, ByVal e_Response As String)
    Dim oTestResponder As TTResponder

    oTestResponder = m_oSession.Responder(e_DeviceID)
    ' An unknown, non-empty ID gets a new responder with DeviceTestIndex 1. An empty unknown ID
    ' leaves the method with no change.
    If oTestResponder Is Nothing And e_DeviceID <> "" Then
      oTestResponder = New TTResponder(m_oSession)
      oTestResponder.DeviceID = e_DeviceID
      oTestResponder.DeviceTestIndex = 1
      If oTestResponder.Version IsNot Nothing Then oTestResponder.Version.Code = 0
      m_oSession.AddResponder(oTestResponder.DeviceID, oTestResponder.FirstName, oTestResponder.LastName, oTestResponder.UserID, "")
      If oIndexBuffer.ContainsKey(e_DeviceID) Then
        oIndexBuffer(e_DeviceID) = oTestResponder
      Else
        oIndexBuffer.Add(e_DeviceID, oTestResponder)
      End If
    End If
    If oTestResponder IsNot Nothing Then
      oTestResponder.TestState = TTResponder.TTTestState.Provisional

      Dim respstring As String = e_Response

      Dim response As TTResponse
      Dim oParticipant As TTParticipant = m_oSession.ParticipantList.Participants(e_DeviceID)
      ' A response is recorded only if a participant exists for this device ID.
      If oParticipant IsNot Nothing Then
        oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitValid
        ' With versions, the question comes from the version selected by the responder's
        ' Version.Code rather than from the session's own question list.
        If m_oSession.HasVersions Then
          ' versioned tests are answered against the responder's version
          Dim oVersion As TTVersion = m_oSession.Version(oTestResponder.Version.Code)
          Dim oQuestion As TTVersionedQuestion = oVersion.Questions(e_Status - 1)
          oParticipant.ValidVersionRef = oVersion

          response = oQuestion.AddResponse(e_DeviceID, respstring, Now())
          If response IsNot Nothing Then
            response.Responder.SetVersion(oVersion)
            response.Responder.DeviceTestIndex = oTestResponder.DeviceTestIndex
            response.Responder.TestState = TTResponder.TTTestState.Provisional
          End If
          ' Scoring runs after AddResponse so the new answer counts in the question's score.
          oQuestion.Score()
        Else
          Dim oQuestion As TTQuestion = m_oSession.Question(e_Status - 1)
          response = oQuestion.AddResponse(e_DeviceID, respstring, Now())
          If response IsNot Nothing Then
            response.Responder.DeviceTestIndex = oTestResponder.DeviceTestIndex
            response.Responder.TestState = TTResponder.TTTestState.Provisional
          End If
          oQuestion.Score()
        End If
        ' The event and progress entry need a response from AddResponse, but the participant is
        ' queued either way.
        If response IsNot Nothing Then RaiseNewTestResponse_Simulated(response, e_Status - 1)
        m_ofrmMain.qParticipants.Enqueue(oParticipant)
        If m_ofrmProgress IsNot Nothing AndAlso response IsNot Nothing Then
          Dim progevent As New AKProgress(response, e_Status - 1)
          m_ofrmProgress.QueueEvent(progevent)
        End If
      End If
    End If
  End Sub
  Public Sub oHIDDevices_TestSend(ByVal e_DeviceID As String, ByRef e_QuestionCount As Integer, ByVal e_Response As String)
  End Sub
#End Region
#Region " Feedback "
  ''' <summary>
  ''' Feedback is dropped when there is no session or the text is empty. Otherwise it is stored only
  ''' for a device that is already a session responder, as an individual-to-presenter message under
  ''' the trimmed device ID.
  ''' </summary>
  Public Sub Simulate_Feedback(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Feedback As String)
    If m_oSession Is Nothing Then
    ElseIf Feedback = "" Then
    Else
      If m_oSession IsNot Nothing AndAlso m_oSession.Responder(DeviceID) IsNot Nothing Then
        m_oSession.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, Feedback, PublicMethods.LTrimZeros(DeviceID), ""))
      End If
    End If
  End Sub
#End Region

#End Region
End Class
