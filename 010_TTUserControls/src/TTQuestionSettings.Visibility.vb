' Keeps a question-settings panel in step with the question object held in oQuestion, in both
' directions. Each Add*Controls method casts that question to its concrete type, switches on the
' controls that suit the type and the host context (m_IsInSessionEditor, bInDraleZa), then calls a
' matching Set*Controls method. HideAllControls switches the same controls back off, and the
' Set*Visibility helpers toggle labels and their inputs as groups. BladePropertyChanged copies
' model changes into single controls while bUpdating is True. The handlers under "Set Properties"
' do the reverse, pushing user edits into the question only while bUpdating is False, so the two
' directions do not trigger each other.
Imports System.Drawing.Drawing2D
Imports Lorvonia.TTSessionLibrary
Partial Public Class TTQuestionSettings
    Inherits UserControl

    'We can't ...
    'just call SetQuestion directly from here because this control can easily be giant and slow. Instead
    'we just set every control's property state to match the event fired by the question in TTSession that was modified.
    'example: Credit property of TTMessage modified, so we eavesdrop here, find the control and set it's state to not dirty.
    'wait for user input from TP, which will hit SetQuestion and make a real command to Session
    Public Sub BladePropertyChanged(propertyName As String)
        ' With no question loaded there is nothing to mirror, so the whole method does nothing.
        If Not oQuestion Is Nothing Then
            ' Only one of these three typed views is filled, chosen by question type, and the
            ' others stay Nothing; each property case below tests its view for Nothing, so an
            ' event that does not fit the current type changes nothing.
            Dim mcQuestion As ITTMultiChoiceQuestion = Nothing
            Dim shortAnswer As ShortAnswerQuestion = Nothing
            Dim numericResponse As NumericResponseQuestion = Nothing
            Select Case oQuestion.TPQuestionType
                Case TTQuestionType.ShortAnswer
                    ' Short answer and numeric questions are read through Base, while multiple
                    ' choice casts the wrapper itself to the interface; if the runtime type does
                    ' not match, CType throws rather than returning Nothing.
                    shortAnswer = CType(oQuestion.Base, ShortAnswerQuestion)
                Case TTQuestionType.Numeric
                    numericResponse = CType(oQuestion.Base, NumericResponseQuestion)
                Case TTQuestionType.SingleResponse, TTQuestionType.MultiResponse
                    mcQuestion = CType(oQuestion, ITTMultiChoiceQuestion)
            End Select
            Dim i As Integer
            ' While bIgnoreBladePropertyChange is set, the event is dropped completely, including
            ' the full rebuild cases.
            If Not bIgnoreBladePropertyChange Then
                ' Setting Checked, Text or SelectedIndex below raises the controls' change
                ' handlers, and each of those returns early while bUpdating is True, so copying a
                ' model change into the UI never sends a new edit back into the question.
                bUpdating = True

                Select Case propertyName

                    'question type changes
                    Case "CorrectText", "AnswerCount", "MatchCount", "QuestionType"
                        ' These properties change the shape of the question (its type or how many
                        ' answers or matches it has), so the panel is rebuilt with SetQuestion
                        ' instead of updating a single control.
                        SetQuestion(oQuestion, _narratives)
                    Case "IsTrue"
                        If Not mcQuestion Is Nothing Then
                            ' IsTrue reads answer index 0 and IsFalse reads index 1; each radio is
                            ' only ever set to checked here, never cleared, and only when its
                            ' answer is Correct.
                            If mcQuestion.Answers(0).ValueType = TTValueType.Correct Then
                                rdoTrue.Checked = True
                            End If
                        End If
                    Case "IsFalse"
                        If Not mcQuestion Is Nothing Then
                            If mcQuestion.Answers(1).ValueType = TTValueType.Correct Then
                                rdoFalse.Checked = True
                            End If
                        End If
                    Case "IsNeither"
                        If Not mcQuestion Is Nothing Then
                            ' No Correct Answer is selected only when neither of the first two
                            ' answers is marked Correct.
                            If mcQuestion.Answers(0).ValueType <> TTValueType.Correct AndAlso mcQuestion.Answers(1).ValueType <> TTValueType.Correct Then
                                rdoNoCorrect.Checked = True
                            End If
                        End If

                    'numeric stuff
                    Case "AccValue"
                        ' The acceptable value is shown only for CorrectAndRange or CorrectOnly;
                        ' for RangeOnly the box is blanked, so no value from an earlier mode is
                        ' left showing.
                        If Not numericResponse Is Nothing AndAlso (numericResponse.NumericValueType = NumericResponseValueType.CorrectAndRange Or numericResponse.NumericValueType = NumericResponseValueType.CorrectOnly) Then
                            tbAcceptableValue.Text = numericResponse.AcceptableValue
                        Else
                            tbAcceptableValue.Text = ""
                        End If

                    Case "MinValue"
                        ' Minimum and maximum follow the reverse rule: they are filled for
                        ' CorrectAndRange or RangeOnly and blanked for CorrectOnly, so a RangeOnly
                        ' question shows min and max with an empty acceptable box.
                        If Not numericResponse Is Nothing AndAlso (numericResponse.NumericValueType = NumericResponseValueType.CorrectAndRange Or numericResponse.NumericValueType = NumericResponseValueType.RangeOnly) Then
                            tbMinimum.Text = numericResponse.MinimumValue
                        Else
                            tbMinimum.Text = ""
                        End If

                    Case "MaxValue"
                        If Not numericResponse Is Nothing AndAlso (numericResponse.NumericValueType = NumericResponseValueType.CorrectAndRange Or numericResponse.NumericValueType = NumericResponseValueType.RangeOnly) Then
                            tbMaximum.Text = numericResponse.MaximumValue
                        Else
                            tbMaximum.Text = ""
                        End If

                    'multiple choice stuff
                    Case "ResponseLimit"
                        If Not mcQuestion Is Nothing Then
                            ' The combo index is the limit minus 2: ResponseLimit 2 selects index
                            ' 0 and ResponseLimit 5 selects index 3. A limit of 1 gives -1, which
                            ' clears the selection.
                            cboResponses.SelectedIndex = mcQuestion.MultichoiceBase.ResponseLimit - 2
                            ' After the combo is synced, the panel is rebuilt, because the
                            ' multi-response controls are shown or hidden depending on
                            ' ResponseLimit in AddMultipleChoiceControls.
                            SetQuestion(oQuestion, _narratives)
                        End If

                    'shortanswer stuff
                    Case "Keywords"
                        If Not shortAnswer Is Nothing Then
                            Dim keywords As String = ""
                            ' Keywords are joined with a trailing separator and the last one is
                            ' trimmed: "cat" and "dog" become "cat;dog;" and then "cat;dog". A
                            ' count of zero leaves an empty string, which empties the box.
                            For i = 0 To shortAnswer.KeywordCount - 1
                                keywords = keywords & shortAnswer.Keywords(i) & ";"
                            Next
                            If keywords.EndsWith(";") Then keywords = keywords.Substring(0, keywords.Length - 1)
                            tbKeywords.Text = keywords
                        End If
                End Select
                ' The flag is cleared only after the whole switch, so the change handlers start
                ' listening again once all mirroring for this event is done.
                bUpdating = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each Set*Visibility helper switches a label and its inputs together, so a caption is never
    ''' shown without its control or the other way round.
    ''' </summary>
    Public Sub SetBulletStyleVisibility(visibility As Boolean)
        lblBulletStyle.Visible = visibility
        cboBulletStyle.Visible = visibility
    End Sub

    ''' <summary>
    ''' These are the controls that only make sense when more than one response is allowed;
    ''' AddMultipleChoiceControls and chkMultipleResponse_CheckedChanged both drive them through
    ''' this one call.
    ''' </summary>
    Public Sub SetMultipleResponseVisibility(visibility As Boolean)
        lblResponses.Visible = visibility
        cboResponses.Visible = visibility
        chkAllowDuplicates.Visible = visibility
    End Sub

    Public Sub SetM2MVisibiilty(visibility As Boolean)
        lblM2MSeconds.Visible = visibility
        lblPollingCycle.Visible = visibility
        cboPollingCycle.Visible = visibility
    End Sub

    Public Sub SetLiveChartingVisibility(visibility As Boolean)
        cboLiveCharting.Visible = visibility
    End Sub

    Public Sub SetCountdownVisibility(visibility As Boolean)
        tbCountdownTime.Visible = visibility
        lblSeconds.Visible = visibility
    End Sub

    ''' <summary>
    ''' lblAnswerValue, pnlAnswerValue and cboCorrectValue are also toggled by SetNumericVisibility,
    ''' so calling SetNumericVisibility(False) after this call hides the shared correct-value
    ''' controls again.
    ''' </summary>
    Public Sub SetKeywordVisibility(visibility As Boolean)
        lblAnswerValue.Visible = visibility
        pnlAnswerValue.Visible = visibility
        cboCorrectValue.Visible = visibility
        lblKeywordText.Visible = visibility
        lblCorrectKeywords.Visible = visibility
        ' This shows the capitalization box with every other keyword control;
        ' AddShortAnswerControls then sets it again based on the keyword count.
        chkEnforceCapitalization.Visible = visibility
        tbKeywords.Visible = visibility
    End Sub

    Public Sub SetTrueFalseVisibility(visibility As Boolean)
        lblCorrectAnswer.Visible = visibility
        rdoNoCorrect.Visible = visibility
        rdoTrue.Visible = visibility
        rdoFalse.Visible = visibility
    End Sub

    ''' <summary>
    ''' This shares the correct-value label, panel and combo with SetKeywordVisibility, and adds the
    ''' acceptable-value and range fields that BladePropertyChanged fills or blanks.
    ''' </summary>
    Public Sub SetNumericVisibility(visibility As Boolean)
        lblAnswerValue.Visible = visibility
        pnlAnswerValue.Visible = visibility
        cboCorrectValue.Visible = visibility
        lblAcceptableValue.Visible = visibility
        lblAcceptableRange.Visible = visibility
        lblMin.Visible = visibility
        lblMax.Visible = visibility
        tbAcceptableValue.Visible = visibility
        tbMinimum.Visible = visibility
        tbMaximum.Visible = visibility
    End Sub


