' Collects a rating from each device as a single digit from 1 to 5 that can change at any time.
' Each change is stored against the period in which it arrived, counted from StartTime in steps of
' PeriodLength milliseconds. AddResponse turns timestamps into period numbers and appends changes
' to one M2MResponse per device. GetM2MResults then averages, for each period, the values held by
' all devices into the Results list. Named tags mark single periods. Save writes periods as
' elapsed milliseconds and Load divides them back, so the stored period length has to be applied
' before tags and response history are read.
Imports System.Xml

Public Class M2MQuestion
    Inherits TTQuestion

    ''' <summary>
    ''' A named marker on one period. Period is a period index, not milliseconds; Save and LoadTags
    ''' convert it.
    ''' </summary>
    Public Class M2MTag
        Public Name As String = String.Empty
        Public Period As Integer = 0
        Public Description As String = String.Empty
        Friend Sub New(ByVal sName As String, ByVal iPeriod As Integer)
            Name = sName
            Period = iPeriod
        End Sub
    End Class

    ''' <summary>
    ''' Only these single characters are accepted. CInt later turns each into the value 1 to 5 that
    ''' gets averaged.
    ''' </summary>
    Private Const M2M_VALID_RESPONSES As String = "12345"
    Public PeriodCount As Integer = 36000
    ''' <summary>
    ''' Per-period averages, where the list index is the period number. RunningResults and
    ''' CalcResults only append missing periods to it.
    ''' </summary>
    Public Results As List(Of Double) = New List(Of Double)
    Private _periodLength As Integer = 1000
    Private _loaded As Boolean = False
    Private _tags As List(Of M2MTag) = New List(Of M2MTag)

    ''' <summary>
    ''' Negative periods and empty names are ignored, and names are cut to 200 characters. Duplicate
    ''' names are allowed, and FindTag and RemoveTag act only on the first match.
    ''' </summary>
    Public Sub AddTag(ByVal sName As String, ByVal iPeriod As Integer)
        If iPeriod < 0 Then Exit Sub
        If sName Is Nothing OrElse sName = String.Empty Then Exit Sub
        If sName.Length > 200 Then sName = sName.Substring(0, 200)
        _tags.Add(New M2MTag(sName, iPeriod))
    End Sub

    Public Sub RemoveTag(ByVal sName As String)
        For Index As Integer = 0 To _tags.Count - 1
            ' StrComp with CompareMethod.Text matches names case-insensitively, so "Intro" also
            ' removes a tag named "intro".
            If StrComp(_tags.Item(Index).Name, sName, CompareMethod.Text) = 0 Then
                _tags.RemoveAt(Index)
                Return
            End If
        Next
    End Sub

    Public ReadOnly Property Tags As IEnumerable(Of M2MTag)
        Get
            Return _tags
        End Get
    End Property

    Public Function FindTag(ByVal sName As String) As M2MTag
        For Index As Integer = 0 To _tags.Count - 1
            If StrComp(_tags.Item(Index).Name, sName, CompareMethod.Text) = 0 Then
                Return _tags.Item(Index)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first tag at exactly this period index, or Nothing.
    ''' </summary>
    Public Function FindTag(ByVal iPeriod As Integer) As M2MTag
        For Index As Integer = 0 To _tags.Count - 1
            If _tags.Item(Index).Period = iPeriod Then
                Return _tags.Item(Index)
            End If
        Next
        Return Nothing
    End Function

    Public Sub New(ByVal oParent As TTSession)
        MyBase.New(oParent)
    End Sub

    Property IsLegacy As Boolean = False
    Property LegacyData As String = String.Empty

    Public Property PeriodLength As Integer
        Get
            Return _periodLength
        End Get
        Set(value As Integer)
            'ignore if there are responses or value is less than 1 second or more than 1 minute
            If _responses.Count > 0 Then Return
            If value < 1000 Then Return
            If value > 60000 Then Return
            ' Accepted values fall in 1000 to 60000 ms and raise NotifyPropertyChanged. Rejected
            ' values are dropped silently. Responses already stored keep the periods computed with
            ' the old length.
            _periodLength = value
            NotifyPropertyChanged("PeriodLength")
        End Set
    End Property
    Public Overrides ReadOnly Property TPQuestionType As TTQuestionType
        Get
            ' Loading an m2mdata node sets IsLegacy, which switches the reported type to M2MLegacy
            ' while BaseQuestionType stays M2M.
            If _IsLegacy Then Return TTQuestionType.M2MLegacy
            Return TTQuestionType.M2M
        End Get
    End Property

    Public Overrides ReadOnly Property BaseQuestionType As TTQuestionType
        Get
            Return TTQuestionType.M2M
        End Get
    End Property

    Public Overrides Function GetResults(oList As ICollection(Of TTParticipant)) As TTResults
        Return Nothing
    End Function

    Public Overrides Function GetResults() As TTResults
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the list as it is if _loaded is set. Otherwise a finished question (EndTime after
    ''' StartTime) is filled up to EndTime, and a running one up to the current time. The same
    ''' Results instance is always returned, and later calls extend it.
    ''' </summary>
    Public Function GetM2MResults() As List(Of Double)
        If _loaded Then Return Results
        If EndTime > StartTime Then
            CalcResults()
            Return Results
        End If
        RunningResults()
        Return Results
    End Function

    Friend Overrides Function InternalScore(response As TTResponse) As Double
        Return 0
    End Function

    Public ReadOnly Property HighestPeriod As Integer
        Get
            ' Index of the period the clock is in now. For example, 7350 ms after StartTime with
            ' PeriodLength 1000 gives 7.
            Return CInt((Now - StartTime).TotalMilliseconds \ PeriodLength)
        End Get
    End Property

    Public Overrides Function AddResponse(deviceID As String, response As String, timeStamp As Date) As TTResponse
        Dim oResponse As M2MResponse, lPeriod As Integer

        Asked = True
        deviceID = PublicMethods.LTrimZeros(deviceID)

        ' Anything other than one character from M2M_VALID_RESPONSES is rejected with Nothing, so
        ' the CInt calls below always get a digit.
        If response Is Nothing OrElse response.Length = 0 OrElse response.Length > 1 OrElse Not M2M_VALID_RESPONSES.Contains(CStr(response.Chars(0))) Then
            Return Nothing
        End If
        ' Period index from the timestamp. For example, 2500 ms after StartTime with PeriodLength
        ' 1000 gives period 2.
        lPeriod = CInt((timeStamp - StartTime).TotalMilliseconds \ PeriodLength)
        ' For a device that already answered, the new value is appended as a change at this
        ' period. Response and Time hold only the latest value.
        If _responses.ContainsKey(deviceID) Then
            oResponse = CType(_responses.Item(deviceID), M2MResponse)
            oResponse.AddChange(CInt(response), lPeriod)
            oResponse.Response = response
            oResponse.Time = timeStamp
            Return oResponse
        End If
        If Not Parent._responders.ContainsKey(deviceID) Then AddResponder(deviceID)
        oResponse = New M2MResponse()
        oResponse.Responder = AddResponder(deviceID)
        oResponse.Question = Me
        oResponse.AddChange(CInt(response), lPeriod)
        oResponse.Response = response
        ' Filed under this question's Key on the responder and under the device ID here, the same
        ' way the other question types do it.
        oResponse.Responder._responses.Add(Key, oResponse)
        oResponse.Time = timeStamp
        _responses.Add(deviceID, oResponse)
        Return oResponse
    End Function

    ''' <summary>
    ''' Default property that finds a device's M2MResponse after the same LTrimZeros normalization
    ''' AddResponse uses, or returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property M2MResponses(deviceID As String) As M2MResponse
        Get
            deviceID = PublicMethods.LTrimZeros(deviceID)
            If _responses.ContainsKey(deviceID) Then
                Return CType(_responses.Item(deviceID), M2MResponse)
            End If
            Return Nothing
        End Get
    End Property

#Region "Results Processing"
    ''' <summary>
    ''' Appends one average per elapsed period until Results reaches the current period count.
    ''' Entries already present are not recalculated. Each entry is the sum of every response's
    ''' ValueAtPeriod divided by the number of responses, rounded to two places away from zero. For
    ''' example, values 4, 4 and 5 give 13/3 = 4.33. With no responses the entry is 3.
    ''' </summary>
    Private Sub RunningResults()
        Dim lCount As Integer
        While Results.Count < (Now - StartTime).TotalMilliseconds \ PeriodLength
            lCount = 0
            For Each oResponse As M2MResponse In _responses.Values
                lCount += oResponse.ValueAtPeriod(Results.Count)
            Next
            If _responses.Count > 0 Then
                Results.Add(Math.Round(CDbl(lCount) / CDbl(_responses.Count), 2, MidpointRounding.AwayFromZero))
            Else
                Results.Add(3)
            End If
        End While

    End Sub

    ''' <summary>
    ''' Uses the same averaging as RunningResults but is bounded by EndTime. For example, 12000 ms
    ''' between StartTime and EndTime with PeriodLength 1000 yields 12 entries, for periods 0 to 11.
    ''' </summary>
    Private Sub CalcResults()
        Dim lCount As Integer
        While Results.Count < (EndTime - StartTime).TotalMilliseconds \ PeriodLength
            lCount = 0
            For Each oResponse As M2MResponse In _responses.Values
                lCount += oResponse.ValueAtPeriod(Results.Count)
            Next
            If _responses.Count > 0 Then
                Results.Add(Math.Round(CDbl(lCount) / CDbl(_responses.Count), 2, MidpointRounding.AwayFromZero))
            Else
                Results.Add(3)
            End If
        End While
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds responses by replaying each saved change through AddResponse, turning the stored
    ''' elapsed milliseconds back into a timestamp relative to StartTime. For example, a change at
    ''' period 5 with PeriodLength 1000 is saved as 5000 and replayed at StartTime plus 5000 ms,
    ''' which AddResponse maps back to period 5.
    ''' </summary>
    Protected Overridable Sub LoadM2MHistory(srData As System.Xml.XmlReader)
        Dim sResponse As String = Nothing
        Dim dTime As Date = Nothing
        Dim responseUserId As String = String.Empty

        srData.Read()
        EatWhiteSpace(srData)
        ' Values carry over between nodes. The start and end of each entry reset the device ID, so
        ' a change is not credited to the previous device.
        Do Until srData.NodeType = Xml.XmlNodeType.EndElement AndAlso srData.Name = "responsehistory"
            Select Case srData.Name
                Case "entry"
                    If srData.NodeType = Xml.XmlNodeType.EndElement Then
                        responseUserId = Nothing
                    ElseIf srData.NodeType = Xml.XmlNodeType.Element Then
                        responseUserId = Nothing
                    End If
                    srData.Read()
                Case "responses"
                    If srData.NodeType = Xml.XmlNodeType.EndElement Then
                        ' A Nothing sResponse at this point is rejected by AddResponse's own
                        ' check, so no empty change is recorded.
                        If responseUserId IsNot Nothing Then AddResponse(responseUserId, sResponse, dTime)
                        dTime = Nothing
                        sResponse = Nothing
                    End If
                    srData.Read()
                Case "deviceid"
                    responseUserId = XMLUnEscape(ReadXMLString(srData))
                Case "elapsed"
                    dTime = StartTime.AddMilliseconds(ReadXMLInteger(srData))
                Case "response"
                    If srData.NodeType = Xml.XmlNodeType.EndElement Then
                        'we've reached the end of an element
                        If responseUserId IsNot Nothing Then AddResponse(responseUserId, sResponse, dTime)
                        ' Clearing after each change stops the next change from reusing these
                        ' values if its own elapsed or responsestring node is missing.
                        dTime = Nothing
                        sResponse = Nothing
                    End If
                    srData.Read()
                Case "responsestring"
                    sResponse = XMLUnEscape(ReadXMLString(srData))
                Case Else
                    ' Unrecognised nodes are skipped so that they don't stop the load.
                    DestroyUnknownNode(srData)
            End Select
            EatWhiteSpace(srData)
        Loop
        srData.Read()
    End Sub
    ''' <summary>
    ''' Each tag's time is stored in milliseconds and becomes a period by integer division. For
    ''' example, 4500 with PeriodLength 1000 becomes period 4, which Save writes back as 4000. A tag
    ''' is added at its end element, and the fields reset at both tag start and end so values never
    ''' leak between tags. Tags go straight into _tags, bypassing AddTag's checks.
    ''' </summary>
    Private Sub LoadTags(srData As XmlReader)
        Dim sName As String = String.Empty
        Dim iTime As Integer = 0
        Dim sDescription As String = String.Empty

        srData.Read()
        EatWhiteSpace(srData)
        Do Until srData.NodeType = Xml.XmlNodeType.EndElement AndAlso srData.Name = "tags"
            Select Case srData.Name
                Case "tag"
                    If srData.NodeType = Xml.XmlNodeType.EndElement Then
                        Dim oTag As New M2MTag(sName, iTime \ PeriodLength)
                        oTag.Description = sDescription
                        _tags.Add(oTag)
                    End If
                    sName = String.Empty
                    iTime = 0
                    sDescription = String.Empty
                    srData.Read()
                Case "name"
                    sName = XMLUnEscape(ReadXMLString(srData))
                Case "time"
                    iTime = ReadXMLInteger(srData)
                Case "description"
                    sDescription = XMLUnEscape(ReadXMLString(srData))
                Case Else
                    DestroyUnknownNode(srData)
            End Select
            EatWhiteSpace(srData)
        Loop
        srData.Read()
    End Sub
    ''' <summary>
    ''' Handles the M2M-specific nodes and hands every other node to the base class. periodlength
    ''' goes through the property setter, so a stored value outside 1000 to 60000 leaves the current
    ''' length in place.
    ''' </summary>
    Protected Overrides Function LoadChild(srData As XmlReader) As Boolean
        Select Case srData.Name
            Case "periodlength"
                PeriodLength = ReadXMLInteger(srData)
            Case "periodcount"
                PeriodCount = ReadXMLInteger(srData)
            Case "responsehistory"
                LoadM2MHistory(srData)
            Case "m2mdata"
                LegacyData = XMLUnEscape(ReadXMLString(srData))
                IsLegacy = True
            Case "tags"
                LoadTags(srData)
            Case Else
                MyBase.LoadChild(srData)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Reads children until the closing m2m element, then steps past it.
    ''' </summary>
    Public Overrides Sub Load(srData As System.Xml.XmlReader)
        '   This should read all of the data for the object, up to and including 
        '   the object end element.  When it's done srData.Name should be the same as 
        '   it was when this was called... and srData.NodeType should be EndElement.
        srData.Read()
        Do Until srData.NodeType = Xml.XmlNodeType.EndElement AndAlso srData.Name = "m2m"
            LoadChild(srData)
            EatWhiteSpace(srData)
        Loop
        srData.Read()
    End Sub

    Public Overrides Sub Save(ByRef xWriter As System.Xml.XmlWriter, Optional bQuestionList As Boolean = False)
        xWriter.WriteStartElement("m2m")
        SaveChildren(xWriter, bQuestionList)
        If _files.Count > 0 Then SaveFiles(xWriter, _files)
        If Standards.Count > 0 Then SaveStandards(xWriter)
        ' periodlength is written before tags and response history, so Load sets it before those
        ' millisecond values are divided back into periods.
        SimpleNode(xWriter, "periodlength", CStr(PeriodLength))

        If Not bQuestionList Then
            SimpleNode(xWriter, "periodcount", CStr(PeriodCount))
        End If
        If IsLegacy Then
            SimpleNode(xWriter, "m2mdata", LegacyData)
        End If
        If _tags.Count > 0 Then
            xWriter.WriteStartElement("tags")
            For Each oTag As M2MTag In _tags
                xWriter.WriteStartElement("tag")
                SimpleNode(xWriter, "name", oTag.Name)
                ' Tags are saved as milliseconds (period × PeriodLength), the inverse of the
                ' division in LoadTags.
                SimpleNode(xWriter, "time", CStr(oTag.Period * PeriodLength))
                SimpleNode(xWriter, "description", oTag.Description)
                xWriter.WriteEndElement()
            Next oTag
            xWriter.WriteEndElement()
        End If
        If Not bQuestionList Then
            SaveM2MHistory(xWriter)
        End If
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Each device's changes are walked from _head along NextChange and written in list order, each
    ''' as elapsed milliseconds plus the digit, for LoadM2MHistory to replay.
    ''' </summary>
    Private Sub SaveM2MHistory(ByRef xWriter As Xml.XmlWriter)
        If ResponseCount > 0 Then
            xWriter.WriteStartElement("responsehistory")
            For Each oResponse As M2MResponse In _responses.Values
                xWriter.WriteStartElement("entry")

                SimpleNode(xWriter, "deviceid", oResponse.Responder.DeviceID)
                xWriter.WriteStartElement("responses")
                Dim c As M2MResponse.M2MChange = oResponse._head
                Do Until c Is Nothing
                    xWriter.WriteStartElement("response")
                    SimpleNode(xWriter, "elapsed", CStr(c.Period * _periodLength))
                    SimpleNode(xWriter, "responsestring", CStr(c.Response))
                    xWriter.WriteEndElement()
                    c = c.NextChange
                Loop
                xWriter.WriteEndElement()

                xWriter.WriteEndElement()
            Next
            xWriter.WriteEndElement()
        End If
    End Sub


End Class
