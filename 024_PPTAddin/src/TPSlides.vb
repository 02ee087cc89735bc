' Creates, finds, loads and converts the add-in's interactive slides inside the active PowerPoint
' presentation. Each Insert function builds a question object from a throwaway TTSession and
' applies the user's defaults through QuestionSettings. It then passes the question to
' CreatePollingSlide or CreateSpecialPollingSlide, which call AddSlide to place a new slide, tag
' it with its numeric slide type, attach the question, polling object and chart, and then select
' the slide or jump to it. LoadSlide reverses this by reading the "Type" tag back into a matching
' slide object, and FindSlideBySlideGUID and both conversion routines walk the slides through it.
' Whether a slide show window is open decides the placeholder text, the insertion index and how
' the new slide is brought into view.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Strings
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Lorvonia.TTSessionLibrary
Imports CYVIRO

Module TPSlides
    ''' <summary>
    ''' Raised to True before the per-slide loop of ConvertMacPresentation and
    ''' ConvertLegacyPresentation and lowered after it, so other code can tell that a bulk
    ''' conversion is in progress.
    ''' </summary>
    Public IsConvertingPresentation As Boolean = False
    ''' <summary>
    ''' Set by CreatePollingSlide to the question GUID of each polling slide it builds.
    ''' CreateSpecialPollingSlide does not touch it, so True/False and wager inserts leave the
    ''' previous value in place. It is Guid.Empty until the first insert.
    ''' </summary>
    Public LatestInsertedPollingSlideGUID As Guid = Guid.Empty
    ''' <summary>
    ''' LoadSlide hands back this cached object, instead of building a new one, when it wraps the
    ''' very same PowerPoint slide instance and bAlwaysNew is False. ConvertToPictureSlide acts only
    ''' on this object.
    ''' </summary>
    Public g_oCurrentEditTPSlide As ITPSlide
    Public g_oCurrentShowTPSlide As ITPSlide


    '******
    ' FUNCTION:	FindSlideBySlideGUID
    ' 
    ' DESCRIPTION: Looks through the presentation for a slide with the
    '		 specified slide GUID
    '
    ' INPUTS:	oGUID - GUID of slide to look for
    '
    ' RETURNS:	oTPSlide - TP slide that matches, nothing if none was found
    '******
    Public Function FindSlideBySlideGUID(ByVal oGUID As Guid) As ITPSlide
        Dim iCount As Integer
        Dim oTPSlide As ITPSlide

        ' PowerPoint's Slides collection is 1-based, so the loop runs from 1 to Count. Every slide
        ' is fully loaded through LoadSlide until a match is found, so the cost grows with the
        ' slide count on a miss.
        For iCount = 1 To PPApp.ActivePresentation.Slides.count
            oTPSlide = LoadSlide(PPApp.ActivePresentation.Slides(iCount))
            ' LoadSlide returns Nothing for untagged, unknown or unreadable slides, so ordinary
            ' slides are skipped rather than causing an error.
            If oTPSlide IsNot Nothing Then
                If oTPSlide.SlideGUID = oGUID Then
                    ' The first matching slide wins. If two slides carry the same GUID, the
                    ' earlier one in slide order is returned.
                    Return oTPSlide
                End If
            End If
        Next

        ' Reached when no slide matches, which includes an empty presentation.
        Return Nothing

    End Function

#Region "Inserting Slides"


    ''' <summary>
    ''' Copies the user's defaults from g_oSettings onto a newly created question. Callers run it
    ''' before adding text and answers, and several of them then override ResponseLimit. The
    ''' group-assignment branch reads GroupAssignment, so that flag must already be set when this
    ''' runs, as InsertDemographicAssignment does.
    ''' </summary>
    Friend Sub QuestionSettings(oQuestion As TTQuestion)
        oQuestion.ShowResults = g_oSettings.TPShowResults

        oQuestion.ScoringInfo.Correct = g_oSettings.DefaultCorrectPointValue
        oQuestion.ScoringInfo.Incorrect = g_oSettings.DefaultIncorrectPointValue
        oQuestion.CountdownTime = g_oSettings.DefaultCountdownTime

        ' These types take several inputs from each participant, so first-response-only is forced
        ' off whatever the setting says. Every other type follows AcceptFirstResponseOnly.
        Select Case oQuestion.TPQuestionType
            Case TTQuestionType.M2M, TTQuestionType.Matching, TTQuestionType.PriorityRanking, TTQuestionType.M2MLegacy
                oQuestion.FirstResponseOnly = False
            Case Else
                oQuestion.FirstResponseOnly = g_oSettings.AcceptFirstResponseOnly
        End Select

        ' Only questions whose base type is SingleResponse receive the multiple-choice defaults.
        ' The implicit narrowing to MultiChoiceQuestion relies on such questions being created as
        ' that class, as every caller in this module does.
        If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            Dim oMCQ As MultiChoiceQuestion = oQuestion
            oMCQ.AllOrNothingScoring = g_oSettings.AllOrNothingScoring
            oMCQ.AllowDuplicates = g_oSettings.AllowDuplicates
            oMCQ.BulletStyle = g_oSettings.DefaultBulletStyle
            ' ResponseLimit is written only when multiple responses are enabled. Otherwise it
            ' keeps whatever value the question already held.
            If g_oSettings.MultipleResponses Then oMCQ.ResponseLimit = g_oSettings.ResponseLimit
            ' Group assignment only sorts participants, so both point values are zeroed here,
            ' overwriting the defaults applied a few steps earlier.
            If oQuestion.GroupAssignment Then
                'Reset Scoring for group assignment on poll.
                oQuestion.ScoringInfo.Correct = 0
                oQuestion.ScoringInfo.Incorrect = 0
            End If
        End If

        ' The correct-answer indicator starts off for every new question, regardless of the
        ' settings.
        oQuestion.UseCorrectAnswerIndicator = False

    End Sub

    '******
    ' FUNCTION:	InsertMultipleChoice
    ' 
    ' DESCRIPTION:	Inserts a Multi-Choice slide into the PowerPoint presentation and sets the initial settings
    '
    ' INPUTS:	iNumAnswers - number of answers to add to the slide
    '           bFromImport - True if from Import
    '
    ' RETURNS:	oTPSlide
    '******
    Public Function InsertMultipleChoice(ByVal iNumAnswers As Integer, Optional ByVal sQuestionText As String = "", Optional ByVal sAnswers() As String = Nothing, Optional ByVal bFromImport As Boolean = False) As ITPSlide

        Dim iCount As Integer
        ' The chart follows the user's default chart setting, translated by GetDefaultChartType.
        Dim eChartType As ITPChart.TpChartType = GetDefaultChartType()
        ' A new session of unknown type exists only to own the question. AddQuestion's result is
        ' narrowed to MultiChoiceQuestion.
        Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse)

        QuestionSettings(oQuestion)

        ' With no slide show window the slide is being authored, so "enter text" prompts are used.
        ' During a show it is created live, so audience-facing text and bullet-lettered answers
        ' are used instead.
        If PPApp.SlideShowWindows.Count = 0 Then
            If sQuestionText = "" Then
                oQuestion.Text = My.Resources.Localization.EnterQuestionText
            Else
                oQuestion.Text = sQuestionText
            End If

            ' When sAnswers is supplied, iNumAnswers is ignored and one answer is added per array
            ' element, in array order.
            If sAnswers Is Nothing Then
                For iCount = 1 To iNumAnswers
                    oQuestion.AddAnswer(My.Resources.Localization.EnterAnswerText, TTValueType.NoValue)
                Next
            Else

                For iCount = 0 To sAnswers.Count - 1
                    oQuestion.AddAnswer(sAnswers(iCount), TTValueType.NoValue)
                Next
            End If
        Else

            ' The bullet list follows BulletStyle, which QuestionSettings has just copied from
            ' DefaultBulletStyle. QuestionSettings must therefore run before this line.
            Dim sBullets() As String = GetBullets(oQuestion.BulletStyle)

            If sQuestionText = "" Then
                oQuestion.Text = My.Resources.Localization.PleaseMakeYourSelection
            Else
                oQuestion.Text = sQuestionText
            End If

            If sAnswers Is Nothing Then
                For iCount = 1 To iNumAnswers
                    ' The last character of each bullet is removed before the bullet is placed in
                    ' the AnswerX template, so a bullet such as "A." contributes "A". Indexing
                    ' with iCount - 1 means iNumAnswers must not exceed the number of bullets
                    ' returned, or the index goes out of range.
                    oQuestion.AddAnswer(DisplayString(My.Resources.Localization.AnswerX, sBullets(iCount - 1).Substring(0, sBullets(iCount - 1).Length - 1)), TTValueType.NoValue)
                Next
            Else

                For iCount = 0 To sAnswers.Count - 1
                    oQuestion.AddAnswer(sAnswers(iCount), TTValueType.NoValue)
                Next
            End If

        End If

        ' bFromImport is passed through so that an import skips adding the timer, grid and prompt
        ' objects in InsertSlideObjects.
        Return CreatePollingSlide(oQuestion, eChartType, bFromImport)

    End Function


    '******
    ' FUNCTION:	InsertShortAnswer
    ' 
    ' DESCRIPTION:	Inserts a Short Answer slide into the PowerPoint presentation and sets the initial settings
    '
    ' INPUTS:	bFromImport - True if from Import
    '
    ' RETURNS:	oTPSlide
    '******
    '
    'NOTE:
    'chart is constrained to be VERTICAL
    Public Function InsertShortAnswer(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        ' The chart is fixed to VERTICAL here whatever the default chart setting is.
        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.VERTICAL

        Dim oQuestion As ShortAnswerQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.ShortAnswer)

        QuestionSettings(oQuestion)

        ' The same authoring-versus-show choice of question text as the other inserts. No answers
        ' are added because short answers come from the participants.
        If PPApp.SlideShowWindows.Count = 0 Then
            oQuestion.Text = My.Resources.Localization.EnterQuestionText
        Else
            oQuestion.Text = My.Resources.Localization.PleaseEnterYourResponse
        End If


        ' A ShortAnswer question with a non-word-cloud chart makes CreatePollingSlide build a
        ' TPShortAnswerSlide.
        Return CreatePollingSlide(oQuestion, eChartType, bFromImport)

    End Function

    '******
    ' FUNCTION:	InsertWordCloud
    ' 
    ' DESCRIPTION:	Inserts a Short Answer slide with a word cloud chart into the PowerPoint presentation and sets the initial settings
    '
    ' INPUTS:	
    '           bFromImport- True if from Import
    '
    ' RETURNS:	oTPSlide
    '******
    '
    '
    'NOTE: this only loads questions and answers - nothing else related to the
    'word cloud polling slide
    Public Function InsertWordCloud(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        ' Passing WORDCLOUD is what makes CreatePollingSlide choose TPWordCloudPollingSlide and
        ' set IsWordCloud on the question. Apart from that chart type, this matches
        ' InsertShortAnswer.
        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.WORDCLOUD

        Dim oQuestion As ShortAnswerQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.ShortAnswer)

        QuestionSettings(oQuestion)

        If PPApp.SlideShowWindows.Count = 0 Then
            oQuestion.Text = My.Resources.Localization.EnterQuestionText
        Else
            oQuestion.Text = My.Resources.Localization.PleaseEnterYourResponse
        End If


        Return CreatePollingSlide(oQuestion, eChartType, bFromImport)

    End Function

    '******
    'FUNCTION: InsertHotSpot
    'DESCRIPTION: Insert a hotspot question with image into the presentation
    Public Function InsertHotSpot(Optional ByVal bFromImport As Boolean = False,
                                  Optional ByVal imageFile As String = Nothing) As ITPSlide

        ' Stays Nothing, and is returned as Nothing, when the dialog is cancelled, the file does
        ' not exist, or size validation fails. Callers must expect Nothing.
        Dim tpHotSpotSlide As TPHotSpotSlide = Nothing
        ' Only an interactive insert shows the file dialog. An import must supply imageFile
        ' itself.
        If bFromImport = False Then

            'Put up an open file common dialog
            Dim oDialog As OpenFileDialog = New OpenFileDialog()
            'All supported image files
            oDialog.Filter = HotSpotQuestion.IMAGE_FILTER
            'Init to the first option (all supported images)
            oDialog.FilterIndex = 1

            'If OK then use the selected file
            Dim results As DialogResult = oDialog.ShowDialog()
            ' Any result other than OK, including closing the dialog, ends the insert without
            ' adding a slide.
            If results = DialogResult.OK Then
                imageFile = oDialog.FileName
            Else
                'else cancelled so return nothing
                Return Nothing
            End If

        End If

        ' File.Exists returns False for a missing, empty or Nothing path, so an import without a
        ' usable image returns Nothing with no message.
        If File.Exists(imageFile) Then
            'Check the image size. We don't want silly-large images
            Dim sizeValidationResult As TPHotSpotSlide.HotSpotValidationError = TPHotSpotSlide.ValidateSize(imageFile)

            ' TooLarge and Unknown each show a message and then fall through to return Nothing.
            ' Any other validation result continues with building the slide.
            If sizeValidationResult = TPHotSpotSlide.HotSpotValidationError.TooLarge Then

                TPMessageBox(My.Resources.Localization.HotSpotImageFailure_Size,
                             My.Application.Info.ProductName,
                             MessageBoxButtons.OK,
                             MessageBoxIcon.Information,
                             MessageBoxDefaultButton.Button1,
                             Nothing)

            ElseIf sizeValidationResult = TPHotSpotSlide.HotSpotValidationError.Unknown Then

                TPMessageBox(My.Resources.Localization.HotSpotImageFailure_Unknown,
                             My.Application.Info.ProductName,
                             MessageBoxButtons.OK,
                             MessageBoxIcon.Information,
                             MessageBoxDefaultButton.Button1,
                             Nothing)

            Else

                ' Hotspot slides get no chart.
                Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE


                Dim oQuestion As HotSpotQuestion =
                    New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.HotSpot)

                QuestionSettings(oQuestion)

                If PPApp.SlideShowWindows.Count = 0 Then
                    'Mimicking Short answer questions
                    oQuestion.Text = My.Resources.Localization.EnterQuestionText
                Else
                    oQuestion.Text = My.Resources.Localization.PleaseEnterYourResponse
                End If

                ' CreatePollingSlide returns a TPPollingSlide. Assigning it to TPHotSpotSlide
                ' relies on the HotSpot question type producing a TPHotSpotSlide in
                ' CreatePollingSlide.
                tpHotSpotSlide = CreatePollingSlide(oQuestion, eChartType, bFromImport)

                'add the picture
                Dim hotspotPlaceHolder As Microsoft.Office.Interop.PowerPoint.Shape =
                    tpHotSpotSlide.PowerPointSlide.Shapes.AddPicture(TPHotSpotSlide.HOTSPOT_TEST_IMAGE,
                                                                     MsoTriState.msoFalse,
                                                                     MsoTriState.msoTrue,
                                                                     0,
                                                                     0,
                                                                     -1,
                                                                     -1)

                'scale the image
                Dim scaleWidth As Single = hotspotPlaceHolder.Width
                ' Fits the picture into 90% of the slide width and 75% of the slide height,
                ' keeping its aspect ratio. For example, on a 720 by 540 slide the limits are 648
                ' and 405. A 1000 by 500 picture becomes 648 by 324, which already fits the
                ' height.
                Dim scaleHeight As Single = hotspotPlaceHolder.Height

                If scaleWidth > (tpHotSpotSlide.PowerPointSlide.Master.Width * 0.9) Then
                    scaleHeight = scaleHeight * ((tpHotSpotSlide.PowerPointSlide.Master.Width * 0.9) / scaleWidth)
                    scaleWidth = tpHotSpotSlide.PowerPointSlide.Master.Width * 0.9
                End If

                ' The height check runs on the possibly reduced size, so both limits hold at the
                ' end. For example, a 400 by 800 picture becomes 202.5 by 405 on a 720 by 540
                ' slide.
                If scaleHeight > (tpHotSpotSlide.PowerPointSlide.Master.Height * 0.75) Then
                    scaleWidth = scaleWidth * ((tpHotSpotSlide.PowerPointSlide.Master.Height * 0.75) / scaleHeight)
                    scaleHeight = tpHotSpotSlide.PowerPointSlide.Master.Height * 0.75
                End If

                hotspotPlaceHolder.Width = scaleWidth
                hotspotPlaceHolder.Height = scaleHeight

                ' Centred horizontally. Vertically the picture is centred inside a band that
                ' starts 20% down the slide and is 75% of the slide tall. On a 540-point slide a
                ' 324-point picture gets Top = 108 + (405 - 324) / 2 = 148.5.
                hotspotPlaceHolder.Left = (tpHotSpotSlide.PowerPointSlide.Master.Width - hotspotPlaceHolder.Width) / 2.0F
                hotspotPlaceHolder.Top =
                    (tpHotSpotSlide.PowerPointSlide.Master.Height * 0.2F) +
                    ((tpHotSpotSlide.PowerPointSlide.Master.Height * 0.75F) - hotspotPlaceHolder.Height) / 2.0F


                ' The fixed shape name identifies the picture as the hotspot placeholder on this
                ' slide.
                hotspotPlaceHolder.Name = "hotSpotPlaceHolder"

                ' HotSpotImage attaches the picture to the slide's question and slide, after the
                ' shape has its final size, position and name.
                Dim imageObject As HotSpotImage = New HotSpotImage

                'And save to the question object
                imageObject.AddObject(tpHotSpotSlide.Question, tpHotSpotSlide)

            End If

        End If

        Return tpHotSpotSlide

    End Function
    'Inserts a numeric response slide.
    'NOTE:
    'This function is restricted to have VERTICAL chart
    Public Function InsertNumericResponse(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        ' Numeric answers are always charted vertically, regardless of the default chart setting.
        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.VERTICAL

        Dim oQuestion As NumericResponseQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.Numeric)

        QuestionSettings(oQuestion)

        ' Authoring mode gets the "enter question" prompt, and a live insert during a show gets
        ' the response prompt.
        If PPApp.SlideShowWindows.Count = 0 Then
            oQuestion.Text = My.Resources.Localization.EnterQuestionText
        Else
            oQuestion.Text = My.Resources.Localization.PleaseEnterYourResponse
        End If


        Return CreatePollingSlide(oQuestion, eChartType, bFromImport)

    End Function

    '******
    ' FUNCTION:	InsertTrueFalse
    ' 
    ' DESCRIPTION:	Inserts a True/False slide into the PowerPoint presentation and sets the initial settings
    '
    ' INPUTS:	bFromImport - True if from Import 	 
    ' RETURNS:	oTPSlide
    '******
    '
    'True/False always uses the default chart type (cannot change for true/false)
    'True/False slides require a MultiChoiceQuestion
    Public Function InsertTrueFalse(Optional ByVal bFromImport As Boolean = False) As ITPSlide

        ' This type routes through CreateSpecialPollingSlide, which maps TrueFalse to
        ' TPTrueFalseSlide. CreatePollingSlide would instead make a plain multiple-choice slide.
        Dim eSlideType As ITPSlide.TPSlideType = ITPSlide.TPSlideType.TrueFalse
        Dim eChartType As ITPChart.TpChartType = GetDefaultChartType()
        Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse)

        QuestionSettings(oQuestion)

        ' Set after QuestionSettings so that a multiple-response default cannot allow picking both
        ' True and False.
        oQuestion.ResponseLimit = 1

        ' Unlike the other inserts, the "enter question" prompt is used even during a slide show.
        oQuestion.Text = My.Resources.Localization.EnterQuestionText
        oQuestion.TrueFalse = True
        ' True is always the first answer and False the second.
        oQuestion.AddAnswer(My.Resources.Localization.TrueText, TTValueType.NoValue)
        oQuestion.AddAnswer(My.Resources.Localization.FalseText, TTValueType.NoValue)


        Return CreateSpecialPollingSlide(oQuestion, eChartType, eSlideType, bFromImport)

    End Function

    '******
    ' FUNCTION:	InsertMatching
    '
    ' DESCRIPTION:	Not yet implemented
    '
    ' RETURNS:	Nothing
    '******
    Public Function InsertMatching() As ITPSlide
        ' Callers get Nothing here, the same result as a cancelled or failed insert.
        Return Nothing
    End Function

    'NOTE: Priority/Ranking questions always have a Multichoice/number of choices eq'l to number of answers
    '******
    ' FUNCTION:	InsertPriorityRanking
    ' 
    ' DESCRIPTION:	Inserts a Priority/Ranking Question slide into the PowerPoint presentation and sets the initial settings
    '
    ' INPUTS:	bFromImport- True if from Import
    '
    ' RETURNS:	oTPSlide
    '******
    Public Function InsertPriorityRanking(Optional ByVal bFromImport As Boolean = False) As ITPSlide

        'NOTE defaultChartType not needed - just uses defaultchart type by default
        Dim eChartType As ITPChart.TpChartType = GetDefaultChartType()

        'Ranking always equates to a multichoice type question
        Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.PriorityRanking)

        ' PriorityRanking is not a SingleResponse base type in QuestionSettings' check unless the
        ' library reports it as one, so only the generic defaults are certain to apply here.
        QuestionSettings(oQuestion)

        oQuestion.Text = My.Resources.Localization.EnterQuestionText

        'Always start with one regardless of number of answers
        oQuestion.AddAnswer(My.Resources.Localization.EnterAnswerText, TTValueType.NoValue)

        Return CreatePollingSlide(oQuestion, eChartType, bFromImport)
    End Function

    '******
    ' FUNCTION:	InsertDemographicAssignment
    ' 
    ' DESCRIPTION:	
    '
    ' INPUTS:	iNumAnswers - number of answers to add to the slide
    '           bTeam - True for team assignment
    '           bFromImport- True if from Import   
    ' RETURNS:	oTPSlide
    '******
    'NOTE : GroupAssignment is being implemented as  a Multichoice slide
    ' Therefore, creating group assignments requires a *multichoice* question
    'Create group Assignment (either player or team based)
    Public Function InsertDemographicAssignment(ByVal iNumAnswers As Integer, ByVal bTeam As Boolean, Optional ByVal bFromImport As Boolean = False) As ITPSlide
        Dim eChartType As ITPChart.TpChartType = GetDefaultChartType()
        Dim iCount As Integer

        Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse)
        ' GroupAssignment is set before QuestionSettings runs, so that QuestionSettings zeroes
        ' both point values for this question.
        oQuestion.GroupAssignment = True
        oQuestion.Team = bTeam
        If bTeam Then
            ' Team assignment gets the localised "Team" group name. Player-based assignment leaves
            ' the name empty.
            oQuestion.GroupName = My.Resources.Localization.Team
        Else
            oQuestion.GroupName = ""
        End If

        QuestionSettings(oQuestion)

        oQuestion.Text = My.Resources.Localization.EnterQuestionText
        ' A zero or negative iNumAnswers adds no answers and still creates the slide.
        For iCount = 1 To iNumAnswers
            oQuestion.AddAnswer(My.Resources.Localization.EnterAnswerText, TTValueType.NoValue)
        Next

        Return CreatePollingSlide(oQuestion, eChartType, bFromImport)

    End Function

    '******
    ' FUNCTION:	InsertWager
    ' 
    ' DESCRIPTION:	Inserts a wager slide into the PowerPoint presentation and sets the initial settings
    '
    ' INPUTS:	bFromImport - True if from Import
    ' RETURNS:	oTPSlide
    '******
    'No options for wager - irrespective of options set to create wager
    'Always add a wager slide
    'A wager slide is a Multichoice slide with set parameters
    Public Function InsertWager(Optional ByVal bFromImport As Boolean = False) As ITPSlide

        ' A wager slide goes through CreateSpecialPollingSlide, which maps it to TPWagerSlide.
        Dim eSlideType As ITPSlide.TPSlideType = ITPSlide.TPSlideType.WagerSlide
        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE
        Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse)

        ' QuestionSettings is not called, so the wager keeps the question's own scoring, countdown
        ' and first-response values. Only the bullet style is copied from the settings below.
        oQuestion.Text = My.Resources.Localization.WagerDefaultText
        ' Five fixed choices of 0, 25, 50, 75 and 100 are each formatted through the
        ' Number_Percent template, in ascending order.
        oQuestion.AddAnswer(DisplayString(My.Resources.Localization.Number_Percent, CStr(0)), TTValueType.NoValue)
        oQuestion.AddAnswer(DisplayString(My.Resources.Localization.Number_Percent, CStr(25)), TTValueType.NoValue)
        oQuestion.AddAnswer(DisplayString(My.Resources.Localization.Number_Percent, CStr(50)), TTValueType.NoValue)
        oQuestion.AddAnswer(DisplayString(My.Resources.Localization.Number_Percent, CStr(75)), TTValueType.NoValue)
        oQuestion.AddAnswer(DisplayString(My.Resources.Localization.Number_Percent, CStr(100)), TTValueType.NoValue)

        oQuestion.BulletStyle = g_oSettings.DefaultBulletStyle

        ' The chart type is NONE, so the wager slide is created without a chart.
        Return CreateSpecialPollingSlide(oQuestion, eChartType, eSlideType, bFromImport)

    End Function


    '******
    ' FUNCTION:	InsertAnalogy
    ' 
    ' DESCRIPTION:	Inserts an analogy slide into the PowerPoint presentation and sets the initial settings
    '
    ' INPUTS:	bFromImport- True if from Import
    ' RETURNS:	oTPSlide
    '******
    'Analogy slide modelled as a Multichoice slide (Single response)
    Public Function InsertAnalogy(Optional ByVal bFromImport As Boolean = False) As ITPSlide

        Dim iPosition As Integer
        Dim sSplit() As String
        Dim sAnswerList As String

        Dim eChartType As ITPChart.TpChartType = GetDefaultChartType()
        Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse)

        QuestionSettings(oQuestion)
        ' Forced to one choice after QuestionSettings, because exactly one of the four answers is
        ' correct.
        oQuestion.ResponseLimit = 1
        ' The analogy resource is split on CRLF, one analogy per line. Any blank line, including
        ' one left by a trailing CRLF, becomes an entry that can be picked.
        Dim alAnalogies As ArrayList = PopulateAnalogies()
        ' Randomize seeds Rnd from the system timer, so each insert can pick a different analogy
        ' and a different correct position.
        Randomize()
        ' Rnd returns a value in [0, 1), so Int(Count * Rnd()) is an index from 0 to Count - 1.
        ' With 50 lines and Rnd = 0.999, the index is 49.
        sSplit = Split(alAnalogies.Item(Int(alAnalogies.Count * Rnd())), ",")
        sAnswerList = ""

        ' Needs at least three comma-separated fields, or indexing sSplit fails and the exception
        ' reaches the caller. The result reads like "a : b :: c : ", with the fourth term left for
        ' the answers.
        oQuestion.Text = sSplit(0) & " : " & sSplit(1) & " :: " & sSplit(2) & " : "

        Dim iCorrect As Integer
        ' Each analogy line must have seven comma-separated fields: three for the question, the
        ' correct answer at index 3, and three distractors at 4 to 6. With any other count, sAnswerList
        ' stays empty and no answers are added.
        If UBound(sSplit) = 6 Then
            ' Picks the correct answer's position from 1 to 4 among the four answers.
            iCorrect = CInt(Int(4 * Rnd()) + 1)
            ' For example, with fields a,b,c,C,D1,D2,D3 and iCorrect = 2, the loop appends D1,
            ' then C followed by D2, then D3. That gives D1, C, D2, D3, with C in position 2.
            For iPosition = 4 To 6
                If iPosition - 3 = iCorrect Then
                    sAnswerList = sAnswerList & vbCrLf & sSplit(3)
                End If
                sAnswerList = sAnswerList & vbCrLf & sSplit(iPosition)
            Next

            ' iPosition - 3 only reaches 3 inside the loop, so position 4 can only be filled here,
            ' after all three distractors.
            If iCorrect = 4 Then sAnswerList = sAnswerList & vbCrLf & sSplit(3)
        End If

        ' sAnswerList starts with vbCrLf, so element 0 of the split is empty. The loop therefore starts
        ' at 1, which lets the array index equal the answer position compared with iCorrect.
        Dim sAnswers() As String = Split(sAnswerList, vbCrLf)
        For iPosition = 1 To sAnswers.Length - 1
            ' The correct answer is added with NoValue and every distractor is marked Incorrect.
            ' When no answers were built, the split yields a single element and the loop adds
            ' nothing.
            If iPosition = iCorrect Then
                oQuestion.AddAnswer(sAnswers(iPosition), TTValueType.NoValue)
            Else
                oQuestion.AddAnswer(sAnswers(iPosition), TTValueType.Incorrect)
            End If
        Next


        Return CreatePollingSlide(oQuestion, eChartType, bFromImport)
    End Function

    ''' <summary>
    ''' Returns every line of the localised analogy list as a separate ArrayList entry, in resource
    ''' order.
    ''' </summary>
    Private Function PopulateAnalogies() As ArrayList

        Dim alAnalogies As New ArrayList()
        alAnalogies.AddRange(Split(My.Resources.Localization.Analogies, vbCrLf))

        Return alAnalogies
    End Function


    '******
    ' FUNCTION:	InsertLikert
    ' 
    ' DESCRIPTION: Inserts a likert slide into the PowerPoint presentation and sets the initial settings	
    '
    ' INPUTS:	bFromImport - True if from Import
    '
    ' RETURNS:	oTPSlide
    '******
    'A likert slide uses a Multichoice slide type
    Public Function InsertLikert(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        Dim eChartType As ITPChart.TpChartType = GetDefaultChartType()

        Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse)

        QuestionSettings(oQuestion)
        ' One choice only, because the seven agreement levels are mutually exclusive.
        oQuestion.ResponseLimit = 1
        oQuestion.Text = My.Resources.Localization.LikertQuestion
        ' The seven levels run from strongly agree to strongly disagree. This order is the answer
        ' order on the slide.
        oQuestion.AddAnswer(My.Resources.Localization.LikertStronglyAgree, TTValueType.NoValue)
        oQuestion.AddAnswer(My.Resources.Localization.LikertAgree, TTValueType.NoValue)
        oQuestion.AddAnswer(My.Resources.Localization.LikertSomewhatAgree, TTValueType.NoValue)
        oQuestion.AddAnswer(My.Resources.Localization.LikertNeutral, TTValueType.NoValue)
        oQuestion.AddAnswer(My.Resources.Localization.LikertSomewhatDisagree, TTValueType.NoValue)
        oQuestion.AddAnswer(My.Resources.Localization.LikertDisagree, TTValueType.NoValue)
        oQuestion.AddAnswer(My.Resources.Localization.LikertStronglyDisagree, TTValueType.NoValue)

        Return CreatePollingSlide(oQuestion, eChartType, bFromImport)


    End Function

    '******
    ' FUNCTION:	InsertWordScramble
    ' 
    ' DESCRIPTION: Inserts a word scramble slide into the PowerPoint presentation and sets the initial settings	
    '
    ' INPUTS:	bFromImport - True if from Import
    '
    ' RETURNS:	oTPSlide
    '******
    Public Function InsertWordScramble(Optional ByVal bFromImport As Boolean = False) As ITPSlide

        'The word is shown with every second letter replaced by "_"
        'The hidden letters, in a changed order, are the correct answer

        Dim eChartType As ITPChart.TpChartType = GetDefaultChartType()
        Dim iVowels As Integer
        Dim iConsonants As Integer
        Dim iCorrect As Integer
        ' Four slots: index 0 keeps the hidden letters in their original order, and slots 1 to 3
        ' keep the letters of each accepted distractor before shuffling.
        Dim asAnswer(3) As String

        Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse)

        QuestionSettings(oQuestion)
        oQuestion.ResponseLimit = 1
        Dim sWord As String = CYVIRO.TTInputBox.ShowForm(My.Application.Info.ProductName, My.Resources.Localization.WordScrambleInputMessage, "", False, Nothing, Nothing, Nothing, Nothing, 30, Nothing)
        Dim bDuplicate As Boolean
        ' Only words of 2 to 30 characters are used. Shorter or longer input returns Nothing
        ' without creating a slide.
        If sWord.Length > 1 AndAlso sWord.Length < 31 Then

            ' A new undo entry is opened only once the input is accepted, so a rejected word
            ' leaves the undo history alone.
            PowerPointConvienceMethods.PPStartNewUndoEntry()

            Dim sQuestion As String = ""
            Dim sCorrectAnswer As String = ""

            Dim iPosition As Integer
            Dim iAnswerPosition As Integer
            Randomize()

            ' Even positions are shown in upper case, and letters at odd positions are hidden. For
            ' example, "PLANET" becomes "P_A_E_" with hidden letters "LNT", 0 vowels and 3
            ' consonants. "CAT" becomes "C_T" with hidden letter "A" and 1 vowel.
            For iPosition = 0 To sWord.Length - 1
                If iPosition Mod 2 = 0 Then
                    sQuestion = sQuestion & sWord.Substring(iPosition, 1).ToUpper
                Else
                    ' A non-letter at an odd position, such as a hyphen or a digit, is shown
                    ' rather than hidden, so it never becomes part of an answer.
                    If Char.IsLetter(sWord.Chars(iPosition)) = False Then
                        sQuestion = sQuestion & sWord.Substring(iPosition, 1).ToUpper
                    Else
                        sQuestion = sQuestion & "_"
                        sCorrectAnswer = sCorrectAnswer & sWord.Substring(iPosition, 1).ToUpper

                        ' Vowels and consonants among the hidden letters are counted separately,
                        ' so the distractors can be built with the same mix.
                        If VOWELS.IndexOf(sWord.Substring(iPosition, 1).ToUpper) <> -1 Then
                            iVowels += 1
                        Else
                            iConsonants += 1
                        End If
                    End If
                End If
            Next


            ' A word whose odd positions hold no letters, such as "A1", hides nothing, so there is
            ' nothing to ask and Nothing is returned.
            If sCorrectAnswer.Length = 0 Then Return Nothing

            'Set correct answer
            iCorrect = CInt(Int(4 * Rnd()) + 1)


            Dim sAnswerList As String = ""
            ' The unshuffled hidden letters are kept for comparison. The correct answer is then
            ' replaced by its shuffled, space-separated form, for example "LNT" becoming "N T L".
            asAnswer(0) = sCorrectAnswer
            sCorrectAnswer = ChangeOrder(sCorrectAnswer)

            Dim sBuffer As String
            Dim iVowelPos As Integer
            Dim iConsonantPos As Integer
            Dim iCheck As Integer
            Dim iCheckPos As Integer
            iAnswerPosition = 1
            ' Keeps generating candidates until three distractors have been accepted. A rejected
            ' candidate does not advance iAnswerPosition.
            While iAnswerPosition < 4
                sBuffer = ""
                ' Each candidate has exactly as many random vowels, followed by as many random
                ' consonants, as the hidden letters. Letters may repeat and may match the real
                ' ones.
                For iVowelPos = 1 To iVowels
                    sBuffer = sBuffer & VOWELS.Substring(Int(VOWELS.Length * Rnd()), 1)
                Next

                For iConsonantPos = 1 To iConsonants
                    sBuffer = sBuffer & CONSONANTS.Substring(Int(CONSONANTS.Length * Rnd()), 1)
                Next


                ' Compares the candidate with each earlier letter set. For each set, the inner
                ' loop tests every tail of the candidate, from each start position to the end.
                ' bDuplicate turns True as soon as one tail is missing from that set, which means
                ' the candidate differs.
                For iCheck = 0 To iAnswerPosition - 1
                    bDuplicate = False
                    For iCheckPos = 0 To sBuffer.Length - 1
                        If asAnswer(iCheck).IndexOf(sBuffer.Substring(iCheckPos)) = -1 Then
                            bDuplicate = True
                            Exit For
                        End If
                    Next

                    ' If every tail of the candidate occurs in some earlier set, checking stops
                    ' with bDuplicate False and the candidate is rejected. For example, "LNT"
                    ' against "LNT" finds "LNT", "NT" and "T", so it is rejected. "KNT" fails on
                    ' "KNT" and is accepted.
                    If Not bDuplicate Then Exit For
                Next


                ' The candidate's unshuffled letters are stored before shuffling, so later
                ' candidates are compared with letters rather than with the spaced form.
                If bDuplicate Then
                    asAnswer(iAnswerPosition) = sBuffer
                    sBuffer = ChangeOrder(sBuffer)

                    'Check for duplicates...
                    If sBuffer <> sCorrectAnswer And sAnswerList.IndexOf(sBuffer) = -1 Then
                        ' The correct answer is appended just before the distractor that fills
                        ' position iCorrect. Position 4 is handled after the loop.
                        If iAnswerPosition = iCorrect Then
                            sAnswerList = sAnswerList & vbCrLf & sCorrectAnswer
                        End If

                        sAnswerList = sAnswerList & vbCrLf & sBuffer
                        iAnswerPosition += 1
                    End If
                End If
            End While

            ' The loop's positions only go up to 3, so a correct answer in position 4 is appended
            ' last.
            If iCorrect = 4 Then
                sAnswerList = sAnswerList & vbCrLf & sCorrectAnswer
            End If

            oQuestion.Text = sQuestion
            Dim sAnswers() As String = Split(sAnswerList, vbCrLf)
            ' The list starts with a CRLF, so element 0 of the split is empty and indexes 1 to 4
            ' match the answer positions. The correct one gets NoValue and the others get
            ' Incorrect.
            For iAnswerPosition = 1 To sAnswers.Length - 1
                If iAnswerPosition = iCorrect Then
                    oQuestion.AddAnswer(sAnswers(iAnswerPosition), TTValueType.NoValue)
                Else
                    oQuestion.AddAnswer(sAnswers(iAnswerPosition), TTValueType.Incorrect)
                End If
            Next

            Return CreatePollingSlide(oQuestion, eChartType, bFromImport)
        Else
            Return Nothing
        End If

    End Function

    '******
    ' FUNCTION:	ChangeOrder
    ' 
    ' DESCRIPTION: Returns a changed order string
    '
    ' INPUTS:	Value - string to change order
    '                              
    '
    ' RETURNS:	Changed order string
    '******
    Private Function ChangeOrder(ByVal Value As String) As String
        ' Shuffles the characters and separates them with spaces. Each pass picks a random index
        ' in the remaining string, appends that character after a space, and removes it. For
        ' example, "LNT" might pick N, then L, then T, giving " N L T", which is returned as "N L
        ' T".
        Dim iPosition As Integer
        Dim sReturn As String = ""

        Randomize()

        Try
            While Value.Length > 0
                ' Rnd is below 1, so the index stays between 0 and Length - 1 of the shrinking
                ' string.
                iPosition = CInt(Int(Value.Length * Rnd()))
                sReturn = sReturn & " " & Value.Substring(iPosition, 1)
                Value = Value.Remove(iPosition, 1)
            End While
        Catch ex As Exception
            ' An exception is only written to the console. Whatever was built so far is still
            ' returned.
            Console.WriteLine(ex.ToString())
        End Try

        ' An empty input yields an empty result. Otherwise the leading space added by the first
        ' pick is stripped, so n characters give 2n - 1 characters.
        If sReturn.Length = 0 Then Return sReturn
        Return sReturn.Substring(1)
    End Function

    '******
    ' FUNCTION:	InsertPartLeaderBoard
    ' 
    ' DESCRIPTION: Inserts a participant leaderboard slide into the PowerPoint presentation, sets the initial settings	
    '
    ' INPUTS:	bFromImport- True if from Import
    ' RETURNS:	oTPSlide
    '******
    Public Function InsertPartLeaderBoard(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        ' All leaderboard-style inserts go through CreateLeaderboardSlide, differing only in the
        ' slide type they pass.
        Return CreateLeaderboardSlide(ITPSlide.TPSlideType.ParticipantLeaderboardSlide, bFromImport)
    End Function

    'Racing board takes participant leaderboard data (i.e.
    'a branch of the leaderboard set of code

    ''' <summary>
    ''' Inserts a racing board slide into the PowerPoint presentation, sets the initial settings	
    ''' </summary>
    ''' <param name="bFromImport">True if from Import</param>
    ''' <returns>oTPSlide</returns>
    ''' <remarks></remarks>
    Public Function InsertRacingBoard(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        Return CreateLeaderboardSlide(ITPSlide.TPSlideType.RacingSlide, bFromImport)
    End Function

    'Team winner slide will always be test data
    Public Function InsertTeamWinnerSlide() As ITPSlide
        ' No bFromImport is passed, so the optional default of False applies.
        Return CreateLeaderboardSlide(ITPSlide.TPSlideType.TeamWinnerSlide)
    End Function

    ''' <summary>
    ''' Inserts a team leaderboard slide into the PowerPoint presentation and sets the initial settings	
    ''' </summary>
    ''' <param name="bFromImport">True if from Import</param>
    ''' <returns>oTPSlide</returns>
    ''' <remarks></remarks>
    Public Function InsertTeamLeaderBoard(Optional ByVal bFromImport As Boolean = False) As ITPSlide

        Return CreateLeaderboardSlide(ITPSlide.TPSlideType.TeamLeaderboardSlide, bFromImport)


    End Function

    Public Function InsertTeamMVPBoard(Optional ByVal bFromImport As Boolean = False) As ITPSlide

        Return CreateLeaderboardSlide(ITPSlide.TPSlideType.TeamMVPSlide, bFromImport)

    End Function


    'FastestResponder board takes participant leaderboard data (i.e.
    'a branch of the leaderboard set of code
    ''' <summary>
    ''' Inserts a fastest responders slide into the PowerPoint presentation, sets the initial settings	
    ''' </summary>
    ''' <param name="bFromImport">True if from Import</param>
    ''' <returns>oTPSlide</returns>
    ''' <remarks></remarks>
    Public Function InsertFastestResponders(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        Return CreateLeaderboardSlide(ITPSlide.TPSlideType.FastestResponderSlide, bFromImport)
    End Function

    ''' <summary>
    ''' Creates a ranking and chart slide	
    ''' </summary>
    ''' <param name="oData">Ranking Data</param>
    ''' <returns>ITPSlide</returns>
    ''' <remarks></remarks>
    Public Function InsertRankingChartSlide(ByVal oData As TTRankingData, Optional ByVal bFromImport As Boolean = False) As ITPSlide

        ' The ranking chart is added with no chart type. Its content comes entirely from the
        ' TTRankingData given to SetData.
        Dim oSlide As POWERPOINT.Slide
        Dim oTPRankingChartSlide As TPRankingChartSlide
        Dim eSlideType As ITPSlide.TPSlideType = ITPSlide.TPSlideType.RankingChartSlide
        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE

        oSlide = AddSlide(eSlideType, eChartType)
        ' Tags.Add takes a string, so the Long is converted to its decimal digits, which is the
        ' same form the Create functions write with CStr and which LoadSlide parses back.
        oSlide.Tags.Add("Type", CLng(ITPSlide.TPSlideType.RankingChartSlide))

        oTPRankingChartSlide = New TPRankingChartSlide
        ' The data must be set before PopulateSlide fills the new slide, and SaveSlide then stores
        ' the result on the slide.
        oTPRankingChartSlide.SetData(oData)
        oTPRankingChartSlide.PopulateSlide(oSlide)
        oTPRankingChartSlide.SaveSlide()

        ' Selected directly, with no check for a running slide show as the polling creators make.
        oSlide.Select()
        Return oTPRankingChartSlide

    End Function

    ''' <summary>
    ''' Inserts a demographic comparison slide into the PowerPoint presentation and sets the initial settings	
    ''' </summary>
    ''' <param name="oDemo">Selected Demo</param>
    ''' <param name="bFromImport">True if from Import</param>
    ''' <returns>oTPSlide</returns>
    ''' <remarks></remarks>
    Public Function InsertDemographicComparisonSlide(oDemo As TPDemographicSlide.DemoData, ByVal oSource As TPPollingSlide, Optional ByVal bFromImport As Boolean = False) As ITPSlide

        Dim eSlideType As ITPSlide.TPSlideType
        Dim oSlide As POWERPOINT.Slide
        Dim oTPDemo As TPDemographicSlide

        'added 2015
        eSlideType = ITPSlide.TPSlideType.DemographicComparisonSlide

        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE

        ' The demographic slide is added with no chart type. Its content comes from the chosen
        ' demographic and the source polling slide handed to SetData.
        oSlide = AddSlide(eSlideType, eChartType)

        oSlide.Tags.Add("Type", CLng(ITPSlide.TPSlideType.DemographicComparisonSlide))
        oTPDemo = New TPDemographicSlide()
        oTPDemo.SetData(oDemo, oSource)
        ' For this slide class, InsertSlide is called rather than PopulateSlide, and it runs after
        ' SetData so the data is available.
        oTPDemo.InsertSlide(oSlide)
        oTPDemo.SaveSlide()
        oSlide.Select()

        Return oTPDemo


    End Function

    Public Function InsertResultSlide(oSource As TPPollingSlide, chartType As ITPChart.TpChartType) As ITPSlide
        ' The new slide itself is added with chart type NONE. The chartType argument is only
        ' handed to the result object together with the source slide.
        Dim eSlideType As ITPSlide.TPSlideType = ITPSlide.TPSlideType.MultiChoiceResultSlide
        Dim oSlide As POWERPOINT.Slide
        Dim oTPResultSlide As TPMultiChoiceResultSlide

        'MODIFIED 20120205
        eSlideType = ITPSlide.TPSlideType.MultiChoiceResultSlide

        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE

        oSlide = AddSlide(eSlideType, eChartType)

        oSlide.Tags.Add("Type", CLng(ITPSlide.TPSlideType.MultiChoiceResultSlide))
        oTPResultSlide = New TPMultiChoiceResultSlide()
        ' SetData must come before InsertSlide builds the content, and SaveSlide persists it
        ' afterwards.
        oTPResultSlide.SetData(oSource, chartType)
        oTPResultSlide.InsertSlide(oSlide)
        oTPResultSlide.SaveSlide()
        oSlide.Select()

        Return oTPResultSlide
    End Function

    Public Function InsertComparativeLinkSlide(oPrimary As TPPollingSlide, oSecondary As TPPollingSlide, Optional ByVal bFromImport As Boolean = False) As ITPSlide

        Dim eSlideType As ITPSlide.TPSlideType
        Dim oSlide As POWERPOINT.Slide
        Dim oTPComp As TPComparativeLinkSlide

        'Modified 1/12/2012
        eSlideType = ITPSlide.TPSlideType.ComparativeLinkSlide

        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE


        ' No chart type is requested from AddSlide. Both linked polling slides are handed over
        ' before the content is inserted.
        oSlide = AddSlide(eSlideType, eChartType)

        oSlide.Tags.Add("Type", CLng(ITPSlide.TPSlideType.ComparativeLinkSlide))
        oTPComp = New TPComparativeLinkSlide()
        ' The order of the two arguments decides which slide is primary and which is secondary.
        oTPComp.SetData(oPrimary, oSecondary)
        oTPComp.InsertSlide(oSlide)
        oTPComp.SaveSlide()
        oSlide.Select()

        Return oTPComp
    End Function

    Public Function InsertWordCloudSlide(oPrimary As TPPollingSlide, Optional ByVal bFromImport As Boolean = False) As ITPSlide

        ' This is the standalone WordCloudSlide type, as opposed to WordCloudSlideV2, which
        ' CreatePollingSlide uses for word cloud polling questions.
        Const eSlideType As ITPSlide.TPSlideType = ITPSlide.TPSlideType.WordCloudSlide

        Dim oSlide As POWERPOINT.Slide
        Dim oTPWordCloud As TPWordCloudSlide
        Dim eChartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE

        oSlide = AddSlide(eSlideType, eChartType)

        oSlide.Tags.Add("Type", CLng(ITPSlide.TPSlideType.WordCloudSlide))
        oTPWordCloud = New TPWordCloudSlide()
        ' The word cloud is built from the given polling slide's data before the slide is
        ' populated and saved.
        oTPWordCloud.SetData(oPrimary)
        oTPWordCloud.PopulateSlide(oSlide)
        oTPWordCloud.SaveSlide()
        oSlide.Select()

        Return oTPWordCloud
    End Function