#Region "Visibility"

    ''' <summary>
    ''' Builds the multiple-choice layout. GroupAssignment suppresses anonymity, scoring and answer
    ''' controls, and TrueFalse swaps the answer list for three radios. The host flags decide the
    ''' remaining options. It only switches controls on, so it depends on the panel already being
    ''' hidden.
    ''' </summary>
    Private Sub AddMultipleChoiceControls()
        Dim mcQuestion As ITTMultiChoiceQuestion = Nothing
        Dim multipleChoice As MultiChoiceQuestion = Nothing
        ' CType of a Nothing oQuestion gives Nothing, which the test below catches; a non-null
        ' question that does not implement the interface throws here.
        mcQuestion = CType(oQuestion, ITTMultiChoiceQuestion)

        If mcQuestion IsNot Nothing Then
            ' Every visibility decision below reads this MultiChoiceQuestion view of the base
            ' question.
            multipleChoice = CType(mcQuestion.Base, MultiChoiceQuestion)
            'Exclude from grading only shows if Group Assignment is NOT enabled
            If m_IsInSessionEditor AndAlso Not multipleChoice.GroupAssignment Then
                pnlExcludeFromGrading.Visible = True
            End If

            ' The convert panel needs all of these to hold together: session editor, a single- or
            ' multi-response type, no group assignment, not true/false and not anonymous.
            If m_IsInSessionEditor AndAlso (multipleChoice.TPQuestionType = TTQuestionType.SingleResponse OrElse multipleChoice.TPQuestionType = TTQuestionType.MultiResponse) AndAlso Not multipleChoice.GroupAssignment AndAlso Not multipleChoice.TrueFalse AndAlso Not multipleChoice.Anonymous Then
                pnlConvert.Visible = True
            End If

            ' The grouping button is set from GroupAssignment directly, so it can be turned on or
            ' off here; most controls below are only ever turned on.
            btnGroupingOptions.Visible = multipleChoice.GroupAssignment
            btnQuestionOptions.Visible = True

            'Bullet style is shown for multipleChoice, True/False, Survey
            SetBulletStyleVisibility(True)

            'Show Anonymous or Allow Multiple Answers
            If Not multipleChoice.GroupAssignment Then
                chkAnonymous.Visible = True
                If Not multipleChoice.TrueFalse Then
                    chkMultipleResponse.Visible = True
                    ' With ResponseLimit 3, the response-count combo, allow-duplicates and
                    ' all-or-nothing boxes appear; with ResponseLimit 1 they stay hidden and the
                    ' first-response-only box is shown further down.
                    If multipleChoice.ResponseLimit > 1 Then
                        SetMultipleResponseVisibility(True)
                        chkAllOrNothing.Visible = True
                    End If
                End If
            Else
                ' Group assignment hides the anonymous box and also skips the scoring and answer
                ' sections below.
                chkAnonymous.Visible = False
            End If

            'SHOW SCORING
            If Not multipleChoice.GroupAssignment Then
                btnScoringOptions.Visible = True
                ' Advanced scoring is offered only for regular multiple choice that does not score
                ' all or nothing.
                If Not multipleChoice.TrueFalse AndAlso Not multipleChoice.AllOrNothingScoring Then chkShowAdvancedScoring.Visible = True
            End If

            'SHOW ANSWERS
            If Not multipleChoice.GroupAssignment Then
                If Not multipleChoice.TrueFalse Then
                    ' Regular multiple choice gets the answer list from AddMCAnswers; true/false
                    ' uses the three radios instead.
                    AddMCAnswers()
                Else
                    SetTrueFalseVisibility(True)
                End If
            End If

            'SHOW SEND FEEDBACK
            If bInDraleZa Then chkAutomaticallyOpenPolling.Visible = True

            'SHOW Show Results: OPTION
            chkShowResults.Visible = True
            ' Live charting is offered only inside DraleZa and only when results are shown.
            If bInDraleZa AndAlso multipleChoice.ShowResults Then SetLiveChartingVisibility(True)

            'FIRST RESPONSE ONLY
            If multipleChoice.ResponseLimit = 1 Then chkFirstResponseOnly.Visible = True

            'SHOW ANSWER FEEDBACK
            If Not multipleChoice.GroupAssignment And Not bInDraleZa Then
                ' The caption is set for each type because the same checkbox is reused with
                ' different text for short answer and numeric questions.
                chkCorrectAnswerIndicator.Text = My.Resources.Localization.CorrectAnswerIndicator
                chkCorrectAnswerIndicator.Visible = True
            End If

            'SHOW COUNDOWN
            If Not bInDraleZa Then
                chkCountdownTimer.Visible = True
                ' The seconds box appears only when the timer is already on, and only outside
                ' DraleZa, where the timer checkbox itself is offered.
                If multipleChoice.CountdownTimer Then SetCountdownVisibility(True)
            End If

            'SHOW RESPONSE Grid
            chkResponseGrid.Visible = True
            ' The response-grid checkbox is always shown, while its mode combo appears only when a
            ' grid mode other than None is stored.
            If multipleChoice.ResponseGrid <> TTQuestion.TTResponseGrid.None Then cboResponseGrid.Visible = True
            ' Values are filled only after visibility has been decided for the whole layout.
            SetMultipleChoiceControls()
        End If
    End Sub

    Private Sub AddShortAnswerControls()

        Dim shortAnswer As ShortAnswerQuestion = Nothing

        ' Short answer reads through Base; a Nothing result skips the whole layout.
        shortAnswer = CType(oQuestion.Base, ShortAnswerQuestion)

        If Not shortAnswer Is Nothing Then

            'BEGIN VISIBILITY
            'SHOW
            If m_IsInSessionEditor Then
                pnlExcludeFromGrading.Visible = True
            End If
            btnQuestionOptions.Visible = True

            chkAnonymous.Visible = True

            'SHOW CORRECT VALUE
            btnScoringOptions.Visible = True
            SetKeywordVisibility(True)
            ' This overrides the box that SetKeywordVisibility just showed: with a KeywordCount of
            ' 0 it is hidden, and with any keyword it stays visible.
            If shortAnswer.KeywordCount > 0 Then
                chkEnforceCapitalization.Visible = True
            Else
                chkEnforceCapitalization.Visible = False
            End If


            'SHOW SEND FEEDBACK
            If bInDraleZa Then
                chkAutomaticallyOpenPolling.Visible = True
            End If

            'SHOW Show Results: OPTION
            chkShowResults.Visible = True
            If bInDraleZa AndAlso oQuestion.Base.ShowResults Then
                SetLiveChartingVisibility(True)
            End If


            'FIRST RESPONSE ONLY
            chkFirstResponseOnly.Visible = True

            'SHOW ANSWER FEEDBACK
            chkCorrectAnswerIndicator.Text = My.Resources.Localization.ShowCorrectKeyword
            ' Word-cloud short answers hide the correct-keyword indicator; all other short answers
            ' show it with the keyword caption.
            chkCorrectAnswerIndicator.Visible = Not shortAnswer.IsWordCloud

            'SHOW COUNDOWN
            If Not bInDraleZa Then
                chkCountdownTimer.Visible = True
                If shortAnswer.CountdownTimer Then SetCountdownVisibility(True)
            End If

            'SHOW RESPONSE Grid
            chkResponseGrid.Visible = True
            If shortAnswer.ResponseGrid <> TTQuestion.TTResponseGrid.None Then cboResponseGrid.Visible = True


            'END VISIBILITY
            SetShortAnswerControls()
        End If
    End Sub

    Private Sub AddNumericControls()

        Dim numericResponse As NumericResponseQuestion = Nothing

        ' Numeric questions follow the short-answer layout, but they always show the answer
        ' indicator and use the numeric value fields instead of keywords.
        numericResponse = CType(oQuestion.Base, NumericResponseQuestion)

        If Not numericResponse Is Nothing Then

            'BEGIN VISIBILTY
            If m_IsInSessionEditor Then
                pnlExcludeFromGrading.Visible = True
            End If
            btnQuestionOptions.Visible = True

            chkAnonymous.Visible = True

            'SHOW CORRECT VALUE
            SetNumericVisibility(True)

            'SHOW SCORING BUTTON
            btnScoringOptions.Visible = True

            'SHOW SEND FEEDBACK
            If bInDraleZa Then
                chkAutomaticallyOpenPolling.Visible = True
            End If

            'SHOW Show Results: OPTION
            chkShowResults.Visible = True
            If bInDraleZa AndAlso oQuestion.Base.ShowResults Then
                SetLiveChartingVisibility(True)
            End If

            'FIRST RESPONSE ONLY
            chkFirstResponseOnly.Visible = True

            'SHOW ANSWER FEEDBACK
            chkCorrectAnswerIndicator.Text = My.Resources.Localization.ShowCorrectAnswer
            ' Unlike short answer, numeric questions have no word-cloud case, so the indicator is
            ' always offered.
            chkCorrectAnswerIndicator.Visible = True

            'SHOW COUNDOWN
            If Not bInDraleZa Then
                chkCountdownTimer.Visible = True
                If numericResponse.CountdownTimer Then SetCountdownVisibility(True)
            End If

            'SHOW RESPONSE Grid
            chkResponseGrid.Visible = True
            ' Same rule as the other types: the grid combo appears only for a stored grid mode
            ' other than None.
            If numericResponse.ResponseGrid <> TTQuestion.TTResponseGrid.None Then cboResponseGrid.Visible = True


            'END VISIBILITY
            SetNumericControls()
        End If
    End Sub

    Private Sub AddHotSpotControls()

        Dim hotSpot As HotSpotQuestion = Nothing

        ' Hot spot shows no exclude-from-grading panel and no bullet style, and it turns
        ' first-response-only off explicitly.
        hotSpot = CType(oQuestion.Base, HotSpotQuestion)

        If Not hotSpot Is Nothing Then

            'BEGIN VISIBILTY
            btnQuestionOptions.Visible = True

            chkAnonymous.Visible = True

            'SHOW CORRECT VALUE
            btnScoringOptions.Visible = True

            'SHOW SEND FEEDBACK
            If bInDraleZa Then
                chkAutomaticallyOpenPolling.Visible = True
            End If

            'SHOW Show Results: OPTION
            chkShowResults.Visible = True
            If bInDraleZa AndAlso oQuestion.Base.ShowResults Then
                SetLiveChartingVisibility(True)
            End If

            'FIRST RESPONSE ONLY
            chkFirstResponseOnly.Visible = False

            'SHOW COUNDOWN
            If Not bInDraleZa Then
                chkCountdownTimer.Visible = True
                If hotSpot.CountdownTimer Then SetCountdownVisibility(True)
            End If

            'SHOW RESPONSE Grid
            chkResponseGrid.Visible = True
            If oQuestion.Base.ResponseGrid <> TTQuestion.TTResponseGrid.None Then cboResponseGrid.Visible = True

            'END VISIBILITY
            SetBaseControls()

            ' Hot spot uses one of two panels: pnlHotSpot when InDraleZa is true, otherwise
            ' pnlEditorHotSpot.
            If InDraleZa Then
                pnlHotSpot.Visible = True
                ' The stored property is compared with the exact string "True"; any other value
                ' selects the after-polling entry.
                If oQuestion.Base.TTProperty("LiveCharting") = "True" Then
                    cboLiveCharting.SelectedItem = My.Resources.Localization.DuringPolling
                Else
                    cboLiveCharting.SelectedItem = My.Resources.Localization.AfterPolling
                End If
            Else
                pnlEditorHotSpot.Visible = True
            End If

        End If

    End Sub

    Private Sub AddEssayControls()
        Dim essay As EssayQuestion = Nothing

        ' Essay questions get no scoring, results or answer-feedback controls, only the general
        ' options, timer and grid.
        essay = CType(oQuestion.Base, EssayQuestion)

        If Not essay Is Nothing Then
            btnQuestionOptions.Visible = True

            chkAnonymous.Visible = True

            If bInDraleZa Then
                chkAutomaticallyOpenPolling.Visible = True
            End If

            chkFirstResponseOnly.Visible = True

            'SHOW COUNDOWN
            If Not bInDraleZa Then
                chkCountdownTimer.Visible = True
                If essay.CountdownTimer Then SetCountdownVisibility(True)
            End If

            'SHOW RESPONSE Grid
            chkResponseGrid.Visible = True
            If oQuestion.Base.ResponseGrid <> TTQuestion.TTResponseGrid.None Then cboResponseGrid.Visible = True

            SetBaseControls()
        End If

    End Sub

    Private Sub AddPriorityRankingControls()

        Dim priorityRank As MultiChoiceQuestion = Nothing

        ' Priority ranking is stored as a MultiChoiceQuestion, so it reads the same ResponseLimit,
        ' ShowResults and timer fields as multiple choice.
        priorityRank = CType(oQuestion.Base, MultiChoiceQuestion)

        If Not priorityRank Is Nothing Then

            btnQuestionOptions.Visible = True

            'SHOW ANSWER OPTIONS
            chkAnonymous.Visible = True
            SetBulletStyleVisibility(True)

            ' Priority ranking is always multi-response, so the box is checked and hidden rather
            ' than offered to the user.
            chkMultipleResponse.Checked = True
            chkMultipleResponse.Visible = False
            lblResponseWeights.Visible = False
            ' The weights panel is sized to the options button before
            ' AddPriorityRankingResponseWeights fills it, and its label stays hidden until the
            ' weights are added.
            pnlResponseWeights.Width = btnQuestionOptions.Width

            AddPriorityRankingResponseWeights()
            lblResponseWeights.Visible = True

            ' The response-count controls are always shown for priority ranking, whatever the
            ' current ResponseLimit is.
            SetMultipleResponseVisibility(True)

            'SHOW SEND FEEDBACK
            If bInDraleZa Then
                chkAutomaticallyOpenPolling.Visible = True
            End If

            'SHOW Show Results: OPTION
            chkShowResults.Visible = True
            If bInDraleZa AndAlso priorityRank.ShowResults Then
                SetLiveChartingVisibility(True)
            End If

            If Not bInDraleZa Then
                ' First-response-only appears only outside DraleZa and only for a ResponseLimit of
                ' 1.
                If priorityRank.ResponseLimit = 1 Then
                    chkFirstResponseOnly.Visible = True
                End If
                chkCountdownTimer.Visible = True
                If priorityRank.CountdownTimer Then SetCountdownVisibility(True)
            End If

            'SHOW RESPONSE Grid
            chkResponseGrid.Visible = True
            If priorityRank.ResponseGrid <> TTQuestion.TTResponseGrid.None Then cboResponseGrid.Visible = True

            SetPriorityRankingControls()


        End If

    End Sub

    Private Sub AddMatchingControls()

        Dim matching As MatchingQuestion = Nothing

        ' Matching always offers all-or-nothing scoring, and advanced scoring only when
        ' all-or-nothing is off.
        matching = CType(oQuestion.Base, MatchingQuestion)

        If Not matching Is Nothing Then

            'BEGIN VISIBILITY
            If m_IsInSessionEditor Then
                pnlExcludeFromGrading.Visible = True
            End If

            btnQuestionOptions.Visible = True

            chkAnonymous.Visible = True

            SetBulletStyleVisibility(True)

            chkAllOrNothing.Visible = True

            btnScoringOptions.Visible = True
            If Not matching.AllOrNothingScoring Then
                chkShowAdvancedScoring.Visible = True
            Else
                chkShowAdvancedScoring.Visible = False
            End If

            ' AddMatches builds the match rows before the results, timer and grid options are
            ' shown.
            AddMatches()

            'SHOW Show Results: OPTION
            chkShowResults.Visible = True

            ' Unlike the other types, matching shows the countdown whether or not the panel runs
            ' in DraleZa.
            chkCountdownTimer.Visible = True
            If matching.CountdownTimer Then SetCountdownVisibility(True)

            'SHOW RESPONSE Grid
            chkResponseGrid.Visible = True
            If matching.ResponseGrid <> TTQuestion.TTResponseGrid.None Then cboResponseGrid.Visible = True
            'END VISIBILITY
            SetMatchingControls()

        End If

    End Sub

    ''' <summary>
    ''' M2M shows only the polling-cycle controls and then hands off to SetM2MControls.
    ''' </summary>
    Private Sub AddM2MControls()
        SetM2MVisibiilty(True)
        SetM2MControls()
    End Sub

    ''' <summary>
    ''' Hides the controls that the Add*Controls methods switch on, plus the option panels behind
    ''' the scoring, polling and grouping buttons and the no-question label; chkUseInCompetition,
    ''' chkSaveToParticipantList and the group name box are not touched here.
    ''' </summary>
    Private Sub HideAllControls()
        btnScoringOptions.Visible = False
        pnlScoringOptions.Visible = False

        btnPollingOptions.Visible = False
        pnlPollingOptions.Visible = False

        SetKeywordVisibility(False)

        chkEnforceCapitalization.Visible = False


        pnlMatching.Visible = False
        avAnswers.Visible = False

        SetTrueFalseVisibility(False)

        SetNumericVisibility(False)

        chkShowAdvancedScoring.Visible = False

        SetM2MVisibiilty(False)

        SetLiveChartingVisibility(False)
        cboLiveCharting.Visible = False

        chkAutomaticallyOpenPolling.Visible = False

        chkFirstResponseOnly.Visible = False

        SetCountdownVisibility(False)
        chkCountdownTimer.Visible = False
        cboResponseGrid.Visible = False
        chkResponseGrid.Visible = False
        chkCorrectAnswerIndicator.Visible = False

        chkShowResults.Visible = False

        btnQuestionOptions.Visible = False

        avAnswers.Visible = False

        pnlResponseWeights.Visible = False
        SetMultipleResponseVisibility(False)
        chkMultipleResponse.Visible = False

        SetBulletStyleVisibility(False)

        btnGroupingOptions.Visible = False
        pnlGroupingOptions.Visible = False

        pnlConvert.Visible = False
        pnlExcludeFromGrading.Visible = False

        ' The no-question label is hidden too, so any caller that needs it must show it again
        ' after this call.
        lblNoQuestionSelected.Visible = False

        chkAllOrNothing.Visible = False

        chkSpeedScoring.Visible = False

        pnlHotSpot.Visible = False
        pnlEditorHotSpot.Visible = False
    End Sub
