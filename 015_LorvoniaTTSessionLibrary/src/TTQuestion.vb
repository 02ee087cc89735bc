Imports System.Xml
Imports System.Web
Imports System.IO

''' <summary>
''' Subclasses supply the question type, result building, per-response scoring through
''' InternalScore, and the XML Load/Save entry points; everything else here is shared.
''' </summary>
Public MustInherit Class TTQuestion
    Implements ITTQuestion
    ''' <summary>
    ''' Shared by every instance and read once from the localization resources; BuildHTMLQuestion
    ''' falls back to it when both HTML and Text are empty.
    ''' </summary>
    Protected Shared _emptyQuestionText As String = My.Resources.Localization.EmptyQuestionText

    Public MustOverride ReadOnly Property TPQuestionType As TTQuestionType Implements ITTQuestion.TPQuestionType
    Public MustOverride ReadOnly Property BaseQuestionType As TTQuestionType
    Public MustOverride Function GetResults() As TTResults Implements ITTQuestion.GetResults
    Public MustOverride Function GetResults(oList As ICollection(Of TTParticipant)) As TTResults Implements ITTQuestion.GetResults
    Friend MustOverride Function InternalScore(response As TTResponse) As Double
    Public MustOverride Sub Load(srData As System.Xml.XmlReader)
    Public MustOverride Sub Save(ByRef xWriter As System.Xml.XmlWriter, Optional bQuestionList As Boolean = False)
    ''' <summary>
    ''' Wraps the question body in the parent's start and end markup, then runs the whole assembled
    ''' string, template markup included, through the parent's full-path processing.
    ''' </summary>
    Public Overridable Function GetQuestionHTML(Optional showCorrectAnswer As Boolean = True) As String Implements ITTQuestion.GetQuestionHTML
        Dim sb As New System.Text.StringBuilder
        Parent.BuildHTMLStart(sb)
        BuildHTMLQuestion(sb)
        Parent.BuildHTMLEnd(sb)
        Return Parent.ProcessHTMLForFullPath(sb.ToString)
    End Function
    ''' <summary>
    ''' The base presentation view is the plain question view; subclasses can override to show
    ''' something different on screen.
    ''' </summary>
    Public Overridable Function GetPresentationHTML(Optional showCorrectAnswer As Boolean = True) As String Implements ITTQuestion.GetPresentationHTML
        Return GetQuestionHTML(showCorrectAnswer)
    End Function
    ''' <summary>
    ''' Same wrapping as GetQuestionHTML, but inserts the linked narrative above the question and
    ''' finishes with the ResponseWare-specific processing instead of the full-path one.
    ''' </summary>
    Public Overridable Function GetResponseWareQuestionHTML(Optional showCorrectAnswer As Boolean = True) As String Implements ITTQuestion.GetResponseWareQuestionHTML
        Dim sb As New System.Text.StringBuilder
        Parent.BuildHTMLStart(sb)
        ' When no narrative is linked, _narrativeGUID is Guid.Empty and FindNarrative's Nothing
        ' result makes the narrative block drop out.
        Dim oNarrative As TTNarrative = Parent.FindNarrative(_narrativeGUID)
        If oNarrative IsNot Nothing Then
            oNarrative.BuildHTMLNarrative(sb)
        End If
        BuildHTMLQuestion(sb)
        Parent.BuildHTMLEnd(sb)
        Return Parent.ProcessHTMLForResponseWare(sb.ToString)
    End Function
    ''' <summary>
    ''' Content is chosen in the order HTML, then _text, then the shared empty text. For example,
    ''' with HTML empty and _text "2+2?", the output is the styled div, a styled span, "2+2?", the
    ''' closing span and the closing div. HTML content goes in without the span because it carries
    ''' its own markup.
    ''' </summary>
    Protected Sub BuildHTMLQuestion(htmlText As System.Text.StringBuilder)
        htmlText.Append("<div style='padding-bottom:14px; font-family: " & Parent.Template.QuestionFont & ";")
        htmlText.AppendLine(" font-size: " & Parent.Template.QuestionFontSize & "px;'>")
        ' In VB a Nothing string compares equal to String.Empty, so this test and the HTML <>
        ' String.Empty test below agree; that keeps the span's open and close tags balanced.
        If String.IsNullOrEmpty(HTML) Then
            htmlText.Append("<span style='font-family: " & Parent.Template.QuestionFont & ";")
            htmlText.Append(" font-size: " & Parent.Template.QuestionFontSize & "px;'>")
        End If
        If HTML <> String.Empty Then
            htmlText.Append(HTML)
        ElseIf _text <> String.Empty Then
            htmlText.Append(_text)
        Else
            htmlText.Append(_emptyQuestionText)
        End If
        If String.IsNullOrEmpty(HTML) Then htmlText.AppendLine("</span>")
        htmlText.AppendLine("</div>")
    End Sub

    ''' <summary>
    ''' PropertyChanged serves data binding for most setters. TTPropertyChanged is raised only by
    ''' ShowResults and the TTProperty setter, with the property key as its argument.
    ''' </summary>
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ITTQuestion.PropertyChanged
    Public Delegate Sub TTPropertyChangedEventHandler(ByVal name As String)
    Public Event TTPropertyChanged As TTPropertyChangedEventHandler

    ''' <summary>
    ''' With a parent, the session's Key counter is bumped and its new value becomes this question's
    ''' Key. For example, a counter at 4 becomes 5 and the question gets Key "5". Without a parent,
    ''' Key and Parent stay Nothing. ScoringInfo gets a back-reference to this question, and
    ''' SourceID gets a fresh GUID in ShowGUID format.
    ''' </summary>
    Public Sub New(oParent As TTSession)
        If oParent IsNot Nothing Then
            Me.Parent = oParent
            Parent.Key += 1
            Key = CStr(Parent.Key)
        End If
        _scoringInfo = New TTScoringInfo(Me)
        SourceID = PublicMethods.ShowGUID(System.Guid.NewGuid)
    End Sub
    Public Property Parent As TTSession
    Public Property Key As String Implements ITTQuestion.Key
    ''' <summary>
    ''' Both GUIDs start fresh per instance; LoadChild overwrites them from the guid and repollguid
    ''' elements.
    ''' </summary>
    Public Property GUID As System.Guid = System.Guid.NewGuid
    Public Property RepollGUID As System.Guid = System.Guid.NewGuid
    Public Property SourceID As String = String.Empty
    Public Property CountdownTimer As Boolean = False
    Public Property IncludeinParticipantList As Boolean = False
    Public Property IsPictureQuestion As Boolean Implements ITTQuestion.IsPictureQuestion

    ''' <summary>
    ''' Empty hook; subclasses override it when they need to add themselves to the participant list.
    ''' </summary>
    Public Overridable Sub AddToParticipantList()
    End Sub

    ''' <summary>
    ''' When True, AddResponse and DealWithInvalid return Nothing for a device that already has an
    ''' entry in _responses, so its first answer stands.
    ''' </summary>
    Public Overridable Property FirstResponseOnly As Boolean
        Get
            Return _firstResponseOnly
        End Get
        Set(value As Boolean)
            ' This setter, like the others below that follow the same pattern, raises
            ' PropertyChanged only on an actual change, so loading an unchanged value stays
            ' silent.
            If _firstResponseOnly <> value Then
                _firstResponseOnly = value
                NotifyPropertyChanged("FirstResponseOnly")
            End If
        End Set
    End Property
    Dim _firstResponseOnly As Boolean = False

    Public Property ShowResults As Boolean
        Get
            Return _showResults
        End Get
        Set(value As Boolean)
            ' ShowResults is one of the two properties that raise both PropertyChanged and
            ' TTPropertyChanged.
            If _showResults <> value Then
                _showResults = value
                NotifyPropertyChanged("ShowResults")
                RaiseEvent TTPropertyChanged("ShowResults")
            End If
        End Set
    End Property
    Dim _showResults As Boolean = True

    Public Property ResponseGrid As TTResponseGrid
        Get
            Return _responseGrid
        End Get
        Set(value As TTResponseGrid)
            If _responseGrid <> value Then
                _responseGrid = value
                NotifyPropertyChanged("ResponseGrid")
            End If
        End Set
    End Property
    Dim _responseGrid As TTResponseGrid = TTResponseGrid.NONE
    Public Enum TTResponseGrid
        NONE
        TABLE
        RESPONSE
        NONRESPONSE
    End Enum
    ''' <summary>
    ''' A non-empty HTML value takes precedence over Text in BuildHTMLQuestion and in the HTMLTEXT
    ''' key of TTProperty.
    ''' </summary>
    Public Property HTML() As String Implements ITTQuestion.HTML
        Get
            Return _html
        End Get
        Set(value As String)
            If _html <> value Then
                _html = value
                NotifyPropertyChanged("HTML")
            End If
        End Set
    End Property
    Dim _html As String = String.Empty


    Public Property HTMLRationale() As String Implements ITTQuestion.HTMLRationale
        Get
            Return _htmlRationale
        End Get
        Set(value As String)
            If _htmlRationale <> value Then
                _htmlRationale = value
                NotifyPropertyChanged("HTMLRationale")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing. LoadRationale may fill it from the text rationale.
    ''' </summary>
    Dim _htmlRationale As String

    ''' <summary>
    ''' Resolves image paths against the parent's WorkingDirectory through
    ''' Common.ConvertImagePathsToFull, so this needs Parent to be set.
    ''' </summary>
    Public ReadOnly Property HTMLWithFullImagePaths() As String Implements ITTQuestion.HTMLWithFullImagePaths
        Get
            Return Common.ConvertImagePathsToFull(HTML, Parent.WorkingDirectory, False)
        End Get
    End Property
    Public ReadOnly Property HTMLRationaleWithFullImagePaths() As String Implements ITTQuestion.HTMLRationaleWithFullImagePaths
        Get
            Return Common.ConvertImagePathsToFull(HTMLRationale, Parent.WorkingDirectory, False)
        End Get
    End Property

    ''' <summary>
    ''' StartTime is the zero point for the elapsed values that SaveResponses and
    ''' SaveResponseHistory write and that the loaders read back. It is also the start of the window
    ''' that speed scoring uses.
    ''' </summary>
    Public Property StartTime() As Date
        Get
            Return _startTime
        End Get
        Set(value As Date)
            If _startTime <> value Then
                _startTime = value
                NotifyPropertyChanged("StartTime")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This field is protected so subclasses can set it directly without raising a change event.
    ''' </summary>
    Protected _startTime As Date = Nothing
    Public Property EndTime() As Date
        Get
            Return _endTime
        End Get
        Set(value As Date)
            If _endTime <> value Then
                _endTime = value
                NotifyPropertyChanged("EndTime")
            End If
        End Set
    End Property
    ''' <summary>
    ''' EndTime closes the speed-scoring window; LoadChild may recompute it from StartTime plus
    ''' elapsedtime.
    ''' </summary>
    Protected _endTime As Date = Nothing

    Public Property UseCorrectAnswerIndicator() As Boolean
        Get
            Return _useCorrectAnswerIndicator
        End Get
        Set(value As Boolean)
            If _useCorrectAnswerIndicator <> value Then
                _useCorrectAnswerIndicator = value
                ' Listeners receive the name "UseCorrectIndicator" here, not the property's own
                ' name.
                NotifyPropertyChanged("UseCorrectIndicator")
            End If
        End Set
    End Property
    Dim _useCorrectAnswerIndicator As Boolean = False
    Public Property Anonymous() As Boolean
        Get
            Return _anonymous
        End Get
        Set(value As Boolean)
            If _anonymous <> value Then
                _anonymous = value
                NotifyPropertyChanged("Anonymous")
            End If
        End Set
    End Property
    Dim _anonymous As Boolean = False

    Public Property CountdownTime() As Integer
        Get
            Return _countdownTime
        End Get
        Set(value As Integer)
            If _countdownTime <> value Then
                _countdownTime = value
                NotifyPropertyChanged("CountdownTime")
            End If
        End Set
    End Property
    Dim _countdownTime As Integer = 0
    Public Property Picture() As Boolean
        Get
            Return _picture
        End Get
        Set(value As Boolean)
            If _picture <> value Then
                _picture = value
                NotifyPropertyChanged("Picture")
            End If
        End Set
    End Property
    Dim _picture As Boolean = False
    ''' <summary>
    ''' Keeps membership two-way: the question leaves the old group's _questions list and joins the
    ''' new one's. The reference check means that assigning the current group again neither
    ''' duplicates the entry nor raises an event.
    ''' </summary>
    Public Property Group() As TTQuestionGroup
        Get
            Return _group
        End Get
        Set(value As TTQuestionGroup)
            If value IsNot _group Then
                If _group IsNot Nothing Then
                    _group._questions.Remove(Me)
                End If
                _group = value
                If value IsNot Nothing Then
                    value._questions.Add(Me)
                End If
                NotifyPropertyChanged("Group")
            End If
        End Set
    End Property
    ''' <summary>
    ''' ExactCopyQuestion changes this field and the group's _questions directly, bypassing the
    ''' setter and its event.
    ''' </summary>
    Friend _group As TTQuestionGroup = Nothing

    Public ReadOnly Property EmptyQuestionText As String
        Get
            Return _emptyQuestionText
        End Get
    End Property
    ''' <summary>
    ''' Delegates entirely to the parent session, which decides whether it has screenshots for this
    ''' question.
    ''' </summary>
    Public ReadOnly Property HasScreenshot As Boolean
        Get
            Return Parent.ContainsScreenshots(Me)
        End Get
    End Property

    ''' <summary>
    ''' When set, Score uses the wager instead of InternalScore and speed scoring. SetWager ignores
    ''' Nothing, but this setter accepts it.
    ''' </summary>
    Public Property Wager As TTWager
    Dim _isReadOnly As Boolean = False
    ''' <summary>
    ''' In VB, Nothing for a Guid is Guid.Empty, so this field starts as the empty GUID.
    ''' </summary>
    Protected _narrativeGUID As Guid = Nothing


    ''' <summary>
    ''' Lower-case source names that SaveStandards writes as they are; any other source is written
    ''' as "otherstandard".
    ''' </summary>
    Private categoryList As List(Of String) = New List(Of String) From {"difficulty", "reference", "learningobjective", "nationalstandard", "statestandard", "localstandard", "otherstandard", "topic", "keywords", "miscellaneous", "notes"}
    Public Property Standards As List(Of TTStandard) = New List(Of TTStandard)

    ''' <summary>
    ''' Returns the number of responses that are more than the allowed seats.  
    ''' <remarks>Takes into account anonymous participants and makes sure that the first seat responses are those that are kept.  Works like a stack with the newest responses popped off in seats already filled.</remarks>
    ''' </summary>
    Public ReadOnly Property ExceedsSeatCount(Optional ignoreMarketType As Boolean = False) As Integer
        Get
            ' The count is returned as 0 unless the responses already reach SeatCount and the
            ' applicable bypass flag is off. IgnoreResultRestrictions applies normally, and
            ' IgnoreResultsRestrictionsWithoutMarketType applies when ignoreMarketType is True.
            Dim maxCount As Integer = Parent.SeatCount
            If Not ignoreMarketType Then
                If maxCount <= _responses.Count Then
                    If Not Parent.IgnoreResultRestrictions Then
                        'OK to proecess
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If
            ElseIf maxCount <= _responses.Count Then
                If Not Parent.IgnoreResultsRestrictionsWithoutMarketType Then
                    'OK to process
                Else
                    Return 0
                End If
            Else
                Return 0
            End If

            ' Anonymous responses carry no responder, so every licensed participant among the
            ' parent's responders instead adds one seat to the budget.
            If Anonymous Then
                For Each response In Parent.Responders
                    If response.Participant IsNot Nothing Then
                        If response.Participant.IsParticipantLicensed Then
                            maxCount += 1
                        End If
                    End If
                Next
            End If
            ' A valid response uses a seat when the question is anonymous or its responder is
            ' unlicensed. For example, with SeatCount 3, not anonymous, and 5 valid responses of
            ' which 1 is licensed, the budget goes 3 - 4 = -1 and the result is 1.
            For Each response In _responses.Values
                If Not response.Invalid Then
                    If Anonymous OrElse Not response.Responder.Participant.IsParticipantLicensed Then
                        maxCount -= 1
                    End If
                End If
            Next
            ' A negative budget means overflow; its absolute value is the number of responses
            ' beyond the seats.
            If maxCount < 0 Then
                Return Math.Abs(maxCount)
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' A Nothing list means the whole session participant list, so callers can pass an optional
    ''' roster straight through.
    ''' </summary>
    Protected Function GetParticipantListCount(olist As ICollection(Of TTParticipant)) As Integer
        If olist IsNot Nothing Then
            Return olist.Count
        Else
            Return Parent.ParticipantList.Count
        End If
    End Function

    ''' <summary>
    ''' Returns a set of responses that fit within the maximum number of seats.
    ''' 
    ''' Takes into account anonymous participants
    ''' 
    ''' Licensed participants reguardless of device registration ID get first spots.
    ''' 
    ''' The remaining licensed participants get priority over unlicensed participants.  
    ''' If there is a tie then it goes by time submitted.
    ''' </summary>
    ''' <param name="oList">A restricted list of participants like a roaster.  When the results then they will come from this subset.  If the total is past the number seats then devices that are registered to participants reguardless if they are in the rostar come next.  This is to catch cases where the same device was passed between class members.  This will also allow more participants than seats for those cases where someone jumps in, assuming that the session is no using rosters.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetRestrictedResponseSet(oList As ICollection(Of TTParticipant)) As List(Of TTResponse)
        ' Walk-through: with restrictions ignored, the result is every response, or those matching
        ' the roster. Otherwise responses are sorted and seats are handed out in that order, and
        ' the roster filter is applied last.
        Dim allResponses As New List(Of TTResponse)
        Dim selectedResponses As New List(Of TTResponse)
        Dim oLookup As SortedList(Of String, TTParticipant) = Nothing
        Dim iMaxseats As Integer = Parent.SeatCount

        ' Roster matching uses participant.AssignedDeviceID as the _responses key directly. Keys
        ' from AddResponse are zero-trimmed, so an entry matches only if the ID is in that form.
        ' Results follow roster order here, not sorted order.
        If Parent.IgnoreResultRestrictions Then
            If oList IsNot Nothing Then
                For Each participant In oList
                    If _responses.ContainsKey(participant.AssignedDeviceID) Then
                        selectedResponses.Add(_responses(participant.AssignedDeviceID))
                    End If
                Next
            Else
                selectedResponses.AddRange(_responses.Values)
            End If
            Return selectedResponses
        End If

        For Each response In _responses.Values
            allResponses.Add(response)
        Next
        ' The order comes from TTResponse's own comparison. Responses late in that order are the
        ' ones dropped once seats run out.
        allResponses.Sort()

        ' Example: SeatCount 2 and one licensed responder give 3 seats. Sorted valid responses A,
        ' B, C and D yield A, B and C. Invalid responses are skipped without using a seat.
        If Anonymous Then
            For Each response In Parent.Responders
                If response.Participant IsNot Nothing Then
                    If response.Participant.IsParticipantLicensed Then
                        iMaxseats += 1
                    End If
                End If
            Next
            For Each response In allResponses
                If Not response.Invalid Then
                    If iMaxseats > 0 Then
                        selectedResponses.Add(response)
                        iMaxseats -= 1
                    Else
                        Exit For
                    End If
                End If
            Next
        Else
            ' SortedList.Add throws if two roster participants share an AssignedDeviceID.
            ' Participants with an empty ID are left out and so cannot match.
            If oList IsNot Nothing Then
                oLookup = New SortedList(Of String, TTParticipant)
                For Each participant In oList
                    If Not String.IsNullOrEmpty(participant.AssignedDeviceID) Then
                        oLookup.Add(participant.AssignedDeviceID, participant)
                    End If
                Next
            End If
            ' Licensed responders pass without using a seat, and unlicensed ones pass while seats
            ' remain. For example, with SeatCount 1 and sorted responses U1 (unlicensed), L1
            ' (licensed) and U2, the kept responses are U1 and L1. The seat is used before the
            ' roster check, so an unlicensed response outside the roster still takes a seat.
            For Each response In allResponses
                Dim bOK As Boolean = False
                If Not response.Invalid Then
                    If response.Responder.Participant.IsParticipantLicensed Then
                        bOK = True
                    ElseIf iMaxseats > 0 Then
                        bOK = True
                        iMaxseats -= 1
                    End If
                    If bOK Then
                        If oLookup Is Nothing OrElse oLookup.ContainsKey(response.Responder.DeviceID) Then
                            selectedResponses.Add(response)
                        End If
                    End If
                End If
            Next
        End If

        Return selectedResponses
    End Function

    ''' <summary>
    ''' The lookup uses the zero-trimmed device ID, matching how AddResponseEntry stores it; it
    ''' returns Nothing when the device has no history.
    ''' </summary>
    Public ReadOnly Property ResponseHistory(sDeviceID As String) As ResponseHistory
        Get
            If _responseHistory.ContainsKey(PublicMethods.LTrimZeros(sDeviceID)) Then
                Return _responseHistory(PublicMethods.LTrimZeros(sDeviceID))
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Keyed by the zero-trimmed device ID, this holds every submission that gets past the
    ''' FirstResponseOnly check, including empty or invalid ones that do not change _responses.
    ''' </summary>
    Friend _responseHistory As New SortedList(Of String, ResponseHistory)
    Public ReadOnly Property ResponseHistoryEntries(sDeviceID As String) As IEnumerable(Of ResponseEntry) Implements ITTQuestion.ResponseHistoryEntries
        Get
            If Not IsNothing(ResponseHistory(sDeviceID)) Then
                Return ResponseHistory(sDeviceID).ar
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Compares by reference, so an equal but separate TTStandard instance is not found.
    ''' </summary>
    Public ReadOnly Property HasStandard(oStandard As TTStandard) As Boolean
        Get
            For iIndex = 0 To Standards.Count - 1
                If Standards(iIndex) Is oStandard Then Return True
            Next
            Return False
        End Get
    End Property
    ''' <summary>
    ''' AddResponse sets this to True; the setter raises no change event.
    ''' </summary>
    Public Property Asked As Boolean
        Get
            Return _asked
        End Get
        Set(value As Boolean)
            _asked = value
        End Set
    End Property
    Friend _asked As Boolean = False

    Public Property IsReadOnly As Boolean
        Get
            Return _isReadOnly
        End Get
        Set(value As Boolean)
            _isReadOnly = value
        End Set
    End Property


#Region "Interface implementation"

    ''' <summary>
    ''' Exposes Parent through the ITTQuestionList interface.
    ''' </summary>
    Private ReadOnly Property QuestionList As ITTQuestionList
        Get
            Return Parent
        End Get
    End Property
    Public ReadOnly Property IsVersion As Boolean Implements ITTQuestion.IsVersion
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Plain question text. BuildHTMLQuestion uses it only when HTML is empty.
    ''' </summary>
    Public Property Text() As String Implements ITTQuestion.Text
        Get
            Return _text
        End Get
        Set(value As String)
            If _text <> value Then
                _text = value
                NotifyPropertyChanged("Text")
            End If
        End Set
    End Property
    Dim _text As String = String.Empty

    Public Property TextRationale() As String
        Get
            Return _textRationale
        End Get
        Set(value As String)
            If _textRationale <> value Then
                _textRationale = value
                NotifyPropertyChanged("TextRationale")
            End If
        End Set
    End Property
    Dim _textRationale As String = String.Empty
    ''' <summary>
    ''' Links the question to a session narrative. GetResponseWareQuestionHTML and ExactCopyQuestion
    ''' resolve it through the parent.
    ''' </summary>
    Public Property NarrativeGUID As Guid Implements ITTQuestion.NarrativeGUID
        Get
            Return _narrativeGUID
        End Get
        Set(value As Guid)
            If _narrativeGUID <> value Then
                _narrativeGUID = value
                NotifyPropertyChanged("NarrativeGUID")
            End If
        End Set
    End Property

    Public ReadOnly Property ScoringInfo As TTScoringInfo Implements ITTQuestion.ScoringInfo
        Get
            Return _scoringInfo
        End Get
    End Property
    Protected _scoringInfo As TTScoringInfo
    ''' <summary>
    ''' The maximum amount of points possible for getting a question correct.
    ''' <remarks>Currently only applies to multiple choice.</remarks>
    ''' </summary>
    Public Overridable ReadOnly Property MaxPoints As Double
        Get
            ' The base question has no point maximum; subclasses that score override this.
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' These are read-only views of the file lists; change them through AddFile, DeleteFile and the
    ''' rationale variants so that paths stay normalised.
    ''' </summary>
    Public ReadOnly Property Files As IEnumerable(Of String)
        Get
            Return _files
        End Get
    End Property
    Public ReadOnly Property FilesRational As IEnumerable(Of String)
        Get
            Return _filesRationale
        End Get
    End Property
    Protected _files As New List(Of String)
    Protected _filesRationale As New List(Of String)


    ''' <summary>If true, then an individual question is demographic assignment.</summary>
    ''' <remarks>It is true of a team assignment.</remarks>
    Public Property GroupAssignment As Boolean
        Get
            Return _demographicAssignment
        End Get
        Set(value As Boolean)
            ' While Team is True, writes here are ignored and GroupAssignment stays True. Setting
            ' Team back to False does not reset it.
            If Not _team Then
                _demographicAssignment = value
            End If
        End Set
    End Property
    Friend _demographicAssignment As Boolean = False

    Public Property Team() As Boolean
        Get
            Return _team
        End Get
        Set(value As Boolean)
            ' Turning Team on forces group assignment on; turning it off leaves group assignment
            ' as it was.
            _team = value
            If _team Then
                _demographicAssignment = True
            End If
        End Set
    End Property
    Friend _team As Boolean = False

    ''' <summary>
    ''' Gives interface callers the concrete base object.
    ''' </summary>
    Friend ReadOnly Property Base As TTQuestion Implements ITTQuestion.Base
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Keys are upper-cased, so "Topic" and "TOPIC" are the same entry. HTMLTEXT is virtual:
    ''' reading it returns HTML, or Text when HTML is empty, and writing it sets HTML. Other keys
    ''' live in _properties and return Nothing when absent.
    ''' </summary>
    Public Property TTProperty(propertyKey As String) As String
        Get
            propertyKey = UCase(propertyKey)
            If propertyKey = "HTMLTEXT" Then
                If Not String.IsNullOrEmpty(HTML) Then
                    Return HTML
                End If
                Return Text
            End If
            If _properties Is Nothing Then Return Nothing
            If _properties.ContainsKey(propertyKey) Then
                Return _properties(propertyKey)
            End If
            Return Nothing
        End Get
        Set(value As String)
            propertyKey = UCase(propertyKey)
            If propertyKey = "HTMLTEXT" Then
                HTML = value
            Else
                If _properties Is Nothing Then
                    _properties = New SortedList(Of String, String)
                    _properties.Add(propertyKey, value)
                Else
                    If _properties.ContainsKey(propertyKey) Then
                        _properties(propertyKey) = value
                    Else
                        _properties.Add(propertyKey, value)
                    End If
                End If
            End If
            ' The upper-cased key is sent even for HTMLTEXT, where the HTML setter has also raised
            ' PropertyChanged.
            RaiseEvent TTPropertyChanged(propertyKey)
        End Set
    End Property
    ''' <summary>
    ''' These are the free-form properties that SaveMetadata writes as metadata entries;
    ''' LoadMetaData clears them and refills them from the file.
    ''' </summary>
    Private _properties As New SortedList(Of String, String)

    ''' <summary>
    ''' Builds a new list on each call by scanning the parent's versions for this question.
    ''' </summary>
    Public ReadOnly Property VersionList As List(Of TTVersion)
        Get
            Dim response As New List(Of TTVersion)
            For Each version In Parent.Versions
                If version.ContainsQuestion(Me) Then
                    response.Add(version)
                End If
            Next
            Return response
        End Get
    End Property

    ''' <summary>
    ''' Returns the position of this object by reference in Parent.Questions, or -1 when it is not
    ''' there. It is a linear scan on each call.
    ''' </summary>
    Public ReadOnly Property Index As Integer
        Get
            Dim i As Integer = 0
            For Each oQuestion In Parent.Questions
                If oQuestion Is Me Then
                    Return i
                End If
                i += 1
            Next
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Copies the parent template's defaults onto this question; without a template nothing
    ''' changes. The four listed types cast Me to MultiChoiceQuestion, so a subclass that reports
    ''' one of them must derive from it, or CType throws.
    ''' </summary>
    Public Sub ApplyTemplate()
        If Parent.Template IsNot Nothing Then

            With Parent.Template

                Select Case TPQuestionType
                    Case TTQuestionType.SingleResponse, TTQuestionType.MultiResponse, TTQuestionType.Matching, TTQuestionType.PriorityRanking
                        CType(Me, MultiChoiceQuestion).BulletStyle = .BulletStyle
                End Select
                ' Most of these go through the setters, so changed values raise PropertyChanged.
                ' CountdownTimer is an auto-property and raises none.
                ScoringInfo.Correct = .CorrectValue
                ScoringInfo.Incorrect = .IncorrectValue
                ShowResults = .ShowResults
                UseCorrectAnswerIndicator = .CorrectAnswerIndicator
                CountdownTimer = .CountdownTimer
                CountdownTime = .CountdownTime
                ResponseGrid = .ResponseGrid
            End With
        End If
    End Sub
    Public Sub AddFile(sFile As String)
        ' The duplicate check compares the trimmed path after backslashes are replaced.
        ' Stored paths always use forward slashes.
        If Not _files.Contains(Replace(Trim(sFile), "\", "/")) Then
            _files.Add(Replace(Trim(sFile), "\", "/"))
        End If
    End Sub
    ''' <summary>
    ''' Uses the same normalisation as AddFile but targets the rationale list; for example, "
    ''' img\a.png " is stored once as "img/a.png".
    ''' </summary>
    Public Sub AddRationaleFile(sFile As String)
        If Not _filesRationale.Contains(Replace(Trim(sFile), "\", "/")) Then
            _filesRationale.Add(Replace(Trim(sFile), "\", "/"))
        End If
    End Sub
    ''' <summary>
    ''' Deletion normalises the same way, so either slash style removes the stored entry; a missing
    ''' path is simply not found.
    ''' </summary>
    Public Sub DeleteFile(sFile As String)
        _files.Remove(Replace(Trim(sFile), "\", "/"))
    End Sub
    Public Sub DeleteRationaleFile(sFile As String)
        _filesRationale.Remove(Replace(Trim(sFile), "\", "/"))
    End Sub
    ''' <summary>
    ''' Clears only the question files; the rationale files are kept.
    ''' </summary>
    Public Sub ClearFiles()
        _files.Clear()
    End Sub
    ''' <summary>
    ''' Trims leading zeros first, so "007" and "7" share one history. The history is created on
    ''' first use and stored under its own DeviceID.
    ''' </summary>
    Public Sub AddResponseEntry(sDeviceID As String, sResponse As String, dTime As Date)
        sDeviceID = PublicMethods.LTrimZeros(sDeviceID)
        Dim rh As ResponseHistory
        If _responseHistory.ContainsKey(sDeviceID) Then
            rh = _responseHistory(sDeviceID)
        Else
            rh = New ResponseHistory(sDeviceID)
            _responseHistory.Add(rh.DeviceID, rh)
        End If
        rh.AddResponseEntry(sResponse, dTime)
    End Sub
