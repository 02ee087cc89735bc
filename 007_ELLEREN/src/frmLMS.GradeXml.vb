' Builds grade-export payloads for learning-management systems from the course's sessions and
' grade entries, and records which scores were sent. Two builders concatenate a flat XML string
' that lists licensed participants with a score. That score comes either from one session's grade
' entries or, for aggregate columns, from a sum over all non-excluded sessions. A third builder
' uses an XmlDocument to describe one session's questions, standards, answers, students and
' responses. FindSession maps a displayed item name to session metadata; the score builders fill a
' caller-supplied list that UpdateGradeUploads then writes back and saves.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports System.Xml

Partial Public Class frmLMS
    Inherits System.Windows.Forms.Form

#Region " Private Constants "

    ''' <summary>
    ''' Compared with an item's Value to tell a single-session item apart from other kinds of item,
    ''' such as total columns.
    ''' </summary>
    Private Const COL_TYPE_SESSION As String = "Session"

#End Region

#Region " Private Vars "

#End Region

#Region " Controls "

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Returns the flat export string and adds one score per participant to uploadedScores. The
    ''' caller must pass a list that holds none of those participant IDs yet, because SortedList.Add
    ''' throws on a duplicate key.
    ''' </summary>
    Private Function Create_ExportSessionXmlData_Sakai(ByVal SessionItem As CCBoxItem, ByVal uploadedScores As SortedList(Of String, Double)) As String

        ' Any exception, including a duplicate key in uploadedScores, is shown in a message box,
        ' and the function returns an empty string.
        Try
            ' ------------------------------------------------------------------
            ' (Vars)
            ' ------------------------------------------------------------------
            Dim sbData As String = ""
            Dim Score As Decimal = 0
            ' The course id is the trimmed text before the first "(" in LMSSource; for example
            ' "BIO101 (Fall)" gives "BIO101". A source with no "(" is used whole.
            Dim Data() As String = Split(oCourse.LMSSource, "(")
            Dim oSessionMetadata As TTSessionMetaData = Nothing
            Dim licensedParticipants As SortedList(Of String, Boolean)

            ' ------------------------------------------------------------------
            ' Get Session (Update session with completed description in case
            ' This repository has been rebuild 
            ' ------------------------------------------------------------------
            oSessionMetadata = FindSession(SessionItem.Name)

            licensedParticipants = Licensing.MakeLicensedList(oCourse.MasterList, oSessionMetadata)

            ' No session matched the item name, so the item is treated as an aggregate column and
            ' both the max score and each participant's score are summed over all non-excluded
            ' sessions.
            If oSessionMetadata Is Nothing Then
                Dim maxScore As Decimal = 0

                For iSession As Integer = 0 To oCourse.SessionCount - 1
                    If Not oCourse.Session(iSession).IsExcluded Then
                        ' The item name is compared with the localized TotalPerformance and
                        ' TotalParticipation strings; any other name sums TotalPoints. For
                        ' example, non-excluded sessions worth 10 and 5 points give a maxscore of
                        ' 15.
                        If SessionItem.Name = Language.DisplayString(My.Resources.Localization.TotalPerformance, My.Application.Info.ProductName) Then
                            maxScore = maxScore + oCourse.Session(iSession).Points
                        ElseIf SessionItem.Name = Language.DisplayString(My.Resources.Localization.TotalParticipation, My.Application.Info.ProductName) Then
                            maxScore = maxScore + oCourse.Session(iSession).ParticipationPoints
                        Else
                            maxScore = maxScore + oCourse.Session(iSession).TotalPoints
                        End If
                    End If
                Next

                sbData = "<ExportData>"
                sbData &= "<courseId>" & Trim(Data(0)) & "</courseId>"
                sbData &= "<exportobject name=""" & System.Security.SecurityElement.Escape(SessionItem.Name) & """ maxscore=""" & maxScore & """></exportobject>"
                sbData &= "<participants>"

                For iUser As Integer = 0 To oCourse.MasterList.Count - 1
                    Dim Participant As TTParticipant = oCourse.MasterList.Participants(iUser)
                    Dim Entry As TTGradeEntry
                    ' Reset for each participant so that sums do not carry over from the previous
                    ' one.
                    Score = 0
                    For Each Entry In oCourse.GradeEntries(Participant)

                        ' An entry counts only if its parent session is not excluded, which
                        ' matches the filter used for maxScore above.
                        If Not Entry.Parent.IsExcluded Then

                            If SessionItem.Name = Language.DisplayString(My.Resources.Localization.TotalPerformance, My.Application.Info.ProductName) Then
                                Score = Score + Entry.Score
                            ElseIf SessionItem.Name = Language.DisplayString(My.Resources.Localization.TotalParticipation, My.Application.Info.ProductName) Then
                                Score = Score + Entry.ParticipationPoints
                            Else
                                Score = Score + Entry.Total
                            End If
                        End If

                    Next
                    ' A score is recorded for every participant in the master list, licensed or
                    ' not, whereas only licensed participants are written into the XML below.
                    uploadedScores.Add(Participant.ID, CDbl(Score))

                    ' A participant is exported only when the licensing list has the ID and maps
                    ' it to True; a missing key counts as unlicensed.
                    If licensedParticipants.ContainsKey(Participant.ID) AndAlso licensedParticipants(Participant.ID) Then
                        If Participant.DeviceCount > 0 Then
                            ' When the participant has devices, only the first device id is
                            ' written.
                            sbData = sbData & "<participant userid=""" & System.Security.SecurityElement.Escape(Participant.LmsId) & """ deviceid=""" & Participant.Device(0) & """ score=""" & Score & """></participant>"
                        Else
                            sbData = sbData & "<participant userid=""" & System.Security.SecurityElement.Escape(Participant.LmsId) & """ score=""" & Score & """></participant>"
                        End If
                    End If
                Next

            Else

                sbData = "<ExportData>"
                sbData &= "<courseId>" & Trim(Data(0)) & "</courseId>"
                sbData &= "<exportobject name=""" & System.Security.SecurityElement.Escape(SessionItem.Name) & """ maxscore=""" & oSessionMetadata.TotalPoints & """></exportobject>"
                sbData &= "<participants>"

                ' A single matching session supplies its own grade entries and TotalPoints.
                ' Entries with an empty ParticipantID, or whose ID is not in the master list, are
                ' skipped and add nothing to uploadedScores.
                For iEntry As Integer = 0 To oSessionMetadata.GradeEntryCount - 1
                    Dim Entry As TTGradeEntry = oSessionMetadata.GradeEntry(iEntry)
                    ' Only export if participantID is correct
                    If Entry.ParticipantID <> "" Then
                        If Not (oCourse.MasterList.FindParticipantByID(Entry.ParticipantID) Is Nothing) Then
                            ' Get participant
                            Dim Participant As TTParticipant = oCourse.MasterList.FindParticipantByID(Entry.ParticipantID)


                            ' Check if participant is licensed
                            If licensedParticipants.ContainsKey(Participant.ID) AndAlso licensedParticipants(Participant.ID) Then

                                ' With a device, both the XML score and the uploaded value come
                                ' from Entry.Total; without one, both come from Entry.Score.
                                If Participant.DeviceCount > 0 Then
                                    sbData = sbData & "<participant userid=""" & System.Security.SecurityElement.Escape(Participant.LmsId) & """ deviceid=""" & Participant.Device(0) & """ score=""" & Entry.Total & """></participant>"
                                    uploadedScores.Add(Participant.ID, Entry.Total)
                                Else
                                    sbData = sbData & "<participant userid=""" & System.Security.SecurityElement.Escape(Participant.LmsId) & """ score=""" & Entry.Score & """></participant>"
                                    uploadedScores.Add(Participant.ID, Entry.Score)
                                End If

                            End If
                        End If
                    End If
                Next

            End If

            ' Both branches leave the participants element open, so it and the root are closed
            ' here.
            sbData &= "</participants>"
            sbData &= "</ExportData>"
            Return sbData

        Catch ex As Exception
            CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Builds an XML document for one session: user details, the test with its scorable questions,
    ''' standards and answers, then students and responses. It returns an empty string when there is
    ''' no session, question or participant, or when any step throws.
    ''' </summary>
    Private Function Create_ExportSessionXmlData_PerformanceMatters(ByVal SessionItem As CCBoxItem) As String
        Try
            ' The cast throws if the active LMS service is a different adapter type; the outer
            ' Catch then shows the message and returns "".
            Dim PMadapter As LMS.Services.PerformanceMatters.PerformanceMattersServiceAdapter = CType(objILMSService, LMS.Services.PerformanceMatters.PerformanceMattersServiceAdapter)
            Dim metadata As TTSessionMetaData = Nothing
            Dim session As TTSession = Nothing

            'Assign LMS data to the adapter which is not available at the time of its instantiation.
            PMadapter.CourseId = oCourse.LMSSource
            ' These adapter properties are filled in here, just before use, because the adapter
            ' does not know them when it is created.
            PMadapter.SessionName = SessionItem.Name


            metadata = FindSession(SessionItem.Name)


            If Not IsNothing(metadata) Then
                ' The session object is reached through the course info, keyed by the metadata's
                ' RepositoryGUID; either lookup can leave session as Nothing.
                Dim repoSession As TTSessionInfo = oCourse.Info.Session(metadata.RepositoryGUID)
                If Not IsNothing(repoSession) Then session = repoSession.Session
            End If

            ' If session is null or has no question or no students then abort
            If IsNothing(session) Then : Return "" : End If
            If session.QuestionCount < 1 Then : Return "" : End If
            If session.ParticipantCount < 1 Then : Return "" : End If

            ' Create the new XML document that will hold the data.
            Dim xmlDocument As New XmlDocument()

            'Create the XML declaration.
            xmlDocument.AppendChild(xmlDocument.CreateXmlDeclaration("1.0", "utf-8", ""))

            'Create DOCTYPE element
            Try
                ' The DOCTYPE points at a DTD under the LMS base URL. A failure here is rethrown
                ' as an LMSException with the localized connection message, which the outer Catch
                ' shows.
                xmlDocument.AppendChild(xmlDocument.CreateDocumentType("pmDoc", "SYSTEM", oDescriptor.LMSUrl & "/ws/turning/studentTestResults.dtd", Nothing))
            Catch ex As Exception
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, ex, LMSException.Type.LMSGeneral)
            End Try

            'Create root node
            Dim DocRootNode As XmlNode = AppendNode(xmlDocument, "pmDoc")

            'Create User(s) node
            Dim UserRootNode As XmlNode = AppendNode(DocRootNode, "user")
            AppendNode(UserRootNode, "sourceCode", "Turning")
            AppendNode(UserRootNode, "PMDistrictId", PMadapter.DistrictId)
            AppendNode(UserRootNode, "userId", PMadapter.UserId)

            'Create Test(s) node
            Dim TestRootNode As XmlNode = AppendNode(DocRootNode, "test")
            ' A stored test name keyed by SessionID takes precedence; an empty one falls back to
            ' the session's own name.
            If PMSessionTestName(session.SessionID) = "" Then
                AppendNode(TestRootNode, "testName", session.Name)
            Else
                AppendNode(TestRootNode, "testName", PMSessionTestName(session.SessionID))
            End If
            AppendNode(TestRootNode, "PMTestId", PMSessionTestId(session.SessionID))

            'Create Question(s) node
            Dim QuestionsRootNode As XmlNode = AppendNode(TestRootNode, "questions")

            Dim QuestionNode As XmlNode = Nothing
            Dim question As ITTQuestion = Nothing
            Dim PMQuestionType As String = Nothing
            Dim mcq As ITTMultiChoiceQuestion = Nothing
            Dim nrq As NumericResponseQuestion = Nothing
            Dim sa As ShortAnswerQuestion = Nothing
            ' Created detached so that responses for every question collect in one element, which
            ' is attached to the root only after the students node.
            Dim ResponsesNode As XmlNode = xmlDocument.CreateElement("responses")
            Dim ResponseNode As XmlNode = Nothing

            ' questionNumber uses the position in the full question list, so skipped questions
            ' leave gaps; for example, skipping the second question gives numbers 1 and 3.
            For i As Integer = 0 To session.QuestionCount - 1
                question = session.Question(i)
                If Not IsValidPMQuestion(question) Then : Continue For : End If

                ' mcq, nrq and sa are set here and read by the answers block below. Both blocks
                ' switch on the same type, and IsValidPMQuestion admits only these three types, so
                ' the variable the answers block needs is always assigned for the current
                ' question.
                Select Case question.TPQuestionType
                    Case TTQuestionType.SingleResponse
                        mcq = CType(question, ITTMultiChoiceQuestion)
                        ' Single-response questions flagged TrueFalse are reported as "TF" and the
                        ' rest as "SR"; numeric and short-answer questions are both "GR".
                        If Not (mcq.MultichoiceBase.TrueFalse) Then
                            PMQuestionType = "SR"
                        Else
                            PMQuestionType = "TF"
                        End If
                    Case TTQuestionType.Numeric
                        nrq = CType(question, NumericResponseQuestion)
                        PMQuestionType = "GR"
                    Case TTQuestionType.ShortAnswer
                        sa = CType(question, ShortAnswerQuestion)
                        PMQuestionType = "GR"
                End Select

                QuestionNode = AppendNode(QuestionsRootNode, "question")
                AppendNode(QuestionNode, "questionNumber", (i + 1).ToString())
                AppendNode(QuestionNode, "questionType", PMQuestionType)
                AppendNode(QuestionNode, "sectionNumber", "1")
                AppendNode(QuestionNode, "pointsPossible", question.Base.MaxPoints.ToString())

                Dim Standards As XmlNode = AppendNode(QuestionNode, "standards")
                If question.Base.Standards.Count > 0 Then
                    Dim Standard As XmlNode = Nothing

                    For idx As Integer = 0 To question.Base.Standards.Count - 1
                        ' A standard's text is split on " - ". For example, "5.NBT.1 - Place
                        ' value" gives code "5.NBT.1" and description "Place value". Text with no
                        ' separator, or with more than one, gives "N/A" for both.
                        Dim standardInfo() As String = Split(question.Base.Standards(idx).Text, " - ")
                        Dim standardCode As String
                        Dim standardDescription As String
                        If standardInfo.Length = 2 Then
                            standardCode = standardInfo(0)
                            standardDescription = standardInfo(1).Trim()
                        Else
                            standardCode = "N/A"
                            standardDescription = "N/A"
                        End If
                        Standard = AppendNode(Standards, "standard")
                        AppendNode(Standard, "standardType", "ACADBM")
                        AppendNode(Standard, "standardCode", standardCode)
                        AppendNode(Standard, "standardGUID", question.Base.Standards(idx).ID)
                        AppendNode(Standard, "standardDescription", standardDescription)
                    Next

                End If

                Dim AnswersRootNode As XmlNode = AppendNode(QuestionNode, "answers")
                Dim AnswerNode As XmlNode = Nothing
                Select Case question.TPQuestionType
                    Case TTQuestionType.SingleResponse
                        Dim theAnswer As TTAnswer = Nothing
                        Dim correctValue As Double = 0
                        For ans As Integer = 0 To mcq.AnswerCount - 1
                            theAnswer = mcq.MultichoiceBase.Answers(ans)

                            ' A correct answer is worth its Points, or 1 when its Points are 0;
                            ' every incorrect answer is worth 0. For example, a correct answer
                            ' with 0 points writes "1".
                            If theAnswer.IsCorrect Then
                                If theAnswer.Points <> 0 Then
                                    correctValue = theAnswer.Points
                                Else
                                    correctValue = 1
                                End If
                            Else
                                correctValue = 0
                            End If

                            AnswerNode = AppendNode(AnswersRootNode, "answer")
                            AppendNode(AnswerNode, "answerNumber", mcq.GetBullet(theAnswer))
                            ' Numeric bullets are reported as numeric answers;
                            ' every other bullet style is reported as alphanumeric.
                            Select Case mcq.MultichoiceBase.BulletStyle
                                Case TTBulletStyle.NUMERIC, TTBulletStyle.NUMERIC_ZERO
                                    AppendNode(AnswerNode, "answerType", "numeric")
                                Case Else
                                    AppendNode(AnswerNode, "answerType", "alphanumeric")
                            End Select
                            AppendNode(AnswerNode, "correctValue", correctValue.ToString())
                        Next
                    Case TTQuestionType.Numeric
                        AnswerNode = AppendNode(AnswersRootNode, "answer")
                        ' The acceptable value is written as the answer and the correct-score
                        ' value from the scoring info as correctValue.
                        AppendNode(AnswerNode, "answerNumber", nrq.AcceptableValue.ToString())
                        AppendNode(AnswerNode, "answerType", "numeric")
                        AppendNode(AnswerNode, "correctValue", nrq.ScoringInfo.Correct.ToString())
                    Case TTQuestionType.ShortAnswer
                        AnswerNode = AppendNode(AnswersRootNode, "answer")
                        ' Keywords(0) is safe to read because IsValidPMQuestion requires exactly
                        ' one keyword and requires it to be numeric.
                        AppendNode(AnswerNode, "answerNumber", sa.Keywords(0))
                        AppendNode(AnswerNode, "answerType", "numeric")
                        AppendNode(AnswerNode, "correctValue", sa.ScoringInfo.Correct.ToString())
                End Select

                Dim response As TTResponse = Nothing
                For Each participant As TTParticipant In session.Participants
                    ' This is the IsValidPMParticipant check inverted, so response rows and
                    ' student rows are written for the same participants.
                    If participant.ResponseCount < 1 OrElse String.IsNullOrEmpty(participant.Userinfo) OrElse String.IsNullOrEmpty(participant.Header("lmsid")) Then : Continue For : End If
                    ' Responses are looked up by the participant's assigned device id; a
                    ' participant who did not answer this question is skipped.
                    response = question.Base.Responses(participant.AssignedDeviceID)
                    If IsNothing(response) Then : Continue For : End If

                    ResponseNode = AppendNode(ResponsesNode, "response")
                    AppendNode(ResponseNode, "responseStudentCode", participant.Userinfo)
                    ' The question number here comes from the question's own Index, not from the
                    ' loop position used for questionNumber.
                    AppendNode(ResponseNode, "responseQuestionNumber", (question.Base.Index + 1).ToString())
                    AppendNode(ResponseNode, "pointsEarned", response.Points.ToString())
                    ' Only the first element of the answer list returned for these flags is
                    ' written.
                    AppendNode(ResponseNode, "responseValue", response.Answers(False, False, True, True)(0))
                Next
            Next

            'Create students node
            Dim studentsRootNode As XmlNode = AppendNode(DocRootNode, "students")
            Dim studentNode As XmlNode = Nothing
            For Each participant As TTParticipant In session.Participants
                If Not IsValidPMParticipant(participant) Then : Continue For : End If
                studentNode = AppendNode(studentsRootNode, "student")
                AppendNode(studentNode, "PMStudentId", participant.Header("lmsid"))
                AppendNode(studentNode, "studentCode", participant.Userinfo)
                AppendNode(studentNode, "firstName", participant.FirstName)
                AppendNode(studentNode, "lastName", participant.LastName)
            Next

            ' Appending here puts the responses element last in pmDoc, after user, test and
            ' students.
            DocRootNode.AppendChild(ResponsesNode)

            ' InnerXml includes the declaration and the DOCTYPE node appended above.
            Return xmlDocument.InnerXml
        Catch ex As Exception
            CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Admits only multiple choice with exactly one correct answer, numeric responses with a correct
    ''' value, and short answer with a single numeric keyword. Every other question
    ''' type is rejected.
    ''' </summary>
    Private Function IsValidPMQuestion(ByVal question As ITTQuestion) As Boolean
        Select Case question.TPQuestionType
            Case TTQuestionType.SingleResponse
                Dim multiChoiceQuestion As ITTMultiChoiceQuestion = CType(question, ITTMultiChoiceQuestion)
                Dim correctAnswers As Integer = 0
                ' Counts the answers flagged correct, so a question with none or with several is
                ' rejected.
                For idx As Integer = 0 To multiChoiceQuestion.AnswerCount - 1
                    If multiChoiceQuestion.MultichoiceBase.Answers(idx).IsCorrect Then
                        correctAnswers += 1
                    End If
                Next
                If correctAnswers <> 1 Then
                    Return False
                End If
            Case TTQuestionType.Numeric
                Dim numericResponseQuestion As NumericResponseQuestion = CType(question, NumericResponseQuestion)
                ' Numeric questions with no value type, or with only a range, have no single
                ' correct value to report and are rejected.
                If numericResponseQuestion.NumericValueType = NumericResponseValueType.None OrElse numericResponseQuestion.NumericValueType = NumericResponseValueType.RangeOnly Then
                    Return False
                End If
            Case TTQuestionType.ShortAnswer
                Dim shortAnswerQuestion As ShortAnswerQuestion = CType(question, ShortAnswerQuestion)
                ' Requires exactly one keyword, and that keyword must pass IsNumeric, since the
                ' builder writes it as a numeric answer.
                If shortAnswerQuestion.KeywordCount <> 1 OrElse Not IsNumeric(shortAnswerQuestion.Keywords(0)) Then
                    Return False
                End If
            Case Else
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' A participant qualifies only with at least one response, a non-empty Userinfo and a
    ''' non-empty "lmsid" header.
    ''' </summary>
    Private Function IsValidPMParticipant(ByVal participant As TTParticipant)
        Return participant.ResponseCount >= 1 AndAlso Not String.IsNullOrEmpty(participant.Userinfo) AndAlso Not String.IsNullOrEmpty(participant.Header("lmsid"))
    End Function

    ''' <summary>
    ''' Creates an element, sets its text when a value is given, appends it to parentNode and
    ''' returns it so that callers can nest further nodes.
    ''' </summary>
    Private Function AppendNode(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal value As String = Nothing) As XmlNode
        Dim xmlNode As XmlNode = Nothing
        ' An XmlDocument's OwnerDocument is Nothing, so the root case casts the parent to
        ' XmlDocument to create the element.
        If Not IsNothing(parentNode.OwnerDocument) Then
            xmlNode = parentNode.OwnerDocument.CreateElement(name)
        Else
            xmlNode = CType(parentNode, XmlDocument).CreateElement(name)
        End If
        If Not IsNothing(value) Then
            ' Setting InnerText escapes markup characters; a Nothing value leaves an empty
            ' element.
            xmlNode.InnerText = value
        End If
        parentNode.AppendChild(xmlNode)

        Return xmlNode
    End Function

    ''' <summary>
    ''' Writes the scores gathered by an export builder back to the matching session's grade entries
    ''' as UploadedScore, then stamps LastUpload and saves. This happens only for single-session
    ''' items that FindSession resolves.
    ''' </summary>
    Private Sub UpdateGradeUploads(ByVal SessionItem As CCBoxItem, ByVal uploadedScores As SortedList(Of String, Double))
        Try
            Dim Data() As String = Split(oCourse.LMSSource, "¶")
            Dim oSessionMetadata As TTSessionMetaData = Nothing

            ' ------------------------------------------------------------------
            ' Session
            ' ------------------------------------------------------------------
            If SessionItem.Value = COL_TYPE_SESSION Then

                ' --------------------------------------------------------------
                ' Get Session (Update session with completed description in case
                ' This repository has been rebuild 
                ' --------------------------------------------------------------
                oSessionMetadata = FindSession(SessionItem.Name)

                If Not oSessionMetadata Is Nothing Then

                    Dim uploadCount As Integer = 0

                    ' -----------------------------------------------------------
                    ' Performance
                    ' -----------------------------------------------------------
                    Dim Entry As TTGradeEntry
                    ' The grade entries are changed between the mass-change start and end calls on
                    ' the metadata.
                    oSessionMetadata.RaiseMassChangeStart()
                    For Each part As TTParticipant In oCourse.MasterList.Participants
                        Entry = oSessionMetadata.GradeEntry(part.ID)
                        ' Participants absent from uploadedScores keep their previous
                        ' UploadedScore.
                        If uploadedScores.ContainsKey(part.ID) Then
                            Entry.UploadedScore = uploadedScores(part.ID)
                        End If

                        If Not Entry Is Nothing AndAlso Entry.NeedsUploaded AndAlso part.IsLicensed Then
                            uploadCount += 1
                        End If
                    Next
                    oSessionMetadata.RaiseMassChangeEnd()

                    ' LastUpload and Save run even when no participant had an uploaded score.
                    oSessionMetadata.LastUpload = Now()
                    oSessionMetadata.Save()



                End If


            End If ' Session

        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown, so the caller carries on as if
            ' the update had finished.
            CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
        End Try

    End Sub

    ''' <summary>
    '''     Obsolete Export Code
    ''' </summary>
    Private Function Create_ExportSessionXmlData_New(ByVal SessionItem As CCBoxItem, ByVal uploadedScores As SortedList(Of String, Double)) As String

        Try

            ' ------------------------------------------------------------------
            ' (Vars)
            ' ------------------------------------------------------------------
            Dim sbData As String = ""
            ' LMSSource is split on "¶": the first part is the course id and, when there are
            ' exactly two parts, the second is written as lessonId for one specific LMS selection.
            Dim Data() As String = Split(oCourse.LMSSource, "¶")
            Dim oSessionMetadata As TTSessionMetaData = Nothing
            Dim licensedParticipants As SortedList(Of String, Boolean)

            ' ------------------------------------------------------------------
            ' Session
            ' ------------------------------------------------------------------
            If SessionItem.Value = COL_TYPE_SESSION Then

                ' --------------------------------------------------------------
                ' Get Session (Update session with completed description in case
                ' This repository has been rebuild 
                ' --------------------------------------------------------------
                oSessionMetadata = FindSession(SessionItem.Name)

                ' An unresolved session name yields an empty string, not an XML document.
                If oSessionMetadata Is Nothing Then : Return "" : End If


                licensedParticipants = Licensing.MakeLicensedList(oCourse.MasterList, oSessionMetadata)

                sbData = "<ExportData>"
                sbData &= "<courseId>" & Trim(Data(0)) & "</courseId>"
                ' Sanity check for Angel
                If cboLMS.SelectedItem.ToString = "Angel" And Data.Length = 2 Then
                    sbData &= "<lessonId>" & Trim(Data(1)) & "</lessonId>"
                End If
                sbData &= "<exportobject name=""" & System.Security.SecurityElement.Escape(oSessionMetadata.Name) & """ maxscore=""" & oSessionMetadata.TotalPoints & """></exportobject>"
                sbData &= "<participants>"

                ' Loop through participant grade entries, find licensed participants, and compile xml data
                For iEntry As Integer = 0 To oSessionMetadata.GradeEntryCount - 1
                    Dim Entry As TTGradeEntry = oSessionMetadata.GradeEntry(iEntry)
                    If Entry.ParticipantID <> "" Then
                        ' Only export if participant has a score or the flag is false
                        If Entry.HasScore OrElse Not _Settings.UpdateActiveParticipantsOnly Then
                            ' Get participant
                            If Not (oCourse.MasterList.FindParticipantByID(Entry.ParticipantID) Is Nothing) Then
                                Dim Participant As TTParticipant = oCourse.MasterList.FindParticipantByID(Entry.ParticipantID)

                                ' Check if participant is licensed
                                If licensedParticipants.ContainsKey(Participant.ID) AndAlso licensedParticipants(Participant.ID) Then
                                    Dim userIdentifier As String = Participant.LmsId
                                    sbData = sbData & "<participant userid=""" & System.Security.SecurityElement.Escape(userIdentifier) & """ score=""" & Entry.Total & """></participant>"
                                    ' As with the other builder, a participant ID already present
                                    ' in uploadedScores makes Add throw, and the Catch then
                                    ' returns Nothing.
                                    uploadedScores.Add(Participant.ID, Entry.Total)
                                End If
                            End If
                        End If
                    End If
                Next

            Else

                ' Items that are not single sessions are scored through the CalculatePoints
                ' dataset. Column 0 of each row is written as the user id and the last column as
                ' the score; maxscore comes from the _maxpoints field.
                Dim dsPoints As New DataSet
                Dim User As String
                dsPoints = CalculatePoints(SessionItem)
                Dim rows As Integer = dsPoints.Tables(0).Rows.Count
                Dim cols As Integer = dsPoints.Tables(0).Columns.Count

                sbData = "<ExportData>"
                sbData &= "<courseId>" & Trim(Data(0)) & "</courseId>"
                ' Sanity check for Angel
                If cboLMS.SelectedItem.ToString = "Angel" And Data.Length = 2 Then
                    sbData &= "<lessonId>" & Trim(Data(1)) & "</lessonId>"
                End If
                sbData &= "<exportobject name=""" & System.Security.SecurityElement.Escape(SessionItem.Name) & """ maxscore=""" & _maxpoints & """></exportobject>"
                sbData &= "<participants>"

                For iUser As Integer = 0 To rows - 1

                    User = dsPoints.Tables(0).Rows(iUser).Item(0).ToString
                    sbData = sbData & "<participant userid=""" & System.Security.SecurityElement.Escape(User) & """ score=""" & dsPoints.Tables(0).Rows(iUser).Item(cols - 1) & """></participant>"

                Next

            End If

            sbData &= "</participants>"
            sbData &= "</ExportData>"
            Return sbData

        Catch ex As Exception
            CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            ' This builder returns Nothing on error, while the others return an empty string.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the first session whose name matches, or Nothing. A session with UpdateableScores
    ''' above zero matches only its name followed by " *"; for example, "Quiz 1" with pending scores
    ''' matches "Quiz 1 *" and not "Quiz 1".
    ''' </summary>
    Private Function FindSession(ByVal name As String) As TTSessionMetaData
        Dim currentInfo As TTSessionMetaData = Nothing
        For Each oInfo As TTSessionMetaData In oCourse.Sessions
            If oInfo.UpdateableScores > 0 Then
                If oInfo.Name & " *" = name Then
                    currentInfo = oInfo
                End If
            Else
                If oInfo.Name = name Then
                    currentInfo = oInfo
                End If
            End If

            ' Stops at the first match, so when names repeat, the earlier session in
            ' oCourse.Sessions wins.
            If currentInfo IsNot Nothing Then : Exit For : End If
        Next

        Return currentInfo
    End Function

#End Region

End Class