#End Region

#Region "Set Properties"

    'SurveyQuestion, MultiChoiceQuestion, TrueFalse only

    Private Sub tbGroupName_LostFocus(sender As Object, e As System.EventArgs) Handles tbGroupName.LostFocus
        ' Every handler in this region returns early while bUpdating is True, so only real user
        ' input reaches the question.
        If Not bUpdating Then
            ' The trimmed text is written back into the box, so the box shows exactly what was
            ' stored before SaveSlide is raised.
            tbGroupName.Text = Trim(tbGroupName.Text)
            SetGroupName(tbGroupName.Text)
            RaiseEvent SaveSlide()
        End If
    End Sub

    Private Sub chkUseInCompetition_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkUseInCompetition.CheckedChanged
        If Not bUpdating Then
            SetUseInCompetition(chkUseInCompetition.Checked)
            RaiseEvent SaveSlide()
        End If
    End Sub

    Private Sub chkSaveToParticipantList_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkSaveToParticipantList.CheckedChanged
        If Not bUpdating Then
            SetSaveToParticipantList(chkSaveToParticipantList.Checked)
            RaiseEvent SaveSlide()
        End If
    End Sub

    Private Sub chkAnonymous_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkAnonymous.CheckedChanged
        If Not bUpdating Then
            ' Unlike the neighbouring handlers, this one raises no SaveSlide after the change.
            SetAnonymous(chkAnonymous.Checked)
        End If
    End Sub

    'Almost all types
    Private Sub cboBulletStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBulletStyle.SelectedIndexChanged
        If Not bUpdating Then
            ' Styles are chosen by the visible item text, so the item strings must match these
            ' literals exactly.
            Dim bullet As TTBulletStyle = TTBulletStyle.ALPHA_UPPER

            ' Styles are matched by the visible item text. Any text not listed keeps the ALPHA_UPPER
            ' default, so renaming a list item silently maps it to that style.
            Select Case cboBulletStyle.Text
                Case "a, b, c, d"
                    bullet = TTBulletStyle.ALPHA_LOWER
                Case "i, ii, iii, iv"
                    bullet = TTBulletStyle.ROMAN_LOWER
                Case "1, 2, 3, 4"
                    bullet = TTBulletStyle.NUMERIC
                Case "A, B, C, D"
                    bullet = TTBulletStyle.ALPHA_UPPER
                Case "I, II, III, IV"
                    bullet = TTBulletStyle.ROMAN_UPPER
                Case "0, 1, 2, 3"
                    bullet = TTBulletStyle.NUMERIC_ZERO
                Case Else
                    'do nothing
            End Select

            SetBulletStyle(bullet)
            ' After the style is stored, the panel is rebuilt with SetQuestion.
            SetQuestion(oQuestion, _narratives)
        End If

    End Sub

    'mc, poll, pr, truefalse, checkboxmatch
    Private Sub chkMultipleResponse_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkMultipleResponse.CheckedChanged
        If Not bUpdating Then
            ' Checking the box hides and unchecks first-response-only and shows all-or-nothing;
            ' unchecking does the reverse but leaves the all-or-nothing checked state as it was.
            If chkMultipleResponse.Checked Then
                SetMultipleResponseVisibility(True)
                chkFirstResponseOnly.Checked = False
                chkFirstResponseOnly.Visible = False
                chkAllOrNothing.Visible = True
            Else
                SetMultipleResponseVisibility(False)
                chkFirstResponseOnly.Visible = True
                chkAllOrNothing.Visible = False
            End If

            ' The current count, duplicates and all-or-nothing values are sent even when
            ' multi-response is being turned off.
            SetMultipleResponse(chkMultipleResponse.Checked, cboResponses.SelectedItem, chkAllowDuplicates.Checked, chkAllOrNothing.Checked)
        End If
    End Sub

    Private Sub cboResponses_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboResponses.SelectedIndexChanged
        If Not bUpdating Then
            SetMultipleResponse(chkMultipleResponse.Checked, cboResponses.SelectedItem, chkAllowDuplicates.Checked, chkAllOrNothing.Checked)
        End If
    End Sub

    'mc, poll, pr
    Private Sub chkAllowDuplicates_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowDuplicates.CheckedChanged
        If Not bUpdating Then
            If oQuestion IsNot Nothing Then
                ' The parent is marked dirty before the model is changed, even if the cast below
                ' does not apply.
                oQuestion.Parent.MakeDirty()

                Dim mc As ITTMultiChoiceQuestion = Nothing
                Dim q As MultiChoiceQuestion = Nothing

                mc = CType(oQuestion, ITTMultiChoiceQuestion)


                If mc IsNot Nothing Then
                    q = CType(mc.Base, MultiChoiceQuestion)

                    ' AllowDuplicates is written to the model only while multi-response is
                    ' checked, but SetMultipleResponse still receives the checkbox value either
                    ' way.
                    If chkMultipleResponse.Checked Then
                        q.AllowDuplicates = chkAllowDuplicates.Checked
                    End If
                End If

                SetMultipleResponse(chkMultipleResponse.Checked, cboResponses.SelectedItem, chkAllowDuplicates.Checked, chkAllOrNothing.Checked)
            End If
        End If
    End Sub

    Private Sub pnlAnswerValue_Paint(sender As Object, e As PaintEventArgs) Handles pnlAnswerValue.Paint
        ' The answer-value panel is painted with a top-to-bottom gradient between
        ' CorrectValueBackColor1 and CorrectValueBackColor2.
        Dim gradientMode As LinearGradientMode = LinearGradientMode.Vertical

        ' Create a linear gradient brush on the bounding rectangle.
        Dim linGrBrush As New System.Drawing.Drawing2D.LinearGradientBrush(pnlAnswerValue.ClientRectangle, CorrectValueBackColor1, CorrectValueBackColor2, gradientMode)

        ' Draw a filled rectangle to the screen using the LinearGradientBrush.
        e.Graphics.FillRectangle(linGrBrush, pnlAnswerValue.ClientRectangle)

        'this draws a 1px line along the top of the panel in color #A9A9A9
        ' and a 1px line along the bottom in color #939393
        System.Windows.Forms.ControlPaint.DrawBorder(e.Graphics, pnlAnswerValue.ClientRectangle, Color.Transparent, 0, ButtonBorderStyle.None, Color.FromArgb(169, 169, 169), 1, ButtonBorderStyle.Solid, Color.Transparent, 0, ButtonBorderStyle.None, Color.FromArgb(147, 147, 147), 1, ButtonBorderStyle.Solid)

        'dispose of the linear gradient brush
        linGrBrush.Dispose()

    End Sub

    'MC, PR, textmatch??
    Private Sub chkAllOrNothing_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllOrNothing.CheckedChanged
        If Not bUpdating Then
            If oQuestion IsNot Nothing Then
                oQuestion.Parent.MakeDirty()

                Dim mc As ITTMultiChoiceQuestion = Nothing
                Dim q As MultiChoiceQuestion = Nothing

                mc = CType(oQuestion, ITTMultiChoiceQuestion)

                If mc IsNot Nothing Then
                    q = CType(mc.Base, MultiChoiceQuestion)
                    ' Priority ranking keeps multi-response checked and hidden, but it is also
                    ' named here, so its all-or-nothing setting is always written.
                    If chkMultipleResponse.Checked OrElse mc.TPQuestionType = TTQuestionType.PriorityRanking Then
                        q.AllOrNothingScoring = chkAllOrNothing.Checked
                        If q.TPQuestionType = TTQuestionType.PriorityRanking Then
                            ' For priority ranking, the response count comes from the model's
                            ' ResponseLimit rather than the combo, and multi-response is always
                            ' passed as True.
                            SetMultipleResponse(True, q.ResponseLimit, chkAllowDuplicates.Checked, chkAllOrNothing.Checked)
                        Else
                            SetMultipleResponse(chkMultipleResponse.Checked, cboResponses.SelectedItem, chkAllowDuplicates.Checked, chkAllOrNothing.Checked)
                        End If
                    End If

                End If

            End If
        End If
    End Sub

    Private Sub tbCorrectValue_LostFocus(sender As Object, e As System.EventArgs) Handles tbCorrectValue.LostFocus
        ' Empty text is ignored, so clearing the box keeps the previously stored correct value and
        ' raises no save.
        If Not bUpdating AndAlso tbCorrectValue.Text <> "" Then
            SetCorrect(tbCorrectValue.Text)
            RaiseEvent SaveSlide()
        End If
    End Sub

    Private Sub tbIncorrectValue_LostFocus(sender As Object, e As System.EventArgs) Handles tbIncorrectValue.LostFocus
        ' The incorrect value follows the same rule: a cleared box leaves the stored value
        ' unchanged.
        If Not bUpdating AndAlso tbIncorrectValue.Text <> "" Then
            SetIncorrect(tbIncorrectValue.Text)
            RaiseEvent SaveSlide()
        End If
    End Sub

    Private Sub chkSpeedScoring_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkSpeedScoring.CheckedChanged
        If Not bUpdating Then
            ' Speed scoring is stored and then SaveSlide is raised, like the other scoring
            ' options.
            SetSpeedScoring(chkSpeedScoring.Checked)
            RaiseEvent SaveSlide()
        End If
    End Sub

#End Region

End Class
