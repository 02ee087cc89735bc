Imports PPTAddin
Imports Lorvonia.TTSessionLibrary
Imports PP = Microsoft.Office.Interop.PowerPoint
Imports TTMessage = Turning.TTNamedPipe.TTMessage

''' <summary>The ribbon's Tools menu, its Participants, Polling, Sessions and Preferences groups, the right-click demote,
''' the shortcut keys and moment-to-moment polling.</summary>
<Collection("addin")>
Public Class ToolsTests
    Private ReadOnly fx As AddinFixture

    Public Sub New(fixture As AddinFixture)
        fx = fixture
        Assert.True(fx.WaitFor(Function() ControlModule.ServerFound), "ServerFound")
    End Sub

    Private Function Current() As ITPSlide
        ' Loads the slide in the active window as the add-in sees it; a plain slide that isn't a
        ' polling slide gives Nothing.
        Return fx.OnUI(Function() TPSlides.LoadSlide(fx.App.ActiveWindow.View.Slide, True))
    End Function

    ''' <summary>Under Mono a form shown, hidden and then shown modally isn't closed by Close (the reset's progress
    ''' window, shared with other jobs, is closed so); the reset tests start from a new one.</summary>
    Private Sub FreshProgressWindow(ByVal fx As AddinFixture)
        fx.OnUI(Sub() CYVIRO.frmProgress.GetForm().Dispose())
    End Sub

    ''' <summary>
    ''' Waits until more than before messages of id have been sent and returns the newest one, so
    ''' before must be counted ahead of the action that sends it.
    ''' </summary>
    Private Function Sent(ByVal id As ClientMessages, ByVal before As Integer) As TTMessage
        Assert.True(fx.WaitFor(Function() fx.MessagesOf(id).Count > before), "message " & id.ToString())
        Return fx.MessagesOf(id).Last()
    End Function

