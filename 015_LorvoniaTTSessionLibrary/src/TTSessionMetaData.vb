' Holds one session's descriptive data, scoring settings and the grade entries that link
' participants and response devices to scores, and writes and reads all of it as a sessionmetadata
' XML element. Grade entries live in a list and in two sorted lookups, one keyed by participant ID
' and one by device ID, and Load, Update and the device assignment methods keep these three in
' step. Update rebuilds the entries from a TTSession. AllocateInstructorSeats ranks the entries
' that have no license of their own and flags the top ones, up to the seat count. Edits such as
' adding entries or changing exclusion or points call MakeDirty, while Load and the seat
' allocation pass leave the object clean.
Option Strict On
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports System.Xml

''' <summary>
'''   Class that stores metadata for asession
''' </summary>
Public Class TTSessionMetaData
#Region "Constructor"
  Public Sub New()
    MyBase.New()
  End Sub

#End Region 'Constructor

#Region "Properties"
  ''' <summary>
  ''' Each new instance gets a fresh GUID, which Load replaces with the saved guid attribute. This
  ''' is the id sent with the mass change events.
  ''' </summary>
  Public Property RepositoryGUID As System.Guid = Guid.NewGuid
  Public Property Name As String = String.Empty ' Session Name
  Public Property Description As String = String.Empty ' Session description
  Public Property DateCreated As Date = Now ' Date created
  Public Property CourseID As System.Guid = Guid.Empty ' Course ID for default if not BlackBoard
  ''' <summary>
  ''' Save writes the excluded attribute only when this is True. Load sets it to False when the
  ''' attribute is absent.
  ''' </summary>
  Private _isExcluded As Boolean = False ' True if excluded, False (default) otherwise
  Public Property IsReadOnly As Boolean = False
  ''' <summary>
  ''' Tags returns this same list, so edits made through Tags show up in Save but do not mark the
  ''' object dirty. Load appends tag elements to it without clearing it first.
  ''' </summary>
  Friend _tags As New List(Of String)
  Public Property SessionType As TTSessionType = TTSessionType.Manual
  Public Property QuestionListGUID As Guid = Guid.Empty
  Public Property QuestionCount As Integer = 0
  ''' <summary>
  ''' Saved as attendancethreshold. The 0.1 default holds until a caller or Load sets another value.
  ''' </summary>
  Private _participationThreshold As Double = 0.1
  Private _participationPoints As Double = 0.0
  ''' <summary>
  ''' Nothing means no upload time is recorded. In that case the participation setters raise no
  ''' grade events and Save omits lastuploadtime.
  ''' </summary>
  Private _lastUploadTime As Date?
  ''' <summary>
  ''' Saved as updatablescores. Load reads it as a Double and converts it with CInt, so a fractional
  ''' value is rounded.
  ''' </summary>
  Private _updatableScores As Integer = 0
  ''' <summary>
  ''' Used only while _isOverriden is True. In that state Points returns this value in place of
  ''' PerformancePoints.
  ''' </summary>
  Private _overridenPoints As Double = 0.0
  Public Property PerformancePoints As Double = 0.0

#Region "Events"

  ''' <summary>
  ''' These events are Shared, so one handler hears them from every instance and must use the
  ''' argument to tell which session changed.
  ''' </summary>
  Public Shared Event UploadStatusChanged(session As TTSessionMetaData)
  Public Shared Event MassChangeStart(sessionId As Guid)
  Public Shared Event MassChangeEnd(sessionId As Guid)

  ''' <summary>
  ''' Lets callers wrap their own bulk edits in the same start and end signals that the
  ''' participation setters send.
  ''' </summary>
  Public Sub RaiseMassChangeStart()
    RaiseEvent MassChangeStart(RepositoryGUID)
  End Sub

  Public Sub RaiseMassChangeEnd()
    RaiseEvent MassChangeEnd(RepositoryGUID)
  End Sub


#End Region 'Events

#End Region 'Properties

#Region "Question Source Data"
  ''' <summary>
  ''' This is the class's default indexer. A missing field reads as an empty string rather than
  ''' throwing. Writing a field adds or overwrites it, and does not mark the object dirty.
  ''' </summary>
  Default Public Property QuestionListSource(field As String) As String
    Get
      Dim result As String
      If _questionListSource.ContainsKey(field) Then
        result = _questionListSource(field)
      Else
        result = ""
      End If
      Return result
    End Get
    Set
      If _questionListSource.ContainsKey(field) Then
        _questionListSource(field) = Value
      Else
        _questionListSource.Add(field, Value)
      End If
    End Set
  End Property

#End Region 'Question Source Data

#Region "Tags"
  Public ReadOnly Property Tags As List(Of String)
    Get
      Return _tags
    End Get
  End Property

#End Region 'Tags