#End Region

#Region "Adding Slides"

    '******
    ' FUNCTION:	AddSlide
    ' 
    ' DESCRIPTION:	Adds a new slide after the current slide of the presentation
    '
    ' INPUTS:	iTPSlideType - type of slide to add
    '			iTPChartType - type of chart to add
    '			oPres - presentation to add the slide to
    '
    ' RETURNS:		oSlide - newly created slide
    '******
    Public Function AddSlide(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPChartType As ITPChart.TpChartType, Optional ByRef oPres As POWERPOINT.Presentation = Nothing) As POWERPOINT.Slide
        Dim iSlideNum As Integer

        ' With no presentation given, one is created if none is open, and then the active
        ' presentation is used. Because the parameter is ByRef, the caller receives the
        ' presentation that was used.
        If oPres Is Nothing Then
            If PPApp().Presentations.count = 0 Then
                oPres = PPApp.Presentations.Add()
            End If
            oPres = PPApp().ActivePresentation
        End If

        'Hack: Click on slide to make sure slides pane is in sync.PowerPoint 2007 seems to lose focus on the slides pane when switching to normal view from dock.
        If PowerPointVersion > 9 Then
            If PPApp.SlideShowWindows.Count = 0 Then
                Try
                    ' Activating the second pane only happens when more than one pane exists. Any
                    ' error is swallowed so the insert still proceeds.
                    If PPApp.ActiveWindow.Panes.Count > 1 Then PPApp.ActiveWindow.Panes(2).Activate()
                Catch ex As Exception
                End Try
            End If
        End If

        ' An empty presentation always gets index 1, without consulting the window or show state.
        If oPres.Slides.Count = 0 Then
            iSlideNum = 1    ' To prevent error on small Presentations
        Else
            ' When authoring, the new slide goes right after the slide in view, so with slide 3
            ' shown it becomes slide 4. With no slide in view it is appended after the last slide.
            If PPApp.SlideShowWindows.Count = 0 Then
                'Insert command button
                If PPApp.ActiveWindow.View.Slide IsNot Nothing Then
                    iSlideNum = PPApp.ActiveWindow.View.Slide.SlideIndex + 1
                Else
                    iSlideNum = PPApp.ActivePresentation.Slides.count + 1
                End If
            Else
                ' A team winner slide takes the current slide's own index, so Slides.Add puts it
                ' in front of the current slide. When the show has finished it uses Count, so in a
                ' 10-slide deck the new slide becomes 10th and the old last slide becomes 11th.
                If iTPSlideType = ITPSlide.TPSlideType.TeamWinnerSlide Then

                    'fix for ResponseWare.When the slide show is finished, View.Slide returns nothing.
                    If PPApp.SlideShowWindows(1).View.State = PpSlideShowState.ppSlideShowDone Then
                        iSlideNum = PPApp.SlideShowWindows(1).Presentation.Slides.count
                    Else
                        iSlideNum = PPApp.SlideShowWindows(1).View.Slide.SlideIndex
                    End If

                Else
                    ' For every other type, a finished show appends after the last slide. Newer
                    ' versions first jump to the last slide, because View.Slide is empty once the
                    ' show is done, and then add one. Older versions use Count + 1 directly.
                    If PPApp.SlideShowWindows(1).View.State = PpSlideShowState.ppSlideShowDone Then

                        'PowerPoint the slideshow is finished, View.Slide returns nothing.
                        'For the .TPS, the accurate indexx should be the total number of slides.
                        'fix for ResponseWare.
                        If PowerPointVersion > POWERPOINT2003 Then
                            PPApp.SlideShowWindows(1).View.GotoSlide(PPApp.SlideShowWindows(1).Presentation.Slides.count, MsoTriState.msoTrue)
                            iSlideNum = PPApp.SlideShowWindows(1).View.Slide.SlideIndex + 1
                        Else
                            iSlideNum = PPApp.SlideShowWindows(1).Presentation.Slides.count + 1
                        End If
                    Else
                        ' During a running show, the new slide goes right after the slide being
                        ' shown.
                        iSlideNum = PPApp.SlideShowWindows(1).View.Slide.SlideIndex + 1
                    End If

                End If
            End If
        End If

        ' Every added slide starts with the title-and-text layout. The slide objects then fill it
        ' in.
        Return oPres.Slides.Add(iSlideNum, POWERPOINT.PpSlideLayout.ppLayoutText)
    End Function

