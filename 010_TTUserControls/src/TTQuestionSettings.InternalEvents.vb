' Carries user edits from the question settings control into the current question's underlying
' model and tells listeners about them. Most setters check oQuestion, mark its parent session
' dirty, write one setting onto the question object behind oQuestion.Base, and for some settings
' raise an event with the new value. The bIgnoreBladePropertyChange flag is set only while those
' events are raised. Other handlers keep the z-order and tab order of the settings panels, fill
' and track the narrative combo, forward hot spot button clicks and convert or zero the scoring of
' a question. FauxPanel paints a gradient background for a panel.
Imports Lorvonia.TTSessionLibrary

Imports Lorvonia.TTSessionLibrary.MultiChoiceQuestion
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Lorvonia.TTSessionLibrary.TT
Imports System.Drawing.Drawing2D

Partial Public Class TTQuestionSettings
    Inherits System.Windows.Forms.UserControl

    'THIS CONTROL RAISES INTERNAL EVENTS THAT ARE USED TO BLADE BASED ON USER INTERACTIONS WITH THE SETTINGS CONTROL
    'SO IF YOU START DIDDLING AND ADD OR TAKE AWAY ANY OF THESE EVENTS, STAY FOCUSED, DUDE

#Region "Internal events"


    ''' <summary>
    ''' Chooses the numeric mode from which strings are filled. All empty gives None, only the
    ''' acceptable value gives CorrectOnly, both bounds without a value gives RangeOnly, and all
    ''' three give CorrectAndRange. Any other mix, such as a minimum without a maximum, matches none
    ''' of these lines and keeps the prior mode. For example, "5","","" selects CorrectOnly, stores
    ''' 5 and raises only QuestionAccValue.
    ''' </summary>
    Private Sub SetNumericResponse(ByVal sAcceptableValue As String, ByVal sMinimum As String, ByVal sMaximum As String)
        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()
            Dim oNumeric As NumericResponseQuestion = DirectCast(oQuestion.Base, NumericResponseQuestion)

            If oNumeric IsNot Nothing Then

                If sAcceptableValue = "" And sMinimum = "" And sMaximum = "" Then oNumeric.NumericValueType = NumericResponseValueType.None
                If sAcceptableValue <> "" And sMinimum = "" And sMaximum = "" Then oNumeric.NumericValueType = NumericResponseValueType.CorrectOnly
                If sAcceptableValue = "" And sMinimum <> "" And sMaximum <> "" Then oNumeric.NumericValueType = NumericResponseValueType.RangeOnly
                If sAcceptableValue <> "" And sMinimum <> "" And sMaximum <> "" Then oNumeric.NumericValueType = NumericResponseValueType.CorrectAndRange

                ' The flag stays True for the whole block of raises below and is cleared only
                ' after the last one, so any code reading bIgnoreBladePropertyChange while
                ' handling these events sees it set.
                bIgnoreBladePropertyChange = True
                ' In None mode all three events carry empty strings. The numbers already stored on
                ' the question are not changed.
                If oNumeric.NumericValueType = NumericResponseValueType.None Then
                    RaiseEvent QuestionAccValue("")
                    RaiseEvent QuestionMinValue("")
                    RaiseEvent QuestionMaxValue("")
                Else
                    If oNumeric.NumericValueType = NumericResponseValueType.CorrectOnly Or oNumeric.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                        oNumeric.AcceptableValue = CDbl(sAcceptableValue)
                        ' The event takes a String, so the parsed double is raised in its
                        ' converted form rather than as typed; for example, an input of "5.0" is
                        ' raised as "5".
                        RaiseEvent QuestionAccValue(oNumeric.AcceptableValue)
                    End If

                    If oNumeric.NumericValueType = NumericResponseValueType.RangeOnly Or oNumeric.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                        oNumeric.MinimumValue = CDbl(sMinimum)
                        oNumeric.MaximumValue = CDbl(sMaximum)
                        RaiseEvent QuestionMinValue(oNumeric.MinimumValue)
                        RaiseEvent QuestionMaxValue(oNumeric.MaximumValue)

                    End If
                End If

                bIgnoreBladePropertyChange = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' A limit above one also clears chkFirstResponseOnly. A limit of one or less leaves that box
    ''' as it is.
    ''' </summary>
    Private Sub SetPriorityRankingResponses(ByVal responses As Integer)

        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()
            DirectCast(oQuestion.Base, PriorityRankingQuestion).ResponseLimit = responses

            If responses > 1 Then
                chkFirstResponseOnly.Checked = False
            End If

        End If

    End Sub

    Private Sub SetPriorityRankingAllowDuplicates(ByVal allowDuplicates As Boolean)

        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()
            DirectCast(oQuestion.Base, PriorityRankingQuestion).AllowDuplicates = allowDuplicates
        End If

    End Sub

    Private Sub SetResponseWeight(ByVal number As Integer, ByVal weight As Integer)

        ' Only weight slots 0 through 9 are written. Any other number is ignored and the session
        ' is not marked dirty.
        If number >= 0 And number < 10 Then

            oQuestion.Parent.MakeDirty()
            DirectCast(oQuestion.Base, PriorityRankingQuestion).ResponseWeight(number) = weight

        End If

    End Sub

    ''' <summary>
    ''' Maps the two radio buttons onto the first two answers: answer 0 stands for True and answer 1
    ''' for False. With neither button checked, both answers become NoValue. Exactly one of the
    ''' three True, False or Neither events is raised to match the state.
    ''' </summary>
    Private Sub SetTrueFalse()

        If oQuestion IsNot Nothing Then

            oQuestion.Parent.MakeDirty()

            Dim oMC As ITTMultiChoiceQuestion = TryCast(oQuestion, ITTMultiChoiceQuestion)

            If oMC IsNot Nothing Then

                If rdoTrue.Checked Then
                    oMC.Answers(0).ValueType = TTValueType.Correct
                    oMC.Answers(1).ValueType = TTValueType.Incorrect
                    RaiseEvent QuestionIsTrue()
                ElseIf rdoFalse.Checked Then
                    oMC.Answers(1).ValueType = TTValueType.Correct
                    oMC.Answers(0).ValueType = TTValueType.Incorrect
                    RaiseEvent QuestionIsFalse()
                Else
                    oMC.Answers(0).ValueType = TTValueType.NoValue
                    oMC.Answers(1).ValueType = TTValueType.NoValue
                    RaiseEvent QuestionIsNeither()
                End If
            End If

        End If
    End Sub


    ''' <summary>
    ''' The group name, competition and participant list setters share one pattern: mark the session
    ''' dirty, then write a single value onto the underlying MultiChoiceQuestion.
    ''' </summary>
    Private Sub SetGroupName(ByVal groupName As String)

        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()
            Dim oMC As ITTMultiChoiceQuestion = DirectCast(oQuestion, ITTMultiChoiceQuestion)
            If oMC IsNot Nothing Then
                DirectCast(oMC.Base, MultiChoiceQuestion).GroupName = groupName
            End If
        End If
    End Sub

    Private Sub SetUseInCompetition(ByVal competition As Boolean)

        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()
            Dim oMC As ITTMultiChoiceQuestion = DirectCast(oQuestion, ITTMultiChoiceQuestion)
            If oMC IsNot Nothing Then
                DirectCast(oMC.Base, MultiChoiceQuestion).Team = competition
            End If
        End If
    End Sub

    Private Sub SetSaveToParticipantList(ByVal participantList As Boolean)

        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()
            Dim oMC As ITTMultiChoiceQuestion = DirectCast(oQuestion, ITTMultiChoiceQuestion)
            If oMC IsNot Nothing Then
                DirectCast(oMC.Base, MultiChoiceQuestion).IncludeinParticipantList = participantList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turning all-or-nothing on unchecks advanced scoring and removes every per-match override, so
    ''' no match keeps a score of its own. Turning it off only makes the advanced scoring checkbox
    ''' visible and leaves its checked state alone.
    ''' </summary>
    Private Sub UpdateMatchingAllOrNothing(ByVal enabled As Boolean)

        If oQuestion IsNot Nothing Then

            oQuestion.Parent.MakeDirty()
            Dim oMatching As MatchingQuestion = DirectCast(oQuestion.Base, MatchingQuestion)
            If oMatching IsNot Nothing Then
                oMatching.AllOrNothingScoring = enabled
                If oMatching.AllOrNothingScoring Then
                    chkShowAdvancedScoring.Checked = False
                    ClearMatchingAdvancedPoints()
                Else
                    chkShowAdvancedScoring.Visible = True
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Does not mark the session dirty itself. UpdateMatchingAllOrNothing marks it before calling
    ''' this.
    ''' </summary>
    Private Sub ClearMatchingAdvancedPoints()
        If oQuestion IsNot Nothing Then
            Dim oMatching As MatchingQuestion = TryCast(oQuestion.Base, MatchingQuestion)
            If oMatching IsNot Nothing Then
                For i As Integer = 0 To oMatching.MatchCount - 1
                    oMatching.Match(i).UnsetOverride()
                Next
            End If
        End If
    End Sub


    Private Sub SetMatchingAdvancedScoring(ByVal enabled As Boolean)
        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()
            Dim oMatching As MatchingQuestion = TryCast(oQuestion.Base, MatchingQuestion)
            If oMatching IsNot Nothing Then
                ' Finds the controls for each match by name. Match c lives in panel "pnlMatch" &
                ' (c + 1), because + binds tighter than &, so match 0 uses pnlMatch1, cboMatch1
                ' and tbPointsPerMatch1. Any control that is not found is skipped.
                For c As Integer = 0 To oMatching.MatchCount - 1
                    Dim pnlMatch As CYVIRO.TTDoubleBufferedPanel = pnlMatching.Controls("pnlMatch" & c + 1)
                    If pnlMatch IsNot Nothing Then
                        Dim cboMatch As ComboBox = pnlMatch.Controls("cboMatch" & c + 1)
                        If cboMatch IsNot Nothing Then
                            ' The combo is set to 80 wide while the points box is shown beside it
                            ' and to 145 when the box is hidden.
                            If enabled Then
                                cboMatch.Width = 80
                            Else
                                cboMatch.Width = 145
                            End If
                        End If
                        Dim tbPointsPerMatch As CYVIRO.TTNumericBox = pnlMatch.Controls("tbPointsPerMatch" & c + 1)
                        If tbPointsPerMatch IsNot Nothing Then
                            tbPointsPerMatch.Visible = enabled
                            If enabled Then
                                ' An overridden match shows its own score. Otherwise the box is
                                ' emptied and shows the question's Correct score as placeholder
                                ' text, so an empty box stands for the shared score.
                                If oMatching.Match(c).IsOverriden Then
                                    tbPointsPerMatch.Text = oMatching.Match(c).Score
                                Else
                                    tbPointsPerMatch.Text = ""
                                    tbPointsPerMatch.PlaceHolderText = oMatching.ScoringInfo.Correct
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dirty mark comes before the index check, so an answer index outside 0 to AnswerCount - 1
    ''' still marks the session dirty but changes nothing else. The match keeps its own text and
    ''' HTML, and only its answer is replaced. The correct-text summary is then rebuilt for all
    ''' matches and raised.
    ''' </summary>
    Private Sub SetMatch(ByVal matchIndex As Integer, ByVal answerIndex As Integer)

        If oQuestion IsNot Nothing Then

            oQuestion.Parent.MakeDirty()
            Dim oMC As ITTMultiChoiceQuestion = TryCast(oQuestion, ITTMultiChoiceQuestion)

            If oMC IsNot Nothing Then

                Dim oMatching As MatchingQuestion = TryCast(oMC.Base, MatchingQuestion)

                If oMatching IsNot Nothing AndAlso answerIndex >= 0 AndAlso answerIndex < oMC.AnswerCount Then
                    Dim oAnswer As TTAnswer = oMC.Answers(answerIndex)
                    oMatching.SetMatch(matchIndex, oMatching.Match(matchIndex).Text, oMatching.Match(matchIndex).HTML, oAnswer)
                    bIgnoreBladePropertyChange = True
                    RaiseEvent QuestionCorrectText(GetMatchingCorrectText(oMC))
                    bIgnoreBladePropertyChange = False
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' An empty box, or a value equal to the question's Correct score, removes the override and
    ''' shows that score as placeholder, so the shared value is never stored as an override. For
    ''' example, with Correct at 10, typing 10 clears the box and typing 7 stores an override of 7.
    ''' </summary>
    Private Sub SetPointsPerMatch(ByVal matchIndex As Integer, ByVal tbPointsPerMatch As CYVIRO.TTNumericBox)
        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()
            Dim oMatching As MatchingQuestion = TryCast(oQuestion.Base, MatchingQuestion)
            If oMatching IsNot Nothing Then
                If tbPointsPerMatch.Text = "" Then
                    oMatching.Match(matchIndex).UnsetOverride()
                    tbPointsPerMatch.PlaceHolderText = oMatching.ScoringInfo.Correct
                Else
                    If CDbl(tbPointsPerMatch.Text) = oMatching.ScoringInfo.Correct Then
                        oMatching.Match(matchIndex).UnsetOverride()
                        tbPointsPerMatch.PlaceHolderText = oMatching.ScoringInfo.Correct
                        tbPointsPerMatch.Text = ""
                    Else
                        oMatching.Match(matchIndex).SetOverride(CDbl(tbPointsPerMatch.Text))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one bullet per match, joined by "; ", naming the answer that match points to. Answers
    ''' are compared by reference with Is. When no answer is that same object, the bullet for index
    ''' 0 is used. For example, matches pointing at answers 2 and 0 give GetBullet(2) &amp; "; "
    ''' &amp; GetBullet(0).
    ''' </summary>
    Private Function GetMatchingCorrectText(ByVal oMC As ITTMultiChoiceQuestion) As String

        Dim returnValue As String = ""
        Dim oMatching As MatchingQuestion = TryCast(oMC.Base, MatchingQuestion)

        For i As Integer = 0 To oMatching.MatchCount - 1
            If returnValue <> "" Then returnValue &= "; "
            ' With no answers this loop does not run, and that match adds nothing but its
            ' separator.
            For j As Integer = 0 To oMC.AnswerCount - 1
                If oMC.Answers(j) Is oMatching.Match(i).Answer Then
                    returnValue &= oMatching.GetBullet(j)
                    Exit For
                ElseIf j = oMC.AnswerCount - 1 Then
                    returnValue &= oMatching.GetBullet(0)
                End If
            Next
        Next

        Return returnValue

    End Function


    Private Sub SetM2MPollingCycle(ByVal numSeconds As Integer)

        If oQuestion IsNot Nothing Then
            oQuestion.Parent.MakeDirty()

            Dim m2mQuestion As M2MQuestion = DirectCast(oQuestion, M2MQuestion)
            ' PeriodLength is kept in milliseconds, so a cycle of 5 seconds is stored as 5000.
            m2mQuestion.PeriodLength = numSeconds * 1000

        End If

    End Sub


