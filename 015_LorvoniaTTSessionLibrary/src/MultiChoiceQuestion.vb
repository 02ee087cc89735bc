' Models a multiple-choice question with up to ten answers that AddAnswer will accept: it saves
' and loads itself as a "multichoice" XML element, maps response keys to answers through the
' bullet style, records device responses, scores them, and builds statistics and HTML answer
' tables. Load passes each child element to LoadChild, which hands the answer list to LoadAnswers
' and file lists to LoadFiles. AddResponse serialises callers on a one-slot semaphore and takes a
' single-key path when ResponseLimit is 1, otherwise merging key strings. InternalScore,
' ScoreSingle, AnswerLookup and GetResults share one rule: key 1 is the first answer, and key 0 is
' the tenth unless the style is NUMERIC_ZERO.
Imports System.Threading
Imports System.Web
Imports System.Xml
Imports TurningControls

''' <summary>
''' Represents a multiple-choice question.
''' </summary>
Public Class MultiChoiceQuestion
    Inherits TTQuestion
    Implements ITTMultiChoiceQuestion

    ''' <summary>
    ''' GetBullet indexes these ten-entry tables by answer position, so they match the ten-answer
    ''' cap in AddAnswer and the ten keys 0 to 9.
    ''' </summary>
    Protected Shared _bulletNormal() As String = {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Protected Shared _bulletUpperAlpha() As String = {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J"}
    Protected Shared _bulletLowerAlpha() As String = {"a", "b", "c", "d", "e", "f", "g", "h", "i", "j"}
    Protected Shared _bulletLowerRoman() As String = {"i", "ii", "iii", "iv", "v", "vi", "vii", "viii", "ix", "x"}
    Protected Shared _bulletUpperRoman() As String = {"I", "II", "III", "IV", "V", "VI", "VII", "VIII", "IX", "X"}
    ''' <summary>
    ''' Read once from resources and shown by BuildHTMLAnswerTable for an answer that has neither
    ''' HTML nor text.
    ''' </summary>
    Protected Shared _emptyAnswerText As String = My.Resources.Localization.EmptyAnswerText
    ''' <summary>
    ''' Backing field for AllOrNothingScoring, whose setter notifies the parent session when the
    ''' value changes.
    ''' </summary>
    Private _allOrNothingScoring As Boolean = False
    ''' <summary>
    ''' Number of keys one responder's response may hold. A value of 1 selects the single-key path
    ''' in AddResponse and InternalScore, and the ResponseLimit setter keeps it between 1 and 10.
    ''' </summary>
    Protected _responseLimit As Integer = 1

    ''' <summary>
    ''' Applies to multi-key responses: when True, a repeated key is appended again; when False, it
    ''' is moved to the end of the stored response so it appears once.
    ''' </summary>
    Public Property AllowDuplicates As Boolean = False
    ''' <summary>
    ''' Gets or Sets the display style for the Bullet values which relate to the responses.
    ''' </summary>
    ''' <value>Specifies which style of bullet is used.</value>
    Public Property BulletStyle As TTBulletStyle = TTBulletStyle.NUMERIC

    ''' <summary>
    ''' Gets or Sets the attribute that specifies if the question is a special true or false multichoice question.
    ''' </summary>
    ''' <value>Specifies if the question is a true/false multichoice question.</value>
    Public Property TrueFalse As Boolean = False

    ''' <summary>
    ''' Gets or Sets the attribute that specifies the demographic name for the question when assignment by demographic is enabled.
    ''' </summary>
    ''' <value>Specifies the demographic name for the question when assignment by demographic is enabled.</value>
    Public Property GroupName As String = String.Empty

    ''' <summary>
    ''' Stores the owning session through the base constructor; Parent is later used for versions,
    ''' templates, the participant list and change notifications.
    ''' </summary>
    Public Sub New(oParent As TTSession)
        MyBase.New(oParent)
    End Sub

    ''' <summary>
    ''' Child elements are written in a fixed order: base children, files, standards, scoring
    ''' values, flags, answers, then response data and metadata. Passing bQuestionList as True
    ''' leaves out responses, response history and the wager.
    ''' </summary>
    Public Overrides Sub Save(ByRef xWriter As XmlWriter, Optional ByVal bQuestionList As Boolean = False)
        xWriter.WriteStartElement("multichoice")

        SaveChildren(xWriter, bQuestionList)
        If _files.Count > 0 Then
            SaveFiles(xWriter, _files)
        End If
        If Standards.Count > 0 Then
            SaveStandards(xWriter)
        End If
        XMLMethods.SimpleNode(xWriter, "correctvalue", _scoringInfo.Correct)
        XMLMethods.SimpleNode(xWriter, "incorrectvalue", _scoringInfo.Incorrect)
        XMLMethods.SimpleNode(xWriter, "responselimit", _responseLimit)
        XMLMethods.ConditionalNode(xWriter, "allowduplicates", _AllowDuplicates)
        XMLMethods.ConditionalNode(xWriter, "allornothingscoring", _allOrNothingScoring)
        XMLMethods.SimpleNode(xWriter, "bulletstyle", BulletStyle)
        XMLMethods.ConditionalNode(xWriter, "correctanswerindicator", UseCorrectAnswerIndicator)
        XMLMethods.ConditionalNode(xWriter, "speedscoring", _scoringInfo.SpeedScoring)

        XMLMethods.ConditionalNode(xWriter, "demographic", _demographicAssignment)
        XMLMethods.ConditionalNode(xWriter, "team", _team)

        XMLMethods.ConditionalNode(xWriter, "truefalse", _TrueFalse)

        ' groupname and includeinparticipantlist are written only under demographic assignment,
        ' but LoadChild reads them whenever they are present.
        If _demographicAssignment Then
            XMLMethods.SimpleNode(xWriter, "groupname", _GroupName)
            XMLMethods.ConditionalNode(xWriter, "includeinparticipantlist", IncludeinParticipantList)
        End If

        SaveAnswers(xWriter)

        If Not bQuestionList Then
            SaveResponses(xWriter)
            SaveResponseHistory(xWriter)
            SaveWager(xWriter)
        End If
        SaveMetadata(xWriter)

        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes one answer element per answer in list order, which is also bullet order. manualvalue
    ''' is written only for overridden points, and LoadAnswers calls SetPoints only when that
    ''' element was read.
    ''' </summary>
    Protected Sub SaveAnswers(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("answers")
        For Each oAnswer As TTAnswer In _answers
            xWriter.WriteStartElement("answer")
            XMLMethods.SimpleNode(xWriter, "guid", PublicMethods.ShowGUID(oAnswer.ID))
            XMLMethods.SimpleNode(xWriter, "answertext", oAnswer.Text)
            XMLMethods.ConditionalNode(xWriter, "answerhtml", oAnswer.HTML)
            XMLMethods.SimpleNode(xWriter, "valuetype", oAnswer.ValueType)
            If oAnswer.IsOverriden Then
                XMLMethods.SimpleNode(xWriter, "manualvalue", oAnswer.Points)
            End If
            If oAnswer._files.Count > 0 Then
                SaveFiles(xWriter, oAnswer._files)
            End If
            xWriter.WriteEndElement()
        Next
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Expects the reader on a "files" start element and leaves it just past the matching end
    ''' element. An empty element gives an empty list after one Read.
    ''' </summary>
    Protected Function LoadFiles(ByVal srdata As System.Xml.XmlReader) As List(Of String)
        Dim results As New List(Of String)
        Dim strFile As String = String.Empty

        If srdata.IsEmptyElement Then
            srdata.Read()
            Return results
        End If

        srdata.Read()
        Call XMLMethods.EatWhiteSpace(srdata)
        ' A file path is committed to the list at the closing "file" tag; the opening tag is only
        ' read past, and the "path" element in between sets strFile.
        Do Until (srdata.NodeType = XmlNodeType.EndElement) AndAlso (srdata.Name = "files")
            Select Case srdata.Name
                Case "file"
                    If (srdata.NodeType = XmlNodeType.EndElement) Then
                        results.Add(strFile)
                    End If
                    srdata.Read()
                Case "path"
                    strFile = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srdata))
                Case Else
                    XMLMethods.DestroyUnknownNode(srdata)
            End Select
            Call XMLMethods.EatWhiteSpace(srdata)
        Loop
        srdata.Read()

        Return results
    End Function

    ''' <summary>
    ''' Gathers the fields of each answer from its child elements and creates the answer at the
    ''' closing "answer" tag, so the child elements may come in any order.
    ''' </summary>
    Private Sub LoadAnswers(srData As XmlReader)
        Dim strAnswer As String = String.Empty
        Dim tType As TTValueType
        Dim useManualValue As Boolean = False
        Dim points As Double
        Dim strHTML As String = String.Empty
        Dim oAnswer As TTAnswer
        Dim answerGuid As Guid
        Dim files As List(Of String) = Nothing

        If srData.IsEmptyElement Then
            srData.Read()
            Return
        End If

        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        Do Until (srData.NodeType = XmlNodeType.EndElement) AndAlso (srData.Name = "answers")
            Select Case srData.Name
                Case "answer"
                    ' Only the closing tag commits; the opening tag falls through to the reset and
                    ' Read below.
                    If srData.NodeType = Xml.XmlNodeType.EndElement Then
                        'AddAnswer returns Nothing when the answer limit has been reached
                        oAnswer = AddAnswer(strAnswer, tType)
                        If oAnswer IsNot Nothing Then
                            oAnswer.ID = answerGuid
                            oAnswer.HTML = strHTML
                            If useManualValue Then
                                oAnswer.SetPoints(points)
                            End If
                            If files IsNot Nothing Then
                                For Each file As String In files
                                    oAnswer.AddFile(file)
                                Next
                            End If
                            strHTML = String.Empty
                            strAnswer = String.Empty
                            files = Nothing
                            ' Assigning Nothing to a Guid sets it to Guid.Empty, so an answer
                            ' without a guid element gets the empty ID.
                            answerGuid = Nothing
                        Else
                            ' Reached when AddAnswer refuses an eleventh answer; the extra answer
                            ' is dropped and the question is marked invalid.
                            IsValid = False

                        End If
                    End If
                    ' Runs on both the opening and the closing tag, so a manualvalue applies only
                    ' to the answer it appears in.
                    useManualValue = False
                    srData.Read()
                Case "answertext"
                    strAnswer = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "answerhtml"
                    strHTML = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                Case "manualvalue"
                    points = XMLMethods.ReadXMLDouble(srData)
                    useManualValue = True
                Case "valuetype"
                    ' The integer is converted implicitly to the enum value.
                    tType = XMLMethods.ReadXMLInteger(srData)
                Case "guid"
                    ' The Guid constructor throws a FormatException when the string is not in a
                    ' recognised GUID format.
                    answerGuid = New Guid(XMLMethods.ReadXMLString(srData))
                Case "files"
                    files = LoadFiles(srData)

                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select
            Call XMLMethods.EatWhiteSpace(srData)
        Loop
        srData.Read()

    End Sub

    ''' <summary>
    ''' Reads the elements that belong to this question and passes every other name to the base
    ''' class. Every branch returns True, including the base branch, whose own result is discarded.
    ''' </summary>
    Protected Overrides Function LoadChild(srData As XmlReader) As Boolean
        Select Case srData.Name
            Case "responselimit"
                ' Goes through the property, so a stored limit outside 1 to 10 is ignored and the
                ' current limit stays.
                ResponseLimit = XMLMethods.ReadXMLInteger(srData)
                Return True
            Case "allowduplicates"
                _AllowDuplicates = XMLMethods.ReadXMLBoolean(srData)
                Return True
            Case "allornothingscoring"
                ' Goes through the property, so a change to the stored value calls
                ' Parent.RaiseQuestionChanged while loading.
                AllOrNothingScoring = XMLMethods.ReadXMLBoolean(srData)
                Return True
            Case "bulletstyle"
                BulletStyle = XMLMethods.ReadXMLInteger(srData)
                Return True
            Case "truefalse"
                TrueFalse = XMLMethods.ReadXMLBoolean(srData)
                Return True
            Case "includeinparticipantlist"
                IncludeinParticipantList = XMLMethods.ReadXMLBoolean(srData)
                Return True
            Case "groupname"
                GroupName = XMLMethods.ReadXMLString(srData)
                Return True
            Case "answers"
                LoadAnswers(srData)
                Return True
            Case Else
                MyBase.LoadChild(srData)
                Return True
        End Select

    End Function

    ''' <summary>
    ''' Expects the reader on the "multichoice" start element. Each LoadChild call must move the
    ''' reader forward or this loop cannot reach the closing tag.
    ''' </summary>
    Public Overrides Sub Load(srData As XmlReader)
        srData.Read()

        Do Until (srData.NodeType = XmlNodeType.EndElement) AndAlso (srData.Name = "multichoice")
            'Select Case on the type of node
            Call LoadChild(srData)

            Call XMLMethods.EatWhiteSpace(srData)
        Loop
        srData.Read()

        ' Ensures a loaded question has at least one answer: a blank NoValue answer is added when
        ' none was read.
        If _answers.Count = 0 Then
            AddAnswer("", TTValueType.NoValue)
        End If
    End Sub
    ''' <summary>
    ''' One-slot semaphore that lets one thread at a time through AddResponse; it is released in
    ''' that method's Finally block.
    ''' </summary>
    Private _responseLock As New Semaphore(1, 1)
    ''' <summary>
    ''' -2 means "not yet computed". AddResponse resets it after each call, HighestResponse then
    ''' calls GetResults, and GetResults sets it to -1 or to the highest answer position that has a
    ''' count.
    ''' </summary>
    Protected _highestResponse As Integer = -2
    ''' <summary>
    ''' List order defines each answer's bullet and the response key that selects it.
    ''' </summary>
    Protected _answers As New List(Of TTAnswer)

    Public ReadOnly Property Answers As IEnumerable(Of TTAnswer)
        Get
            Return _answers
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for an index outside the list instead of throwing; MoveAnswer uses this to
    ''' ignore a bad source index.
    ''' </summary>
    Public ReadOnly Property Answers(ByVal answerIndex As Integer) As TTAnswer
        Get
            If (answerIndex < 0 OrElse answerIndex >= _answers.Count) Then 'Invalid index
                Return Nothing
            Else
                Return _answers(answerIndex)
            End If
        End Get
    End Property


    Public ReadOnly Property AnswerCount As Integer Implements ITTMultiChoiceQuestion.AnswerCount
        Get
            Return _answers.Count
        End Get
    End Property

    ''' <summary>
    ''' Points are set only when the answer was actually added, so at the ten-answer cap the result
    ''' is Nothing and nothing changes.
    ''' </summary>
    Public Function AddAnswer(ByVal sAnswer As String, ByVal valueType As TTValueType, ByVal dPoints As Double) As TTAnswer
        Dim oAnswer As TTAnswer = AddAnswer(sAnswer, valueType)

        If oAnswer IsNot Nothing Then
            oAnswer.SetPoints(dPoints)
        End If

        Return oAnswer
    End Function
    ''' <summary>
    ''' Returns the supplied TTAnswer object unchanged.
    ''' </summary>
    ''' <param name="sAnswer"></param>
    ''' <returns></returns>
    Function AddAnswer(sAnswer As TTAnswer) As TTAnswer
        Return sAnswer 'needed for XML Serialization
    End Function

    ''' <summary>
    ''' Adds an answer to the list of answers.  Returns Nothing if the question already has the maximum number of answers.
    ''' </summary>
    ''' <param name="answerText"></param>
    Public Function AddAnswer(ByVal answerText As String, ByVal valueType As TTValueType) As TTAnswer


        ' The cap of ten matches the ten bullet entries and the ten response keys.
        If (_answers.Count >= 10) Then
            'Requeset to add too many answers.  Immediately abort.
            Return Nothing
        End If
        Dim newAnswer As New TTAnswer(Me, answerText)
        newAnswer.ValueType = valueType
        _answers.Add(newAnswer)

        'set answers on any existing versions
        If Parent IsNot Nothing AndAlso Parent.HasVersions Then
            ' Every version of the parent session that contains this question receives the same
            ' answer object on its versioned copy. DirectCast throws if that copy is not a
            ' TTVersionedMultiChoiceQuestion.
            For Each ver As TTVersion In Parent.Versions
                If ver.ContainsQuestion(Me) Then
                    DirectCast(ver(ver.IndexOf(Me)), TTVersionedMultiChoiceQuestion).AddAnswer(newAnswer)
                End If
            Next
        End If

        NotifyPropertyChanged("Answers")
        Return newAnswer
    End Function

    ''' <summary>
    ''' Attempts to add the text of the TTAnswer object to the end of the list of answers for this question.
    ''' </summary>
    ''' <param name="answerText"></param>
    ''' <returns></returns>
    Public Function AddAnswer(ByVal answerText As String) As TTAnswer
        ' A new answer defaults to Incorrect once some answer is Correct, otherwise to NoValue.
        ' For example, with answers Correct and NoValue, the third answer becomes Incorrect.
        Dim tv As TTValueType
        If Me.HasCorrectAnswer Then
            tv = TTValueType.Incorrect
        Else
            tv = TTValueType.NoValue
        End If

        Return AddAnswer(answerText, tv)
    End Function

    ''' <summary>
    ''' Uses the List indexer directly, so an index out of range throws, unlike the Answers(index)
    ''' property.
    ''' </summary>
    Public Sub RemoveAnswer(ByVal answerIndex As Integer)
        RemoveAnswer(_answers(answerIndex))
    End Sub

    ''' <summary>
    ''' Removes the answer from this list and from the versioned copy in each version that contains
    ''' the question.
    ''' </summary>
    Public Sub RemoveAnswer(ByVal lookupAnswer As TTAnswer)
        _answers.Remove(lookupAnswer)

        'set answers on any existing versions
        If Parent.HasVersions Then
            For Each ver As TTVersion In Parent.Versions
                If ver.ContainsQuestion(Me) Then
                    DirectCast(ver(ver.IndexOf(Me)), TTVersionedMultiChoiceQuestion).RemoveAnswer(lookupAnswer)
                End If
            Next
        End If
        NotifyPropertyChanged("Answers")
    End Sub

    ''' <summary>
    ''' Clears this question's list and raises the change notification; versions are not touched
    ''' here.
    ''' </summary>
    Public Sub ClearAnswers()
        _answers.Clear()
        NotifyPropertyChanged("Answers")
    End Sub
    ''' <summary>
    ''' Returns the answer that corresponds to the numeric response key,
    ''' depending on the type of BulletStyle selected.
    ''' </summary>
    ''' <param name="response">Specifies the response key of the answer.</param>
    ''' <returns>If a matching TTAnswer object is found, the answer is returned,
    ''' otherwise Nothing (null) is returned.</returns>
    Public Function AnswerLookup(ByVal response As Integer) As TTAnswer
        ' Outside NUMERIC_ZERO, keys run 1 to 9 then 0, so (response + 9) Mod 10 maps 1 to 0, 9 to
        ' 8 and 0 to 9, making key 0 the tenth answer.
        If BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
            response = (response + 9) Mod 10
        End If
        ' For example, with four answers the key 7 maps to index 6, which is out of range, so the
        ' result is Nothing.
        If response < 0 Or response >= _answers.Count Then
            Return Nothing
        End If
        Return _answers(response)
    End Function

    ''' <summary>
    ''' Moves an answer and raises the change notification; versions are not updated. For example,
    ''' with four answers, moving 0 to 3 leaves three answers after the removal, so newIndex 3 is
    ''' out of range and the answer is appended as the last one.
    ''' </summary>
    Public Sub MoveAnswer(oldIndex As Integer, newIndex As Integer) Implements ITTMultiChoiceQuestion.MoveAnswer
        Dim selectedAnswer As TTAnswer = Nothing


        selectedAnswer = Answers(oldIndex)
        If (selectedAnswer Is Nothing) Then
            Exit Sub
        End If

        _answers.RemoveAt(oldIndex)
        If newIndex < 0 OrElse newIndex >= _answers.Count Then 'Move to the last element
            _answers.Add(selectedAnswer)
        Else
            _answers.Insert(newIndex, selectedAnswer)
        End If


        NotifyPropertyChanged("Answers")
    End Sub
    ''' <summary>
    ''' Replaces all existing answers with the array of answers provided in the parameter.
    ''' </summary>
    ''' <param name="saAnswers">The array of string answers to use.</param>
    Public Sub SetAnswers(ByVal saAnswers() As String)
        ' Replaces the list with answers built only from the given text. The ten-answer cap is not
        ' applied, the answers keep TTAnswer's default value type, and versions are not updated. A
        ' Nothing array leaves the list empty.
        _answers.Clear()
        If saAnswers Is Nothing = False Then
            For Each str As String In saAnswers
                _answers.Add(New TTAnswer(Me, str))
            Next
        End If
        NotifyPropertyChanged("Answers")
    End Sub
    ''' <summary>
    ''' Returns if the question has atleast one answer marked as the correct answer.
    ''' </summary>
    ''' <param name="answerNumber">An optional answer index to leave out of the test.</param>
    ''' <returns>True/False.</returns>
    Public Function HasCorrectAnswer(Optional ByVal answerNumber As Integer = -1) As Boolean
        ' Skips the answer at answerNumber; -1 checks every answer. For example, if only answer 2
        ' is Correct, HasCorrectAnswer(2) is False. A value below -1 fails both tests, so the
        ' result is False.
        For i As Integer = 0 To _answers.Count - 1
            If _answers(i).ValueType = TTValueType.Correct Then
                If answerNumber = -1 Or (answerNumber > -1 And i <> answerNumber) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True as soon as one answer has manually overridden points.
    ''' </summary>
    Public ReadOnly Property HasAdvancedPoints As Boolean Implements ITTMultiChoiceQuestion.HasAdvancedPoints
        Get
            For Each ans As TTAnswer In _answers
                If ans.IsOverriden Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The key characters this question accepts, one per answer. With four answers the string is
    ''' "0123" under NUMERIC_ZERO and "1234" otherwise; with ten answers and a non-zero style it is
    ''' "1234567890", so key 0 selects the tenth answer.
    ''' </summary>
    Public Overridable ReadOnly Property Valid As String
        Get
            If (BulletStyle = TTBulletStyle.NUMERIC_ZERO) Then
                Return "01234567890".Substring(0, AnswerCount)
            Else
                Return "01234567890".Substring(1, AnswerCount)
            End If
        End Get
    End Property

    ''' <summary>
    ''' When the flag is set, the header name is GroupName, or the question text if GroupName is
    ''' empty. A group header is created or reused, each answer text is added as a choice, and each
    ''' responder's participant receives the text of the answer chosen by the first key of their
    ''' response.
    ''' </summary>
    Public Overrides Sub AddToParticipantList()

        If IncludeinParticipantList Then
            Dim sHeaderName As String = Me.GroupName
            If sHeaderName Is Nothing OrElse sHeaderName.Length = 0 Then
                sHeaderName = Me.Text
            End If
            Dim theHeader As TTParticipantHeader

            If Not (Parent.ParticipantList.HeaderExists(sHeaderName)) Then
                theHeader = Parent.ParticipantList.AddGroupHeader(sHeaderName, False)
            Else

                theHeader = Parent.ParticipantList.Header(sHeaderName)
            End If

            For i As Integer = 0 To Me.AnswerCount - 1
                theHeader.AddChoice(Answers(i).Text)
            Next
            For Each oResp As TTResponse In _responses.Values
                If Not String.IsNullOrEmpty(oResp.Response) Then
                    ' The one-character string is converted implicitly to the Integer that
                    ' AnswerLookup takes. Only the first key of a multi-key response is used.
                    Dim oAns As TTAnswer = Me.AnswerLookup(oResp.Response.Substring(0, 1))
                    If oAns IsNot Nothing Then
                        oResp.Responder.Participant.Header(sHeaderName) = oAns.Text
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Changing the value calls Parent.RaiseQuestionChanged, so Parent must be set; setting the
    ''' value it already has does nothing.
    ''' </summary>
    Public Property AllOrNothingScoring As Boolean
        Get
            Return _allOrNothingScoring
        End Get
        Set(value As Boolean)
            If (value <> _allOrNothingScoring) Then
                _allOrNothingScoring = value
                Parent.RaiseQuestionChanged(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds nothing to the base scoring.
    ''' </summary>
    Public Overrides Sub Score()
        MyBase.Score()
    End Sub

    Public Shared ReadOnly Property EmptyAnswerText As String
        Get
            Return _emptyAnswerText
        End Get
    End Property

    ''' <summary>
    ''' Values outside 1 to 10 are ignored without an error or a notification, leaving the current
    ''' limit in place.
    ''' </summary>
    Public Overridable Property ResponseLimit As Integer
        Get
            Return _responseLimit
        End Get
        Set(value As Integer)
            If (value >= 1 AndAlso value <= 10) Then
                _responseLimit = value
                NotifyPropertyChanged("ResponseLimit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always False for this class.
    ''' </summary>
    Public ReadOnly Property IsRandomized As Boolean Implements ITTMultiChoiceQuestion.IsRandomized
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' With more than one key allowed, responses are merged, so this reads False and ignores
    ''' writes; with a limit of 1 it reads and writes the base setting.
    ''' </summary>
    Public Overrides Property FirstResponseOnly As Boolean
        Get
            If _responseLimit > 1 Then
                Return False
            Else
                Return MyBase.FirstResponseOnly
            End If
        End Get
        Set(value As Boolean)
            If _responseLimit = 1 Then
                MyBase.FirstResponseOnly = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The reported type follows the current limit, while BaseQuestionType below is SingleResponse
    ''' in every case.
    ''' </summary>
    Public Overrides ReadOnly Property TPQuestionType As TTQuestionType
        Get
            If (ResponseLimit = 1) Then
                Return TTQuestionType.SingleResponse
            End If
            Return TTQuestionType.MultiResponse
        End Get
    End Property

    Public Overrides ReadOnly Property BaseQuestionType As TTQuestionType
        Get
            Return TTQuestionType.SingleResponse
        End Get
    End Property

    ''' <summary>
    ''' Best score a response can earn: the highest positive answer points, one per allowed key,
    ''' or under all-or-nothing scoring the larger question value, never below zero.
    ''' </summary>
    Public Overrides ReadOnly Property MaxPoints As Double
        Get
            If AllOrNothingScoring Then Return Math.Max(0, Math.Max(ScoringInfo.Correct, ScoringInfo.Incorrect))
            ' For example, answer points 3, 2, 0 and -1 with a limit of 2 give 3 + 2 = 5; with a
            ' limit of 1 they give 3.
            Return _answers.Select(Function(a) a.Points).Where(Function(p) p > 0).OrderByDescending(Function(p) p).Take(_responseLimit).Sum()
        End Get
    End Property

    ''' <summary>
    ''' Runs inside AddResponse's lock. It accepts one key found in Valid; longer strings and
    ''' unknown keys go to DealWithInvalid. The empty string passes the Valid test, because
    ''' String.Contains returns True for an empty string, and is handled below.
    ''' </summary>
    Private Function AddSingleResponse(deviceID As String, response As String, timeStamp As Date) As TTResponse
        Dim tr As TTResponse
        If response.Length > 1 Then
            Return DealWithInvalid(deviceID, response, timeStamp)
        End If
        If Me.Valid.Contains(response) = False Then
            'This question doesn't have a bullet for this answer
            Return DealWithInvalid(deviceID, response, timeStamp)
        End If

        'add the new response then
        'do some validation.
        If String.IsNullOrEmpty(response) Then
            'there's no response, note it and step away
            AddResponseEntry(deviceID, response, timeStamp)
            ' An empty response is logged in the history, and any existing response for the device
            ' is removed through its Remove method; nothing is returned.
            If _responses.ContainsKey(deviceID) Then
                _responses(deviceID).Remove()
            End If
            Return Nothing
        End If
        If _responses.ContainsKey(deviceID) Then
            ' With FirstResponseOnly, a later answer is dropped before AddResponseEntry runs, so
            ' it does not appear in the history either.
            If Me.FirstResponseOnly Then
                Return Nothing
            Else
                'update the previous response
                AddResponseEntry(deviceID, response, timeStamp)
                tr = _responses(deviceID)   'Get the existing response
                ' A repeated identical key is still logged in the history, but the response object
                ' is left unchanged.
                If tr.Response = response Then
                    'Ignore the duplicate response
                    Return Nothing
                Else
                    tr.Response = response 'Won't get to this if dev id not found or dupe
                    tr.Time = timeStamp
                    tr.Invalid = False
                End If
            End If
        Else
            'This is a new response
            AddResponseEntry(deviceID, response, timeStamp)
            ' A new response is registered twice: in this question's dictionary under the device
            ' ID, and in the responder's dictionary under this question's Key.
            tr = GetNewResponseObject()
            tr.Responder = AddResponder(deviceID)
            If tr.Responder Is Nothing Then 'dealing w/ a duplicate
                Return Nothing
            End If
            tr.Question = Me
            tr.Response = response
            tr.Time = timeStamp
            _responses.Add(deviceID, tr)
            tr.Responder._responses.Add(Me.Key, tr)
        End If
        Return tr
    End Function
    ''' <summary>
    ''' Returns an empty string for any input.
    ''' </summary>
    Protected Function VerifyResponse(response As String) As String
        Return ""
    End Function

    ''' <summary>
    ''' Adds a response from the given device for this question.
    ''' </summary>
    ''' <param name="deviceID">The ID of the responding device.</param>
    ''' <param name="response">The response of the respondent.</param>
    ''' <param name="timeStamp">The time that the response was recieved.</param>
    Public Overrides Function AddResponse(deviceID As String, response As String,
                                 timeStamp As DateTime) As TTResponse
        ' Marks the question as asked, then handles either one key through AddSingleResponse or
        ' several keys merged up to ResponseLimit. The Catch block is empty, so an exception gives
        ' a result of Nothing after the Finally block runs.
        Dim tr As TTResponse
        Dim strResponse As String
        Dim orig As String
        Asked = True
        Static rLock As Boolean = False
        If Not rLock Then
            rLock = True
        End If

        ' The device ID is passed through PublicMethods.LTrimZeros before any lookup, so every
        ' dictionary here is keyed by the processed ID.
        deviceID = PublicMethods.LTrimZeros(deviceID)

        ' Every exit from the Try block, including the single-key return, passes through Finally,
        ' which releases the semaphore and sets _highestResponse back to -2 so statistics are
        ' recomputed.
        _responseLock.WaitOne()
        Try
            If Me.ResponseLimit = 1 Then
                Return AddSingleResponse(deviceID, response, timeStamp)
            End If

            ' The raw string is logged before any filtering, so a string with no valid keys still
            ' leaves a history entry.
            AddResponseEntry(deviceID, response, timeStamp)

            strResponse = String.Empty
            'the response is a string of answers
            If response Is Nothing Then
                'This is an empty response object coming from Responsus
                If _responses.ContainsKey(deviceID) Then
                    tr = _responses(deviceID)
                    tr.Response = String.Empty
                    tr.Time = timeStamp
                    Return tr
                Else
                    'There was no response and no response object to update
                    Return Nothing
                End If
            End If

            ' Keeps only characters found in Valid. For example, with four answers in a non-zero
            ' style, "2x59" becomes "2".
            For i As Integer = 0 To response.Length - 1
                If Me.Valid.Contains(response(i)) Then
                    strResponse &= response(i)  'Trying to strip out invalid responses
                    'Note that this doesn't check whether they responded with the correct base or not,
                    'and it strips out the old response.
                End If
            Next i
            ' When nothing valid is left, no response object is created or changed.
            If strResponse = String.Empty Then
                'This question doesn't have a bullet for this answer
                Return Nothing
            End If
            If _responses.ContainsKey(deviceID) Then
                tr = _responses(deviceID)   'Get the existing response
            Else
                If Parent._responders.ContainsKey(deviceID) = False Then
                    AddResponder(deviceID)
                End If
                tr = GetNewResponseObject()
                tr.Responder = AddResponder(deviceID)
                tr.Question = Me
                tr.Response = String.Empty

                _responses.Add(deviceID, tr)
                ' Points the responder's entry for this question at the new response, whether or
                ' not an entry already exists.
                If tr.Responder._responses.ContainsKey(Me.Key) Then
                    tr.Responder._responses(Me.Key) = tr
                Else
                    tr.Responder._responses.Add(Me.Key, tr)
                End If
            End If
            ' Keeps the last ResponseLimit keys. For example, with a limit of 3, stored "12" plus
            ' new "21" gives "1221", which is cut to "221".
            If AllowDuplicates Then
                'The old way was to strip out the character from the middle of the string
                'and append the last one onto the front of the string, then return the first n characters,
                'By scrapping the earlier characters, the question might not record the full response.  We will
                'use a new way to save the full response.  If an answer was appended by accident, the voting data
                'might show up in unwanted ways.  We can still do all the same checks in the voting data if we
                'consider them a single response, but we will just show all of them.
                tr.Response = Right(tr.Response & strResponse, ResponseLimit)
            Else
                ' Each new key is removed from the stored string and appended, so it moves to the
                ' end and appears once. With a limit of 3, stored "123" plus "1" gives "231", and
                ' "123" plus "4" gives "234".
                orig = tr.Response
                For i As Integer = 0 To strResponse.Length - 1
                    orig = Replace(orig, strResponse(i), "") & strResponse(i)
                Next i
                tr.Response = Right(orig, ResponseLimit)
            End If
            tr.Time = timeStamp
            Return tr
        Catch
        Finally
            _responseLock.Release()
            rLock = False
            _highestResponse = -2
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Multi-key scoring. Each key becomes an answer index by the same shift as AnswerLookup, and
    ''' the points of all matched answers are summed. Any Incorrect key makes the state Incorrect;
    ''' otherwise at least one Correct key makes it Correct, and NoValue keys change nothing.
    ''' </summary>
    Friend Overrides Function InternalScore(response As TTResponse) As Double
        If ResponseLimit = 1 Then
            Return ScoreSingle(response)
        End If

        Dim dTotal As Double = 0
        Dim qState As TTValueType = TTValueType.NoValue
        Dim correctResponses As Integer = 0
        For Each sresp As Char In response.Response
            ' Asc minus 48 turns a digit character into its value, so "3" becomes 3; under
            ' non-zero styles 3 then becomes index 2, and 0 becomes 9.
            Dim answerIndex As Integer = Asc(sresp) - 48
            If BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
                answerIndex -= 1
                If answerIndex = -1 Then
                    answerIndex = 9
                End If
            End If
            ' Keys that point past the last answer are skipped and add neither points nor state.
            If (answerIndex < _answers.Count) Then
                dTotal += _answers(answerIndex).Points
                Select Case _answers(answerIndex).ValueType
                    Case TTValueType.Incorrect
                        qState = TTValueType.Incorrect
                    Case TTValueType.Correct
                        If (qState = TTValueType.NoValue) Then
                            qState = TTValueType.Correct
                        End If
                        correctResponses += 1
                    Case Else ' TTValueType.NoValue
                        'Nothing special happens
                End Select
            End If

        Next
        ' A Correct state must also be complete. If there are at least as many correct answers as
        ' ResponseLimit, exactly ResponseLimit correct keys are needed; otherwise every correct
        ' answer must be chosen. For example, with 3 correct answers and a limit of 2, "12" on two
        ' correct answers stays Correct, while one correct key turns it Incorrect.
        If (qState = TTValueType.Correct) Then
            Dim correctAnswerCount As Integer
            For Each ans As TTAnswer In _answers
                If ans.IsCorrect Then
                    correctAnswerCount += 1
                End If
            Next
            If correctAnswerCount >= _responseLimit Then
                If (correctResponses <> _responseLimit) Then
                    qState = TTValueType.Incorrect
                End If
            Else
                If (correctResponses <> correctAnswerCount) Then
                    qState = TTValueType.Incorrect
                End If
            End If

        End If
        ' All-or-nothing scoring uses the question's Correct and Incorrect values and gives 0 for
        ' NoValue; otherwise the summed answer points are used whatever the state.
        If Me.AllOrNothingScoring Then
            If qState = TTValueType.Correct Then
                response._points = ScoringInfo.Correct
            ElseIf qState = TTValueType.Incorrect Then
                response._points = ScoringInfo.Incorrect
            Else
                response._points = 0
            End If
        Else


            response._points = dTotal
        End If
        ' The state is stored on the response; GetResults counts responses whose state is Correct.
        response.State = qState
        Return response._points
    End Function

    ''' <summary>
    ''' Scores a one-key response the way InternalScore scores each key of a longer one.
    ''' </summary>
    Private Function ScoreSingle(response As TTResponse) As Double
        ' Only the first key is read. The state is that answer's own value type and the points are
        ' its points; a key with no matching answer leaves NoValue and 0.
        Dim qState As TTValueType = TTValueType.NoValue
        Dim dPoints As Double = 0
        If Not String.IsNullOrEmpty(response.Response) Then
            Dim answerIndex As Integer = Asc(response.Response(0)) - 48
            If BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
                answerIndex -= 1
                If answerIndex = -1 Then answerIndex = 9
            End If
            If answerIndex >= 0 AndAlso answerIndex < _answers.Count Then
                qState = _answers(answerIndex).ValueType
                dPoints = _answers(answerIndex).Points
            End If
        End If
        If Me.AllOrNothingScoring Then
            dPoints = If(qState = TTValueType.Correct, ScoringInfo.Correct, If(qState = TTValueType.Incorrect, ScoringInfo.Incorrect, 0))
        End If
        response._points = dPoints
        response.State = qState
        Return response._points
    End Function

    ''' <summary>
    ''' Computed on demand through GetResults when marked stale. Under NUMERIC_ZERO one is added, so
    ''' counts up to answer position 2 give 3 there and 2 in other styles; with no counts,
    ''' GetResults leaves -1.
    ''' </summary>
    Public ReadOnly Property HighestResponse As Integer
        Get
            If _highestResponse = -2 Then
                GetResults()
            End If
            If Me.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                Return _highestResponse + 1
            End If
            Return _highestResponse
        End Get
    End Property
    ''' <summary>
    ''' Passing Nothing includes every participant.
    ''' </summary>
    Public Overrides Function GetResults() As TTResults
        Return GetResults(Nothing)
    End Function

    ''' <summary>
    ''' Determines the statistical results of the question.
    ''' </summary>
    ''' <param name="oList">Restricts the analyzed responses from only responders listed in the supplied sample frame.  
    ''' If a null/nothing sample frame is supplied, then all particpants are included in the analysis.</param>
    ''' <returns>Returns a TTResults object containing the statistical results of the question.</returns>
    ''' <remarks>Use of this method should only be used on a question of the base type SingleResponse.</remarks>
    Public Overrides Function GetResults(oList As ICollection(Of TTParticipant)) As TTResults
        ' Counts each key under its key value, weighted by the responder's voting weight, then
        ' derives the mean, median and variance of key values and a count for each answer.
        ' Responders adds one weight per response, Responses adds one weight per key, and
        ' TotalCorrect adds 1 per Correct response without weighting.
        Dim tr As TTResults
        Dim tRes As TTResult
        Dim totalPoints As Long = 0
        Dim totalResponses As Integer = 0
        Dim response, n As Integer
        Dim totalValue As Double = 0
        Dim totalMean As Long = 0
        Dim odd As Boolean = False
        Dim counted As Boolean = False
        Dim totalAnswers As Integer = 0
        ' Eleven slots, 0 to 10, because key 0 is counted as 10 outside NUMERIC_ZERO.
        Dim candidatePoints(10) As Integer
        tr = New TTResults
        tr.Title = Me.Text
        For Each oResp As TTResponse In GetRestrictedResponseSet(oList)
            totalResponses += oResp.VotingWeight
            For n = 0 To oResp.Response.Length - 1
                response = Val(oResp.Response(n))
                If response = 0 AndAlso BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
                    response = 10
                End If
                candidatePoints(response) += oResp.VotingWeight
                ' For example, keys "1" and "3" with weight 1 give totalValue 4 and totalPoints 2,
                ' so the mean is 2.
                totalValue += response * oResp.VotingWeight
                totalPoints += oResp.VotingWeight
            Next
            If (oResp.State = TTValueType.Correct) Then
                tr.TotalCorrect += 1
            End If
        Next
        _highestResponse = -1
        If totalPoints = 0 Then
            tr.Mean = 0.0
        Else
            tr.Mean = totalValue / totalPoints
        End If
        totalValue = 0.0
        ' One pass per answer position, since Valid has one character per answer.
        For n = 0 To Valid.Length - 1
            If Answers IsNot Nothing AndAlso _answers.Count > n Then

                tRes = New TTResult(_answers(n).Text, GetBullet(n), 0)
            Else
                tRes = New TTResult(n, GetBullet(n), 0)
            End If
            tRes.ValueType = _answers(n).ValueType
            ' Converts the position back to the key value counted above: n under NUMERIC_ZERO,
            ' otherwise n + 1, with position 9 read from slot 10.
            If (BulletStyle = TTBulletStyle.NUMERIC_ZERO) Then
                response = n
                tRes.Count = candidatePoints(n)
            Else
                If n = 9 Then
                    response = 10
                    tRes.Count = candidatePoints(10)
                Else
                    response = n + 1
                    tRes.Count = candidatePoints(n + 1)
                End If
            End If

            If tRes.Count > 0 Then
                _highestResponse = n
            End If
            ' Adds the squared deviation from the mean, weighted by the count, for the variance
            ' below.
            totalValue += ((response - tr.Mean) ^ 2) * tRes.Count
            totalMean += tRes.Count
            ' Walks the cumulative counts to find the median. If exactly half is reached at one
            ' key, the result is averaged with the next key that passes half. For example, one
            ' response each on keys 1 and 2 gives 1 at the first key and (1 + 2) / 2 = 1.5 at the
            ' second.
            If counted = False Then
                If totalMean * 2 = totalPoints AndAlso odd = False Then
                    tr.Median = response
                    odd = True
                ElseIf totalMean * 2 > totalPoints Then
                    If odd Then
                        tr.Median = (tr.Median + response) / 2.0
                    Else
                        tr.Median = response
                    End If
                    counted = True
                End If
            End If
            ' Each result is keyed by the answer text followed by its key character, so two
            ' answers with the same text still get separate entries.
            tr.AddResult(tRes.Name & Valid(n), tRes)
        Next

        If (totalPoints = 0) Then
            tr.Variance = 0.0
            tr.StandardDeviation = 0.0
        Else
            ' Both figures divide by the total key weight, giving population variance and standard
            ' deviation.
            tr.Variance = totalValue / totalPoints
            tr.StandardDeviation = Math.Sqrt(totalValue / totalPoints)
        End If

        tr.Participants = GetParticipantListCount(oList)
        tr.Responders = totalResponses
        tr.Responses = totalPoints
        Return tr
    End Function
    ''' <summary>
    ''' Anonymous and group-assigned questions are never graded; otherwise the question is graded
    ''' when at least one answer is Correct.
    ''' </summary>
    Public Overrides ReadOnly Property IsGraded As Boolean Implements ITTMultiChoiceQuestion.IsGraded
        Get
            If (Anonymous OrElse GroupAssignment) Then
                Return False
            End If
            For Each ans As TTAnswer In _answers
                If ans.ValueType = TTValueType.Correct Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Finds the answer by reference identity and returns the bullet of its position, or "" when
    ''' the answer is not in this question.
    ''' </summary>
    Public Function GetBullet(lookupAnswer As TTAnswer) As String Implements ITTMultiChoiceQuestion.GetBullet
        For i As Integer = 0 To _answers.Count - 1
            If lookupAnswer Is _answers(i) Then
                Return GetBullet(i)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Used to get the displayed bullet value which corresponds to a given answer index.
    ''' </summary>
    ''' <param name="bulletIndex">The answer index to get the bullet value for.</param>
    ''' <returns>String display of the bullet value.</returns>
    Public Function GetBullet(bulletIndex As Integer) As String
        ' NUMERIC_ZERO gives the index itself as text; the other styles read the ten-entry tables,
        ' so an index above 9 throws there. Styles not listed fall back to numeric bullets.
        If bulletIndex < 0 Then
            Return ""
        End If
        Dim ret As String
        Select Case BulletStyle
            Case TTBulletStyle.NUMERIC_ZERO
                ret = CStr(bulletIndex)
            Case TTBulletStyle.NUMERIC
                ret = _bulletNormal(bulletIndex)
            Case TTBulletStyle.ROMAN_LOWER
                ret = _bulletLowerRoman(bulletIndex)
            Case TTBulletStyle.ROMAN_UPPER
                ret = _bulletUpperRoman(bulletIndex)
            Case TTBulletStyle.ALPHA_LOWER
                ret = _bulletLowerAlpha(bulletIndex)
            Case TTBulletStyle.ALPHA_UPPER
                ret = _bulletUpperAlpha(bulletIndex)
            Case Else
                ret = _bulletNormal(bulletIndex)
        End Select
        Return ret
    End Function
    ''' <summary>
    ''' Wraps the question and an answer table in the session's HTML start and end, then passes the
    ''' result through Parent.ProcessHTMLForFullPath. The answers to show come in as an array, so
    ''' their order can differ from _answers.
    ''' </summary>
    Friend Overridable Function GenerateQuestionHTML(ByVal showCorrectAnswer As Boolean, ByVal displayAnswers() As TTAnswer) As String
        Dim newHtml As New Text.StringBuilder

        Parent.BuildHTMLStart(newHtml)
        BuildHTMLQuestion(newHtml)

        BuildHTMLAnswerTable(newHtml, displayAnswers, showCorrectAnswer)

        Parent.BuildHTMLEnd(newHtml)
        Return Parent.ProcessHTMLForFullPath(newHtml.ToString)
    End Function
    ''' <summary>
    ''' Shows the answers in their stored order.
    ''' </summary>
    Public Overrides Function GetQuestionHTML(Optional ByVal showCorrectAnswer As Boolean = True) As String

        Return GenerateQuestionHTML(showCorrectAnswer, _answers.ToArray)
    End Function

    ''' <summary>
    ''' Returns this instance.
    ''' </summary>
    Public ReadOnly Property MultichoiceBase As MultiChoiceQuestion Implements ITTMultiChoiceQuestion.MultichoiceBase
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Builds one table row per answer: an optional check-mark cell (a green check for a correct
    ''' answer, an empty cell otherwise so the columns stay aligned), a bullet cell and a text cell.
    ''' Bullets come from each answer's position in displayAnswers. Ten numeric answers get a wider
    ''' bullet column because the bullet "10" has two characters.
    ''' </summary>
    Protected Sub BuildHTMLAnswerTable(ByVal newHtml As Text.StringBuilder, displayAnswers As TTAnswer(), showCorrectAnswer As Boolean)
        Dim i As Integer
        Dim rightStyle As String
        Dim leftStyle As String =
            "'padding-left:0.5em; padding-bottom: 14px; font-family: " + Parent.Template.AnswerFont + "; " +
                "font-size: " & Parent.Template.AnswerFontSize & "px;'"

        If (displayAnswers.Length = 10 AndAlso BulletStyle = TTBulletStyle.NUMERIC) Then
            rightStyle =
                "vertical-align: top; text-align:right; font-family: " + Parent.Template.AnswerFont + "; " +
                "font-size: " & Parent.Template.AnswerFontSize & "px;" &
                "width:2em;"
        Else
            rightStyle =
                "vertical-align: top; " &
                " text-align:right; font-family: " + Parent.Template.AnswerFont + "; " +
                "font-size: " & Parent.Template.AnswerFontSize & "px;" &
                "width:1.5em;"
        End If

        newHtml.AppendLine("<table style=""width: 100%; table-layout:fixed;"">")
        For i = 0 To displayAnswers.Length - 1
            newHtml.AppendLine("<tr>")
            If showCorrectAnswer Then
                If displayAnswers(i).IsCorrect Then
                    newHtml.AppendLine("<td style='color:green;width:1.5em;'>&#x2713;</td>")

                Else
                    newHtml.AppendLine("<td style='color:green;width:1.5em;'/>")
                End If
            End If

            Dim answerText As String
            ' Answer HTML is inserted as it is; plain text is HTML-encoded first; when both are
            ' empty, EmptyAnswerText is shown.
            If (displayAnswers(i).HTML <> String.Empty) Then
                answerText = displayAnswers(i).HTML
            ElseIf (displayAnswers(i).Text <> String.Empty) Then
                answerText = HttpUtility.HtmlEncode(displayAnswers(i).Text)
            Else
                Dim noAnswerText As String = EmptyAnswerText
                answerText = noAnswerText

            End If
            ' When the helper returns a value, it is applied as the bullet cell's line-height;
            ' otherwise the cell uses the plain style.
            Dim firstLineHeight As String = HTMLUtilities.FindFirstLineHeight(answerText)
            If firstLineHeight IsNot Nothing Then
                newHtml.AppendLine(String.Format("<td style='{0} line-height: {1};'>", rightStyle, firstLineHeight))
            Else
                newHtml.AppendLine("<td style='" + rightStyle + "'>")
            End If

            newHtml.AppendLine(GetBullet(i) & ". </td>")
            newHtml.AppendLine("<td style=" + leftStyle + ">")
            newHtml.Append(answerText)
            newHtml.AppendLine("</td>")
            newHtml.AppendLine("</tr>")

        Next
        newHtml.AppendLine("</table>")
    End Sub

    ''' <summary>
    ''' Like GenerateQuestionHTML, but it first adds the narrative found under _narrativeGUID,
    ''' passes False for the check marks whatever showCorrectAnswer is, and finishes with
    ''' Parent.ProcessHTMLForResponseWare.
    ''' </summary>
    Friend Overridable Function GenerateResponseWareQuestionHTML(displayAnswers As TTAnswer(), showCorrectAnswer As Boolean) As String
        Dim newHtml As New Text.StringBuilder
        Parent.BuildHTMLStart(newHtml)
        Dim nar As TTNarrative = Parent.FindNarrative(_narrativeGUID)
        If nar IsNot Nothing Then
            nar.BuildHTMLNarrative(newHtml)
        End If


        Me.BuildHTMLQuestion(newHtml)


        BuildHTMLAnswerTable(newHtml, displayAnswers, False)


        Parent.BuildHTMLEnd(newHtml)
        Return Parent.ProcessHTMLForResponseWare(newHtml.ToString)
    End Function

    ''' <summary>
    ''' Passes the answers in their stored order.
    ''' </summary>
    Public Overrides Function GetResponseWareQuestionHTML(Optional showCorrectAnswer As Boolean = True) As String

        Return GenerateResponseWareQuestionHTML(_answers.ToArray, showCorrectAnswer)
    End Function

End Class