#Region "Administrative Properties"

  Public ReadOnly Property IsOverriden As Boolean
    Get
      Return _isOverriden
    End Get
  End Property

  Public ReadOnly Property IsManual As Boolean
    Get
      Return _isManual
    End Get
  End Property

  ''' <summary>
  ''' Counts the entries in _gradeEntries that have a device, including device-only entries. VB
  ''' string comparison treats Nothing as equal to String.Empty, so an entry whose device is Nothing
  ''' is not counted.
  ''' </summary>
  Public ReadOnly Property ResponderCount As Integer
    Get
      Dim result As Integer = 0
      For index1 = 0 To _gradeEntries.Count - 1
        If _gradeEntries(index1).AssignedDevice <> String.Empty Then
          result += 1
        End If
      Next
      Return result
    End Get
  End Property

  ''' <summary>
  '''   Set the excluded Property
  ''' </summary>
  ''' <value>
  '''   New setting
  ''' </value>
  Public Property IsExcluded As Boolean
    Get
      Return _isExcluded
    End Get
    Set
      _isExcluded = Value
      ' Marks the object dirty on every assignment, even when the value does not change.
      MakeDirty()
    End Set
  End Property

  ''' <summary>
  '''   used to indicate if the metadata reflects what is on disk. Set by calls to reset and save on the metadata file.
  ''' </summary>
  Public ReadOnly Property IsDirty As Boolean
    Get
      Return _isDirty
    End Get
  End Property

#End Region 'Administrative Properties


  ''' <summary>
  ''' VB names are case-insensitive, so _lmsProperties in the indexer, Save and Load is this
  ''' property's backing field. Load replaces the whole list.
  ''' </summary>
  Public Property LMSProperties As SortedList(Of String, String) = New SortedList(Of String, String)

  ''' <summary>
  ''' A missing name reads as Nothing, unlike QuestionListSource, which returns an empty string.
  ''' Writing a name adds or overwrites it and does not mark the object dirty.
  ''' </summary>
  Public Property LMSProperty(name As String) As String
    Get
      Dim result As String
      If _lmsProperties.ContainsKey(name) Then
        result = _lmsProperties(name)
      Else
        result = Nothing
      End If
      Return result
    End Get
    Set(value As String)
      If _lmsProperties.ContainsKey(name) Then
        _lmsProperties(name) = value
      Else
        _lmsProperties.Add(name, value)
      End If
    End Set
  End Property

#Region "date/time stamps"

  Public Property LastUpload As Date?
    Get
      Return _lastUploadTime
    End Get
    Set
      _lastUploadTime = Value
    End Set
  End Property

  Private _isDirty As Boolean = False




  ''' <summary>
  ''' Only Load and AllocateInstructorSeats reset the flag through MakeClean. Setters here such as
  ''' LastUpload and UpdateableScores never set it.
  ''' </summary>
  Public Sub MakeDirty()
    _isDirty = True

  End Sub

  Public Sub MakeClean()
    _isDirty = False
  End Sub

#End Region

  Public Property UpdateableScores As Integer
    Get
      Return _updatableScores
    End Get
    Set
      _updatableScores = Value
    End Set
  End Property