#End Region

    Private Sub cboLiveCharts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLiveCharting.SelectedIndexChanged

        Dim selectedItem As Object = cboLiveCharting.SelectedItem

        ' The selected item is compared with the two localized strings. "After polling" stores
        ' "False" and "during polling" stores "True"; any other item leaves LiveCharting
        ' unchanged.
        If selectedItem = My.Resources.Localization.AfterPolling Then
            oQuestion.Base.TTProperty("LiveCharting") = "False"
        ElseIf selectedItem = My.Resources.Localization.DuringPolling Then
            oQuestion.Base.TTProperty("LiveCharting") = "True"
        End If

    End Sub

    'Disable all TT Question settings except the Picture, Grid and Video settings when in Session editor
    Private Sub ToggleSettingsForSessionEditor()
        'Toggling is same as setting enabled to not m_IsInSessionEditor.
        'But I felt more confused that way.
        Dim toggle As Boolean = Not m_IsInSessionEditor

        'Question Options
        chkAnonymous.Enabled = toggle

        'Multiple Response Options
        cboBulletStyle.Enabled = toggle
        chkMultipleResponse.Enabled = toggle
        cboResponses.Enabled = toggle
        chkAllowDuplicates.Enabled = toggle
        chkSpeedScoring.Enabled = toggle
        chkUseInCompetition.Enabled = toggle
        chkSaveToParticipantList.Enabled = toggle

        'Polling Options
        cboPollingCycle.Enabled = toggle

        'Toggle all other Polling settings
        For Each pollingOptionControl As Control In pnlPollingOptions.Controls
            ' Every control in the polling panel follows the toggle except one named exactly
            ' "TTButton".
            If pollingOptionControl.Name <> "TTButton" Then
                pollingOptionControl.Enabled = toggle
            End If
        Next

        'Hot Spot Questions
        'No other options to toggle for Hot-Spot question
    End Sub

    ''' <summary>
    ''' Only when the prompt returns OK does the question become a group assignment. The trimmed
    ''' entry becomes its group name, and every answer gets 0 points and NoValue before the question
    ''' is scored again. oQuestion is cleared before QuestionTypeChanged is raised, so this control
    ''' holds no question when listeners react.
    ''' </summary>
    Private Sub btnConvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConvert.Click

        Dim MC As MultiChoiceQuestion = DirectCast(oQuestion.Base, MultiChoiceQuestion)
        Dim groupName As String = Nothing
        If CYVIRO.TTInputBox.ShowFormWithPrompt(My.Resources.Localization.ConvertToDemographic, My.Resources.Localization.ConvertToDemoWarning, My.Resources.Localization.ConvertToDemoPrompt, groupName, True, Me.ParentForm, Nothing, My.Resources.Localization.Convert, Nothing, 20, Nothing) = Windows.Forms.DialogResult.OK Then
            MC.GroupAssignment = True
            MC.GroupName = Trim(groupName)
            For Each oAnswer As TTAnswer In MC.Answers
                oAnswer.SetPoints(0)
                oAnswer.ValueType = TTValueType.NoValue
            Next
            MC.Score()
            oQuestion = Nothing
            RaiseEvent QuestionTypeChanged()
        End If
    End Sub

    Private Sub btnExcludeFromGrading_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExcludeFromGrading.Click
        ' The five scored types have their correct and incorrect values zeroed both in the text
        ' boxes and through SetCorrect and SetIncorrect.
        If oQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse oQuestion.TPQuestionType = TTQuestionType.MultiResponse OrElse oQuestion.TPQuestionType = TTQuestionType.ShortAnswer OrElse oQuestion.TPQuestionType = TTQuestionType.Numeric OrElse oQuestion.TPQuestionType = TTQuestionType.Matching Then
            tbCorrectValue.Text = 0
            tbIncorrectValue.Text = 0
            SetCorrect(0)
            SetIncorrect(0)
        End If
        If oQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse oQuestion.TPQuestionType = TTQuestionType.MultiResponse Then
            Dim MC As MultiChoiceQuestion = DirectCast(oQuestion.Base, MultiChoiceQuestion)
            ' True/false and group-assignment questions keep their all-or-nothing setting and
            ' answers. Other single and multiple response questions drop all-or-nothing and reset
            ' the answer list.
            If Not (MC.TrueFalse OrElse MC.GroupAssignment) Then
                chkAllOrNothing.Checked = False
                avAnswers.ResetAnswers()
            End If
        End If
        If oQuestion.TPQuestionType = TTQuestionType.Matching Then
            chkAllOrNothing.Checked = False
            ' Points boxes sit one level down, inside each child panel of pnlMatching. They are
            ' found by a name containing "tbPointsPerMatch" and by type. Each is set to "0" and
            ' passed to PointsPerMatchChanged so the value reaches the question.
            For Each ctl As Control In pnlMatching.Controls
                For Each subCtl As Control In ctl.Controls
                    If subCtl.Name.Contains("tbPointsPerMatch") Then
                        If TypeOf (subCtl) Is CYVIRO.TTNumericBox Then
                            Dim tb As CYVIRO.TTNumericBox = DirectCast(subCtl, CYVIRO.TTNumericBox)
                            tb.Text = "0"
                            PointsPerMatchChanged(tb, Nothing)
                        End If
                    End If
                Next
            Next
        End If
        If oQuestion.TPQuestionType = TTQuestionType.ShortAnswer OrElse oQuestion.TPQuestionType = TTQuestionType.Numeric Then
            ' Short answer and numeric questions select the first entry of cboCorrectValue.
            cboCorrectValue.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Expanding or collapsing any of the four section buttons raises SettingsPaneChanged.
    ''' </summary>
    Private Sub pnlGroupingOptions_ExpandedChanged() Handles btnQuestionOptions.ExpandedChanged, btnPollingOptions.ExpandedChanged, btnScoringOptions.ExpandedChanged, btnGroupingOptions.ExpandedChanged
        RaiseEvent SettingsPaneChanged()
    End Sub

    Private Sub oQuestion_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles oQuestion.PropertyChanged
        ' Only a "ResponseGrid" change is acted on; it reapplies the grid from the underlying
        ' question.
        If e.PropertyName = "ResponseGrid" Then
            SetResponseGrid(oQuestion.Base)
        End If
    End Sub

    ''' <summary>
    ''' Moves the control to z-order position index in pnlMain and gives it a TabIndex of Count -
    ''' index, so tab numbers fall as z-order positions rise. It then advances index for the next
    ''' call. For example, if pnlMain holds 12 controls, the first call puts its control at position
    ''' 0 with TabIndex 12.
    ''' </summary>
    Private Sub ResetIndex(ByVal control As Control, ByRef index As Integer)
        pnlMain.Controls.SetChildIndex(control, index)
        control.TabIndex = pnlMain.Controls.Count - index
        index += 1
    End Sub

    ''' <summary>
    ''' Rebuilds the same fixed order whenever pnlMain or one of three section buttons changes
    ''' visibility. Each section's panel is placed just before its button, and the narrative panel
    ''' always takes position 0.
    ''' </summary>
    Private Sub pnlMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMain.VisibleChanged, btnScoringOptions.VisibleChanged, btnPollingOptions.VisibleChanged, btnGroupingOptions.VisibleChanged
        Dim index As Integer = 0
        ResetIndex(TtTskPnlNarrative, index)
        ResetIndex(pnlScoringOptions, index)
        ResetIndex(btnScoringOptions, index)
        ResetIndex(pnlPollingOptions, index)
        ResetIndex(btnPollingOptions, index)
        ResetIndex(pnlQuestionOptions, index)
        ResetIndex(btnQuestionOptions, index)
        ResetIndex(pnlGroupingOptions, index)
        ResetIndex(btnGroupingOptions, index)
        ResetIndex(pnlConvert, index)
        ResetIndex(pnlExcludeFromGrading, index)
        ResetIndex(lblNoQuestionSelected, index)
    End Sub


    ''' <summary>
    ''' Signatures of the control's events. The ones with a String parameter carry values such as
    ''' the numeric values and the matching summary built above.
    ''' </summary>
    Public Delegate Sub SaveSlideEventHandler()
    Public Delegate Sub AnswerValueChangeEventHandler()
    Public Delegate Sub BulletStyleChangedEventHandler(ByVal newStyle As Lorvonia.TTSessionLibrary.TTBulletStyle)
    Public Delegate Sub ResponseLimitChangedEventHandler()
    Public Delegate Sub QuestionKeywordsEventHandler(ByVal sVal As String)
    Public Delegate Sub QuestionAccValueEventHandler(ByVal sVal As String)
    Public Delegate Sub QuestionMinValueEventHandler(ByVal sVal As String)
    Public Delegate Sub QuestionMaxValueEventHandler(ByVal sVal As String)
    Public Delegate Sub QuestionIsTrueEventHandler()
    Public Delegate Sub QuestionIsFalseEventHandler()
    Public Delegate Sub QuestionIsNeitherEventHandler()
    Public Delegate Sub QuestionCorrectTextEventHandler(ByVal sCorrectText As String)
    Public Delegate Sub QuestionTypeChangedEventHandler()
    Public Delegate Sub AddHotSpotEventHandler()
    Public Delegate Sub EditHotSpotEventHandler()
    Public Delegate Sub ClearHotSpotsEventHandler()
    Public Delegate Sub NarrativeEventHandler(ByVal narr As String)
    Public Delegate Sub SettingsPaneChangedEventHandler()

    ''' <summary>
    ''' The three hot spot buttons only forward their clicks as events. No hot spot state is changed
    ''' here.
    ''' </summary>
    Private Sub btnAddHotSpot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddHotSpot.Click
        RaiseEvent AddHotSpot()
    End Sub

    Private Sub btnClearHotSpots_Click(sender As Object, e As EventArgs) Handles btnClearHotSpots.Click
        RaiseEvent ClearHotSpots()
    End Sub

    Private Sub btnEditHotSpot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditHotSpot.Click
        RaiseEvent EditHotSpot()
    End Sub

    ''' <summary>
    ''' The selection handler is detached while the combo is refilled and its selection is set, so
    ''' loading neither stores a narrative nor raises Narrative. It is attached again at the end.
    ''' Each title is added only once, so a later narrative with a repeated title is skipped,
    ''' including for the selection check.
    ''' </summary>
    Private Sub loadNarrativesOnCombo()
        RemoveHandler Me.cmbNarratives.SelectedIndexChanged, AddressOf cmbNarratives_SelectedIndexChanged
        cmbNarratives.Items.Clear()
        Dim selectedNarrativeTitle As String = String.Empty
        If Me.oQuestion IsNot Nothing Then
            For Each narr As TTNarrative In oQuestion.Base.Parent.Narratives
                If Not (cmbNarratives.Items.Contains(narr.title)) Then
                    cmbNarratives.Items.Add(narr.title)
                    ' When the cast fails, ?. makes the comparison Nothing instead of throwing,
                    ' and If treats a result of Nothing as False.
                    Dim isQuestionSelectedNarr = (TryCast(Me.oQuestion, TTQuestion)?.NarrativeGUID = narr.GUID)
                    Dim isVersionedSelectedNarr = (TryCast(Me.oQuestion, TTVersionedQuestion)?.NarrativeGUID = narr.GUID)
                    If isQuestionSelectedNarr OrElse isVersionedSelectedNarr Then
                        selectedNarrativeTitle = narr.title
                    End If
                End If
            Next
        End If

        ' With no matching narrative, an empty title is assigned here and no item is selected.
        cmbNarratives.SelectedItem = selectedNarrativeTitle
        AddHandler Me.cmbNarratives.SelectedIndexChanged, AddressOf cmbNarratives_SelectedIndexChanged

    End Sub

    Private Sub cmbNarratives_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Looks up the first narrative with the selected title, matching the one-per-title list in
        ' the combo. Its GUID is stored on the question and its title is raised, and then the
        ' whole control is reloaded through SetQuestion.
        Dim selectedGuid As Guid = Me.oQuestion.Base.Parent.Narratives.Find(Function(s As TTNarrative) s.title = cmbNarratives.SelectedItem).GUID
        Dim selectedNarrativeTitle As String = Me.oQuestion.Base.Parent.Narratives.Find(Function(s As TTNarrative) s.title = cmbNarratives.SelectedItem).title

        Me.oQuestion.Base.NarrativeGUID = selectedGuid
        Me.oQuestion.Parent.MakeDirty()
        RaiseEvent Narrative(selectedNarrativeTitle)
        SetQuestion(Me.oQuestion, _narratives)
    End Sub

    ''' <summary>
    ''' Checking shows the combo and selects its first narrative. If that narrative is already
    ''' selected, the selection does not change, so Narrative is raised here directly. Otherwise the
    ''' change goes through cmbNarratives_SelectedIndexChanged.
    ''' </summary>
    Private Sub cbkNarratives_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbkNarratives.CheckedChanged
        Dim narrativeCheckBox As System.Windows.Forms.CheckBox = DirectCast(sender, System.Windows.Forms.CheckBox)
        Me.cmbNarratives.Visible = narrativeCheckBox.Checked
        If (cbkNarratives.Checked And cmbNarratives.Items.Count > 0) Then
            If cmbNarratives.SelectedItem = cmbNarratives.Items(0) Then
                RaiseEvent Narrative(cmbNarratives.SelectedItem)
            Else
                cmbNarratives.SelectedItem = cmbNarratives.Items(0)
            End If
        Else
            ' Unchecking, or checking with an empty list, clears the question's narrative to
            ' Guid.Empty and raises an empty title.
            Me.oQuestion.Base.NarrativeGUID = Guid.Empty
            Me.oQuestion.Parent.MakeDirty()
            RaiseEvent Narrative(String.Empty)
        End If
    End Sub

End Class

''' <summary>
''' Panel that paints its own background: a vertical gradient between two fixed colors over the
''' client area, then a 1-pixel border on the top and bottom edges only. The left and right edges
''' have width 0 and style None. The brush is disposed once painting is done.
''' </summary>
Public Class FauxPanel
    Inherits System.Windows.Forms.Panel

    Protected Overrides Sub OnPaintBackground(e As System.Windows.Forms.PaintEventArgs)
        Dim gradientBrush1 As LinearGradientBrush = New LinearGradientBrush(Me.ClientRectangle, Color.FromArgb(255, 230, 230, 230), Color.FromArgb(255, 179, 179, 179), LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(gradientBrush1, Me.ClientRectangle)
        System.Windows.Forms.ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, Color.Transparent, 0, ButtonBorderStyle.None, Color.FromArgb(255, 169, 169, 169), 1, ButtonBorderStyle.Solid, Color.Transparent, 0, ButtonBorderStyle.None, Color.FromArgb(255, 147, 147, 147), 1, ButtonBorderStyle.Solid)
        gradientBrush1.Dispose()
    End Sub
End Class