#End Region

#Region "Load Slides"

    '******
    ' FUNCTION: LoadSlide
    ' 
    ' DESCRIPTION:	Returns the appropriate slide for a slide of this type
    '
    ' INPUTS:	oSlide - slide to load
    '
    ' RETURNS:	iTPSlide - slide
    '******
    Public Function LoadSlide(ByRef oSlide As POWERPOINT.Slide, Optional ByVal bAlwaysNew As Boolean = False) As ITPSlide
        Dim oTPSlide As ITPSlide


        Try
            ' The cache check compares COM object references with Is, so it only hits when the
            ' caller passes the same slide instance that the edit slide holds.
            If Not bAlwaysNew Then
                If g_oCurrentEditTPSlide IsNot Nothing AndAlso g_oCurrentEditTPSlide.PowerPointSlide Is oSlide Then

                    'Setting up Undo
                    Return g_oCurrentEditTPSlide
                End If

            End If

            ' A slide without a "Type" tag is a plain PowerPoint slide and yields Nothing.
            If oSlide.Tags.Item("Type") = "" Then
                Return Nothing
            End If

            ' Enum.Parse accepts the decimal string written by the Create functions and also enum
            ' names. A number outside the listed cases parses without error and falls to Case
            ' Else, while non-numeric junk throws and is caught below.
            Dim eType As ITPSlide.TPSlideType = CType(System.Enum.Parse(GetType(ITPSlide.TPSlideType), oSlide.Tags.Item("Type")), ITPSlide.TPSlideType)
            Select Case eType
                Case ITPSlide.TPSlideType.MultiChoiceSlide
                    oTPSlide = New TPMultichoiceSlide()
                Case ITPSlide.TPSlideType.ShortAnswerSlide
                    oTPSlide = New TPShortAnswerSlide()
                Case ITPSlide.TPSlideType.WordCloudSlideV2
                    oTPSlide = New TPWordCloudPollingSlide()
                Case ITPSlide.TPSlideType.HotSpot
                    oTPSlide = New TPHotSpotSlide()
                Case ITPSlide.TPSlideType.NumericSlide
                    oTPSlide = New TPNumericSlide()
                Case ITPSlide.TPSlideType.EssaySlide
                    oTPSlide = New TPEssaySlide()
                Case ITPSlide.TPSlideType.M2MSlide
                    oTPSlide = New TPM2MSlide()
                Case ITPSlide.TPSlideType.TrueFalse
                    oTPSlide = New TPTrueFalseSlide()
                Case ITPSlide.TPSlideType.WagerSlide
                    oTPSlide = New TPWagerSlide()
                Case ITPSlide.TPSlideType.RankingDataSlide
                    oTPSlide = New TPRankingDataSlide()
                Case ITPSlide.TPSlideType.TeamLeaderboardSlide
                    oTPSlide = New TPTeamLeaderboardSlide()
                Case ITPSlide.TPSlideType.ParticipantLeaderboardSlide
                    oTPSlide = New TPParticipantLeaderboardSlide()
                Case ITPSlide.TPSlideType.RacingSlide
                    oTPSlide = New TPTeamRacingBoard()
                Case ITPSlide.TPSlideType.DemographicComparisonSlide
                    oTPSlide = New TPDemographicSlide()
                Case ITPSlide.TPSlideType.ComparativeLinkSlide
                    oTPSlide = New TPComparativeLinkSlide()
                Case ITPSlide.TPSlideType.MultiChoiceResultSlide
                    oTPSlide = New TPMultiChoiceResultSlide()
                Case ITPSlide.TPSlideType.RankingChartSlide
                    oTPSlide = New TPRankingChartSlide()
                Case ITPSlide.TPSlideType.WordCloudSlide
                    oTPSlide = New TPWordCloudSlide()
                Case ITPSlide.TPSlideType.TeamMVPSlide
                    oTPSlide = New TPTeamMVPSlide()
                Case ITPSlide.TPSlideType.FastestResponderSlide
                    oTPSlide = New TPFastestResponderSlide()
                Case ITPSlide.TPSlideType.TeamWinnerSlide
                    oTPSlide = New TPTeamWinnerSlide()
                Case ITPSlide.TPSlideType.RFChannelSlide
                    oTPSlide = New TPRFChannelSlide()
                Case ITPSlide.TPSlideType.ResponseWareSlide
                    oTPSlide = New TPResponseWareSlide()
                ' The PowerPointSlide type, and any type not listed, gives Nothing.
                Case Else
                    Return Nothing
            End Select


            ' The new object reads its own state from the slide. Any exception here, or anywhere
            ' above, also returns Nothing, so a damaged tagged slide looks like a plain slide to
            ' callers.
            oTPSlide.LoadSlide(oSlide)
            Return oTPSlide
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