#Region "Device Assignments"

  ''' <summary>
  ''' Splits a participant's entry in two. The device, response count, calculated score and device
  ''' owner details move to a new entry with no participant ID, and the source keeps its participant
  ''' ID but has those values cleared. The source's device is blanked before the new entry takes it,
  ''' which is the order the inline comment relies on for the device lookup. A Nothing argument
  ''' returns Nothing and changes nothing.
  ''' </summary>
  Public Function UnassignDevice(oSource As TTGradeEntry) As TTGradeEntry

    Dim oTarget As TTGradeEntry

    If Not oSource Is Nothing Then
      oTarget = New TTGradeEntry(oSource.Parent)
      ' sanity checks.
      Dim saveassigneddevice As String = oSource.AssignedDevice
      Dim saveneedsupload As Boolean = oSource.NeedsUploaded
      oSource.AssignedDevice = String.Empty
      oTarget.Parent._gradeEntries.Add(oTarget)
      oTarget.AssignedDevice = saveassigneddevice 'Do this here so that it is properly added to the deviceLookup 
      oTarget._responseCount = oSource._responseCount
      oTarget._calculatedScore = oSource._calculatedScore
      oTarget.DeviceFirstName = oSource.DeviceFirstName
      oTarget.DeviceLastName = oSource.DeviceLastName
      oTarget.DeviceUserId = oSource.DeviceUserId
      oTarget.DeviceEmail = oSource.DeviceEmail
      oSource._responseCount = 0
      oSource._calculatedScore = 0
      oSource.DeviceFirstName = ""
      oSource.DeviceLastName = ""
      oSource.DeviceUserId = ""
      oSource.DeviceEmail = ""

      MakeDirty()

      Return oTarget
    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' Merges a device-only entry into a participant entry, but only when both are given and the
  ''' participant has no device yet. Otherwise it returns Nothing and changes nothing. The scores
  ''' and device details are copied across. The device-only entry then leaves the device lookup, the
  ''' list and its license seat before the participant takes over its device.
  ''' </summary>
  Public Function AssignDeviceToParticipant(oUnassigned As TTGradeEntry, oParticipant As TTGradeEntry) As TTGradeEntry

    If Not oUnassigned Is Nothing AndAlso Not oParticipant Is Nothing AndAlso (oParticipant.AssignedDevice = String.Empty OrElse oParticipant.AssignedDevice Is Nothing) Then
      oParticipant._responseCount = oUnassigned._responseCount
      oParticipant._calculatedScore = oUnassigned._calculatedScore
      oParticipant.DeviceFirstName = oUnassigned.DeviceFirstName
      oParticipant.DeviceLastName = oUnassigned.DeviceLastName
      oParticipant.DeviceUserId = oUnassigned.DeviceUserId
      oParticipant.DeviceEmail = oUnassigned.DeviceEmail
      _deviceLookup.Remove(oUnassigned.AssignedDevice)
      _gradeEntries.Remove(oUnassigned)

      UnallocateSeat(oUnassigned)
      oParticipant.AssignedDevice = oUnassigned.AssignedDevice

      MakeDirty()
      Return oParticipant
    End If

    Return Nothing

  End Function

#End Region

#Region "Grade Entries"

  ''' <summary>
  ''' Enumerates the values of the ID lookup in ID order. GradeEntryCount and the index-based
  ''' GradeEntry property use _gradeEntries instead, which can also hold device-only entries, so the
  ''' two views can differ.
  ''' </summary>
  Public ReadOnly Property GradeEntries As IEnumerable(Of TTGradeEntry)
    Get
      Return _idLookup.Values
    End Get
  End Property

  Public ReadOnly Property GradeEntry(oID As String) As TTGradeEntry
    Get
      Dim result As TTGradeEntry
      If _idLookup.ContainsKey(oID) Then
        result = _idLookup(oID)
      Else
        result = Nothing
      End If
      Return result
    End Get
  End Property

  Public ReadOnly Property GradeEntryCount As Integer
    Get
      Return _gradeEntries.Count
    End Get
  End Property

  ''' <summary>
  ''' An index outside 0 to GradeEntryCount - 1 returns Nothing instead of throwing.
  ''' </summary>
  Public ReadOnly Property GradeEntry(index As Integer) As TTGradeEntry
    Get
      If (index < 0 OrElse index >= _gradeEntries.Count) Then
        Return Nothing
      Else
        Return _gradeEntries(index)
      End If
    End Get
  End Property

  ''' <summary>
  ''' Returns the device's entry only when it has no participant ID, so a device owned by a
  ''' participant yields Nothing.
  ''' </summary>
  Public Function FindUnassignedGradeEntry(sDeviceID As String) As TTGradeEntry
    Dim oGradeEntry As TTGradeEntry
    oGradeEntry = FindGradeEntryByDeviceID(sDeviceID)
    If oGradeEntry Is Nothing Then
      Return Nothing
    ElseIf oGradeEntry.ParticipantID = String.Empty Then
      Return oGradeEntry
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Even when the lookup has the key, the entry is returned only if its current AssignedDevice
  ''' still equals the key. A stale key pointing at an entry that has since changed device returns
  ''' Nothing.
  ''' </summary>
  Public Function FindGradeEntryByDeviceID(sDeviceID As String) As TTGradeEntry
    Dim oGradeEntry As TTGradeEntry

    If sDeviceID Is Nothing Then
      Return Nothing
    End If

    If (_deviceLookup.ContainsKey(sDeviceID.ToString)) Then
      oGradeEntry = _deviceLookup(sDeviceID.ToString)
      If oGradeEntry.AssignedDevice = sDeviceID Then
        Return oGradeEntry
      Else
        Return Nothing
      End If
    End If

    Return Nothing
  End Function


  ''' <summary>
  ''' If an entry with the participant's ID already exists, it is returned as is. Otherwise a new
  ''' entry is appended to _gradeEntries. The object is marked dirty in both cases.
  ''' </summary>
  Public Function AddGradeEntry(oPart As TTParticipant) As TTGradeEntry
    Dim result = GradeEntry(oPart.ID)
    If result Is Nothing Then
      result = New TTGradeEntry(Me)
      result.ParticipantID = oPart.ID
      _gradeEntries.Add(result)
    End If
    MakeDirty()
    Return result
  End Function


  ''' <summary>
  ''' Appends the entry as given, with no duplicate check and no change to either lookup.
  ''' </summary>
  Public Function AddGradeEntry(oGradeEntry As TTGradeEntry) As TTGradeEntry
    _gradeEntries.Add(oGradeEntry)
    MakeDirty()
    Return oGradeEntry
  End Function

  ''' <summary>
  ''' Releases the entry's instructor seat, if it holds one, after removing it from the list and the
  ''' ID lookup.
  ''' </summary>
  Public Sub RemoveGradeEntry(oGradeEntry As TTGradeEntry)
    _gradeEntries.Remove(oGradeEntry)
    If oGradeEntry.ParticipantID <> String.Empty Then
      _idLookup.Remove(oGradeEntry.ParticipantID)
    End If
    UnallocateSeat(oGradeEntry)
    MakeDirty()
  End Sub

  ''' <summary>
  ''' Counts the entries that have a score. Entries without one, such as participants who never
  ''' answered, do not count.
  ''' </summary>
  Public ReadOnly Property ActiveParticipantsCount As Integer
    Get
      Dim result As Integer = 0
      For index1 = 0 To GradeEntryCount - 1
        If GradeEntry(index1).HasScore Then
          result += 1
        End If
      Next
      Return result
    End Get
  End Property

#End Region 'Grade Entries

#Region "License Seat Allocation"

  Public WriteOnly Property InstructorSeatCount As Integer
    Set
      ' because maybe the number of seats changed and we need to figure out who gets a seat.
      _instructorSeatCount = 0
    End Set
  End Property

  ''' <summary>
  ''' Adds an entry for every participant in masterList that lacks one. It then builds candidates
  ''' from entries whose participant is not licensed, marking licensed participants' entries as
  ''' licensed instead. Device-only entries join as Unassigned seats. The candidates are sorted, and
  ''' the first seatCount of them are flagged to use an instructor license.
  ''' </summary>
  Public Sub AllocateInstructorSeats(masterList As TTParticipantList, seatCount As Integer)
    _instructorSeatCount = seatCount
    instructorSeatList = New List(Of LicenseSeat)
    ' AddGradeEntry marks the object dirty, so the prior state is saved here and restored at the
    ' end. Allocating seats alone therefore never leaves a clean session dirty.
    Dim wasDirty As Boolean = IsDirty

    ' make sure everyone is accounted for.
    For Each oPart As TTParticipant In masterList.Participants
      If GradeEntry(oPart.ID) Is Nothing Then
        AddGradeEntry(oPart)
      End If
    Next

    For Each oEntry As TTGradeEntry In GradeEntries
      If String.IsNullOrEmpty(oEntry.ParticipantID) Then
        'We are adding the seat by device instead of ID so that it can later be passed to an assignation function if needed (CYVIROMain.vb@applyInstructorLicenses)
        instructorSeatList.Add(New LicenseSeat(oEntry.AssignedDevice, LicenseSeat.LicenseSeatType.Unassigned, oEntry))
      Else
        ' An entry whose participant is missing from masterList gets no seat and no license
        ' change.
        Dim participant = masterList.FindParticipantByID(oEntry.ParticipantID)
        If participant IsNot Nothing Then
          If participant.IsParticipantLicensed Then
            oEntry.SetParticipantLicense(True)
          Else
            instructorSeatList.Add(New LicenseSeat(participant.DisplayName, LicenseSeat.LicenseSeatType.Participant, oEntry))
          End If
        End If
      End If
    Next

    ' Sorting uses LicenseSeat.CompareTo: participants come before unassigned devices, entries
    ' with responses come before those without, and names break ties.
    instructorSeatList.Sort()

    Dim count = 0
    ' Flags the first seats up to whichever is smaller, the seat count or the candidate count. For
    ' example, 2 seats and 5 candidates flag positions 0 and 1, while 4 seats and 3 candidates
    ' flag all three.
    While count < _instructorSeatCount AndAlso count < instructorSeatList.Count
      instructorSeatList(count).GradeEntry.UseInstructorLicense = True
      count += 1
    End While
    If Not wasDirty Then
      MakeClean()
    End If

  End Sub

  ''' <summary>
  ''' Acts only on entries that hold an instructor license, and relies on the list built by
  ''' AllocateInstructorSeats. After the entry's seat is removed, the next-ranked candidate slides
  ''' into position _instructorSeatCount - 1. If candidates still outnumber the seat count, that
  ''' candidate is flagged, so the freed seat passes down the ranking.
  ''' </summary>
  Public Sub UnallocateSeat(oGradeEntry As TTGradeEntry)
    If oGradeEntry.UseInstructorLicense Then
      Dim item = instructorSeatList.FirstOrDefault(Function(x) x.GradeEntry Is oGradeEntry)
      instructorSeatList.Remove(item)
      If instructorSeatList.Count > _instructorSeatCount Then
        instructorSeatList(_instructorSeatCount - 1).GradeEntry.UseInstructorLicense = True
      End If
    End If
  End Sub

#End Region 'License Seat Allocation

#Region "Points and Score"


#Region "Participation"

  ''' <summary>
  ''' For example, 20 performance points plus 5 participation points gives 25.
  ''' </summary>
  Public ReadOnly Property TotalPoints As Double
    Get
      Return Points + ParticipationPoints
    End Get
  End Property

  ''' <summary>
  ''' Returns the instructor override while one is set, and otherwise the performance points
  ''' computed from the questions.
  ''' </summary>
  Public ReadOnly Property Points As Double
    Get
      If _isOverriden Then
        Return _overridenPoints
      Else
        Return _PerformancePoints
      End If
    End Get
  End Property

