' Presents a multiple-choice question inside one version, with its answers possibly in a different
' order from the base question. _answerMap turns a version position into a base answer index, and
' _reverseAnswerMap goes the other way. ConvertAnswer uses these maps to translate response
' strings in both directions. AddResponse stores responses on the base in base order, while
' ResponseHistoryEntries and ConvertResponseForVersion turn them back into this version's order.
' GetResults reorders the base result rows into the version order. MapAnswers and MoveAnswer keep
' _answers and both maps in step, and Save writes the version order as answer GUIDs.
Imports System.Xml
Imports System.Drawing

Public Class TTVersionedMultiChoiceQuestion
    Inherits TTVersionedQuestion
    Implements ITTMultiChoiceQuestion

#Region "Constructors/Destructors"
    ''' <summary>
    ''' Both maps start as identity. Answers are copied from the base only when its BaseQuestionType
    ''' is SingleResponse. Otherwise _answers stays empty and Answers returns Nothing.
    ''' </summary>
    Friend Sub New(ByVal baseQuestion As TTQuestion, ByVal version As TTVersion)
        MyBase.New(baseQuestion, version)
        _multichoiceBase = baseQuestion
        _answers.Clear()
        If _base.BaseQuestionType = TTQuestionType.SingleResponse Then
            For Each answer In CType(_base, MultiChoiceQuestion).Answers
                _answers.Add(answer)
            Next
        End If
    End Sub

#End Region