#End Region

#Region "Create Slides"
    ''' <summary>
    ''' Creates a New Leaderboard slideType, given a polling slidetype
    ''' </summary>
    ''' <param name="iTPSlideType">Definition of slide type to be inserted</param>
    ''' <param name="bFromImport">You must set this to True if called from importing</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateLeaderboardSlide(ByVal iTPSlideType As ITPSlide.TPSlideType, Optional ByVal bFromImport As Boolean = False) As ITPSlide
        Dim oSlide As POWERPOINT.Slide
        Dim oTPSlide As ITPSlide
        ' The slide is added and tagged before the type is checked. For a type not listed, the
        ' added slide remains and Nothing is returned.
        oSlide = AddSlide(iTPSlideType, ITPChart.TpChartType.NONE)
        oSlide.Tags.Add("Type", CStr(CLng(iTPSlideType)))

        Select Case iTPSlideType
            Case ITPSlide.TPSlideType.FastestResponderSlide
                oTPSlide = New TPFastestResponderSlide()
            Case ITPSlide.TPSlideType.TeamMVPSlide
                oTPSlide = New TPTeamMVPSlide()
            Case ITPSlide.TPSlideType.TeamLeaderboardSlide
                oTPSlide = New TPTeamLeaderboardSlide()
            Case ITPSlide.TPSlideType.ParticipantLeaderboardSlide
                oTPSlide = New TPParticipantLeaderboardSlide()
            Case ITPSlide.TPSlideType.RacingSlide
                oTPSlide = New TPTeamRacingBoard()
            Case ITPSlide.TPSlideType.TeamWinnerSlide
                oTPSlide = New TPTeamWinnerSlide()
            Case Else
                Return Nothing
        End Select

        ' Leaderboard-style slides need no question. PopulateSlide fills the slide from the object
        ' itself.
        oTPSlide.PopulateSlide(oSlide)

        ' When authoring, the new slide is selected. During a show, the show jumps to it instead,
        ' since selection applies to the editing window.
        If PPApp.SlideShowWindows.Count = 0 Then
            oSlide.Select()
        Else
            'fix for ResponseWare. GotoSlide
            PPApp.SlideShowWindows(1).View.GotoSlide(oSlide.SlideIndex, MsoTriState.msoTrue)
        End If

        Return oTPSlide

    End Function

    '******
    ' FUNCTION:	CreateNonInteractiveSlide
    ' 
    ' DESCRIPTION:	Creates a non-interactive slide (RF channel or ResponseWare)
    '
    ' INPUTS:		iTPSlideType - type of slide to create
    '
    ' RETURNS:	oTPSlide
    '******

    Public Function CreateNonInteractiveSlide(ByVal iTPSlideType As ITPSlide.TPSlideType) As ITPSlide
        Dim oSlide As POWERPOINT.Slide
        Dim oTPSlide As ITPSlide

        ' The same add-then-tag order as CreateLeaderboardSlide. Only RF channel and the second
        ' non-interactive type are populated.
        oSlide = AddSlide(iTPSlideType, ITPChart.TpChartType.NONE)
        oSlide.Tags.Add("Type", CStr(CLng(iTPSlideType)))

        Select Case iTPSlideType
            Case ITPSlide.TPSlideType.RFChannelSlide
                oTPSlide = New TPRFChannelSlide()
                oTPSlide.PopulateSlide(oSlide)
            Case ITPSlide.TPSlideType.ResponseWareSlide
                oTPSlide = New TPResponseWareSlide()
                oTPSlide.PopulateSlide(oSlide)
            Case Else
                Return Nothing
        End Select


        ' Selected unconditionally. Unlike the polling creators, this does not check whether a
        ' slide show is running.
        oSlide.Select()

        Return oTPSlide

    End Function

    Public Function CreateSpecialPollingSlide(oQuestion As TTQuestion,
                                              iTPChartType As ITPChart.TpChartType,
                                              iTPSlideType As ITPSlide.TPSlideType,
                                              Optional ByVal bFromImport As Boolean = False) As TPPollingSlide
        Dim oSlide As POWERPOINT.Slide
        Dim oTPSlide As TPPollingSlide
        'MODIFIED: 20110217
        'PollingSlide and specific question types may populate charts.
        Select Case iTPSlideType
            Case ITPSlide.TPSlideType.TrueFalse
                oTPSlide = New TPTrueFalseSlide()
            Case ITPSlide.TPSlideType.WagerSlide
                oTPSlide = New TPWagerSlide()
            Case ITPSlide.TPSlideType.RankingDataSlide
                oTPSlide = New TPRankingDataSlide()
            Case Else
                Return Nothing
        End Select

        oSlide = AddSlide(iTPSlideType, iTPChartType)

        oSlide.Tags.Add("Type", CStr(CLng(iTPSlideType)))
        ' The question is attached before PopulateSlide. Then the polling object links question
        ' and slide, and only after that is the chart added.
        oTPSlide.SetQuestion(oQuestion)
        oTPSlide.PopulateSlide(oSlide)

        ' TPPolling registers the question against the slide. CreatePollingSlide does the same,
        ' and ConvertMacPresentation recreates it when missing.
        Dim oPolling As TPPolling = New TPPolling
        oPolling.AddObject(oQuestion, oTPSlide)

        oTPSlide.AddChart(iTPSlideType, iTPChartType, True)

        ' Live charting is tagged only for True/False slides, only when results are set to display
        ' during polling, and only when the running version is not POWERPOINT2007.
        If PowerPointVersion <> POWERPOINT2007 Then
            'ResponseWare does not support Live Charting.
            If iTPSlideType = ITPSlide.TPSlideType.TrueFalse AndAlso g_oSettings.ResultsDisplay = TTTPSettings.ResultsDisplayType.DURING Then
                oSlide.Tags.Add("LiveCharting", "True")
            End If
        End If

        ' Unlike CreatePollingSlide, no AutoOpenPoll tag is written and
        ' LatestInsertedPollingSlideGUID is left unchanged.
        oSlide.Tags.Add("AutoFormatChart", g_oSettings.TPAutoFormatChart)

        ' Imports skip the timer, grid and prompt objects, which are left for the importer to
        ' supply.
        If bFromImport = False Then
            InsertSlideObjects(oSlide)
        End If

        If PPApp.SlideShowWindows.Count > 0 Then
            'fix for ResponseWare. GotoSlide
            PPApp.SlideShowWindows(1).View.GotoSlide(oSlide.SlideIndex, MsoTriState.msoTrue)
        Else
            oSlide.Select()
        End If

        Return oTPSlide

    End Function

    Public Function GetDefaultChartType() As ITPChart.TpChartType
        ' Maps the settings enum onto the chart enum, whose names differ for two cases:
        ' PIE_DISTRIBUTED becomes DISTRIBUTEDPIE and PIE_3D becomes PIE. Any value not listed
        ' falls back to VERTICAL.
        Select Case g_oSettings.TPChartType
            Case TTTPSettings.ChartType.DOUGHNUT
                Return ITPChart.TpChartType.DOUGHNUT
            Case TTTPSettings.ChartType.HORIZONTAL
                Return ITPChart.TpChartType.HORIZONTAL
            Case TTTPSettings.ChartType.OFFSET
                Return ITPChart.TpChartType.OFFSET
            Case TTTPSettings.ChartType.PIE_DISTRIBUTED
                Return ITPChart.TpChartType.DISTRIBUTEDPIE
            Case TTTPSettings.ChartType.RESPONSES_ONLY
                Return ITPChart.TpChartType.RESPONSESONLY
            Case TTTPSettings.ChartType.VERTICAL
                Return ITPChart.TpChartType.VERTICAL
            Case TTTPSettings.ChartType.PIE_3D
                Return ITPChart.TpChartType.PIE
            Case Else
                Return ITPChart.TpChartType.VERTICAL
        End Select
    End Function
    ''' <summary>
    ''' Creates a New polling slide for the given question
    ''' </summary>
    ''' <param name="oQuestion">Question to be placed on the slide</param>
    ''' <param name="iTPChartType">Definition of chart type to be inserted on the slide</param>
    ''' <returns>TPPollingSlide</returns>
    ''' <remarks></remarks>
    Public Function CreatePollingSlide(oQuestion As TTQuestion,
                                       iTPChartType As ITPChart.TpChartType,
                                       Optional ByVal bFromImport As Boolean = False) As TPPollingSlide
        ' The PowerPointSlide starting value never reaches AddSlide, because every branch that
        ' continues overwrites it.
        Dim iTPSlideType As ITPSlide.TPSlideType = ITPSlide.TPSlideType.PowerPointSlide
        Dim oSlide As POWERPOINT.Slide
        Dim oTPSlide As TPPollingSlide

        Select Case oQuestion.TPQuestionType
            ' Ranking questions share the multiple-choice slide class and type, so LoadSlide later
            ' rebuilds them as TPMultichoiceSlide.
            Case TTQuestionType.SingleResponse,
                TTQuestionType.PriorityRanking
                oTPSlide = New TPMultichoiceSlide()
                iTPSlideType = ITPSlide.TPSlideType.MultiChoiceSlide
            Case TTQuestionType.ShortAnswer
                ' The chart type alone decides between the word cloud polling slide and the plain
                ' short answer slide. The word cloud branch also marks the question itself with
                ' IsWordCloud.
                If (iTPChartType = ITPChart.TpChartType.WORDCLOUD) Then
                    oTPSlide = New TPWordCloudPollingSlide()
                    CType(oQuestion, ShortAnswerQuestion).IsWordCloud = True
                    iTPSlideType = ITPSlide.TPSlideType.WordCloudSlideV2
                Else
                    oTPSlide = New TPShortAnswerSlide()
                    iTPSlideType = ITPSlide.TPSlideType.ShortAnswerSlide
                End If
            Case TTQuestionType.HotSpot
                oTPSlide = New TPHotSpotSlide()
                iTPSlideType = ITPSlide.TPSlideType.HotSpot
            Case TTQuestionType.Numeric
                oTPSlide = New TPNumericSlide()
                iTPSlideType = ITPSlide.TPSlideType.NumericSlide
            Case TTQuestionType.Essay
                oTPSlide = New TPEssaySlide()
                iTPSlideType = ITPSlide.TPSlideType.EssaySlide
            Case TTQuestionType.M2M
                oTPSlide = New TPM2MSlide()
                iTPSlideType = ITPSlide.TPSlideType.M2MSlide
                'NOTE MATCHING SLIDE
            Case TTQuestionType.Matching
                ' Matching, and any type not listed, returns Nothing before AddSlide, so no slide
                ' is added.
                Return Nothing
            Case Else
                Return Nothing
        End Select

        oSlide = AddSlide(iTPSlideType, iTPChartType)

        ' The Type tag is stored as the enum's decimal value. It is the key LoadSlide parses to
        ' pick the slide class.
        oSlide.Tags.Add("Type", CStr(CLng(iTPSlideType)))
        oTPSlide.SetQuestion(oQuestion)
        oTPSlide.PopulateSlide(oSlide)

        Dim oPolling As TPPolling = New TPPolling
        oPolling.AddObject(oQuestion, oTPSlide)
        ' Only this creator records the GUID, after the polling object has been registered.
        LatestInsertedPollingSlideGUID = oQuestion.GUID

        oTPSlide.AddChart(iTPSlideType, iTPChartType, True)

        ' Live charting is tagged for every question type here, but only when results display
        ' during polling and the version is not POWERPOINT2007.
        If PowerPointVersion <> POWERPOINT2007 Then 'Condition of ResponseWare.ResponseWare does not support Live Charting.
            If g_oSettings.ResultsDisplay = TTTPSettings.ResultsDisplayType.DURING Then
                oSlide.Tags.Add("LiveCharting", "True")
            End If
        End If

        ' The current AutoOpenPolling and TPAutoFormatChart settings are copied onto the slide, so
        ' the slide keeps the values in force when it was created.
        oSlide.Tags.Add("AutoOpenPoll", g_oSettings.AutoOpenPolling)
        oSlide.Tags.Add("AutoFormatChart", g_oSettings.TPAutoFormatChart)

        ' Imports skip the timer, grid and prompt objects.
        If bFromImport = False Then
            InsertSlideObjects(oSlide)
        End If

        ' During a show, the show jumps to the new slide. When authoring, the slide is selected
        ' instead.
        If PPApp.SlideShowWindows.Count > 0 Then
            'fix for ResponseWare. GotoSlide
            PPApp.SlideShowWindows(1).View.GotoSlide(oSlide.SlideIndex, MsoTriState.msoTrue)
        Else
            oSlide.Select()
        End If

        Return oTPSlide
    End Function

    Private Sub InsertSlideObjects(ByRef oSlide As POWERPOINT.Slide)
        ' Each countdown kind is passed on unchanged. A setting value outside these five adds no
        ' timer.
        Select Case g_oSettings.CountdownTimer
            Case TPCountdownTimer.TpCountdownType.CLOCK
                InsertCountdownTimer(TPCountdownTimer.TpCountdownType.CLOCK, oSlide)
            Case TPCountdownTimer.TpCountdownType.GEMSTONE
                InsertCountdownTimer(TPCountdownTimer.TpCountdownType.GEMSTONE, oSlide)
            Case TPCountdownTimer.TpCountdownType.LETTER
                InsertCountdownTimer(TPCountdownTimer.TpCountdownType.LETTER, oSlide)
            Case TPCountdownTimer.TpCountdownType.SQUARE
                InsertCountdownTimer(TPCountdownTimer.TpCountdownType.SQUARE, oSlide)
            Case TPCountdownTimer.TpCountdownType.FLEXIBLE
                InsertCountdownTimer(TPCountdownTimer.TpCountdownType.FLEXIBLE, oSlide)
        End Select


        ' The response grid is added only when enabled, and only for the three grid kinds listed.
        If g_oSettings.TPResponseGrid Then
            Select Case g_oSettings.TPResponseGridType
                Case TTQuestion.TTResponseGrid.NONRESPONSE
                    InsertGrid(TPPollingSlide.TpGridType.NON_RESPONSE_GRID, oSlide)
                Case TTQuestion.TTResponseGrid.RESPONSE
                    InsertGrid(TPPollingSlide.TpGridType.RESPONSE_GRID, oSlide)
                Case TTQuestion.TTResponseGrid.TABLE
                    InsertGrid(TPPollingSlide.TpGridType.RESPONSE_TABLE, oSlide)
            End Select
        End If

        ' One prompt shape is added for the four listed styles. Any other value adds none.
        Select Case g_oSettings.PromptType
            Case TTTPSettings.PromptTypes.BEVEL
                InsertPrompt(TPPrompts.TpPromptType.BEVEL, oSlide)
            Case TTTPSettings.PromptTypes.EXPLOSION
                InsertPrompt(TPPrompts.TpPromptType.EXPLOSION, oSlide)
            Case TTTPSettings.PromptTypes.MARQUIS
                InsertPrompt(TPPrompts.TpPromptType.MARQUIS, oSlide)
            Case TTTPSettings.PromptTypes.SPEECH
                InsertPrompt(TPPrompts.TpPromptType.SPEECH, oSlide)
        End Select
    End Sub