#End Region

#Region "Exact Copy"
    'Notes: When copying a question the GUID is copied because it is exact copy.
    '       It does copy the guid over to the member it is copied into.
    '       It copies the key over to the member it is copied into.
    '       It does copy over the parent of the subject question to the member it is copied into.
    '       (Basically when program up date them it copies everything except the parent of the member it is copied into.)
    '       There needs to be another copy that will create a new question and parent it to the member it is copied into.
    'Copy options:  It does an exact copy.  It does not deal with GUIDS generation.  
    '               That will be dealt with in the copy questions routine in question list.
    '               Doesn't care if it is a duplicate because it will only be called by copy question.
    '               (It may still need to worry about having a unique key but for now that will not be an issue.)
    'This copies everything except the question list.
    Friend Sub ExactCopyQuestion(oSource As TTQuestion)
        ' The copy is a round trip through in-memory XML. The source is saved with bQuestionList
        ' True, so its start, end and elapsed times are left out, and this instance's Load reads
        ' it back. The two Read calls move past the XML declaration onto the root element that
        ' Load expects.
        Dim copyStream As New IO.MemoryStream
        Dim xWriter As XmlWriter = XmlWriter.Create(copyStream)
        Dim xReader As XmlReader
        ' The culture is switched for serialization here; RestoreCultureInfo at the end puts it
        ' back on the normal path.
        PublicMethods.SetCultureInfo()
        xWriter.WriteStartDocument()
        oSource.Save(xWriter, True)
        xWriter.WriteEndDocument()
        xWriter.Close()
        copyStream.Position = 0
        xReader = XmlReader.Create(copyStream)
        xReader.Read()
        xReader.Read()
        Load(xReader)
        xReader.Close()
        copyStream.Close()
        ' After Load, _narrativeGUID equals the source's, so the narrative is looked up in the
        ' source's session and added to this one.
        If oSource.NarrativeGUID <> Nothing Then
            Parent.AddNarrative(oSource.Parent.FindNarrative(_narrativeGUID))
        End If
        ' The group is matched by ID in this parent. If none is found, a new group is added and
        ' filled from the source group by the same XML round trip. Membership is then set on
        ' _group directly, without the Group setter's event.
        If oSource.Group IsNot Nothing Then
            Dim oGro As TTQuestionGroup
            If Not IsNothing(_group) Then
                _group._questions.Remove(Me)
            End If
            For i = 0 To Parent.GroupCount - 1
                If Parent.Group(i).ID = oSource.Group.ID Then
                    _group = Parent.Group(i)
                    Exit For
                End If
            Next
            If _group Is Nothing Then
                oGro = Parent.AddGroup()
                _group = oGro
                copyStream = New IO.MemoryStream
                xWriter = XmlWriter.Create(copyStream)
                PublicMethods.SetCultureInfo()
                xWriter.WriteStartDocument()
                oSource.Group.Save(xWriter, True)
                xWriter.WriteEndDocument()
                xWriter.Close()
                copyStream.Position = 0
                xReader = XmlReader.Create(copyStream)
                xReader.Read()
                xReader.Read()
                oGro.Load(xReader)
                xReader.Close()
                copyStream.Close()
            End If
            _group._questions.Add(Me)

        End If
        PublicMethods.RestoreCultureInfo()
    End Sub
