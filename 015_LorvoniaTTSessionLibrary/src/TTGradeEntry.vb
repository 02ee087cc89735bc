Option Strict On

Imports System.Xml

''' <summary>
''' One participant's grade within a session. Every change that matters to display or upload raises
''' the shared GradeChanged event, and most also mark the parent dirty.
''' </summary>
Public Class TTGradeEntry

#Region "Events"
    ''' <summary>
    ''' This event is Shared, so it fires for entries of every session. Handlers must filter on
    ''' sessionId.
    ''' </summary>
    Public Shared Event GradeChanged(sessionId As Guid, gradeEntry As TTGradeEntry)
#End Region

#Region "Fields"
    Friend _parent As TTSessionMetaData = Nothing
    Friend _participantID As String = String.Empty
    Friend _calculatedScore As Double = 0
    Friend _overriden As Boolean = False
    Friend _overridenScore As Double = 0
    Friend _responseCount As Double = 0
    Friend _participation As Double = 0
    Friend _participationOverriden As Boolean = False
    Friend _assignedDevice As String = String.Empty
    Friend _uploadedScore As Double?
    Private _isParticipantLicensed As Boolean = False
    Private _isInstructorLicensed As Boolean = False
#End Region

#Region "Properties"

#Region "AssignedDevice"
    ''' <summary>
    ''' Get or set the assigned device for a participant
    ''' </summary>
    Public Property AssignedDevice As String
        Get
            Return _assignedDevice
        End Get
        Set(value As String)
            ' Nothing is stored as empty, so later comparisons and lookup keys only ever see empty
            ' strings.
            If value Is Nothing Then
                value = String.Empty
            End If

            ' Assigning the current device is a no-op, so nothing is marked dirty.
            If value <> _assignedDevice Then

                ' Drop the old device key first, so the lookup does not keep pointing at this
                ' entry for a device it no longer holds.
                If _parent._deviceLookup.ContainsKey(_assignedDevice) Then
                    _parent._deviceLookup.Remove(_assignedDevice)
                End If

                _assignedDevice = value

                ' An empty device is never added as a lookup key.
                If _assignedDevice <> String.Empty Then
                    If Not _parent._deviceLookup.ContainsKey(_assignedDevice) Then
                        _parent._deviceLookup.Add(_assignedDevice, Me)
                    Else
                        ' If the device is already keyed, the lookup is repointed to this entry.
                        ' The other entry's own _assignedDevice is cleared.
                        _parent._deviceLookup(_assignedDevice)._assignedDevice = String.Empty
                        _parent._deviceLookup(_assignedDevice) = Me
                        value = String.Empty
                    End If
                End If

                _parent.MakeDirty()
            End If
        End Set
    End Property
#End Region

#Region "HasScore"
    ''' <summary>
    ''' Returns true if the student has a grade due to participation or earning points.
    ''' </summary>
    Public ReadOnly Property HasScore As Boolean
        Get
            If String.IsNullOrEmpty(Me.AssignedDevice) AndAlso Not _overriden AndAlso Not _participationOverriden Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
#End Region

