Imports System.Xml
Imports Lorvonia.TTSessionLibrary

''' <summary>
''' Loads one answer-key document into a new TTSession, reading versions, questions, options,
''' keywords, standards and scored responses. It can also read a participant list. Fields hold
''' the item currently being filled, so one instance loads one document at a time.
''' </summary>
Public Class TTImportTKY

    Public Const kFIBOTHERPLACEHOLDER As String = "TPAW_Other_FIB_Responses"

    ' Holds the answer key for one session being loaded
    Dim oSession As TTSession
    ' Holds the version that questions are being added to as they are read in
    Dim oVersion As TTVersion
    ' Holds the question that options, keywords, and scores are being read into
    Dim oQuestion As TTQuestion
    ' Holds the participant list that is being read.
    Dim oPartList As TTSessionLibrary.TTParticipantList
    Dim oParticipant As TTSessionLibrary.TTParticipant

    Dim dDefaultCorrect As Double = 1
    Dim dDefaultIncorrect As Double = 0

    Dim iVersion As Integer = 0
    Dim iQuestion As Integer = 0

    Dim bIsTrueFalse As Boolean = False
    Dim bIsSingle As Boolean = False

    ''' <summary>
    ''' Defaults to the time of construction. It is stamped on every response and used as the
    ''' start and end time of every question that has a responses node, so a caller must set it
    ''' before loading.
    ''' </summary>
    Public ModifiedDate As Date = Now() ' File modified date
    Dim lDateDiff As Long = DateDiff(DateInterval.Hour, Now(), Now().ToUniversalTime()) ' To handle converting time

    Public Function LoadAnswerKeyXML(ByVal oDoc As XmlDocument, Optional ByVal oCounts As QuestionTypeCounts = Nothing) As TTSession

        If oCounts Is Nothing Then
            oCounts = New QuestionTypeCounts
        End If


        ' Zero or several answerkey elements both make the load return Nothing.
        If oDoc.GetElementsByTagName("answerkey").Count <> 1 Then
            Return Nothing
        End If

        ' Copies the first answerkey element to a node, then verifies the node is an answer key
        Dim oNode As XmlNode = oDoc.GetElementsByTagName("answerkey")(0)
        If oNode.Name <> "answerkey" Then : Return Nothing : End If

        ' Initializes the session to hold the answer key
        oSession = New TTSession(TTSessionType.QuestionList)
        oSession.Description = Common.GetAttrValue(oNode.Attributes("description"))
        ' The key-wide values are copied into each question by LoadQuestion before that
        ' question's own correctvalue and incorrectvalue attributes can override them.
        dDefaultCorrect = CDbl(Common.GetAttrValue(oNode.Attributes("correctvalue")))
        dDefaultIncorrect = CDbl(Common.GetAttrValue(oNode.Attributes("incorrectvalue")))
        ' Moves from the answerkey node to the outer version nodes
        oNode = oNode.FirstChild
        iVersion = 0

        ' Iterates through the version nodes and adds versions to the session
        ' Iterates through the version node to find questions
        For Each oVerNode As XmlNode In oNode.ChildNodes
            iVersion += 1
            ' Numbering restarts at 1 in each version and advances only for accepted
            ' questions, so skipped types leave no gaps in question names.
            iQuestion = 1
            ' Adds versions to the session and iterates through to find questions
            oVersion = oSession.AddVersion(Common.GetAttrValue(oVerNode.Attributes("code")))
            oVerNode = oVerNode.FirstChild

            ' Iterates through the outer question nodes and loads their inner logic
            For Each oQuestionNode In oVerNode.ChildNodes
                ' Resets the per-question state because LoadQuestion, LoadAttribute and
                ' LoadQuestionChild read these flags, and they must not carry over from the
                ' previous question.
                oQuestion = Nothing
                bIsTrueFalse = False
                bIsSingle = False
                ' Finds the question type
                Select Case oQuestionNode.Attributes("type").Value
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
                    Case "N"       ' Numeric Response
                        oQuestion = oSession.AddQuestion(TTQuestionType.Numeric)
                        oCounts.AddAccepted(TTQuestionType.Numeric)
                    Case "H"
                        oQuestion = oSession.AddQuestion(TTQuestionType.Matching)
                        oCounts.AddAccepted(TTQuestionType.Matching)
                    ' True/false is stored as MultipleChoice. The flag alone triggers the
                    ' fixed True/False options and the T/F mapping of answers and responses.
                    Case "T"
                        oQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                        oCounts.AddAccepted(TTQuestionType.SingleResponse)
                        bIsTrueFalse = True
                    Case Else
                        oQuestion = Nothing
                        oCounts.AddSkipped(TTQuestionType.Unknown)
                End Select

                If Not oQuestion Is Nothing Then

                    ' Shows results for every question type except Essay
                    If oQuestion.TPQuestionType <> TTQuestionType.Essay Then
                        oQuestion.ShowResults = True
                    End If

                    LoadQuestion(oQuestionNode)
                    oQuestion.Text = Common.DisplayString(My.Resources.Localization.TorleViaQuestionName, oVersion.Code, iQuestion)
                    ' TrueFalse is only set by LoadQuestion for type "T". When both options
                    ' were keyed correct, they are switched to Incorrect.
                    If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                        'set true-false questions meeting requirements to true-false type
                        Dim oMCQuestion As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                        If oMCQuestion.TrueFalse Then
                            If oMCQuestion.Answers(0).ValueType = TTValueType.Correct AndAlso oMCQuestion.Answers(1).ValueType = TTValueType.Correct Then
                                oMCQuestion.Answers(0).ValueType = TTValueType.Incorrect
                                oMCQuestion.Answers(1).ValueType = TTValueType.Incorrect
                            End If
                        End If
                    End If

                    ' Adds the question to the version
                    oVersion.AddQuestion(oQuestion)
                    iQuestion += 1

                    ' The session's creation date becomes the earliest question start time.
                    ' StartTime is only assigned for questions that have a responses node.
                    If oQuestion.StartTime < oSession.CreationDate Then
                        oSession.CreationDate = oQuestion.StartTime
                    End If
                End If
            Next
        Next

        Return oSession

    End Function

    Private Function GetAnswerIndex(sResponse As String) As String

        Dim sChars() As Char = sResponse.ToCharArray()

        For iChar As Integer = 0 To sChars.Length - 1
            If Not Char.IsDigit(sChars(iChar)) Then
                Select Case sChars(iChar)
                    Case "A"
                        sChars(iChar) = "1"
                    Case "B"
                        sChars(iChar) = "2"
                    Case "C"
                        sChars(iChar) = "3"
                    Case "D"
                        sChars(iChar) = "4"
                    Case "E"
                        sChars(iChar) = "5"
                    Case "F"
                        sChars(iChar) = "6"
                    Case "G"
                        sChars(iChar) = "7"
                    Case "H"
                        sChars(iChar) = "8"
                    Case "I"
                        sChars(iChar) = "9"
                    Case "J"
                        sChars(iChar) = "0"
                End Select
            End If
        Next

        Return New String(sChars)

    End Function

    ' Handles the Child nodes of question nodes. This includes
    ' Keywords, Standards, and Responses.
    Protected Sub LoadQuestionChild(ByVal oChild As XmlNode)

        ' Children are handled in document order, and responses are scored the moment they are
        ' read. A responses node therefore only scores against answers and keywords that came
        ' before it.
        Select Case LCase(oChild.Name)

            ' Handles the "answers" child (options)
            Case "answers"

                ' Handles options for MultipleChoice, MultiSelect, and TrueFalse
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then

                    Dim oMQuestion As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)

                    ' Before any keyed option is marked correct, all options are reset to the
                    ' type default and their points are unset. An empty answers node leaves
                    ' the options as they were created.
                    If oChild.ChildNodes.Count > 0 Then
                        For iMQAns As Integer = 0 To oMQuestion.AnswerCount - 1
                            If oQuestion.TPQuestionType = TTQuestionType.Matching Then
                                oMQuestion.Answers(iMQAns).ValueType = TTValueType.NoValue
                            Else
                                oMQuestion.Answers(iMQAns).ValueType = TTValueType.Incorrect
                            End If
                            oMQuestion.Answers(iMQAns).UnsetPoints()
                        Next
                    End If

                    ' i is the position within the answers list. For Matching it is the match
                    ' slot being filled.
                    Dim i As Integer = 0
                    ' Parses through Answer options and marks them as correct
                    For Each oNode As XmlElement In oChild.ChildNodes

                        Dim iAnswer As Integer
                        iAnswer = -1
                        Dim sAnswer As String = UCase(oNode.InnerText)
                        Select Case sAnswer
                            Case "TRUE", "T"
                                iAnswer = 0
                                oMQuestion.BulletStyle = TTBulletStyle.NUMERIC

                            Case "FALSE"
                                iAnswer = 1
                                oMQuestion.BulletStyle = TTBulletStyle.NUMERIC

                            ' "F" is ambiguous. On a true/false question it means False.
                            ' Otherwise it is the sixth letter, index 5.
                            Case "F"
                                If bIsTrueFalse Then
                                    iAnswer = 1
                                    oMQuestion.BulletStyle = TTBulletStyle.NUMERIC
                                Else
                                    iAnswer = 5
                                    oMQuestion.BulletStyle = TTBulletStyle.ALPHA_UPPER
                                End If

                            Case Else
                                If sAnswer.Length = 1 Then
                                    If IsNumeric(sAnswer) Then
                                        ' Digit keys are 1-based, with 0 standing for the
                                        ' tenth option. "1" gives 0, "9" gives 8, "0" gives 9.
                                        iAnswer = (CInt(sAnswer) + 9) Mod 10
                                        oMQuestion.BulletStyle = TTBulletStyle.NUMERIC
                                    Else
                                        iAnswer = AscW(sAnswer.Chars(0)) - 65
                                        oMQuestion.BulletStyle = TTBulletStyle.ALPHA_UPPER
                                    End If
                                Else
                                    iAnswer = -1
                                End If
                        End Select
                        Dim sProposition As String
                        ' Indexes outside the option list are ignored silently. For example,
                        ' "K" gives 10, which falls outside a ten-option question.
                        If iAnswer >= 0 AndAlso iAnswer < oMQuestion.AnswerCount Then
                            If oMQuestion.TPQuestionType = TTQuestionType.Matching Then
                                sProposition = Common.DisplayString(My.Resources.Localization.MatchText, i + 1)
                                Dim oMatchingQ As MatchingQuestion = CType(oQuestion, MatchingQuestion)
                                ' can't easily pull proposition out of Answer object since it's all combined (full match)

                                oMatchingQ.SetMatch(i, sProposition, sProposition, oMQuestion.Answers(iAnswer))
                                oMatchingQ.Match(i).UnsetOverride()
                            Else
                                oMQuestion.Answers(iAnswer).ValueType = TTValueType.Correct
                                oMQuestion.Answers(iAnswer).UnsetPoints()
                            End If
                        End If
                        i += 1
                    Next

                ElseIf oQuestion.TPQuestionType = TTQuestionType.Numeric Then
                    ' What is this for? it doesn't seem like it has a complete answer in the answerkey
                    Dim oNRQuestion As NumericResponseQuestion = CType(oQuestion, NumericResponseQuestion)
                    ' Exactly two children are read as minimum then maximum. Equal bounds
                    ' become a single acceptable value. Any other count leaves the question
                    ' with no value.
                    If oChild.ChildNodes.Count = 2 Then
                        oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                        oNRQuestion.NumericValueType = NumericResponseValueType.RangeOnly
                        Dim oOption As XmlElement = CType(oChild.FirstChild, XmlElement)
                        oNRQuestion.MinimumValue = CDbl(oOption.InnerText)
                        oOption = CType(oOption.NextSibling, XmlElement)
                        oNRQuestion.MaximumValue = CDbl(oOption.InnerText)
                        If (oNRQuestion.MinimumValue = oNRQuestion.MaximumValue) Then
                            oNRQuestion.AcceptableValue = oNRQuestion.MinimumValue
                            oNRQuestion.NumericValueType = NumericResponseValueType.CorrectOnly
                        End If
                    Else
                        oQuestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                        oNRQuestion.NumericValueType = NumericResponseValueType.None
                    End If
                ElseIf oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
                    ' What is this for? it doesn't seem like it has a complete answer in the answerkey
                    Dim oFQuestion As ShortAnswerQuestion = CType(oQuestion, ShortAnswerQuestion)
                    ' Keywords found here are scored as full matches. An empty node means the
                    ' question has no value.
                    If oChild.ChildNodes.Count > 0 Then
                        oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                    Else
                        oQuestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                    End If
                    For Each oNode As XmlElement In oChild.ChildNodes
                        oFQuestion.AddKeyword(oNode.InnerText)
                    Next
                End If

            Case "keywords"

                ' Handles keywords for ShortAnswer and NumericResponse
                If oQuestion.TPQuestionType = TTQuestionType.Numeric OrElse oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then

                    ' Checks all answers set with a value
                    ' If no value of "No value" or no keyword node is given, 
                    'set type to TYPE_NO_VALUE
                    Dim sKeywordValue As String = oChild.Attributes("value").InnerText
                    Select Case sKeywordValue.ToLower()
                        Case "no value", ""
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                            oQuestion.ScoringInfo.KeywordValue = 0
                            ' If the value is "Correct", sets to correct value
                        Case "correct"
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                            oQuestion.ScoringInfo.KeywordValue = oQuestion.ScoringInfo.Correct
                        Case "incorrect"
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                            oQuestion.ScoringInfo.KeywordValue = 0
                        Case Else
                            ' If the value is a number, parses and applies it to the keywordType
                            Dim dValue As Double = CDbl(sKeywordValue)
                            oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                            oQuestion.ScoringInfo.KeywordValue = dValue
                            oQuestion.ScoringInfo.Correct = dValue
                    End Select

                    ' If the question has a value, adds answers and keywords that score with it.
                    ' Keywords are separated by semicolons.
                    If oChild.InnerText Is Nothing OrElse oChild.InnerText = "" Then
                        Return
                    End If

                    If oQuestion.BaseQuestionType = TTQuestionType.ShortAnswer Then
                        Dim oFQuestion As ShortAnswerQuestion = CType(oQuestion, ShortAnswerQuestion)
                        ' Split keeps empty entries. "a;;b" gives three keywords, and "a;b;"
                        ' ends with an empty one.
                        Dim sKeywordOptions As String() = Split(oChild.InnerText, ";")
                        oFQuestion.SetKeywords(sKeywordOptions)
                    ElseIf oQuestion.BaseQuestionType = TTQuestionType.Numeric Then
                        Dim oNRQuestion As NumericResponseQuestion = CType(oQuestion, NumericResponseQuestion)
                        Dim sValue As String() = Split(oChild.InnerText, ";")
                        oNRQuestion.SetAnswers(sValue)
                    End If

                End If

            Case "standards"
                ' Adds standard values inside the standards node

                For Each oNode As XmlNode In oChild.ChildNodes
                    Try
                        Dim oStandard As TTStandard
                        ' Keywords that don't link to a standard place "na" in the id field, but still contains
                        ' an href online. This handles those.
                        If oNode.Attributes("id").Value.ToUpper() = "NA" Then
                            oStandard = New TTStandard("", oNode.InnerText, "", "")
                        Else
                            ' Otherwise, the id is read as a Guid
                            Dim oGuid As New Guid(oNode.Attributes("id").Value)
                            ' An all-zero Guid keeps its id but is given no source library.
                            If oGuid = Guid.Empty Then
                                oStandard = New TTStandard(oNode.Attributes("id").Value, oNode.InnerText, "", "")
                            Else
                                oStandard = New TTStandard(oNode.Attributes("id").Value, oNode.InnerText, TTStandard.AcademicBenchmarks, "")
                            End If
                        End If
                        oQuestion.Standards.Add(oStandard)
                    Catch
                        ' If the id is not a valid Guid, it is an invalid standard and should be discarded.
                    End Try
                Next

            Case "responses"
                ' Adds the participants' responses to the question

                ' The start and end times of the question are set to the file modified time.
                oQuestion.StartTime = ModifiedDate
                oQuestion.EndTime = ModifiedDate
                ' Every response in a node shares ModifiedDate as its time.
                For Each oNode As XmlNode In oChild.ChildNodes
                    Dim sVoterKey As String = oNode.Attributes("id").Value

                    Dim oResponse As TTResponse
                    If bIsTrueFalse Then
                        Dim sText As String = oNode.InnerText
                        ' These are compared exactly as written. Any other text, lowercase
                        ' included, goes through GetAnswerIndex.
                        If sText = "TRUE" Then
                            sText = CStr(1)
                        ElseIf sText = "FALSE" Then
                            sText = CStr(2)
                        ElseIf sText = "T" Then
                            sText = CStr(1)
                        ElseIf sText = "F" Then
                            sText = CStr(2)
                        Else
                            sText = GetAnswerIndex(sText)
                        End If
                        oResponse = oQuestion.AddResponse(sVoterKey, sText, ModifiedDate)
                    ElseIf oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                        oResponse = oQuestion.AddResponse(sVoterKey, GetAnswerIndex(oNode.InnerText), ModifiedDate)
                    Else
                        oResponse = oQuestion.AddResponse(sVoterKey, oNode.InnerText, ModifiedDate)
                    End If
                    If Not (oResponse Is Nothing) Then
                        ' Scoring is skipped when AddResponse returns Nothing.
                        oQuestion.Score(oResponse)
                    End If
                Next

            Case Else
                If System.Diagnostics.Debugger.IsAttached Then Stop
        End Select
    End Sub

    Protected Sub LoadAttribute(ByVal oAttr As XmlNode)

        Select Case LCase(oAttr.Name)
            Case "type"
                ' Trying to load type is handled at question start by question type
            Case "maxresponse"
                ' Sets question response limit if this is a multi select and forces responselimit to 1 if it is single, adds existent number of answers
                Dim oMQuestion As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                Dim i As Integer
                ' For single choice, maxresponse is the number of options and the limit is 1.
                ' For multi-select it is the limit, with ten options always added. A value of
                ' 4 gives four options and limit 1 on "Q", but ten options and limit 4 on "U".
                If bIsSingle Then
                    oMQuestion.ResponseLimit = 1
                    For i = 0 To CInt(oAttr.Value) - 1
                        oMQuestion.AddAnswer(Common.DisplayString(My.Resources.Localization.AnswerText, i + 1), TTValueType.NoValue)
                    Next
                Else
                    oMQuestion.ResponseLimit = CInt(oAttr.Value)
                    For i = 0 To 9
                        oMQuestion.AddAnswer(Common.DisplayString(My.Resources.Localization.AnswerText, i + 1), TTValueType.NoValue)
                    Next
                End If
            Case "correctvalue"
                oQuestion.ScoringInfo.Correct = CDbl(oAttr.Value)
            Case "incorrectvalue"
                oQuestion.ScoringInfo.Incorrect = CDbl(oAttr.Value)
            Case Else
                ' LCase(oAttr.Name) == "grade_multiple_selectables"
                ' LCase(oAttr.Name) == "random_grading"
        End Select
    End Sub

    ' Loads the question. This is called every time a question node is encountered
    Private Sub LoadQuestion(ByVal oNode As XmlNode)

        ' When starting a new question, sets the correct and incorrect value
        ' to the default for that answerkey
        oQuestion.ScoringInfo.Correct = dDefaultCorrect
        oQuestion.ScoringInfo.Incorrect = dDefaultIncorrect

        ' Because true and false questions do not have a response limit tag, we add
        ' two answers for true false questions (one for true and one for false)
        If bIsTrueFalse Then
            Dim oTFQuestion As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
            oTFQuestion.AddAnswer("True", TTValueType.NoValue)
            oTFQuestion.AddAnswer("False", TTValueType.NoValue)
            oTFQuestion.TrueFalse = True
        ElseIf oNode.Attributes("maxresponse") Is Nothing AndAlso oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            Dim oMCQuestion As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
            For i As Integer = 1 To 10
                oMCQuestion.AddAnswer(Common.DisplayString(My.Resources.Localization.AnswerText, i), TTValueType.NoValue)
            Next
            If Not bIsSingle Then
                oMCQuestion.ResponseLimit = 10
            End If
        End If

        ' For each question node, goes to each key section for that question and loads the attributes
        For Each oSubNode As XmlNode In oNode.Attributes
            ' Attributes are read before children so the options created from maxresponse
            ' exist before the answers node marks them correct.
            LoadAttribute(oSubNode)
        Next

        ' For each question node, goes to each key section for that question and loads the
        ' children
        For Each oSubNode As XmlNode In oNode.ChildNodes
            ' Document order of the children matters, because a responses node is scored
            ' against whatever answers and keywords were read before it.
            LoadQuestionChild(oSubNode)
        Next

    End Sub

    Private Function LoadParticipantList(ByVal oDoc As XmlDocument) As TTParticipantList

        'Initialize the participant list and give it a Guid.Empty to indicate it came from a file and has no id in the database.
        oPartList = New TTSessionLibrary.TTParticipantList
        ' Guid.Empty marks a list read from a file with no database id.
        oPartList.GUID = Guid.Empty

        ' Any failure while deriving the names leaves Name empty. LongName may already hold
        ' the path.
        Try
            oPartList.LongName = (New System.Uri(oDoc.BaseURI)).LocalPath ' Gets file path, not URI
            oPartList.Name = oPartList.LongName ' Gets file path, not URI
            ' The check is case-sensitive, so only a lowercase ".tpp" is rewritten to ".tpl".
            ' Name still comes from the original path.
            If (oPartList.LongName.EndsWith(".tpp")) Then
                oPartList.LongName = oPartList.LongName.Remove(oPartList.Name.LastIndexOf(".")) & ".tpl" ' TPP->TPL
            End If
            oPartList.Name = oPartList.Name.Substring(oPartList.Name.LastIndexOf("\") + 1) ' Extracts filename
            ' A file name with no dot makes LastIndexOf return -1, and Remove(-1) throws,
            ' which empties Name through the Catch.
            oPartList.Name = oPartList.Name.Remove(oPartList.Name.LastIndexOf(".")) ' Removes file extension
        Catch ex As Exception
            oPartList.Name = ""
        End Try

        Dim oListNode As XmlElement
        oListNode = CType(oDoc.GetElementsByTagName("participantlist").Item(0), XmlElement)
        ' Without a plistversion attribute, the whole list is rejected with Nothing.
        If Common.GetAttrValue(oListNode.Attributes("plistversion")) Is Nothing Then
            Return Nothing
        End If

        For Each oNode As XmlNode In oListNode.ChildNodes
            Select Case oNode.Name
                Case "headeritems"
                    LoadHeaders(CType(oNode, XmlElement))
                Case "participants"
                    For Each oPart As XmlElement In oNode.ChildNodes
                        ' LoadParticipant writes into the oParticipant field, so the field
                        ' must be set to the new participant first.
                        oParticipant = oPartList.AddParticipant()
                        LoadParticipant(oPart)
                    Next
            End Select
        Next

        Return oPartList

    End Function
    Private Sub LoadHeaders(ByVal oHeaderNodes As XmlElement)

        'loop through and add headers to header collection of tagged object if the value of these headers can optionally overwrite default values
        For Each oHdrNode As XmlElement In oHeaderNodes.GetElementsByTagName("item")
            Select Case LCase(oHdrNode.Attributes("type").Value)
                Case "field"
                    Dim sHeaderText As String = ""
                    Select Case oHdrNode.InnerText
                        Case "Device ID"
                            ' An empty header text is skipped below, so the Device ID column
                            ' is never added.
                            sHeaderText = "" 'deprecated
                        Case "Last Name"
                            sHeaderText = "lastname"
                        Case "First Name"
                            sHeaderText = "firstname"
                        Case "User ID"
                            sHeaderText = "userid"
                        Case "Initial Points"
                            sHeaderText = "initialpoints"
                        Case "Voting Weight"
                            sHeaderText = "votingweight"
                        Case Else
                            sHeaderText = oHdrNode.InnerText
                    End Select
                    If sHeaderText <> "" Then
                        oPartList.AddHeader(sHeaderText)
                    End If
                Case "group"
                    ' Each group header gets a single "Yes" choice. The checked attribute must
                    ' convert with CBool.
                    oPartList.AddGroupHeader(oHdrNode.InnerText, CBool(oHdrNode.Attributes("checked").Value)).AddChoice("Yes")
                Case Else
                    'just ignore other types of header items for now

            End Select
        Next
    End Sub

    Private Function LoadParticipant(ByVal oPart As XmlElement) As Boolean

        If (oPart.HasAttribute("id")) Then
            ' The id is passed through LTrimZeros before registering.
            oParticipant.Register(LTrimZeros(oPart.Attributes("id").Value))
        End If

        For Each oNode As XmlNode In oPart.ChildNodes

            Select Case oNode.Name
                Case "custom"
                    oParticipant.Header(oNode.Attributes("name").Value) = oNode.InnerText
                Case "group"
                    oParticipant.Header(oNode.Attributes("name").Value) = oNode.InnerText
                Case "initialpoints"
                    ' Since initial points defaults to zero, make sure it exists in the file before it's set.
                    Dim dPoints As Double
                    Try
                        ' Val reads only the leading number and returns 0 for text with none,
                        ' so "12abc" gives 12. The result is clamped to the range -10000 to
                        ' 10000, for example "25000" gives 10000.
                        dPoints = Val(oNode.InnerText)
                        If dPoints > 10000 Then
                            dPoints = 10000
                        ElseIf dPoints < -10000 Then
                            dPoints = -10000
                        End If
                    Catch ex As Exception
                        dPoints = 0
                    Finally
                        ' This runs whether or not parsing failed, so the header is always
                        ' written, with 0 as the fallback.
                        Dim iField As Integer = Common.LookupFieldName(oNode.Name)
                        oParticipant.Header(Common.GetFieldText(iField)) = CStr(dPoints)
                    End Try
                Case Else
                    Dim iField As Integer = Common.LookupFieldName(oNode.Name)
                    oParticipant.Header(Common.GetFieldText(iField)) = oNode.InnerText
            End Select

        Next


        Return True 'True because approval has not been requested for this team

    End Function

End Class