#End Region

    ''' <summary>
    ''' Responses are rebuilt under the synthetic keys "AnonymousGarbage1", "AnonymousGarbage2" and
    ''' so on, and each is cut from its responder, so the device link cannot be recovered. History
    ''' is cleared. SortedList string order puts "AnonymousGarbage10" before "AnonymousGarbage2"
    ''' once there are ten or more.
    ''' </summary>
    Public Sub MakeAnonymous()
        Dim iCount As Integer = 0
        Dim oldResponses As SortedList(Of String, TTResponse)
        oldResponses = _responses
        _responses = New SortedList(Of String, TTResponse)
        For Each response In oldResponses.Values
            If response.Responder IsNot Nothing Then
                response.Responder._responses.Remove(Key)
            End If
            response.Responder = Nothing
            iCount += 1
            _responses.Add("AnonymousGarbage" & iCount, response)
        Next
        oldResponses.Clear()
        _responseHistory.Clear()
        Anonymous = True
    End Sub
    ''' <summary>
    ''' Detaches the question from its responders' tables, the session's question list and lookup,
    ''' any versions and the current-question slot, then tells the session through
    ''' RaiseQuestionRemoved.
    ''' </summary>
    Public Overridable Sub Remove() Implements ITTQuestion.Remove
        _responses.Clear()
        For Each responder In Parent._responders.Values
            responder._responses.Remove(Key)
        Next
        Parent._questions.Remove(Me)
        Parent._questionsLookup.Remove(Key)
        For Each version In Parent.Versions
            If version.ContainsQuestion(Me) Then
                version.Item(Key).Remove()
            End If
        Next
        If Parent.CurrentQuestion Is Me Then
            Parent.CurrentQuestion = Nothing
        End If
        Parent.RaiseQuestionRemoved(Me)
    End Sub
    Friend Sub NotifyPropertyChanged(info As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' The parent owns responders. A Nothing result is possible, and DealWithInvalid checks for it.
    ''' </summary>
    Public Function AddResponder(sDeviceID As String) As TTResponder
        Return Parent.AddResponder(sDeviceID)
    End Function

    ''' <summary>
    ''' Records a response that the caller has judged invalid. The history entry is zero-trimmed,
    ''' but the _responses key is used as passed, so it matches AddResponse's keys only for an
    ''' already trimmed ID.
    ''' </summary>
    Protected Function DealWithInvalid(deviceID As String, response As String, timeStamp As DateTime) As TTResponse
        If _responses.ContainsKey(deviceID) AndAlso FirstResponseOnly Then
            Return Nothing
        End If

        AddResponseEntry(deviceID, response, timeStamp)
        ' With invalid responses disallowed, only the history entry and the responder survive, and
        ' nothing goes into _responses.
        If Parent.AllowInvalidResponses Then

            Dim oResp As TTResponse
            If _responses.ContainsKey(deviceID) Then
                oResp = _responses(deviceID)
                ' An identical resubmission returns Nothing, so the caller sees no change to
                ' report.
                If oResp.Response = response Then Return Nothing
                oResp.Response = response
                oResp.Time = timeStamp
                oResp.Invalid = True
                Return oResp
            End If

            oResp = GetNewResponseObject()
            oResp.Responder = AddResponder(deviceID)
            If oResp.Responder Is Nothing Then Return Nothing
            oResp.Question = Me
            oResp.Response = response
            oResp.Time = timeStamp
            _responses.Add(deviceID, oResp)
            ' Linking under both the device ID and this question's Key keeps question and
            ' responder tables in step; RemoveResponse undoes both.
            oResp.Responder._responses.Add(Key, oResp)

            oResp.Invalid = True
            Return oResp
        Else

            'just make sure responder is valid.
            AddResponder(deviceID)
            Return Nothing
        End If


    End Function
    ''' <summary>
    ''' Anonymous loading path: no responder, no Question reference and no history entry. A repeated
    ''' sID makes SortedList.Add throw.
    ''' </summary>
    Friend Function AddAnonymousResponse(sDeviceID As String, sResponse As String, dTime As Date) As TTResponse
        Dim oResp As TTResponse = GetNewResponseObject()
        oResp.Response = sResponse
        oResp.Time = dTime
        _responses.Add(sDeviceID, oResp)
        Return oResp
    End Function
    ''' <summary>
    ''' Example: device "0042" sends "A", then "", then "B". The key is "42". After "" the stored
    ''' answer is still "A"; after "B" it becomes "B" with the new time and Invalid cleared. The
    ''' history holds all three entries.
    ''' </summary>
    Public Overridable Function AddResponse(deviceID As String, response As String, timeStamp As DateTime) As TTResponse Implements ITTQuestion.AddResponse
        Asked = True
        deviceID = PublicMethods.LTrimZeros(deviceID)
        If _responses.ContainsKey(deviceID) Then
            If FirstResponseOnly Then Return Nothing
            AddResponseEntry(deviceID, response, timeStamp)
            If response <> String.Empty Then
                Dim resp = _responses(deviceID)
                resp.Invalid = False
                resp.Response = response
                resp.Time = timeStamp
                Return resp
            End If
            ' An empty resubmission keeps the earlier answer and time but is still returned to the
            ' caller.
            Return _responses.Item(deviceID)
        Else
            AddResponseEntry(deviceID, response, timeStamp)
            'add a responder if he dosen't exist
            If Not Parent._responders.ContainsKey(deviceID) Then

                AddResponder(deviceID)
            End If
            Dim oResp = GetNewResponseObject()
            ' This second call obtains the responder object to link to, whether or not it was just
            ' created.
            oResp.Responder = AddResponder(deviceID)
            oResp.Question = Me
            oResp.Response = response
            oResp.Responder._responses.Add(Key, oResp)
            oResp.Time = timeStamp
            _responses.Add(deviceID, oResp)
            Return oResp
        End If
    End Function
    ''' <summary>
    ''' Factory hook used by all three add paths, so subclasses can store their own TTResponse type.
    ''' </summary>
    Protected Overridable Function GetNewResponseObject() As TTResponse
        Return New TTResponse
    End Function
    ''' <summary>
    ''' History is removed even when no response exists. The result is True only when a response was
    ''' removed, after it is unlinked from its responder under its question's Key.
    ''' </summary>
    Public Overridable Function RemoveResponse(deviceID As String) As Boolean
        deviceID = PublicMethods.LTrimZeros(deviceID)
        If _responseHistory.ContainsKey(deviceID) Then _responseHistory.Remove(deviceID)

        If _responses.ContainsKey(deviceID) Then
            If _responses.Item(deviceID).Responder._responses.ContainsKey(_responses.Item(deviceID).Question.Key) Then
                _responses.Item(deviceID).Responder._responses.Remove(_responses.Item(deviceID).Question.Key)

            End If
            _responses.Remove(deviceID)
            Return True
        End If
        Return False
    End Function
    Public Overridable ReadOnly Property ResponseCount As Integer Implements ITTQuestion.ResponseCount
        Get
            Return _responses.Count
        End Get
    End Property
    Public Overridable ReadOnly Property Responses As IEnumerable(Of TTResponse)
        Get
            Return _responses.Values
        End Get
    End Property
    ''' <summary>
    ''' Index into the SortedList order, that is, by device-ID string. Out-of-range indexes return
    ''' Nothing instead of throwing.
    ''' </summary>
    Public Overridable ReadOnly Property Responses(responseIndex As Integer) As TTResponse
        Get
            If (responseIndex >= 0) And (responseIndex < _responses.Count) Then
                Return _responses.Values(responseIndex)
            End If
            Return Nothing
        End Get
    End Property
    Public Overridable ReadOnly Property Responses(deviceID As String) As TTResponse
        Get
            ' Trims leading zeros, so "0042" finds the response stored as "42".
            deviceID = PublicMethods.LTrimZeros(deviceID)
            If _responses.ContainsKey(deviceID) Then Return _responses(deviceID)
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Keyed by zero-trimmed device ID, or by synthetic keys after MakeAnonymous or for anonymous
    ''' loads, in string order where "10" sorts before "9".
    ''' </summary>
    Friend _responses As New SortedList(Of String, TTResponse)
    Protected UnknownAttributes As New Dictionary(Of String, String)
    Protected UnknownChildren As New Dictionary(Of String, XmlNode)
    Friend IsValid As Boolean = True

    Public Overridable Sub ClearResponses()
        Dim lstOfResponses As New List(Of TTResponse)
        lstOfResponses.AddRange(_responses.Values)
        ' A copy is iterated, so the loop is unaffected if TTResponse.Remove changes _responses.
        For Each response In lstOfResponses
            response.Remove()
        Next
        _responseHistory.Clear()
    End Sub

    ''' <summary>
    ''' Ignores Nothing and writes the auto-property's backing field, so it cannot clear an existing
    ''' wager.
    ''' </summary>
    Public Sub SetWager(oWager As TTWager)
        If oWager IsNot Nothing Then
            _Wager = oWager
        End If
    End Sub

    ''' <summary>
    ''' Invalid responses get NoValue and 0 points. A wager scores on its own with no speed scaling.
    ''' Otherwise InternalScore's return value is not used, because the scaling reads the points it
    ''' left on the response.
    ''' </summary>
    Public Sub Score(oResponse As TTResponse) Implements ITTQuestion.Score
        If oResponse IsNot Nothing Then
            If oResponse.Invalid Then
                oResponse.State = TTValueType.NoValue
                oResponse._points = 0
            ElseIf _Wager IsNot Nothing Then
                Wager.Score(oResponse)
            Else
                InternalScore(oResponse)
                If _scoringInfo.SpeedScoring Then
                    ' Points are scaled by the fraction of the window still left at response time.
                    ' For example, with start at 0s, end at 20s and an answer at 5s, the factor is
                    ' 15/20 = 0.75 and 4 points become 3. If EndTime equals StartTime, the Double
                    ' division gives infinity or NaN rather than an exception.
                    oResponse._points *= (_endTime - oResponse.Time).TotalMilliseconds / (_endTime - _startTime).TotalMilliseconds
                End If
            End If
        End If
    End Sub
    Public Overridable Sub Score() Implements ITTQuestion.Score
        For Each oResponse In _responses.Values
            Score(oResponse)
        Next
    End Sub
    ''' <summary>
    ''' Counts responses whose State is Correct, so Score must run first. As a side effect it sets
    ''' _scored.
    ''' </summary>
    Public Overridable Function TotalCorrect() As Integer Implements ITTQuestion.TotalCorrect
        Dim total As Integer = 0
        For Each oResponse In _responses.Values
            If oResponse.State = TTValueType.Correct Then total += 1
        Next
        _scored = True
        Return total
    End Function
    Friend _scored As Boolean = False
    ''' <summary>
    ''' Returns a fraction from 0 to 1, not a percentage: 3 correct of 4 gives 0.75, and no
    ''' responses gives 0.
    ''' </summary>
    Public Overridable Function PercentCorrect() As Double Implements ITTQuestion.PercentCorrect
        If _responses.Count > 0 Then
            Return CDbl(TotalCorrect()) / CDbl(_responses.Count)
        End If
        Return 0
    End Function
    Public Overridable ReadOnly Property IsGraded As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Count is the seconds from StartTime to the response. The correct-only filter applies only
    ''' when IsGraded. Reverse flips the TTResultComparer order used by the other leaderboards. A
    ''' top of 0 empties the list, and a negative top makes RemoveAt throw.
    ''' </summary>
    Public Function GetFastestResponders2(top As Integer, bCorrectOnly As Boolean, iParticipantDisplay As Integer) As TTResults
        Dim oList As New List(Of TTResult)
        Dim iIndex As Integer = 1
        Dim oResults As New TTResults
        oResults.Title = My.Resources.Localization.ParticipantLeaderboard
        oResults.IsCaseSensitive = False
        'Build List
        oList.Clear()
        For Each r In _responses.Values
            If bCorrectOnly AndAlso IsGraded AndAlso (Not r.State = TTValueType.Correct) Then Continue For

            Dim result As New TTResult(r.Responder.Participant.GrabDisplayString(iParticipantDisplay), Nothing, 0)
            result.Count = (r.Time - _startTime).TotalMilliseconds / 1000
            oList.Add(result)
        Next
        'Sort List
        oList.Sort(New TTResult.TTResultComparer)
        oList.Reverse()
        'Trim List to Top n.
        While oList.Count > top
            oList.RemoveAt(top)
        End While
        'Add to the list and set the totals
        iIndex = 10000
        For Each i In oList
            iIndex += 1
            oResults.AddResult(iIndex, i)
        Next
        oResults.Participants = Parent.ParticipantList.Count
        oResults.Responders = _responses.Count
        oResults.Responses = _responses.Count
        Return oResults
    End Function

    Public Overridable Function GetFastestResponders(Optional correctRespondersOnly As Boolean = True) As List(Of TTParticipant)
        ''' <summary>
        ''' This list only returns participants that are valid responders have a correct state
        ''' </summary>
        ''' <param name="correctRespondersOnly">Only include the participant if the responder is marked as the correct state.
        ''' True is the default.  Setting to false will have the effect of including all responders on the participant list.
        ''' </param>
        ''' <returns></returns>
        Dim fastestParticipants As New List(Of TTParticipant)
        ' These are parallel arrays indexed by position in _responses. Skipped slots keep
        ' Date.MinValue and a Nothing ID, so after Array.Sort aligns IDs with times they sort
        ' first but are not added. In graded mode, correctness means Points > 0, not State.
        Dim responseTimes(ResponseCount - 1) As Date
        Dim strPartID(ResponseCount - 1) As String
        Dim i As Integer
        If IsGraded Then
            For i = 0 To ResponseCount - 1
                If Responses(i).Response <> String.Empty Then
                    If Not correctRespondersOnly OrElse Responses(i).Points > 0 Then
                        responseTimes(i) = Responses(i).Time
                        strPartID(i) = If(Anonymous, String.Empty, Responses(i).Responder.DeviceID)
                    Else
                        responseTimes(i) = Nothing
                        strPartID(i) = Nothing
                    End If
                End If
            Next
        Else
            For i = 0 To ResponseCount - 1
                If Responses(i).Response <> String.Empty Then
                    responseTimes(i) = Responses(i).Time
                    If Anonymous Then
                        strPartID(i) = String.Empty
                    Else
                        strPartID(i) = Responses(i).Responder.DeviceID
                    End If
                End If
            Next
        End If
        Array.Sort(responseTimes, strPartID)
        ' Anonymous entries hold String.Empty, not Nothing, and pick participants by their
        ' position i in the sorted array. Named entries look participants up by device ID.
        If Anonymous Then
            For i = 0 To strPartID.Length - 1
                If strPartID(i) IsNot Nothing Then
                    fastestParticipants.Add(Parent.ParticipantList.Participants(i))
                End If
            Next
        Else
            For i = 0 To strPartID.Length - 1
                If strPartID(i) IsNot Nothing Then
                    fastestParticipants.Add(Parent.ParticipantList.Participants(strPartID(i)))
                End If
            Next
        End If
        Return fastestParticipants
    End Function

    ''' <summary>
    ''' Count holds this question's points per response. The list is sorted with TTResultComparer
    ''' without reversing, trimmed to top and keyed from 10001.
    ''' </summary>
    Public Function GetParticipantLeaderboard(top As Integer, iParticipantDisplay As Integer) As TTResults
        Dim oList As New List(Of TTResult)
        Dim iIndex As Integer = 1
        Dim oResults As New TTResults
        oResults.Title = My.Resources.Localization.ParticipantLeaderboard
        oResults.IsCaseSensitive = False
        'Build List
        oList.Clear()
        For Each r In _responses.Values
            Dim result As New TTResult(r.Responder.Participant.GrabDisplayString(iParticipantDisplay), Nothing, 0)
            result.Count = r.Points
            oList.Add(result)
        Next
        'Sort List
        oList.Sort(New TTResult.TTResultComparer)
        'Trim List to Top n.
        While oList.Count > top
            oList.RemoveAt(top)
        End While
        'Add to the list and set the totals
        iIndex = 10000
        For Each i In oList
            iIndex += 1
            oResults.AddResult(iIndex, i)
        Next
        oResults.Participants = Parent.ParticipantList.Count
        oResults.Responders = _responses.Count
        oResults.Responses = _responses.Count
        Return oResults
    End Function
    ''' <summary>
    ''' Teams come from Parent.BuildTeams with their score for this question. With
    ''' includePointsLessThanOne False, team scores of 2.5, 0.5 and 1 keep only 2.5 and 1. All three
    ''' totals are set to the team count.
    ''' </summary>
    Public Function GetTeamLeaderboard(top As Integer, Optional includePointsLessThanOne As Boolean = True, Optional includeNonResponders As Boolean = False) As TTResults
        Dim oList As New List(Of TTResult)
        Dim iIndex As Integer = 1
        Dim oResults As New TTResults
        oResults.Title = My.Resources.Localization.TeamLeaderboard
        oResults.IsCaseSensitive = False
        'Build List
        oList.Clear()

        Dim oteamlist = Parent.BuildTeams
        For Each oTeam In oteamlist.Values
            Dim result As New TTResult(oTeam.TeamName, Nothing, 0)
            result.Count = oTeam.TeamScoreForQuestion(Me, includeNonResponders)
            If includePointsLessThanOne OrElse result.Count >= 1 Then
                oList.Add(result)
            End If
        Next
        'Sort List
        oList.Sort(New TTResult.TTResultComparer)
        'Trim List to Top n.
        While oList.Count > top
            oList.RemoveAt(top)
        End While
        'Add to the list and set the totals
        iIndex = 10000
        For Each i In oList
            iIndex += 1
            oResults.AddResult(iIndex, i)
        Next
        oResults.Participants = oteamlist.Count
        oResults.Responders = oteamlist.Count
        oResults.Responses = oteamlist.Count
        Return oResults
    End Function
    ''' <summary>
    ''' The filter uses the MVP's RunningPoints, while Count is the MVP's points on this question,
    ''' looked up with CInt(Key). That requires a numeric Key such as the constructor assigns.
    ''' </summary>
    Public Function GetTeamMVP(top As Integer, iParticipantDisplay As Integer, Optional includePointsLessThanOne As Boolean = True) As TTResults
        Dim oList As New List(Of TTResult)
        Dim iIndex As Integer = 1
        Dim oResults As New TTResults
        oResults.Title = My.Resources.Localization.TeamMVP
        oResults.IsCaseSensitive = False
        'Build List
        oList.Clear()
        Dim oteamlist = Parent.BuildTeams
        For Each oTeam In oteamlist.Values
            Dim oParticipant = oTeam.GetTeamMVP(Me)
            If oParticipant IsNot Nothing Then
                If includePointsLessThanOne OrElse oParticipant.RunningPoints >= 1 Then
                    Dim result As New TTResult(oParticipant.GrabDisplayString(iParticipantDisplay), Nothing, 0)
                    result.SecondaryName = oTeam.TeamName
                    result.Count = oParticipant.Responses(CInt(Key)).Points
                    oList.Add(result)
                End If
            End If
        Next
        'Sort List
        oList.Sort(New TTResult.TTResultComparer)
        'Trim List to Top n.
        While oList.Count > top
            oList.RemoveAt(top)
        End While
        'Add to the list and set the totals
        iIndex = 10000
        For Each i In oList
            iIndex += 1
            oResults.AddResult(iIndex, i)
        Next
        oResults.Participants = oteamlist.Count
        oResults.Responders = _responses.Count
        oResults.Responses = _responses.Count
        Return oResults
    End Function

    ''' <summary>
    ''' Dispatches one element by name and returns True on every path. Most values go through
    ''' setters and may raise change events. Unknown elements are consumed by DestroyUnknownNode,
    ''' not kept.
    ''' </summary>
    Protected Overridable Function LoadChild(srData As XmlReader) As Boolean
        Select Case srData.Name
            Case "guid"
                GUID = New Guid(XMLMethods.ReadXMLString(srData))
            Case "repollguid"
                RepollGUID = New Guid(XMLMethods.ReadXMLString(srData))
            Case "sourceid"
                _SourceID = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
            Case "narrativeguid"
                Dim narrativeGuid As String = XMLMethods.ReadXMLString(srData)
                ' An empty value clears the link. A malformed GUID is swallowed and leaves the
                ' previous value in place.
                If String.IsNullOrEmpty(narrativeGuid) Then
                    _narrativeGUID = Guid.Empty
                Else
                    Try
                        _narrativeGUID = New Guid(narrativeGuid)
                    Catch ex As Exception
                    End Try
                End If
            Case "questiontext"
                Text = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
            Case "questiontexthtml"
                HTML = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
            Case "rationale"
                LoadRationale(srData)
            Case "starttime"
                StartTime = XMLMethods.ReadXMLDate(srData)
            Case "endtime"
                EndTime = XMLMethods.ReadXMLDate(srData)
            ' The end time is rebuilt from StartTime, so starttime must come first, as
            ' SaveChildren writes it. A failed read gives a 60-second window.
            Case "elapsedtime"
                Try
                    EndTime = StartTime.AddMilliseconds(XMLMethods.ReadXMLLong(srData))
                Catch ex As Exception
                    EndTime = StartTime.AddSeconds(60)
                End Try
            Case "demographic"
                GroupAssignment = XMLMethods.ReadXMLBoolean(srData)
            ' Team True forces group assignment on, whichever of the two elements comes first.
            Case "team"
                Team = XMLMethods.ReadXMLBoolean(srData)
            Case "speedscoring"
                ScoringInfo.SpeedScoring = XMLMethods.ReadXMLBoolean(srData)
            Case "picture"
                Picture = XMLMethods.ReadXMLBoolean(srData)
            Case "anonymous"
                ' Written to the field directly, so no change event; LoadResponses reads Anonymous
                ' to choose its add path.
                _anonymous = XMLMethods.ReadXMLBoolean(srData)
            Case "correctanswerindicator"
                UseCorrectAnswerIndicator = XMLMethods.ReadXMLBoolean(srData)
            Case "countdowntimer"
                CountdownTimer = XMLMethods.ReadXMLBoolean(srData)
            Case "countdowntime"
                CountdownTime = XMLMethods.ReadXMLInteger(srData)
            Case "correctvalue"
                ScoringInfo.Correct = XMLMethods.ReadXMLDouble(srData)
            Case "incorrectvalue"
                ScoringInfo.Incorrect = XMLMethods.ReadXMLDouble(srData)
            Case "responsehistory"
                LoadResponseHistory(srData)
            Case "metadata"
                LoadMetaData(srData)
            Case "files"
                LoadFiles(srData)
            Case "standards"
                LoadStandards(srData)
            Case "responses"
                LoadResponses(srData)
            Case "wagering"
                ' The loaded wager is tied back to this question so it can score its responses.
                Wager = TTWager.LoadWager(srData)
                Wager.SetQuestion(Me)
            Case "firstresponseonly"
                FirstResponseOnly = XMLMethods.ReadXMLBoolean(srData)
            Case "showresults"
                ShowResults = XMLMethods.ReadXMLBoolean(srData)
            Case "responsegrid"
                ' The stored integer is cast to the enum without a range check.
                ResponseGrid = CType(XMLMethods.ReadXMLInteger(srData), TTResponseGrid)
            Case Else
                XMLMethods.DestroyUnknownNode(srData)
        End Select
        Return True
    End Function
    Private Sub LoadMetaDataAndStandards(srData As XmlReader)
        Dim oStandard As TTStandard = Nothing
        Dim guid As String = String.Empty
        Dim text As String = String.Empty
        Dim source As String = String.Empty
        Dim key As String = String.Empty
        Dim value As String = Nothing

        'eat white space 
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        _properties.Clear()
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "metadata"
            Select Case srData.Name
                Case "entry"
                    If srData.NodeType = XmlNodeType.EndElement Then
                        'add metadata/properties
                        oStandard = New TTStandard(guid, text, "", "")
                        If source = String.Empty Then source = TTStandard.Custom
                        oStandard.Source = source
                        If Not Standards.Contains(oStandard) Then
                            Standards.Add(oStandard)
                        End If
                        If Not _properties.ContainsKey(key) Then
                            _properties.Add(key, value)
                        Else
                            _properties(key) = value
                        End If
                        key = String.Empty
                    Else
                        key = String.Empty
                    End If
                    srData.Read()
                    source = String.Empty
                Case "guid"
                    guid = XMLMethods.ReadXMLString(srData)
                Case "source", "key"
                    source = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                    key = PublicMethods.LTrimZeros(source)
                Case "text", "value"
                    text = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                    value = text
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub
    Protected Sub SaveChildren(ByRef xWriter As System.Xml.XmlWriter, Optional bQuestionList As Boolean = False)
        ' Writes the shared elements that LoadChild reads back by name. With bQuestionList True,
        ' the times are left out. The narrative GUID uses the 32-digit "N" format, which the Guid
        ' constructor in LoadChild accepts.
        XMLMethods.SimpleNode(xWriter, "guid", PublicMethods.ShowGUID(GUID))
        XMLMethods.SimpleNode(xWriter, "repollguid", PublicMethods.ShowGUID(RepollGUID))
        XMLMethods.SimpleNode(xWriter, "sourceid", SourceID)
        XMLMethods.SimpleNode(xWriter, "narrativeguid", _narrativeGUID.ToString("N"))
        XMLMethods.ConditionalNode(xWriter, "readonly", False)
        XMLMethods.SimpleNode(xWriter, "questiontext", XMLMethods.XMLEscape(_text))
        XMLMethods.ConditionalNode(xWriter, "questiontexthtml", XMLMethods.XMLEscape(_html))
        xWriter.WriteStartElement("rationale")
        ' On load, the text rationale fills HTMLRationale when rationalehtml is empty.
        XMLMethods.SimpleNode(xWriter, "rationaletext", XMLMethods.XMLEscape(_textRationale))
        XMLMethods.ConditionalNode(xWriter, "rationalehtml", XMLMethods.XMLEscape(_htmlRationale))
        If _filesRationale.Count > 0 Then
            SaveFiles(xWriter, _filesRationale)
        End If
        xWriter.WriteEndElement()
        If Not bQuestionList Then
            XMLMethods.SimpleNode(xWriter, "starttime", XMLMethods.WriteXMLDate(StartTime))
            XMLMethods.SimpleNode(xWriter, "endtime", XMLMethods.WriteXMLDate(EndTime))
            ' Elapsed milliseconds go out as a Long. On load this element recomputes EndTime from
            ' StartTime.
            XMLMethods.SimpleNode(xWriter, "elapsedtime", CLng((EndTime - StartTime).TotalMilliseconds))
        End If
        XMLMethods.ConditionalNode(xWriter, "anonymous", _anonymous)
        XMLMethods.SimpleNode(xWriter, "showresults", _showResults)
        XMLMethods.ConditionalNode(xWriter, "firstresponseonly", FirstResponseOnly)
        XMLMethods.SimpleNode(xWriter, "responsegrid", _responseGrid)
        XMLMethods.SimpleNode(xWriter, "countdowntimer", CountdownTimer)
        ' Written only when positive; a missing element leaves a fresh question at its default of
        ' 0.
        If CountdownTime > 0 Then
            XMLMethods.SimpleNode(xWriter, "countdowntime", _countdownTime)
        End If
    End Sub

    Protected Sub LoadStandards(srData As XmlReader)
        Dim oStandard As TTStandard = Nothing
        Dim guid As String = String.Empty
        Dim text As String = String.Empty
        Dim source As String = String.Empty
        Dim state As String = String.Empty
        'eat white space 
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)

        ' A standard is built when its closing tag is reached. source resets per standard, but
        ' guid, text and state carry over to the next standard if it omits them. Standards are
        ' appended, not cleared, and an empty source becomes TTStandard.Custom.
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "standards"
            Select Case srData.Name
                Case "standard"
                    If srData.NodeType = XmlNodeType.EndElement Then
                        oStandard = New TTStandard(guid, text, "", state)
                        Standards.Add(oStandard)
                        If source = String.Empty Then source = TTStandard.Custom
                        oStandard.Source = source
                    End If
                    srData.Read()
                    source = String.Empty
                Case "guid"
                    guid = XMLMethods.ReadXMLString(srData)
                Case "source"
                    source = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "text"
                    text = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "state"
                    state = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub
    Protected Sub SaveStandards(xWriter As XmlWriter)
        xWriter.WriteStartElement("standards")
        For Each standard In Standards
            xWriter.WriteStartElement("standard")
            ' Known categories are written lower-cased; for example "Topic" becomes "topic" and
            ' "District" becomes "otherstandard".
            XMLMethods.SimpleNode(xWriter, "source", IIf(categoryList.Contains(standard.Source.ToLower), standard.Source.ToLower, "otherstandard"))
            XMLMethods.SimpleNode(xWriter, "guid", standard.ID)
            XMLMethods.SimpleNode(xWriter, "text", standard.Text)
            XMLMethods.SimpleNode(xWriter, "state", standard.State)
            xWriter.WriteEndElement()
        Next
        xWriter.WriteEndElement()
    End Sub

    Protected Sub LoadFiles(srData As XmlReader)
        Dim sFile As String = String.Empty
        'If wasn't an empty node then read in the data
        If srData.IsEmptyElement Then
            srData.Read()
            Exit Sub
        End If
        'eat white space 
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "files"
            Select Case srData.Name
                Case "file"
                    ' Each closing file tag adds the last path read through AddFile, so it is
                    ' normalised and duplicates are dropped.
                    If srData.NodeType = XmlNodeType.EndElement Then
                        AddFile(sFile)
                    End If
                    srData.Read()
                Case "path"
                    sFile = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub
    Protected Sub SaveFiles(xWriter As XmlWriter,
                                     oRelatedFiles As List(Of String))
        Dim sRelatedFile As String
        xWriter.WriteStartElement("files")
        For Each sRelatedFile In oRelatedFiles
            xWriter.WriteStartElement("file")
            XMLMethods.SimpleNode(xWriter, "path", sRelatedFile)
            xWriter.WriteEndElement()
        Next
        xWriter.WriteEndElement()
    End Sub

    Protected Sub LoadResponses(srData As XmlReader)
        Dim sResponse As String = String.Empty
        Dim dTime As Date
        Dim sID As String = String.Empty
        Dim sRawResponse As String = Nothing
        'eat white space 
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "responses"
            Select Case srData.Name
                Case "response"
                    ' deviceid, elapsed and responsestring carry over between responses, while
                    ' rawresponse resets per response. Going through AddResponse also fills
                    ' _responseHistory; LoadResponseHistory clears that first if it runs later.
                    If srData.NodeType = XmlNodeType.EndElement Then
                        Dim oResponse As TTResponse
                        ' Anonymous must already be loaded here, and StartTime must be loaded
                        ' before the elapsed values, for the add path and the times to be right.
                        If Anonymous Then
                            oResponse = AddAnonymousResponse(sID, sResponse, dTime)
                        Else
                            oResponse = AddResponse(sID, sResponse, dTime)
                        End If

                        If oResponse IsNot Nothing Then
                            oResponse._rawResponse = sRawResponse
                        End If
                        sRawResponse = Nothing
                    End If
                    srData.Read()
                Case "deviceid"
                    sID = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "elapsed"
                    dTime = StartTime.AddMilliseconds(XMLMethods.ReadXMLDouble(srData))
                Case "responsestring"
                    sResponse = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "rawresponse"
                    sRawResponse = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub
    Protected Sub SaveResponses(ByRef xWriter As XmlWriter)
        ' Nothing is written with no responses. deviceid is a running counter for an anonymous
        ' question, the responder's AnonymousID for an anonymous session, or the device ID
        ' otherwise.
        If ResponseCount > 0 Then
            xWriter.WriteStartElement("responses")
            Dim iID As Integer = 0
            For Each response In _responses.Values
                iID += 1
                xWriter.WriteStartElement("response")
                If Anonymous Then
                    XMLMethods.SimpleNode(xWriter, "deviceid", iID)
                Else
                    If Parent.IsAnonymous Then
                        XMLMethods.SimpleNode(xWriter, "deviceid", response.Responder.AnonymousID)
                    Else
                        XMLMethods.SimpleNode(xWriter, "deviceid", response.Responder.DeviceID)
                    End If
                End If
                ' Elapsed milliseconds are floored, so sub-millisecond timing is lost; a time
                ' before _startTime gives a negative value.
                XMLMethods.SimpleNode(xWriter, "elapsed", CLng(Math.Floor((response.Time - _startTime).TotalMilliseconds)))
                XMLMethods.SimpleNode(xWriter, "responsestring", response.StoredResponse)
                XMLMethods.ConditionalNode(xWriter, "rawresponse", response._rawResponse)
                xWriter.WriteEndElement() 'Response
            Next
            xWriter.WriteEndElement() 'Responses
        End If
    End Sub
    Protected Sub LoadMetaData(srData As XmlReader)
        Dim key As String = String.Empty
        Dim value As String = Nothing 'This can be returned as nothing
        'eat white space 
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        _properties.Clear()
        ' _properties is cleared first. Keys are zero-trimmed, a value carries over to the next
        ' entry if it is missing, and a repeated key keeps its last value.
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "metadata"
            Select Case srData.Name
                Case "entry"
                    If srData.NodeType = XmlNodeType.EndElement Then
                        'add metadata/properties
                        If Not _properties.ContainsKey(key) Then
                            _properties.Add(key, value)
                        Else
                            _properties(key) = value
                        End If
                        key = String.Empty
                    ElseIf srData.NodeType = XmlNodeType.Element Then
                        key = String.Empty
                    End If
                    srData.Read()
                Case "key"
                    key = PublicMethods.LTrimZeros(XMLMethods.ReadXMLString(srData))
                Case "value"
                    value = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub
    Protected Sub LoadResponseHistory(srData As XmlReader)
        Dim iterator As String = String.Empty
        Dim time As Date = Nothing
        Dim response As String = Nothing
        'eat white space 
        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        _responseHistory.Clear()
        ' The history is cleared and rebuilt entry by entry. The device ID resets at each entry
        ' tag, so responses in an entry with no deviceid are dropped. The responses wrapper is
        ' stepped over at both its tags.
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "responsehistory"
            Select Case srData.Name
                Case "entry"
                    If srData.NodeType = XmlNodeType.EndElement Then
                        iterator = String.Empty
                    ElseIf srData.NodeType = XmlNodeType.Element Then
                        iterator = String.Empty
                    End If
                    srData.Read()
                Case "responses"
                    srData.Read()
                Case "response"
                    If srData.NodeType = XmlNodeType.EndElement Then
                        'add ResponseHistory
                        'properties should be cleared out in the deviceID read in
                        If iterator <> String.Empty Then
                            ' The time is StartTime plus the stored elapsed value, so starttime
                            ' must be loaded first. AddResponseEntry trims the ID again.
                            AddResponseEntry(iterator, response, time)
                        End If
                        time = Nothing
                        response = Nothing
                    End If
                    srData.Read()
                Case "deviceid"
                    iterator = PublicMethods.LTrimZeros(XMLMethods.ReadXMLString(srData))
                Case "elapsed"
                    time = StartTime.AddMilliseconds(XMLMethods.ReadXMLDouble(srData))
                Case "responsestring"
                    response = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub
    Protected Overridable Sub SaveMetadata(ByRef xWriter As System.Xml.XmlWriter)
        If _properties.Count > 0 Then
            xWriter.WriteStartElement("metadata")
            ' Entries go out in the SortedList's key order.
            For Each key As String In _properties.Keys
                xWriter.WriteStartElement("entry")
                XMLMethods.SimpleNode(xWriter, "key", key)
                XMLMethods.SimpleNode(xWriter, "value", _properties(key))
                xWriter.WriteEndElement()
            Next
            xWriter.WriteEndElement()
        End If
    End Sub
    Protected Overridable Sub SaveResponseHistory(ByRef xWriter As System.Xml.XmlWriter)
        If _responseHistory.Count > 0 Then
            xWriter.WriteStartElement("responsehistory")
            Dim iID As Integer
            For Each rh In _responseHistory.Values
                iID += 1
                xWriter.WriteStartElement("entry")
                ' For anonymous questions the device ID is replaced by a running counter starting
                ' at 1, so reloaded history is keyed by those counters.
                If Anonymous Then
                    XMLMethods.SimpleNode(xWriter, "deviceid", iID)
                Else
                    XMLMethods.SimpleNode(xWriter, "deviceid", rh.DeviceID)
                End If
                xWriter.WriteStartElement("responses")
                For Each r As ResponseEntry In rh.ar
                    xWriter.WriteStartElement("response")

                    XMLMethods.SimpleNode(xWriter, "elapsed", CLng(Math.Floor((r._time - StartTime).TotalMilliseconds)))
                    XMLMethods.SimpleNode(xWriter, "responsestring", r._response)
                    xWriter.WriteEndElement()   'response
                Next
                xWriter.WriteEndElement()   'responses
                xWriter.WriteEndElement()   'entry
            Next
            xWriter.WriteEndElement()
        End If
    End Sub
    Protected Sub LoadRationale(srData As XmlReader)
        ' Reads before dispatching, so the loop starts on the rationale start tag and ends on its
        ' end tag; the final Read moves past it.
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "rationale"
            srData.Read()
            Select Case srData.Name
                Case "rationaletext"
                    TextRationale = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "rationalehtml"
                    HTMLRationale = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "files"
                    LoadFiles(srData)
            End Select
        End While
        ' An HTML rationale of Nothing, "" or "0" counts as empty here. The copy writes the field
        ' directly and raises no change event.
        If _textRationale <> "" And (_htmlRationale = "" Or _htmlRationale = String.Empty Or _htmlRationale = "0") Then
            _htmlRationale = _textRationale
        End If
        srData.Read()
    End Sub

    Protected Overridable Sub SaveWager(ByRef xWriter As XmlWriter)
        ' With no wager nothing is written, and LoadChild's wagering case then does not run on
        ' reload.
        If _Wager IsNot Nothing Then
            _Wager.Save(xWriter)
        End If
    End Sub

End Class