#Region "Public Member Variables/Properties"
    Private _multichoiceBase As MultiChoiceQuestion

    ''' <summary>
    ''' Checks all ten map slots, not just the first AnswerCount. Any slot that differs from its own
    ''' index counts as randomized.
    ''' </summary>
    Public ReadOnly Property IsRandomized As Boolean Implements ITTMultiChoiceQuestion.IsRandomized
        Get
            For nIndex = 0 To _answerMap.Length - 1
                If _answerMap(nIndex) <> nIndex Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Parses each character to a zero-based answer index. Under NUMERIC_ZERO a digit is the index
    ''' itself; otherwise '1'..'9' give 0..8 and '0' gives 9. A–J and a–j give 0–9. Characters that
    ''' match nothing, or whose index is at least _answers.Count, are dropped. The kept indices are
    ''' mapped and written out as digits in the same bullet convention, so letter input also comes
    ''' out as digits.
    ''' </summary>
    Private Function ConvertAnswer(sResponse As String, Optional bReverse As Boolean = False) As String
        Dim answerMap As Integer()
        If bReverse = False Then
            answerMap = _answerMap
        Else
            answerMap = _reverseAnswerMap
        End If

        Dim baseQuestion As MultiChoiceQuestion = _base
        Dim sNewResponse As String = String.Empty
        Dim c As Char
        Dim answer As Integer = 0
        For Each c In sResponse
            ' Reset for each character so an unrecognized one stays at -1 and is skipped.
            answer = -1
            If Char.IsNumber(c) Then
                If baseQuestion.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                    answer = Val(c)
                ElseIf Val(c) = 0 Then
                    answer = 9
                Else
                    answer = Val(c) - 1
                End If
            ElseIf c >= "A"c AndAlso c <= "J"c Then
                answer = Asc(c) - 65
            ElseIf c >= "a"c AndAlso c <= "j"c Then
                answer = Asc(c) - 97
            End If

            If answer > -1 AndAlso answer < _answers.Count Then
                If baseQuestion.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                    ' Example in one-based style with _answerMap {2,0,1,...}: "1" gives index 0,
                    ' maps to 2, and comes out as "3".
                    answer = answerMap(answer)
                Else
                    answer = answerMap(answer) + 1
                    ' In one-based style the tenth answer is keyed as digit 0, so a mapped value
                    ' of 10 wraps to 0.
                    If answer = 10 Then answer = 0
                End If
                sNewResponse &= answer
            End If
        Next
        Return sNewResponse
    End Function

    'Converts the answer number if the bullet style is not numeric_zero!
    Public Overrides Function AddResponse(deviceID As String, response As String, timeStamp As Date) As TTResponse
        ' Translates from version order to base order before the base stores it. _rawResponse
        ' keeps the string exactly as the device sent it.
        Dim sResponse As String = ConvertAnswer(response, False)
        Dim resp As TTResponse = _base.AddResponse(deviceID, sResponse, timeStamp)

        If Not IsNothing(resp) Then
            resp._rawResponse = response

            ' Only responses the base accepted are tracked here. A repeat from the same device
            ' replaces the earlier one.
            If _responses.ContainsKey(deviceID) Then
                _responses(deviceID) = resp
            Else
                _responses.Add(deviceID, resp)
            End If
        End If

        Return resp
    End Function

    Public Overrides Function GetResults() As TTResults
        Return GetResults(_version.Participants)
    End Function

    ''' <summary>
    ''' Matching questions are returned unmapped. Otherwise rows are reordered into this
    ''' version's display order. Participants is the version's participant count; Responders
    ''' is the base result's count of those who answered.
    ''' </summary>
    Public Overrides Function GetResults(oList As ICollection(Of TTParticipant)) As TTResults
        If IsNothing(oList) Then
            Return GetResults()
        End If

        'don't remap matching questions
        If (Base.TPQuestionType = TTQuestionType.Matching) Then
            Return Base.GetResults(oList)
        End If

        Dim oBaseResults As TTResults = Base.GetResults(oList)

        Dim oResults As New TTResults

        ' Row nIndex of this version takes the base row at _answerMap(nIndex). Its label is the
        ' base row's name followed by _multichoiceBase.Valid(nIndex).
        For nIndex As Integer = 0 To _answers.Count - 1
            Dim oBaseResult As TTResult = oBaseResults._results(_answerMap(nIndex))
            oResults.AddResult(oBaseResult.Name & _multichoiceBase.Valid(nIndex), oBaseResult)
        Next

        ' The participant count comes from the version parent, while responder and response totals
        ' come from the base result.
        oResults.Participants = Parent.ParticipantCount
        oResults.Responders = oBaseResults.Responders
        oResults.Responses = oBaseResults.Responses
        oResults.Title = oBaseResults.Title

        Return oResults
    End Function

    Public Overrides ReadOnly Property ResponseHistoryEntries(sDeviceID As String) As IEnumerable(Of ResponseEntry)
        Get
            Dim out As New List(Of ResponseEntry)
            Dim baseEntries = Me.Base.ResponseHistoryEntries(sDeviceID)
            If Not IsNothing(baseEntries) Then
                For Each entry In baseEntries
                    ' The base stores base order, so each entry is translated back through the
                    ' reverse map into this version's numbering.
                    out.Add(New ResponseEntry(ConvertAnswer(entry.Response, True), entry.TimeStamp))
                Next
            End If
            Return out
        End Get
    End Property

#End Region

#Region "Answer mapping"

    ''' <summary>
    ''' The ten slots match the ten answer keys (A–J or 0–9) that ConvertAnswer recognizes.
    ''' </summary>
    Private _answerMap() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}
    Private _reverseAnswerMap() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}
    ''' <summary>
    ''' Recomputed from _answers by object identity rather than copied from _answerMap. Positions
    ''' with no answer, or with an answer not found in the base, map to themselves. Each call
    ''' returns a new array.
    ''' </summary>
    Public ReadOnly Property AnswerMap() As Integer()
        Get
            Dim oMap(9) As Integer
            For i As Integer = 0 To 9
                oMap(i) = -1
                If i < _answers.Count Then

                    Dim oAnswer = _answers(i)

                    For nAnswer As Integer = 0 To _multichoiceBase.AnswerCount - 1

                        If oAnswer Is _multichoiceBase.Answers(nAnswer) Then
                            oMap(i) = nAnswer
                            Exit For
                        End If

                    Next nAnswer


                    If oMap(i) = -1 Then oMap(i) = i
                Else
                    oMap(i) = i
                End If
            Next
            Return oMap
        End Get
    End Property

    ''' <summary>
    ''' Example with three base answers: oMap {1,0} gives _answerMap {1,0,2,3,...,9} and _answers
    ''' [base1, base0, base2]. Positions past oMap's length become identity. Every oMap value must
    ''' be in 0–9, because it indexes the reverse map. _answers is rebuilt only from base answers
    ''' whose index is below AnswerCount.
    ''' </summary>
    Public Sub MapAnswers(oMap() As Integer)
        Dim i As Integer
        _answers.Clear()

        For i = 0 To 9
            If i < oMap.Length Then
                _answerMap(i) = oMap(i)
                _reverseAnswerMap(oMap(i)) = i
            Else
                _answerMap(i) = i
                _reverseAnswerMap(i) = i
            End If
            If _answerMap(i) < _multichoiceBase.AnswerCount Then
                _answers.Add(_multichoiceBase.Answers(_answerMap(i)))
            End If
        Next
    End Sub