#End Region 'Participation

#Region "Points and Score"

  ' the next two points can be set by an instructor at any time (but only before upload)
  Public Property ParticipationThreshold As Double
    Get
      Return _participationThreshold
    End Get
    Set(v As Double)
      ' Acts only on a real change. If the session has an upload time, every entry raises its
      ' grade change event between MassChangeStart and MassChangeEnd so listeners can batch their
      ' work. The object is marked dirty either way.
      If v <> _participationThreshold Then
        _participationThreshold = v
        If _lastUploadTime IsNot Nothing Then
          RaiseEvent MassChangeStart(RepositoryGUID)
          For Each oGrade In _gradeEntries
            oGrade.RaiseGradeChangedEvent()
          Next
          RaiseEvent MassChangeEnd(RepositoryGUID)
        End If
        MakeDirty()
      End If
    End Set
  End Property

  Public Property ParticipationPoints As Double
    Get
      Return _participationPoints
    End Get
    Set(v As Double)
      ' Follows the same rule as ParticipationThreshold: grade events fire only after an upload
      ' time is recorded.
      If v <> _participationPoints Then
        _participationPoints = v
        If _lastUploadTime IsNot Nothing Then
          RaiseEvent MassChangeStart(RepositoryGUID)
          For Each oGrade In _gradeEntries
            oGrade.RaiseGradeChangedEvent()
          Next
          RaiseEvent MassChangeEnd(RepositoryGUID)
        End If
        MakeDirty()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Written as the ismanual attribute and exposed through IsManual.
  ''' </summary>
  Protected _isManual As Boolean = False
  Private _isOverriden As Boolean = False


  ''' <summary>
  ''' The override stays in force until UnsetMaxPoints is called. Save writes overriddenmaxpoints
  ''' only while it is set, and Load sets the flag again when it finds that element.
  ''' </summary>
  Public Sub OverrideMaxPoints(dValue As Double)
    _isOverriden = True
    _overridenPoints = dValue
    MakeDirty()
  End Sub

  Public Sub UnsetMaxPoints()
    _isOverriden = False
    _overridenPoints = 0.0
    MakeDirty()
  End Sub


#End Region 'Points and Score

#Region "Average"
  ''' <summary>
  ''' Averages Total over the entries that have a score. For example, totals of 18 and 22 give 20.
  ''' With no scored entries the result is 0 rather than a division by zero.
  ''' </summary>
  Public ReadOnly Property AveragePoints As Double
    Get
      Dim dTotal As Double = 0.0
      Dim oGradeEntry As TTGradeEntry
      Dim iScoredCount As Integer = 0
      For index1 = 0 To GradeEntryCount - 1
        oGradeEntry = GradeEntry(index1)
        If oGradeEntry IsNot Nothing AndAlso oGradeEntry.HasScore Then
          dTotal += GradeEntry(index1).Total
          iScoredCount += 1
        End If
      Next
      If iScoredCount = 0 Then
        Return 0.0
      Else
        Return dTotal / iScoredCount
      End If
    End Get
  End Property


  ''' <summary>
  ''' Gives the average as a fraction of TotalPoints. For example, 20 / 25 = 0.8. A zero total
  ''' returns 0 instead of dividing.
  ''' </summary>
  Public ReadOnly Property AverageScore As Double
    Get
      If TotalPoints = 0.0 Then
        Return 0.0
      Else
        Return AveragePoints / TotalPoints
      End If
    End Get
  End Property
#End Region ' Average

#End Region 'Points and Score


  ''' <summary>
  ''' Because this is a SortedList, Save writes the fields in key order.
  ''' </summary>
  Private _questionListSource As New SortedList(Of String, String)


  ''' <summary>
  ''' Copies the session's header fields and then reconciles the grade entries with the session's
  ''' participant list in two passes. The first pass lifts device-only entries out of the list and
  ''' aligns the participants with the device of each remaining entry. The second pass gives each
  ''' participant an entry, either its existing one, an adopted device-only entry with the same
  ''' device, or a new one, and then loads it from the participant.
  ''' </summary>
  Public Sub Update(oSession As TTSession)

    _Name = oSession.Name
    _Description = oSession.Description
    _SessionType = oSession.SessionType
    _DateCreated = oSession.CreationDate
    _QuestionCount = oSession.QuestionCount
    _PerformancePoints = oSession.CalculatedPoints
    _questionListSource = oSession.CopyQuestionListSource
    _IsReadOnly = oSession.IsReadOnly

    Dim oPart As TTParticipant
    Dim oGradeEntry As TTGradeEntry
    Dim x As Integer
    Dim saveList As New SortedList(Of String, TTGradeEntry)

    x = 0

    ' A device-only entry is removed from the list and the device lookup. It is kept in saveList
    ' under its device, first one per device, so a participant holding that device can adopt it
    ' later. x is not advanced after RemoveAt because the next entry shifts into position x.
    While x < _gradeEntries.Count
      If String.IsNullOrEmpty(_gradeEntries(x)._participantID) Then
        If _deviceLookup.ContainsKey(_gradeEntries(x).AssignedDevice) Then
          _deviceLookup.Remove(_gradeEntries(x).AssignedDevice)
        End If
        If Not String.IsNullOrEmpty(_gradeEntries(x).AssignedDevice) AndAlso
                                                      Not saveList.ContainsKey(_gradeEntries(x).AssignedDevice) Then
          saveList.Add(_gradeEntries(x).AssignedDevice, _gradeEntries(x))
        End If
        _gradeEntries.RemoveAt(x)
      Else
        ' A participant found under this entry's device but with a different ID loses the device.
        ' The participant with the entry's ID is then found or created and given the entry's
        ' device.
        oPart = oSession.ParticipantList.Participants(_gradeEntries(x).AssignedDevice)
        If oPart IsNot Nothing AndAlso oPart.ID <> _gradeEntries(x).ParticipantID Then
          oPart.AssignDeviceID("")
        End If
        oPart = oSession.ParticipantList.FindParticipantByID(_gradeEntries(x).ParticipantID)
        If oPart Is Nothing Then
          oPart = oSession.ParticipantList.AddParticipant
          oPart.ID = _gradeEntries(x).ParticipantID
        End If
        If oPart.AssignedDeviceID <> _gradeEntries(x).AssignedDevice Then
          oPart.AssignDeviceID(_gradeEntries(x).AssignedDevice)
        End If
        x += 1
      End If
    End While

    For Each oPart In oSession.ParticipantList.Participants
      If _idLookup.ContainsKey(oPart.ID) Then
        oGradeEntry = _idLookup(oPart.ID)
      ElseIf Not String.IsNullOrEmpty(oPart.AssignedDeviceID) AndAlso saveList.ContainsKey(oPart.AssignedDeviceID) Then
        oGradeEntry = saveList(oPart.AssignedDeviceID)
        saveList.Remove(oPart.AssignedDeviceID)
        oGradeEntry._participantID = oPart.ID
        If Not oGradeEntry._participantID = String.Empty Then _idLookup.Add(oGradeEntry._participantID, oGradeEntry)
        _gradeEntries.Add(oGradeEntry)
      Else
        oGradeEntry = New TTGradeEntry(Me)
        oGradeEntry._participantID = oPart.ID
        If Not oGradeEntry._participantID = String.Empty Then _idLookup.Add(oGradeEntry._participantID, oGradeEntry)
        _gradeEntries.Add(oGradeEntry)
      End If

      If oGradeEntry.AssignedDevice <> oPart.AssignedDeviceID Then
        oGradeEntry.AssignedDevice = oPart.AssignedDeviceID
      End If

      ' The first entry registered for a device wins, and later entries with the same device are
      ' not added to the lookup.
      If Not String.IsNullOrEmpty(oGradeEntry.AssignedDevice) AndAlso Not _deviceLookup.ContainsKey(oGradeEntry.AssignedDevice) Then
        _deviceLookup.Add(oGradeEntry.AssignedDevice, oGradeEntry)
      End If
      oGradeEntry.Load(oPart)
    Next
  End Sub

  ''' <summary>
  ''' Returns a separate list, so the caller's edits do not change this instance's fields.
  ''' </summary>
  Public Function CopyQuestionListSource() As SortedList(Of String, String)
    Dim result As New SortedList(Of String, String)
    For Each field In _questionListSource.Keys
      result.Add(field, _questionListSource(field))
    Next
    Return result
  End Function


