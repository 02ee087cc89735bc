' Represents one version of a session's question set: an ordered list of versioned questions, each
' wrapping a question owned by the TTSession passed to the constructor. Score and response
' statistics come from session participants whose version reference is this instance. Load
' resolves each saved question GUID against the session through FindQuestionByID and wraps it with
' AddQuestion, so the session's questions must exist before a version is loaded. Save writes the
' same element layout back. The Friend lists _questions and _responders can be changed by other
' code in the assembly, and nothing in this class adds to _responders.
Option Strict On
Option Explicit On

Imports System.Xml

Public Class TTVersion
    Implements ITTQuestionList
    ''' <summary>
    ''' XML element names shared by Load and Save; renaming one stops existing files from loading.
    ''' </summary>
    Const kVersion As String = "version"
    Const kCode As String = "code"
    Const kQuestions As String = "questions"
    Const kQuestion As String = "question"
    ''' <summary>
    ''' Owning session, set only by the constructor; most members dereference it without a null
    ''' check.
    ''' </summary>
    Private _Session As TTSession

    ''' <summary>
    ''' Order here is both display and save order; Randomize replaces this list instance, so a
    ''' reference kept to the old list no longer tracks the version.
    ''' </summary>
    Friend _questions As List(Of TTVersionedQuestion) = New List(Of TTVersionedQuestion)
    Private _Code As String = String.Empty
    ''' <summary>
    ''' Source for the index-based participant lookup, Participants and ParticipantCount.
    ''' </summary>
    Friend _responders As List(Of TTResponder) = New List(Of TTResponder)

    Public Property Code As String
        Get
            Return _Code
        End Get
        Set(value As String)
            _Code = value
        End Set
    End Property

    Public ReadOnly Property Text As String Implements ITTQuestionList.Text
        Get
            Return (Common.DisplayString(My.Resources.Localization.VersionName, Code))
        End Get
    End Property
    ''' <summary>
    ''' Sums PerformancePoints over participants bound to this version, then divides by the
    ''' version's PerformancePoints and by their count, giving a mean fraction; e.g. two
    ''' participants with 30 and 40 against 50 points give 70/50/2 = 0.7. Returns 0 when nobody is
    ''' bound or the maximum is zero.
    ''' </summary>
    Public ReadOnly Property AveragePerformanceScore As Double
        Get
            Dim iPointSum As Double = 0
            Dim iRespToThisVersion As Integer = 0
            For Each s In BaseSession.ParticipantList.Participants
                If s.ValidVersionRef Is Me Then
                    iPointSum += s.PerformancePoints
                    iRespToThisVersion += 1
                End If
            Next
            If Me.PerformancePoints = 0 Or iRespToThisVersion = 0 Then
                Return 0
            End If
            Return iPointSum / Me.PerformancePoints / iRespToThisVersion
        End Get
    End Property
    ''' <summary>
    ''' Same averaging as AveragePerformanceScore but with CalculatedPoints: e.g. 18 and 24 points
    ''' against a 30-point maximum give 42/30/2 = 0.7.
    ''' </summary>
    Public ReadOnly Property AverageCalculatedScore As Double
        Get
            Dim iPointSum As Double = 0
            Dim iRespToThisVersion As Integer = 0
            For Each s In BaseSession.ParticipantList.Participants
                If s.ValidVersionRef Is Me Then
                    iPointSum += s.CalculatedPoints
                    iRespToThisVersion += 1
                End If
            Next
            If Me.CalculatedPoints = 0 Or iRespToThisVersion = 0 Then
                Return 0
            End If
            Return iPointSum / Me.CalculatedPoints / iRespToThisVersion
        End Get
    End Property
    ''' <summary>
    ''' Averages TotalPoints over this version's participants and divides by the session's
    ''' TotalPoints, not this version's; e.g. totals 10, 20 and 30 with a session total of 40 give
    ''' 60/3/40 = 0.5.
    ''' </summary>
    Public ReadOnly Property AverageScore As Double Implements ITTQuestionList.AverageScore
        Get
            Dim iPointSum As Double = 0
            ' The cast works only because ActiveParticipants returns Participants, which builds a
            ' List; if either returns another collection type, CType throws InvalidCastException.
            Dim activeList As List(Of TTParticipant) = CType(ActiveParticipants, List(Of TTParticipant))
            For Each s In activeList
                iPointSum += s.TotalPoints
            Next
            If Me.CalculatedPoints = 0 Or activeList.Count = 0 Then
                Return 0
            End If
            Return iPointSum / activeList.Count / Me.BaseSession.TotalPoints
        End Get
    End Property
    ''' <summary>
    ''' With session metadata present, the session's PerformancePoints is used; otherwise the sum of
    ''' this version's question maxima.
    ''' </summary>
    Public ReadOnly Property PerformancePoints As Double
        Get
            If _Session.MetaData IsNot Nothing Then
                Return Me._Session.PerformancePoints
            End If
            Return Me.CalculatedPoints
        End Get
    End Property
    ''' <summary>
    ''' An empty question list gives 0, which makes the score averages above return 0.
    ''' </summary>
    Public ReadOnly Property CalculatedPoints As Double
        Get
            Dim iResult = 0.0
            For Each vq In _questions
                iResult += vq.MaxPoints
            Next
            Return iResult
        End Get
    End Property
    ''' <summary>
    ''' Walks the session-wide responders and keeps those whose participant is bound to this
    ''' version; VB "/" returns a Double, so 7 responses from 2 responders gives 3.5, not 3.
    ''' </summary>
    Public ReadOnly Property AverageResponseCountPerResponder As Double
        Get
            Dim iResult = 0.0
            If Me.BaseSession._responders.Count = 0 Then Return iResult
            Dim iTotalResponses = 0
            Dim iTotalResponders = 0
            For Each s In BaseSession._responders.Keys
                Dim oResponder = BaseSession._responders(s)
                If oResponder.Participant.ValidVersionRef Is Me Then
                    iTotalResponses += oResponder.ResponseCount
                    iTotalResponders += 1
                End If
            Next
            If iTotalResponders = 0 Then Return iResult
            Return iTotalResponses / iTotalResponders
        End Get
    End Property
    ''' <summary>
    ''' Counts distinct responder DeviceIDs across all responses to this version's questions;
    ''' List.Contains is a linear scan, so the cost grows with the square of the device count.
    ''' </summary>
    Public ReadOnly Property HighestResponseCount As Double
        Get
            Dim iCount As New List(Of String)
            Dim vrResponse As TTResponse

            For Each q In Questions
                For Each vrResponse In q.Responses
                    If Not iCount.Contains(vrResponse.Responder.DeviceID) Then
                        iCount.Add(vrResponse.Responder.DeviceID)
                    End If
                Next
            Next

            Return iCount.Count
        End Get
    End Property
    Public ReadOnly Property Responders As IEnumerable(Of TTResponder)
        Get
            Return Me._responders
        End Get
    End Property
    '''''''''''
    '''' ITTQuestionList interface
    '''''''''''
#Region "Interface"
    ''' <summary>
    ''' Bounds-checked index into _responders; returns Nothing instead of throwing when the index is
    ''' out of range.
    ''' </summary>
    Private ReadOnly Property getParticips(index As Integer) As TTParticipant
        Get
            If index >= 0 AndAlso index < _responders.Count Then
                getParticips = _responders(index).Participant
            Else
                getParticips = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Finds the participant by device ID in the session list and returns it only if its
    ''' responder's Version is this instance; otherwise Nothing.
    ''' </summary>
    Private ReadOnly Property getParticips(deviceID As String) As TTParticipant Implements ITTQuestionList.Participant
        Get
            Dim participant As TTParticipant = _Session.ParticipantList.Participants(deviceID)
            If Not IsNothing(participant) AndAlso Not IsNothing(participant._responder) AndAlso participant._responder.Version Is Me Then
                Return participant
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Builds a new List on each call, in _responders order; callers here rely on the concrete List
    ''' type when they cast it.
    ''' </summary>
    Public ReadOnly Property Participants As IEnumerable(Of TTParticipant)
        Get
            Dim participantList As New List(Of TTParticipant)
            For Each item As TTResponder In _responders
                participantList.Add(item.Participant)
            Next
            Return participantList
        End Get
    End Property
    Public ReadOnly Property ParticipantCount As Integer Implements ITTQuestionList.ParticipantCount
        Get
            Return _responders.Count
        End Get
    End Property
    ''' <summary>
    ''' No filtering happens, so active participants and their count are the same as all
    ''' participants of this version.
    ''' </summary>
    Public ReadOnly Property ActiveParticipants As IEnumerable(Of TTParticipant) Implements ITTQuestionList.ActiveParticipants
        Get
            Return Participants
        End Get
    End Property
    Public ReadOnly Property ActiveParticipantsCount As Integer Implements ITTQuestionList.ActiveParticipantsCount
        Get
            Return ParticipantCount
        End Get
    End Property

    Public ReadOnly Property BaseSession As TTSession Implements ITTQuestionList.BaseSession
        Get
            Return _Session
        End Get
    End Property
    ''' <summary>
    ''' A version is never the master list; QuestionListType likewise always reports Version.
    ''' </summary>
    Public ReadOnly Property IsMasterList As Boolean Implements ITTQuestionList.IsMasterList
        Get
            Return False
        End Get
    End Property