#End Region

#Region "Mac Support"

    Public Sub ConvertToPictureSlide()
        ' Acts only when the slide being edited is a multiple-choice polling slide that is not
        ' already tagged as a picture slide. The tag test is an exact, case-sensitive comparison
        ' with "True".
        If g_oCurrentEditTPSlide IsNot Nothing AndAlso g_oCurrentEditTPSlide.IsPollingSlide Then
            Dim oPollingSlide As TPPollingSlide = CType(g_oCurrentEditTPSlide, TPPollingSlide)

            If oPollingSlide.SlideType = ITPSlide.TPSlideType.MultiChoiceSlide Then
                Dim oMCSlide As TPMultichoiceSlide = CType(oPollingSlide, TPMultichoiceSlide)

                If oMCSlide.PowerPointSlide.Tags.Item("IsPictureSlide") <> "True" Then
                    oMCSlide.ConvertToPictureSlide(oMCSlide.PowerPointSlide)
                End If
            End If
        End If
    End Sub

#End Region


#Region "Legacy Convert"

    '******
    ' FUNCTION:	ConvertPowerPointSlide
    ' 
    ' DESCRIPTION:	Converts a standard PowerPoint slide into a multiple-choice slide
    '
    ' INPUTS:	ByRef oSlide - slide to be converted
    '           iChartType -  chart type to use for this conversion
    '
    ' RETURNS:		True if the slide was converted
    '******
    Public Function ConvertPowerPointSlide(ByRef oSlide As POWERPOINT.Slide, ByVal iChartType As ITPChart.TpChartType) As Boolean
        ' iCount2: just a counter
        Dim iCount2 As Integer
        Dim bSuccess As Boolean = True

        Dim oTitle As POWERPOINT.Shape = Nothing
        Dim oText As POWERPOINT.Shape = Nothing

        ' Versions before POWERPOINT2007 get the title-and-text layout and later ones the
        ' title-and-content layout, so the slide has the placeholders the loop below expects.
        If ControlModule.PowerPointVersion < POWERPOINT2007 Then
            If oSlide.Layout <> Microsoft.Office.Interop.PowerPoint.PpSlideLayout.ppLayoutText Then
                oSlide.Layout = Microsoft.Office.Interop.PowerPoint.PpSlideLayout.ppLayoutText
            End If
        ElseIf oSlide.Layout <> Microsoft.Office.Interop.PowerPoint.PpSlideLayout.ppLayoutObject Then
            oSlide.Layout = Microsoft.Office.Interop.PowerPoint.PpSlideLayout.ppLayoutObject
        End If

        ' Only the first title-like placeholder and the first body-like placeholder are used. Any
        ' further ones are ignored.
        For Each oQuestionObject As POWERPOINT.Shape In oSlide.Shapes.Placeholders
            Select Case oQuestionObject.PlaceholderFormat.Type
                Case POWERPOINT.PpPlaceholderType.ppPlaceholderTitle,
                     POWERPOINT.PpPlaceholderType.ppPlaceholderCenterTitle,
                     POWERPOINT.PpPlaceholderType.ppPlaceholderVerticalTitle
                    If oTitle Is Nothing Then
                        oTitle = oQuestionObject
                    End If
                Case POWERPOINT.PpPlaceholderType.ppPlaceholderBody,
                     POWERPOINT.PpPlaceholderType.ppPlaceholderSubtitle,
                     POWERPOINT.PpPlaceholderType.ppPlaceholderVerticalBody,
                     POWERPOINT.PpPlaceholderType.ppPlaceholderObject
                    If oText Is Nothing Then
                        oText = oQuestionObject
                        If oText.HasTextFrame Then
                            ' More than ten answer paragraphs aborts the conversion with a warning
                            ' and returns False. The layout change above has already been applied
                            ' by then.
                            If oText.TextFrame.TextRange.Paragraphs.count > 10 Then
                                TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.OnlySupport10AnswersWarning, My.Application.Info.ProductName), MsgBoxStyle.OkOnly, "", Nothing, "OK")
                                Return False
                            Else
                                Dim oTPMCSlide As New TPMultichoiceSlide
                                ' A temporary TPMultichoiceSlide is used only for its helper,
                                ' which removes empty paragraphs before they could become empty
                                ' answers.
                                oTPMCSlide.ClearEmptyParagraphs(oText.TextFrame.TextRange)
                            End If
                        End If
                    End If
            End Select
        Next


        ' A missing title or body placeholder is added. If adding fails, the function returns
        ' False without naming, tagging or converting anything.
        Try
            If oTitle Is Nothing Then
                oTitle = oSlide.Shapes.AddPlaceholder(Microsoft.Office.Interop.PowerPoint.PpPlaceholderType.ppPlaceholderTitle, -1, -1, -1, -1)
            End If
            If oText Is Nothing Then
                oText = oSlide.Shapes.AddPlaceholder(Microsoft.Office.Interop.PowerPoint.PpPlaceholderType.ppPlaceholderBody, -1, -1, -1, -1)
            End If
        Catch ex As Exception
            bSuccess = False
        End Try

        If bSuccess Then
            ' The fixed shape names TPQuestion and TPAnswers mark the question and answer shapes
            ' on the converted slide. Accessible titles are set for screen readers.
            oTitle.Name = "TPQuestion"
            PowerPointConvienceMethods.PPSetShapeTitle(oTitle, My.Resources.AccessibilityText.QuestionText)

            If oTitle.TextFrame.TextRange.Text = "" Then
                ' Empty placeholders get the standard prompts, so the question and answers built
                ' below are never empty.
                oTitle.TextFrame.TextRange.Text = My.Resources.Localization.EnterQuestionText
            End If

            oText.Name = "TPAnswers"
            PowerPointConvienceMethods.PPSetShapeTitle(oText, My.Resources.AccessibilityText.AnswerText)


            If oText.TextFrame.TextRange.Text = "" Then
                oText.TextFrame.TextRange.Text = My.Resources.Localization.EnterAnswerText
            End If


            ' ResponseWare must be reset TextRange properties on existing Question Slides
            oText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNumbered
            'Set numbering scheme to 1 (one) to override possible user numbered slide
            oText.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1

            Dim oQuestion As MultiChoiceQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse)
            QuestionSettings(oQuestion)
            ' ShowResults is forced on after QuestionSettings, overriding the user's default for
            ' converted slides.
            oQuestion.ShowResults = True
            ' CRLF is replaced before CR and LF on their own, so "A" CRLF "B" becomes "A B" with
            ' one space rather than two. Tabs and vertical tabs also become spaces.
            oQuestion.Text = oTitle.TextFrame.TextRange.Text.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbVerticalTab, " ").Replace(vbTab, " ")
            ' Each paragraph of the body text becomes one answer, in paragraph order, flattened to
            ' a single line the same way as the question.
            For iCount2 = 1 To (oText.TextFrame.TextRange.Paragraphs(-1, -1).count)
                oQuestion.AddAnswer(oText.TextFrame.TextRange.Paragraphs(iCount2, -1).Text.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbVerticalTab, " ").Replace(vbTab, " "), TTValueType.NoValue)
            Next

            ' The buffer is sized from the stream position, which is the number of bytes written.
            ' A position of 1200 gives indexes 0 to 1199. The stream is then rewound so Read
            ' copies from the start.
            Dim stream As System.IO.MemoryStream = oQuestion.Parent.SaveQuestionList
            Dim xmlBytes(stream.Position - 1) As Byte
            stream.Position = 0
            stream.Read(xmlBytes, 0, xmlBytes.Length)

            ' The saved question list is decoded as UTF-8 text and stored whole in the
            ' TPQuestionXML tag.
            Dim xmlQuestion As String = Encoding.UTF8.GetString(xmlBytes)

            oSlide.Tags.Add("TPQuestionXML", xmlQuestion)

            stream.Close()
            ' The Type tag is written last, after the XML, so LoadSlide only sees a
            ' multiple-choice slide once its question data is present.
            oSlide.Tags.Add("Type", CStr(CLng(ITPSlide.TPSlideType.MultiChoiceSlide)))

        End If

        Return bSuccess


    End Function
