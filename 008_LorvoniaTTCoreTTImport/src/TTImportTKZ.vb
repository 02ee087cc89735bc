' Builds a TTSession from an XML document that holds exactly one "session" element. It reads the
' session attributes, then walks the session's children in document order: participant list, user
' feedback, an answer key of versions and their questions (answer slots, key, keywords, standards
' and scored responses), and device indexes. The instance fields carry the current session,
' version, question, participant list, participant, default scores and per-question flags between
' LoadSessionXML and its helpers. The helpers therefore only work on the question that
' LoadSessionXML has just created. Child order in the XML matters, because device indexes can only
' reach responders that already exist.
Option Explicit On
Option Strict On

Imports Lorvonia.TTSessionLibrary
Imports System.Xml

Public Class TTImportTKZ
    Private oSession As TTSession
    Private oVersion As TTVersion
    Private oQuestion As TTQuestion
    Private oPartList As TTParticipantList
    Private oParticipant As TTParticipant
    ''' <summary>
    ''' Default correct and incorrect scores copied into each new question by LoadQuestion; an
    ''' "answerkey" element replaces them before its questions load.
    ''' </summary>
    Private dDefaultCorrect As Double = 1.0
    Private dDefaultIncorrect As Double = 0.0
    ''' <summary>
    ''' iVersion counts version nodes; iQuestion is the 1-based position of the next accepted
    ''' question within its version and goes into the question text.
    ''' </summary>
    Private iVersion As Integer = 0
    Private iQuestion As Integer = 0
    ''' <summary>
    ''' Per-question flags, reset for each question node: bIsTrueFalse for type "T" and bIsSingle
    ''' for type "Q". LoadQuestion, LoadAttribute and LoadQuestionChild read them to choose answer
    ''' slots, response limits and key parsing.
    ''' </summary>
    Private bIsTrueFalse As Boolean = False
    Private bIsSingle As Boolean = False
    ''' <summary>
    ''' Timestamp for every loaded response and for the start and end time of each question that has
    ''' a "responses" child; it defaults to construction time and can be set by the caller before
    ''' loading.
    ''' </summary>
    Public ModifiedDate As DateTime = Now
    Private lDateDiff As Long = DateDiff(DateInterval.Hour, Now, Now.ToUniversalTime())
    Public Const kFIBOTHERPLACEHOLDER As String = "TPAW_Other_FIB_Responses"

    ''' <summary>
    ''' Returns Nothing unless the document has exactly one "session" element; otherwise returns the
    ''' filled session. oCounts gets one accepted or skipped tally per question node; when the
    ''' caller passes none, a private instance is used and its tallies are discarded.
    ''' </summary>
    Public Function LoadSessionXML(ByVal oDoc As System.Xml.XmlDocument, _
                          Optional ByVal oCounts As Lorvonia.TTSessionLibrary.QuestionTypeCounts = Nothing) _
                    As Lorvonia.TTSessionLibrary.TTSession

        If IsNothing(oCounts) Then
            oCounts = New QuestionTypeCounts()
        End If

        If oDoc.GetElementsByTagName("session").Count <> 1 Then
            Return Nothing
        End If

        Dim oSessNode As System.Xml.XmlNode = oDoc.GetElementsByTagName("session").Item(0)
        If oSessNode.Name <> "session" Then
            Return Nothing
        Else

            ' The session is held in a field, so each call replaces the session built by any
            ' earlier call on this instance.
            oSession = New TTSession(TTSessionType.TorleVia)

            ' A missing or empty id gets a fresh random GUID; any other value must parse as a
            ' GUID, or the Guid constructor throws.
            Dim sSessionID As String = GetAttrValue(oSessNode.Attributes("id"))
            If sSessionID Is Nothing OrElse sSessionID = "" Then
                oSession.SessionID = Guid.NewGuid
            Else
                oSession.SessionID = New Guid(sSessionID)
            End If

            Dim Version As Integer = CInt(GetAttrValue(oSessNode.Attributes("xmlversion")))
            ' The session is anonymous unless a "participantlist" child is found; the check at the
            ' end then calls MakeAnonymous.
            oSession.Anonymous = True
            oSession.ProductName = GetAttrValue(oSessNode.Attributes("application"))
            oSession.ProductVersion = GetAttrValue(oSessNode.Attributes("tpversion"))
            oSession.ControlNumber = GetAttrValue(oSessNode.Attributes("controlnumber"))
            oSession.Simulated = ReadBoolean(GetAttrValue(oSessNode.Attributes("simulated")))

            ' Children are handled in document order, so feedback times use CreationDate as it
            ' stands when "userfeedback" is reached, and the answer key may later move
            ' CreationDate earlier.
            For Each Node As XmlNode In oSessNode.ChildNodes
                Select Case Node.Name
                    Case "participantlist"
                        oSession.Anonymous = False
                        Dim oLoadedList As New TTParticipantList
                        ' LoadParticipantList reads the first "participantlist" anywhere in the
                        ' document, not this node, and returns Nothing when that element lacks a
                        ' "plistversion" attribute; the list created on the line above is replaced
                        ' at once.
                        oLoadedList = LoadParticipantList(oDoc)
                        oSession.ApplyParticipantList(oLoadedList)
                        Common.MoveUserInfoToResponder(oSession.ParticipantList)
                    Case "userfeedback"
                        ' Every child is cast to XmlElement, so a comment or text node here throws
                        ' InvalidCastException.
                        For Each oFeedNode As XmlElement In Node.ChildNodes
                            Dim FeedTime As New Date
                            Dim TTFeed As TTSessionLibrary.TTEvents.ITTEvent
                            ' XmlElement.GetAttribute returns an empty string for a missing
                            ' attribute, so feedback without a device becomes a legacy session
                            ' event.
                            If oFeedNode.GetAttribute("device") Is Nothing OrElse oFeedNode.GetAttribute("device") = "" Then
                                ' Subtracting Date.MinValue turns the parsed time into an offset,
                                ' which is added to midnight of the creation date. For example,
                                ' time "10:30:00" gives 10 hours 30 minutes after the start of the
                                ' session's creation day.
                                FeedTime = oSession.CreationDate.Date + (CType(oFeedNode.GetAttribute("time"), Date) - Date.MinValue)
                                TTFeed = New Lorvonia.TTSessionLibrary.TTEvents.LegacySessionEvent(oFeedNode.InnerText)
                                TTFeed.TimeStamp = FeedTime
                                oSession.AddEvent(TTFeed)
                            Else
                                ' Feedback tied to a device is stored as a feedback message, with
                                ' its time worked out in the same way as a legacy event.
                                Dim ttmFeedback As TTMessage = TTMessage.CreateFromLegacy(oSession.CreationDate.Date + (CType(oFeedNode.GetAttribute("time"), Date) - Date.MinValue), oFeedNode.InnerText, oFeedNode.GetAttribute("device"))
                                oSession.AddFeedback(ttmFeedback)
                            End If
                        Next
                    Case "answerkey"
                        oSession.Description = GetAttrValue(Node.Attributes("description"))
                        dDefaultCorrect = CDbl(GetAttrValue(Node.Attributes("correctvalue")))
                        dDefaultIncorrect = CDbl(GetAttrValue(Node.Attributes("incorrectvalue")))
                        iVersion = 0
                        ' Versions sit one level down, under the answer key's first child;
                        ' reassigning the loop variable does not disturb the outer For Each, which
                        ' keeps its own enumerator.
                        Node = Node.FirstChild()
                        For Each oVerNode As XmlNode In Node.ChildNodes
                            Dim oQNode As XmlNode
                            iVersion += 1
                            ' Question numbering restarts at 1 for each version.
                            iQuestion = 1
                            oVersion = oSession.AddVersion(GetAttrValue(oVerNode.Attributes("code")))
                            ' Questions of a version sit under the version node's first child.
                            oVerNode = oVerNode.FirstChild()
                            For Each oQNode In oVerNode.ChildNodes
                                ' Clear the current question and flags so nothing carries over
                                ' from the previous question node.
                                oQuestion = Nothing
                                bIsTrueFalse = False
                                bIsSingle = False
                                ' A node without a "type" attribute throws here. "T" is stored as
                                ' a single-response question and marked true/false. Unknown types
                                ' are tallied as skipped, the node is ignored, and iQuestion does
                                ' not advance.
                                Select Case oQNode.Attributes("type").Value
                                    Case "Q"
                                        bIsSingle = True
                                        oQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                                        oCounts.AddAccepted(TTQuestionType.SingleResponse)
                                    Case "U"
                                        oQuestion = oSession.AddQuestion(TTQuestionType.MultiResponse)
                                        oCounts.AddAccepted(TTQuestionType.MultiResponse)
                                    Case "E"
                                        oQuestion = oSession.AddQuestion(TTQuestionType.Essay)
                                        oCounts.AddAccepted(TTQuestionType.Essay)
                                    Case "F"
                                        oQuestion = oSession.AddQuestion(TTQuestionType.ShortAnswer)
                                        oCounts.AddAccepted(TTQuestionType.ShortAnswer)
                                    Case "N"
                                        oQuestion = oSession.AddQuestion(TTQuestionType.Numeric)
                                        oCounts.AddAccepted(TTQuestionType.Numeric)
                                    Case "H"
                                        oQuestion = oSession.AddQuestion(TTQuestionType.Matching)
                                        oCounts.AddAccepted(TTQuestionType.Matching)
                                    Case "T"
                                        oQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                                        oCounts.AddAccepted(TTQuestionType.SingleResponse)
                                        bIsTrueFalse = True
                                    Case Else
                                        oQuestion = Nothing
                                        oCounts.AddSkipped(TTQuestionType.Unknown)
                                End Select

                                If Not oQuestion Is Nothing Then

                                    ' added to handle essay questions set to not show results
                                    If Not oQuestion.TPQuestionType = TTQuestionType.Essay Then
                                        oQuestion.ShowResults = True
                                    End If

                                    ' LoadQuestion works on oQuestion and the flags set just
                                    ' above, not on values passed to it.
                                    LoadQuestion(oQNode)
                                    ' Replaces any loaded text with the localized name pattern.
                                    ' The second accepted question of version "A" is filled with
                                    ' "A" and "2".
                                    oQuestion.Text = Common.DisplayString(My.Resources.Localization.TorleViaQuestionName, oVersion.Code, CStr(iQuestion))
                                    If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                                        Dim oMC As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                                        ' If the key marked both True and False correct, for
                                        ' example an "answers" list with both "TRUE" and "FALSE",
                                        ' neither answer is left correct.
                                        If oMC.TrueFalse Then
                                            If oMC.Answers(0).ValueType = TTValueType.Correct AndAlso oMC.Answers(1).ValueType = TTValueType.Correct Then
                                                oMC.Answers(0).ValueType = TTValueType.Incorrect
                                                oMC.Answers(1).ValueType = TTValueType.Incorrect
                                            End If
                                        End If
                                    End If
                                    oVersion.AddQuestion(oQuestion)
                                    iQuestion += 1
                                    ' Only questions with responses get a start time
                                    ' (ModifiedDate), so the session's creation date moves back to
                                    ' the earliest such time.
                                    If oQuestion.StartTime < oSession.CreationDate Then oSession.CreationDate = oQuestion.StartTime
                                End If
                            Next
                        Next
                    ' Each device index entry names a responder id, a version code and a
                    ' provisional flag; its inner text is the device's test index, parsed with
                    ' CInt.
                    Case "deviceindexes"
                        For Each oDevInd As XmlNode In Node.ChildNodes
                            Dim sDevID As String = GetAttrValue(oDevInd.Attributes("id"))
                            Dim sVer As String = GetAttrValue(oDevInd.Attributes("version"))
                            Dim bTest As Boolean = CBool(GetAttrValue(oDevInd.Attributes("provisional")))
                            ' A version is assigned only when both the responder and the version
                            ' code are found; an unknown responder id skips the rest of that
                            ' entry.
                            If oSession.Responder(sDevID) IsNot Nothing AndAlso oSession.Version(sVer) IsNot Nothing Then
                                oSession.Responder(sDevID).SetVersion(oSession.Version(sVer))
                            End If

                            If Not IsNothing(oSession.Responder(sDevID)) Then
                                oSession.Responder(sDevID).DeviceTestIndex = CInt(oDevInd.InnerText)

                                ' "provisional" is read with CBool, so it must be a Boolean or
                                ' numeric string; true gives Provisional and anything else gives
                                ' Finalized.
                                If bTest Then
                                    oSession.Responder(sDevID).TestState = TTResponder.TTTestState.Provisional
                                Else
                                    oSession.Responder(sDevID).TestState = TTResponder.TTTestState.Finalized
                                End If
                            End If
                        Next

                        ' Responders that deviceindexes did not give a version get the first
                        ' version of the question behind their first response. One left with no
                        ' response (a cleared key press) stays without a version.
                        For Each oResp As TTResponder In oSession.Responders
                            If IsNothing(oResp.Version) AndAlso oResp.ResponseCount > 0 Then oResp.SetVersion(oResp.ResponseByIndex(0).Question.VersionList(0))
                        Next
                End Select
            Next


            If oSession.Anonymous Then
                oSession.MakeAnonymous()
            End If

        End If

        Return oSession
    End Function
    Private Function GetAnswerIndex(ByVal sResponse As String) As String
        ' Translate answer letters A-J to their digits
        ' If not just return as is

        Dim i As Integer

        Dim chArray() As Char = sResponse.ToCharArray()
        ' swap out Letters with Numbers if they are letters
        For i = 0 To chArray.Length - 1
            If Not Char.IsDigit(chArray(i)) Then

                Select Case chArray(i)
                    Case "A"c
                        chArray(i) = "1"c
                    Case "B"c
                        chArray(i) = "2"c
                    Case "C"c
                        chArray(i) = "3"c
                    Case "D"c
                        chArray(i) = "4"c
                    Case "E"c
                        chArray(i) = "5"c
                    Case "F"c
                        chArray(i) = "6"c
                    Case "G"c
                        chArray(i) = "7"c
                    Case "H"c
                        chArray(i) = "8"c
                    Case "I"c
                        chArray(i) = "9"c
                    Case "J"c
                        chArray(i) = "0"c
                End Select

            End If

        Next


        Return New String(chArray)
    End Function
    Protected Sub LoadQuestionChild(ByVal oChild As System.Xml.XmlNode)

        ' Handles one child element of the current question node, by lowercased name; it relies on
        ' oQuestion, its answer slots and the flags already being set by LoadQuestion.
        Select Case LCase(oChild.Name)
            Case "answers"
                Dim oElement As XmlElement
                Dim oMC As MultiChoiceQuestion
                Dim oNum As NumericResponseQuestion
                Dim oSA As ShortAnswerQuestion
                Dim i, j, k As Integer
                Dim sAnswer, sMatch As String
                ' Matching questions also take this branch, since they are told apart by
                ' TPQuestionType inside it.
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    oMC = CType(Me.oQuestion, MultiChoiceQuestion)
                    ' When a key is given, every answer is first reset (Incorrect, or NoValue for
                    ' matching) with its points cleared, so only the listed answers end up
                    ' correct; an empty list leaves the answers as created.
                    If oChild.ChildNodes.Count > 0 Then
                        For i = 0 To oMC.AnswerCount - 1
                            ' Set all necessary fields
                            If oQuestion.TPQuestionType = TTQuestionType.Matching Then
                                'Don't wipe out scoring values for matching questions
                                oMC.Answers(i).ValueType = TTValueType.NoValue
                            Else
                                oMC.Answers(i).ValueType = TTValueType.Incorrect
                            End If

                            oMC.Answers(i).UnsetPoints()
                        Next
                    End If

                    ' Each child element is one key entry; for matching, its position i is also
                    ' the match index.
                    For i = 0 To oChild.ChildNodes.Count - 1
                        oElement = CType(oChild.ChildNodes.Item(i), XmlElement)
                        ' determine which is Correct
                        j = -1
                        ' The entry is uppercased, so "b" and "t" are accepted like "B" and "T".
                        sAnswer = UCase(oElement.InnerText)
                        ' Determine the correct answer based upon InnerText
                        '    It can be a (T)rue or (F)alse
                        '    A (1-9) type of numeric -- which for 1 - 9 is 1 - 1, 2 - 2, ..., but for 0 is 1 - 10
                        '    or (a-j) or (A-J) -- where A (or a) is the first answer
                        Select Case sAnswer
                            Case "TRUE", "T"
                                j = 0   ' we need this one to be true and we'll set answers in a moment
                                oMC.BulletStyle = TTBulletStyle.NUMERIC
                            Case "FALSE"
                                j = 1 'this one needs to be false 
                                oMC.BulletStyle = TTBulletStyle.NUMERIC
                            ' "F" is ambiguous: on a true/false question it means False (index 1),
                            ' otherwise it is the sixth letter (index 5).
                            Case "F"
                                If bIsTrueFalse Then
                                    j = 1 'this one needs to be false 
                                    oMC.BulletStyle = TTBulletStyle.NUMERIC
                                Else
                                    j = 5
                                    oMC.BulletStyle = TTBulletStyle.ALPHA_UPPER
                                End If
                            Case Else
                                If sAnswer.Length = 1 Then
                                    If IsNumeric(sAnswer) Then
                                        ' Digits rotate so that "1" gives index 0, "9" gives 8 and
                                        ' "0" gives 9, the tenth answer.
                                        j = (CInt(sAnswer) + 9) Mod 10
                                        oMC.BulletStyle = TTBulletStyle.NUMERIC
                                    Else
                                        ' Letters are offsets from "A": "C" gives index 2. Any
                                        ' other single character gives an index that the range
                                        ' check below rejects unless it falls inside the answer
                                        ' list.
                                        j = AscW(sAnswer(0)) - AscW("A"c)
                                        oMC.BulletStyle = TTBulletStyle.ALPHA_UPPER
                                    End If
                                Else
                                    j = -1
                                End If
                        End Select

                        ' Entries that point past the answer list are dropped. For example, "E" on
                        ' a two-answer true/false question gives 4 and is ignored.
                        If j >= 0 AndAlso j < oMC.AnswerCount Then
                            If oMC.TPQuestionType = TTQuestionType.Matching Then
                                Dim oMatchingQ As MatchingQuestion = CType(Me.oQuestion, MatchingQuestion)

                                ' Key entry i pairs match number i + 1 with answer j, and any
                                ' override on that match is cleared.
                                sMatch = DisplayString(My.Resources.Localization.MatchText, CStr(i + 1))
                                oMatchingQ.SetMatch(i, sMatch, sMatch, oMC.Answers(j))
                                oMatchingQ.Match(i).UnsetOverride()
                            Else
                                ' Several entries can each mark a different answer correct.
                                oMC.Answers(j).ValueType = TTValueType.Correct
                                oMC.Answers(j).UnsetPoints()
                            End If
                        End If
                    Next
                ElseIf oQuestion.TPQuestionType = TTQuestionType.Numeric Then
                    oNum = CType(Me.oQuestion, NumericResponseQuestion)
                    ' Exactly two children are a minimum and a maximum; any other count leaves the
                    ' question without a scored answer. Values 3 and 7 give a range; 5 and 5 give
                    ' a single acceptable value of 5. Non-numeric text makes CDbl throw.
                    If oChild.ChildNodes.Count = 2 Then
                        oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                        oNum.NumericValueType = NumericResponseValueType.RangeOnly
                        oElement = CType(oChild.FirstChild, XmlElement)
                        oNum.MinimumValue = CDbl(oElement.InnerText)
                        oElement = CType(oElement.NextSibling, XmlElement)
                        oNum.MaximumValue = CDbl(oElement.InnerText)
                        If oNum.MinimumValue = oNum.MaximumValue Then
                            oNum.AcceptableValue = oNum.MinimumValue
                            oNum.NumericValueType = NumericResponseValueType.CorrectOnly
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    Else
                        oQuestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                        oNum.NumericValueType = NumericResponseValueType.None
                        Exit Sub
                    End If
                ElseIf oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
                    oSA = CType(Me.oQuestion, ShortAnswerQuestion)
                    ' Any child makes keywords score as correct, and each child's text is added as
                    ' a keyword; children are typed as XmlElement, so a non-element child throws.
                    If oChild.ChildNodes.Count > 0 Then
                        oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                    Else
                        oQuestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                    End If
                    For Each oElement In oChild.ChildNodes
                        oSA.AddKeyword(oElement.InnerText)
                    Next
                    Exit Sub
                End If
            Case "keywords"
                ' Only numeric and short-answer questions use keywords; the "value" attribute is
                ' required, or this line throws.
                If oQuestion.TPQuestionType = TTQuestionType.Numeric OrElse oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
                    Dim sKeywords() As String
                    Dim sValue As String = oChild.Attributes("value").InnerText
                    Select Case sValue.ToLower()
                        Case "no value", ""
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                            oQuestion.ScoringInfo.KeywordValue = 0
                        Case "correct"
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                            oQuestion.ScoringInfo.KeywordValue = oQuestion.ScoringInfo.Correct
                        Case "incorrect"
                            ' "incorrect" is handled exactly like "no value": no keyword scoring
                            ' and a value of 0.
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                            oQuestion.ScoringInfo.KeywordValue = 0
                        Case Else
                            ' Any other value must be numeric and becomes both the keyword value
                            ' and the question's correct score. "2.5" gives Correct with 2.5 for
                            ' both.
                            Dim dValue As Double = CDbl(sValue)
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                            oQuestion.ScoringInfo.KeywordValue = dValue
                            oQuestion.ScoringInfo.Correct = dValue
                    End Select

                    If Not (oChild.InnerText Is Nothing OrElse oChild.InnerText = "") Then
                        If oQuestion.BaseQuestionType = TTQuestionType.ShortAnswer Then
                            Dim oSA As ShortAnswerQuestion = CType(Me.oQuestion, ShortAnswerQuestion)
                            ' Keyword text is split on semicolons, so "red;blue" gives two
                            ' keywords, or two accepted numeric answers for a numeric question.
                            sKeywords = Split(oChild.InnerText, ";")
                            oSA.SetKeywords(sKeywords)
                            Exit Sub
                        ElseIf oQuestion.BaseQuestionType = TTQuestionType.Numeric Then
                            Dim oNum As NumericResponseQuestion = CType(Me.oQuestion, NumericResponseQuestion)
                            sKeywords = Split(oChild.InnerText, ";")
                            oNum.SetAnswers(sKeywords)
                            Exit Sub
                        End If
                    End If
                End If
            Case "standards"
                Dim oStandard As TTStandard
                For Each oChildStd As XmlNode In oChild.ChildNodes
                    Try
                        ' An id of "NA", in any case, gives a standard with no id. An all-zero
                        ' GUID keeps its id but gets no source. Any other GUID is tagged as
                        ' AcademicBenchmarks.
                        If oChildStd.Attributes("id").Value.ToUpper = "NA" Then
                            oStandard = New TTStandard("", oChildStd.InnerText, "", "")
                        ElseIf New Guid(oChildStd.Attributes("id").Value) = Guid.Empty Then
                            oStandard = New TTStandard(oChildStd.Attributes("id").Value, oChildStd.InnerText, "", "")
                        Else
                            oStandard = New TTStandard(oChildStd.Attributes("id").Value, oChildStd.InnerText, TTStandard.AcademicBenchmarks, "")
                        End If
                        oQuestion.Standards.Add(oStandard)
                    Catch

                    End Try
                Next
            Case "responses"
                ' Questions carry no real timing here, so start, end and every response time are
                ' all ModifiedDate.
                oQuestion.StartTime = ModifiedDate
                oQuestion.EndTime = ModifiedDate
                For Each oRespNode As XmlNode In oChild.ChildNodes
                    Dim oResponse As TTResponse
                    Dim sAnswerValue As String
                    ' The "id" attribute names the voter; a response without it throws.
                    Dim sVoterKey As String = oRespNode.Attributes("id").Value
                    If bIsTrueFalse Then
                        sAnswerValue = oRespNode.InnerText
                        ' True/false responses map "TRUE" or "T" to answer 1 and "FALSE" or "F" to
                        ' answer 2. Unlike the key, this match is case-sensitive; anything else
                        ' goes through letter translation.
                        If sAnswerValue = "TRUE" Then
                            sAnswerValue = CStr(1)
                        ElseIf sAnswerValue = "FALSE" Then
                            sAnswerValue = CStr(2)
                        ElseIf sAnswerValue = "T" Then
                            sAnswerValue = CStr(1)
                        ElseIf sAnswerValue = "F" Then
                            sAnswerValue = CStr(2)
                        Else
                            sAnswerValue = GetAnswerIndex(sAnswerValue)
                        End If

                        oResponse = oQuestion.AddResponse(sVoterKey, sAnswerValue, ModifiedDate)
                    Else
                        ' If it is multiple choice change out letters to numbers
                        If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                            sAnswerValue = GetAnswerIndex(oRespNode.InnerText)
                        Else
                            sAnswerValue = oRespNode.InnerText
                        End If


                        oResponse = oQuestion.AddResponse(sVoterKey, sAnswerValue, ModifiedDate)
                    End If
                    ' AddResponse can return Nothing, and only a response it returns is scored.
                    If Not oResponse Is Nothing Then
                        oQuestion.Score(oResponse)
                    End If
                Next

            Case Else
                ' Unrecognised children are ignored, except that an attached debugger stops here.
                If System.Diagnostics.Debugger.IsAttached Then Stop
        End Select
    End Sub
    Protected Sub LoadAttribute(ByVal oAttr As System.Xml.XmlNode)

        Select Case LCase(oAttr.Name)
            ' "type" was already used to create the question, so it is skipped.
            Case "type"
            Case "maxresponse"
                Dim oMC As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                Dim i As Integer
                ' For type "Q", maxresponse is the number of answers to create, with a limit of
                ' one response; "4" creates answers labelled 1 to 4. For other types it is the
                ' response limit, and ten answers are always created.
                If bIsSingle Then
                    oMC.ResponseLimit = 1
                    For i = 0 To CInt(oAttr.Value) - 1
                        oMC.AddAnswer(DisplayString(My.Resources.Localization.AnswerText, CStr(i + 1)), TTValueType.NoValue)
                    Next
                Else
                    oMC.ResponseLimit = CInt(oAttr.Value)
                    For i = 0 To 9
                        oMC.AddAnswer(DisplayString(My.Resources.Localization.AnswerText, CStr(i + 1)), TTValueType.NoValue)
                    Next
                End If
            Case "correctvalue"
                ' These run after LoadQuestion has set the defaults, so a question's own values
                ' override the answer key's.
                oQuestion.ScoringInfo.Correct = CDbl(oAttr.Value)

            Case "incorrectvalue"
                oQuestion.ScoringInfo.Incorrect = CDbl(oAttr.Value)
        End Select
    End Sub
    ''' <summary>
    ''' Order matters: default scores first, then answer slots, then attributes, then children.
    ''' Attributes and children can then override the scores, and the "answers" and "responses"
    ''' children find the answers they index.
    ''' </summary>
    Private Sub LoadQuestion(ByVal oNode As System.Xml.XmlNode)
        Dim oAttr As XmlNode
        Dim oChild As XmlNode
        oQuestion.ScoringInfo.Correct = dDefaultCorrect
        oQuestion.ScoringInfo.Incorrect = dDefaultIncorrect
        ' True/false questions always get exactly two answers, True then False, which is why key
        ' index 0 is True and 1 is False.
        If bIsTrueFalse Then

            Dim oMC As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
            oMC.AddAnswer("True", TTValueType.NoValue)
            oMC.AddAnswer("False", TTValueType.NoValue)
            oMC.TrueFalse = True

        Else

            ' A single-response or multi-response question without maxresponse gets ten answers.
            ' Multi-response is limited to ten responses, while type "Q" keeps its default limit.
            If oNode.Attributes("maxresponse") Is Nothing AndAlso oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                Dim oMC As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                Dim i As Integer
                For i = 1 To 10
                    oMC.AddAnswer(DisplayString(My.Resources.Localization.AnswerText, CStr(i)), TTValueType.NoValue)
                Next
                If bIsSingle = False Then
                    oMC.ResponseLimit = 10
                End If
            End If

        End If

        For Each oAttr In oNode.Attributes
            LoadAttribute(oAttr)
        Next

        For Each oChild In oNode.ChildNodes
            LoadQuestionChild(oChild)
        Next

    End Sub

    ''' <summary>
    ''' Builds the participant list from the document's first "participantlist" element and keeps it
    ''' in oPartList so that LoadHeaders and LoadParticipant can add to it.
    ''' </summary>
    Private Function LoadParticipantList(ByVal oDoc As System.Xml.XmlDocument) As TTParticipantList

        oPartList = New TTParticipantList()
        oPartList.Guid = Guid.Empty
        Try
            ' Names come from the document's source path. For example, C:\data\class.tpp gives
            ' LongName C:\data\class.tpl and Name "class".
            oPartList.LongName = New Uri(oDoc.BaseURI).LocalPath
            oPartList.Name = oPartList.LongName

            If oPartList.LongName.EndsWith(".tpp") Then
                ' Name still equals LongName here, so its last dot is also LongName's last dot.
                oPartList.LongName = oPartList.LongName.Remove(oPartList.Name.LastIndexOf(".")) + ".tpl"
            End If

            oPartList.Name = oPartList.Name.Substring(oPartList.Name.LastIndexOf("\") + 1)
            oPartList.Name = oPartList.Name.Remove(oPartList.Name.LastIndexOf("."))
        Catch ex As Exception
            oPartList.Name = ""
        End Try

        Dim oPLNode As XmlElement = CType(oDoc.GetElementsByTagName("participantlist").Item(0), XmlElement)
        ' A list without a "plistversion" attribute yields Nothing, even after the name work
        ' above.
        If GetAttrValue(oPLNode.Attributes("plistversion")) Is Nothing Then Return Nothing

        Dim oPartsNode As XmlNode
        Dim oPartNode As XmlElement

        For Each oPartsNode In oPLNode.ChildNodes
            Select Case oPartsNode.Name
                Case "headeritems"
                    LoadHeaders(CType(oPartsNode, XmlElement))
                Case "participants"
                    For Each oPartNode In oPartsNode.ChildNodes
                        Dim sPartID As String = ""
                        If oPartNode.HasAttribute("id") Then
                            sPartID = oPartNode.Attributes("id").Value
                        End If
                        ' The new participant is held in a field because LoadParticipant writes
                        ' into oParticipant.
                        oParticipant = oPartList.AddParticipant()
                        LoadParticipant(oPartNode)
                    Next
            End Select
        Next

        Return oPartList

    End Function
    Private Sub LoadHeaders(ByVal oHeaderNodes As XmlElement)

        ' GetElementsByTagName searches all descendants, so nested "item" elements count too; an
        ' item without a "type" attribute throws.
        For Each oHeader As XmlElement In oHeaderNodes.GetElementsByTagName("item")
            Select Case LCase(oHeader.Attributes("type").Value)
                Case "field"

                    Dim sField As String = ""
                    'DeviceID, LastName, FirstName, UserID, Initial Points, Voting Weight
                    Select Case oHeader.InnerText
                        Case "Device ID"
                            sField = "deviceid"
                        Case "Last Name"
                            sField = "lastname"
                        Case "First Name"
                            sField = "firstname"
                        Case "User ID"
                            sField = "userid"
                        Case "Initial Points"
                            sField = "initialpoints"
                        Case "Voting Weight"
                            sField = "votingweight"
                        Case Else
                            sField = oHeader.InnerText
                    End Select

                    oPartList.AddHeader(sField)

                Case "group"
                    ' Group headers take their checked state from CBool of the "checked" attribute
                    ' and get a single "Yes" choice.
                    Dim oGroupHeader As TTParticipantHeader = oPartList.AddGroupHeader(oHeader.InnerText, CBool(oHeader.Attributes("checked").Value))
                    oGroupHeader.AddChoice("Yes")
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Fills oParticipant from one participant element; the only path returns True.
    ''' </summary>
    Private Function LoadParticipant(ByVal oPart As XmlElement) As Boolean
        Dim oChild As XmlNode

        ' build ID of the participant
        If oPart.HasAttribute("id") Then
            ' The id is registered after LTrimZeros is applied to it.
            oParticipant.Register(LTrimZeros(oPart.Attributes("id").Value))
        End If

        For Each oChild In oPart.ChildNodes
            Select Case oChild.Name
                Case "custom"
                    ' Custom fields and group memberships are stored under the header named by the
                    ' child's "name" attribute.
                    oParticipant.Header(oChild.Attributes("name").Value) = oChild.InnerText
                Case "group"
                    oParticipant.Header(oChild.Attributes("name").Value) = oChild.InnerText
                Case "initialpoints"
                    Try
                        '  strip out an initial + from the beginning, convert to double
                        Dim dPoints As Double = Val(oChild.InnerText)
                        ' Points are clamped to between -10000 and 10000; "+25000" is stored as
                        ' 10000.
                        If dPoints > 10000 Then
                            dPoints = 10000
                        ElseIf dPoints < -10000 Then
                            dPoints = -10000
                        End If
                        ' Convert to PointsEarned
                        oParticipant.Header(Common.GetFieldText(Common.LookupFieldName(oChild.Name))) = CType(dPoints, String)
                    Catch ex As Exception
                        oParticipant.Header(Common.GetFieldText(Common.LookupFieldName(oChild.Name))) = "0.0"
                    End Try
                Case Else
                    ' Any other child is stored under the header found from its element name
                    ' through the same lookup used for initial points.
                    oParticipant.Header(Common.GetFieldText(Common.LookupFieldName(oChild.Name))) = oChild.InnerText
            End Select
        Next oChild

        Return True
    End Function

End Class
