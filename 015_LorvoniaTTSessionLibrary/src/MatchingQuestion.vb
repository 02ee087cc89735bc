' Holds a matching question, in which every match item is paired with one of the question's
' answers, and a participant's response string gives one answer digit per item, in item order. The
' match list is sized by ResponseLimit. It is persisted inside the question's XML after the
' answers, because matches refer to answers by GUID. AddResponse builds and trims response strings
' under a semaphore, and InternalScore and GetResults decode each character back into an answer
' index. M2MResponse is a separate response type that keeps a forward-linked list of value changes
' by period, with a cursor for repeated period queries.
Imports System.Text
Imports System.Xml
Imports System.Threading

Public Class MatchingQuestion
    Inherits MultiChoiceQuestion

    ''' <summary>
    ''' Shared by every instance; placeholder text for new match slots and for HTML output when a
    ''' match has neither HTML nor text.
    ''' </summary>
    Protected Shared _emptyMatchText As String = My.Resources.Localization.EmptyMatchText
    Public ReadOnly Property EmptyMatchText As String
        Get
            Return _emptyMatchText
        End Get
    End Property

    Public Sub New(ByVal oParent As TTSession)
        MyBase.New(oParent)
    End Sub

    Private _matches As List(Of MatchAnswer)
    ''' <summary>
    ''' _matches stays Nothing until this setter first runs, so the indexer, Matches, MatchCount and
    ''' the scoring members depend on ResponseLimit having been set.
    ''' </summary>
    Public Overrides Property ResponseLimit() As Integer
        Get
            Return MyBase.ResponseLimit
        End Get
        Set(ByVal value As Integer)
            If _matches Is Nothing Then
                _matches = New List(Of MatchAnswer)
            End If

            ' Grows with empty placeholder matches or trims from the end, so existing pairings
            ' keep their positions. For example, going from 3 to 5 appends two empty matches, and
            ' going from 5 to 2 drops the last three.
            While _matches.Count < value
                _matches.Add(New MatchAnswer(Me, _emptyMatchText))
            End While

            While _matches.Count > value
                _matches.RemoveAt(_matches.Count - 1)
            End While
            MyBase.ResponseLimit = value
        End Set
    End Property

    ''' <summary>
    ''' Only the "matches" element is handled here. Every other child goes to the base loader, and
    ''' the result is always True.
    ''' </summary>
    Protected Overrides Function LoadChild(srData As XmlReader) As Boolean
        Select Case srData.Name

            Case "matches"
                LoadMatches(srData)

            Case Else
                MyBase.LoadChild(srData)

        End Select

        Return True
    End Function

    ''' <summary>
    ''' Assumes the reader is on the opening "matching" element. It reads children until the
    ''' matching end tag and then consumes that tag, leaving the reader on the next node.
    ''' </summary>
    Public Overrides Sub Load(srData As XmlReader)
        srData.Read()
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "matching"
            LoadChild(srData)
            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub


    ''' <summary>
    ''' Returns Nothing, rather than throwing, for an index outside the current list.
    ''' </summary>
    Default ReadOnly Property Match(matchIndex As Integer) As MatchAnswer
        Get
            If matchIndex < 0 OrElse matchIndex >= _matches.Count Then
                Return Nothing
            End If

            Return _matches(matchIndex)
        End Get
    End Property

    Public ReadOnly Property Matches As IEnumerable(Of MatchAnswer)
        Get
            Return _matches
        End Get
    End Property

    Public ReadOnly Property MatchCount As Integer
        Get
            Return _matches.Count
        End Get
    End Property

    ''' <summary>
    ''' Fills an existing slot only. It returns False for an out-of-range index, so the caller can
    ''' tell whether anything was stored.
    ''' </summary>
    Public Function SetMatch(ByVal matchIndex As Integer, ByVal sText As String, ByVal sHTML As String, ByVal oAnswer As TTAnswer) As Boolean
        If matchIndex < 0 OrElse matchIndex >= _matches.Count Then
            Return False
        End If

        _matches(matchIndex).Text = sText
        _matches(matchIndex).HTML = sHTML
        _matches(matchIndex).Answer = oAnswer

        Return True
    End Function

    ''' <summary>
    ''' Refuses to go below two matches. It sets the base ResponseLimit directly, bypassing the
    ''' overriding setter, because the list has already been shortened by the removal.
    ''' </summary>
    Public Function DeleteMatch(ByVal matchIndex As Integer) As Boolean
        If _matches.Count > 2 AndAlso matchIndex < _matches.Count Then
            _matches.RemoveAt(matchIndex)
            MyBase.ResponseLimit = _matches.Count
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Empties the list but leaves ResponseLimit unchanged.
    ''' </summary>
    Public Sub ClearMatches()
        _matches.Clear()
    End Sub

    ''' <summary>
    ''' All-or-nothing uses the larger of the correct and incorrect values. Otherwise it sums, per
    ''' match, the larger of that match's score and the incorrect value. Either way the result is
    ''' floored at 0. Example: three matches scoring 2 with incorrect set to -1 give 6.
    ''' </summary>
    Public Overrides ReadOnly Property MaxPoints As Double
        Get
            Dim iScore As Double = 0

            If AllOrNothingScoring Then
                iScore = CType(IIf(ScoringInfo.Correct > ScoringInfo.Incorrect, ScoringInfo.Correct, ScoringInfo.Incorrect), Double)
                Return CType(IIf(iScore > 0, iScore, 0), Double)
            End If

            For Each oMatch As MatchAnswer In _matches
                iScore += CType(IIf(oMatch.Score > _scoringInfo.Incorrect, oMatch.Score, _scoringInfo.Incorrect), Double)
            Next

            Return CType(IIf(iScore > 0, iScore, 0), Double)
        End Get
    End Property

    Public Overrides ReadOnly Property TPQuestionType As TTQuestionType
        Get
            Return TTQuestionType.Matching
        End Get
    End Property

    ''' <summary>
    ''' Serializes AddResponse across threads so the shared response dictionaries and response
    ''' strings are not updated concurrently.
    ''' </summary>
    Dim oResponseLock As Semaphore = New Semaphore(1, 1)

    Public Overrides Function AddResponse(deviceID As String, response As String, timeStamp As Date) As TTResponse
        Asked = True

        Static bResponseLock As Boolean = False
        Dim oResponse As TTResponse
        If Not bResponseLock Then
            bResponseLock = True
        End If

        ' The device ID is normalized before any lookup, so all dictionaries below use the same
        ' key form.
        deviceID = PublicMethods.LTrimZeros(deviceID)
        oResponseLock.WaitOne()
        AddResponseEntry(deviceID, response, timeStamp)

        ' The Finally releases the semaphore on every exit path, including the early Returns. Any
        ' exception inside the Try is swallowed, and the call then returns Nothing.
        Try
            Dim sResponse As String = String.Empty

            ' A Nothing response clears an existing response's text and refreshes its time,
            ' without removing it.
            If response Is Nothing Then
                If _responses.ContainsKey(deviceID) = True Then
                    oResponse = _responses(deviceID)
                    oResponse.Response = String.Empty
                    oResponse.Time = timeStamp
                End If
                Return Nothing
            End If

            ' Every character must be in Valid. One bad character hands the whole original input
            ' to DealWithInvalid instead of keeping the valid part.
            For iIndex As Integer = 0 To response.Length - 1
                If Valid.Contains(response(iIndex)) Then
                    sResponse += response(iIndex)
                Else
                    Return DealWithInvalid(deviceID, response, timeStamp)
                End If
            Next

            If sResponse = String.Empty Then
                Return Nothing
            End If

            If _responses.ContainsKey(deviceID) = True Then
                oResponse = _responses(deviceID)
            Else
                If Parent._responders.ContainsKey(deviceID) = False Then
                    AddResponder(deviceID)
                End If
                ' The new response object is registered both in this question's dictionary, keyed
                ' by device, and in the responder's dictionary, keyed by this question's key,
                ' replacing any older entry there.
                oResponse = GetNewResponseObject()
                oResponse.Responder = AddResponder(deviceID)
                oResponse.Question = Me
                oResponse.Response = String.Empty
                _responses.Add(deviceID, oResponse)
                If oResponse.Responder._responses.ContainsKey(Me.Key) Then
                    oResponse.Responder._responses(Me.Key) = oResponse
                Else
                    oResponse.Responder._responses.Add(Me.Key, oResponse)
                End If
            End If

            ' New characters are appended and only the rightmost ResponseLimit characters are
            ' kept. With a limit of 3, an existing "12" plus incoming "34" gives "1234" and then
            ' "234".
            oResponse.Response = Right(oResponse.Response & sResponse, ResponseLimit)
            oResponse.Time = timeStamp
            Return oResponse
        Catch
        Finally
            oResponseLock.Release()
            bResponseLock = False
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Character i of the response is the answer chosen for match i. A digit is converted with Asc
    ''' - 48. For any bullet style other than NUMERIC_ZERO, 1 is subtracted and '0' wraps to index
    ''' 9. So "3" selects answer index 2, and "0" selects index 9.
    ''' </summary>
    Friend Overrides Function InternalScore(response As TTResponse) As Double
        Dim fReturnScore As Double = 0
        Dim agg As TTValueType = TTValueType.NoValue
        Dim itemIndex As Integer = 0
        Dim goodMatches As Integer = 0

        For Each cValue As Char In response.Response
            Dim intValue As Integer = Asc(cValue) - 48
            If BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
                intValue -= 1

                If (intValue = -1) Then intValue = 9
            End If

            ' A digit that names no answer, or a response longer than the match list, marks the
            ' whole response invalid with 0 points and NoValue state.
            If intValue < 0 OrElse intValue > _answers.Count - 1 Then
                response.Invalid = True
                response._points = 0
                response.State = TTValueType.NoValue
                Return 0
            End If

            If itemIndex >= _matches.Count Then
                response.Invalid = True
                response._points = 0
                response.State = TTValueType.NoValue
                Return 0
            End If

            If _matches(itemIndex).Answer Is _answers(intValue) Then
                goodMatches += 1
                fReturnScore += _matches(itemIndex).Score
                ' agg becomes Correct only while no mismatch has been seen. One Incorrect is never
                ' undone by later correct matches.
                If agg = TTValueType.NoValue Then
                    agg = TTValueType.Correct
                End If
            Else
                agg = TTValueType.Incorrect
                fReturnScore += _scoringInfo.Incorrect
            End If

            itemIndex += 1
        Next

        ' Matches left unanswered by a short response count as incorrect. For example, "12"
        ' against four matches adds the incorrect value twice.
        While itemIndex < _matches.Count
            agg = TTValueType.Incorrect
            fReturnScore += _scoringInfo.Incorrect
            itemIndex += 1
        End While


        ' Under all-or-nothing scoring, only the aggregate state matters. If agg is still NoValue,
        ' which needs an empty response and no matches, _points is left as it was.
        If AllOrNothingScoring Then
            If agg = TTValueType.Correct Then
                response._points = _scoringInfo.Correct
            ElseIf agg = TTValueType.Incorrect Then
                response._points = _scoringInfo.Incorrect
            End If
        Else
            response._points = fReturnScore
        End If

        response.State = agg
        response.GoodMatches = goodMatches
        Return response._points
    End Function

    Public Overrides Function GetResults() As TTResults
        Return GetResults(Nothing)
    End Function

    ''' <summary>
    ''' Builds one result row per match slot, keyed by match text. Each row counts the voting weight
    ''' of responses that paired that slot with its correct answer. Passing Nothing means no
    ''' participant restriction is given to GetRestrictedResponseSet.
    ''' </summary>
    Public Overrides Function GetResults(oList As ICollection(Of TTParticipant)) As TTResults
        Dim oResponse As TTResponse
        Dim iAnswer As Integer
        Dim iItem As Integer = 0
        Dim iWeightedResponses As Double = 0
        Dim iTotalResponses As Integer = 0

        GetResults = New TTResults
        GetResults.Title = Me.Text

        Dim sBullet As String
        For iIndex As Integer = 0 To ResponseLimit - 1
            ' Row titles show the bullet of the correct answer, looked up by its position in
            ' _answers, followed by the match text.
            sBullet = Me.GetBullet(_answers.IndexOf(Me(iIndex).Answer))
            GetResults.AddResult(Me(iIndex).Text, New TTResult("(" & sBullet & ") " & Me(iIndex).Text))
        Next

        For Each oResponse In GetRestrictedResponseSet(oList)
            iItem = 0
            For Each cValue As Char In oResponse.Response
                ' Uses the same digit decoding as InternalScore, so counts agree with scoring.
                iAnswer = Asc(cValue) - 48
                If BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
                    iAnswer -= 1

                    If (iAnswer = -1) Then iAnswer = 9
                End If

                ' Crash fix
                If iItem < _matches.Count AndAlso iAnswer < _answers.Count Then
                    If _matches(iItem).Answer Is _answers(iAnswer) Then
                        GetResults.Result(iItem).Count += oResponse.VotingWeight
                    End If
                End If
                iItem += 1
            Next


            iWeightedResponses += oResponse.VotingWeight
            ' Every weighted responder counts as ResponseLimit responses, whatever the length of
            ' the actual string. CInt rounds the product.
            iTotalResponses += CInt(oResponse.VotingWeight * ResponseLimit)
        Next
        GetResults.Participants = GetParticipantListCount(oList)
        GetResults.Responders = CInt(iWeightedResponses)
        GetResults.Responses = iTotalResponses
    End Function

    Public Overrides ReadOnly Property IsGraded As Boolean
        Get
            Return True
        End Get
    End Property

#Region " Save "
    ''' <summary>
    ''' Each match is written as text, HTML, the answer GUID, a constant Correct valuetype, a
    ''' manualvalue only when overridden, and its files when there are any.
    ''' </summary>
    Private Sub SaveMatches(ByRef xWriter As System.Xml.XmlWriter)
        xWriter.WriteStartElement("matches")

        For iIndex = 0 To _matches.Count - 1
            xWriter.WriteStartElement("match")

            XMLMethods.SimpleNode(xWriter, "matchtext", _matches(iIndex).Text)
            XMLMethods.SimpleNode(xWriter, "matchhtml", _matches(iIndex).HTML)
            ' A match with no answer is permanently assigned the first answer before saving. This
            ' requires at least one answer to exist.
            If _matches(iIndex).Answer Is Nothing Then
                _matches(iIndex).Answer = _answers(0)
                XMLMethods.SimpleNode(xWriter, "answer", PublicMethods.ShowGUID(_matches(iIndex).Answer.ID))
            Else
                XMLMethods.SimpleNode(xWriter, "answer", PublicMethods.ShowGUID(_matches(iIndex).Answer.ID))
            End If
            XMLMethods.SimpleNode(xWriter, "valuetype", TTValueType.Correct)
            If _matches(iIndex).IsOverriden = True Then
                XMLMethods.SimpleNode(xWriter, "manualvalue", _matches(iIndex).Score)
            End If

            If _matches(iIndex)._files.Count > 0 Then
                SaveFiles(xWriter, _matches(iIndex)._files)
            End If

            xWriter.WriteEndElement()
        Next

        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Fields are collected from child elements and committed only when the closing "match" tag
    ''' arrives. Then the buffers reset and iItem moves to the next slot.
    ''' </summary>
    Private Sub LoadMatches(srData As XmlReader)
        Dim sQuestionText As String = String.Empty
        Dim sQuestionHTML As String = String.Empty
        Dim sAnswerID As String = String.Empty
        Dim oAnswer As TTAnswer = Nothing
        Dim iItem As Integer = 0
        Dim qaValueType As TTValueType = Nothing
        Dim bIsOverridden As Boolean = False
        Dim dManualValue As Double = 0
        Dim files As New List(Of String)

        srData.Read()

        XMLMethods.EatWhiteSpace(srData)
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "matches"
            Select Case srData.Name
                Case "match"
                    If srData.NodeType = XmlNodeType.EndElement Then

                        ' A match whose answer GUID was absent or not found falls back to the
                        ' first answer, as SaveMatches does.
                        If oAnswer Is Nothing Then
                            oAnswer = _answers(0)
                        End If

                        ' Overrides and files are applied only if SetMatch accepted the slot. A
                        ' match beyond the current list size is therefore dropped.
                        If SetMatch(iItem, sQuestionText, sQuestionHTML, oAnswer) Then
                            If bIsOverridden = True Then
                                Me(iItem).SetOverride(dManualValue)
                            End If
                            Me(iItem)._files = files
                        End If

                        files = New List(Of String)

                        oAnswer = Nothing
                        sQuestionText = String.Empty
                        sQuestionHTML = String.Empty
                        bIsOverridden = False
                        dManualValue = 0
                        iItem = iItem + 1
                    End If

                    srData.Read()

                Case "matchtext"
                    sQuestionText = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))

                Case "matchhtml"
                    sQuestionHTML = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))

                Case "valuetype"
                    qaValueType = CType(XMLMethods.ReadXMLInteger(srData), TTValueType)

                Case "manualvalue"
                    bIsOverridden = True
                    dManualValue = XMLMethods.ReadXMLDouble(srData)

                ' The GUID is compared against the ShowGUID form of each answer. This only works
                ' when the answers were loaded earlier, which Save guarantees by writing answers
                ' before matches.
                Case "answer"
                    sAnswerID = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))

                    For i As Integer = 0 To _answers.Count - 1
                        If sAnswerID = PublicMethods.ShowGUID(_answers(i).ID) Then
                            oAnswer = _answers(i)
                            Exit For
                        End If
                    Next

                Case "files"
                    files = LoadFiles(srData)

                Case Else
                    XMLMethods.DestroyUnknownNode(srData)

            End Select

            XMLMethods.EatWhiteSpace(srData)
        End While

        srData.Read()

        ' Assigns the backing field rather than the property, so the list is not resized and
        ' ResponseLimit simply follows the loaded match count.
        If _matches.Count <> ResponseLimit Then
            _responseLimit = _matches.Count
        End If
    End Sub


    ''' <summary>
    ''' The order matters on reload: scoring values, responselimit and the answers come before
    ''' matches. Responses, history and wager are skipped when writing a question list.
    ''' </summary>
    Public Overrides Sub Save(ByRef xWriter As XmlWriter, Optional bQuestionList As Boolean = False)
        xWriter.WriteStartElement("matching")

        SaveChildren(xWriter, bQuestionList)

        If _files.Count > 0 Then
            SaveFiles(xWriter, _files)
        End If

        If Standards.Count > 0 Then
            SaveStandards(xWriter)
        End If

        XMLMethods.SimpleNode(xWriter, "correctvalue", _scoringInfo.Correct)
        XMLMethods.SimpleNode(xWriter, "incorrectvalue", _scoringInfo.Incorrect)
        XMLMethods.ConditionalNode(xWriter, "speedscoring", _scoringInfo.SpeedScoring)
        XMLMethods.SimpleNode(xWriter, "responselimit", ResponseLimit)
        XMLMethods.ConditionalNode(xWriter, "allowduplicates", AllowDuplicates)
        XMLMethods.SimpleNode(xWriter, "bulletstyle", CInt(Me.BulletStyle))
        XMLMethods.ConditionalNode(xWriter, "allornothingscoring", Me.AllOrNothingScoring)

        SaveAnswers(xWriter)
        SaveMatches(xWriter)

        If bQuestionList = False Then
            SaveResponses(xWriter)
            SaveResponseHistory(xWriter)
            SaveWager(xWriter)
        End If

        SaveMetadata(xWriter)

        xWriter.WriteEndElement()
    End Sub


#End Region

#Region " Members "
    ''' <summary>
    ''' The displayAnswers argument is not used here. The HTML is built from the question text plus
    ''' the two-column matching layout and then resolved to full paths by the parent.
    ''' </summary>
    Friend Overrides Function GenerateQuestionHTML(showCorrectAnswer As Boolean, displayAnswers() As TTAnswer) As String
        Dim sb = New StringBuilder

        Parent.BuildHTMLStart(sb)

        BuildHTMLQuestion(sb)

        BuildHTMLMatching(sb, showCorrectAnswer)

        Parent.BuildHTMLEnd(sb)
        Return Parent.ProcessHTMLForFullPath(sb.ToString)
    End Function

    ''' <summary>
    ''' Same layout as GenerateQuestionHTML, but the question's narrative, when found, is placed
    ''' first, and the parent's ResponseWare post-processing is used.
    ''' </summary>
    Friend Overrides Function GenerateResponseWareQuestionHTML(displayAnswers() As TTAnswer,
                                                               showCorrectAnswer As Boolean) As String
        Dim sb As New StringBuilder

        Parent.BuildHTMLStart(sb)
        Dim nar As TTNarrative = Parent.FindNarrative(_narrativeGUID)
        If nar IsNot Nothing Then
            nar.BuildHTMLNarrative(sb)
        End If

        BuildHTMLQuestion(sb)

        BuildHTMLMatching(sb, showCorrectAnswer)

        Parent.BuildHTMLEnd(sb)
        Return Parent.ProcessHTMLForResponseWare(sb.ToString)
    End Function


    ''' <summary>
    ''' Lays out two floating 45% columns: a table of numbered match items on the left, and the
    ''' answer table on the right.
    ''' </summary>
    Protected Sub BuildHTMLMatching(ByVal htmlOutput As StringBuilder, ByVal showCorrectAnswer As Boolean)
        Dim currentPadding As String
        Dim answerCell As String

        htmlOutput.AppendLine("<div style=""float: left; width: 45%; padding-right: 10px;"">")
        htmlOutput.AppendLine("<table style=""width: 100%; table-layout:fixed;"">")


        currentPadding = "'padding-left:0.5em; padding-bottom: 14px; font-family: " _
            & Parent.Template.AnswerFont & "; font-size: " & Parent.Template.AnswerFontSize & "px;'"
        ' The bullet column is 1.8em wide only when there are exactly ten matches and the style is
        ' not NUMERIC_ZERO. Every other case uses 1.3em.
        If Me.MatchCount = 10 AndAlso Me.BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
            answerCell = "'vertical-align: top; text-align:right; font-size: " _
                & Parent.Template.AnswerFontSize & "px;width:1.8em;'"
        Else
            answerCell = "'vertical-align: top; text-align:right; font-size: " _
                & Parent.Template.AnswerFontSize & "px;width:1.3em;'"
        End If
        For idx As Integer = 0 To MatchCount - 1
            htmlOutput.AppendLine("<tr>")
            htmlOutput.AppendLine("<td style=" & answerCell & ">")
            htmlOutput.AppendLine(GetMatchBullet(idx) & ". </td>")
            ' HTML wins over plain text, and the shared placeholder is used when both are empty.
            If Me.Match(idx).HTML <> String.Empty Then
                htmlOutput.AppendLine("<td style=" & currentPadding & ">")
                htmlOutput.AppendLine(Me.Match(idx).HTML)
            ElseIf Me.Match(idx).Text <> String.Empty Then
                htmlOutput.AppendLine("<td style=" & currentPadding & ">")
                htmlOutput.AppendLine(Me.Match(idx).Text)
            Else
                htmlOutput.AppendLine("<td style=" & currentPadding & ">")
                htmlOutput.AppendLine(_emptyMatchText)
            End If
            htmlOutput.AppendLine("</td>")
            htmlOutput.AppendLine("</tr>")
        Next
        htmlOutput.AppendLine("</table>")
        htmlOutput.AppendLine("</div>")
        htmlOutput.AppendLine("<div class='TPAnswer' style=""float: left; width: 45%;"">")
        BuildHTMLAnswerTable(htmlOutput, _answers.ToArray, False)
        htmlOutput.AppendLine("</div>")
    End Sub

    Public Overrides Function GetQuestionHTML(Optional ByVal showCorrectAnswer As Boolean = True) As String
        Return GenerateQuestionHTML(showCorrectAnswer, _answers.ToArray)
    End Function


    ''' <summary>
    ''' Match labels come from a different bullet table depending on whether answers use an
    ''' alphabetic style. Out-of-range indexes are not guarded.
    ''' </summary>
    Public Function GetMatchBullet(matchIndex As Integer) As String
        If Me.BulletStyle = TTBulletStyle.ALPHA_UPPER OrElse Me.BulletStyle = TTBulletStyle.ALPHA_LOWER Then
            Return _bulletNormal(matchIndex)
        Else
            Return _bulletUpperAlpha(matchIndex)
        End If
    End Function

    ''' <summary>
    ''' One match slot. It holds display text and HTML, the paired answer, an optional score
    ''' override, and attached file paths.
    ''' </summary>
    Public Class MatchAnswer
        Private ReadOnly _parent As TTQuestion = Nothing
        Private _text As String = String.Empty
        Private _html As String = String.Empty
        Private _answer As TTAnswer = Nothing
        Private _advScore As Double = 0
        Private _isOverridden As Boolean = False

        Friend _files As New List(Of String)

        Friend Sub New(parent As TTQuestion, Optional text As String = "", Optional html As String = "")
            _parent = parent
            _text = text
            _html = html
        End Sub

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(value As String)
                ' The change notification is raised on the owning question, and only when the
                ' value actually changes.
                If _text <> value Then
                    _text = value
                    _parent.NotifyPropertyChanged("Matches")
                End If
            End Set
        End Property

        Public Property HTML() As String
            Get
                Return _html
            End Get
            Set(ByVal value As String)
                If _html <> value Then
                    _html = value
                    _parent.NotifyPropertyChanged("Matches")
                End If
            End Set
        End Property

        Public ReadOnly Property HTMLWithFullImagePaths()
            Get
                Return Common.ConvertImagePathsToFull(HTML, _parent.Parent.WorkingDirectory, False)
            End Get
        End Property

        Public Property Answer() As TTAnswer
            Get
                Return _answer
            End Get
            Set(value As TTAnswer)
                ' Compares by reference, so assigning the same answer object raises no
                ' notification.
                If _answer IsNot value Then
                    _answer = value
                    _parent.NotifyPropertyChanged("Matches")
                End If
            End Set
        End Property

        Public ReadOnly Property IsOverriden() As Boolean
            Get
                Return _isOverridden
            End Get
        End Property

        Public Sub SetOverride(ByVal dScore As Double)
            _advScore = dScore
            _isOverridden = True
        End Sub

        ''' <summary>
        ''' The stored override score is kept, but Score reverts to the question's correct value.
        ''' </summary>
        Public Sub UnsetOverride()
            _isOverridden = False
        End Sub

        ''' <summary>
        ''' The override score when one is set, and otherwise the question's current correct value,
        ''' so it follows later changes to ScoringInfo.
        ''' </summary>
        Public ReadOnly Property Score As Double
            Get
                If _isOverridden = True Then
                    Return _advScore
                Else
                    Return _parent.ScoringInfo.Correct
                End If
            End Get
        End Property

        Public ReadOnly Property Files As IEnumerable(Of String)
            Get
                Return _files
            End Get
        End Property

        ''' <summary>
        ''' Paths are trimmed and backslashes become forward slashes before the duplicate check.
        ''' DeleteFile applies the same normalization so removals match stored entries.
        ''' </summary>
        Public Sub AddFile(ByVal sFile As String)
            Dim sPath As String = Replace(Trim(sFile), "\", "/")
            If _files.Contains(sPath) = False Then
                _files.Add(sPath)
            End If
        End Sub

        Public Sub DeleteFile(ByVal sFile As String)
            _files.Remove(Replace(Trim(sFile), "\", "/"))
        End Sub
    End Class

#End Region
End Class

Public Class M2MResponse
    Inherits TTResponse


    ''' <summary>
    ''' The first change in a singly-walked chain ordered by the order AddChange was called. _last
    ''' is the append point, and _current is a read cursor used by ValueAtPeriod.
    ''' </summary>
    Friend _head As M2MChange

    Private _current As M2MChange
    Private _last As M2MChange


    Public Sub AddChange(iResponse As Integer, iPeriod As Integer)
        If _head Is Nothing Then
            _head = New M2MChange(iResponse, iPeriod)
            _last = _head
            _current = _head
            Return
        End If

        ' Repeated changes in the same period as the latest one overwrite it rather than adding a
        ' node.
        If _last.Period = iPeriod Then
            _last.Response = iResponse
            Return
        End If

        _last.CreateNext(iResponse, iPeriod)
        _last = _last.NextChange
    End Sub

    ''' <summary>
    ''' Walks the chain from the head and builds a new list on every access.
    ''' </summary>
    Public ReadOnly Property Changes As List(Of M2MChange)
        Get
            Dim lsReturn As New List(Of M2MChange)
            Dim oItem As M2MChange = _head

            While Not oItem Is Nothing
                lsReturn.Add(oItem)
                oItem = oItem.NextChange
            End While

            Return lsReturn
        End Get
    End Property

    Private dFade As Double = 0
    ''' <summary>
    ''' With dFade at 0 or below, the stored value is returned unchanged. Otherwise, starting two
    ''' periods after the change, the value moves toward 3 by dFade per period and is clamped at 3.
    ''' Example: 5 recorded at period 10 with dFade 0.5 gives 4 at period 14 and 3 from period 16
    ''' on.
    ''' </summary>
    Private Function ValueWithFade(oCurrent As M2MChange, iperiod As Integer) As Double
        If dFade <= 0 Then Return oCurrent.Response
        If oCurrent.Response = 3 Then Return 3
        If oCurrent.Response > 3 Then
            Dim dDiff As Double = (iperiod - oCurrent.Period - 2) * dFade
            If dDiff <= 0 Then
                Return oCurrent.Response
            Else
                If oCurrent.Response - dDiff < 3 Then
                    Return 3
                Else
                    Return oCurrent.Response - dDiff
                End If
            End If
        Else
            Dim dDiff As Double = (iperiod - oCurrent.Period - 2) * dFade
            If dDiff <= 0 Then
                Return oCurrent.Response
            Else
                If oCurrent.Response + dDiff > 3 Then
                    Return 3
                Else
                    Return oCurrent.Response + dDiff
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the latest change at or before iPeriod. The cursor only moves forward, so increasing
    ''' queries walk the chain once, and it restarts from the head when asked about an earlier
    ''' period. A period before the first change still yields the first change's value. An empty
    ''' chain returns 3.
    ''' </summary>
    Public Function ValueAtPeriod(iPeriod As Integer) As Double
        If _head Is Nothing Then
            Return 3
        End If

        If _current.Period > iPeriod Then
            _current = _head
        End If

        While Not _current.NextChange Is Nothing
            If _current.NextChange.Period > iPeriod Then
                Return ValueWithFade(_current, iPeriod)
            End If
            _current = _current.NextChange
        End While

        Return ValueWithFade(_current, iPeriod)
    End Function


    Public ReadOnly Property AnswerChanges As String()
        Get

            ' Rebuilds the Changes list for each access inside the loop. Each integer response is
            ' converted to its string form.
            Dim resultArray(Changes.Count - 1) As String
            For iLoop As Integer = 0 To Changes.Count - 1
                resultArray(iLoop) = Changes(iLoop).Response
            Next

            Return resultArray
        End Get
    End Property

    ''' <summary>
    ''' A node in the change chain with links in both directions. Only the forward link is used for
    ''' traversal here.
    ''' </summary>
    Public Class M2MChange
        Public Response As Integer
        Public Period As Integer
        Private _next As M2MChange = Nothing
        Private _prev As M2MChange = Nothing

        Public Sub New(ByVal iResponse As Integer, ByVal iPeriod As Integer)
            Me.Response = iResponse
            Me.Period = iPeriod
        End Sub

        ''' <summary>
        ''' Replaces any existing next node and links the new node back to this one.
        ''' </summary>
        Friend Sub CreateNext(iResponse As Integer, iPeriod As Integer)
            _next = New M2MChange(iResponse, iPeriod)
            _next.SetPrev(Me)
        End Sub

        Protected Sub SetPrev(oSetPrev As M2MChange)
            _prev = oSetPrev
        End Sub

        Friend ReadOnly Property NextChange As M2MChange
            Get
                Return _next
            End Get
        End Property

        Friend ReadOnly Property PrevChange As M2MChange
            Get
                Return _prev
            End Get
        End Property
    End Class
End Class
