Imports System.Xml

''' <summary>
''' This class represents an attendance recording event.  The class can be used to perform
''' a small "poll" to simply the determine whether or not the participants are in attendance for a session.
''' </summary>
Public Class TTAttendance

    'The TTSession which owns the attendance.
    Private _parent As TTSession

    'The ID of the poll.
    Private _Id As String

    ''' <summary>
    '''  Retrieves the ID of the poll.
    ''' </summary>
    ''' <value>The ID of the poll.</value>
    ''' <remarks>This value is constant for the life of the object.  Starting a new session will generate a new poll ID.</remarks>
    Public ReadOnly Property Id As String
        Get
            ' Fixed when the object is constructed and never reassigned here; Load does not read
            ' it back, so a loaded poll gets a fresh ID.
            Return _Id
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the name of the attendance poll.
    ''' </summary>
    ''' <remarks>This value is an editable (owned by the object) value.</remarks>
    Public Name As String

    ''' <summary>
    ''' Gets or sets the time at which the attendance was started.
    ''' </summary>
    ''' <remarks>This value is an editable (owned by the object) value.</remarks>
    Public StartTime As Date = Now

    ''' <summary>
    ''' Gets or sets the time at which the attendance was ended.
    ''' </summary>
    ''' <remarks>This value is an editable (owned by the object) value.</remarks>
    Public EndTime As Date = Now

    ''' <summary>
    ''' Initializes the Attendance poll.
    ''' </summary>
    ''' <param name="session">The TTSession which the attendance will be performed over.</param>
    Friend Sub New(session As TTSession)
        ' The parent session owns the list of polls; every later step reads and changes
        ' _parent._attendance.
        _parent = session
        _Id = PublicMethods.ShowGUID(Guid.NewGuid())
        ' The default name is numbered one past the number of polls the session held when this
        ' constructor ran.
        Name = DisplayString(My.Resources.Localization.AttendanceName, CStr(session._attendance.Count + 1))

    End Sub

    ''' <summary>
    ''' Cancels the attendance recording.
    ''' </summary>
    ''' <remarks>Any attendance entries will be lost.</remarks>
    Public Sub Cancel()
        ' Clears this poll's mark on every responder before the poll leaves the session, so that
        ' no responder keeps a mark for a poll that is no longer listed.
        For Each oResponder As TTResponder In _parent.Responders
            'Trying to recover from a bad position, these polls should have been removed
            oResponder.Attended(Me) = False
        Next

        _parent._attendance.Remove(Me)

        ' After the Remove, Count + 1 is the number of polls the session had while this one was
        ' still in the list. No name is passed because nothing was recorded.
        _parent.AddEvent(New TTEvents.AttendanceCloseEvent(_parent._attendance.Count + 1, Nothing))
    End Sub

    ''' <summary>
    ''' Stops the recording of attendance, saving the result if any participants responded.
    ''' </summary>
    ''' <returns><c>true</c> if there participants attended, <c>false</c> otherwise.  If there were no participants, the poll is canceled.</returns>
    Public Function ClosePolling() As Boolean
        ' The upper bound is evaluated once, when the loop starts. Setting i to ParticipantCount
        ' makes the following Next step past that bound, so the loop stops at the first
        ' participant who attended.
        For i As Integer = 0 To _parent.ParticipantCount - 1
            If _parent.Participants(i)(Me) Then
                ClosePolling = True 'This poll has been used
                i = _parent.ParticipantCount 'Jump out of the loop 
            End If
        Next
        ' ClosePolling starts as False, so a poll with no attendees, or a session with no
        ' participants, falls into this branch and is removed, the same as Cancel.
        If Not ClosePolling Then 'This poll is no longer required
            _parent._attendance.Remove(Me)
            _parent.AddEvent(New TTEvents.AttendanceCloseEvent(_parent._attendance.Count + 1, Nothing))
        Else
            EndTime = Now
            ' The poll stays in the list here, so Count already includes it and no + 1 is needed.
            ' The name is sent only when attendance was kept.
            _parent.AddEvent(New TTEvents.AttendanceCloseEvent(_parent._attendance.Count, Name))
            ' Only a kept poll marks the session as changed. The removal branch above leaves the
            ' dirty flag alone.
            _parent.MakeDirty()
        End If
    End Function

    ''' <summary>
    ''' Returns the TTParticipants that attended within this poll.
    ''' </summary>
    ''' <value> A List (Of TTParticipant) who attended this session.</value>
    Public ReadOnly Property Attendees As List(Of TTParticipant)
        Get
            Dim lstAttendees As New List(Of TTParticipant)
            ' Goes through the responders rather than the participants. A device marked as
            ' attended but not assigned to any participant is left out.
            For Each oResponder As TTResponder In _parent._responders.Values
                If oResponder.Attended(Me) AndAlso oResponder.Participant IsNot Nothing Then lstAttendees.Add(oResponder.Participant)
            Next
            Return lstAttendees
        End Get
    End Property

    ''' <summary>
    ''' Returns the absent participants as a list of TTParticipants.
    ''' </summary>
    ''' <value>A List (Of TTParticipant) of the students who did not attend.</value>
    ''' <remarks>This property includes participants that attended a prior poll</remarks>
    Public ReadOnly Property Absentees As List(Of TTParticipant)
        Get
            Dim lstAbsentees As New List(Of TTParticipant)
            ' Any participant not marked for this poll is listed, including one with no device.
            For Each oParticipant As TTParticipant In _parent.Participants
                If Not oParticipant(Me) Then lstAbsentees.Add(oParticipant)
            Next
            Return lstAbsentees
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets whether the specified device attended.
    ''' </summary>
    ''' <param name="deviceId">The deviceId in question.</param>
    ''' <returns><c>true</c> if this poll is active and the specified deviceId has attended.</returns>
    ''' <remarks>Can be used to set a value which has no effect (attempting to "attend" a non-participant, or "un-attending" a currently attended participant).
    ''' A poll must be the latest active poll to be successfully changed.</remarks>
    ''' <example>DirectCast(oSession.Attendance.First,Attendance)("1234") = True 'The device ID "1234" is considered attended</example>
    Default Public Property DidAttend(deviceId As String) As Boolean
        Get
            ' A device ID that the session does not resolve reads as not attended.
            Dim Dev As TTResponder = _parent.Responder(deviceId)
            If Dev IsNot Nothing Then
                Return Dev.Attended(Me)
            End If
            Return False
        End Get
        Set(value As Boolean)
            Dim Dev As TTResponder = _parent.Responder(deviceId)
            If Dev IsNot Nothing Then Dev.Attended(Me) = True
        End Set
    End Property

    ''' <summary>
    ''' Saves the Attendance to an XML file.
    ''' </summary>
    ''' <param name="xWriter">The XmlWriter which represents the XML file to write the data to.</param>
    Friend Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("attendancepoll")

        SimpleNode(xWriter, "name", Name)
        SimpleNode(xWriter, "starttime", WriteXMLDate(StartTime))
        SimpleNode(xWriter, "endtime", WriteXMLDate(EndTime))
        ' Only attendees are written, so absence is stored implicitly and devices without a
        ' participant are not saved.
        Dim lstAttendees As List(Of TTParticipant) = Attendees
        xWriter.WriteStartElement("responders")
        For Each oParticipant As TTParticipant In lstAttendees
            xWriter.WriteStartElement("responder")
            SimpleNode(xWriter, "deviceid", oParticipant.AssignedDeviceID)
            ' Load reads this value back with ReadXMLInteger, so it has to stay integer text.
            SimpleNode(xWriter, "elapsed", CStr(oParticipant.Responder(Me)))
            xWriter.WriteEndElement()
        Next
        xWriter.WriteEndElement()
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    '''  Loads the data for an Attendance poll from an XML file.
    ''' </summary>
    ''' <param name="srData">The XmlReader from which to read the data.</param>
    Friend Sub Load(ByVal srData As XmlReader)
        Dim oResponder As TTResponder = Nothing
        Dim lnTime As Long
        ' Expects the reader to be on the attendancepoll start element. This Read moves it to the
        ' first child.
        srData.Read()
        EatWhiteSpace(srData)
        While Not (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "attendancepoll")
            Select Case srData.Name
                Case "responders"
                    If Not srData.IsEmptyElement Then
                        srData.Read()
                        EatWhiteSpace(srData)
                        While Not (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "responders")
                            Select Case srData.Name
                                Case "responder"
                                    ' The "responder" case is reached on both the start and the
                                    ' end tag. The values are applied only at the end tag, so
                                    ' deviceid and elapsed may appear in either order. On the
                                    ' start tag, the values left over from the previous entry are
                                    ' reset.
                                    If srData.NodeType = XmlNodeType.EndElement AndAlso oResponder IsNot Nothing Then
                                        oResponder(_Id) = lnTime
                                    Else
                                        oResponder = Nothing
                                        lnTime = 0
                                    End If
                                    srData.Read()
                                Case "deviceid"
                                    ' If the device ID does not resolve to a responder, oResponder
                                    ' stays Nothing and the entry is dropped at its end tag.
                                    oResponder = _parent.Responder(ReadXMLString(srData))
                                Case "elapsed"
                                    lnTime = ReadXMLInteger(srData)
                                Case Else
                                    'An unknown node.
                                    DestroyUnknownNode(srData)
                            End Select
                            EatWhiteSpace(srData)
                        End While
                    End If
                    ' Consumes either the empty responders element or its end tag.
                    srData.Read()
                Case "name"
                    Name = ReadXMLString(srData)
                Case "starttime"
                    StartTime = ReadXMLDate(srData)
                Case "endtime"
                    EndTime = ReadXMLDate(srData)
                Case Else
                    'An unknown node.
                    DestroyUnknownNode(srData)
            End Select
            EatWhiteSpace(srData)
        End While
        ' Consumes the attendancepoll end tag, so the caller continues on the next sibling.
        srData.Read()
    End Sub

End Class
