' Reads an XmlDocument holding a single "session" element into a TTSession, covering session
' attributes, the participant list, feedback and event entries, and questions with their
' responses. LoadSessionXML is the entry point. For each question node it picks a question type
' from the "type" attribute and creates the question with AddQuestion. LoadQuestion then passes
' every attribute of the node to LoadAttribute and every child to LoadQuestionChild. The helpers
' do not take the object they fill as a parameter; they work on the shared fields oSession,
' oQuestion, oPartList and oParticipant, so those fields must be set before a helper runs. Stored
' tick values are turned into dates by ConvertTicks2Date, and other times are shifted by the
' local-to-UTC hour offset.
Imports System.Xml
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTSessionLibrary.TTEvents
Imports System.Collections.Generic
Imports System.IO
Public Class TTImportTPZ
    ''' <summary>
    ''' The session, question, list and participant currently being filled. These fields are
    ''' overwritten on each load, so one instance should read only one document at a time.
    ''' </summary>
    Private oSession As TTSession
    Private oQuestion As TTQuestion
    Private oPartList As TTParticipantList
    Private oParticipant As TTParticipant

    ''' <summary>
    ''' Shared event, so a handler attached to it hears removals from every instance. It carries the
    ''' groups returned by RemoveDuplicateDeviceRegistrations and is raised only when that list is
    ''' not empty.
    ''' </summary>
    Public Shared Event RemovedDuplicates(ByVal RemovedList As SortedList(Of String, List(Of TTParticipant)))

    Public Const kFIBOTHERPLACEHOLDER As String = "TPAW_Other_FIB_Responses"

    ''' <summary>
    ''' Hours from local now to UTC now, computed once per instance. Local UTC-5 gives 5 and UTC+2
    ''' gives -2. Question start times are shifted by this amount.
    ''' </summary>
    Dim lDateDiff As Long = DateDiff(DateInterval.Hour, Now(), Now.ToUniversalTime)

    ''' <summary>
    ''' Returns Nothing unless the document contains exactly one "session" element. When the caller
    ''' passes oCounts, it receives a tally of the accepted and skipped question types.
    ''' </summary>
    Public Function LoadSessionXML(ByVal oDoc As XmlDocument, Optional ByVal oCounts As QuestionTypeCounts = Nothing) As TTSession

        If oCounts Is Nothing Then oCounts = New QuestionTypeCounts()
        ' GetElementsByTagName searches the whole document, so a "session" element at any depth
        ' counts toward this check.
        If oDoc.GetElementsByTagName("session").Count <> 1 Then
            Return Nothing
        End If

        Dim oSessionNode As XmlNode = oDoc.GetElementsByTagName("session")(0)

        If oSessionNode.Name <> "session" Then Return Nothing

        oSession = New TTSession(TTSessionType.TPAW)
        Dim sGUID As String = Common.GetAttrValue(oSessionNode.Attributes("id"))
        Dim iFileVersion As Integer

        ' A missing or empty id gets a fresh GUID. Any other value must be in a GUID format,
        ' because the Guid constructor throws otherwise.
        If sGUID Is Nothing OrElse sGUID = "" Then
            oSession.SessionID = System.Guid.NewGuid
        Else
            oSession.SessionID = New Guid(sGUID)
        End If

        iFileVersion = CInt(Common.GetAttrValue(oSessionNode.Attributes("xmlversion")))

        ' The session starts anonymous and becomes named only if a "participantlist" child is
        ' found below.
        oSession.Anonymous = True
        oSession.Name = Common.GetAttrValue(oSessionNode.Attributes("name"))
        oSession.ProductName = Common.GetAttrValue(oSessionNode.Attributes("application"))
        oSession.ProductVersion = Common.GetAttrValue(oSessionNode.Attributes("tpversion"))
        oSession.ControlNumber = Common.GetAttrValue(oSessionNode.Attributes("controlnumber"))
        oSession.Simulated = Common.ReadBoolean(Common.GetAttrValue(oSessionNode.Attributes("simulated")))

        ' Direct children are handled in document order. Feedback times are built on
        ' CreationDate.Date, and a later "questions" section can move CreationDate earlier, so the
        ' order of the sections affects the feedback times.
        For Each oMainSectionNode As XmlNode In oSessionNode.ChildNodes
            Select Case oMainSectionNode.Name
                Case "participantlist"
                    oSession.Anonymous = False

                    Dim oLoadedList As New TTParticipantList
                    ' LoadParticipantList reads the first "participantlist" element in the whole
                    ' document, not necessarily this node. It can return Nothing when the
                    ' plistversion attribute is missing.
                    oLoadedList = LoadParticipantList(oDoc)
                    oSession.ApplyParticipantList(oLoadedList, Nothing, False)
                    MoveUserInfoToResponder(oSession.ParticipantList)

                Case "userfeedback"
                    Dim oNode As XmlElement
                    ' Entries without an id become LegacySessionEvent objects. Entries with an id
                    ' become TTMessage feedback.
                    For Each oNode In oMainSectionNode.ChildNodes
                        If oNode.GetAttribute("id") Is Nothing OrElse oNode.GetAttribute("id") = "" Then
                            ' A time-only string converts to a Date on Date.MinValue, so
                            ' subtracting MinValue leaves just the time of day. That time is then
                            ' placed on the creation day. For example, "14:30" becomes 14:30 on
                            ' the session's creation date.
                            Dim dTime As Date = oSession.CreationDate.Date + (CType(oNode.GetAttribute("time"), Date) - Date.MinValue)
                            Dim oEvent As ITTEvent = New LegacySessionEvent(oNode.InnerText)
                            oEvent.TimeStamp = dTime
                            oSession.AddEvent(oEvent)
                        Else
                            Dim dTime As Date = oSession.CreationDate.Date + (CType(oNode.GetAttribute("time"), Date) - Date.MinValue)
                            Dim oMsg As TTMessage = TTMessage.CreateFromLegacy(dTime, oNode.InnerText, oNode.GetAttribute("id"))
                            oSession.AddFeedback(oMsg)
                        End If
                    Next

                Case "ranking"
                    ' Loaded via queries.

                Case "questions"
                    ' oQuestion is reset on each pass so that an unrecognised type leaves it
                    ' Nothing and the node is skipped. Every child node is expected to have a
                    ' "type" attribute.
                    For Each oQuestionNode As XmlNode In oMainSectionNode.ChildNodes
                        oQuestion = Nothing
                        Select Case oQuestionNode.Attributes("type").Value
                            Case "Q" 'Regular questions

                                ' Priority ranking is checked before the multiresponse test and
                                ' overrides it. The comparison ignores case.
                                If Not oQuestionNode.Attributes("priorityranking") Is Nothing AndAlso UCase(oQuestionNode.Attributes("priorityranking").Value) = "TRUE" Then
                                    oQuestion = oSession.AddQuestion(TTQuestionType.PriorityRanking)
                                    oCounts.AddAccepted(TTQuestionType.PriorityRanking)

                                ElseIf oQuestionNode.Attributes("multiresponse") Is Nothing OrElse oQuestionNode.Attributes("multiresponse").Value = 1 Then
                                    oQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                                    oCounts.AddAccepted(TTQuestionType.SingleResponse)

                                Else
                                    oQuestion = oSession.AddQuestion(TTQuestionType.MultiResponse)
                                    oCounts.AddAccepted(TTQuestionType.MultiResponse)

                                End If

                            Case "E" 'True/False questions
                                oQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                                ' The cast assumes that AddQuestion(SingleResponse) returns a
                                ' MultiChoiceQuestion.
                                CType(oQuestion, MultiChoiceQuestion).TrueFalse = True
                                oCounts.AddAccepted(TTQuestionType.SingleResponse)

                            Case "M" 'Many to many questions
                                oQuestion = oSession.AddQuestion(TTQuestionType.M2M)
                                oCounts.AddAccepted(TTQuestionType.M2M)

                            Case "F" 'Free response questions
                                ' Unlike priorityranking, this match is case-sensitive: only the
                                ' exact text "True" makes the question numeric.
                                If oQuestionNode.Attributes("numericresponse") IsNot Nothing AndAlso oQuestionNode.Attributes("numericresponse").Value IsNot Nothing AndAlso oQuestionNode.Attributes("numericresponse").Value = "True" Then
                                    oQuestion = oSession.AddQuestion(TTQuestionType.Numeric)
                                    oCounts.AddAccepted(TTQuestionType.Numeric)
                                Else
                                    oQuestion = oSession.AddQuestion(TTQuestionType.ShortAnswer)
                                    oCounts.AddAccepted(TTQuestionType.ShortAnswer)
                                End If

                            Case "H" 'Essay questions
                                oQuestion = oSession.AddQuestion(TTQuestionType.Essay)
                                oCounts.AddAccepted(TTQuestionType.Essay)

                            Case Else
                                oQuestion = Nothing
                                ' The unknown type is only counted. No question is created, and
                                ' the node's contents are ignored.
                                oCounts.AddSkipped(TTQuestionType.Unknown)
                        End Select

                        If oQuestion Is Nothing Then
                            'Don't try to load the question at all if it is not accepted.
                        Else
                            ' Attributes are applied before children, so values such as Anonymous,
                            ' Team and cvalue are already set when answers, keywords and responses
                            ' are read.
                            LoadQuestion(oQuestionNode)

                            'Changed for TAW issue where GroupAssign sets start date to 1899 for all questions
                            If oQuestion.StartTime < oSession.CreationDate Then oSession.CreationDate = oQuestion.StartTime.AddHours(lDateDiff)

                            ' This runs after the responses are loaded, so MakeAnonymous sees
                            ' them.
                            If oQuestion.Anonymous Then oQuestion.MakeAnonymous()
                            ' Every accepted question except true/false gets ShowResults set;
                            ' true/false questions keep their default.
                            If Not (TypeOf oQuestion Is MultiChoiceQuestion AndAlso CType(oQuestion, MultiChoiceQuestion).TrueFalse) Then oQuestion.ShowResults = True

                            If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                                Dim oMultiChq As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                                ' For team or group-assignment questions, the points and value
                                ' types that LoadQuestionChild gave each answer are cleared here.
                                If oMultiChq.Team OrElse oMultiChq.GroupAssignment Then
                                    For Each oAnswer As TTAnswer In oMultiChq.Answers
                                        oAnswer.UnsetPoints()
                                        oAnswer.ValueType = TTValueType.NOValue
                                    Next
                                End If
                            End If
                        End If
                    Next
            End Select
        Next
        ' Still True only when no "participantlist" section was found.
        If oSession.Anonymous Then
            oSession.MakeAnonymous()
        End If

        Return oSession
    End Function

    ''' <summary>
    ''' Decodes the stored value with Date.FromBinary, then subtracts the current UTC-minus-local
    ''' offset. For example, a stored 15:00 read on a UTC-5 machine becomes 10:00. Any exception,
    ''' such as a value out of range, returns the current time instead.
    ''' </summary>
    Private Function ConvertTicks2Date(ByVal Ticks As Long) As Date
        Try
            ConvertTicks2Date = Date.FromBinary(Ticks) - (Now.ToUniversalTime - Now)
        Catch
            ConvertTicks2Date = Now  ' Something went wrong, so just use right now
        End Try
    End Function

    ' Loads items stored within a question.  These can include the title elements, answer choices (of a multiple-choice question),
    ' file attachments, or smaller attributes such as standards and scoring information.
    Protected Sub LoadQuestionChild(ByVal oChild As XmlNode)
        ' Works on oQuestion, which must already be set. Child names are matched in lower case.
        Select Case LCase(oChild.Name)
            Case "answers"
                ' Answer lists are read only for questions whose base type is SingleResponse;
                ' other types skip this section.
                If (oQuestion.BaseQuestionType = TTQuestionType.SingleResponse) Then
                    Dim oMCQ As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                    For Each oNode As XmlElement In oChild.ChildNodes
                        ' Each answer element needs a "text" descendant. The new answer is added
                        ' with NOValue and then taken back as the last entry in Answers so that it
                        ' can be adjusted.
                        oMCQ.AddAnswer(oNode.GetElementsByTagName("text").Item(0).InnerText, TTValueType.NOValue)
                        Dim oAnswer As TTAnswer = oMCQ.Answers(oMCQ.AnswerCount - 1)
                        ' The "value" attribute is required. Keywords are matched in any case. Any
                        ' other text must parse as a number: "5" gives Correct with 5 points,
                        ' while "0" gives Incorrect with 0 points and "-2" gives Incorrect with -2
                        ' points.
                        Select Case LCase(oNode.Attributes("value").Value)
                            Case "no value", "", "novalue"
                                oAnswer.ValueType = TTValueType.NOValue
                                oAnswer.UnsetPoints()

                            Case "correct"
                                oAnswer.ValueType = TTValueType.Correct
                                oAnswer.UnsetPoints()

                            Case "incorrect"
                                oAnswer.ValueType = TTValueType.Incorrect
                                oAnswer.UnsetPoints()

                            Case Else
                                Dim dVal As Double = CDbl(oNode.Attributes("value").Value)
                                If dVal > 0 Then
                                    oAnswer.ValueType = TTValueType.Correct
                                Else
                                    oAnswer.ValueType = TTValueType.Incorrect
                                End If
                                oAnswer.SetPoints(dVal)
                        End Select
                        ' Priority-ranking answers always end with no value and no points,
                        ' whatever the value attribute said.
                        If oQuestion.TPQuestionType = TTQuestionType.PriorityRanking Then
                            oAnswer.UnsetPoints()
                            oAnswer.ValueType = TTValueType.NOValue
                        End If

                        ' Properties are read only when exactly one "properties" element exists
                        ' among the answer's descendants. Each of its children sets the property
                        ' named after that child.
                        If oNode.GetElementsByTagName("properties").Count = 1 Then
                            Dim oProp As XmlNode = oNode.GetElementsByTagName("properties").Item(0)
                            For Each oPropNode As XmlNode In oProp.ChildNodes
                                oAnswer.TTProperty(oPropNode.Name) = oPropNode.InnerText
                            Next
                        End If

                        ' As with properties, exactly one "file" element is required, and each of
                        ' its children adds one file.
                        If oNode.GetElementsByTagName("file").Count = 1 Then
                            Dim oFile As XmlNode = oNode.GetElementsByTagName("file").Item(0)
                            For Each oFileNode As XmlNode In oFile.ChildNodes
                                oAnswer.AddFile(oFileNode.InnerText)
                            Next
                        End If
                    Next
                End If

            Case "keywords"
                ' Only numeric and short-answer questions read keywords, and the "value" attribute
                ' must exist. "incorrect" is handled the same as no value.
                If oQuestion.TPQuestionType = TTQuestionType.Numeric OrElse oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
                    Dim sVal As String = oChild.Attributes("value").InnerText
                    Select Case sVal.ToLower
                        Case "no value", ""
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.NOValue
                            oQuestion.ScoringInfo.KeywordValue = 0
                        Case "correct"
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                            ' ScoringInfo.Correct already holds any cvalue attribute, because
                            ' LoadQuestion applies attributes before children.
                            oQuestion.ScoringInfo.KeywordValue = oQuestion.ScoringInfo.Correct
                        Case "incorrect"
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.NOValue
                            oQuestion.ScoringInfo.KeywordValue = 0
                        Case Else
                            ' A number both sets the keyword value and overwrites Correct. For
                            ' example, "3" gives KeywordValue 3 and Correct 3.
                            Dim dVal As Double = CDbl(sVal)
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                            oQuestion.ScoringInfo.KeywordValue = dVal
                            oQuestion.ScoringInfo.Correct = dVal
                    End Select

                    If oChild.InnerText IsNot Nothing AndAlso oChild.InnerText <> "" Then
                        Dim sKeywords() As String

                        If oQuestion.BaseQuestionType = TTQuestionType.ShortAnswer Then
                            Dim oShortQ As ShortAnswerQuestion = CType(oQuestion, ShortAnswerQuestion)
                            ' Keywords are separated by semicolons, so "red;blue" gives two
                            ' entries. Numeric questions pass the same pieces to SetAnswers.
                            sKeywords = Split(oChild.InnerText, ";")
                            oShortQ.SetKeywords(sKeywords)
                        ElseIf oQuestion.BaseQuestionType = TTQuestionType.Numeric Then
                            Dim oNumericQ As NumericResponseQuestion = CType(oQuestion, NumericResponseQuestion)
                            sKeywords = Split(oChild.InnerText, ";")
                            oNumericQ.SetAnswers(sKeywords)
                        End If
                    End If
                End If

            Case "htmltext"
                oQuestion.HTML = oChild.InnerText

            Case "text"
                ' Tabs become single spaces, and a Nothing result is stored as an empty string.
                oQuestion.Text = Replace(oChild.InnerText, vbTab, " ")
                If oQuestion.Text Is Nothing Then
                    oQuestion.Text = ""
                End If

            Case "date"
                Try
                    ' Replaces the date part of StartTime and keeps its time of day. Text that
                    ' cannot be parsed falls back to today's date.
                    oQuestion.StartTime = CDate(oChild.InnerText) + oQuestion.StartTime.TimeOfDay
                Catch xcp As Exception
                    oQuestion.StartTime = CDate(Now.ToShortDateString) + oQuestion.StartTime.TimeOfDay
                End Try

            Case "time"
                ' CDate of a time-only string lies on day one, so its ticks are just the time of
                ' day; adding the ticks of StartTime's date moves that time onto the question's
                ' date. The result is then shifted by lDateDiff, so "09:15" with lDateDiff 5
                ' becomes 14:15.
                oQuestion.StartTime = Date.FromBinary(CDate(oChild.InnerText).Ticks + oQuestion.StartTime.Date.Ticks)
                oQuestion.StartTime = oQuestion.StartTime.AddHours(lDateDiff)

            Case "standards"
                For Each oNode As XmlNode In oChild.ChildNodes
                    Try
                        Dim oStd As TTStandard
                        ' An id of "NA", in any case, gives a standard with an empty id. An
                        ' all-zero GUID keeps its id but has no source. Any other GUID is tagged
                        ' with TTStandard.AcademicBenchmarks. A missing or malformed id throws and
                        ' skips only that standard.
                        If oNode.Attributes("id").Value.ToUpper = "NA" Then
                            oStd = New TTStandard("", oNode.InnerText, "", "")
                        Else

                            Dim oGuid As System.Guid = New System.Guid(oNode.Attributes("id").Value)
                            If oGuid = System.Guid.Empty Then
                                oStd = New TTStandard(oNode.Attributes("id").Value, oNode.InnerText, "", "")
                            Else
                                oStd = New TTStandard(oNode.Attributes("id").Value, oNode.InnerText, TTStandard.AcademicBenchmarks, "")
                            End If
                        End If
                        oQuestion.Standards.Add(oStd)
                    Catch
                        ' Blindly skipping items for which we cannot properly parse the GUID.
                    End Try
                Next

            Case "responses"
                If oQuestion.TPQuestionType = TTQuestionType.M2M Then
                    Dim oM2MQ As M2MQuestion = CType(oQuestion, M2MQuestion)
                    ' The endtime and starttime attributes are required and are decoded as stored
                    ' tick values.
                    oQuestion.EndTime = ConvertTicks2Date(CLng(oChild.Attributes("endtime").Value))
                    oQuestion.StartTime = ConvertTicks2Date(CLng(oChild.Attributes("starttime").Value))
                    For Each oChildElementNode As XmlElement In oChild.ChildNodes
                        If oChildElementNode.Name = "m2mdata" Then
                            ' The denominator is scaled by 100, so a denominator of 0.5 gives a
                            ' PeriodLength of 50.
                            oM2MQ.PeriodLength = CDbl(oChildElementNode.GetAttribute("denominator")) * 100
                            oM2MQ.IsLegacy = True
                            oM2MQ.LegacyData = oChildElementNode.InnerText

                            'Read raw data so we can fill in the M2M grid
                            Dim sVals() As String = Split(Trim(oChildElementNode.InnerText), vbTab)
                            ' The trimmed text is split on tabs. "3<tab>5<tab>7" gives three
                            ' pieces, a PeriodCount of 2 and Results of 3, 5 and 7. Non-numeric
                            ' pieces still count toward PeriodCount but are left out of Results.
                            oM2MQ.PeriodCount = sVals.Length - 1
                            oM2MQ.Results.Clear()
                            For Each sVal As String In sVals
                                If IsNumeric(sVal) Then oM2MQ.Results.Add(CType(sVal, Double))
                            Next
                        End If
                    Next

                Else
                    'Teams will have starttime and endtime attributes if the raw data file includes accepted submissions.
                    oQuestion.StartTime = ConvertTicks2Date(CLng(oChild.Attributes("starttime").Value))
                    oQuestion.EndTime = ConvertTicks2Date(CLng(oChild.Attributes("endtime").Value))

                    Dim sReply As String = ""
                    For Each oChildElementNode As XmlNode In oChild.ChildNodes
                        Dim oResponse As TTResponse
                        ' Each response element must have "id" and "time" attributes. The id
                        ' becomes the voter key and the inner text becomes the reply.
                        Dim sVoterKey As String = oChildElementNode.Attributes("id").Value
                        sReply = oChildElementNode.InnerText

                        If oQuestion.TPQuestionType = TTQuestionType.MultiResponse OrElse oQuestion.TPQuestionType = TTQuestionType.PriorityRanking Then 'Multi Response, Priority Ranking
                            ' The stored reply order is reversed for these types, so "ABC" becomes
                            ' "CBA".
                            sReply = StrReverse(sReply)
                        End If

                        If oQuestion.Anonymous Then
                            oResponse = oQuestion.AddResponse(sVoterKey, sReply, ConvertTicks2Date(CLng(oChildElementNode.Attributes("time").Value)))
                        Else
                            oResponse = oQuestion.AddResponse(sVoterKey, sReply, ConvertTicks2Date(CLng(oChildElementNode.Attributes("time").Value)))
                        End If

                        ' AddResponse can return Nothing, and only responses that were actually
                        ' added are scored.
                        If oResponse IsNot Nothing Then
                            oQuestion.Score(oResponse)
                        End If
                    Next

                End If

            Case "properties"
                For Each oNode As XmlNode In oChild.ChildNodes
                    ' Each child sets the question property named after the child element.
                    oQuestion.TTProperty(oNode.Name) = oNode.InnerText
                Next

            Case "files"
                For Each oNode As XmlNode In oChild.ChildNodes
                    oQuestion.AddFile(oNode.InnerText)
                Next

                'Ignore these items
            Case "topic", "alias", "ppt"

            Case Else
                ' An unrecognised child pauses execution only when a debugger is attached.
                ' Otherwise the child is ignored.
                If Debugger.IsAttached Then Debugger.Break()
        End Select

    End Sub

    ' Loads items stored as attributes of the question element.
    Protected Sub LoadAttribute(ByVal oAttr As XmlNode)
        ' Attribute names are matched in lower case. Unlisted attributes are ignored.
        Select Case LCase(oAttr.Name)
            Case "id"
                'Fix for a problem in TAW where suspended questions and alert questions have identical GUIDS
                Dim oGuid As System.Guid = New Guid(oAttr.Value)
                ' If the parent session already holds a question with this GUID, the new question
                ' gets a fresh GUID. This keeps ids unique within the loaded session.
                If oQuestion.Parent.FindQuestionByID(oGuid) Is Nothing Then
                    oQuestion.GUID = oGuid
                Else
                    oQuestion.GUID = Guid.NewGuid
                End If
            Case "order"
                'Do not restore the order attribute. Questions should be sorted when loaded.
            Case "value"
                'Values are obsolete
            Case "slideid"
                Try
                    ' A GUID value is stored in the form produced by ShowGUID. A value that is not
                    ' a GUID is stored as it stands.
                    oQuestion.SourceID = PublicMethods.ShowGUID(New Guid(oAttr.Value))
                Catch xcp As Exception
                    oQuestion.SourceID = oAttr.Value
                End Try
            Case "demo"
                oQuestion.GroupAssignment = Common.ReadBoolean(oAttr.Value)
            Case "team"
                oQuestion.Team = Common.ReadBoolean(oAttr.Value)
            Case "speed"
                oQuestion.ScoringInfo.SpeedScoring = Common.ReadBoolean(oAttr.Value)
            Case "picture"
                oQuestion.Picture = Common.ReadBoolean(oAttr.Value)
            Case "anonymous"
                oQuestion.Anonymous = Common.ReadBoolean(oAttr.Value)
            Case "cvalue"
                oQuestion.ScoringInfo.Correct = CType(oAttr.Value, Double)
            Case "ivalue"
                oQuestion.ScoringInfo.Incorrect = CType(oAttr.Value, Double)
            Case "caindicator"
                oQuestion.UseCorrectAnswerIndicator = Common.ReadBoolean(oAttr.Value)
            Case "countdown"
                ' CInt rounds the parsed number, so 30.6 becomes 31. The timer is switched on
                ' whatever the value is.
                oQuestion.CountdownTime = CInt(Common.GetDouble(oAttr.Value))
                oQuestion.CountdownTimer = True
                'starttime is set from the "responses" section
            Case "multiresponse"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim oMCQ As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                    ' Applies only to questions based on SingleResponse. For example, "3" sets
                    ' ResponseLimit to 3.
                    oMCQ.ResponseLimit = CInt(oAttr.Value)
                End If
            Case "zerobased"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim oMCQ As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                    If Common.ReadBoolean(oAttr.Value) Then
                        ' True gives zero-based numeric bullets, and any other value gives
                        ' ordinary numeric bullets.
                        oMCQ.BulletStyle = TTBulletStyle.NUMERIC_ZERO
                    Else
                        oMCQ.BulletStyle = TTBulletStyle.NUMERIC
                    End If
                End If
            Case "allowduplicates"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim oMCQ As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                    oMCQ.AllowDuplicates = Common.ReadBoolean(oAttr.Value)
                End If
            Case "priorityweights"
                ' The question must be a PriorityRankingQuestion, or the cast throws. Each
                ' comma-separated entry must be an integer and sets the weight at its position, so
                ' "5,3,1" fills weights 0, 1 and 2.
                Dim sWeights() As String = Split(oAttr.Value, ",")
                Dim oPR As PriorityRankingQuestion = CType(oQuestion, PriorityRankingQuestion)
                For x As Integer = 0 To sWeights.Length - 1
                    oPR.ResponseWeight(x) = CInt(sWeights(x))
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Every attribute is applied before any child element. This lets "keywords" read cvalue and
    ''' lets response handling see the Anonymous flag.
    ''' </summary>
    Private Sub LoadQuestion(ByVal oNode As XmlNode)
        Dim oAttr As XmlNode
        For Each oAttr In oNode.Attributes
            LoadAttribute(oAttr)
        Next
        Dim oChild As XmlNode
        For Each oChild In oNode.ChildNodes
            LoadQuestionChild(oChild)
        Next

    End Sub

    ''' <summary>
    ''' Builds a new list into oPartList, which LoadHeaders and LoadParticipant then fill.
    ''' </summary>
    Public Function LoadParticipantList(ByVal oDoc As XmlDocument) As TTParticipantList
        oPartList = New TTParticipantList
        oPartList.GUID = Guid.Empty 'This is a legacy file, so we will make sure no one confuses it with a real ParticipantList

        'Make a PartList based on the partlist node
        Try
            ' Set the default partlist name to be the name of the tpp

            oPartList.LongName = New Uri(oDoc.BaseURI).LocalPath

            oPartList.Name = oPartList.LongName
            ' If importing from the preferred tpp file - not a tpl, convert it to a tpl
            If oPartList.LongName.EndsWith(".tpp") Then
                oPartList.LongName = oPartList.LongName.Remove(oPartList.Name.LastIndexOf(".")) + ".tpl"
            End If
            oPartList.Name = oPartList.Name.Substring(oPartList.Name.LastIndexOf("\") + 1)
            oPartList.Name = oPartList.Name.Remove(oPartList.Name.LastIndexOf("."))
        Catch xcp As Exception
            oPartList.Name = ""
        End Try

        ' Uses the first "participantlist" element in the document. If the plistversion attribute
        ' is missing, the method returns Nothing before reading any participants.
        Dim oPartListNode As XmlElement = CType(oDoc.GetElementsByTagName("participantlist").Item(0), XmlElement)
        Dim sPListVersion As String = Common.GetAttrValue(oPartListNode.Attributes("plistversion"))
        If sPListVersion Is Nothing Then Return Nothing

        For Each oChildNode As XmlNode In oPartListNode.ChildNodes
            Select Case oChildNode.Name
                Case "headeritems"
                    LoadHeaders(CType(oChildNode, XmlElement))

                Case "participants"
                    ' loop through all Participant elements under the Participants "folder"
                    Dim oPart As XmlElement
                    For Each oPart In oChildNode.ChildNodes
                        Dim sID As String = ""
                        ' A participant without an id attribute is registered with an empty
                        ' string. Setting the oParticipant field here is what lets LoadParticipant
                        ' fill the right participant.
                        If oPart.HasAttribute("id") Then sID = oPart.Attributes("id").Value
                        oParticipant = oPartList.AddParticipant()
                        oParticipant.Register(sID)
                        LoadParticipant(oPart)
                    Next

            End Select
        Next

        'Added to fix problems in .TPZ files from TAW17
        Dim oRemoved As SortedList(Of String, List(Of TTParticipant))
        ' Duplicates are removed only after every participant has been loaded. The shared event
        ' reports what was removed.
        oRemoved = oPartList.RemoveDuplicateDeviceRegistrations
        If oRemoved.Count > 0 Then
            RaiseEvent RemovedDuplicates(oRemoved)
        End If

        Return oPartList
    End Function

    Private Sub LoadHeaders(ByVal oHeaderNodes As XmlElement)
        ' Reads every descendant "item" element, and each one needs a "type" attribute. Known
        ' display names are mapped to field keys, and any other name is used as it stands.
        For Each oChildElementNode As XmlElement In oHeaderNodes.GetElementsByTagName("item")
            Select Case LCase(oChildElementNode.Attributes("type").Value)
                Case "field"
                    Dim sFieldName As String = ""
                    Select Case oChildElementNode.InnerText
                        Case "Device ID"
                            sFieldName = "deviceid"
                        Case "Last Name"
                            sFieldName = "lastname"
                        Case "First Name"
                            sFieldName = "firstname"
                        Case "User ID"
                            sFieldName = "userid"
                        Case "Initial Points"
                            sFieldName = "initialpoints"
                        Case "Voting Weight"
                            sFieldName = "votingweight"
                        Case Else
                            sFieldName = oChildElementNode.InnerText
                    End Select
                    oPartList.AddHeader(sFieldName)

                Case "group"
                    Dim bChecked As Boolean = False
                    ' The "checked" attribute must be text that CBool accepts, such as "True".
                    ' Each group header gets a single "Yes" choice.
                    If Not IsNothing(oChildElementNode.Attributes("checked")) Then bChecked = CBool(oChildElementNode.Attributes("checked").Value)
                    oPartList.AddGroupHeader(oChildElementNode.InnerText, bChecked).AddChoice("Yes")

            End Select
        Next
    End Sub

    ''' <summary>
    ''' Fills the participant held in oParticipant and always returns True.
    ''' </summary>
    Private Function LoadParticipant(ByVal oPart As XmlElement) As Boolean
        ' Re-registers the participant under the id returned by LTrimZeros, but only when no
        ' participant in the list is already found under that id.
        If oPart.HasAttribute("id") AndAlso oPartList.Participants(LTrimZeros(oPart.Attributes("id").Value)) Is Nothing Then
            oParticipant.Register(LTrimZeros(oPart.Attributes("id").Value))
        End If

        For Each oChildElementNode As XmlNode In oPart.ChildNodes
            Select Case oChildElementNode.Name
                Case "custom"
                    oParticipant.Header(oChildElementNode.Attributes("name").Value) = oChildElementNode.InnerText

                Case "group"
                    ' "TRUE" in any case is stored as "Yes", matching the group header's only
                    ' choice. Any other text is stored as it stands.
                    If UCase(oChildElementNode.InnerText) = "TRUE" Then
                        oParticipant.Header(oChildElementNode.Attributes("name").Value) = "Yes"
                    Else
                        oParticipant.Header(oChildElementNode.Attributes("name").Value) = oChildElementNode.InnerText
                    End If

                Case "initialpoints"
                    Dim dPoints As Double
                    Try
                        ' Val reads the leading number and returns 0 for text such as "abc". The
                        ' result is clamped to the range -10000 to 10000, so "25000" is stored as
                        ' 10000.
                        dPoints = Val(oChildElementNode.InnerText)
                        If dPoints > 10000.0 Then
                            dPoints = 10000.0
                        ElseIf dPoints < -10000.0 Then
                            dPoints = -10000.0
                        End If
                    Catch xcp As Exception
                        dPoints = 0
                    End Try
                    Dim iFld As Integer = LookupFieldName(oChildElementNode.Name)
                    oParticipant.Header(GetFieldText(iFld)) = dPoints

                Case Else
                    Dim iFld As Integer = LookupFieldName(oChildElementNode.Name)
                    ' The element name is mapped through LookupFieldName and GetFieldText to
                    ' choose the header that receives the text.
                    oParticipant.Header(GetFieldText(iFld)) = oChildElementNode.InnerText
            End Select
        Next

        Return True
    End Function


End Class
