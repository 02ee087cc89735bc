Imports PPTAddin
Imports PP = Microsoft.Office.Interop.PowerPoint

''' <summary>The ribbon's insert menus: each kind of slide and each object placed on a polling slide.</summary>
<Collection("addin")>
Public Class InsertTests
    ''' <summary>
    ''' Shared add-in fixture of the "addin" collection; every test drives the host through it and
    ''' runs each PowerPoint call on the host's UI thread through OnUI or BeginOnUI.
    ''' </summary>
    Private ReadOnly fx As AddinFixture

    Public Sub New(fixture As AddinFixture)
        fx = fixture
        ' Each test waits until the add-in has found the main program's server, then ends any show
        ' left running by an earlier test so that ribbon clicks act on the editing window.
        Assert.True(fx.WaitFor(Function() ControlModule.ServerFound), "ServerFound")
        fx.EndShows()
    End Sub

    ''' <summary>
    ''' Each row gives a ribbon control, the display type the new slide must load back as, and one
    ''' shape it must hold; several controls share a display type, e.g. Likert and Analogy both load
    ''' as MultiChoiceSlide.
    ''' </summary>
    <Theory>
    <InlineData("MultipleChoice", "MultiChoiceSlide", "TPChart")>
    <InlineData("ShortAnswer", "ShortAnswerSlide", "TPResults")>
    <InlineData("WordCloud", "WordCloudSlideV2", "TPChart")>
    <InlineData("NumericResponse", "NumericSlide", "TPResults")>
    <InlineData("TrueFalse", "TrueFalse", "TPAnswers")>
    <InlineData("Essay", "EssaySlide", "TPQuestion")>
    <InlineData("DemographicAssignment", "GroupAssignmentSlide", "TPAnswers")>
    <InlineData("TeamAssignment", "GroupAssignmentSlide", "TPAnswers")>
    <InlineData("PriorityRanking", "PriorityRankingSlide", "TPAnswers")>
    <InlineData("Likert", "MultiChoiceSlide", "TPAnswers")>
    <InlineData("Wager", "WagerSlide", "TPAnswers")>
    <InlineData("Analogy", "MultiChoiceSlide", "TPAnswers")>
    Public Sub RibbonInsertsAPollingSlideOfItsKind(control As String, displayType As String, shape As String)
        ' Click returns the slide shown in the active window once the click has run, which is the
        ' slide the click inserted.
        Dim s = Click(fx, control)
        ' LoadSlide rebuilds the add-in's view from the PowerPoint slide, so the checks below read
        ' what was stored on the slide rather than what the click held in memory.
        Dim tp = fx.OnUI(Function() TPSlides.LoadSlide(s, True))
        Assert.Equal(displayType, tp.DisplaySlideType.ToString())
        Assert.True(tp.IsPollingSlide)
        Assert.Contains(shape, ShapeNames(fx, s))
        ' The TPPolling shape has to exist because the timeline count below filters effects by
        ' that name; without it the count would be zero.
        Assert.Contains("TPPolling", ShapeNames(fx, s))
        ' Polling opens when the slide's TPPolling marker appears and closes on its exit.
        Assert.Equal(2, fx.OnUI(Function() s.TimeLine.MainSequence.Cast(Of Microsoft.Office.Interop.PowerPoint.Effect)().Count(Function(e) e.Shape.Name = "TPPolling")))
    End Sub

    ''' <summary>
    ''' A blank 300 by 200 PNG in the temp folder is enough to be read as a picture; each run
    ''' overwrites the same file.
    ''' </summary>
    <Fact>
    Public Sub HotSpotSlide_HoldsThePictureAndItsResultLayer()
        Dim png = Path.Combine(Path.GetTempPath(), "hotspot024.png")
        Using b As New Drawing.Bitmap(300, 200)
            b.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        ' InsertHotSpot is called directly with the file path, so no file dialog has to be worked.
        Dim tp = fx.OnUI(Function() TPSlides.InsertHotSpot(True, png))
        Assert.Equal(ITPSlide.TPSlideType.HotSpot, tp.SlideType)
        ' The result layer is looked up as a group item of the hotspot shape, so the hotspot shape
        ' must be a group.
        Dim hotspot = fx.OnUI(Function() Common.GetShape(tp.PowerPointSlide, "TWHotSpotShape"))
        Assert.NotNull(hotspot)
        Assert.NotNull(fx.OnUI(Function() Common.GetGroupShape(hotspot, "TWHotSpotResultShape")))
    End Sub

    <Fact>
    Public Sub HotSpotSlide_AFileThatIsNoPictureIsRefusedWithAMessage()
        Dim bad = Path.Combine(Path.GetTempPath(), "hotspot024.txt")
        File.WriteAllText(bad, "no picture")
        Dim before = fx.OnUI(Function() fx.App.ActivePresentation.Slides.Count)
        ' The insert runs through BeginOnUI because the refusal message is modal and holds the
        ' call until it is closed; the test closes the first modal form it finds and then allows
        ' the insert 20000 ms to return.
        Dim done = fx.BeginOnUI(Sub() TPSlides.InsertHotSpot(True, bad))
        Assert.True(fx.WaitFor(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Modal)), "message shown")
        fx.OnUI(Sub() Application.OpenForms.Cast(Of Form)().First(Function(f) f.Modal).Close())
        Assert.True(done.AsyncWaitHandle.WaitOne(20000), "insert ended")
        ' Comparing with the count taken before the insert shows that a refused file adds no
        ' slide.
        Assert.Equal(before, fx.OnUI(Function() fx.App.ActivePresentation.Slides.Count))
    End Sub

    ''' <summary>
    ''' Two text answers and three pictures at x = 100, 300 and 500 go onto a fresh slide; after
    ''' conversion both the answer box and the question must hold three answers, one per picture,
    ''' not the two text lines.
    ''' </summary>
    <Fact>
    Public Sub PictureSlide_KeepsAnAnswerForEachPicture()
        NewPresentation(fx)
        Dim s = Click(fx, "MultipleChoice")
        Dim png = Path.Combine(Path.GetTempPath(), "picture024.png")
        Using b As New Drawing.Bitmap(60, 40)
            b.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        fx.OnUI(Sub()
                    s.Shapes("TPAnswers").TextFrame.TextRange.Text = "Red" & vbCr & "Blue"
                    For Each x In {100, 300, 500}
                        s.Shapes.AddPicture(png, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, x, 300)
                    Next
                End Sub)
        Click(fx, "ConvertToPicture")
        Dim tp = fx.OnUI(Function() CType(TPSlides.LoadSlide(s, True), TPPollingSlide))
        ' ForceUpdateQuestionObject refreshes the Question from the slide's shapes, so AnswerCount
        ' reflects the converted answer box.
        fx.OnUI(Sub() tp.ForceUpdateQuestionObject())
        Assert.Equal(3, fx.OnUI(Function() s.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs().Count))
        Assert.Equal(3, CType(tp.Question, Lorvonia.TTSessionLibrary.MultiChoiceQuestion).AnswerCount)
    End Sub

    <Fact>
    Public Sub PictureSlide_WithNoPictureToNumberLeavesTheSlideAsItIs()
        NewPresentation(fx)
        Dim s = Click(fx, "MultipleChoice")
        ' Nothing selected, then only the chart (which may not become a choice) selected.
        fx.OnUI(Sub() fx.App.ActiveWindow.Selection.Unselect())
        ' Conversion is tried twice, first with nothing selected and then with only the chart
        ' selected. Both attempts must leave the slide unmarked: PowerPoint returns an empty
        ' string for a tag that was never set, and the answer box must stay visible.
        fx.OnUI(Sub() TPSlides.ConvertToPictureSlide())
        fx.OnUI(Sub() s.Shapes.Range("TPChart").Select())
        fx.OnUI(Sub() TPSlides.ConvertToPictureSlide())
        Assert.Equal("", fx.OnUI(Function() s.Tags("IsPictureSlide")))
        Assert.Equal(Microsoft.Office.Core.MsoTriState.msoTrue, fx.OnUI(Function() s.Shapes("TPAnswers").Visible))
    End Sub

    ''' <summary>
    ''' Each row gives an object-menu control and the shape it adds; Square and Clock both add
    ''' TPCountdown, and Mean adds TPStat_0.
    ''' </summary>
    <Theory>
    <InlineData("Square", "TPCountdown")>
    <InlineData("Clock", "TPCountdown")>
    <InlineData("Bevel", "TPPrompt")>
    <InlineData("ResponseCounter", "TPResponseCounter")>
    <InlineData("Mean", "TPStat_0")>
    Public Sub ObjectsMenuAddsTheObjectToThePollingSlide(control As String, shape As String)
        ' A new MultipleChoice slide is inserted first, since the objects menu places its object
        ' on the slide being edited.
        Click(fx, "MultipleChoice")
        Dim s = Click(fx, control)
        Assert.Contains(shape, ShapeNames(fx, s))
        ' The object is part of the slide the next time it is read.
        Dim tp = fx.OnUI(Function() CType(TPSlides.LoadSlide(s, True), TPPollingSlide))
        ' A non-empty Type tag shows that the shape was stored as an add-in object, not only
        ' drawn.
        Assert.True(fx.OnUI(Function() tp.PowerPointSlide.Shapes(shape).Tags("Type") <> ""))
    End Sub

    <Fact>
    Public Sub ChartMenuReplacesTheChart_AndGridMenuSetsTheQuestionsGrid()
        Dim s = Click(fx, "MultipleChoice")
        Click(fx, "Pie")
        ' The chart's kind is kept in the chart shape's Type tag as the enum's number written as
        ' text, and LoadSlide must read the same kind back.
        Assert.Equal(CStr(CInt(ITPChart.TpChartType.PIE)), fx.OnUI(Function() s.Shapes("TPChart").Tags("Type")))
        Assert.Equal(ITPChart.TpChartType.PIE, fx.OnUI(Function() TPSlides.LoadSlide(s, True).ChartType))
        ' The grid control changes the question's ResponseGrid, which is checked through a fresh
        ' load of the slide.
        Click(fx, "Nonresponse")
        Assert.Equal(Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid.NONRESPONSE, fx.OnUI(Function() CType(TPSlides.LoadSlide(s, True), TPPollingSlide).Question.ResponseGrid))
    End Sub

    <Theory>
    <InlineData("PartLeaderBoard", "ParticipantLeaderboardSlide")>
    <InlineData("TeamLeaderBoard", "TeamLeaderboardSlide")>
    <InlineData("TeamMVPBoard", "TeamMVPSlide")>
    <InlineData("FastestResponders", "FastestResponderSlide")>
    Public Sub CompeteMenuInsertsALeaderboardWithItsTable(control As String, slideType As String)
        ' Each row gives a competition-menu control and the slide type it must load as.
        Dim s = Click(fx, control)
        Dim tp = fx.OnUI(Function() TPSlides.LoadSlide(s, True))
        Assert.Equal(slideType, tp.SlideType.ToString())
        Assert.True(tp.IsLeaderBoardSlide)
        Assert.Contains("TPLeaderBoardTitle", ShapeNames(fx, s))
        ' A header row and one row per score the settings ask for (5).
        Assert.Equal(6, fx.OnUI(Function() s.Shapes("TPLeaderBoardTable").Table.Rows.Count))
    End Sub

    ''' <summary>Slides of an older version's presentation, each with a question box and the given tags, converted as
    ''' opening the presentation does.</summary>
    Private Function Converted(ByVal ParamArray slideTags As String()()) As PP.Slide()
        ' Slides are appended at Count + 1 so that slide i carries the i-th tag array. Each array
        ' is read as name, value pairs, and a trailing odd entry is skipped by the Step 2 loop.
        ' Conversion runs once, after every slide exists, so it sees all of them together.
        NewPresentation(fx)
        Return fx.OnUI(Function()
                           Dim pres = fx.App.ActivePresentation
                           For Each tags In slideTags
                               Dim sl = pres.Slides.Add(pres.Slides.Count + 1, CType(12, PP.PpSlideLayout))
                               sl.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 10, 10, 400, 50).Name = "TPQuestion"
                               sl.Tags.Add("SlideGUID", Guid.NewGuid().ToString())
                               For i = 0 To tags.Length - 2 Step 2
                                   sl.Tags.Add(tags(i), tags(i + 1))
                               Next
                           Next
                           TPSlides.ConvertLegacyPresentation(pres)
                           Return pres.Slides.Cast(Of PP.Slide)().ToArray()
                       End Function)
    End Function

    <Fact>
    Public Sub OldNumericSlide_KeepsItsValueType()
        ' A numeric slide of type F whose Values tag is "Incorrect" must come out with the
        ' Incorrect keyword value type.
        Dim s = Converted({"SlideType", "F", "NumericResponse", "True", "Values", "Incorrect"})
        Dim q = fx.OnUI(Function() CType(TPSlides.LoadSlide(s(0), True), TPPollingSlide).Question)
        Assert.Equal(Lorvonia.TTSessionLibrary.TTValueType.Incorrect, q.ScoringInfo.KeywordValueType)
    End Sub

    <Fact>
    Public Sub OldZeroBasedSlideWithoutAnswerBox_IsConverted()
        ' A zero-based question slide that has no answer box must still convert, with numeric
        ' bullets starting at zero.
        Dim s = Converted({"SlideType", "Q", "Zerobased", "True"})
        Dim q = fx.OnUI(Function() CType(CType(TPSlides.LoadSlide(s(0), True), TPPollingSlide).Question, Lorvonia.TTSessionLibrary.MultiChoiceQuestion))
        Assert.Equal(Lorvonia.TTSessionLibrary.TTBulletStyle.NUMERIC_ZERO, q.BulletStyle)
    End Sub

    <Fact>
    Public Sub OldRankingSlides_EachRankingHoldsTheItemsOfItsQuestions()
        ' The two question slides each hold "Apples" but under different RankIDs, a and b, and the
        ' R slide belongs to b. Its ranking data must therefore list "Apples" once, taken only
        ' from b's question and not also from a's.
        Dim a = Guid.NewGuid().ToString(), b = Guid.NewGuid().ToString()
        Dim s = Converted({"SlideType", "Q", "RankID", a, "RANKITEMTEXT", "Apples", "AXISLETTER", "1"},
                          {"SlideType", "Q", "RankID", b, "RANKITEMTEXT", "Apples", "AXISLETTER", "1"},
                          {"SlideType", "R", "RankID", b, "XTITLE", "Taste", "BUBBLESIZEVISIBLE", "True", "BUBBLENAMEVISIBLE", "True"})
        ' The third slide's RankingData tag, written by the conversion, is parsed back with
        ' TTRankingData.LoadText.
        Dim data = (New Lorvonia.TTSessionLibrary.TTRankingData).LoadText(fx.OnUI(Function() s(2).Tags("RankingData")))
        Assert.Equal({"Apples"}, data.Items.Select(Function(i) i.Name).ToArray())
    End Sub
End Class