#End Region

#Region "ITTMultiChoiceQuestion Properties"
    ''' <summary>
    ''' Returns Nothing, not an empty sequence, when the version has no answers.
    ''' </summary>
    Public Overloads ReadOnly Property Answers As IEnumerable(Of TTAnswer)
        Get
            If _answers.Count = 0 Then Return Nothing
            Return _answers
        End Get
    End Property

    ''' <summary>
    ''' Turns a bullet number into a zero-based position. In one-based style (response + 9) Mod 10
    ''' maps 1 to 0 and 0 to 9. Positions outside _answers give Nothing.
    ''' </summary>
    Public Overloads Function AnswerLookup(response As Integer) As TTAnswer
        If _multichoiceBase.BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
            response = (response + 9) Mod 10
        End If
        If response < 0 Or response >= _answers.Count Then Return Nothing
        Return _answers(response)
    End Function

    ''' <summary>
    ''' The version's ordered answers. AnswerMap, GetBullet and FindBaseAnswerIndex compare these by
    ''' reference, so they must be the same objects the base holds.
    ''' </summary>
    Friend _answers As New List(Of TTAnswer)
    Public Overloads ReadOnly Property Answers(answerIndex As Integer) As TTAnswer
        Get
            If answerIndex < 0 OrElse answerIndex >= _answers.Count Then
                Return Nothing
            End If
            Return _answers(answerIndex)
        End Get
    End Property

    ''' <summary>
    ''' Raises PropertyChanged "Answers" so bound views refresh.
    ''' </summary>
    Friend Overloads Sub AddAnswer(oAnswer As TTAnswer)
        _answers.Add(oAnswer)
        NotifyPropertyChanged("Answers")
    End Sub


    Friend Overloads Sub RemoveAnswer(oAnswer As TTAnswer)
        _answers.Remove(oAnswer)
        NotifyPropertyChanged("Answers")
    End Sub

    Public Overloads Function HasCorrectAnswer(Optional answerNumber As Integer = -1) As Boolean
        ' answerNumber is a position in this version; the base counts in base order.
        If answerNumber > -1 AndAlso answerNumber < _answerMap.Length Then answerNumber = _answerMap(answerNumber)
        Return _multichoiceBase.HasCorrectAnswer(answerNumber)
    End Function

    Public ReadOnly Property HasAdvancedPoints As Boolean Implements ITTMultiChoiceQuestion.HasAdvancedPoints
        Get
            Return _multichoiceBase.HasAdvancedPoints
        End Get
    End Property

    ''' <summary>
    ''' Overridden only to bind the interface member. The value still comes from the base class.
    ''' </summary>
    Public Overrides ReadOnly Property IsGraded As Boolean Implements ITTMultiChoiceQuestion.IsGraded
        Get
            Return MyBase.IsGraded
        End Get
    End Property

    Public ReadOnly Property AnswerCount() As Integer Implements ITTMultiChoiceQuestion.AnswerCount
        Get
            Return _answers.Count
        End Get
    End Property


    ''' <summary>
    ''' Example: [a,b,c] with a move from 0 to 2. After RemoveAt the list is [b,c]; 2 is not below
    ''' the new count, so a is appended, giving [b,c,a] and map {1,2,0}. Every newIndex out of range
    ''' appends. An oldIndex out of range throws from the list indexer.
    ''' </summary>
    Public Sub MoveAnswer(oldIndex As Integer, newIndex As Integer) Implements ITTMultiChoiceQuestion.MoveAnswer
        Dim answer As TTAnswer = _answers(oldIndex)
        If Not answer Is Nothing Then
            _answers.RemoveAt(oldIndex)
            If newIndex >= 0 AndAlso newIndex < _answers.Count Then
                _answers.Insert(newIndex, answer)
            Else
                _answers.Add(answer)
            End If

            For nAnswer As Integer = 0 To _answers.Count - 1
                ' Both maps are rebuilt for each filled position. Slots past the answer count keep
                ' their old values.
                _answerMap(nAnswer) = FindBaseAnswerIndex(_answers(nAnswer))
                _reverseAnswerMap(_answerMap(nAnswer)) = nAnswer
            Next

            NotifyPropertyChanged("Answers")

        End If
    End Sub


    ''' <summary>
    ''' The bullet is taken for the answer's position in this version, so the letter or number shown
    ''' follows the version order. Returns "" if the answer is not in this version.
    ''' </summary>
    Public Function GetBullet(oAnswer As TTAnswer) As String Implements ITTMultiChoiceQuestion.GetBullet
        For nAnswer As Integer = 0 To _answers.Count - 1
            If oAnswer Is _answers(nAnswer) Then
                Return _multichoiceBase.GetBullet(nAnswer)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Returns 0 when the answer is not found, which cannot be told apart from the first base
    ''' answer.
    ''' </summary>
    Private Function FindBaseAnswerIndex(oAnswer As TTAnswer) As Integer
        For nAnswer As Integer = 0 To _multichoiceBase.AnswerCount - 1
            If oAnswer Is _multichoiceBase.Answers(nAnswer) Then
                Return nAnswer
            End If
        Next
        Return 0
    End Function


