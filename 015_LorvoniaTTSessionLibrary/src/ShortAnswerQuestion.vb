' Holds a short-answer question whose typed responses are scored against a list of keywords and
' tallied into grouped results. AddResponse records or updates one response per normalized device
' ID. InternalScore sets each response's state and points from the keyword list and ScoringInfo.
' GetResults groups responses by their text for reporting. Save and Load write and read the
' "shortanswer" XML element, including the keywords. Every keyword edit goes through AddKeyword,
' which splits, trims and de-duplicates the text and raises the parent session's question-changed
' event.
Imports Turning
Imports System.Xml

Public Class ShortAnswerQuestion
    Inherits TTQuestion

#Region "Instance Variables"

    ''' <summary>
    ''' Keyword list kept trimmed and free of duplicates by AddKeyword; an empty list means
    ''' responses are scored only from KeywordValueType.
    ''' </summary>
    Friend _keywords As List(Of String)
    Private _IsCaseSensitive As Boolean
    Private _IsWordCloud As Boolean

#End Region

#Region "Instance Properties"

    Public Property IsCaseSensitive() As Boolean
        Get
            Return _IsCaseSensitive
        End Get
        Set(ByVal value As Boolean)
            _IsCaseSensitive = value
        End Set
    End Property

    Public Property IsWordCloud() As Boolean
        Get
            Return _IsWordCloud
        End Get
        Set(ByVal value As Boolean)
            _IsWordCloud = value
        End Set
    End Property

    ''' <summary>
    ''' Only questions whose KeywordValueType is Correct have a maximum; the larger of the correct
    ''' and incorrect values is used, floored at zero.
    ''' </summary>
    Public Overrides ReadOnly Property MaxPoints As Double
        Get
            Select Case ScoringInfo.KeywordValueType
                Case TTValueType.Correct
                    Dim retVal As Double = Me.ScoringInfo.Correct
                    ' For example, with Correct 2 and Incorrect 4 the maximum is 4, and with
                    ' Correct -1 and Incorrect -3 the maximum becomes -1 and is then raised to 0.
                    If retVal < Me.ScoringInfo.Incorrect Then retVal = Me.ScoringInfo.Incorrect
                    If retVal < 0 Then retVal = 0
                    Return retVal
                Case Else
                    Return 0
            End Select
        End Get
    End Property

#End Region