#Region "ParticipantID"
    ''' <summary>
    ''' Gets or sets the participant id.
    ''' </summary>
    Public Property ParticipantID() As String
        Get
            Return _participantID
        End Get
        Set(ByVal value As String)
            ' _idLookup is updated before MakeDirty and the event, so handlers see the lookup
            ' already keyed by the new id. Empty ids are never keyed.
            If _participantID <> value Then
                If _participantID <> String.Empty Then _parent._idLookup.Remove(_participantID)
                _participantID = value
                If _participantID <> String.Empty Then _parent._idLookup.Add(_participantID, Me)
                _parent.MakeDirty()
                RaiseEvent GradeChanged(Me.Parent.RepositoryGUID, Me)
            End If
        End Set
    End Property
#End Region

#Region "DeviceFirstName"

    Private _DeviceFirstName As String = ""
    Public Property DeviceFirstName() As String
        Get
            Return _DeviceFirstName
        End Get
        Set(value As String)
            _DeviceFirstName = value
        End Set
    End Property

#End Region

#Region "DeviceLastName"

    Private _DeviceLastName As String = ""
    Public Property DeviceLastName() As String
        Get
            Return _DeviceLastName
        End Get
        Set(value As String)
            _DeviceLastName = value
        End Set
    End Property

#End Region

#Region "DeviceUserId"

    Private _DeviceUserId As String = ""
    Public Property DeviceUserId() As String
        Get
            Return _DeviceUserId
        End Get
        Set(value As String)
            _DeviceUserId = value
        End Set
    End Property

#End Region

#Region "DeviceEmail"

    Private _DeviceEmail As String = ""
    Public Property DeviceEmail() As String
        Get
            Return _DeviceEmail
        End Get
        Set(value As String)
            _DeviceEmail = value
        End Set
    End Property

#End Region


#End Region

#Region "IsLicensed"
    ''' <summary>
    ''' Returns true if the participant is licensed in this session or has no participant id.
    ''' </summary>
    Public ReadOnly Property DoShowGrade As Boolean
        Get
            ' Entries without a participant id are always shown, whatever their licensing.
            Return (IsLicensedInSession OrElse String.IsNullOrEmpty(_participantID))
        End Get
    End Property
#End Region

#Region "Access and Instructor License"
    ''' <summary>
    ''' Returns true if the participant is licensed in this session or an instructor license is used for them.
    ''' </summary>
    Public ReadOnly Property IsLicensedInSession As Boolean
        Get
            Return Me._isParticipantLicensed OrElse Me._isInstructorLicensed
        End Get
    End Property

    ''' <summary>
    ''' Unlike UseInstructorLicense, this neither marks the parent dirty nor raises GradeChanged.
    ''' </summary>
    Public Sub SetParticipantLicense(value As Boolean)
        Me._isParticipantLicensed = value
    End Sub

    Public Property UseInstructorLicense As Boolean
        Get
            Return Me._isInstructorLicensed
        End Get
        Friend Set(value As Boolean)
            If value <> Me._isInstructorLicensed Then
                Me._isInstructorLicensed = value
                RaiseEvent GradeChanged(Me.Parent.RepositoryGUID, Me)
            End If
        End Set
    End Property
#End Region

#Region "ResponseCount"
    ''' <summary>
    ''' Gets the response count.
    ''' </summary>
    Public ReadOnly Property ResponseCount() As Integer
        Get
            ' Held as a Double so the participation ratio divides without integer truncation. CInt
            ' rounds half to even.
            Return CInt(_responseCount)
        End Get
    End Property
#End Region

#Region "IsOverriden"
    ''' <summary>
    ''' Returns if the score for this participant is manually overriden.
    ''' </summary>
    Public ReadOnly Property IsOverriden() As Boolean
        Get
            Return _overriden
        End Get
    End Property

    Public ReadOnly Property IsParticipationOverriden() As Boolean
        Get
            Return _participationOverriden
        End Get
    End Property
#End Region

#Region "Overriding Participation Points"
    ''' <summary>
    ''' Clears any override on participation points for this grade entry.
    ''' </summary>
    Public Sub UnsetOverrideParticipationPoints()
        _participationOverriden = False
        _parent.MakeDirty()
        RaiseEvent GradeChanged(Me.Parent.RepositoryGUID, Me)
    End Sub

    ''' <summary>
    ''' Override the participation points for this grade entry.
    ''' </summary>
    ''' <param name="dValue">A positive or negative number that represents the new participation points for this grade entry</param>
    ''' <remarks>Participation points are added or subtracted to from the calculated score</remarks>
    Public Sub OverrideParticipationPoints(dValue As Double)
        ' The flag is set even when the value is 0, so a 0 override still hides the calculated
        ' points. Values are clamped to plus or minus 2,500,000.
        _participationOverriden = True
        If dValue > 2500000 Then
            dValue = 2500000
        ElseIf dValue < -2500000 Then
            dValue = -2500000
        End If
        _participation = dValue
        _parent.MakeDirty()
        RaiseEvent GradeChanged(Me.Parent.RepositoryGUID, Me)
    End Sub

#End Region