#End Region


#Region "Smart Convert"
    Public Sub ConvertMacPresentation(ByRef oPres As POWERPOINT.Presentation, Optional ByVal conditional As Boolean = False)
        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim oTPSlide As ITPSlide = Nothing
        Dim tpSlideObjects As List(Of iTPSlideObject) = Nothing

        Dim x As Integer
        Dim tpMacroTransfer As New TPCustom
        Dim tpPollingSlide As TPPollingSlide = Nothing
        Dim iReadOnly As Boolean = False
        Dim sReadOnlyShapes As String = ""
        Dim oPPChart As POWERPOINT.Shape = Nothing
        ' The chart type starts as HORIZONTAL or VERTICAL from the settings. It is overwritten
        ' from each converted chart's tag and is not reset between slides.
        Dim eChartType As ITPChart.TpChartType = If(ControlModule.g_oSettings.TPChartType = TTTPSettings.ChartType.HORIZONTAL, ITPChart.TpChartType.HORIZONTAL, ITPChart.TpChartType.VERTICAL)
        Dim sColorType As String = Nothing
        Dim sDefinedColors As String = Nothing
        Dim iLabelFormat As Integer
        Dim iNumberFormat As Integer

        Dim oResults As TTResults = Nothing

        Dim iProgress As Integer
        Dim oProgress As frmProgress
        oProgress = frmProgress.GetForm()
        ' The progress form stays up for the whole loop and is stopped once after it.
        iProgress = oProgress.StartProgress(My.Resources.Localization.ConvertingPresentation, False, False, False)
        IsConvertingPresentation = True
        For iCount = 1 To oPres.Slides.count
            ' Each slide is converted inside its own Try. A failure is logged with the
            ' presentation name and slide number, and the loop moves on to the next slide.
            Try
                'App hung trying to convert a newly downloaded presentation from MyTP
                System.Windows.Forms.Application.DoEvents()

                ' The counter of correct-answer indicator shapes and the read-only data are reset
                ' for each slide.
                x = 0
                iReadOnly = False
                sReadOnlyShapes = ""
                ' A TPHiddenSlide tag equal to "true" in any letter case makes the slide visible
                ' again in the show.
                If oPres.Slides(iCount).Tags.Item("TPHiddenSlide").ToUpper = "True".ToUpper Then
                    oPres.Slides(iCount).SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoFalse

                End If

                If oPres.Slides(iCount).Tags.Item("IsReadOnly").ToUpper = "True".ToUpper Then
                    iReadOnly = True
                End If

                ' LoadSlide may return the cached edit slide object if it wraps this same slide.
                oTPSlide = LoadSlide(oPres.Slides(iCount))
                If oTPSlide IsNot Nothing Then
                    ' Only polling slides that report they need converting are processed here.
                    ' Chart slides are handled in the ElseIf branch.
                    If oTPSlide.IsPollingSlide AndAlso oTPSlide.NeedsConverted Then
                        '' ''need to check every question type
                        tpPollingSlide = CType(oTPSlide, TPPollingSlide)
                        If ControlModule.PowerPointVersion = POWERPOINT2007 Then
                            'ResponseWare does not support Live Charting.
                            tpPollingSlide.PowerPointSlide.Tags.Add("LiveCharting", "False")
                        End If

                        'question
                        oPPChart = GetShape(oTPSlide.PowerPointSlide, "TPChart")
                        'check for a polling object.
                        If GetShape(oTPSlide.PowerPointSlide, "TPPolling") Is Nothing Then
                            Dim tpConvMissingPoll As New TPPolling
                            tpConvMissingPoll.AddObject(tpPollingSlide.Question, tpPollingSlide)
                            oTPSlide = tpPollingSlide
                        End If
                        'chart
                        If oPPChart IsNot Nothing AndAlso oPPChart.Type <> Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject AndAlso oTPSlide.SlideType <> ITPSlide.TPSlideType.WordCloudSlideV2 Then
                            ' The chart's own Type tag becomes the chart type used below to choose
                            ' how results are replayed.
                            eChartType = CLng(oPPChart.Tags.Item("Type"))

                            If oPPChart.Tags.Item("ColorType") <> "" Then
                                sColorType = oPPChart.Tags.Item("ColorType")
                            End If

                            If oPPChart.Tags.Item("DefinedColors") <> "" Then
                                sDefinedColors = oPPChart.Tags.Item("DefinedColors")
                            End If

                            If oPPChart.Tags.Item("LabelFormat") <> "" Then
                                iLabelFormat = CInt(oPPChart.Tags.Item("LabelFormat"))
                            End If

                            If oPPChart.Tags.Item("NumberFormat") <> "" Then
                                iNumberFormat = CInt(oPPChart.Tags.Item("NumberFormat"))
                            End If

                            ' For a text box chart, its font colour is stored as the TextColor tag
                            ' before the shape is converted.
                            If oPPChart.Type = Microsoft.Office.Core.MsoShapeType.msoTextBox Then

                                Dim iColor As String = TPChart.FixColor(oPPChart.TextFrame.TextRange.Font.Color.RGB)
                                oPPChart.Tags.Add("TextColor", iColor)
                                VariableCustomImageChart.ConvertToImageChart(oTPSlide, oPPChart)

                            ElseIf oPPChart.Type = Microsoft.Office.Core.MsoShapeType.msoChart Then
                                ' The colours of a native chart are copied into RGBColors and
                                ' ColorType tags. If reading them fails, the conversion still runs
                                ' with whatever tags already exist.
                                Try
                                    sDefinedColors = VariableCustomImageChart.PullDefinedColorsFromExcelChart(oPPChart.Chart)
                                    oPPChart.Tags.Add("RGBColors", sDefinedColors)
                                    oPPChart.Tags.Add("ColorType", "DEFINED")
                                Catch ex As Exception

                                End Try

                                VariableCustomImageChart.ConvertToImageChart(oTPSlide, oPPChart)

                            Else 'convert everything else to image
                                VariableCustomImageChart.ConvertToImageChart(oTPSlide, oPPChart)
                            End If
                            '' ''colors
                            If oTPSlide.PowerPointSlide.Tags.Item("Results") <> "" Then
                                If eChartType = ITPChart.TpChartType.M2M Then
                                    CType(tpPollingSlide, TPM2MSlide).ShowM2MResults(oTPSlide.PowerPointSlide.Tags.Item("Results"), 0)
                                Else
                                    tpPollingSlide.PopulateChart()
                                    oResults = Nothing
                                    Try
                                        oResults = TTResults.Load(oTPSlide.PowerPointSlide.Tags.Item("Results"))
                                    Catch ex As Exception

                                    End Try
                                    tpPollingSlide.ShowResults(oResults, False)
                                End If

                            Else
                                tpPollingSlide.PopulateChart()
                            End If
                        End If

                        '' ''other shapes
                        Dim tpCountdownConvMacro As TPCountdownTimer = Nothing
                        ' Builds a LF-separated list of every shape name in slide order, such as
                        ' "TPQuestion", LF, "TPAnswers", LF, "TPChart".
                        For iCount2 = 1 To oTPSlide.PowerPointSlide.Shapes.Count
                            'rebuild array
                            If iCount2 = 1 Then
                                sReadOnlyShapes = tpPollingSlide.PowerPointSlide.Shapes(iCount2).Name
                            Else
                                sReadOnlyShapes = sReadOnlyShapes & vbLf & tpPollingSlide.PowerPointSlide.Shapes(iCount2).Name
                            End If


                            If oTPSlide.PowerPointSlide.Shapes(iCount2).Name = "TPCountdown" Then
                                ' Only a single countdown timer object is taken for reinsertion.
                                ' If GetSlideObject returns a different count, no timer is
                                ' reinserted.
                                tpSlideObjects = oTPSlide.GetSlideObject(iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER)
                                If tpSlideObjects.count = 1 Then tpCountdownConvMacro = CType(tpSlideObjects(0), TPCountdownTimer)
                            Else
                                '' ''correct answers
                                If oTPSlide.PowerPointSlide.Shapes(iCount2).Tags.Item("IsCAI").ToUpper = "True".ToUpper Then
                                    x = x + 1
                                    If oTPSlide.PowerPointSlide.Shapes(iCount2).AnimationSettings.Animate = Microsoft.Office.Core.MsoTriState.msoFalse Then
                                        If x > 1 Then
                                            tpMacroTransfer.AddAnimation(tpPollingSlide, oTPSlide.PowerPointSlide.Shapes(iCount2), True)
                                        Else
                                            tpMacroTransfer.AddAnimation(tpPollingSlide, oTPSlide.PowerPointSlide.Shapes(iCount2), False)
                                        End If
                                    End If
                                Else 'other shapes
                                    ' Shapes whose names start with TWHSIShape_ get hotspot
                                    ' indicator animations.
                                    If oTPSlide.PowerPointSlide.Shapes(iCount2).Name.StartsWith("TWHSIShape_") Then
                                        Dim hotSpotIndicator As New HotSpotIndicator
                                        hotSpotIndicator.AddAnimation(tpPollingSlide, oTPSlide.PowerPointSlide.Shapes(iCount2), True)

                                    End If
                                End If
                            End If
                        Next
                        ' The countdown is reinserted only after all shapes have been walked.
                        If tpCountdownConvMacro IsNot Nothing Then tpCountdownConvMacro.ReinsertObject(GetShape(tpPollingSlide.PowerPointSlide, "TPCountdown"), tpPollingSlide.Question, tpPollingSlide)

                        'Need to store this for DeCompiler for slide selection.
                        If iReadOnly Then
                            tpPollingSlide.PowerPointSlide.Tags.Add("ReadOnlyShapeCount", tpPollingSlide.PowerPointSlide.Shapes.Count)
                            tpPollingSlide.PowerPointSlide.Tags.Add("ReadOnlyShapes", sReadOnlyShapes)
                        End If

                    ElseIf oTPSlide.IsChartSlide Then
                        oPPChart = GetShape(oTPSlide.PowerPointSlide, "TPChart")


                        If oPPChart IsNot Nothing Then
                            ' The old chart is renamed first, so the new rectangle can take the
                            ' TPChart name while the old shape still exists. Its position, size
                            ' and all tags, read with 1-based indexes, are copied before the old
                            ' chart is deleted.
                            oPPChart.Name = "__DELETE__"
                            'Special logic for textbox with timer to prevent loading out of Legacy files.

                            Dim newChartTextBox As POWERPOINT.Shape = oTPSlide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, oPPChart.Left, oPPChart.Top, oPPChart.Width, oPPChart.Height)
                            newChartTextBox.Line.Visible = False
                            newChartTextBox.Name = "TPChart"
                            For i As Integer = 1 To oPPChart.Tags.Count
                                newChartTextBox.Tags.Add(oPPChart.Tags.Name(i), oPPChart.Tags.Value(i))
                            Next
                            oPPChart.Delete()
                        End If
                        ' ResetSlide then rebuilds the chart slide around the new TPChart shape.
                        CType(oTPSlide, TPChartSlide).ResetSlide()
                    End If

                End If
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "ConvertMacPresentation " & oPres.Name & " - Slide & " & iCount, ex.Message & vbCrLf & ex.StackTrace)
            End Try
        Next

        oProgress.StopProgress(iProgress)

        ' After the flag is lowered, the first slide is loaded and shown in the settings pane, if
        ' that pane exists.
        IsConvertingPresentation = False
        If oPres.Slides.count > 0 Then
            oTPSlide = LoadSlide(oPres.Slides(1))
            If questionSettingsPane IsNot Nothing Then questionSettingsPane.ShowTPSlide(oTPSlide)
        End If

    End Sub
