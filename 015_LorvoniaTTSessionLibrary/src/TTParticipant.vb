Imports System.Xml

Public Class TTParticipant
    Implements IComparable(Of TTParticipant)
    REM this class contains the necessary information for a participant.  

    REM the full properties reference to the values which are stored inside of the responder that is
    REM holding this participant
    Public Parent As TTParticipantList   REM the return reference to the parent container, used for
    REM anonymous linking...

    Public ValidVersionRef As TTVersion   REM an anonymous participant needs to hold onto what version index it was assigned to
    Private Shared AllParticipantsViewable As Boolean = False
    Friend _responder As TTResponder = Nothing
    Friend _fromParticipantFile As Boolean = False
    Friend _assignedDeviceID As String = String.Empty
    Friend _unassignedAnonymous As Boolean = False
    Friend _deviceIDs As New List(Of String)
    Private Shared _runningKey As Integer = 0
    Friend _key As Integer
    Public AnonymousName As String
    Private _firstName As String = String.Empty
    Private _lastName As String = String.Empty
    Private _userId As String = String.Empty
    Private _email As String = String.Empty
    Friend _expiration As Date? = Nothing
    Friend _id As String = String.Empty
    Private _submitTest As TTSubmitStatus
    Private _votingWeight As Integer = 1
    Private _InitialPoints As Double = 0
    Friend _wager As Double = 0
    Friend _valid As Boolean = True
    Friend _checkedGradeEntry As Boolean = False
    Friend _headers As New SortedList(Of String, String)

    'returns the percent of correct answers submitted by this participant
    Public ReadOnly Property PercentCorrect As Double
        Get
            Dim iRight As Integer = 0
            Dim iTotal As Integer = 0
            Dim resp As TTResponse

            ' A participant with a version is scored against that version's questions.
            ' Otherwise the session's questions are used.
            If ValidVersionRef IsNot Nothing Then
                For Each q As TTVersionedQuestion In Parent._session.Version(ValidVersionRef.Code).Questions
                    If q.IsGraded Then
                        iTotal += 1
                        resp = Responses(CInt(q.Key))

                        If resp IsNot Nothing Then
                            If resp.State = TTValueType.Correct Then
                                iRight += 1
                            End If
                        End If
                    End If
                Next
            Else
                For Each q As TTQuestion In Parent._session.Questions
                    If (q.IsGraded) Then
                        iTotal += 1

                        resp = Responses(CInt(q.Key))

                        If resp IsNot Nothing Then
                            If resp.State = TTValueType.Correct Then
                                iRight += 1
                            End If
                        End If
                    End If
                Next
            End If

            ' With no correct answers the result is 0, which also avoids dividing by zero when
            ' nothing is graded. For example, 3 correct out of 4 graded questions gives 0.75.
            If iRight = 0 Then
                Return 0.0
            Else
                Return iRight / iTotal
            End If
        End Get
    End Property

    'returns the number of questions answered correctly by this participant
    Public ReadOnly Property TotalCorrect As Integer
        Get
            Dim iRight As Integer = 0
            Dim resp As TTResponse

            If _responder Is Nothing Then Return 0

            For Each resp In Responses
                ' Only graded, correct responses count, whichever question set they belong to.
                If resp.Question.IsGraded AndAlso resp.State = TTValueType.Correct Then
                    iRight += 1
                End If
            Next

            Return iRight
        End Get
    End Property

    'returns the grade entry of this participant from the session meta data
    Private ReadOnly Property GradeEntry As TTGradeEntry
        Get
            ' This flag is set on every read, even when no entry is found. Each reference to
            ' GradeEntry repeats the lookup.
            _checkedGradeEntry = True

            If Parent._session Is Nothing Then
                Return Nothing
            ElseIf Parent._session.MetaData Is Nothing Then
                Return Nothing
            ElseIf ID IsNot Nothing AndAlso ID <> String.Empty Then
                Return Parent._session.MetaData.GradeEntry(ID)
            Else
                Return Parent._session.MetaData.FindGradeEntryByDeviceID(AssignedDeviceID)
            End If
        End Get
    End Property

    'returns whether or not the points of this participant have been overridden
    Public ReadOnly Property IsOverriden As Boolean
        Get
            If GradeEntry Is Nothing Then
                Return False
            Else
                Return GradeEntry._overriden
            End If
        End Get
    End Property

    'returns whether or not the participation points of this participant have been overridden
    Public ReadOnly Property IsParticipationOverriden As Boolean
        Get
            If Not IsNothing(GradeEntry) Then
                Return GradeEntry.IsParticipationOverriden
            Else
                Return False
            End If
        End Get
    End Property

    'returns the overridden score of this participant
    Private ReadOnly Property OverridePoints As Double
        Get
            If GradeEntry Is Nothing Then
                Return 0
            Else
                Return GradeEntry._overridenScore
            End If
        End Get
    End Property

    'returns the total points for this participant at the current point in the session
    'it factors whether or not the points have been overridden and the participation points as well
    Public ReadOnly Property TotalPoints As Double
        Get
            ' An override replaces only the calculated points, and participation points are
            ' always added. For example, an override of 8 plus 2 participation points gives
            ' 10.
            If IsOverriden Then
                Return OverridePoints + ParticipationPoints
            Else
                Return CalculatedPoints + ParticipationPoints
            End If
        End Get
    End Property

    'returns the number of points earned from participation
    Public ReadOnly Property ParticipationPoints As Double
        Get
            If GradeEntry Is Nothing Then Return 0

            Return GradeEntry.ParticipationPoints
        End Get
    End Property

    'returns the total number of performance points for this participant
    'overriden points are factored in as well
    Public ReadOnly Property PerformancePoints() As Double
        Get
            If Not Me.IsOverriden Then
                Return Me.CalculatedPoints
            Else
                Return Me.OverridePoints
            End If
        End Get
    End Property

    'returns the total calculated performance points that this participant has earned so far in the session
    Public Function RunningPoints() As Double
        Return CalculatedPoints
    End Function

    'returns the total calculated performance points that this participant has earned so far in the session
    Public ReadOnly Property CalculatedPoints As Double
        Get
            Dim dPoints As Double = 0
            Dim resp As Lorvonia.TTSessionLibrary.TTResponse

            ' The ResponseCount check skips enumerating when there is no responder. In that
            ' case the result is just InitialPoints.
            If (ResponseCount <> 0) Then
                For Each resp In Responses
                    dPoints += resp.Points
                Next
            End If

            Return dPoints + InitialPoints
        End Get
    End Property

    'returns or sets the number of votes that this participant will be counted as if this is a
    'voting session
    Public Property VotingWeight() As Integer
        Get
            Return _votingWeight
        End Get
        Set(ByVal value As Integer)
            ' Values of 0 or less are ignored, and the weight keeps its previous value, which
            ' starts at 1.
            If value > 0 Then
                _votingWeight = value
            End If
        End Set
    End Property

    'retuns the starting point value for this participant
    Public Property InitialPoints() As Double
        Get
            Return _InitialPoints
        End Get
        Set(Value As Double)
            _InitialPoints = Value
        End Set
    End Property

    'if this is called (once) all participants will be viewable by the local machine
    'this includes their responses and all other information
    Public Shared Sub MakeAllParticipantsViewable()
        ' Nothing in this class sets the flag back to False, so the setting lasts for the
        ' process.
        AllParticipantsViewable = True
    End Sub

    'show wether or not all participants are setup to be live now
    Public Shared ReadOnly Property AreAllParticipantsViewable
        Get
            Return AllParticipantsViewable
        End Get
    End Property

    'returns the key id for this participant
    Public ReadOnly Property Key As Integer
        Get
            Return _key
        End Get
    End Property

    'assigns a responder to this participant
    Public Sub AssignResponder(newResponder As TTResponder)
        _responder = newResponder

        If newResponder IsNot Nothing Then
            ' The responder is added to the session table only when its device id is not there
            ' yet. An existing entry for that id is kept.
            If Parent IsNot Nothing AndAlso Parent._session IsNot Nothing AndAlso Not Parent._session._responders.ContainsKey(Responder.DeviceID) Then
                Parent._session._responders.Add(Responder.DeviceID, Responder)
            End If
            REM if we assign a responder we must a assignd device at the same instant
            _assignedDeviceID = _responder.DeviceID
            If Not Parent._participantDeviceLookup.ContainsKey(_assignedDeviceID) Then
                Parent._participantDeviceLookup.Add(_assignedDeviceID, Me)
            Else
                ' The device is mapped to this participant even if another participant held it
                ' before.
                Parent._participantDeviceLookup(_assignedDeviceID) = Me
            End If
            'so the primary device is removed from the multiparticipantdevicelookups
            Call RemoveAllButAssignedDevice()
        Else
            ' Clearing the responder also clears the assigned id and re-enters every
            ' registered device into the lookups.
            _assignedDeviceID = String.Empty
            Call ReassignAllDeviceIDs()
        End If

        Parent.RaiseEventParticipantInfoChanged(Me)
    End Sub


    'setresponder is used when we want to assign a specific responder to this participant
    'this should be called whenever a participant connects to the session.
    Public Sub SetResponder(newResponder As TTResponder, Optional ByVal ignoreMatching As Boolean = False)
        'if this responder is replacing an already assigned one, we need to remove it
        'from the responders lookup list
        If (_responder IsNot Nothing) AndAlso Parent IsNot Nothing AndAlso Parent._session IsNot Nothing Then
            ' The old responder's session entry is removed before it is replaced. Unlike
            ' AssignResponder, this method leaves the participant device lookups unchanged.
            If (Parent._session._responders.ContainsKey(_responder.DeviceID)) Then
                Parent._session._responders.Remove(Responder.DeviceID)
            End If
        End If


        _responder = newResponder


        If newResponder IsNot Nothing Then
            If Parent IsNot Nothing AndAlso Parent._session IsNot Nothing AndAlso Not Parent._session._responders.ContainsKey(_responder.DeviceID) Then
                Parent._session._responders.Add(Responder.DeviceID, Responder)
            End If
            REM if we assign a responder we must a assignd device at the same instant
            _assignedDeviceID = _responder.DeviceID
        Else
            _assignedDeviceID = String.Empty
        End If

        Parent.RaiseEventParticipantInfoChanged(Me)
    End Sub

    'returns wherther or not this participant is viewable by this machine
    'in some cases (lecture mode), only the responses of the active participant
    'will be transmitted.
    Public ReadOnly Property IsViewable As Boolean
        Get

            ' The order is the global flag first, then a participant with no responses, and
            ' only then the licence.
            If AllParticipantsViewable Then
                Return True
            End If

            If ResponseCount = 0 Then
                Return True
            End If

            Return IsLicensed

        End Get

    End Property


    'returns the responder object that this participant is currently actively bound to
    Public ReadOnly Property Responder() As TTResponder
        Get
            Return _responder
        End Get
    End Property

    'returns the attendace slot for this participant from the responder object
    Default Public ReadOnly Property Attended(ByVal Attendance As TTAttendance) As Boolean
        Get
            If _responder Is Nothing Then Return False

            Return _responder.Attended(Attendance)
        End Get
    End Property

    'return all the group headers names that are marked as groups
    'this is used for multigroup sessions in recognizing which header names should be considered as
    'the group id
    Public Function GetGroups() As List(Of String)
        Dim lstGroups As New List(Of String)

        For Each patHeader As TTParticipantHeader In Parent._headers
            If patHeader.Group AndAlso _headers.ContainsKey(patHeader.Name) Then
                lstGroups.Add(_headers.Item(patHeader.Name))
            End If
        Next

        Return lstGroups
    End Function

    'the display name of the participant, formatted with first name, last name
    Public ReadOnly Property FlippedDisplayName() As String
        Get
            Dim sName As String = _firstName & " " & _lastName

            ' " " appears only when both names are empty. The fallback is then the user id,
            ' the assigned device and the first registered device, and the result can still be
            ' empty.
            If sName = " " Then
                sName = _userId
                If sName = String.Empty Then
                    sName = AssignedDeviceID
                    If sName = String.Empty Then
                        If _deviceIDs.Count > 0 Then
                            sName = _deviceIDs(0)
                        End If
                    End If
                End If
            Else
                ' Trimming removes the separator when one name is missing. For example, "Ann "
                ' becomes "Ann".
                sName = sName.Trim(", ".ToCharArray)
            End If

            Return sName
        End Get
    End Property

    'the display name of the participant, formatted with last name, first name
    Public ReadOnly Property DisplayName() As String
        Get
            Dim sName As String = _lastName & ", " & _firstName

            ' For example, a last name of "Smith" with no first name gives "Smith, ", which
            ' the trim turns into "Smith".
            If sName = ", " Then
                sName = _userId
                If sName = String.Empty Then
                    sName = AssignedDeviceID
                    If sName = String.Empty Then
                        If _deviceIDs.Count > 0 Then
                            sName = _deviceIDs(0)
                        End If
                    End If
                End If
            Else
                sName = sName.Trim(", ".ToCharArray)
            End If

            Return sName
        End Get
    End Property

    'return the local machine type display string for this participant
    'basic() functionality this returns the display name in last, first format
    Friend Function GrabDisplayString(ByVal iParticipantDisplay As Integer) As String
        ' An anonymous session returns the anonymous label for every display mode.
        If Parent._session.IsAnonymous Then
            Return My.Resources.Localization.Anonymous
        End If

        Select Case iParticipantDisplay
            Case 1
                If String.IsNullOrEmpty(_lastName) Then
                    If String.IsNullOrEmpty(_firstName) Then
                        Return AssignedDeviceID
                    Else
                        Return _firstName
                    End If
                Else
                    If String.IsNullOrEmpty(_firstName) Then
                        Return _lastName
                    Else
                        Return Common.DisplayString(My.Resources.Localization.DisplayName, _lastName, _firstName)
                    End If
                End If
            Case 2
                ' A Nothing user id also equals String.Empty in VB, so it falls back to the
                ' device too.
                If Userinfo = String.Empty Then
                    Return AssignedDeviceID
                Else
                    Return Userinfo
                End If
            Case 3
                Return AssignedDeviceID
            Case Else
                Return DisplayName
        End Select
    End Function

    'returns the assigned device id
    Public ReadOnly Property AssignedDeviceID() As String
        Get
            ' A live responder takes precedence over the stored _assignedDeviceID. In an
            ' anonymous list its AnonymousID is returned, so this value can differ from
            ' _assignedDeviceID.
            If _responder IsNot Nothing Then
                If Parent._anonymousList Then
                    Return _responder.AnonymousID
                Else
                    Return _responder.DeviceID
                End If
            End If
            Return _assignedDeviceID
        End Get
    End Property

    'assigns a device id to this participant, taking it over from another participant if needed
    Public Function AssignDeviceID(sNewDeviceID As String) As Boolean

        sNewDeviceID = PublicMethods.LTrimZeros(sNewDeviceID)

        ' Moving to a different device drops the old lookup entry and detaches the responder.
        ' The responder goes back to the parent list, and the registered devices are then
        ' re-entered into the lookups.
        If (_assignedDeviceID IsNot Nothing AndAlso _assignedDeviceID <> String.Empty) AndAlso _assignedDeviceID <> sNewDeviceID Then
            Parent._participantDeviceLookup.Remove(_assignedDeviceID)
            _assignedDeviceID = String.Empty
            Dim oOldResponder As TTResponder = _responder
            _responder = Nothing
            Parent.RaiseEventParticipantInfoChanged(Me)

            If oOldResponder IsNot Nothing Then

                Parent.AddParticipant(oOldResponder, True)

            End If

            Call ReassignAllDeviceIDs()
            _responder = Nothing
        End If

        ' A Nothing or empty id means unassign. A participant with no ID is removed entirely
        ' here, including its responses.
        If (sNewDeviceID Is Nothing OrElse sNewDeviceID = String.Empty) Then

            If ID = String.Empty Then
                If _assignedDeviceID = String.Empty OrElse _assignedDeviceID Is Nothing Then
                    Call Remove()
                End If
            End If
            Parent.RaiseEventParticipantInfoChanged(Me)
            Return True
        End If

        If Parent._participantDeviceLookup.ContainsKey(sNewDeviceID) Then
            Dim otherParticipant As TTParticipant
            otherParticipant = Parent._participantDeviceLookup(sNewDeviceID)
            If otherParticipant IsNot Me Then
                ' Taking over a device also takes over the other participant's responder,
                ' together with its responses.
                _responder = otherParticipant._responder
                otherParticipant._responder = Nothing
                otherParticipant._assignedDeviceID = String.Empty
                Parent.RaiseEventParticipantInfoChanged(otherParticipant)

                Parent._participantDeviceLookup.Remove(sNewDeviceID)
                ' The responder was just moved to this participant, so the other one's
                ' ResponseCount is 0 here. A displaced participant with an empty ID is
                ' therefore always removed.
                If otherParticipant.ID = String.Empty Then
                    If otherParticipant.ResponseCount = 0 Then
                        otherParticipant.Remove()
                    End If
                End If

                _assignedDeviceID = sNewDeviceID
                Parent._participantDeviceLookup.Add(sNewDeviceID, Me)


                'needs to remove all other instances of these devices out
                Call RemoveAllButAssignedDevice()

            Else
                _assignedDeviceID = sNewDeviceID
            End If

            Parent.RaiseEventParticipantInfoChanged(Me)
        Else
            _assignedDeviceID = sNewDeviceID
            Parent._participantDeviceLookup.Add(sNewDeviceID, Me)
            Call RemoveAllButAssignedDevice()
        End If

        Return True

    End Function


    Public Function UnassignDeviceID() As Boolean

        Return AssignDeviceID(Nothing)

    End Function

    REM registers a device ID to a participant
    REM to deregister, use Unregister
    Public Function Register(sNewDeviceID As String) As Boolean

        sNewDeviceID = PublicMethods.LTrimZeros(sNewDeviceID)

        If (sNewDeviceID Is Nothing OrElse Trim(sNewDeviceID) = String.Empty) Then Return False

        If _deviceIDs.Contains(sNewDeviceID) Then Return False

        ' The id is added before the lookup checks below. A False return from the branches
        ' further down therefore does not mean the device went unrecorded; it is already in
        ' _deviceIDs.
        _deviceIDs.Add(sNewDeviceID)

        If Parent._multiParticipantLookup.ContainsKey(sNewDeviceID) Then
            Dim lstOtherParticipants As List(Of TTParticipant)
            lstOtherParticipants = Parent._multiParticipantLookup(sNewDeviceID)

            If Not lstOtherParticipants.Contains(Me) Then
                lstOtherParticipants.Add(Me)
            End If
        Else
            If Parent._participantDeviceLookup.ContainsKey(sNewDeviceID) Then

                REM check to see if the participant list has the correct assignment
                REM if it does we don't expect the participant list to have multiple devices for that participant
                REM or if it has other participants in the lookups - we should not change anything ( expected case )
                If Parent._participantDeviceLookup(sNewDeviceID).AssignedDeviceID = sNewDeviceID Then
                    'assigned device id is set ( which means we have a responder hooked up to this one )
                    Return False
                End If

                If Not Parent._multiParticipantLookup.ContainsKey(sNewDeviceID) Then
                    Parent._multiParticipantLookup.Add(sNewDeviceID, New List(Of TTParticipant))
                End If

                REM otherwise the device is shared by several participants
                Parent._multiParticipantLookup(sNewDeviceID).Add(Parent._participantDeviceLookup(sNewDeviceID))
                Parent._multiParticipantLookup(sNewDeviceID).Add(Me)
                Parent._participantDeviceLookup.Remove(sNewDeviceID)

                Return False
            End If

            Parent._participantDeviceLookup.Add(sNewDeviceID, Me)
        End If

        Return True

    End Function

    'once the assigned device is known, we must remove any non assigned device available
    'else we will have problems as historically incorrect devices will conflict
    Private Sub RemoveAllButAssignedDevice()
        For Each sId As String In _deviceIDs
            sId = PublicMethods.LTrimZeros(sId)

            If sId <> AssignedDeviceID Then
                If Parent._participantDeviceLookup.ContainsKey(sId) Then
                    If Parent._participantDeviceLookup(sId) Is Me Then
                        Parent._participantDeviceLookup.Remove(sId)
                    End If
                ElseIf Parent._multiParticipantLookup.ContainsKey(sId) Then
                    Dim lstIDs As List(Of TTParticipant) = Parent._multiParticipantLookup(sId)
                    If lstIDs.Contains(Me) Then
                        lstIDs.Remove(Me)
                        ' When only one sharer remains, that participant goes back to the
                        ' single lookup. When none remain, the entry is dropped.
                        If lstIDs.Count = 1 Then
                            Dim oRemainingParticipant As TTParticipant = lstIDs.Item(0)
                            Parent._multiParticipantLookup.Remove(sId)
                            Parent._participantDeviceLookup.Add(sId, oRemainingParticipant)
                        ElseIf lstIDs.Count = 0 Then
                            Parent._multiParticipantLookup.Remove(sId)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    'when we assign a new device to this participant or move the assigned device to a differnt
    'position we need to reassign everything appropriately
    Private Sub ReassignAllDeviceIDs()
        For Each sId As String In _deviceIDs
            sId = PublicMethods.LTrimZeros(sId)

            ' Devices already held in the single lookup by anyone are left alone. This
            ' participant only joins shared lists or claims free ids.
            If Not Parent._participantDeviceLookup.ContainsKey(sId) Then
                If Parent._multiParticipantLookup.ContainsKey(sId) Then
                    If Not Parent._multiParticipantLookup(sId).Contains(Me) Then
                        Parent._multiParticipantLookup(sId).Add(Me)
                    End If
                Else
                    Parent._participantDeviceLookup.Add(sId, Me)
                End If
            End If
        Next
    End Sub

    REM removes a device ID from a participant
    REM should not be called externally, instead use AssignDeviceID(nothing) to unregister a device
    Public Sub Unregister(sDeviceID As String)

        sDeviceID = PublicMethods.LTrimZeros(sDeviceID)

        If _deviceIDs.Contains(sDeviceID) Then
            _deviceIDs.Remove(sDeviceID)

            If Parent._participantDeviceLookup.ContainsKey(sDeviceID) Then
                If Parent._participantDeviceLookup(sDeviceID) Is Me Then
                    ' Removing the assigned device goes through UnassignDeviceID, which
                    ' removes the participant entirely if it has no ID.
                    If AssignedDeviceID = sDeviceID Then
                        Call UnassignDeviceID()
                    Else
                        Parent._participantDeviceLookup.Remove(sDeviceID)
                    End If
                End If
            ElseIf Parent._multiParticipantLookup.ContainsKey(sDeviceID) Then
                Dim lstOtherParticipants As List(Of TTParticipant)
                lstOtherParticipants = Parent._multiParticipantLookup(sDeviceID)

                If lstOtherParticipants.Contains(Me) Then
                    lstOtherParticipants.Remove(Me)
                    If lstOtherParticipants.Count = 1 Then
                        Dim nextParticipant As TTParticipant
                        nextParticipant = lstOtherParticipants(0)
                        Parent._multiParticipantLookup.Remove(sDeviceID)
                        Parent._participantDeviceLookup.Add(sDeviceID, nextParticipant)
                    ElseIf lstOtherParticipants.Count = 0 Then
                        Parent._multiParticipantLookup.Remove(sDeviceID)
                    End If
                End If
            End If
        End If
    End Sub

    'the number of devices assigned to this participant
    Public ReadOnly Property DeviceCount() As Integer
        Get
            Return _deviceIDs.Count
        End Get
    End Property

    'the device that was registered to the participant at the specified index
    Public ReadOnly Property Device(ByVal index As Integer) As String
        Get
            ' An index out of range returns Nothing instead of throwing.
            If (index < 0 OrElse index >= _deviceIDs.Count) Then Return Nothing

            Return _deviceIDs(index)
        End Get
    End Property

    'returns a list of all devices registered to this team member
    Public ReadOnly Property Devices() As List(Of String)
        Get
            ' The list itself is returned, so changing it alters this participant's devices
            ' without updating the parent's lookups.
            Return _deviceIDs
        End Get
    End Property

    'returns true if the device passed is registered to this user
    Public ReadOnly Property HasDevice(sDeviceID As String)
        Get
            ' The id is compared as given, without the leading-zero trimming that Register
            ' applies.
            Return _deviceIDs.Contains(sDeviceID)
        End Get
    End Property

    'returns true if this participant has non default information
    Public ReadOnly Property HasInfo As Boolean
        Get
            ' The e-mail and custom headers do not count as information here.
            If _deviceIDs.Count > 0 Then
                Return True
            ElseIf _firstName IsNot Nothing AndAlso _firstName.Length > 0 Then
                Return True
            ElseIf _lastName IsNot Nothing AndAlso _lastName.Length > 0 Then
                Return True
            ElseIf _userId IsNot Nothing AndAlso _userId.Length > 0 Then
                Return True
            End If

            Return False
        End Get
    End Property

    'returns the assigned device id as a formated string that is at least 6 charachters long
    Public ReadOnly Property FormatedDeviceID() As String
        Get
            ' This reads the field, not AssignedDeviceID, so a responder's live or anonymous
            ' id is never used here.
            If _assignedDeviceID = String.Empty Then
                If (Devices IsNot Nothing AndAlso Devices.Count > 0) Then

                    ' With no assigned device, the first registered device is shown only when
                    ' no other participant holds it in the single lookup.
                    If Not Parent._participantDeviceLookup.ContainsKey(Devices.Item(0)) Then
                        Return Devices.Item(0).PadLeft(6, "0")
                    End If

                    If Parent._participantDeviceLookup(Devices(0)) IsNot Me Then
                        Return ""
                    End If

                    Return Devices.Item(0).PadLeft(6, "0")

                End If

                Return ""
            Else
                If _assignedDeviceID.Length >= 6 Then
                    Return _assignedDeviceID
                Else
                    ' Short ids are padded with zeros to six characters. For example, "123"
                    ' becomes "000123", while longer ids are returned as they are.
                    Return _assignedDeviceID.PadLeft(6, "0")
                End If
            End If
        End Get
    End Property

    Public Property TestSubmitStatus() As TTSubmitStatus
        Get
            Return _submitTest
        End Get
        Set(ByVal Value As TTSubmitStatus)
            ' The event is raised only on an actual change, and it goes through the session.
            If _submitTest <> Value Then
                _submitTest = Value
                Parent._session.RaiseParticipantInfoChanged(Me)
            End If
        End Set
    End Property

    'the participants first name
    Public Property FirstName() As String
        Get
            Return _firstName
        End Get
        Set(ByVal Value As String)
            _firstName = Value
        End Set
    End Property

    'the participants LMS id number
    Public Property LmsId() As String
        Get
            Return Me.Header("lmsid")
        End Get
        Set(value As String)
            Me.Header("lmsid") = value
        End Set
    End Property

    'the participants generated Id from the response system
    Public Property TurningId() As String
        Get
            Return Me.Header("turningid")
        End Get
        Set(value As String)
            Me.Header("turningid") = value
        End Set
    End Property

    'return the inactive license status text
    Public Shared ReadOnly Property INACTIVE_LICENSE() As String
        Get
            Return My.Resources.Localization.InactiveLicense
        End Get
    End Property

    'returns wheither this participant should be able to take a license, and whether it is still
    'valid at the moment. this returns the same as IsParticipantLicensed in the case of
    'participant sessions
    Public ReadOnly Property IsLicensed() As Boolean
        Get
            Dim activeLicense As Boolean = False

            If (Me.IsParticipantLicensed()) Then
                activeLicense = True
            ElseIf (Me.Parent IsNot Nothing AndAlso Me.Parent._session IsNot Nothing AndAlso Me.Parent._session._InstructorLicenses.ContainsKey(Me._key)) Then
                activeLicense = True
            End If

            Return activeLicense
        End Get
    End Property

    'returns wheither this participant should be able to take a license, and whether 
    'it is still valid at the moment. this returns the participant only value. 
    'For instructor sessions, IsLicensed() should be used
    Public Property IsParticipantLicensed() As Boolean
        Get
            ' The header holds the localized ActiveLicense text instead of a boolean, so this
            ' check is a string match against the current resources.
            Return (Me.Header("activelicense") = My.Resources.Localization.ActiveLicense)

        End Get
        Set(value As Boolean)
            If (value) Then
                Me.Header("activelicense") = My.Resources.Localization.ActiveLicense
            Else

                Me.Header("activelicense") = My.Resources.Localization.InactiveLicense

            End If
        End Set
    End Property

    'the participants last name
    Public Property LastName() As String
        Get
            Return _lastName
        End Get
        Set(ByVal Value As String)
            _lastName = Value
        End Set
    End Property

    'the user id of this participant. this is a global ID that's used by participant sessions
    'in order to track who's logged into the session
    Public Property Userinfo() As String
        Get
            Return _userId
        End Get
        Set(ByVal Value As String)
            REM if there was a previous userinfo, remove it from the parent lookup table
            REM first remove the user info if we are able to do so and it needs to be done
            If Parent Is Nothing Then
                _userId = Value
            Else
                Dim oLookup As List(Of TTParticipant)
                ' User ids are indexed in upper case, so lookup ignores case, and one user id
                ' can map to several participants.
                If Parent._userIdLookup.ContainsKey(UCase(_userId)) Then
                    oLookup = Parent._userIdLookup(UCase(_userId))
                    Dim iPosition As Integer = 0
                    While iPosition < oLookup.Count
                        If oLookup(iPosition) Is Me Then
                            oLookup.RemoveAt(iPosition)
                            ' Pushing the index past Count ends the loop after the first match
                            ' is removed.
                            iPosition = oLookup.Count + 1
                        Else
                            iPosition += 1
                        End If
                    End While
                    If oLookup.Count = 0 Then
                        Parent._userIdLookup.Remove(UCase(_userId))
                    End If
                End If
                ' The value is stored as given. Only the lookup key is upper-cased.
                _userId = Value

                ' Empty or Nothing user ids are not indexed.
                If Not String.IsNullOrEmpty(_userId) Then

                    If Parent._userIdLookup.ContainsKey(UCase(_userId)) Then
                        oLookup = Parent._userIdLookup(UCase(_userId))
                    Else
                        oLookup = New List(Of TTParticipant)
                        Parent._userIdLookup.Add(UCase(_userId), oLookup)
                    End If

                    oLookup.Add(Me)
                End If
            End If
        End Set
    End Property

    'the email address of this particpant
    Public Property Email() As String
        Get
            Return _email
        End Get
        Set(ByVal value As String)
            _email = value
        End Set
    End Property

    'the participantid for this participant
    Public Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            REM if there was a previous ID, remove it from the lookup table
            If _id <> String.Empty Then
                If Parent._participantIDLookup.ContainsKey(_id) AndAlso Parent._participantIDLookup(_id) Is Me Then
                    Parent._participantIDLookup.Remove(_id)
                End If
            End If
            REM if there is a new ID, add it to the lookup table
            If Value <> String.Empty Then
                ' If the ID is already indexed, the existing entry is kept and this
                ' participant is not added, although _id is still set.
                If Not Parent._participantIDLookup.ContainsKey(Value) Then
                    Parent._participantIDLookup.Add(Value, Me)
                End If
            End If
            _id = Value
        End Set
    End Property

    'determines if this participant is valid in the session, and will be factored into the results 
    Public ReadOnly Property Valid() As Boolean
        Get
            Return _valid
        End Get
    End Property

    'remove this participant from the parents' lookups
    'this will remove this participant completely from the session, but will keep it's responses
    Friend Sub RemoveParticipantOnly()
        Parent._participants.Remove(Me)
        ' Setting the user id through Userinfo also takes this participant out of the user id
        ' lookup.
        Userinfo = ""

        If Not _id Is Nothing AndAlso Parent._participantIDLookup.ContainsKey(_id) AndAlso Parent._participantIDLookup(_id) Is Me Then
            Parent._participantIDLookup.Remove(_id)
        End If

        If Not String.IsNullOrEmpty(Me.AssignedDeviceID) AndAlso Parent._participantDeviceLookup.ContainsKey(Me.AssignedDeviceID) Then
            Parent._participantDeviceLookup.Remove(Me.AssignedDeviceID)
        End If

        For Each device As String In _deviceIDs
            If device IsNot Nothing AndAlso Parent._multiParticipantLookup.ContainsKey(device) Then
                REM in this case this device ID was in a multi lookup case
                REM remove this guy and if there is only 1 left move it to the primary device lookups

                Dim lstOtherParticipants As List(Of TTParticipant)
                lstOtherParticipants = Parent._multiParticipantLookup(device)
                lstOtherParticipants.Remove(Me)
                ' The last remaining sharer is promoted to the single lookup only if that
                ' device is not already there.
                If (lstOtherParticipants.Count = 1 AndAlso Not Parent._participantDeviceLookup.ContainsKey(device)) Then
                    REM ok remove the device from multiparticipant lookup and add to primary lookup
                    Dim newParticipant As TTParticipant = lstOtherParticipants(0)
                    Parent._multiParticipantLookup.Remove(device)
                    Parent._participantDeviceLookup.Add(device, newParticipant)
                End If

            ElseIf device IsNot Nothing AndAlso Parent._participantDeviceLookup.ContainsKey(device) Then
                REM in this case it's a primary device lookup...just remove it.
                REM need to check if the remove is for the correct device ( may fail due to device unreg )
                If Parent._participantDeviceLookup(device) Is Me Then
                    Parent._participantDeviceLookup.Remove(device)
                End If
            End If
        Next
        ' The removal event is raised only after all lookups have been cleaned up.
        Parent.RaiseEventRemovedParticipant(Me)
    End Sub

    'completely removes the participant and removes all lookups
    Public Sub Remove()
        ' Responses are cleared first, while the responder is still attached.
        ClearResponses()
        RemoveParticipantOnly()
    End Sub

    'clears all responses from a participant but leaves the participant registered
    Public Sub ClearResponses()
        If _responder IsNot Nothing Then
            _responder.ClearResponses()
        End If
    End Sub

    'returns the most current response from the responder
    Public ReadOnly Property CurrentResponse As TTResponse
        Get
            If _responder Is Nothing Then
                Return Nothing
            Else
                Return _responder.CurrentResponse
            End If
        End Get
    End Property

    'grabs a list of all the responses that this participant has sent
    Public ReadOnly Property Responses() As IEnumerable(Of TTResponse)
        Get
            If _responder Is Nothing Then
                Return Nothing
            Else
                Return _responder.Responses
            End If
        End Get
    End Property

    'returns the response object for this participant answering the specified question
    Public ReadOnly Property Responses(ByVal questionKey As Integer) As TTResponse
        Get
            If _responder Is Nothing Then Return Nothing

            Return _responder.Responses(questionKey)
        End Get
    End Property

    Public ReadOnly Property ResponseCount() As Integer
        Get
            If _responder Is Nothing Then Return 0

            Return _responder.ResponseCount
        End Get
    End Property

    'finds any differences in the headers between this participant and another participant
    'and overwrites any differences with the values in this participant
    Public Function CopyHeaderInfoTo(ByVal destination As TTParticipant, oNewHeaders As List(Of String)) As Boolean
        Dim bDiscrepancy = False
        For Each sHeader In oNewHeaders
            ' Only the headers named in oNewHeaders are compared. Built-in keys such as
            ' "deviceid" go through their Header setters, so a device list gets re-registered.
            ' Returns True if anything was changed.
            If destination.Header(sHeader) <> Me.Header(sHeader) Then
                destination.Header(sHeader) = Me.Header(sHeader)
                bDiscrepancy = True
            End If
        Next
        Return bDiscrepancy
    End Function

    'copies all of this participants' information into the destination participant
    'optionally will only import devices that are not already registered to another user
    Public Sub CopyInfoTo(ByVal destination As TTParticipant, Optional bUniqueDevices As Boolean = False)
        Dim i As Integer

        destination.ID = Me.ID
        destination.FirstName = Me.FirstName
        destination.LastName = Me.LastName
        destination.Userinfo = Me.Userinfo
        destination.VotingWeight = Me.VotingWeight
        destination.InitialPoints = Me.InitialPoints
        destination.Email = Me.Email
        destination._expiration = Me._expiration

        For Each sId In Me._deviceIDs

            If bUniqueDevices Then
                ' With bUniqueDevices set, devices for which the destination's list already
                ' returns a participant are skipped.
                If destination.Parent.Participants(sId) Is Nothing Then
                    destination.Register(sId)
                End If
            Else
                destination.Register(sId)
            End If
        Next

        ' Custom headers are copied last and overwrite any values the destination already had.
        For i = 0 To _headers.Count - 1
            destination.Header(Me._headers.Keys(i)) = Me._headers.Item(Me._headers.Keys(i))
        Next
    End Sub

    'loads a participant from an xml data set
    Public Function Load(ByVal srData As XmlReader) As Boolean
        Dim sValue As String
        Dim sAssignedDevice As String = Nothing

        ' An empty participant element is consumed and the participant is left unchanged.
        If srData.IsEmptyElement Then
            srData.Read() 'get past the root node
            Return False

        Else
            srData.Read()

            'parse through the XML structure for this node
            Do Until (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "participant")
                Select Case srData.Name
                    Case "participantid"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.ID = sValue
                    Case "assigneddevice"
                        sValue = XMLMethods.ReadXMLString(srData)
                        sAssignedDevice = sValue
                    Case "firstname"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.FirstName = sValue
                    Case "lastname"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.LastName = sValue
                    Case "devices"
                        srData.Read()
                    Case "deviceid", "device"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.Register(sValue)
                    Case "userid"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.Userinfo = sValue
                    Case "email"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.Email = sValue
                    Case "votingweight"
                        ' The integer passes through a String and back. VotingWeight still
                        ' ignores values of 0 or less.
                        sValue = XMLMethods.ReadXMLInteger(srData)
                        Me.VotingWeight = sValue
                    Case "initialpoints"
                        sValue = XMLMethods.ReadXMLDouble(srData)
                        Me.InitialPoints = sValue
                    Case "turningid"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.Header("turningid") = sValue
                    Case "lmsid"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.LmsId = sValue
                    Case "lmsusername"
                        sValue = XMLMethods.ReadXMLString(srData)
                        Me.Header("lmsusername") = sValue
                    Case "activelicense"
                        Me.IsParticipantLicensed = XMLMethods.ReadXMLBoolean(srData)
                    Case "licenseexpiration"
                        ' An unreadable date leaves the existing expiration in place.
                        Try
                            Me._expiration = XMLMethods.ReadXMLDate(srData)
                        Catch ex As Exception

                        End Try
                    Case "custom"
                        Me.LoadHeader(srData, "custom")
                    Case "group"
                        Me.LoadHeader(srData, "group")
                    Case "team"
                        Me.LoadHeader(srData, "team")
                    Case Else
                        XMLMethods.DestroyUnknownNode(srData)
                End Select

                XMLMethods.EatWhiteSpace(srData)

            Loop

            ' The assigned device is applied only after every device element has been
            ' registered. This lets AssignDeviceID remove the other registered devices from
            ' the lookups.
            If (sAssignedDevice IsNot Nothing) Then
                AssignDeviceID(sAssignedDevice)
            End If

            srData.Read() 'get past the end node

            Return True
        End If
    End Function

    'loads a participant header from an xml data set
    Private Sub LoadHeader(ByVal srData As XmlReader, ByVal sType As String)
        Dim sValue As String
        Dim sHeader As String = String.Empty

        srData.Read()
        XMLMethods.EatWhiteSpace(srData)

        ' Each text is stored under the most recent id, so an id has to come before its text.
        Do Until (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = sType)
            Select Case srData.Name
                Case "id"
                    sHeader = XMLMethods.ReadXMLString(srData)
                    ' Both spellings are mapped to "email" so that the Header setter stores
                    ' them in the Email field and not as a custom header.
                    If String.Compare(sHeader, "email", True) = 0 OrElse String.Compare(sHeader, "e-mail", True) = 0 Then
                        'NOTE: will always use email
                        sHeader = "email"
                    End If

                Case "text"
                    sValue = XMLMethods.ReadXMLString(srData)

                    Me.Header(sHeader) = sValue

                Case Else
                    XMLMethods.DestroyUnknownNode(srData)

            End Select

            XMLMethods.EatWhiteSpace(srData)
        Loop

        srData.Read() 'get past the end node

    End Sub

    'returns the header value for the specified header index
    Public Property Header(ByVal index As Integer) As String
        Get
            Return Me.Header(Me.Parent.Headers(index).Name)
        End Get
        Set(value As String)
            Dim oHeader As TTParticipantHeader

            oHeader = Me.Parent.Headers(index)
            ' An unknown index is ignored by the setter.
            If oHeader IsNot Nothing Then
                Me.Header(oHeader.Name) = value
            End If

        End Set
    End Property

    'returns the value of the header based on the specified header key, for a header that is not
    'known ahead of time
    ' the return contains the actual value, not the index, of the header value being referenced
    Public Property Header(ByVal headerKey As String) As String
        Get
            Select Case headerKey
                Case "deviceid"
                    Select Case Me._deviceIDs.Count
                        Case 0
                            Return String.Empty
                        Case 1
                            Return _deviceIDs.Item(0)
                        Case Else

                            Dim combinedReturnString As String = _deviceIDs.Item(0)
                            For i As Integer = 1 To _deviceIDs.Count - 1
                                combinedReturnString &= My.Resources.Localization.DeviceIdSeperator & _deviceIDs.Item(i)
                            Next

                            Return combinedReturnString
                    End Select
                Case "firstname"
                    Return Me.FirstName
                Case "lastname"
                    Return Me.LastName
                Case "userid"
                    Return Me.Userinfo
                Case "email"
                    Return Me.Email
                Case "votingweight"
                    Return CStr(Me.VotingWeight)
                Case "initialpoints"
                    Return CStr(Me.InitialPoints)
                Case "licenseexpiration"
                    If Not _expiration.HasValue Then
                        Return String.Empty
                    Else
                        ' The date is written with the current culture's month names, and the
                        ' setter parses with CType. Values that fail to parse are ignored.
                        Return (_expiration.Value).ToString("MMM d, yyyy")
                    End If
                Case Else
                    If _headers.ContainsKey(headerKey) Then
                        Return _headers.Item(headerKey)
                    End If
            End Select

            ' Unknown keys return Nothing, not an empty string.
            Return Nothing
        End Get
        Set(ByVal value As String)
            Select Case headerKey

                Case "deviceid"
                    ' The list is rebuilt instead of edited in place. Ids already held are
                    ' moved over without re-registering, so their lookup entries stay as they
                    ' are. New ids go through Register, which adds them to _deviceIDs itself.
                    Dim originalids = _deviceIDs
                    _deviceIDs = New List(Of String)
                    ' The separator is trimmed before splitting. For example, a separator of
                    ' ", " splits on ",".
                    For Each sId As String In Split(value, Trim(My.Resources.Localization.DeviceIdSeperator))
                        sId = PublicMethods.LTrimZeros(sId)
                        If Not _deviceIDs.Contains(sId) Then
                            If originalids.Contains(sId) Then
                                Me._deviceIDs.Add(sId)
                                originalids.Remove(sId)
                            Else
                                Register(sId)
                            End If
                        End If
                    Next

                    ' Each dropped id is put back into _deviceIDs for a moment because
                    ' Unregister only acts on ids that are in the list. Unregister then takes
                    ' it out again and cleans up the parent's lookups.
                    For Each sId As String In originalids
                        sId = PublicMethods.LTrimZeros(sId)
                        _deviceIDs.Add(sId)
                        Unregister(sId)
                    Next

                Case "firstname"
                    _firstName = value
                Case "lastname"
                    _lastName = value
                Case "userid"
                    ' These cases write the fields directly. Setting "userid" through Header
                    ' does not update the parent's user id lookup the way the Userinfo setter
                    ' does.
                    _userId = value
                Case "email"
                    _email = value
                Case "votingweight"
                    ' Non-numeric text falls back to a weight of 1. The VotingWeight setter
                    ' still ignores values of 0 or less.
                    If IsNumeric(value) Then
                        VotingWeight = CLng(value)
                    Else
                        VotingWeight = 1
                    End If
                Case "initialpoints"
                    ' Unlike votingweight, there is no IsNumeric check here, so non-numeric
                    ' text makes CDbl raise InvalidCastException.
                    InitialPoints = CDbl(value)
                Case "licenseexpiration"
                    Try
                        Me._expiration = CType(value, Date)
                    Catch ex As Exception

                    End Try
                Case Else
                    If _headers.ContainsKey(headerKey) Then
                        _headers.Item(headerKey) = value
                    Else
                        _headers.Add(headerKey, value)
                    End If
            End Select
        End Set
    End Property

    'creates the participant
    Friend Sub New(ByVal oParent As TTParticipantList)
        Parent = oParent
        ' The key is taken before the shared counter is advanced, so the first participant in
        ' the process gets 0.
        _key = _runningKey
        _runningKey += 1
        ' The parent's counter is advanced so that each participant in a list gets its own
        ' anonymous index.
        AnonymousName = Parent.NextAnonymousIndex
        Parent.NextAnonymousIndex += 1
    End Sub

    'makes the participant object comparable for sorting functions
    Public Overloads Function CompareTo(ByVal other As TTParticipant) As Integer Implements IComparable(Of TTParticipant).CompareTo
        ' Sorting uses DisplayName, which is the last, first form.
        Return String.Compare(DisplayName, other.DisplayName)
    End Function
End Class
