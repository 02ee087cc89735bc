' Builds a TTSession of questions from one of two XML layouts, a slides list or a questions list,
' each read by its own public function and its own set of private loaders. Each public function
' finds the single container element, creates a fresh session in the oSession field, and then, for
' every matching child, creates a question from its type code and stores it in the oQuestion
' field. The private loaders take only an XML node and write into whatever oQuestion holds, so
' oQuestion must be set before they run, and one instance should not load two documents at once.
' After loading, team or group-assignment multiple choice questions have their answer scoring
' cleared.
Imports Lorvonia.TTSessionLibrary
Imports System.Xml

Public Class TTImportTPQ

    ''' <summary>
    ''' Session being built by the current load; it is replaced at the start of each public call and
    ''' returned at its end.
    ''' </summary>
    Private oSession As TTSession
    ''' <summary>
    ''' Question currently being filled; the private loaders read and write it rather than taking it
    ''' as a parameter.
    ''' </summary>
    Private oQuestion As TTQuestion

    ''' <summary>
    ''' Reads the slides layout and returns a new session, or Nothing when the document does not
    ''' hold exactly one slides element.
    ''' </summary>
    Public Function LoadQuestionListXML(oDoc As XmlDocument) As TTSession
        'Assumes there is one and only one slides node as the child of the root (document node)

        Dim oParent As XmlNode

        ' GetElementsByTagName counts matching elements at any depth, so two slides elements
        ' anywhere in the document, or none, returns Nothing.
        If oDoc.GetElementsByTagName("slides").Count = 1 Then
            oParent = oDoc.GetElementsByTagName("slides")(0)
            If oParent.Name <> "slides" Then
                Return Nothing
            End If
        Else
            Return Nothing
        End If


        oSession = New TTSession(TTSessionType.Unknown)

        ' Only slide children are read; other element names, text and comment nodes fall through
        ' the Select and are skipped.
        For Each oChild As XmlNode In oParent.ChildNodes
            Select Case oChild.Name
                Case "slide"
                    oQuestion = Nothing

                    ' The type attribute must be present and hold one of Q, F, N or E, because the
                    ' steps below use oQuestion without checking for Nothing.
                    Select Case oChild.Attributes("type").Value
                        Case "Q"
                            oQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                        Case "F"
                            oQuestion = oSession.AddQuestion(TTQuestionType.ShortAnswer)
                        Case "N"
                            oQuestion = oSession.AddQuestion(TTQuestionType.Numeric)
                        Case "E"
                            oQuestion = oSession.AddQuestion(TTQuestionType.Essay)
                    End Select

                    ' ShowResults is turned on before the attributes are read, and no attribute
                    ' handled below changes it, so every non-essay question shows results.
                    If oQuestion.TPQuestionType <> TTQuestionType.Essay Then oQuestion.ShowResults = True

                    ' Attributes and children are read only after AddQuestion, so handlers that
                    ' cast to MultiChoiceQuestion or check BaseQuestionType see the right question
                    ' kind.
                    LoadQuestion(oChild)

                    ' This runs after LoadQuestion, so the team and demo attributes are already
                    ' known, and it overrides any anonymous or multiresponse attribute read from
                    ' the slide.
                    If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                        'Multiple choice specific settings
                        Dim oMCQ As MultiChoiceQuestion = oQuestion
                        ' For team or group-assignment questions, responses are forced to one and
                        ' made non-anonymous, and each answer loses its points and value type; for
                        ' example, an answer read with value "2" (Correct, 2 points) ends as
                        ' NoValue with points unset.
                        If oMCQ.Team OrElse oMCQ.GroupAssignment Then
                            oMCQ.Anonymous = False
                            oMCQ.ResponseLimit = 1

                            For Each oAnswer As TTAnswer In oMCQ.Answers
                                oAnswer.UnsetPoints()
                                oAnswer.ValueType = TTValueType.NoValue
                            Next
                        End If
                    End If
            End Select
        Next

        Return oSession
    End Function

    ''' <summary>
    ''' Reads the questions layout, which carries more per question (source id, HTML, files,
    ''' keywords), and returns a new session, or Nothing when there is not exactly one questions
    ''' element at any depth.
    ''' </summary>
    Public Function LoadQuestionListXMLFromSession(oDoc As XmlDocument) As TTSession
        'Assumes there is one and only one questions node as the child of the root (document node)

        Dim oParent As XmlNode

        If oDoc.GetElementsByTagName("questions").Count = 1 Then
            oParent = oDoc.GetElementsByTagName("questions")(0)
            If oParent.Name <> "questions" Then
                Return Nothing
            End If
        Else
            Return Nothing
        End If

        oSession = New TTSession(TTSessionType.Unknown)


        For Each oChild As XmlNode In oParent.ChildNodes
            Select Case oChild.Name
                Case "question"
                    oQuestion = Nothing

                    ' Same type codes as the slides layout; any other code leaves oQuestion
                    ' Nothing for the lines below.
                    Select Case oChild.Attributes("type").Value
                        Case "Q"
                            oQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                        Case "F"
                            oQuestion = oSession.AddQuestion(TTQuestionType.ShortAnswer)
                        Case "N"
                            oQuestion = oSession.AddQuestion(TTQuestionType.Numeric)
                        Case "E"
                            oQuestion = oSession.AddQuestion(TTQuestionType.Essay)
                    End Select

                    If oQuestion.TPQuestionType <> TTQuestionType.Essay Then oQuestion.ShowResults = True

                    LoadQuestionFromSession(oChild)

                    If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                        'Multiple choice specific settings
                        Dim oMCQ As MultiChoiceQuestion = oQuestion
                        ' Unlike the slides layout, Anonymous and ResponseLimit keep the values
                        ' read from attributes; only the answer values are cleared.
                        If oMCQ.Team OrElse oMCQ.GroupAssignment Then
                            For Each oAnswer As TTAnswer In oMCQ.Answers
                                oAnswer.UnsetPoints()
                                oAnswer.ValueType = TTValueType.NoValue
                            Next
                        End If
                    End If
            End Select
        Next

        Return oSession
    End Function

    ''' <summary>
    ''' Reads all attributes before any child element, so question-level settings such as cvalue are
    ''' in place before answers or keywords, which may overwrite ScoringInfo.Correct.
    ''' </summary>
    Private Sub LoadQuestion(oNode As XmlNode)
        For Each oAttr As XmlNode In oNode.Attributes
            LoadQuestionAttribute(oAttr)
        Next

        For Each oChild As XmlNode In oNode.ChildNodes
            LoadQuestionChild(oChild)
        Next
    End Sub

    ''' <summary>
    ''' Attribute names are matched case-insensitively through LCase, but values are passed on as
    ''' they are; names not listed, such as type, are ignored.
    ''' </summary>
    Private Sub LoadQuestionAttribute(oAttr As XmlNode)
        Select Case LCase(oAttr.Name)
            Case "anonymous"
                oQuestion.Anonymous = ReadBoolean(oAttr.Value)
            Case "countdown"
                ' The string is compared with 0 by late conversion to a number, so "30" sets
                ' CountdownTime and turns the timer on, "0" or a negative value leaves the timer
                ' as it was, and non-numeric text raises a conversion error.
                If oAttr.Value > 0 Then
                    oQuestion.CountdownTime = oAttr.Value
                    oQuestion.CountdownTimer = True
                End If
            Case "caindicator"
                oQuestion.UseCorrectAnswerIndicator = ReadBoolean(oAttr.Value)
            Case "cvalue"
                ' CDbl parses with the current culture's number format; text it cannot parse
                ' raises an error that is not caught and ends the whole load.
                oQuestion.ScoringInfo.Correct = CDbl(oAttr.Value)
            Case "ivalue"
                oQuestion.ScoringInfo.Incorrect = CDbl(oAttr.Value)
            Case "multiresponse"
                ' Only single-response questions have a response limit; on other kinds the
                ' attribute is ignored.
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    CType(oQuestion, MultiChoiceQuestion).ResponseLimit = oAttr.Value
                End If
            Case "allowduplicates"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    CType(oQuestion, MultiChoiceQuestion).AllowDuplicates = ReadBoolean(oAttr.Value)
                End If
            Case "team"
                oQuestion.Team = ReadBoolean(oAttr.Value)
            Case "demo"
                ' The demo attribute sets GroupAssignment, which the caller checks after loading.
                oQuestion.GroupAssignment = ReadBoolean(oAttr.Value)
        End Select
    End Sub

    ''' <summary>
    ''' Handles one child element of a slide; element names are matched case-insensitively.
    ''' </summary>
    Private Sub LoadQuestionChild(oChild As XmlNode)
        Select Case LCase(oChild.Name)
            ' In this layout, the question text comes from a child named question, not text.
            Case "question"
                oQuestion.Text = oChild.InnerText

            Case "standards"
                ' Each standard is read inside its own Try, so one with a missing id attribute or
                ' an id that is not a GUID is dropped, and the rest are still added.
                For Each oStandardNode As XmlNode In oChild.ChildNodes
                    Try
                        Dim oStandard As TTStandard

                        ' An id of NA in any letter case gives a standard with an empty id and an
                        ' empty third argument.
                        If oStandardNode.Attributes("id").Value.ToUpper = "NA" Then
                            oStandard = New TTStandard("", oStandardNode.InnerText, "", "")
                        Else
                            Dim oGuid As New Guid(oStandardNode.Attributes("id").Value)
                            ' An all-zero GUID is kept as the id, but only a non-empty GUID gets
                            ' TTStandard.AcademicBenchmarks as its third argument.
                            If oGuid = Guid.Empty Then
                                oStandard = New TTStandard(PublicMethods.ShowGUID(oGuid), oStandardNode.InnerText, "", "")
                            Else
                                oStandard = New TTStandard(PublicMethods.ShowGUID(oGuid), oStandardNode.InnerText, TTStandard.AcademicBenchmarks, "")
                            End If
                        End If


                        oQuestion.Standards.Add(oStandard)
                    Catch
                    End Try
                Next
            Case "answers"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim oMCQ As MultiChoiceQuestion = oQuestion
                    ' The loop casts each child of answers to XmlElement, so a comment or text
                    ' node among them raises an error; every answer is added as NoValue first and
                    ' then retyped from its value attribute.
                    For Each oAnswerNode As XmlElement In oChild.ChildNodes
                        Dim oAnswer As TTAnswer = oMCQ.AddAnswer(oAnswerNode.InnerText, TTValueType.NoValue)

                        ' Value is matched case-sensitively, and any other text must parse as a
                        ' number; for example, "2.5" gives Correct with 2.5 points, while "0" or
                        ' "-1" gives Incorrect with those points set.
                        Select Case oAnswerNode.Attributes("value").Value
                            Case "Correct"
                                oAnswer.ValueType = TTValueType.Correct
                            Case "Incorrect"
                                oAnswer.ValueType = TTValueType.Incorrect
                            Case "No Value", ""
                                oAnswer.ValueType = TTValueType.NoValue
                            Case Else
                                Dim dPoints As Double = CDbl(oAnswerNode.Attributes("value").Value)
                                If dPoints > 0 Then
                                    oAnswer.ValueType = TTValueType.Correct
                                Else
                                    oAnswer.ValueType = TTValueType.Incorrect
                                End If
                                oAnswer.SetPoints(dPoints)
                        End Select
                    Next
                ElseIf oQuestion.BaseQuestionType = TTQuestionType.ShortAnswer Then
                    Dim oSAQ As ShortAnswerQuestion = oQuestion
                    ' Keywords share one KeywordValueType and one Correct score in ScoringInfo, so
                    ' the last keyword's value attribute wins; for example, a first keyword valued
                    ' "3" and a second valued "Correct" leave KeywordValueType Correct and Correct
                    ' at 3.
                    For Each oKeywordNode As XmlElement In oChild.ChildNodes
                        oSAQ.AddKeyword(oKeywordNode.InnerText)

                        Select Case oKeywordNode.Attributes("value").Value
                            Case "Correct"
                                oSAQ.ScoringInfo.KeywordValueType = TTValueType.Correct
                            Case "Incorrect"
                                oSAQ.ScoringInfo.KeywordValueType = TTValueType.Incorrect
                            Case "No Value", ""
                                oSAQ.ScoringInfo.KeywordValueType = TTValueType.NoValue
                            Case Else
                                Dim dPoints As Double = CDbl(oKeywordNode.Attributes("value").Value)
                                oSAQ.ScoringInfo.KeywordValueType = TTValueType.Correct
                                ' This replaces any cvalue read from the slide attributes, since
                                ' attributes are loaded before children.
                                oSAQ.ScoringInfo.Correct = dPoints
                        End Select
                    Next
                ElseIf oQuestion.BaseQuestionType = TTQuestionType.Numeric Then
                    Dim oNRquestion As NumericResponseQuestion = oQuestion
                    Dim oACNode As XmlElement
                    ' These flags set NumericValueType after the loop. Acceptable alone gives
                    ' CorrectOnly, acceptable with min or max gives CorrectAndRange, min or max
                    ' alone (either one is enough) gives RangeOnly, and none gives None.
                    Dim bHasAcceptable As Boolean = False
                    Dim bHasMinMax As Boolean = False

                    ' Acceptable, min and max are stored from the raw inner text; elements with
                    ' other names set no value, but their value attribute is still read below.
                    For Each oACNode In oChild.ChildNodes
                        If oACNode.Name = "acceptable" Then
                            oNRquestion.AcceptableValue = oACNode.InnerText
                            bHasAcceptable = True
                        ElseIf oACNode.Name = "min" Then
                            oNRquestion.MinimumValue = oACNode.InnerText
                            bHasMinMax = True
                        ElseIf oACNode.Name = "max" Then
                            oNRquestion.MaximumValue = oACNode.InnerText
                            bHasMinMax = True
                        End If

                        ' There is no Incorrect case here, so any value other than Correct, No
                        ' Value or empty must parse as a number; as with keywords, the last
                        ' element's value sets the shared scoring.
                        Select Case oACNode.Attributes("value").Value
                            Case "Correct"
                                oNRquestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                            Case "No Value", ""
                                oNRquestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                            Case Else
                                Dim dPoints As Double = CDbl(oACNode.Attributes("value").Value)
                                oNRquestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                                oNRquestion.ScoringInfo.Correct = dPoints
                        End Select
                    Next

                    'set the NR value type
                    If bHasAcceptable And Not bHasMinMax Then
                        oNRquestion.NumericValueType = NumericResponseValueType.CorrectOnly
                    ElseIf bHasAcceptable And bHasMinMax Then
                        oNRquestion.NumericValueType = NumericResponseValueType.CorrectAndRange
                    ElseIf bHasMinMax Then
                        oNRquestion.NumericValueType = NumericResponseValueType.RangeOnly
                    Else
                        oNRquestion.NumericValueType = NumericResponseValueType.None
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Same order as LoadQuestion: all attributes of the question element first, then each child
    ''' element.
    ''' </summary>
    Private Sub LoadQuestionFromSession(oNode As XmlNode)
        For Each oAttr As XmlNode In oNode.Attributes
            LoadQuestionAttributeFromSession(oAttr)
        Next

        For Each oChild As XmlNode In oNode.ChildNodes
            LoadQuestionChildFromSession(oChild)
        Next
    End Sub

    ''' <summary>
    ''' Attribute names are matched case-insensitively; this layout adds id and picture to the
    ''' attributes the slides layout reads.
    ''' </summary>
    Private Sub LoadQuestionAttributeFromSession(oAttr As XmlNode)
        Select Case LCase(oAttr.Name)
            Case "id"
                oQuestion.SourceID = oAttr.Value
            Case "demo"
                oQuestion.GroupAssignment = ReadBoolean(oAttr.Value)
            Case "team"
                oQuestion.Team = ReadBoolean(oAttr.Value)
            Case "anonymous"
                oQuestion.Anonymous = ReadBoolean(oAttr.Value)
            Case "caindicator"
                oQuestion.UseCorrectAnswerIndicator = ReadBoolean(oAttr.Value)
            Case "countdown"
                ' As in the slides layout, a value of 0 or less leaves the countdown timer
                ' untouched, and non-numeric text raises an error.
                If oAttr.Value > 0 Then
                    oQuestion.CountdownTime = oAttr.Value
                    oQuestion.CountdownTimer = True
                End If
            Case "cvalue"
                oQuestion.ScoringInfo.Correct = CDbl(oAttr.Value)
            Case "ivalue"
                oQuestion.ScoringInfo.Incorrect = CDbl(oAttr.Value)
            Case "picture"
                oQuestion.Picture = ReadBoolean(oAttr.Value)
            Case "multiresponse"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    CType(oQuestion, MultiChoiceQuestion).ResponseLimit = oAttr.Value
                End If
            Case "allowduplicates"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    CType(oQuestion, MultiChoiceQuestion).AllowDuplicates = ReadBoolean(oAttr.Value)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Handles one child element of a question in the questions layout, again matching names
    ''' case-insensitively.
    ''' </summary>
    Private Sub LoadQuestionChildFromSession(oChild As XmlNode)
        Select Case LCase(oChild.Name)
            Case "text"
                oQuestion.Text = oChild.InnerText
            Case "properties"
                For Each oPropertiesNode As XmlNode In oChild.ChildNodes
                    ' Only the property named HTMLTEXT is read, matched case-sensitively; if it
                    ' appears more than once, the last one wins.
                    If oPropertiesNode.Name = "HTMLTEXT" Then oQuestion.HTML = oPropertiesNode.InnerText
                Next
            Case "keywords"
                If oQuestion.BaseQuestionType = TTQuestionType.ShortAnswer Then
                    Dim oSAQ As ShortAnswerQuestion = oQuestion
                    Dim sKeywords(0) As String
                    ' Split returns a new array, so the one-element array declared above is
                    ' replaced; for example, "red;blue; green" gives three keywords, with the
                    ' leading space kept in " green".
                    sKeywords = Split(oChild.InnerText, ";")

                    oSAQ.SetKeywords(sKeywords)

                    ' Any value other than "Correct" or "Incorrect", including a number, leaves
                    ' the keywords NoValue. Points are not read from this format.
                    If oChild.Attributes("value").Value = "Correct" Then
                        oSAQ.ScoringInfo.KeywordValueType = TTValueType.Correct
                    ElseIf oChild.Attributes("value").Value = "Incorrect" Then
                        oSAQ.ScoringInfo.KeywordValueType = TTValueType.Incorrect
                    Else
                        oSAQ.ScoringInfo.KeywordValueType = TTValueType.NoValue
                    End If
                End If
            Case "files"
                For Each oFileNode As XmlNode In oChild.ChildNodes
                    ' Only children named file are added; other names are skipped.
                    If oFileNode.Name = "file" Then oQuestion.AddFile(oFileNode.InnerText)
                Next
            Case "standards"
                ' Standards are read exactly as in the slides layout, each in its own Try.
                For Each oStandardNode As XmlNode In oChild.ChildNodes
                    Try
                        Dim oStandard As TTStandard

                        If oStandardNode.Attributes("id").Value.ToUpper = "NA" Then
                            oStandard = New TTStandard("", oStandardNode.InnerText, "", "")
                        Else
                            Dim oGuid As New Guid(oStandardNode.Attributes("id").Value)
                            If oGuid = Guid.Empty Then
                                oStandard = New TTStandard(PublicMethods.ShowGUID(oGuid), oStandardNode.InnerText, "", "")
                            Else
                                oStandard = New TTStandard(PublicMethods.ShowGUID(oGuid), oStandardNode.InnerText, TTStandard.AcademicBenchmarks, "")
                            End If
                        End If


                        oQuestion.Standards.Add(oStandard)
                    Catch
                    End Try
                Next
            Case "answers"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim oMCQ As MultiChoiceQuestion = oQuestion
                    For Each oAnswerNode As XmlElement In oChild.ChildNodes
                        ' The Try covers one answer, so an answer with no text descendant or an
                        ' unparsable value is skipped; if the failure comes after AddAnswer, the
                        ' answer stays in the list with whatever was set before it.
                        Try
                            ' GetElementsByTagName searches all descendants, so the first element
                            ' named text at any depth inside the answer becomes its text.
                            Dim oAnswer As TTAnswer = oMCQ.AddAnswer(oAnswerNode.GetElementsByTagName("text")(0).InnerText, TTValueType.NoValue)

                            Select Case oAnswerNode.Attributes("value").Value
                                Case "Correct"
                                    oAnswer.ValueType = TTValueType.Correct
                                Case "Incorrect"
                                    oAnswer.ValueType = TTValueType.Incorrect
                                Case "No Value", ""
                                    oAnswer.ValueType = TTValueType.NoValue
                                Case Else
                                    Dim dPoints As Double = CDbl(oAnswerNode.Attributes("value").Value)
                                    If dPoints > 0 Then
                                        oAnswer.ValueType = TTValueType.Correct
                                    Else
                                        oAnswer.ValueType = TTValueType.Incorrect
                                    End If
                                    oAnswer.SetPoints(dPoints)
                            End Select

                            ' Properties and files are read only when the answer holds exactly one
                            ' such element at any depth; none and two are both skipped.
                            If oAnswerNode.GetElementsByTagName("properties").Count = 1 Then
                                For Each oAnswerChild As XmlNode In oAnswerNode.GetElementsByTagName("properties")(0)
                                    Select Case oAnswerChild.Name
                                        Case "HTMLTEXT"
                                            oAnswer.HTML = oAnswerChild.InnerText
                                    End Select
                                Next
                            End If

                            If oAnswerNode.GetElementsByTagName("files").Count = 1 Then
                                ' Every child node of files is added whatever its name, unlike
                                ' question-level files, which take only file elements.
                                For Each oAnswerChild As XmlNode In oAnswerNode.GetElementsByTagName("files")(0)
                                    oAnswer.AddFile(oAnswerChild.InnerText)
                                Next
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                ElseIf oQuestion.BaseQuestionType = TTQuestionType.Numeric Then
                    ' Numeric answers are read the same way as in the slides layout, and the same
                    ' two flags choose NumericValueType after the loop.
                    Dim oNRquestion As NumericResponseQuestion = oQuestion
                    Dim oACNode As XmlElement
                    Dim bHasAcceptable As Boolean = False
                    Dim bHasMinMax As Boolean = False

                    For Each oACNode In oChild.ChildNodes
                        If oACNode.Name = "acceptable" Then
                            oNRquestion.AcceptableValue = oACNode.InnerText
                            bHasAcceptable = True
                        ElseIf oACNode.Name = "min" Then
                            oNRquestion.MinimumValue = oACNode.InnerText
                            bHasMinMax = True
                        ElseIf oACNode.Name = "max" Then
                            oNRquestion.MaximumValue = oACNode.InnerText
                            bHasMinMax = True
                        End If

                        Select Case oACNode.Attributes("value").Value
                            Case "Correct"
                                oNRquestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                            Case "No Value", ""
                                oNRquestion.ScoringInfo.KeywordValueType = TTValueType.NoValue
                            Case Else
                                Dim dPoints As Double = CDbl(oACNode.Attributes("value").Value)
                                oNRquestion.ScoringInfo.KeywordValueType = TTValueType.Correct
                                oNRquestion.ScoringInfo.Correct = dPoints
                        End Select
                    Next

                    'set the NR value type
                    If bHasAcceptable And Not bHasMinMax Then
                        oNRquestion.NumericValueType = NumericResponseValueType.CorrectOnly
                    ElseIf bHasAcceptable And bHasMinMax Then
                        oNRquestion.NumericValueType = NumericResponseValueType.CorrectAndRange
                    ElseIf bHasMinMax Then
                        oNRquestion.NumericValueType = NumericResponseValueType.RangeOnly
                    Else
                        oNRquestion.NumericValueType = NumericResponseValueType.None
                    End If
                End If

        End Select
    End Sub

End Class