#End Region
    ''' <summary>
    ''' Single-response questions get the multi-choice wrapper, which LoadQuestion and Randomize
    ''' later DirectCast to; every other type gets the plain wrapper. The new wrapper is appended at
    ''' the end.
    ''' </summary>
    Public Function AddQuestion(question As TTQuestion) As TTVersionedQuestion
        Dim vq As TTVersionedQuestion
        If question.BaseQuestionType = TTQuestionType.SingleResponse Then
            vq = New TTVersionedMultiChoiceQuestion(question, Me)
        Else
            vq = New TTVersionedQuestion(question, Me)
        End If
        _questions.Add(vq)

        Return vq
    End Function

    ''' <summary>
    ''' For a single-response question with more answers than max, clones it, randomly drops enough
    ''' incorrect answers to reach max, and adds the clone to the session. E.g. 6 answers with 1
    ''' correct and max 4 removes 2 random wrong answers. Correct answers are never removed, so 5
    ''' answers with 3 correct and max 1 can remove only 2 and the clone keeps 3.
    ''' </summary>
    Public Function AddQuestionLimited(ByVal question As TTQuestion, max As Integer, session As TTSession) As TTVersionedQuestion
        Dim vq As TTVersionedQuestion
        If question.BaseQuestionType = TTQuestionType.SingleResponse Then
            If DirectCast(question, MultiChoiceQuestion).AnswerCount > max Then
                Dim removeID As List(Of Guid)
                Dim q As TTQuestion = New MultiChoiceQuestion(question.Parent)
                q.ExactCopyQuestion(question)
                ' A fresh GUID keeps the clone distinct from the original when questions are
                ' resolved by ID.
                q.GUID = Guid.NewGuid
                Dim generator = New Random
                ' Ordering by a random key shuffles the answers, so Take picks a random subset of
                ' the incorrect ones.
                Dim ranks = DirectCast(question, MultiChoiceQuestion).Answers.OrderBy(Function(answ) generator.Next)
                removeID = ranks.Where(Function(answ) Not answ.IsCorrect).Select(Function(answ) answ.ID).Take(DirectCast(question, MultiChoiceQuestion).AnswerCount - max).ToList

                ' Removes each chosen answer by index; Exit For is required because the removal
                ' shifts the remaining answers down while the loop bound still uses the original
                ' count, so continuing would run past the end.
                For Each id In removeID
                    For i = 0 To DirectCast(question, MultiChoiceQuestion).AnswerCount - 1
                        If DirectCast(q, MultiChoiceQuestion).Answers(i).ID = id Then
                            DirectCast(q, MultiChoiceQuestion).RemoveAnswer(i)
                            Exit For
                        End If
                    Next
                Next

                ' Takes the session's last question as the copy, which requires ExactCopyQuestion
                ' to append it at the end.
                session.ExactCopyQuestion(q)
                vq = New TTVersionedMultiChoiceQuestion(session.Questions(session.QuestionCount - 1), Me)
            Else
                vq = New TTVersionedMultiChoiceQuestion(question, Me)
            End If
        Else
            vq = New TTVersionedQuestion(question, Me)
        End If
        _questions.Add(vq)

        Return vq
    End Function

    ''' <summary>
    ''' Appends an existing wrapper as-is, with no check for duplicates or for which version built
    ''' it.
    ''' </summary>
    Public Function AddQuestion(oVersionedQuestion As TTVersionedQuestion) As TTVersionedQuestion
        _questions.Add(oVersionedQuestion)
        Return oVersionedQuestion
    End Function

    Public ReadOnly Property Questions As IEnumerable(Of TTVersionedQuestion)
        Get
            Return (_questions)
        End Get
    End Property
    ''' <summary>
    ''' Out-of-range indexes return Nothing here, whereas the interface indexer by index lets List
    ''' throw ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(index As Integer) As TTVersionedQuestion
        Get
            If index >= 0 AndAlso index < _questions.Count Then
                Return _questions(index)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ReadOnly Property QuestionCount As Integer
        Get
            Return (_questions.Count)
        End Get
    End Property
    ''' <summary>
    ''' Counts by TPQuestionType; QuestionCountByType below gives the same result.
    ''' </summary>
    Public ReadOnly Property QuestionCount(questionType As TTQuestionType) As Integer Implements ITTQuestionList.QuestionCount
        Get
            Dim iResult As Integer = 0
            For n As Integer = 0 To _questions.Count - 1
                If _questions(n).TPQuestionType = questionType Then
                    iResult += 1
                End If
            Next n
            Return (iResult)
        End Get
    End Property
    Public ReadOnly Property QuestionCountByType(oType As TTQuestionType) As Integer
        Get
            QuestionCountByType = 0
            Dim q As TTVersionedQuestion
            For Each q In _questions
                If q.TPQuestionType = oType Then
                    QuestionCountByType += 1
                End If
            Next q
        End Get
    End Property

    ''' <summary>
    ''' Expects the reader on the &lt;version&gt; start tag and reads children until
    ''' &lt;/version&gt;, skipping unknown elements. The final Read consumes the end tag so the
    ''' caller continues after it. Loaded questions are appended to whatever _questions already
    ''' holds.
    ''' </summary>
    Public Sub Load(srData As XmlReader)
        srData.Read() 'Start Element TTVERSION
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> kVersion '</version>
            Select Case srData.Name
                Case kCode
                    _Code = ReadXMLString(srData)
                Case kQuestions
                    LoadQuestionList(srData)
                Case Else
                    DestroyUnknownNode(srData)
            End Select
            EatWhiteSpace(srData)
        End While
        srData.Read() 'EndElement TTVERSION

    End Sub

    ''' <summary>
    ''' The "guid" child must come before "answermap", because the map is built from the question
    ''' and wrapper resolved by the guid.
    ''' </summary>
    Private Sub LoadQuestion(srData As XmlReader)
        Dim sValue As String = String.Empty
        Dim oQuestion As TTQuestion = Nothing
        Dim oVersionedQuestion As TTVersionedQuestion = Nothing
        Dim oMCVQuestion As TTVersionedMultiChoiceQuestion = Nothing
        Dim iMapIndex As Integer = 0
        srData.Read() 'Start Element TTVQUESTION
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> kQuestion
            Select Case srData.Name
                Case "guid"
                    sValue = ReadXMLString(srData)
                    oQuestion = _Session.FindQuestionByID(New Guid(sValue))
                    If oQuestion Is Nothing Then
                        Debugger.Break()
                    End If
                    oVersionedQuestion = AddQuestion(oQuestion)
                    oMCVQuestion = Nothing
                    If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                        oMCVQuestion = DirectCast(oVersionedQuestion, TTVersionedMultiChoiceQuestion)
                    End If
                Case "answermap"
                    ' Starts as an identity map for up to ten answers; each saved answer GUID
                    ' overwrites the next slot with its current index. E.g. saved GUIDs of answers
                    ' 2, 0, 1 give {2,0,1,3,…}. An unmatched GUID leaves its slot unchanged but
                    ' still advances the index, and an eleventh entry raises
                    ' IndexOutOfRangeException.
                    Dim iMap() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}
                    iMapIndex = 0
                    Dim oQuestionMC = CType(oQuestion, MultiChoiceQuestion)
                    If Not srData.IsEmptyElement Then
                        srData.Read() 'Start answermap
                        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "answermap"
                            If srData.Name = "answer" Then
                                Dim guidString = ReadXMLString(srData)
                                For i = 0 To oQuestionMC.AnswerCount - 1
                                    ' Matching uses ShowGUID's text form, so the saved strings
                                    ' must use the same format.
                                    If ShowGUID(oQuestionMC.Answers(i).ID) = guidString Then
                                        iMap(iMapIndex) = i
                                        Exit For
                                    End If
                                Next
                                iMapIndex += 1
                            Else
                                DestroyUnknownNode(srData)
                            End If
                            EatWhiteSpace(srData)
                        End While
                        ' oMCVQuestion is set only for single-response questions, so a non-empty
                        ' answermap under any other type leaves it Nothing here.
                        oMCVQuestion.MapAnswers(iMap)
                    End If
                    ' Consumes the answermap end tag, or the empty element itself when it had no
                    ' children.
                    srData.Read() 'End Element answermap
                Case Else
                    DestroyUnknownNode(srData)
            End Select
            EatWhiteSpace(srData)
        End While
        srData.Read() 'End Element TTVQUESTION
    End Sub

    ''' <summary>
    ''' An empty &lt;questions/&gt; is skipped; the final Read consumes either that element or the
    ''' end tag.
    ''' </summary>
    Private Sub LoadQuestionList(srData As XmlReader)
        If Not srData.IsEmptyElement Then
            srData.Read() 'Start Element TTVQUESTIONS
            While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> kQuestions '</ArrayOfTTVQuestion>
                Select Case srData.Name
                    Case kQuestion
                        LoadQuestion(srData)
                    Case Else
                        DestroyUnknownNode(srData)
                End Select
                EatWhiteSpace(srData)
            End While
        End If
        srData.Read() 'EndElement TTVQUESTIONS
    End Sub

    ''' <summary>
    ''' Writes &lt;version&gt; with its code followed by &lt;questions&gt;, the layout Load expects.
    ''' </summary>
    Public Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement(kVersion)
        SimpleNode(xWriter, kCode, _Code)
        SaveQuestions(xWriter)
        xWriter.WriteEndElement()
    End Sub

    Private Sub SaveQuestions(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement(kQuestions)
        For Each q In _questions
            q.Save(xWriter)
        Next
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Delegates to the session, so a response anywhere in the session counts, not only responses
    ''' to this version.
    ''' </summary>
    Public ReadOnly Property HasResponses As Boolean
        Get
            Return _Session.HasResponses
        End Get
    End Property
    Public ReadOnly Property QuestionListType As ITTQuestionList.TTQuestionListType Implements ITTQuestionList.QuestionListType
        Get
            Return ITTQuestionList.TTQuestionListType.Version
        End Get
    End Property
    ''' <summary>
    ''' Returns a new list typed as ITTQuestion; adding to it does not change this version.
    ''' </summary>
    Private ReadOnly Property ITTQuestionList_Questions As IEnumerable(Of ITTQuestion) Implements ITTQuestionList.Questions
        Get
            Dim oList As New List(Of ITTQuestion)
            For Each q In Questions
                oList.Add(q)
            Next q
            Return oList
        End Get
    End Property
    Private ReadOnly Property ITTQuestionList_Questions(index As Integer) As ITTQuestion Implements ITTQuestionList.Question
        Get
            Return _questions(index)
        End Get
    End Property
    ''' <summary>
    ''' Linear search returning the first question whose Key matches; Nothing when none does.
    ''' </summary>
    Private ReadOnly Property ITTQuestionList_Questions(key As String) As ITTQuestion Implements ITTQuestionList.Question
        Get
            Dim i As Integer
            For i = 0 To _questions.Count - 1
                If _questions(i).Key = key Then
                    Return _questions(i)
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Matches by Key equality only.
    ''' </summary>
    Friend Function ContainsQuestion(question As ITTQuestion) As Boolean Implements ITTQuestionList.ContainsQuestion
        Dim i As Integer
        For i = 0 To _questions.Count - 1
            If _questions(i).Key = question.Key Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Friend constructor: only code in this assembly can create a version, and it must supply the
    ''' session.
    ''' </summary>
    Friend Sub New(oSession As TTSession)
        _Session = oSession
    End Sub
    ''' <summary>
    ''' Forwards to the session; the add, move and randomize methods here do not call it themselves.
    ''' </summary>
    Public Sub MakeDirty() Implements ITTQuestionList.MakeDirty
        _Session.MakeDirty()
    End Sub

    ''' <summary>
    ''' Returns the position of the first Key match, or -1 when the question is absent.
    ''' </summary>
    Public Function IndexOf(question As TTQuestion) As Integer
        Dim i As Integer
        For i = 0 To _questions.Count - 1
            If _questions(i).Key = question.Key Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Invalid or unchanged indexes are ignored. A target at or past the last slot moves the
    ''' question to the end. Otherwise it is removed and reinserted, one slot earlier when moving
    ''' forward because the removal shifted later items down: with A,B,C,D,E, moving 0 to 3 gives
    ''' B,C,A,D,E, and moving 3 to 1 gives A,D,B,C,E.
    ''' </summary>
    Public Sub MoveQuestion(originalIndex As Integer, newIndex As Integer) Implements ITTQuestionList.MoveQuestion
        If originalIndex < 0 OrElse originalIndex >= _questions.Count OrElse newIndex < 0 OrElse newIndex = originalIndex Then Return
        Dim vq As TTVersionedQuestion
        If newIndex >= _questions.Count - 1 Then
            vq = _questions(originalIndex)
            _questions.RemoveAt(originalIndex)
            _questions.Add(vq)
        Else
            vq = _questions(originalIndex)
            _questions.RemoveAt(originalIndex)
            If newIndex >= originalIndex Then
                _questions.Insert(newIndex - 1, vq)
            Else
                _questions.Insert(newIndex, vq)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False without changing anything when the session has responses. Each shuffle
    ''' repeatedly moves a randomly chosen remaining item to a new list, giving a uniform random
    ''' order. True/false questions keep their answer order.
    ''' </summary>
    Public Function Randomize(doQuestions As Boolean, doAnswers As Boolean) As Boolean
        Dim generator As New System.Random()
        Dim iPosition As Integer
        Dim q As TTVersionedQuestion
        If HasResponses Then Return False
        If doQuestions Then
            Dim newQuestions As New List(Of TTVersionedQuestion)

            While _questions.Count > 0
                iPosition = generator.Next(_questions.Count)
                newQuestions.Add(_questions(iPosition))
                _questions.RemoveAt(iPosition)
            End While
            _questions = newQuestions
        End If
        If doAnswers Then
            Dim mc As TTVersionedMultiChoiceQuestion
            For iQuestionNumber As Integer = 0 To _questions.Count - 1
                q = _questions(iQuestionNumber)
                If q.Base.BaseQuestionType = TTQuestionType.SingleResponse Then
                    mc = DirectCast(q, TTVersionedMultiChoiceQuestion)
                    If mc.MultichoiceBase.TrueFalse = True Then GoTo NextQuestion
                    Dim newAnswers As New List(Of TTAnswer)

                    While mc._answers.Count > 0
                        iPosition = generator.Next(mc._answers.Count)
                        newAnswers.Add(mc._answers(iPosition))
                        mc._answers.RemoveAt(iPosition)
                    End While
                    mc._answers = newAnswers
                End If
NextQuestion:
            Next iQuestionNumber
        End If
        Return True
    End Function
#Region "Demographics"
    ''' <summary>
    ''' Participant-list groups come first, then question-based groups.
    ''' </summary>
    Public Function BuildDemographics() As List(Of TTDemographic) Implements ITTQuestionList.BuildDemographics
        Dim oDemos As New List(Of TTDemographic)
        GetDemographicsFromParticipantList(oDemos)
        GetDemographicsFromQuestions(oDemos)
        Return oDemos
    End Function

    ''' <summary>
    ''' Builds one demographic for each participant-list header flagged as a group, over this
    ''' version's participants only.
    ''' </summary>
    Private Sub GetDemographicsFromParticipantList(ByRef oList As List(Of TTDemographic))
        Dim demographic As TTDemographic
        For Each h In BaseSession.ParticipantList.Headers
            If h.Group Then
                demographic = TTDemographic.MakeDemographic(CType(Participants, List(Of TTParticipant)), h)
                demographic.DisplayName = Common.DisplayString(My.Resources.Localization.ParticipantListDemographicSpecifier, demographic.Name)
                oList.Add(demographic)
            End If
        Next h
    End Sub

    ''' <summary>
    ''' Uses only non-anonymous group-assignment questions of single- or multi-response type; the
    ''' display name carries the 1-based position in this version, so the third question shows "3".
    ''' </summary>
    Private Sub GetDemographicsFromQuestions(ByRef oList As List(Of TTDemographic))
        Dim oVersionedQuestion As TTVersionedQuestion
        Dim oDemographic As TTDemographic
        For iQuestionNumber As Integer = 0 To QuestionCount - 1
            oVersionedQuestion = _questions(iQuestionNumber)
            If oVersionedQuestion.Base.GroupAssignment = True AndAlso oVersionedQuestion.Base.Anonymous = False Then
                If oVersionedQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse oVersionedQuestion.TPQuestionType = TTQuestionType.MultiResponse Then
                    oDemographic = TTDemographic.MakeDemographic(CType(Participants, List(Of TTParticipant)), oVersionedQuestion.Base, False)
                    oDemographic.DisplayName = Common.DisplayString(My.Resources.Localization.QuestionDemographicSpecifier, oDemographic.Name, CStr(iQuestionNumber + 1))
                    oList.Add(oDemographic)
                End If
            End If
        Next iQuestionNumber
    End Sub
#End Region
    ''' <summary>
    ''' Narratives come from the session and are shared by all its versions; out-of-range indexes
    ''' return Nothing.
    ''' </summary>
    Public ReadOnly Property Narratives(index As Integer) As TTNarrative Implements ITTQuestionList.Narratives
        Get
            If index >= 0 AndAlso index < _Session.Narratives.Count Then
                Return _Session.Narratives(index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Narratives As List(Of TTNarrative)
        Get
            Return _Session.Narratives
        End Get
    End Property
End Class