#Region "Save"

  ''' <summary>
  ''' Errors while writing reach the caller, so no partial stream is returned. It is returned
  ''' positioned at its end, so rewind it before reading.
  ''' </summary>
  Public Function Save() As MemoryStream

    ' The output has no indentation, and newlines inside text are replaced per
    ' NewLineHandling.Replace.
    Dim ms As New MemoryStream
    Dim xWriter As XmlWriter
    Dim xSet As New XmlWriterSettings

    Try
      xSet.Indent = False
      xSet.NewLineHandling = NewLineHandling.Replace
      xSet.Encoding = Encoding.UTF8

      xWriter = XmlWriter.Create(ms, xSet)
      xWriter.WriteStartDocument()

      Save(xWriter)

      xWriter.WriteEndDocument()
      xWriter.Flush()
    Catch
      Throw
    End Try

    Return ms

  End Function

  ''' <summary>
  ''' CStr formats numbers and Booleans using the current culture. SetCultureInfo and
  ''' RestoreCultureInfo therefore bracket the writes, and Load brackets its reads the same way.
  ''' </summary>
  Public Sub Save(ByRef xWriter As XmlWriter)

    SetCultureInfo()

    xWriter.WriteStartElement("sessionmetadata")
    WriteAttribute(xWriter, "ismanual", CStr(_isManual))
    WriteAttribute(xWriter, "guid", ShowGUID(_RepositoryGUID))
    WriteAttribute(xWriter, "questionlistguid", ShowGUID(_QuestionListGUID))
    WriteAttribute(xWriter, "datecreated", WriteXMLDate(_DateCreated))
    If _isExcluded Then
      WriteAttribute(xWriter, "excluded", CStr(_isExcluded))
    End If
    SimpleNode(xWriter, "name", _Name)
    ConditionalNode(xWriter, "description", _Description)


    ConditionalNode(xWriter, "readonly", _IsReadOnly)
    SimpleNode(xWriter, "sessiontype", CStr(_SessionType))

    If _questionListSource.Count > 0 Then
      xWriter.WriteStartElement("questionlistsource")
      For Each field In _questionListSource.Keys
        SimpleNode(xWriter, field, _questionListSource(field))
      Next
      xWriter.WriteEndElement()
    End If

    If _lmsProperties.Count > 0 Then
      ' The LMS properties are packed into one string using the | and ; separators that
      ' Common.ReadMetadata splits again on load.
      ConditionalNode(xWriter, "lmssource", Common.WriteMetadata(_lmsProperties, "|", ";"))
    End If

    If _tags.Count > 0 Then
      xWriter.WriteStartElement("tags")
      For Each t In _tags
        ConditionalNode(xWriter, "tag", t)
      Next
      xWriter.WriteEndElement()
    End If

    '<scoring>
    xWriter.WriteStartElement("scoring")
    ' The attendance element names hold the participation points and threshold.
    SimpleNode(xWriter, "questioncount", CStr(_QuestionCount))
    SimpleNode(xWriter, "attendancepoints", CStr(_participationPoints))
    SimpleNode(xWriter, "attendancethreshold", CStr(_participationThreshold))
    SimpleNode(xWriter, "calculatedmaxpoints", CStr(_PerformancePoints))
    If _isOverriden Then
      SimpleNode(xWriter, "overriddenmaxpoints", CStr(_overridenPoints))
    End If
    If _lastUploadTime IsNot Nothing Then
      SimpleNode(xWriter, "lastuploadtime", WriteXMLDate(_lastUploadTime.Value))
    End If
    SimpleNode(xWriter, "updatablescores", CStr(_updatableScores))
    xWriter.WriteEndElement() '</scoring>


    ' Entries are written in list order, device-only entries included. The element is omitted when
    ' the list is empty.
    If _gradeEntries.Count > 0 Then
      xWriter.WriteStartElement("gradeentries")
      For Each oGradeEntry In _gradeEntries
        oGradeEntry.Save(xWriter)
      Next
      xWriter.WriteEndElement() '</gradeentries>
    End If

    xWriter.WriteEndElement() ' </sessionmetadata>

    RestoreCultureInfo()

  End Sub

