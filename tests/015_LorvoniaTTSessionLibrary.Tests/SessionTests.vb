Imports System.Xml
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTSessionLibrary.TTEvents

''' <summary>The session library's jobs, driven the way the program and add-ins call them.</summary>
Public Class SessionTests

    ''' <summary>
    ''' Every time in this class is an offset from this fixed start.
    ''' </summary>
    Private Shared ReadOnly T0 As New Date(2024, 3, 1, 9, 0, 0)

    ''' <summary>
    ''' A limit of 1 chooses a single-response question; any other limit chooses a multi-response
    ''' one. The bit mask works as in the scoring tests: 1 marks A1, 2 marks A2, 4 marks A3. Each
    ''' question gets a 30-second window from T0.
    ''' </summary>
    Private Shared Function McQuestion(s As TTSession, correct As Integer, Optional limit As Integer = 1) As MultiChoiceQuestion
        Dim q = DirectCast(s.AddQuestion(If(limit = 1, TTQuestionType.SingleResponse, TTQuestionType.MultiResponse)), MultiChoiceQuestion)
        q.Text = "Pick"
        q.ResponseLimit = limit
        For i = 1 To 4
            q.AddAnswer("A" & i, If((correct And (1 << (i - 1))) <> 0, TTValueType.Correct, TTValueType.Incorrect))
        Next
        q.StartTime = T0
        q.EndTime = T0.AddSeconds(30)
        Return q
    End Function

    ''' <summary>
    ''' The saved stream is rewound before Load reads it. Load has to return True, so every test
    ''' that uses this helper also fails on a load error.
    ''' </summary>
    Private Shared Function Reload(s As TTSession) As TTSession
        Dim ms = s.Save()
        ms.Position = 0
        Dim back As New TTSession(TTSessionType.Unknown)
        Assert.True(back.Load(ms))
        Return back
    End Function

    ''' <summary>
    ''' Each entry is "ID:First:Last:Device". An empty last field passes "" to AssignDeviceID, which
    ''' leaves that participant without a device.
    ''' </summary>
    Private Shared Function NamedList(ParamArray people As String()) As TTParticipantList
        Dim pl As New TTParticipantList With {.Name = "Class"}
        pl.AddHeader(TTParticipantList.FIRST_NAME)
        pl.AddHeader(TTParticipantList.LAST_NAME)
        For Each p In people
            Dim f = p.Split(":"c)
            Dim part = pl.AddParticipant()
            part.ID = f(0)
            part.FirstName = f(1)
            part.LastName = f(2)
            part.AssignDeviceID(f(3))
        Next
        Return pl
    End Function

    <Fact>
    Public Sub SessionSavesAndLoadsItsXml()
        ' One question of each of eight types is given a response, and the responses are scored
        ' before the save. The asserts after the reload check the responses, states, times,
        ' totals, events, feedback and attendance against what was saved.
        Dim s As New TTSession(TTSessionType.DraleZa)
        s.ApplyParticipantList(NamedList("P1:Ann:Lee:1A2B3C", "P2:Bob:Ray:4D5E6F"))
        Dim mc = McQuestion(s, 2)
        Dim multi = McQuestion(s, 1 Or 4, 2)
        Dim sa = DirectCast(s.AddQuestion(TTQuestionType.ShortAnswer), ShortAnswerQuestion)
        sa.ScoringInfo.KeywordValueType = TTValueType.Correct
        sa.AddKeyword("paris")
        Dim num = DirectCast(s.AddQuestion(TTQuestionType.Numeric), NumericResponseQuestion)
        num.ScoringInfo.KeywordValueType = TTValueType.Correct
        num.MinimumValue = 1 : num.MaximumValue = 5 : num.NumericValueType = NumericResponseValueType.RangeOnly
        Dim es = s.AddQuestion(TTQuestionType.Essay)
        s.AddQuestion(TTQuestionType.PriorityRanking)
        Dim mt = DirectCast(s.AddQuestion(TTQuestionType.Matching), MatchingQuestion)
        mt.ResponseLimit = 2
        Dim m1 = mt.AddAnswer("Red", TTValueType.NoValue), m2 = mt.AddAnswer("Blue", TTValueType.NoValue)
        mt.SetMatch(0, "Sky", "", m2) : mt.SetMatch(1, "Rose", "", m1)
        Dim hs = DirectCast(s.AddQuestion(TTQuestionType.HotSpot), HotSpotQuestion)
        Dim area As New HotSpotGroup With {.Name = "Target"}
        area.Shapes.Add(New HotSpotRectangle(10, 10, 50, 50))
        hs.Areas.Add(area)
        For Each q In s.Questions
            q.StartTime = T0 : q.EndTime = T0.AddSeconds(30)
        Next
        mc.AddResponse("1A2B3C", "2", T0.AddSeconds(3))
        mc.AddResponse("4D5E6F", "3", T0.AddSeconds(4))
        multi.AddResponse("1A2B3C", "13", T0.AddSeconds(5))
        sa.AddResponse("1A2B3C", "Paris", T0.AddSeconds(6))
        num.AddResponse("4D5E6F", "4", T0.AddSeconds(7))
        es.AddResponse("4D5E6F", "Long text", T0.AddSeconds(8))
        mt.AddResponse("1A2B3C", "21", T0.AddSeconds(9))
        hs.AddPointResponse("4D5E6F", 20, 30, T0.AddSeconds(10))
        ' Scoring runs before the save so the states and totals written out can be compared after
        ' the reload.
        For Each q In s.Questions : q.Score() : Next
        s.AddEvent(New JoinedSessionEvent("1A2B3C", "IOS", "2.0", "17"))
        s.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, "Too fast", "4D5E6F"))
        Dim poll = s.AddAttendance()
        poll("1A2B3C") = True
        ' ClosePolling has to succeed here. Only "1A2B3C" is marked present, so after the reload
        ' "4D5E6F" reads False.
        Assert.True(poll.ClosePolling())

        Dim back = Reload(s)

        Assert.Equal(s.SessionID, back.SessionID)
        Assert.Equal({TTQuestionType.SingleResponse, TTQuestionType.MultiResponse, TTQuestionType.ShortAnswer, TTQuestionType.Numeric,
                      TTQuestionType.Essay, TTQuestionType.PriorityRanking, TTQuestionType.Matching, TTQuestionType.HotSpot},
                     back.Questions.Select(Function(q) q.TPQuestionType).ToArray())
        Assert.Equal("Class", back.ParticipantList.Name)
        Dim ann = back.ParticipantList.FindParticipantByID("P1")
        Assert.Equal("Ann", ann.FirstName)
        Assert.Equal("1A2B3C", ann.AssignedDeviceID)
        Assert.Equal("2", back.Question(0).Responses("1A2B3C").Response)
        Assert.Equal(TTValueType.Correct, back.Question(0).Responses("1A2B3C").State)
        Assert.Equal(TTValueType.Incorrect, back.Question(0).Responses("4D5E6F").State)
        Assert.Equal("13", back.Question(1).Responses("1A2B3C").Response)
        Assert.Equal(TTValueType.Correct, back.Question(2).Responses("1A2B3C").State)
        Assert.Equal(TTValueType.Correct, back.Question(3).Responses("4D5E6F").State)
        Assert.Equal("Long text", back.Question(4).Responses("4D5E6F").Response)
        Assert.Equal(TTValueType.Correct, back.Question(6).Responses("1A2B3C").State)
        Assert.Equal(TTValueType.Correct, back.Question(7).Responses("4D5E6F").State)
        Assert.Equal(T0.AddSeconds(7), back.Question(3).Responses("4D5E6F").Time)
        ' Ann's 600 is her total over her scored answers: the single choice, the multi choice, the
        ' short answer and the "21" matching, in which Sky pairs with Blue and Rose with Red. The
        ' reload has to keep it.
        Assert.Equal(600.0, ann.TotalPoints)
        Assert.Equal(2, back.ResponderCount)
        Assert.Equal(s.TTSessionEvents.Count, back.TTSessionEvents.Count)
        ' The session's events must come back in the same number. Among them the participant
        ' events hold just the join, which keeps its device.
        Dim joined = Assert.IsType(Of JoinedSessionEvent)(Assert.Single(back.TTParticipantEvents))
        Assert.Equal("1A2B3C", joined.DeviceID)
        Dim msg = Assert.Single(back.UserFeedBack)
        Assert.Equal("Too fast", msg.Text)
        Assert.Equal("4D5E6F", msg.SourceDeviceID)
        Dim backPoll = Assert.Single(back.AttendanceList())
        Assert.Equal(poll.Name, backPoll.Name)
        Assert.True(backPoll("1A2B3C"))
        Assert.False(backPoll("4D5E6F"))
    End Sub

    <Fact>
    Public Sub MorningAndAfternoonTimesReloadWhereTheCultureHasNoAmPm()
        ' The culture has empty AM and PM designators, so a 12-hour time written without one could
        ' not tell 9:00 from 15:00. Both feedback times must still come back exact. The user's
        ' culture is put back in Finally so later tests are not affected.
        Dim user = Threading.Thread.CurrentThread.CurrentCulture
        Dim noAmPm = DirectCast(Globalization.CultureInfo.InvariantCulture.Clone(), Globalization.CultureInfo)
        noAmPm.DateTimeFormat.AMDesignator = "" : noAmPm.DateTimeFormat.PMDesignator = ""
        Threading.Thread.CurrentThread.CurrentCulture = noAmPm
        Try
            Dim s As New TTSession(TTSessionType.DraleZa)
            For Each t In {T0, T0.AddHours(6)}
                s.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, "Too fast", "4D5E6F") With {.TimeStamp = t})
            Next
            Assert.Equal({T0, T0.AddHours(6)}, Reload(s).UserFeedBack.Select(Function(m) m.TimeStamp).ToArray())
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = user
        End Try
    End Sub

    <Fact>
    Public Sub QuestionListSavesAndLoads()
        Dim s As New TTSession(TTSessionType.QuestionList) With {.Description = "Unit 3"}
        Dim mc = McQuestion(s, 4)
        mc.AllOrNothingScoring = True
        mc.TextRationale = "Because" : mc.HTMLRationale = "<p>Because</p>"
        s.AddTag("chem")
        s.AddQuestion(TTQuestionType.Essay).Text = "Explain"
        Dim g = s.AddGroup()
        g.Name = "Part A"
        mc.Group = g
        Dim story As New TTNarrative(s) With {.title = "Story", .html = "<p>Once</p>"}
        s.AddNarrative(story)
        mc.NarrativeGUID = story.GUID
        mc.AddResponse("11", "3", T0)
        ' As the add-in reads it: the byte count is the stream's position.
        Dim ms = s.SaveQuestionList()
        ' A Visual Basic array bound is the upper index, so Position - 1 gives an array exactly
        ' Position bytes long. This depends on SaveQuestionList leaving the stream at its end.
        Dim bytes = New Byte(CInt(ms.Position - 1)) {}
        ms.Position = 0
        ms.Read(bytes, 0, bytes.Length)

        Dim back As New TTSession(TTSessionType.QuestionList)
        ' After the load, the session must not be marked dirty. The group must be one shared
        ' object, the same one the question points at, not a copy.
        Assert.True(back.LoadQuestionList(New MemoryStream(bytes), Nothing, True))

        Assert.Equal(s.SessionID, back.SessionID)
        Assert.Equal("Unit 3", back.Description)
        Assert.Equal({"chem"}, back.Tags.ToArray())
        Assert.Equal(2, back.QuestionCount)
        Dim q = DirectCast(back.Question(0), MultiChoiceQuestion)
        Assert.Equal("Pick", q.Text)
        Assert.Equal(mc.GUID, q.GUID)
        Assert.True(q.AllOrNothingScoring)
        Assert.Equal("Because", q.TextRationale)
        Assert.Equal("<p>Because</p>", q.HTMLRationale)
        Assert.Equal({"A1", "A2", "A3", "A4"}, q.Answers.Select(Function(a) a.Text).ToArray())
        Assert.True(q.Answers(2).IsCorrect)
        Assert.Equal(0, q.ResponseCount)
        Assert.Equal("Explain", back.Question(1).Text)
        Assert.Equal("Part A", Assert.Single(back.Groups).Name)
        Assert.Same(back.Group(0), q.Group)
        Assert.Equal("<p>Once</p>", back.FindNarrative(q.NarrativeGUID).html)
        Assert.False(back.IsDirty)
        ' A session file holds no questionlist element at its top.
        Dim noList = Task.Run(Sub() back.LoadQuestionList(New MemoryStream(Text.Encoding.UTF8.GetBytes("<session><name>x</name></session>"))))
        Assert.True(Task.WhenAny(noList, Task.Delay(3000)).Result Is noList)
        Assert.True(noList.IsFaulted)
    End Sub

    <Fact>
    Public Sub GroupedQuestionCopiesIntoASessionWithoutItsGroup()
        ' ExactCopyQuestion has to create the group in the target session. It also links the copy
        ' to that group and counts the copy in it, even though the target starts with no groups.
        Dim s As New TTSession(TTSessionType.QuestionList)
        Dim mc = McQuestion(s, 1)
        Dim g = s.AddGroup()
        g.Name = "Part A"
        mc.Group = g
        Dim target As New TTSession(TTSessionType.QuestionList)

        Dim copy = target.ExactCopyQuestion(mc)

        Assert.Equal("Part A", Assert.Single(target.Groups).Name)
        Assert.Same(target.Group(0), copy.Group)
        Assert.Equal(1, target.Group(0).QuestionCount)
    End Sub

    <Fact>
    Public Sub RankingItemsReloadFromTheirText()
        ' SaveText and LoadText must round-trip the name and the second number given to the
        ' constructor.
        Dim items As New List(Of TTRankingItem) From {New TTRankingItem("Cost", 1, 2, 3)}
        Dim back = Assert.Single(TTRankingItem.LoadText(TTRankingItem.SaveText(items)))
        Assert.Equal("Cost", back.Name)
        Assert.Equal(2.0, back.Y)
    End Sub

    <Fact>
    Public Sub ContinuousRatingTagsSurviveReload()
        ' The tag's Description is set after AddTag, through FindTag. The reload must keep it
        ' along with the name and period.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim m = DirectCast(s.AddQuestion(TTQuestionType.M2M), M2MQuestion)
        m.AddTag("Intro", 12)
        m.FindTag("Intro").Description = "Opening"

        Dim tag = Assert.Single(DirectCast(Reload(s).Question(0), M2MQuestion).Tags)

        Assert.Equal("Intro", tag.Name)
        Assert.Equal(12, tag.Period)
        Assert.Equal("Opening", tag.Description)
    End Sub

    <Fact>
    Public Sub QuestionTextKeepsAnEmojiThroughReload()
        ' The emoji is a pair of UTF-16 code units, and both must survive the save and load.
        Dim s As New TTSession(TTSessionType.DraleZa)
        s.AddQuestion(TTQuestionType.Essay).Text = "Well done " & Char.ConvertFromUtf32(&H1F600)
        Assert.Equal("Well done " & Char.ConvertFromUtf32(&H1F600), Reload(s).Question(0).Text)
    End Sub

    <Fact>
    Public Sub NarrativeCleanUpKeepsTextWithAnUnclosedAngleBracket()
        ' A lone "<" that never closes must be kept as plain text, not dropped as a broken tag.
        Assert.Equal("<p>Score</p> x < y", HTMLUtilities.HtmlCleanUp("<p>Score</p> x < y", "", False, False))
    End Sub

    <Fact>
    Public Sub HotSpotWithoutAnImageLoadsNone()
        Dim s As New TTSession(TTSessionType.DraleZa)
        ' A hot spot question with no image saved returns Nothing rather than throwing.
        Assert.Null(DirectCast(s.AddQuestion(TTQuestionType.HotSpot), HotSpotQuestion).LoadHotSpotImage())
    End Sub

    <Fact>
    Public Sub HotSpotRectangleWithAnUnreadableEdgeStillLoads()
        ' Save().ToArray() takes the whole written buffer, whatever the stream's position. The
        ' rectangle's left edge is then made unreadable. Wait returns True only if Load ends
        ' within 3 seconds. The essay after the hot spot must still load, giving two questions.
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim area As New HotSpotGroup
        area.Shapes.Add(New HotSpotRectangle(10, 10, 50, 50))
        DirectCast(s.AddQuestion(TTQuestionType.HotSpot), HotSpotQuestion).Areas.Add(area)
        s.AddQuestion(TTQuestionType.Essay)
        Dim xml = Text.Encoding.UTF8.GetString(s.Save().ToArray()).Replace("left=""10""", "left=""x""")
        Dim back As New TTSession(TTSessionType.Unknown)
        Assert.True(Task.Run(Function() back.Load(New MemoryStream(Text.Encoding.UTF8.GetBytes(xml)))).Wait(3000))
        Assert.Equal(2, back.QuestionCount)
    End Sub

    <Fact>
    Public Sub HotSpotPageKeepsAnImageFolderWithAnApostrophe()
        ' The folder name has an apostrophe, and the page puts the image path inside single
        ' quotes. The test expects the apostrophe in the file URI to be written as &#39;. The
        ' folder is deleted before the assert, since the HTML has already been built.
        Dim s As New TTSession(TTSessionType.DraleZa) With {.WorkingDirectory = Path.Combine(Path.GetTempPath(), "O'Neil " & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar}
        Dim hs = DirectCast(s.AddQuestion(TTQuestionType.HotSpot), HotSpotQuestion)
        hs.SaveHotSpotImage(New Drawing.Bitmap(8, 8))
        Dim html = hs.GetPresentationHTML()
        Directory.Delete(s.WorkingDirectory, True)
        Assert.Contains("src='" & New Uri(Path.Combine(s.WorkingDirectory, hs.Image)).ToString().Replace("'", "&#39;") & "'", html)
    End Sub

    <Fact>
    Public Sub ParticipantListLoadsSavesAndAssignsDevices()
        ' Bob's device field is empty. The Team header is a team group with two choices.
        ' EMAIL_HEADER is added after Bob's email is set, and the reloaded list must still find
        ' him by email.
        Dim pl = NamedList("P1:Ann:Lee:AA11", "P2:Bob:Ray:")
        Dim team = pl.AddGroupHeader("Team", True)
        team.AddChoice("Red") : team.AddChoice("Blue")
        pl.FindParticipantByID("P1").Header("Team") = "Red"
        pl.FindParticipantByID("P2").Email = "bob@example.org"
        pl.AddHeader(TTParticipantList.EMAIL_HEADER)
        Dim sb As New Text.StringBuilder
        Using w = XmlWriter.Create(sb)
            pl.Save(w)
        End Using
        ' As the program opens a .tpl file.
        Dim back As New TTParticipantList
        ' Load is given the name of the list's root element. Participants are then looked up by
        ' device ID through Participants, and DisplayName comes out as "Last, First".
        back.Load(XmlReader.Create(New StringReader(sb.ToString())), "participantlist")

        Assert.Equal(pl.GUID, back.GUID)
        Assert.Equal("Class", back.Name)
        Assert.Equal(2, back.Count)
        Dim ann = back.Participants("AA11")
        Assert.Equal("P1", ann.ID)
        Assert.Equal("Lee, Ann", ann.DisplayName)
        Assert.Equal("Red", ann.Header("Team"))
        Assert.True(back.Header("Team").Team)
        Assert.Equal("bob@example.org", back.FindParticipantByEmail("bob@example.org").Email)

        ' Bob takes over Ann's device (leading zeros dropped); Ann then gets a new one.
        Dim bob = back.FindParticipantByID("P2")
        ' Once Bob takes AA11, Ann's device is cleared rather than shared. Unassigning a device
        ' removes it from the lookup but keeps the participant, so Count stays 2.
        Assert.True(bob.AssignDeviceID("00AA11"))
        Assert.Same(bob, back.Participants("AA11"))
        Assert.Equal("", ann.AssignedDeviceID)
        ann.AssignDeviceID("BB22")
        Assert.Same(ann, back.Participants("BB22"))
        Assert.True(bob.UnassignDeviceID())
        Assert.Null(back.Participants("AA11"))
        Assert.Equal(2, back.Count)
    End Sub

    <Fact>
    Public Sub ListedParticipantWithoutResponderHasNoCorrectAnswers()
        ' A listed participant with a device but no responses in any session reports 0 correct.
        Assert.Equal(0, NamedList("P1:Ann:Lee:AA11").FindParticipantByID("P1").TotalCorrect)
    End Sub

    <Fact>
    Public Sub RemovingAResponderFreesItsParticipantsDevice()
        ' The essay response comes from the listed device, so the session's participant for "9F3C"
        ' is the list's own P1 object. Removing the responder must also clear P1's device.
        Dim s As New TTSession(TTSessionType.TorleVia)
        s.ApplyParticipantList(NamedList("P1:Ann:Lee:9F3C"))
        s.AddQuestion(TTQuestionType.Essay).AddResponse("9F3C", "text", T0)
        Assert.Same(s.ParticipantList.FindParticipantByID("P1"), s.Participants("9F3C"))
        Assert.True(s.RemoveResponder("9F3C"))
        Assert.Null(s.Responder("9F3C"))
        Assert.Equal("", s.ParticipantList.FindParticipantByID("P1").AssignedDeviceID)
    End Sub

    ''' <summary>
    ''' Ann and Bob are on Red, Cid on Blue. Q1's correct answer is A1 and q2's is A2. At 100 per
    ''' correct answer, Ann earns 200 (both right), Bob 100 (q2 only) and Cid 100 (q1 only, with no
    ''' q2 answer).
    ''' </summary>
    Private Shared Function TeamSession() As TTSession
        Dim pl = NamedList("P1:Ann:Lee:A1", "P2:Bob:Ray:B2", "P3:Cid:Fox:C3")
        Dim team = pl.AddGroupHeader("Team", True)
        team.AddChoice("Red") : team.AddChoice("Blue")
        pl.FindParticipantByID("P1").Header("Team") = "Red"
        pl.FindParticipantByID("P2").Header("Team") = "Red"
        pl.FindParticipantByID("P3").Header("Team") = "Blue"
        Dim s As New TTSession(TTSessionType.DraleZa)
        s.ApplyParticipantList(pl)
        Dim q1 = McQuestion(s, 1), q2 = McQuestion(s, 2)
        q1.AddResponse("A1", "1", T0) : q2.AddResponse("A1", "2", T0)
        q1.AddResponse("B2", "2", T0) : q2.AddResponse("B2", "2", T0)
        q1.AddResponse("C3", "1", T0)
        q1.Score() : q2.Score()
        Return s
    End Function

    <Fact>
    Public Sub LeaderboardsRankParticipantsTeamsAndMvps()
        Dim s = TeamSession()
        ' The add-ins receive these as JSON.
        Dim board = TTResults.Load(s.GetParticipantLeaderboard(2, 0).Save())
        Assert.Equal({"Lee, Ann", "Fox, Cid"}, board.Results.Select(Function(r) r.Name).ToArray())
        Assert.Equal({200.0, 100.0}, board.Results.Select(Function(r) r.Count).ToArray())
        Assert.Equal({"10001", "10002"}, board.Results.Select(Function(r) r.Key).ToArray())
        Assert.Equal(3, board.Participants)

        Dim teams = TTResults.Load(s.GetTeamLeaderboard(5).Save())
        ' Red: q1 (100+0)/2 + q2 (100+100)/2 = 150; Blue: 100 + 0 (no q2 responders).
        Assert.Equal({"Red", "Blue"}, teams.Results.Select(Function(r) r.Name).ToArray())
        Assert.Equal({150.0, 100.0}, teams.Results.Select(Function(r) r.Count).ToArray())

        ' One participant is named per team: Ann for Red and Cid for Blue. SecondaryName carries
        ' the team's name.
        Dim mvp = TTResults.Load(s.GetTeamMVP(5, 0).Save())
        Assert.Equal({"Lee, Ann", "Fox, Cid"}, mvp.Results.Select(Function(r) r.Name).ToArray())
        Assert.Equal({"Red", "Blue"}, mvp.Results.Select(Function(r) r.SecondaryName).ToArray())
    End Sub

    <Fact>
    Public Sub FastestRespondersOfAnAnonymousGradedQuestion()
        ' Both answers are correct; B2's comes 3 s before A1's. After MakeAnonymous, both
        ' responders must still be returned as the fastest.
        Dim s As New TTSession(TTSessionType.DraleZa)
        s.ApplyParticipantList(NamedList("P1:Ann:Lee:A1", "P2:Bob:Ray:B2"))
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.ShortAnswer), ShortAnswerQuestion)
        q.ScoringInfo.KeywordValueType = TTValueType.Correct
        q.AddKeyword("Paris")
        q.AddResponse("A1", "Paris", T0.AddSeconds(5))
        q.AddResponse("B2", "Paris", T0.AddSeconds(2))
        q.Score()
        q.MakeAnonymous()
        Assert.Equal(2, q.GetFastestResponders().Count)
    End Sub

    <Fact>
    Public Sub SessionMetaDataKeepsGradeEntries()
        Dim s = TeamSession()
        ' Update copies the session into the grade entries, with 200 possible points from two
        ' questions at 100 each. The participation points add 5 to the total, giving 205. Ann's
        ' 200 becomes 205. Bob's override of 150 becomes 155. Cid's 100 plus his overridden 1
        ' participation point becomes 101. All of these must survive the save and load.
        Dim meta As New TTSessionMetaData
        meta.Update(s)
        meta.ParticipationPoints = 5
        meta.ParticipationThreshold = 0.5
        meta.UpdateableScores = 2
        meta.Tags.Add("week1")
        meta.GradeEntry("P2").SetPointOverride(150)
        meta.GradeEntry("P3").OverrideParticipationPoints(1)
        Dim ms = meta.Save()
        ms.Position = 0
        Dim back As New TTSessionMetaData
        Assert.True(back.LoadFile(ms))

        Assert.Equal(meta.RepositoryGUID, back.RepositoryGUID)
        Assert.Equal(3, back.GradeEntryCount)
        Assert.Equal(2, back.QuestionCount)
        Assert.Equal(200.0, back.Points)
        Assert.Equal(205.0, back.TotalPoints)
        Dim ann = back.GradeEntry("P1")
        Assert.Equal("A1", ann.AssignedDevice)
        Assert.Equal(200.0, ann.Score)
        Assert.Equal(205.0, ann.Total)
        Assert.Equal(155.0, back.GradeEntry("P2").Total)
        Assert.Equal(101.0, back.GradeEntry("P3").Total)
        Assert.Same(back.GradeEntry("P3"), back.FindGradeEntryByDeviceID("C3"))
        Assert.Equal(2, back.UpdateableScores)
        Assert.Equal({"week1"}, back.Tags.ToArray())
        Assert.False(back.IsDirty)
        ' A source field whose name is no element name: the write fails, and says so.
        meta.QuestionListSource("test id") = "7"
        Assert.ThrowsAny(Of ArgumentException)(Function() meta.Save())
        Lorvonia.TT.Utilities.PublicMethods.RestoreCultureInfo()
    End Sub

    <Fact>
    Public Sub GradeEntryWithoutDeviceKeepsItsParticipant()
        ' Dan has no device, but Update must still create a grade entry for him. It has to survive
        ' the reload with an empty device.
        Dim s As New TTSession(TTSessionType.DraleZa)
        s.ApplyParticipantList(NamedList("P1:Ann:Lee:A1", "P4:Dan:Kim:"))
        Dim meta As New TTSessionMetaData
        meta.Update(s)
        Assert.NotNull(meta.GradeEntry("P4"))
        Dim ms = meta.Save()
        ms.Position = 0
        Dim back As New TTSessionMetaData
        Assert.True(back.LoadFile(ms))

        Assert.Equal(2, back.GradeEntryCount)
        Assert.Equal("", back.GradeEntry("P4").AssignedDevice)
    End Sub

    <Fact>
    Public Sub VersionCodeWithLettersIsFoundWhenAddedAgainRenamedAndRemoved()
        Dim s As New TTSession(TTSessionType.QuestionList)
        ' Adding a code that already exists returns the existing version rather than a second one,
        ' so the count stays 1. Renames and lookups then work by the new code.
        Dim va = s.AddVersion("a")
        Assert.Same(va, s.AddVersion("a"))
        Assert.Equal(1, s.VersionCount)
        Assert.True(s.RenameVersion(va, "b"))
        Assert.Same(va, s.Version("b"))
        Assert.True(s.RemoveVersion(va))
    End Sub

    <Fact>
    Public Sub VersionsAreAddedRenamedAndRemoved()
        Dim s As New TTSession(TTSessionType.QuestionList)
        ' Version "1" holds q2 and then q1, with q2's answers reversed. Version "2" holds q1 only.
        ' Adding "1" again returns v1.
        Dim q1 = McQuestion(s, 1), q2 = McQuestion(s, 2)
        Dim v1 = s.AddVersion("1")
        v1.AddQuestion(q2) : v1.AddQuestion(q1)
        DirectCast(v1(0), TTVersionedMultiChoiceQuestion).MapAnswers({3, 2, 1, 0})
        Dim v2 = s.AddVersion("2")
        v2.AddQuestion(q1)
        Assert.Same(v1, s.AddVersion("1"))
        ' The rename dialog passes every code through a temporary name first.
        Assert.True(s.RenameVersion(s.Version(0), "$$0"))
        Assert.True(s.RenameVersion(s.Version(1), "$$1"))
        Assert.True(s.RenameVersion(s.Version(0), "2"))
        Assert.True(s.RenameVersion(s.Version(1), "1"))
        Assert.Same(v1, s.Version("2"))
        Assert.Same(v2, s.Version("1"))
        Assert.True(s.RemoveVersion(v2))
        Assert.Equal(1, s.VersionCount)
        Assert.Null(s.Version("1"))

        ' The saved question list must keep the remaining version's code. It must also keep the
        ' order of its questions and its reversed answer order.
        Dim ms = s.SaveQuestionList()
        ms.Position = 0
        Dim back As New TTSession(TTSessionType.QuestionList)
        back.LoadQuestionList(ms)
        Dim v = Assert.Single(back.Versions)
        Assert.Equal("2", v.Code)
        Assert.Equal({q2.GUID, q1.GUID}, v.Questions.Select(Function(vq) vq.Base.GUID).ToArray())
        Assert.Equal({"A4", "A3", "A2", "A1"}, DirectCast(v(0), TTVersionedMultiChoiceQuestion).Answers.Select(Function(x) x.Text).ToArray())
    End Sub

End Class