#Region "Uploaded Score"
    ''' <summary>
    ''' Gets or Sets the latest score that was last reported to a grading system device
    ''' </summary>
    Public Property UploadedScore() As Double?
        Get
            Return _uploadedScore
        End Get
        Set(ByVal value As Double?)
            ' This raises GradeChanged but does not mark the parent dirty.
            _uploadedScore = value
            RaiseEvent GradeChanged(Me.Parent.RepositoryGUID, Me)
        End Set
    End Property

    ''' <summary>
    ''' Returns true if the uploaded score either has never been uploaded or is outdated compared to the current score and participation level.
    ''' </summary>
    Public ReadOnly Property NeedsUploaded As Boolean
        Get

            ' Until the session has uploaded once, nothing is flagged. Entries without a
            ' participant id are never flagged.
            If _parent.LastUpload Is Nothing Then
                Return False
            ElseIf String.IsNullOrEmpty(_participantID) Then
                Return False
            Else
                ' An entry with a score needs uploading if it was never uploaded or the upload
                ' differs exactly from Total. For example, uploaded 8 while Score 7 plus
                ' participation 2 gives 9, so this returns true.
                Return CBool(If(HasScore, If(_uploadedScore IsNot Nothing, _uploadedScore <> Total, True), False))
            End If

        End Get
    End Property

#End Region

    Friend Sub RaiseGradeChangedEvent()
        RaiseEvent GradeChanged(Me.Parent.RepositoryGUID, Me)
    End Sub

#Region "Calculated Scores"
    ''' <summary>
    ''' Calculates participation points for participant based on response count and participation threshold.
    ''' </summary>
    Public ReadOnly Property CalculatedParticipationPoints() As Double
        Get
            ' Nothing in a Double property yields 0, so entries without an id earn no calculated
            ' points.
            If _participantID Is Nothing OrElse _participantID = String.Empty Then Return Nothing

            ' Only award participation points if the participation threshold Is met.
            If _parent.ParticipationThreshold <= (_responseCount / _parent.QuestionCount) Then Return _parent.ParticipationPoints

            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The participation points, using the override if one is set.
    ''' </summary>
    Public ReadOnly Property ParticipationPoints() As Double
        Get
            ' An override wins even for an entry with no participant id.
            If _participationOverriden Then Return _participation

            Return CalculatedParticipationPoints
        End Get
    End Property

    ''' <summary>
    ''' Gets the score for this participant.
    ''' </summary>
    Public ReadOnly Property Score() As Double
        Get
            ' An override replaces the calculated score rather than adding to it.
            If _overriden Then Return _overridenScore

            Return CalculatedScore
        End Get
    End Property

    Public ReadOnly Property CalculatedScore() As Double
        Get
            Return _calculatedScore
        End Get
    End Property

    Public Sub UnsetPointOverride()
        ' The event fires only when an override was actually removed.
        If _overriden Then
            _overriden = False
            _parent.MakeDirty()
            RaiseEvent GradeChanged(Me.Parent.RepositoryGUID, Me)
        End If
    End Sub

    Public Sub SetPointOverride(dPoints As Double)
        ' The same clamp as participation: 3,000,000 is stored as 2,500,000.
        If dPoints > 2500000 Then
            dPoints = 2500000
        ElseIf dPoints < -2500000 Then
            dPoints = -2500000
        End If

        _overriden = True
        _overridenScore = dPoints
        _parent.MakeDirty()
        RaiseEvent GradeChanged(Me.Parent.RepositoryGUID, Me)
    End Sub
#End Region

#Region "Total"
    ''' <summary>
    ''' Returns the sum of participation points assigned and any overridden score.
    ''' </summary>
    Public ReadOnly Property Total() As Double
        Get
            ' For example, an overridden score of 7 plus 2 participation points gives 9.
            Return Score + ParticipationPoints
        End Get
    End Property
#End Region

