Imports Lorvonia.TTSessionLibrary

''' <summary>Scoring rules the sessions, leaderboards and grades above rest on.</summary>
Public Class ScoringTests

    ''' <summary>
    ''' Every test in this class builds times from this one fixed start, so response times and the
    ''' 20-second answer window give the same scores on each run.
    ''' </summary>
    Private Shared ReadOnly T0 As New Date(2024, 3, 1, 9, 0, 0)

    ''' <summary>
    ''' Opens a 20-second window from T0 and records one answer from device "77" at T0 plus `at`
    ''' seconds. It then scores the question and returns that response. The response's State and
    ''' Points are only asserted after Score has run.
    ''' </summary>
    Private Shared Function Scored(q As TTQuestion, response As String, Optional at As Integer = 5) As TTResponse
        q.StartTime = T0
        q.EndTime = T0.AddSeconds(20)
        q.AddResponse("77", response, T0.AddSeconds(at))
        q.Score()
        Return q.Responses("77")
    End Function

    ''' <summary>correct is a bit mask over four answers A1..A4 (1 = A1, 4 = A3).</summary>
    <Theory>
    <InlineData(5, 2, False, "13", TTValueType.Correct, 20.0)>
    <InlineData(5, 2, False, "1", TTValueType.Incorrect, 10.0)>
    <InlineData(5, 2, False, "32", TTValueType.Incorrect, 5.0)>
    <InlineData(1, 3, False, "1", TTValueType.Correct, 10.0)>
    <InlineData(5, 2, True, "31", TTValueType.Correct, 10.0)>
    <InlineData(5, 2, True, "12", TTValueType.Incorrect, -5.0)>
    <InlineData(2, 1, True, "2", TTValueType.Correct, 10.0)>
    <InlineData(2, 1, False, "3", TTValueType.Incorrect, -5.0)>
    Public Sub MultipleChoiceFollowsLimitAndAllOrNothing(correct As Integer, limit As Integer, allOrNothing As Boolean, keys As String, state As TTValueType, points As Double)
        ' The mask picks the correct answers: 5 marks A1 and A3, 2 marks A2. Each correct key is
        ' worth 10 and each wrong one -5. Traced from the data: "13" earns 10+10=20 and is
        ' Correct. "1" earns 10 but misses A3, so it is Incorrect. "32" nets 10-5=5. With
        ' all-or-nothing, "31" earns one award of 10 and "12" gets only the -5. Mask 2 with "3"
        ' and no all-or-nothing scores -5.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.ResponseLimit = limit
        For i = 1 To 4
            q.AddAnswer("A" & i, If((correct And (1 << (i - 1))) <> 0, TTValueType.Correct, TTValueType.Incorrect))
        Next
        q.ScoringInfo.Correct = 10
        q.ScoringInfo.Incorrect = -5
        q.AllOrNothingScoring = allOrNothing
        Dim r = Scored(q, keys)
        Assert.Equal(state, r.State)
        Assert.Equal(points, r.Points)
    End Sub

    <Fact>
    Public Sub MultipleResponseKeepsTheLastKeysUpToTheLimit()
        ' Device "077" must reach the same responder as "77". The expected "32" means "13" plus
        ' the new "2" becomes "132", the unknown "x" is dropped, and only the last two keys are
        ' kept.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.MultiResponse), MultiChoiceQuestion)
        q.ResponseLimit = 2
        For i = 1 To 4
            q.AddAnswer("A" & i, TTValueType.NoValue)
        Next
        q.AddResponse("77", "13", T0)
        Assert.Equal("32", q.AddResponse("077", "2x", T0).Response)
    End Sub

    <Fact>
    Public Sub MultipleChoiceMaxPointsTakesTheBestKeysUpToTheLimit()
        ' The expected 140 matches the two largest answer values: 100 for A1, which is what a
        ' correct answer earns elsewhere in these tests, plus A2's explicit 40. All-or-nothing
        ' scoring lowers the maximum to 100. The session's CalculatedPoints follows that single
        ' question.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.MultiResponse), MultiChoiceQuestion)
        q.ResponseLimit = 2
        q.AddAnswer("A1", TTValueType.Correct)
        q.AddAnswer("A2", TTValueType.Incorrect, 40)
        q.AddAnswer("A3", TTValueType.Correct, 25)
        q.AddAnswer("A4", TTValueType.Incorrect)
        Assert.Equal(140.0, q.MaxPoints)
        q.AllOrNothingScoring = True
        Assert.Equal(100.0, q.MaxPoints)
        Assert.Equal(100.0, s.CalculatedPoints)
    End Sub

    <Theory>
    <InlineData(NumericResponseValueType.RangeOnly, "5", TTValueType.Correct, 10.0)>
    <InlineData(NumericResponseValueType.RangeOnly, "5.5", TTValueType.Incorrect, -1.0)>
    <InlineData(NumericResponseValueType.CorrectOnly, "3.0", TTValueType.Correct, 10.0)>
    <InlineData(NumericResponseValueType.CorrectOnly, "4", TTValueType.Incorrect, -1.0)>
    <InlineData(NumericResponseValueType.CorrectAndRange, "1", TTValueType.Correct, 10.0)>
    Public Sub NumericResponsesScoreByValueOrRange(kind As NumericResponseValueType, answer As String, state As TTValueType, points As Double)
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.Numeric), NumericResponseQuestion)
        q.ScoringInfo.KeywordValueType = TTValueType.Correct
        q.ScoringInfo.Correct = 10
        q.ScoringInfo.Incorrect = -1
        q.SetAnswers(If(kind = NumericResponseValueType.CorrectOnly, {"3"}, If(kind = NumericResponseValueType.RangeOnly, {"1", "5"}, {"3", "1", "5"})))
        Assert.Equal(kind, q.NumericValueType)
        Dim r = Scored(q, answer)
        Assert.Equal(state, r.State)
        Assert.Equal(points, r.Points)
        Assert.Equal(10.0, q.MaxPoints)
    End Sub

    <Fact>
    Public Sub SpeedScoringScalesByTimeLeft()
        ' The answer comes at 5 s of a 20 s window, so 15 s are left. The expected 75 is 100 ×
        ' 15/20.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.AddAnswer("Yes", TTValueType.Correct)
        q.AddAnswer("No", TTValueType.Incorrect)
        q.ScoringInfo.SpeedScoring = True
        Assert.Equal(75.0, Scored(q, "1", 5).Points)
    End Sub

    <Fact>
    Public Sub WagerFollowsALateWagerAndACorrectedKey()
        ' Q1 is answered correctly and earns 100. On q2, the wrong answer "2" scores 0 while the
        ' wager holds nothing for "77". A wager of 0.25 and a rescore give -25, a quarter of that
        ' 100 lost. Swapping which answer is correct and scoring again gives 125, which is 100
        ' plus the 25 won. The wager is read again on each Score call.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q1 = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        Dim q2 = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        For Each q In {q1, q2}
            q.AddAnswer("Yes", TTValueType.Correct)
            q.AddAnswer("No", TTValueType.Incorrect)
        Next
        Assert.Equal(100.0, Scored(q1, "1").Points)
        Dim w As New OriginalWager(q2)
        q2.SetWager(w)
        Assert.Equal(0.0, Scored(q2, "2").Points)
        w("77") = 0.25
        q2.Score()
        Assert.Equal(-25.0, q2.Responses("77").Points)
        q2.Answers(0).ValueType = TTValueType.Incorrect
        q2.Answers(1).ValueType = TTValueType.Correct
        q2.Score()
        Assert.Equal(125.0, q2.Responses("77").Points)
    End Sub

    <Fact>
    Public Sub ShortAnswerMatchesWholeKeywordIgnoringCase()
        ' " PARIS " still counts as Correct, so surrounding spaces and letter case are ignored. A
        ' second answer from "77" replaces the first. "a Paris" is Incorrect because the keyword
        ' has to be the whole answer, not part of it.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.ShortAnswer), ShortAnswerQuestion)
        q.ScoringInfo.KeywordValueType = TTValueType.Correct
        q.AddKeyword("Paris")
        Assert.Equal(TTValueType.Correct, Scored(q, " PARIS ").State)
        q.AddResponse("77", "a Paris", T0)
        q.Score()
        Assert.Equal(TTValueType.Incorrect, q.Responses("77").State)
    End Sub

    <Fact>
    Public Sub HotSpotGroupWithItsOwnValueAwardsIt()
        ' The point (20, 30) falls inside the rectangle whether its last two numbers are a size or
        ' a corner. The group's Value of 40 sets both the question's maximum and the points
        ' awarded.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.HotSpot), HotSpotQuestion)
        Dim area As New HotSpotGroup With {.Value = 40}
        area.Shapes.Add(New HotSpotRectangle(10, 10, 50, 50))
        q.Areas.Add(area)
        q.StartTime = T0 : q.EndTime = T0.AddSeconds(20)
        q.AddPointResponse("77", 20, 30, T0.AddSeconds(5))
        q.Score()
        Assert.Equal(40.0, q.MaxPoints)
        Assert.Equal(40.0, q.Responses("77").Points)
    End Sub

    <Fact>
    Public Sub VersionedResponseScoresAgainstTheBaseAnswer()
        ' Only A4 is correct. The mapping {3,2,1,0} reverses the answer order for version "1", so
        ' the versioned key "1" is stored on the base question as "4" and scored Correct.
        ' ConvertResponseForVersion maps it back the other way.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        For i = 1 To 4
            q.AddAnswer("A" & i, If(i = 4, TTValueType.Correct, TTValueType.Incorrect))
        Next
        Dim vq = DirectCast(s.AddVersion("1").AddQuestion(q), TTVersionedMultiChoiceQuestion)
        vq.MapAnswers({3, 2, 1, 0})
        vq.AddResponse("77", "1", T0)
        q.Score()
        Assert.Equal("4", q.Responses("77").Response)
        Assert.Equal(TTValueType.Correct, q.Responses("77").State)
        Assert.Equal("1", vq.ConvertResponseForVersion("4"))
    End Sub

    <Fact>
    Public Sub VersionedResultsCountOnlyTheParticipantsWhoAnswered()
        ' All three responders are assigned to version v, but only "11" answers. The results
        ' therefore count 3 participants and 1 responder.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        For i = 1 To 4
            q.AddAnswer("A" & i, TTValueType.NoValue)
        Next
        Dim v = s.AddVersion("1")
        Dim vq = DirectCast(v.AddQuestion(q), TTVersionedMultiChoiceQuestion)
        For Each id In {"11", "22", "33"}
            q.AddResponder(id).SetVersion(v)
        Next
        vq.AddResponse("11", "2", T0)
        Dim r = vq.GetResults()
        Assert.Equal(3, r.Participants)
        Assert.Equal(1, r.Responders)
    End Sub

End Class
