' The open question as the web channel (011) sends it to participants; 025's RemotePollServer holds the same conversion for its model.
Imports Lorvonia.MelveRen
Imports Lorvonia.TTSessionLibrary

Partial Public Class TTResponseSource
    ''' <summary>Nothing for a question type the web channel does not poll.</summary>
    Public Function GenerateRWQuestion(ByVal question As ITTQuestion, ByVal overrideHTML As String, Optional ByVal hsImage As Byte() = Nothing) As RWBaseQuestion
        Dim rwQuestion As RWBaseQuestion
        ' Four question types share the multiple-choice path. Numeric, text and hot-spot types get
        ' empty objects of their own, and any other type returns Nothing before the shared fields
        ' below are set.
        Select Case question.TPQuestionType
            Case TTQuestionType.SingleResponse, TTQuestionType.MultiResponse, TTQuestionType.Matching, TTQuestionType.PriorityRanking
                Dim q As ITTMultiChoiceQuestion = DirectCast(question, ITTMultiChoiceQuestion)
                Dim mc As RWMultipleChoiceQuestion
                ' Matching adds the match list on top of the answers; the cast of Base to
                ' MatchingQuestion relies on the type check above.
                If question.TPQuestionType = TTQuestionType.Matching Then
                    Dim matching As New RWMatchingQuestion()
                    Dim mq As MatchingQuestion = DirectCast(question.Base, MatchingQuestion)
                    For i As Integer = 0 To mq.MatchCount - 1
                        ' Left keeps at most 50 characters of each match text, the same limit the
                        ' answer texts get.
                        matching.matching.Add(New RWMatch With {.bulletText = mq.GetMatchBullet(i), .displayText = Left(mq(i).Text, 50)})
                    Next
                    mc = matching
                Else
                    mc = New RWMultipleChoiceQuestion()
                End If
                ' With more than ten answers the non-zero styles wrap: i = 10 sends (10 + 1) Mod
                ' 10 = "1", the same as the first answer, while NUMERIC_ZERO sends "10".
                For i As Integer = 0 To q.AnswerCount - 1
                    ' Numeric-from-zero bullets send 0..9; every other style sends 1..9 then 0.
                    mc.answers.Add(New RWAnswer With {.displayValue = q.MultichoiceBase.GetBullet(i),
                                   .transmitValue = If(q.MultichoiceBase.BulletStyle = TTBulletStyle.NUMERIC_ZERO, i, (i + 1) Mod 10).ToString(),
                                   .text = If(question.IsPictureQuestion, "[Image]", Left(q.MultichoiceBase.Answers(i).Text, 50))})
                Next
                mc.allowDuplicates = q.MultichoiceBase.AllowDuplicates
                mc.responseLimit = q.MultichoiceBase.ResponseLimit
                rwQuestion = mc
            Case TTQuestionType.Numeric
                rwQuestion = New RWNumericQuestion()
            Case TTQuestionType.ShortAnswer, TTQuestionType.Essay
                ' Both text types allow 5000 characters; only Essay asks the device to capitalize
                ' sentences.
                rwQuestion = New RWTextQuestion() With {.length = 5000,
                    .autoCapitalization = If(question.TPQuestionType = TTQuestionType.Essay, RWTextQuestion.SENTENCES, RWTextQuestion.NONE)}
            Case TTQuestionType.HotSpot
                rwQuestion = New RWHotSpotQuestion()
            Case Else
                Return Nothing
        End Select

        ' The same GUID string fills both guid and questionGuid.
        rwQuestion.guid = question.Base.GUID.ToString()
        rwQuestion.questionGuid = rwQuestion.guid
        ' The question text is cut to 300 characters, and a Nothing overrideHTML is sent as an
        ' empty string.
        rwQuestion.questionText = Left(question.Text, 300)
        rwQuestion.html = If(overrideHTML, String.Empty)
        rwQuestion.anonymous = question.Base.Anonymous
        rwQuestion.firstResponseOnly = question.Base.FirstResponseOnly
        Return rwQuestion
    End Function
End Class