#Region "Tools"
    <Fact>
    Public Sub ComparativeLinks_LinksTwoQuestionsOnANewChartSlide()
        ' Two question slides come first, so the chart slide the link makes is appended as the
        ' third.
        NewPresentation(fx)
        Click(fx, "MultipleChoice")
        Click(fx, "TrueFalse")
        ClickWithDialog(Of frmAddComparativeLink)(fx, "ComparativeLinks", Sub(f)
                                                                              ' Index 0 in both combo boxes picks the first entry
                                                                              ' of each.
                                                                              Member(Of ComboBox)(f, "cboPrimary").SelectedIndex = 0
                                                                              Member(Of ComboBox)(f, "cboSecondary").SelectedIndex = 0
                                                                              Member(Of Button)(f, "OK_Button").PerformClick()
                                                                          End Sub)
        Dim tp = Current()
        Assert.Equal(ITPSlide.TPSlideType.ComparativeLinkSlide, tp.SlideType)
        Assert.Equal(3, fx.OnUI(Function() tp.PowerPointSlide.SlideIndex))
    End Sub

    <Fact>
    Public Sub ConditionalBranching_TheDialogKeepsTheSlidesRule()
        NewPresentation(fx)
        Dim first = Click(fx, "TrueFalse")
        Click(fx, "MultipleChoice")
        Click(fx, "MultipleChoice")
        ' The rule tag is written directly on the first slide; its content is read only by the
        ' branching dialog.
        fx.OnUI(Sub() first.Tags.Add("Branches", "0,1,1,1,2,3,0,Rule 1;"))
        ClickWithDialog(Of frmBranchingRules)(fx, "CondtionalBranching", Sub(f)
                                                                             Member(Of ComboBox)(f, "cboSlides").SelectedIndex = 0
                                                                             ' The dialog has to show the tag's rule by its name
                                                                             ' before it is deleted.
                                                                             Assert.Equal("Rule 1", Member(Of ListView)(f, "lvCBRules").Items(0).Text)
                                                                             Member(Of ListView)(f, "lvCBRules").Items(0).Selected = True
                                                                             Member(Of Button)(f, "bDeleteRule").PerformClick()
                                                                             Member(Of Button)(f, "bOK").PerformClick()
                                                                         End Sub)
        ' Deleting the only rule and pressing OK leaves the tag empty, not removed.
        Assert.Equal("", fx.OnUI(Function() first.Tags("Branches")))
    End Sub

    <Fact>
    Public Sub ConvertToPicture_GivesTheAnswersPictures()
        NewPresentation(fx)
        Dim s = Click(fx, "MultipleChoice")
        ' A blank 60 by 40 picture is written to the temp folder and placed twice on the slide, at
        ' x 100 and x 300.
        Dim png = Path.Combine(Path.GetTempPath(), "picture024.png")
        Using b As New Drawing.Bitmap(60, 40)
            b.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        fx.OnUI(Sub()
                    s.Shapes.AddPicture(png, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, 100, 300)
                    s.Shapes.AddPicture(png, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, 300, 300)
                End Sub)
        Click(fx, "ConvertToPicture")
        ' After converting, the slide is tagged as a picture slide and the second answer has a
        ' picture shape, TPPictureChoice2.
        Assert.Equal("True", fx.OnUI(Function() s.Tags("IsPictureSlide")))
        Assert.Contains("TPPictureChoice2", ShapeNames(fx, s))
    End Sub

    <Fact>
    Public Sub ResultSlide_RepeatsAQuestionsResults()
        NewPresentation(fx)
        Click(fx, "MultipleChoice")
        ClickWithDialog(Of frmAddResultSlide)(fx, "ResultSlide", Sub(f)
                                                                     ' Index 0 picks the only question, the
                                                                     ' multiple-choice slide made above.
                                                                     Member(Of ComboBox)(f, "cboQuestion").SelectedIndex = 0
                                                                     Member(Of Button)(f, "btnOK").PerformClick()
                                                                 End Sub)
        Assert.Equal(ITPSlide.TPSlideType.MultiChoiceResultSlide, Current().SlideType)
    End Sub

    <Fact>
    Public Sub DemographicComparison_UsesTheMainProgramsDemographics()
        NewPresentation(fx)
        Click(fx, "MultipleChoice")
        ' Set before the click, since the dialog is shown during it.
        ControlModule.g_oSettings.SuppressDemographicWarning = True
        ' The main program's reply is one tab-separated line: the group name Gender followed by
        ' its values Male and Female, so index 0 in cboDemographic picks Gender.
        fx.Replies(ClientMessages.GetDemographicQuestions) = New Dictionary(Of String, String) From {{"DemographicGroups", "Gender" & vbTab & "Male" & vbTab & "Female"}}
        ClickWithDialog(Of frmAddDemographicComparison)(fx, "DemoCompare", Sub(f)
                                                                               Member(Of ComboBox)(f, "cboDemographic").SelectedIndex = 0
                                                                               Member(Of ComboBox)(f, "cboQuestion").SelectedIndex = 0
                                                                               Member(Of Button)(f, "OK_Button").PerformClick()
                                                                           End Sub)
        Assert.Equal(ITPSlide.TPSlideType.DemographicComparisonSlide, Current().SlideType)
    End Sub

    <Fact>
    Public Sub RankingWizard_MakesARankingSlidePerItem_AndTheChartSlideWithItsChart()
        NewPresentation(fx)
        ClickWithDialog(Of frmRankingWizard)(fx, "RankingWizard", Sub(f)
                                                                      ' Two items are entered, so two ranking data slides
                                                                      ' are expected; Continue is pressed twice to go
                                                                      ' through both pages of the wizard.
                                                                      Member(Of ListBox)(f, "lstItems").Items.AddRange({"Apples", "Pears"})
                                                                      Member(Of TextBox)(f, "txtXAxis").Text = "Taste"
                                                                      Member(Of RadioButton)(f, "optStandardComparison").Checked = True
                                                                      Member(Of Button)(f, "btnContinue").PerformClick()
                                                                      Member(Of Button)(f, "btnContinue").PerformClick()
                                                                  End Sub)
        ' Every slide is loaded as the add-in sees it; plain slides give Nothing and are skipped
        ' by the checks below.
        Dim slides = fx.OnUI(Function() fx.App.ActivePresentation.Slides.Cast(Of PP.Slide)().Select(Function(x) TPSlides.LoadSlide(x, True)).ToList())
        Assert.Equal(2, slides.Where(Function(x) x IsNot Nothing AndAlso x.SlideType = ITPSlide.TPSlideType.RankingDataSlide).Count())
        ' The default scale's labels reach the answers without their "N. " prefix.
        Assert.Equal("Low Rank Item", DirectCast(DirectCast(slides.First(Function(x) x IsNot Nothing), TPPollingSlide).Question, MultiChoiceQuestion).Answers(0).Text)
        ' The chart slide is expected after the ranking slides, as the last slide of the
        ' presentation.
        Dim chart = slides.Last()
        Assert.Equal(ITPSlide.TPSlideType.RankingChartSlide, chart.SlideType)
        ' The chart is filled and formatted beside the slide, then moved onto it.
        Assert.Equal(0.0F, fx.OnUI(Function() chart.PowerPointSlide.Shapes("TPChart").Left))
    End Sub

    <Fact>
    Public Sub Standards_TheStandardsTheMainProgramReturnsAreSavedOnTheSlide()
        NewPresentation(fx)
        Dim s = Click(fx, "MultipleChoice")
        Dim q = fx.OnUI(Function() CType(TPSlides.LoadSlide(s, True), TPPollingSlide).Question)
        ' The reply session holds a copy of the slide's question with the same GUID and one added
        ' standard, so the add-in can match it to the slide.
        Dim updated As New TTSession(TTSessionType.DraleZa)
        Dim copy = updated.ExactCopyQuestion(q)
        copy.GUID = q.GUID
        copy.Standards.Add(New TTStandard("CCSS.1", "Counting"))
        fx.Replies(ClientMessages.DLG_Standards) = New Dictionary(Of String, String) From {{"UpdatedSession", updated.GetXMLString}}
        Dim before = fx.MessagesOf(ClientMessages.DLG_Standards).Count
        Click(fx, "Standards")
        ' The session sent out has to name the question by its GUID in 32-digit form without
        ' hyphens, in upper case.
        Assert.Contains(q.GUID.ToString("N").ToUpper(), Sent(ClientMessages.DLG_Standards, before).Value("Session"))
        ' The reloaded question has to carry the standard from the reply, so the reply was saved
        ' onto the slide.
        Assert.Equal("CCSS.1", fx.OnUI(Function() CType(TPSlides.LoadSlide(s, True), TPPollingSlide).Question.Standards(0).ID))
    End Sub

    <Fact>
    Public Sub Import_MakesASlidePerQuestionOfTheList()
        NewPresentation(fx)
        Dim list As New TTSession(TTSessionType.DraleZa)
        ' Two single-response questions are written to a list file, so the import has to add
        ' exactly two slides.
        CType(list.AddQuestion(TTQuestionType.SingleResponse), TTQuestion).Text = "Which fruit?"
        CType(list.AddQuestion(TTQuestionType.SingleResponse), TTQuestion).Text = "Which colour?"
        Dim file = Path.Combine(Path.GetTempPath(), "import024.tpqx")
        Turning.Repository.SaveQuestionListFile(list, file)
        Dim before = fx.OnUI(Function() fx.App.ActivePresentation.Slides.Count)
        ' Called directly, so the import runs without its file dialog.
        fx.OnUI(Sub() frmImport.ImportQuestionList(file))
        Assert.Equal(before + 2, fx.OnUI(Function() fx.App.ActivePresentation.Slides.Count))
    End Sub

    ''' <summary>Markup as the import writes it into a question's text box (the import's own step, called directly).</summary>
    Private Function Rendered(ByVal html As String) As String
        ' A fresh presentation and question slide are made for each call, and the question's text
        ' box is the target of the parse.
        NewPresentation(fx)
        Dim box = Click(fx, "MultipleChoice").Shapes("TPQuestion")
        Return fx.OnUI(Function()
                           Const all = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                           Using f As New frmImport()
                               ' GenerateXHTML and ParseHtml are non-public, so they are called by
                               ' reflection on a form instance that is disposed afterwards.
                               Dim doc = CType(GetType(frmImport).GetMethod("GenerateXHTML", all).Invoke(f, New Object() {html}), Xml.XmlDocument)
                               ' The box is cleared first so that the text returned is only what
                               ' the parse wrote.
                               box.TextFrame.TextRange.Text = ""
                               GetType(frmImport).GetMethod("ParseHtml", all).Invoke(f, New Object() {doc.DocumentElement, box.TextFrame.TextRange, False})
                           End Using
                           Return box.TextFrame.TextRange.Text
                       End Function)
    End Function

    <Fact>
    Public Sub Import_KeepsTheSpaceBetweenFormattedWords()
        ' The space between the bold and the italic runs has to survive the parse, giving "Hello
        ' world".
        Assert.Equal("Hello world", Rendered("<b>Hello</b> <i>world</i>"))
    End Sub

    <Fact>
    Public Sub Import_ResumesTheEnclosingListAfterANestedOne()
        ' After the innermost list ends, "d" goes on with the bullets of the list around it.
        Assert.Contains(ChrW(8226) & " d", Rendered("<ol><li>a<ul><li>b<ol><li>c</li></ol></li><li>d</li></ul></li></ol>"))
    End Sub
#End Region

#Region "Participants, Polling, Sessions, Preferences"
    ''' <summary>
    ''' Each ribbon control has to send its own message to the main program; Sent fails the case if
    ''' that message doesn't arrive.
    ''' </summary>
    <Theory>
    <InlineData("LoadList", ClientMessages.DLG_LoadList)>
    <InlineData("CreateNewList", ClientMessages.ParticipantList)>
    <InlineData("EditCurrentList", ClientMessages.DLG_EditList)>
    <InlineData("RTR", ClientMessages.DisplayRTR)>
    <InlineData("ParticipantMonitor", ClientMessages.SetupForParticipantMonitor)>
    <InlineData("Receiver", ClientMessages.DLG_SelectReceivers)>
    <InlineData("ResponseWare", ClientMessages.DLG_ShowResponseWare)>
    <InlineData("MessagingButton", ClientMessages.DisplayActivityCenter)>
    <InlineData("Reports", ClientMessages.DLG_Reports)>
    <InlineData("UserGuide", ClientMessages.DLG_TPHelp)>
    <InlineData("PowerPointContextHelp", ClientMessages.DLG_PowerPointHelp)>
    <InlineData("OnlineTutorials", ClientMessages.DLG_Tutorials)>
    <InlineData("About", ClientMessages.DLG_About)>
    Public Sub DialogButtons_AskTheMainProgramForTheirDialog(control As String, message As ClientMessages)
        Dim before = fx.MessagesOf(message).Count
        Click(fx, control)
        Sent(message, before)
    End Sub

    <Fact>
    Public Sub ParticipantListDropDown_ChangesTheList_AndTakesTheMainProgramsAnswer()
        ' Names and files are newline-separated lists in the same order, so entry 1 is "Class A"
        ' with the file "classa.tpl".
        fx.Replies(ClientMessages.ShowChangePList) = New Dictionary(Of String, String) From {
            {"participantlisttype", "list"}, {"participantlist", "Class A"},
            {"participantlists", "Auto" & vbNewLine & "Class A"}, {"participantlistfiles", "AUTO" & vbNewLine & "classa.tpl"},
            {"enableuploadgrade", "False"}, {"allowuploadgrade", "False"}}
        ' The same reply is used for the course and list query, so FetchCourseInfo fills the
        ' drop-down with these lists.
        fx.Replies(ClientMessages.GetCourseAndListInfo) = fx.Replies(ClientMessages.ShowChangePList)
        fx.OnUI(Sub() ControlModule.FetchCourseInfo())
        ' Waits until the ribbon shows again in the host's menus before choosing from it.
        Assert.True(fx.WaitFor(Function() fx.Host.MainMenuStrip.Items.Count > 2))
        Dim before = fx.MessagesOf(ClientMessages.ShowChangePList).Count
        Choose(fx, "ParticipantList", 1)
        ' The list is sent by its file name, not by its shown name.
        Assert.Equal("classa.tpl", Sent(ClientMessages.ShowChangePList, before).Value("id"))
        ' The name shown changes only once the main program's answer has been taken.
        Assert.True(fx.WaitFor(Function() ControlModule.ParticpantListName = "Class A"))
    End Sub

    <Fact>
    Public Sub PollingSourceDropDown_SwitchesToSimulatedPolling()
        Dim before = fx.MessagesOf(ClientMessages.UseSimulatedPolling).Count
        ' Entry 1 of the polling source drop-down is the simulated source.
        Choose(fx, "PollingSource", 1)
        Sent(ClientMessages.UseSimulatedPolling, before)
    End Sub

    <Fact>
    Public Sub Settings_TakesTheSettingsTheMainProgramsDialogReturns()
        fx.Replies(ClientMessages.DLG_Settings) = New Dictionary(Of String, String) From {{"Settings", "<Settings><IncludePPPresentation>True</IncludePPPresentation></Settings>"}}
        ' Set to False first, so a True afterwards can only come from the dialog's reply.
        fx.OnUI(Sub() ControlModule.g_oSettings.IncludePPPresentation = False)
        Click(fx, "Settings")
        Assert.True(ControlModule.g_oSettings.IncludePPPresentation)
    End Sub

    <Fact>
    Public Sub SaveAndSaveAndUpload_SendThePolledPresentations()
        NewPresentation(fx)
        Click(fx, "TrueFalse")
        fx.OnUI(Sub()
                    ControlModule.g_oSettings.IncludePPPresentation = True
                    ' The presentation is registered as polled, so it is among the files the save
                    ' message lists.
                    ControlModule.AddPolledPresentation(fx.App.ActivePresentation)
                End Sub)
        Dim before = fx.MessagesOf(ClientMessages.SaveAndUploadSession).Count
        Click(fx, "SaveAndUploadButton")
        Dim m = Sent(ClientMessages.SaveAndUploadSession, before)
        Assert.Equal("True", m.Value("Upload"))
        Assert.Equal("False", m.Value("SaveAs"))
        Assert.EndsWith(".pptx", m.Value("Files"))
        Click(fx, "SaveButton")
        ' The upload message was counted once already, so the plain save is the message after
        ' before + 1.
        Assert.Equal("False", Sent(ClientMessages.SaveAndUploadSession, before + 1).Value("Upload"))
    End Sub

    <Fact>
    Public Sub ResetSession_ClearsTheSlidesResults_WhenTheMainProgramResets()
        NewPresentation(fx)
        Dim s = Click(fx, "TrueFalse")
        fx.OnUI(Sub() s.Tags.Add("HasResults", "True"))
        ' The reply says the main program did reset; the slide's results are cleared only then.
        fx.Replies(ClientMessages.ResetSession) = New Dictionary(Of String, String) From {{"Reset", "True"}}
        FreshProgressWindow(fx)
        Click(fx, "ResetSession")
        ' The results tag is set to "False", not removed.
        Assert.Equal("False", fx.OnUI(Function() s.Tags("HasResults")))
    End Sub

    <Fact>
    Public Sub ResetSlides_ClearsTheSelectedSlidesResults()
        NewPresentation(fx)
        Dim s = Click(fx, "TrueFalse")
        fx.OnUI(Sub() s.Tags.Add("HasResults", "True"))
        FreshProgressWindow(fx)
        Click(fx, "ResetSlides")
        Assert.Equal("False", fx.OnUI(Function() s.Tags("HasResults")))
    End Sub

    <Fact>
    Public Sub ResetSlide_KeepsOtherInTheLastRowOfTheResultsTable()
        NewPresentation(fx)
        Dim s = Click(fx, "ShortAnswer")
        ' A short-answer slide is reset directly through its slide object.
        fx.OnUI(Sub() TPSlides.LoadSlide(s, True).ResetSlide())
        ' After the reset, row 7 of the results table still holds the localized "Other" in its
        ' second column.
        Assert.Equal(PPTAddin.My.Resources.Localization.Other, fx.OnUI(Function() s.Shapes("TPResults").Table.Cell(7, 2).Shape.TextFrame.TextRange.Text))
    End Sub

    <Fact>
    Public Sub Continue_OpensThePresentationsOfTheSessionContinued()
        Dim file = Path.Combine(Path.GetTempPath(), "continue024.pptx")
        ' The reply names one presentation to reopen and the participant list of the session being
        ' continued.
        fx.Replies(ClientMessages.INF_GetPolledFileList) = New Dictionary(Of String, String) From {
            {"Files", file}, {"participantlisttype", "classb.tpl"}, {"participantlist", "Class B"}}
        Click(fx, "Continue")
        ' Paths are compared without case; the reopened presentation has to carry a non-empty
        ' WasPolled tag.
        Assert.True(fx.OnUI(Function() fx.App.Presentations.Cast(Of PP.Presentation)().Any(Function(p) p.FullName.ToLower() = file.ToLower() AndAlso p.Tags("WasPolled") <> "")))
        ' The list of the session continued is offered in the participant list drop-down.
        Assert.Contains("Class B", fx.OnUI(Function() ControlModule.GetParticipantLists))
    End Sub
#End Region

    <Fact>
    Public Sub AfterADialogOfTheMainProgram_TheSlideProgramsWindowsAreEnabledAgain()
        Dim f = fx.OnUI(Function()
                            ' A plain window of the host stands in for the slide program's own
                            ' windows while the main program's dialog is up.
                            Dim w As New Form With {.ShowInTaskbar = False}
                            w.Show()
                            Return w
                        End Function)
        Click(fx, "About")
        ' The window has to be enabled again once the dialog's message has gone out.
        Assert.True(fx.OnUI(Function() f.Enabled))
        fx.OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub RightClickDemote_TurnsAPollingSlideBackIntoAPlainSlide()
        NewPresentation(fx)
        Dim s = Click(fx, "MultipleChoice")
        fx.OnUI(Sub()
                    s.Select()
                    ' BeforeRightClick is raised by hand so the add-in adds its items to the
                    ' thumbnail menu; the last item with the demote caption is then run.
                    fx.App.BeforeRightClick()
                    fx.App.CommandBars("Thumbnails").Controls.List.Last(Function(b) b.Caption = PPTAddin.My.Resources.Localization.DemoteSlide).Execute()
                End Sub)
        Assert.Equal("", fx.OnUI(Function() s.Tags("Type")))
        ' Demoting clears the Type tag, so the slide no longer loads as a polling slide.
        Assert.Null(fx.OnUI(Function() TPSlides.LoadSlide(s, True)))
    End Sub

    <Fact>
    Public Sub ShortcutKeys_AreForwardedToTheMainProgram()
        Dim before = fx.MessagesOf(ClientMessages.DATA_SLICE).Count
        ' The 3 key is pressed through the add-in's keystroke hook; the main program has to get it
        ' as "3".
        fx.OnUI(Sub() Turning.Repository.TTKeystrokes.Keystrokes.Press(Keys.D3, False, False, False))
        Assert.Equal("3", Sent(ClientMessages.DATA_SLICE, before).Value("Key"))
    End Sub

    <Fact>
    Public Sub MomentToMoment_SlidePollsThroughItsOwnMessage()
        ' The ribbon has no M2M button (its callback is named by no markup): M2M slides come from imported lists.
        NewPresentation(fx)
        Dim list As New TTSession(TTSessionType.DraleZa)
        list.AddQuestion(TTQuestionType.M2M)
        Dim file = Path.Combine(Path.GetTempPath(), "m2m024.tpqx")
        Turning.Repository.SaveQuestionListFile(list, file)
        fx.OnUI(Sub() frmImport.ImportQuestionList(file))
        ' The imported slide is the last one of the presentation, and it is selected so Current
        ' reads it.
        Dim s = fx.OnUI(Function() fx.App.ActivePresentation.Slides(fx.App.ActivePresentation.Slides.Count))
        fx.OnUI(Sub() s.Select())
        Assert.Equal(ITPSlide.TPSlideType.M2MSlide, Current().SlideType)
        ' The message id is given as a number and its count is taken before the show starts, when
        ' the question is sent.
        Dim before = fx.MessagesOf(CType(104, ClientMessages)).Count
        fx.OnUI(Sub() fx.Host.StartSlideShow())
        Assert.Contains("<m2m>", Sent(CType(104, ClientMessages), before).Value("Question"))
        ' The running values the main program sends fill the slide's line chart (at most one update each half second).
        Assert.True(fx.WaitFor(Function() CType(TPSlides.g_oCurrentShowTPSlide, TPPollingSlide).IsPolling))
        ' Waits past the half-second limit, so the update sent next isn't held back.
        Threading.Thread.Sleep(600)
        ' Three running values and a time of 3 seconds are sent; the middle value, 5, has to show
        ' in row 2, column 3 of the chart's data sheet.
        fx.Send(ServerMessages.ShowM2MResults, "Results", "3" & vbTab & "5" & vbTab & "4", "Seconds", "3")
        Dim sheet = fx.OnUI(Function() CType(s.Shapes("TPChart").OLEFormat.Object, Microsoft.Office.Interop.Graph.Chart).Application.DataSheet)
        Assert.True(fx.WaitFor(Function() CStr(sheet.Cells(2, 3).Value) = "5"), "chart data")
        ' Ends the slide show so later tests start without one running.
        fx.EndShows()
    End Sub
End Class