#End Region 'Save

#Region "Load"

  ''' <summary>
  ''' At the top level, every element that is not sessionmetadata is skipped whole with
  ''' ReadOuterXml, so a sessionmetadata nested inside another element is never found. Returns False
  ''' when the stream ends without one, and otherwise loads it and returns True.
  ''' </summary>
  Public Function LoadFile(sData As Stream) As Boolean

    Dim xReader = XmlReader.Create(sData)

    While xReader.Name <> "sessionmetadata" AndAlso Not xReader.EOF
      If xReader.NodeType = XmlNodeType.Element Then
        xReader.ReadOuterXml()
      Else
        xReader.Read()
      End If
    End While

    If xReader.EOF Then
      Return False
    Else
      Load(xReader)
      Return True
    End If

  End Function

  ''' <summary>
  ''' Expects the reader on the sessionmetadata start tag. An empty element is consumed and leaves
  ''' every field unchanged. The guid and questionlistguid attributes must be present, since New
  ''' Guid rejects Nothing.
  ''' </summary>
  Public Sub Load(srData As XmlReader)

    If srData.IsEmptyElement Then
      srData.Read()
      Return
    End If

    SetCultureInfo()
    _RepositoryGUID = New Guid(srData.GetAttribute("guid"))
    QuestionListGUID = New Guid(srData.GetAttribute("questionlistguid"))
    _DateCreated = ReadXMLDate(srData.GetAttribute("datecreated"))
    If Not srData.GetAttribute("excluded") Is Nothing Then
      _isExcluded = CBool(srData.GetAttribute("excluded"))
    Else
      _isExcluded = False
    End If
    _idLookup.Clear()
    _deviceLookup.Clear()

    srData.Read() ' move onto next node

    ' Operator precedence makes the first test (NodeType = EndElement) = False. The loop therefore
    ' runs until it reaches the sessionmetadata end tag.
    While srData.NodeType = XmlNodeType.EndElement = False OrElse srData.Name <> "sessionmetadata"
      Select Case srData.Name
        Case "name"
          _Name = ReadXMLString(srData)
        Case "description"
          _Description = ReadXMLString(srData)
        Case "readonly"
          _IsReadOnly = ReadXMLBoolean(srData)
        Case "sessiontype"
          _SessionType = CType(ReadXMLInteger(srData), TTSessionType)

        Case "lmssource"
          _lmsProperties = Common.ReadMetadata(ReadXMLString(srData), "|", ";")

        ' The tags and scoring containers just step inside, so the same Select handles their child
        ' elements.
        Case "tags"
          srData.Read()
        Case "tag"
          _tags.Add(ReadXMLString(srData))
        Case "questionlistsource"
          ' Each child element becomes one question source field named after the element. The
          ' final Read moves past the end tag, or past the empty element.
          If Not srData.IsEmptyElement Then
            srData.Read()
            While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "questionlistsource"
              If srData.NodeType = XmlNodeType.Element Then
                QuestionListSource(srData.Name) = ReadXMLString(srData)
              Else
                srData.Read()
              End If
            End While
          End If
          srData.Read()

        Case "scoring"
          srData.Read()
        Case "lastuploadtime"
          _lastUploadTime = ReadXMLDate(srData)
        Case "questioncount"
          _QuestionCount = ReadXMLInteger(srData)
        Case "attendancepoints"
          _participationPoints = ReadXMLDouble(srData)
        Case "attendancethreshold"
          _participationThreshold = ReadXMLDouble(srData)
        Case "calculatedmaxpoints"
          _PerformancePoints = ReadXMLDouble(srData)
        Case "overriddenmaxpoints"
          _isOverriden = True
          _overridenPoints = ReadXMLDouble(srData)
        Case "updatablescores"
          _updatableScores = CInt(ReadXMLDouble(srData))
        Case "gradeentries"
          If srData.IsEmptyElement Then
            srData.Read()
          Else
            srData.Read()
            While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "gradeentries"
              Select Case srData.Name
                Case "gradeentry"
                  Dim skipIt As Boolean = False
                  Dim oGrade = New TTGradeEntry(Me)
                  oGrade.Load(srData)
                  ' Resolves two entries claiming the same device. A new entry with an ID takes
                  ' the device, and the old holder is dropped if it has no ID or simply loses the
                  ' device if it has one. A new device-only entry replaces an old device-only one
                  ' but is skipped when the old holder has an ID.
                  If oGrade.AssignedDevice <> String.Empty AndAlso
                      _deviceLookup.ContainsKey(oGrade.AssignedDevice) AndAlso
                      Not _deviceLookup(oGrade.AssignedDevice) Is oGrade Then
                    Dim oExistingEntry As TTGradeEntry = _deviceLookup(oGrade.AssignedDevice)
                    If (oGrade._participantID <> String.Empty) Then
                      If oExistingEntry._participantID = String.Empty Then
                        ' existing Entry is a victim
                        _gradeEntries.Remove(oExistingEntry)
                      End If
                      _deviceLookup.Remove(oGrade.AssignedDevice)
                      oExistingEntry.AssignedDevice = String.Empty
                    Else
                      If oExistingEntry._participantID = String.Empty Then
                        _gradeEntries.Remove(oExistingEntry)
                        _deviceLookup.Remove(oGrade.AssignedDevice)
                      Else
                        ' both entries have ID's. we have a serious issue.
                        skipIt = True
                      End If
                    End If
                  End If
                  If Not skipIt Then

                    If Not oGrade._participantID = String.Empty Then
                      _idLookup.Add(oGrade._participantID, oGrade)
                    End If
                    If Not oGrade.AssignedDevice = String.Empty Then
                      _deviceLookup.Add(oGrade.AssignedDevice, oGrade)
                    End If

                    ' An entry with neither an ID nor a device is loaded but never added to the
                    ' list.
                    If Not oGrade._participantID = String.Empty OrElse Not oGrade.AssignedDevice = String.Empty Then
                      _gradeEntries.Add(oGrade)
                    End If

                  End If

                Case Else
                  DestroyUnknownNode(srData)
              End Select
              EatWhiteSpace(srData)
            End While
            srData.Read()
          End If

        Case Else
          DestroyUnknownNode(srData)
      End Select
      EatWhiteSpace(srData)
    End While

    ' Steps past the sessionmetadata end tag, so the caller's reader sits after this element.
    srData.Read()

    ' and finally
    MakeClean()

    RestoreCultureInfo()

  End Sub