#End Region

    Public Sub ConvertLegacyPresentation(ByRef oPres As POWERPOINT.Presentation)

        Dim iCount As Integer
        Dim oTPSlide As ITPSlide
        Dim iProgress As Integer
        Dim oProgress As frmProgress
        oProgress = frmProgress.GetForm()

        iProgress = oProgress.StartProgress(My.Resources.Localization.ConvertingPresentation, False, False, False)
        Dim oSession As New TTSession(TTSessionType.Unknown)
        IsConvertingPresentation = True
        For iCount = 1 To oPres.Slides.count
            'App hung trying to convert a newly downloaded presentation from MyTP
            System.Windows.Forms.Application.DoEvents()
            ' Only slides carrying a SlideGUID tag are converted. The SlideType code is
            ' upper-cased, so lower-case codes match too, and unknown codes are skipped.
            If oPres.Slides(iCount).Tags.Item("SlideGUID") <> "" Then
                Select Case oPres.Slides(iCount).Tags.Item("SlideType").ToString.ToUpper
                    'NOTE: SlideType 
                    Case "Q"    'Multiple choice
                        ' A "Q" slide with a RankID tag becomes a ranking data slide, and any
                        ' other "Q" slide becomes multiple choice.
                        If oPres.Slides(iCount).Tags.Item("RankID") <> "" Then
                            Dim oTPPriority As New TPRankingDataSlide
                            oTPPriority.Convert2008Slide(oPres.Slides(iCount))
                            oTPPriority.UpdateSlide()
                        Else
                            Dim oTPMultiChoice As New TPMultichoiceSlide
                            oTPMultiChoice.Convert2008Slide(oPres.Slides(iCount))
                            oTPMultiChoice.UpdateSlide()
                        End If
                    Case "F"    'Free form
                        ' A free-form slide becomes numeric only when NumericResponse is exactly
                        ' "True". Otherwise it becomes a short answer slide.
                        If oPres.Slides(iCount).Tags.Item("NumericResponse") = "True" Then
                            Dim oTPNumeric As New TPNumericSlide
                            oTPNumeric.Convert2008Slide(oPres.Slides(iCount))
                            oTPNumeric.UpdateSlide()
                        Else
                            Dim oTPShortAnswer As New TPShortAnswerSlide
                            oTPShortAnswer.Convert2008Slide(oPres.Slides(iCount))
                            oTPShortAnswer.UpdateSlide()
                        End If
                    Case "E"    'Essay
                        Dim oTPEssay As New TPEssaySlide
                        oTPEssay.Convert2008Slide(oPres.Slides(iCount))
                        oTPEssay.UpdateSlide()
                    Case "M"    'Many2Many
                        Dim oTPM2M As New TPM2MSlide
                        oTPM2M.Convert2008Slide(oPres.Slides(iCount))
                        oTPM2M.UpdateSlide()
                    Case "W"    'Wager
                        Dim oTPWager As New TPWagerSlide
                        oTPWager.Convert2008Slide(oPres.Slides(iCount))
                        oTPWager.UpdateSlide()
                    Case "TR"
                        ' The leaderboard, comparison and ranking chart types are converted
                        ' without an UpdateSlide call, unlike the question types above.
                        Dim oTPTeamRace As New TPTeamRacingBoard
                        oTPTeamRace.Convert2008Slide(oPres.Slides(iCount))
                    Case "T"
                        Dim oTPTeam As New TPTeamLeaderboardSlide
                        oTPTeam.Convert2008Slide(oPres.Slides(iCount))
                    Case "P"
                        Dim oTPPart As New TPParticipantLeaderboardSlide
                        oTPPart.Convert2008Slide(oPres.Slides(iCount))
                    Case "S"
                        Dim oTPFastest As New TPFastestResponderSlide
                        oTPFastest.Convert2008Slide(oPres.Slides(iCount))
                    Case "MVP"
                        Dim oTPMVP As New TPTeamMVPSlide
                        oTPMVP.Convert2008Slide(oPres.Slides(iCount))
                    Case "DC"
                        Dim oTPDemographicComparison As New TPDemographicSlide
                        oTPDemographicComparison.Convert2008Slide(oPres.Slides(iCount))
                    Case "CL"
                        Dim oTPComparisson As New TPComparativeLinkSlide
                        oTPComparisson.Convert2008Slide(oPres.Slides(iCount))
                    Case "R"
                        Dim oTPRanking As New TPRankingChartSlide
                        oTPRanking.Convert2008Slide(oPres.Slides(iCount))


                End Select
            End If
        Next

        oProgress.StopProgress(iProgress)
        ' The ranking chart conversion lists are shared across all slides during the loop. They
        ' are emptied afterwards so the next conversion starts clean.
        Call TPRankingChartSlide.ConversionData.Clear()
        Call TPRankingChartSlide.ConversionItems.Clear()
        IsConvertingPresentation = False
        If oPres.Slides.count > 0 Then
            ' As in ConvertMacPresentation, the first slide is loaded and shown in the settings
            ' pane once conversion ends.
            oTPSlide = LoadSlide(oPres.Slides(1))
            If questionSettingsPane IsNot Nothing Then questionSettingsPane.ShowTPSlide(oTPSlide)

        End If
    End Sub

End Module
