''' <summary>
''' Holds everything tied to one answering device in a session: its responses keyed by question Key,
''' attendance offsets keyed by attendance Id, optional user details and an optional test version.
''' Question classes add responses by writing into _responses, and ClearResponses removes them
''' together with their history. SetVersion and ClearVersion work as a pair, and SetVersion refuses
''' while a version is set. User details arrive through AddUserData, which pushes them into the
''' participant entry via UpdateParticipantInfo.
''' </summary>
Public Class TTResponder
    ''' <summary>
    ''' Shared by all responders, so anonymous numbers are unique among them and handed out in order
    ''' of first AnonymousID read, starting at 1.
    ''' </summary>
    Private Shared _anonymousIndex As Integer = 1
    Private ReadOnly _session As TTSession
    Private _version As TTVersion
    Private _anonymousID As String = String.Empty
    ''' <summary>
    ''' Keyed by question Key as text. SortedList orders these strings with the default comparer, so
    ''' key "10" comes before "2" in Responses and ResponseByIndex.
    ''' </summary>
    Friend _responses As SortedList(Of String, TTResponse) = New SortedList(Of String, TTResponse)
    Friend _userData As TTUserData = Nothing
    ''' <summary>
    ''' Milliseconds from an attendance poll's start to this responder's check-in, keyed by poll Id.
    ''' Whether a key is present is what Attended reports.
    ''' </summary>
    Friend _attendance As New SortedList(Of String, Long)
    Public Property DeviceID As String = String.Empty
    Public Property DeviceTestIndex As Integer = 0
    Public Enum TTTestState
        Unknown = -1
        LoggedIn
        Provisional
        Finalized
    End Enum
    Public Property TestState As TTTestState = TTTestState.Unknown

    Public Sub New(ByVal session As TTSession)
        _session = session
    End Sub

    ''' <summary>
    ''' A missing poll reads as 0. Setting adds or overwrites the entry, and adding one also makes
    ''' Attended true for that poll.
    ''' </summary>
    Default Public Property AttendanceOffset(ByVal AttendancePoll As TTAttendance) As Long
        Get
            If _attendance.ContainsKey(AttendancePoll.Id) Then
                Return _attendance.Item(AttendancePoll.Id)
            End If
            Return 0
        End Get
        Set(value As Long)
            If _attendance.ContainsKey(AttendancePoll.Id) Then
                _attendance.Item(AttendancePoll.Id) = value
                Return
            End If
            _attendance.Add(AttendancePoll.Id, value)
        End Set
    End Property
    ''' <summary>
    ''' Same behaviour as the poll overload, but keyed by the raw attendance Id.
    ''' </summary>
    Default Friend Property AttendanceOffset(ByVal AttendanceId As String) As Long
        Get
            If _attendance.ContainsKey(AttendanceId) Then
                Return _attendance.Item(AttendanceId)
            End If
            Return 0
        End Get
        Set(value As Long)
            If _attendance.ContainsKey(AttendanceId) Then
                _attendance.Item(AttendanceId) = value
                Return
            End If
            _attendance.Add(AttendanceId, value)
        End Set
    End Property
    Public Property Attended(ByVal AttendancePoll As TTAttendance) As Boolean
        Get
            Return _attendance.ContainsKey(AttendancePoll.Id)
        End Get
        Set(value As Boolean)
            ' Only the first check-in is recorded. For example, setting True 90 seconds after the
            ' poll started stores 90000, and later True sets keep that value. Setting False
            ' forgets the offset.
            If value Then
                If Not _attendance.ContainsKey(AttendancePoll.Id) Then
                    _attendance.Add(AttendancePoll.Id, CLng((Now - AttendancePoll.StartTime).TotalMilliseconds))
                End If
            Else
                If _attendance.ContainsKey(AttendancePoll.Id) Then
                    _attendance.Remove(AttendancePoll.Id)
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property CanReceiveMessages As Boolean
        Get
            ' Device IDs longer than six characters qualify; shorter IDs and the empty default do
            ' not.
            Return DeviceID.Length > 6
        End Get
    End Property
    Public ReadOnly Property AnonymousID As String
        Get
            ' The number is assigned on first read and kept. A responder whose AnonymousID is
            ' never read uses no number.
            If _anonymousID = String.Empty Then
                _anonymousID = CStr(_anonymousIndex)
                _anonymousIndex += 1
            End If
            Return _anonymousID
        End Get
    End Property
    Public ReadOnly Property FirstName As String
        Get
            If _userData Is Nothing Then Return ""
            Return _userData.FirstName
        End Get
    End Property
    Public ReadOnly Property LastName As String
        Get
            If _userData Is Nothing Then Return ""
            Return _userData.LastName
        End Get
    End Property
    Public ReadOnly Property UserID As String
        Get
            If _userData Is Nothing Then Return ""
            Return _userData.UserId
        End Get
    End Property
    Public ReadOnly Property Email As String
        Get
            If _userData Is Nothing Then Return ""
            Return _userData.Email
        End Get
    End Property
    Friend Sub UpdateParticipantInfo(Optional ByVal ignoreMatching As Boolean = False)
        ' Nothing happens for anonymous sessions, for responders without a participant entry, or
        ' for responders without user data.
        If Not _session.IsAnonymous Then
            Dim oParticipant As TTParticipant

            oParticipant = Participant
            If oParticipant IsNot Nothing Then
                If _userData IsNot Nothing Then
                    ' In auto-list sessions every user field is copied over the participant's, and
                    ' the name headers are added when names are present.
                    If _session.IsAutoList Then
                        If oParticipant IsNot Nothing Then
                            oParticipant.FirstName = _userData.FirstName
                            oParticipant.LastName = _userData.LastName
                            oParticipant.Email = _userData.Email
                            oParticipant.Userinfo = _userData.UserId
                            If oParticipant.Userinfo Is Nothing OrElse oParticipant.Userinfo = String.Empty Then
                                oParticipant.Userinfo = _userData.UserId
                            End If
                            If _userData.FirstName IsNot Nothing AndAlso _userData.FirstName.Length > 0 Then _session.ParticipantList.AddHeader("firstname")
                            If _userData.LastName IsNot Nothing AndAlso _userData.LastName.Length > 0 Then _session.ParticipantList.AddHeader("lastname")
                        End If
                    Else
                        ' Otherwise, a participant with no info may be replaced. If the list has
                        ' an entry with this user ID and no assigned device, the current entry is
                        ' removed and the responder is added to the list again. The refreshed
                        ' Participant is then used below. Passing ignoreMatching skips this step.
                        If Not oParticipant.HasInfo Then
                            If Not ignoreMatching Then
                                Dim tempParticipant As TTParticipant

                                tempParticipant = _session.ParticipantList.FindParticipantByUserID(UserID)
                                If tempParticipant IsNot Nothing AndAlso tempParticipant.AssignedDeviceID = String.Empty Then
                                    Participant.RemoveParticipantOnly()
                                    _session.ParticipantList.AddParticipant(Me, False)
                                    oParticipant = Participant
                                End If
                            End If
                        End If
                        ' Outside auto-list mode only empty fields are filled, so details already
                        ' on the participant are kept over incoming user data.
                        If oParticipant.FirstName Is Nothing OrElse oParticipant.FirstName = String.Empty Then
                            oParticipant.FirstName = _userData.FirstName
                        End If
                        If oParticipant.LastName Is Nothing OrElse oParticipant.LastName = String.Empty Then
                            oParticipant.LastName = _userData.LastName
                        End If
                        If oParticipant.Userinfo Is Nothing OrElse oParticipant.Userinfo = String.Empty Then
                            oParticipant.Userinfo = _userData.UserId
                        End If
                        If oParticipant.Email Is Nothing OrElse oParticipant.Email = String.Empty Then
                            oParticipant.Email = _userData.Email
                        End If
                    End If
                    ' The userid and email headers and the change event apply in both modes once
                    ' user data exists.
                    If _userData.UserId IsNot Nothing AndAlso _userData.UserId.Length > 0 Then _session.ParticipantList.AddHeader("userid")
                    If _userData.Email IsNot Nothing AndAlso _userData.Email.Length > 0 Then _session.ParticipantList.AddHeader("email")
                    oParticipant.Parent.RaiseEventParticipantInfoChanged(oParticipant)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces any earlier user data as a whole, then pushes it to the participant right away.
    ''' </summary>
    Public Sub AddUserData(ByVal newFirstName As String, ByVal newLastName As String, ByVal newUserData As String, ByVal newEmail As String)
        _userData = New TTUserData()
        _userData.FirstName = newFirstName
        _userData.LastName = newLastName
        _userData.UserId = newUserData
        _userData.Email = newEmail
        UpdateParticipantInfo()
    End Sub


    Public ReadOnly Property Version As TTVersion
        Get
            Return _version
        End Get
    End Property

    ''' <summary>
    ''' Removes all of this responder's responses, history included, before detaching from the
    ''' version. Always returns True, also when no version was set.
    ''' </summary>
    Public Function ClearVersion() As Boolean
        If _version IsNot Nothing Then
            ClearResponses()
            _version._responders.Remove(Me)
            _version = Nothing
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False and changes nothing while a version is set, so ClearVersion has to come first.
    ''' On success the responder joins the version. Each versioned question then gets this device's
    ''' existing base response under DeviceID, unless it already has one.
    ''' </summary>
    Public Function SetVersion(ByVal newVersion As TTVersion) As Boolean
        If _version IsNot Nothing Then Return False
        _version = newVersion
        _version._responders.Add(Me)

        For Each oQuestion As TTVersionedQuestion In _version._questions
            Dim oResponse As TTResponse

            oResponse = oQuestion._base.Responses(DeviceID)
            If oResponse IsNot Nothing Then
                If Not oQuestion._responses.ContainsKey(DeviceID) Then
                    oQuestion._responses.Add(DeviceID, oResponse)
                End If
            End If
        Next
        Return True
    End Function

    Friend Class TTUserData
        Public FirstName As String = Nothing
        Public LastName As String = Nothing
        Public UserId As String = Nothing
        Public Email As String = Nothing
    End Class

    Public Sub ClearResponses()
        Dim moveList As List(Of TTResponse) = New List(Of TTResponse)

        ' Values are copied first so that RemoveWithHistory can change _responses without breaking
        ' this enumeration. Items are then removed one by one from the front of the copy.
        For Each m As TTResponse In _responses.Values
            moveList.Add(m)
        Next
        Do While moveList.Count > 0
            moveList.Item(0).RemoveWithHistory()
            moveList.RemoveAt(0)
        Loop
    End Sub

    Public ReadOnly Property CurrentResponse As TTResponse
        Get
            If _session Is Nothing Then Return Nothing
            If _session.CurrentQuestion Is Nothing Then Return Nothing
            ' The current question's Key goes through CInt, so it must be numeric text. The result
            ' is Nothing when this responder has not answered that question.
            Return Responses(CInt(_session.CurrentQuestion.Key))
        End Get
    End Property

    Public ReadOnly Property Responses As IEnumerable(Of TTResponse)
        Get
            Return Me._responses.Values
        End Get
    End Property

    Public ReadOnly Property Responses(ByVal key As Integer) As TTResponse
        Get
            ' The integer key is turned back into text to match the _responses keys, so 3 looks up
            ' "3".
            If _responses.ContainsKey(CStr(key)) Then
                Return _responses.Item(CStr(key))
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ResponseByIndex(ByVal index As Integer) As TTResponse
        Get
            ' The index follows the sorted key order. An index at or above the count gives
            ' Nothing.
            If index < _responses.Count Then
                Return _responses.Values(index)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ResponseCount As Integer
        Get
            Return _responses.Count
        End Get
    End Property

    Public ReadOnly Property Participant As TTParticipant
        Get
            ' Looked up by DeviceID on every read, so changes to the participant list show up at
            ' once.
            Return _session.ParticipantList.Participants(DeviceID)
        End Get
    End Property
End Class