#Region "Parent"
    Public ReadOnly Property Parent() As TTSessionMetaData
        Get
            Return _parent
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The parent is required, because the setters and MakeDirty calls dereference it.
    ''' </summary>
    Public Sub New(oSessionMetaData As TTSessionMetaData)
        _parent = oSessionMetaData
    End Sub

#Region "Load"
    ''' <summary>
    ''' Goes through AssignedDevice so the device lookup stays in step. Participant id and overrides
    ''' are not touched.
    ''' </summary>
    Public Sub Load(oPart As TTParticipant)
        If oPart.AssignedDeviceID <> String.Empty Then
            Me.AssignedDevice = oPart.AssignedDeviceID
            _responseCount = oPart.ResponseCount()
            _calculatedScore = oPart.CalculatedPoints()

            ' With no responder, the previous device name fields are kept.
            If oPart._responder IsNot Nothing Then
                _DeviceFirstName = oPart._responder.FirstName
                _DeviceLastName = oPart._responder.LastName
                _DeviceUserId = oPart._responder.UserID
                _DeviceEmail = oPart._responder.Email
            End If
        Else
            ' With no device, counts and scores reset, but device name fields keep their old
            ' values.
            Me.AssignedDevice = String.Empty
            _responseCount = 0
            _calculatedScore = 0
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Device-dependent nodes are written only when a device is assigned. Load reads these same
    ''' element names back.
    ''' </summary>
    Friend Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("gradeentry")

        WriteAttribute(xWriter, "participantid", _participantID)
        ConditionalNode(xWriter, "assigneddevice", _assignedDevice)

        If _assignedDevice IsNot Nothing AndAlso _assignedDevice <> String.Empty Then
            SimpleNode(xWriter, "calculatedscore", CStr(_calculatedScore))
        End If

        If _overriden Then SimpleNode(xWriter, "overriddenscore", CStr(_overridenScore))
        If _participationOverriden Then SimpleNode(xWriter, "attendancepoints", CStr(_participation))
        ' A missing node means never uploaded, and Load leaves the value as Nothing.
        If _uploadedScore IsNot Nothing Then SimpleNode(xWriter, "uploadedscore", CStr(_uploadedScore.Value))

        'Save device value
        If _assignedDevice IsNot Nothing AndAlso _assignedDevice <> String.Empty Then
            SimpleNode(xWriter, "responsecount", CStr(_responseCount))
            ConditionalNode(xWriter, "deviceuserid", _DeviceUserId)
            ConditionalNode(xWriter, "devicefirstname", _DeviceFirstName)
            ConditionalNode(xWriter, "devicelastname", _DeviceLastName)
            ConditionalNode(xWriter, "deviceemail", _DeviceEmail)
        End If

        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Expects the reader on a gradeentry start element and leaves it past the matching end
    ''' element.
    ''' </summary>
    Public Sub Load(srData As XmlReader)
        ' GetAttribute returns Nothing when the attribute is absent, and the IsNullOrEmpty checks
        ' elsewhere accept that.
        _participantID = srData.GetAttribute("participantid")

        ' An empty element carries no children to read. It is skipped after its participantid
        ' attribute is read.
        If srData.IsEmptyElement Then
            srData.Read()
            Exit Sub
        End If

        srData.Read()

        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "gradeentry"
            Select Case srData.Name
                Case "assigneddevice"
                    ' Assigned directly, bypassing the device lookup and MakeDirty.
                    _assignedDevice = ReadXMLString(srData)
                Case "calculatedscore"
                    _calculatedScore = ReadXMLDouble(srData)
                Case "overriddenscore"
                    ' The presence of the node alone marks the score as overridden.
                    _overriden = True
                    _overridenScore = ReadXMLDouble(srData)
                Case "uploadedscore"
                    _uploadedScore = ReadXMLDouble(srData)
                Case "responsecount"
                    _responseCount = ReadXMLInteger(srData)
                Case "attendancepoints"
                    _participationOverriden = True
                    _participation = ReadXMLDouble(srData)
                Case "devicefirstname"
                    _DeviceFirstName = ReadXMLString(srData)
                Case "devicelastname"
                    _DeviceLastName = ReadXMLString(srData)
                Case "deviceuserid"
                    _DeviceUserId = ReadXMLString(srData)
                Case "deviceemail"
                    _DeviceEmail = ReadXMLString(srData)
                Case Else
                    DestroyUnknownNode(srData)
            End Select

            EatWhiteSpace(srData)
        End While

        srData.Read()
    End Sub
End Class