#End Region

#Region "Methods"
    ''' <summary>
    ''' The base generates the HTML, but it receives this version's ordered answers.
    ''' </summary>
    Public Overrides Function GetQuestionHTML(Optional ByVal showCorrectAnswer As Boolean = True) As String
        Return _multichoiceBase.GenerateQuestionHTML(showCorrectAnswer, _answers.ToArray)
    End Function

    Public Overrides Function GetResponseWareQuestionHTML(Optional ByVal showCorrectAnswer As Boolean = True) As String
        Return _multichoiceBase.GenerateResponseWareQuestionHTML(_answers.ToArray, showCorrectAnswer)
    End Function

    ''' <summary>
    ''' Prepares the object for writing to file
    ''' </summary>
    ''' <param name="xWriter">The System.Xml Writer object currently in use</param>
    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        'write the start element
        xWriter.WriteStartElement("question")

        'write the child elements
        XMLMethods.SimpleNode(xWriter, "guid", PublicMethods.ShowGUID(_base.GUID))

        ' Writes one answer GUID per version position, in version order. This list is the only
        ' record of the ordering in the file.
        xWriter.WriteStartElement("answermap")
        For nAnswer = 0 To _answers.Count - 1
            XMLMethods.SimpleNode(xWriter, "answer", PublicMethods.ShowGUID(_answers(nAnswer).ID))
        Next
        xWriter.WriteEndElement()


        'write the end element
        xWriter.WriteEndElement()
    End Sub

#End Region

    Public ReadOnly Property MultichoiceBase As MultiChoiceQuestion Implements ITTMultiChoiceQuestion.MultichoiceBase
        Get
            Return _multichoiceBase
        End Get
    End Property

    ''' <summary>
    ''' Converts a base-order response string into this version's numbering, using the reverse map.
    ''' </summary>
    Public Function ConvertResponseForVersion(sResponse As String) As String
        Return ConvertAnswer(sResponse, True)
    End Function
End Class