#Region "Public Methods"
    Public Overrides Function AddResponse(ByVal deviceID As String, ByVal response As String, ByVal timeStamp As Date) As TTResponse
        Me.Asked = True
        ' The device ID is normalized before any lookup, so the same key is used for _responses,
        ' the session's responders and the history.
        deviceID = PublicMethods.LTrimZeros(deviceID)

        If _responses.ContainsKey(deviceID) Then
            ' When only the first response counts, a later response is dropped without even a
            ' history entry.
            If Me.FirstResponseOnly Then Return Nothing
            'This adds the response to ResponseHistory (_responseHistory)
            Me.AddResponseEntry(deviceID, response, timeStamp)

            ' In Visual Basic, Nothing compares equal to String.Empty, so a null response also
            ' takes the else branch and leaves the existing answer unchanged.
            If response <> String.Empty Then
                Dim oExistingResponse As TTResponse = _responses.Item(deviceID)
                oExistingResponse.Response = response.Trim
                oExistingResponse.Time = timeStamp
                Return oExistingResponse
            Else
                'Cannot create a new blank response here
                'AddResponse-type functions create blank responses, but they do so directly
                Return _responses.Item(deviceID)
            End If
        End If

        'At this point, you know that the response is not one to be ignored
        If Not String.IsNullOrEmpty(response) Then
            'This adds the response to ResponseHistory (_responseHistory)
            Me.AddResponseEntry(deviceID, response, timeStamp)

            ' The responder dictionary is keyed by the same normalized ID, so the check must come
            ' after normalization.
            If Not Me.Parent._responders.ContainsKey(deviceID) Then Me.AddResponder(deviceID)

            Dim oNewResponse As TTResponse = Me.GetNewResponseObject
            oNewResponse.Responder = Me.AddResponder(deviceID)
            oNewResponse.Question = Me
            oNewResponse.Response = response.Trim

            ' The responder indexes responses by question key, so any earlier entry for this
            ' question is replaced.
            If oNewResponse.Responder._responses.ContainsKey(Me.Key) Then
                oNewResponse.Responder._responses.Item(Me.Key) = oNewResponse
            Else
                oNewResponse.Responder._responses.Add(Me.Key, oNewResponse)
            End If
            oNewResponse.Time = timeStamp

            ' Add cannot hit a duplicate key here, because an existing device ID returned earlier.
            _responses.Add(deviceID, oNewResponse)

            Return oNewResponse
        End If
        ' An empty or null first response creates nothing and records no history.
        Return Nothing
    End Function

    Public Overrides ReadOnly Property IsGraded As Boolean
        Get
            Return (ScoringInfo.KeywordValueType <> TTValueType.NoValue)
        End Get
    End Property

    ''' <summary>
    ''' With bQuestionList True only the question definition is written, and responses, history and
    ''' wager are left out.
    ''' </summary>
    Public Overrides Sub Save(ByRef xWriter As XmlWriter, Optional ByVal bQuestionList As Boolean = False)
        xWriter.WriteStartElement("shortanswer")

        Me.SaveChildren(xWriter, bQuestionList)

        If _files.Count > 0 Then SaveFiles(xWriter, _files)
        If Me.Standards.Count > 0 Then Me.SaveStandards(xWriter)

        'Scoring Info
        XMLMethods.SimpleNode(xWriter, "correctvalue", _scoringInfo.Correct)
        XMLMethods.SimpleNode(xWriter, "incorrectvalue", _scoringInfo.Incorrect)
        XMLMethods.ConditionalNode(xWriter, "correctanswerindicator", Me.UseCorrectAnswerIndicator)
        XMLMethods.ConditionalNode(xWriter, "speedscoring", _scoringInfo.SpeedScoring)
        XMLMethods.SimpleNode(xWriter, "keywordvaluetype", CType(_scoringInfo.KeywordValueType, String))

        XMLMethods.ConditionalNode(xWriter, "casesensitive", _IsCaseSensitive)
        XMLMethods.ConditionalNode(xWriter, "wordcloud", _IsWordCloud)

        ' The keywords element is written only when at least one keyword exists, which is why
        ' LoadKeywords must accept its absence or emptiness.
        If _keywords.Count > 0 Then
            xWriter.WriteStartElement("keywords")
            For Each _keyword As String In _keywords
                XMLMethods.SimpleNode(xWriter, "keyword", _keyword)
            Next
            xWriter.WriteEndElement()
        End If

        If Not bQuestionList Then
            Me.SaveResponses(xWriter)
            Me.SaveResponseHistory(xWriter)
            Me.SaveWager(xWriter)
        End If

        Me.SaveMetadata(xWriter)

        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Expects the reader to be on the keywords start tag. It reads each keyword child until the
    ''' matching end tag and discards unknown children.
    ''' </summary>
    Protected Sub LoadKeywords(ByVal srData As XmlReader)
        'Make sure this isn't an empty node
        If Not srData.IsEmptyElement Then
            srData.Read()
            XMLMethods.EatWhiteSpace(srData)
            While srData.NodeType <> Xml.XmlNodeType.EndElement OrElse _
                                srData.Name <> "keywords"
                Select Case srData.Name
                    Case "keyword"
                        AddKeyword(XMLMethods.ReadXMLString(srData))
                    Case Else
                        XMLMethods.DestroyUnknownNode(srData)
                End Select
                XMLMethods.EatWhiteSpace(srData)
            End While
        End If
        ' This final Read moves past either the keywords end tag or a self-closing empty element,
        ' so the caller's loop resumes on the next sibling.
        srData.Read()
    End Sub

    Public Overrides Sub Load(ByVal srData As System.Xml.XmlReader)
        srData.Read()
        While srData.NodeType <> XmlNodeType.EndElement AndAlso _
                        srData.Name <> "shortanswer"
            Select Case srData.Name
                Case "keywordvaluetype"
                    ' The value type is stored as its integer value and cast back to TTValueType.
                    ScoringInfo.KeywordValueType = CType(XMLMethods.ReadXMLInteger(srData), TTValueType)
                Case "casesensitive"
                    _IsCaseSensitive = XMLMethods.ReadXMLBoolean(srData)
                Case "wordcloud"
                    _IsWordCloud = XMLMethods.ReadXMLBoolean(srData)
                Case "keywords"
                    LoadKeywords(srData)
                Case Else
                    ' Elements not specific to short answers, such as text, scoring values and
                    ' responses, go to the base class.
                    MyBase.LoadChild(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        End While
        ' Consumes the closing shortanswer tag so the enclosing reader continues after this
        ' question.
        srData.Read()
    End Sub

#End Region

    Public Overrides ReadOnly Property TPQuestionType() As TTQuestionType
        Get
            Return TTQuestionType.ShortAnswer
        End Get
    End Property

    Public Overrides ReadOnly Property BaseQuestionType() As TTQuestionType
        Get
            Return TTQuestionType.ShortAnswer
        End Get
    End Property

#Region "Constructor"
    Public Sub New(ByVal oParent As TTSession)
        MyBase.New(oParent)
        _keywords = New List(Of String)
        Me.IsCaseSensitive = False
        Me.IsWordCloud = False
    End Sub
#End Region

#Region "Keywords"

    Public Overrides Function GetResults() As TTResults
        Return GetResults(Nothing)
    End Function
    ''' <summary>
    ''' Passing Nothing for oList uses GetRestrictedResponseSet with no participant filter.
    ''' </summary>
    Public Overrides Function GetResults(ByVal oList As ICollection(Of TTParticipant)) As TTResults
        ' Keyed by answer text, so results come out sorted by that text.
        Dim _retList As SortedList(Of String, TTResult) = New SortedList(Of String, TTResult)
        Dim oResponse As TTResponse
        Dim oResult As TTResult
        Dim _currentTotal As Double = 0

        Dim retVal As New TTResults
        retVal.Title = Me.Text
        Dim sAnswer As String = String.Empty

        For Each oResponse In GetRestrictedResponseSet(oList)
            If IsCaseSensitive Then
                sAnswer = oResponse.Response
            Else
                ' Without case sensitivity, answers are upper-cased, so "Cat" and "cat" fall into
                ' one result keyed "CAT".
                sAnswer = UCase(oResponse.Response)
            End If
            If Not _retList.ContainsKey(sAnswer) Then
                oResult = New TTResult(sAnswer, Nothing, 0)
                oResult.Key = sAnswer
                _retList.Add(sAnswer, oResult)
                ' A group takes its state from the first response that created it.
                oResult.ValueType = oResponse.State
            End If
            ' Counts add voting weight, not response numbers. Three responses weighted 1, 1 and
            ' 0.5 give a count of 2.5.
            _retList.Item(sAnswer).Count += oResponse.VotingWeight
            _currentTotal += oResponse.VotingWeight
            ' TotalCorrect counts responses, not weight.
            If oResponse.State = TTValueType.Correct Then retVal.TotalCorrect += 1
        Next

        For Each oResult In _retList.Values
            retVal.AddResult(oResult.Key, oResult)
        Next
        ' Keywords are joined with semicolons, so keywords "red" and "blue" give "red;blue".
        retVal.CorrectValues = Join(_keywords.ToArray, ";")

        retVal.Participants = GetParticipantListCount(oList)
        ' CType rounds the weighted total to an integer using banker's rounding, so 2.5 becomes 2
        ' and 3.5 becomes 4.
        retVal.Responders = CType(_currentTotal, Integer)
        retVal.Responses = CType(_currentTotal, Integer)
        retVal.IsCaseSensitive = IsCaseSensitive
        Return retVal
    End Function

    ''' <summary>
    ''' Sets the response's state and points directly through its fields and returns the points. A
    ''' response matching no keyword gets the incorrect value.
    ''' </summary>
    Friend Overrides Function InternalScore(ByVal Response As TTResponse) As Double
        ' With no keywords, the KeywordValueType decides alike for every response, whatever its
        ' text.
        If _keywords.Count = 0 Then
            'No keywords set up, just check for marked response
            Select Case ScoringInfo.KeywordValueType
                Case TTValueType.Correct
                    Response.State = TTValueType.Correct
                    Response._points = ScoringInfo.Correct
                Case TTValueType.Incorrect
                    Response.State = TTValueType.Incorrect
                    Response._points = ScoringInfo.Incorrect
                Case TTValueType.NoValue
                    Response.State = TTValueType.NoValue
                    Response._points = 0
                Case Else
                    Response.State = TTValueType.NoValue
                    Response._points = 0
            End Select
            Return Response.Points
        End If

        If ScoringInfo.KeywordValueType = TTValueType.NoValue Then
            'Keywords set up, but mark them as not set - shouldn't get here
            Response.State = TTValueType.NoValue
            Response._points = 0
            Return Response.Points
        End If

        For Each _keyword As String In _keywords
            ' The whole response must equal a keyword, ignoring case unless the question is case
            ' sensitive; the first match wins. With keyword "Paris", "paris" matches when
            ' case-insensitive, and "Paris, France" never does.
            If String.Compare(_keyword, Response.Response, Not _IsCaseSensitive) = 0 Then
                Response.State = TTValueType.Correct
                Response._points = ScoringInfo.Correct
                Return Response.Points
            End If
        Next

        Response.State = TTValueType.Incorrect
        Response._points = ScoringInfo.Incorrect
        Return Response.Points
    End Function

    Public Overloads ReadOnly Property Keywords() As IEnumerable(Of String)
        Get
            Return _keywords
        End Get
    End Property

    ''' <summary>
    ''' An out-of-range index returns Nothing instead of throwing.
    ''' </summary>
    Public Overloads ReadOnly Property Keywords(ByVal keywordsIndex As Integer) As String
        Get
            If keywordsIndex < 0 OrElse keywordsIndex >= _keywords.Count Then Return Nothing
            Return _keywords(keywordsIndex)
        End Get
    End Property

    Public ReadOnly Property KeywordCount As Integer
        Get
            Return _keywords.Count
        End Get
    End Property

    ''' <summary>
    ''' Null or blank text is ignored without raising a change event.
    ''' </summary>
    Public Sub AddKeyword(ByVal sKeyword As String)
        If sKeyword Is Nothing OrElse Trim(sKeyword) = String.Empty Then Exit Sub
        ' Text containing the localized separator is split, and each piece goes back through
        ' AddKeyword, so pieces are trimmed and de-duplicated one by one.
        If sKeyword.Contains(My.Resources.Localization.KeywordSeperator) Then
            Dim sArray() As String = Split(sKeyword, Trim(My.Resources.Localization.KeywordSeperator))
            For Each sKeyword In sArray
                AddKeyword(sKeyword)
            Next
            ' Each recursive call raises its own change event, and this raises one more for the
            ' whole batch.
            Parent.RaiseQuestionChanged(Me)
            Exit Sub
        End If
        sKeyword = sKeyword.Trim
        Dim i As Integer

        ' Duplicates found by StrComp are not added, but the change event is still raised.
        For i = 0 To _keywords.Count - 1
            If StrComp(_keywords.Item(i), sKeyword) = 0 Then
                Parent.RaiseQuestionChanged(Me)
                Exit Sub
            End If
        Next
        _keywords.Add(sKeyword)
        Parent.RaiseQuestionChanged(Me)
    End Sub

    ''' <summary>
    ''' The index must lie within the list; List.RemoveAt throws otherwise.
    ''' </summary>
    Public Sub RemoveKeyword(keywordsIndex As Integer)
        _keywords.RemoveAt(keywordsIndex)
        Parent.RaiseQuestionChanged(Me)
    End Sub

    Public Sub ClearKeywords()
        _keywords.Clear()
        Parent.RaiseQuestionChanged(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch through AddKeyword, so the same splitting and de-duplication
    ''' apply. A Nothing array leaves the list empty.
    ''' </summary>
    Public Sub SetKeywords(ByVal saKeywords() As String)
        Dim keyword As String
        _keywords.Clear()
        If saKeywords Is Nothing = False Then
            For Each keyword In saKeywords
                Me.AddKeyword(keyword)
            Next
        End If
        Me.NotifyPropertyChanged("Keywords")
    End Sub

#End Region

    ''' <summary>
    ''' Adds up the result counts whose names equal each keyword in turn, giving the weighted number
    ''' of matching responses in the results.
    ''' </summary>
    Public Function GetMatchCount(ByVal results As TTResults) As Integer
        Dim resultCount As Integer = 0
        For Each _result As String In Me.Keywords
            resultCount += results.ResultByName(_result).Count
        Next
        Return resultCount
    End Function
End Class