#End Region 'Load


  ''' <summary>
  ''' Sort key for instructor seat candidates. It wraps a grade entry together with its display name
  ''' or device and its seat type.
  ''' </summary>
  Private Class LicenseSeat
    Implements IComparable(Of LicenseSeat)

    Public Enum LicenseSeatType
      Participant = 0
      Unassigned = 1
      Removed = 2
    End Enum

    Public Name As String
    Public SeatType As LicenseSeatType

    Public Property GradeEntry As TTGradeEntry

    Public Sub New(myName As String, myType As LicenseSeatType, myGrade As TTGradeEntry)
      Name = myName
      SeatType = myType
      GradeEntry = myGrade
    End Sub

    ''' <summary>
    ''' Orders first by SeatType, so Participant (0) comes before Unassigned (1). Within a type,
    ''' entries with responses come first, then names are compared. For example, "Ann" with no
    ''' responses sorts after "Zed" with 3 responses.
    ''' </summary>
    Public Function CompareTo(other As LicenseSeat) As Integer Implements IComparable(Of LicenseSeat).CompareTo
      If SeatType = other.SeatType Then
        If GradeEntry.ResponseCount > 0 Then
          If other.GradeEntry.ResponseCount > 0 Then
            Return Name.CompareTo(other.Name)
          Else
            Return -1
          End If
        Else
          If other.GradeEntry.ResponseCount > 0 Then
            Return 1
          Else
            Return Name.CompareTo(other.Name)
          End If
        End If
      Else
        Return SeatType.CompareTo(other.SeatType)
      End If
    End Function
  End Class

#Region "Member Variables"

  ''' <summary>
  ''' An entry with a participant ID is also expected under that ID in _idLookup, and an entry with
  ''' a device under that device in _deviceLookup. Load, Update and the device methods maintain
  ''' these links.
  ''' </summary>
  Protected _gradeEntries As New List(Of TTGradeEntry) ' this is the list of participates who attended the session. It is the list of student/score pairs
  Protected Friend _idLookup As New SortedList(Of String, TTGradeEntry)
  Protected Friend _deviceLookup As New SortedList(Of String, TTGradeEntry)

  ''' <summary>
  ''' The number of instructor seats to hand out, set by AllocateInstructorSeats and used by
  ''' UnallocateSeat to pick which entry inherits a freed seat.
  ''' </summary>
  Private _instructorSeatCount As Integer = 0 ' used to track how many seats we've allocated
  ''' <summary>
  ''' Stays Nothing until AllocateInstructorSeats builds it in ranked order.
  ''' </summary>
  Private instructorSeatList As List(Of LicenseSeat)


#End Region 'Member Variables


End Class
