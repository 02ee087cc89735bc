' Partial-class event handlers and loaders for the question settings panel, one region per
' question type, plus the polling options. Each Set...Controls method copies a question's stored
' values into the controls. Most handlers return at once while bUpdating is set, so filling
' controls from the model is not written back. Otherwise a handler passes the edited value to a
' Set... method and usually raises SaveSlide, and AnswerValueChange when correctness changes.
' Priority ranking weight rows are built at run time and hooked to shared handlers that read the
' answer index from the control's name.
Imports System.Drawing.Drawing2D
Imports Lorvonia.TTSessionLibrary

Partial Public Class TTQuestionSettings
    Inherits UserControl

    ''' <summary>
    ''' Turning advanced scoring on or off works differently by type. Matching questions go through
    ''' SetMatchingAdvancedScoring. Every other type only toggles whether the answer view lets the
    ''' user override points per answer.
    ''' </summary>
    Private Sub chkShowAdvancedScoring_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowAdvancedScoring.CheckedChanged

        If bUpdating Then Exit Sub

        Dim bCheck As Boolean
        If chkShowAdvancedScoring.Checked Then
            bCheck = True
        Else
            bCheck = False
        End If
        If oQuestion.TPQuestionType = TTQuestionType.Matching Then
            SetMatchingAdvancedScoring(bCheck)
        Else
            avAnswers.CanOverridePoints = bCheck
        End If
        ' Raised after either path so the slide is saved with the new scoring mode.
        RaiseEvent SaveSlide()

    End Sub

#Region "Answer Choice Changed"

    Private Sub AnswerChoiceChanged(ByVal oQuestion As ITTQuestion) Handles avAnswers.AnswersChanged
        ' bIgnoreAnswersChanged is raised by AddMCAnswers while the answer view is first filled.
        ' That keeps the initial load from being treated as an edit and saved.
        If bIgnoreAnswersChanged Then Exit Sub
        'the value being set may have been a correct answer
        '(if the text was changed for an answer that hasn't been set yet, we will never get this event until the answer is set)
        SetAnswerChoice()
        RaiseEvent AnswerValueChange()
        RaiseEvent SaveSlide()
    End Sub

#End Region

#Region "Short Answer Question Settings"

    ''' <summary>
    ''' Keywords are committed only when the box loses focus, not on every keystroke, so SetKeywords
    ''' receives the whole semicolon-separated text at once.
    ''' </summary>
    Private Sub tbKeywords_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKeywords.LostFocus

        If bUpdating Then Exit Sub

        SetKeywords(tbKeywords.Text)

    End Sub

    ''' <summary>
    ''' Runs even while bUpdating is set, so loading keywords in SetShortAnswerControls also passes
    ''' through here.
    ''' </summary>
    Private Sub tbKeywords_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKeywords.TextChanged
        Dim iSelectionStart As Integer
        ' With no keywords on a short-answer question, the capitalisation option has nothing to
        ' apply to, so it is cleared and hidden.
        If tbKeywords.Text = "" And oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
            chkEnforceCapitalization.Checked = False
            chkEnforceCapitalization.Visible = False
        ElseIf tbKeywords.Text <> "" Then
            chkEnforceCapitalization.Visible = True
            ' Typing any keyword marks the answer as correct (index 1 of cboCorrectValue).
            cboCorrectValue.SelectedIndex = 1
        Else
            ' Empty text on a question of another type keeps the caret where it was.
            iSelectionStart = tbKeywords.SelectionStart
            If iSelectionStart > -1 Then
                tbKeywords.SelectionStart = iSelectionStart
            End If
        End If
    End Sub

    Private Sub chkEnforceCapitalization_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnforceCapitalization.CheckedChanged
        If bUpdating Then Exit Sub
        SetEnforceCapitalization(chkEnforceCapitalization.Checked)
    End Sub

#End Region

#Region "Numeric Response Question Settings"

    ''' <summary>
    ''' After the acceptable value is edited, the range is widened to include it rather than
    ''' clamping the value. Example: acceptable 5, minimum 10, maximum 20 gives minimum 5.
    ''' Acceptable 25 with the same range gives maximum 25.
    ''' </summary>
    Private Sub tbAcceptableValue_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbAcceptableValue.LostFocus

        If bUpdating Then Exit Sub

        If tbAcceptableValue.Text <> "" And tbMinimum.Text <> "" Then
            If CDbl(tbAcceptableValue.Text) < CDbl(tbMinimum.Text) Then
                tbMinimum.Text = tbAcceptableValue.Text
            End If
        End If

        If tbAcceptableValue.Text <> "" And tbMaximum.Text <> "" Then
            If CDbl(tbAcceptableValue.Text) > CDbl(tbMaximum.Text) Then
                tbMaximum.Text = tbAcceptableValue.Text
            End If
        End If

        ' The three texts are passed as strings, and any of them may be empty.
        SetNumericResponse(tbAcceptableValue.Text, tbMinimum.Text, tbMaximum.Text)
        RaiseEvent SaveSlide()

    End Sub

    ''' <summary>
    ''' Clearing the minimum also clears the maximum, so a range is always given with both ends or
    ''' neither.
    ''' </summary>
    Private Sub tbMinimum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbMinimum.LostFocus

        If bUpdating Then Exit Sub

        If tbMinimum.Text = "" Then
            tbMaximum.Text = ""
        End If

        If tbMinimum.Text <> "" Then
            ' A missing maximum, or one below the new minimum, is raised to the minimum. It is
            ' raised further to the acceptable value if that is larger. Example: minimum 8,
            ' maximum empty, acceptable 12 gives maximum 8 and then 12.
            If tbMaximum.Text = "" Or (tbMaximum.Text <> "" AndAlso CDbl(tbMinimum.Text) > CDbl(tbMaximum.Text)) Then
                tbMaximum.Text = tbMinimum.Text
                If tbAcceptableValue.Text <> "" AndAlso CDbl(tbAcceptableValue.Text) > CDbl(tbMaximum.Text) Then
                    tbMaximum.Text = tbAcceptableValue.Text
                End If
            End If
        End If

        ' Unlike an edit of the acceptable value, a new minimum pulls the acceptable value up into
        ' the range. Example: acceptable 3, minimum 8 gives acceptable 8.
        If tbAcceptableValue.Text <> "" AndAlso tbMinimum.Text <> "" Then
            If CDbl(tbAcceptableValue.Text) < CDbl(tbMinimum.Text) Then
                tbAcceptableValue.Text = tbMinimum.Text
            End If
        End If

        SetNumericResponse(tbAcceptableValue.Text, tbMinimum.Text, tbMaximum.Text)
        RaiseEvent SaveSlide()

    End Sub

    ''' <summary>
    ''' Mirror of tbMinimum_LostFocus. Clearing the maximum clears the minimum, a missing or larger
    ''' minimum is lowered to the maximum (or further to the acceptable value), and an acceptable
    ''' value above the maximum is pulled down to it.
    ''' </summary>
    Private Sub tbMaximum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbMaximum.LostFocus

        If bUpdating Then Exit Sub

        If tbMaximum.Text = "" Then
            tbMinimum.Text = ""
        End If

        If tbMaximum.Text <> "" Then
            If tbMinimum.Text = "" Or (tbMinimum.Text <> "" AndAlso CDbl(tbMaximum.Text) < CDbl(tbMinimum.Text)) Then
                tbMinimum.Text = tbMaximum.Text
                If tbAcceptableValue.Text <> "" AndAlso CDbl(tbAcceptableValue.Text) < CDbl(tbMinimum.Text) Then
                    tbMinimum.Text = tbAcceptableValue.Text
                End If
            End If
        End If

        If tbAcceptableValue.Text <> "" AndAlso tbMaximum.Text <> "" Then
            If CDbl(tbAcceptableValue.Text) > CDbl(tbMaximum.Text) Then
                tbAcceptableValue.Text = tbMaximum.Text
            End If
        End If

        SetNumericResponse(tbAcceptableValue.Text, tbMinimum.Text, tbMaximum.Text)
        RaiseEvent SaveSlide()

    End Sub

    ''' <summary>
    ''' Shared by all three numeric boxes and not guarded by bUpdating. Loading values in
    ''' SetNumericControls therefore also moves cboCorrectValue, which is why that method sets the
    ''' combo again afterwards.
    ''' </summary>
    Private Sub NumericResponse_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbMaximum.TextChanged, tbMinimum.TextChanged, tbAcceptableValue.TextChanged

        If tbAcceptableValue.Text = "" And tbMinimum.Text = "" And tbMaximum.Text = "" Then
            cboCorrectValue.SelectedIndex = 0 'auto select NO so that if they set one of these they are asked if they want to change to YES
        Else
            cboCorrectValue.SelectedIndex = 1
        End If

    End Sub

#End Region

#Region "Priority Ranking Question Settings"

    ''' <summary>
    ''' Hooked at run time in AddResponseWeight. It lets only digits and backspace (Chr(8)) through,
    ''' so the weight combo text stays numeric for the CInt in ResponseWeightChanged.
    ''' </summary>
    Private Sub cboResponseWeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        If bUpdating Then Exit Sub

        If Char.IsDigit(e.KeyChar) Or e.KeyChar = Chr(8) Then
            e.Handled = False
            MyBase.OnKeyPress(e)
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Wired to both SelectedIndexChanged and LostFocus of each weight combo, so picking from the
    ''' list and typing a value both reach SetResponseWeight.
    ''' </summary>
    Private Sub ResponseWeightChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If bUpdating Then Exit Sub

        Dim oComboBox As ComboBox = CType(sender, ComboBox)
        'name is like cboResponseWeightX where x is the answer index
        Dim iAnswer As Integer = CInt(oComboBox.Name.Substring(17)) - 1

        Dim iValue As Integer
        ' An emptied combo counts as weight 0. The 0 is written back so the box shows the value
        ' that was stored.
        If oComboBox.Text = "" Then
            iValue = 0
            oComboBox.Text = CStr(0)
        Else
            iValue = CInt(oComboBox.Text)
        End If

        SetResponseWeight(iAnswer, iValue)
        RaiseEvent SaveSlide()

    End Sub

#End Region

#Region "Multiple Choice and True/False Question Settings"

    ''' <summary>
    ''' Each radio button raises CheckedChanged when it is unchecked as well as when checked. Only
    ''' the newly checked one calls SetTrueFalse, but AnswerValueChange is raised for both.
    ''' </summary>
    Private Sub rdoTrue_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoTrue.CheckedChanged

        If bUpdating Then Exit Sub

        If rdoTrue.Checked Then
            SetTrueFalse()
        End If

        RaiseEvent AnswerValueChange()

    End Sub

    Private Sub rdoFalse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoFalse.CheckedChanged

        If bUpdating Then Exit Sub

        If rdoFalse.Checked Then
            SetTrueFalse()
        End If

        RaiseEvent AnswerValueChange()

    End Sub

    Private Sub rdoNoCorrect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoNoCorrect.CheckedChanged

        If bUpdating Then Exit Sub

        If rdoNoCorrect.Checked Then
            SetTrueFalse()
        End If

        RaiseEvent AnswerValueChange()

    End Sub

    ''' <summary>
    ''' Index 1 means correct and index 0 means not correct, matching the indexes set in the
    ''' short-answer and numeric loaders.
    ''' </summary>
    Private Sub cboCorrectValue_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCorrectValue.SelectedIndexChanged

        Dim fCorrect As Boolean = False
        If cboCorrectValue.SelectedIndex = 1 Then
            fCorrect = True
        End If
        '
        'Change the correct value color
        '
        ChangeCorrectValueColor(fCorrect)
        '
        'Only set the correct value in the properties window by changing the combo
        '
        If bUpdating Then Exit Sub
        SetCorrectValue(fCorrect)
        ' Repaints the answer-value panel so the colours chosen by ChangeCorrectValueColor are
        ' shown at once.
        pnlAnswerValue.Invalidate()

        RaiseEvent AnswerValueChange()

    End Sub

    ''' <summary>
    ''' Chooses a green pair for correct and a grey pair otherwise, and stores them in the two
    ''' CorrectValueBackColor properties.
    ''' </summary>
    Private Sub ChangeCorrectValueColor(ByVal correct As Boolean)
        'Change the correct value color
        Dim color1 As Color
        Dim color2 As Color

        If correct Then
            color1 = Color.FromArgb(255, 194, 222, 145)
            color2 = Color.FromArgb(255, 105, 156, 84)
        Else
            color1 = Color.FromArgb(255, 230, 230, 230)
            color2 = Color.FromArgb(255, 179, 179, 179)
        End If
        Me.CorrectValueBackColor1 = color1
        Me.CorrectValueBackColor2 = color2
    End Sub

    ''' <summary>
    ''' Fills the panel with a vertical green gradient, the same pair used for a correct value. It
    ''' then draws a one-pixel solid border on the top and bottom edges only, leaving left and right
    ''' without a border.
    ''' </summary>
    Private Sub pnlMatch_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim pn As CYVIRO.TTDoubleBufferedPanel = CType(sender, CYVIRO.TTDoubleBufferedPanel)
        Dim oLinearGradientMode As LinearGradientMode = LinearGradientMode.Vertical
        Dim linG As New LinearGradientBrush(pn.ClientRectangle, Color.FromArgb(255, 194, 222, 145), Color.FromArgb(255, 105, 156, 84), oLinearGradientMode)

        e.Graphics.FillRectangle(linG, pn.ClientRectangle)

        ControlPaint.DrawBorder(e.Graphics, pn.DisplayRectangle, Color.Transparent, 0, ButtonBorderStyle.None,
                                Color.FromArgb(169, 169, 169), 1, ButtonBorderStyle.Solid,
                                Color.Transparent, 0, ButtonBorderStyle.None,
                                Color.FromArgb(147, 147, 147), 1, ButtonBorderStyle.Solid)
        ' The brush is created for each paint, so it is disposed here once the fill is done.
        linG.Dispose()

    End Sub

    Private Sub MatchChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If bUpdating Then Exit Sub

        Dim oComboBox As ComboBox = CType(sender, ComboBox)
        'name is like cboMatchX where x is the answer index
        Dim iAnswer As Integer = CInt(oComboBox.Name.Substring(8))

        ' The selected index is passed unchanged as the match choice.
        SetMatch(iAnswer - 1, oComboBox.SelectedIndex)

    End Sub


    Private Sub PointsPerMatchChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If bUpdating Then Exit Sub

        Dim oNumTextBox As CYVIRO.TTNumericBox = CType(sender, CYVIRO.TTNumericBox)
        'name is like tbPointsPerMatchX where x is the answer index
        Dim iAnswer As Integer = CInt(oNumTextBox.Name.Substring(16))

        ' The numeric box itself is passed, not its text, so SetPointsPerMatch reads the value
        ' from it.
        SetPointsPerMatch(iAnswer - 1, oNumTextBox)

    End Sub

#End Region

#Region "Polling Properties"

    Private Sub chkAutomaticallyOpenPolling_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutomaticallyOpenPolling.CheckedChanged
        If bUpdating Then Exit Sub
        ' Unlike the other polling options, this one is written straight to the question's
        ' AutoOpenPoll property as the string "True" or "False", with no Set... helper.
        If chkAutomaticallyOpenPolling.Checked Then
            oQuestion.Base.TTProperty("AutoOpenPoll") = "True"
        Else
            oQuestion.Base.TTProperty("AutoOpenPoll") = "False"
        End If
    End Sub

    Private Sub chkShowResults_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowResults.CheckedChanged
        If bUpdating Then Exit Sub
        SetShowResults(chkShowResults.Checked)
    End Sub

    Private Sub chkFirstResponseOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFirstResponseOnly.CheckedChanged
        If bUpdating Then Exit Sub
        SetFirstResponseOnly(chkFirstResponseOnly.Checked)
    End Sub

    Private Sub chkCorrectAnswerIndicator_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCorrectAnswerIndicator.CheckedChanged
        If bUpdating Then Exit Sub
        SetCorrectAnswerIndicator(chkCorrectAnswerIndicator.Checked)
    End Sub

    Private Sub chkResponseGrid_CheckedChanged(sender As Object, e As EventArgs) Handles chkResponseGrid.CheckedChanged
        If bUpdating Then Exit Sub
        ' The grid choice combo is shown only while the response grid option is on.
        If chkResponseGrid.Checked Then
            cboResponseGrid.Visible = True
        Else
            cboResponseGrid.Visible = False
        End If
        SetResponseGrid(chkResponseGrid.Checked)

    End Sub

    Private Sub cboResponseGrid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboResponseGrid.SelectedIndexChanged
        If bUpdating Then Exit Sub

        ' A new grid choice is saved through the same call as the checkbox, with the checkbox's
        ' current state.
        SetResponseGrid(chkResponseGrid.Checked)
    End Sub

    Private Sub chkCountdownTimer_CheckedChanged(sender As Object, e As EventArgs) Handles chkCountdownTimer.CheckedChanged
        If bUpdating Then Exit Sub

        ' On enabling, a stored countdown of 0 is given a default of 30 in the text box before
        ' SetCountdownTime runs.
        If chkCountdownTimer.Checked Then
            SetCountdownVisibility(True)
            If oQuestion.Base.CountdownTime = 0 Then
                tbCountdownTime.Text = "30"
            End If
        Else
            SetCountdownVisibility(False)
        End If

        SetCountdownTime()
    End Sub

    Private Sub tbCountdownTime_LostFocus(sender As Object, e As EventArgs) Handles tbCountdownTime.LostFocus
        If bUpdating Then Exit Sub
        SetCountdownTime()
    End Sub

    Private Sub cboPollingCycle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPollingCycle.SelectedIndexChanged
        If bUpdating Then Exit Sub

        ' The selected item is converted with CInt, so each entry in cboPollingCycle must be
        ' numeric text.
        SetM2MPollingCycle(CInt(cboPollingCycle.SelectedItem))
    End Sub

#End Region

#Region "Multiple Choice Controls"

    Private Sub AddMCAnswers()
        Dim oMCQuestion As ITTMultiChoiceQuestion = CType(oQuestion, ITTMultiChoiceQuestion)
        If oMCQuestion Is Nothing Then Exit Sub

        Dim bAdvancedScoring As Boolean
        ' All-or-nothing scoring always turns advanced scoring off, even when the question has
        ' per-answer points.
        If CType(oMCQuestion.Base, MultiChoiceQuestion).AllOrNothingScoring Then
            bAdvancedScoring = False
        Else
            bAdvancedScoring = oMCQuestion.HasAdvancedPoints
        End If

        ' Checking this box while bUpdating is set does not reach the answer view, so
        ' CanOverridePoints is also set directly below.
        chkShowAdvancedScoring.Checked = bAdvancedScoring
        bIgnoreAnswersChanged = True
        'ignore all of these changes because they are only setting values initially - they are not changes
        Try
            avAnswers.ShowQuestion(oMCQuestion)
        Catch ex As Exception
        End Try
        ' The flag is cleared after the call whether or not ShowQuestion threw, so later edits are
        ' reported again.
        bIgnoreAnswersChanged = False

        avAnswers.CanAddDeleteAnswers = False
        avAnswers.CanOverridePoints = bAdvancedScoring
        avAnswers.AllowTextEdit = False

        ' Each answer row is 38 units high, scaled. For example, 4 answers at a scale of 1 gives a
        ' height of 152.
        avAnswers.Height = oMCQuestion.AnswerCount * 38 * _scaleFactor.Height + 5 * Me.AutoScaleFactor.Height
        avAnswers.Height = oMCQuestion.AnswerCount * 38 * _scaleFactor.Height
        avAnswers.Width = pnlPollingOptions.ClientRectangle.Width

        avAnswers.Visible = True

    End Sub

    ''' <summary>
    ''' Fills the multiple-choice and true/false controls from the question's base after
    ''' SetBaseControls has run.
    ''' </summary>
    Private Sub SetMultipleChoiceControls()

        SetBaseControls()
        Dim oMultipleChoice As ITTMultiChoiceQuestion = CType(oQuestion, ITTMultiChoiceQuestion)

        If oMultipleChoice Is Nothing Then
            Exit Sub
        End If

        Dim oBase As MultiChoiceQuestion = CType(oMultipleChoice.Base(), MultiChoiceQuestion)

        ' Any bullet style not listed falls back to the upper-case letters entry.
        Select Case oBase.BulletStyle
            Case TTBulletStyle.ALPHA_LOWER
                cboBulletStyle.SelectedItem = "a, b, c, d"
            Case TTBulletStyle.ALPHA_UPPER
                cboBulletStyle.SelectedItem = "A, B, C, D"
            Case TTBulletStyle.NUMERIC_ZERO
                cboBulletStyle.SelectedItem = "0, 1, 2, 3"
            Case TTBulletStyle.NUMERIC
                cboBulletStyle.SelectedItem = "1, 2, 3, 4"
            Case Else
                cboBulletStyle.SelectedItem = "A, B, C, D"
        End Select

        'When multiple answers are allowed, allow multiple answers.
        'When 1 answer is allowed we should leave the Multiple response checkbox unchecked, and Multiple an allow choose "NONE" from the combo.
        'This is to stay compatible with DraleZa 2008
        If oBase.ResponseLimit > 1 Then

            chkMultipleResponse.Checked = True
            cboResponses.SelectedItem = CStr(oBase.ResponseLimit)

            chkAllowDuplicates.Checked = oBase.AllowDuplicates

            chkAllOrNothing.Checked = oBase.AllOrNothingScoring

        Else
            chkMultipleResponse.Checked = False
            chkAllowDuplicates.Checked = False
            chkAllOrNothing.Checked = False 'default
        End If

        If oBase.TrueFalse Then
            ' For a true/false question, the first answer is True and the second is False. If
            ' neither is marked correct, "no correct answer" is selected.
            If oBase.Answers(0).ValueType = TTValueType.Correct Then
                rdoTrue.Checked = True
            ElseIf oBase.Answers(1).ValueType = TTValueType.Correct Then
                rdoFalse.Checked = True
            Else
                'must be a no correct choice
                rdoNoCorrect.Checked = True
            End If
        ElseIf oBase.GroupAssignment Then
            ' For a group-assignment question, the group name, team and participant-list options
            ' are loaded instead.
            tbGroupName.Text = oBase.GroupName
            chkUseInCompetition.Checked = oBase.Team
            chkSaveToParticipantList.Checked = oBase.IncludeinParticipantList
        End If

        'Only show the live charting option if we are in DraleZa
        If InDraleZa Then
            ' Live charting is stored as the string "True". Any other value, including a missing
            ' one, shows the after-polling choice.
            If oBase.TTProperty("LiveCharting") = "True" Then
                cboLiveCharting.SelectedItem = My.Resources.Localization.DuringPolling
            Else
                ' default for LiveCharting is that it would be unchecked by default.
                cboLiveCharting.SelectedItem = My.Resources.Localization.AfterPolling
            End If
        End If

    End Sub

#End Region

#Region "Priority Ranking Questions Controls"

    ''' <summary>
    ''' Rebuilds the weight rows from scratch for the current response limit.
    ''' </summary>
    Private Sub AddPriorityRankingResponseWeights()

        Dim lbl As Label = lblResponseWeights
        Dim oOldRows As New System.Collections.Generic.List(Of Control)
        For Each c As Control In pnlResponseWeights.Controls
            ' The header label is kept and re-added. Every other child is collected first, because
            ' Controls.Clear removes the rows without disposing them.
            If c IsNot lbl Then oOldRows.Add(c)
        Next
        pnlResponseWeights.Controls.Clear()
        pnlResponseWeights.Controls.Add(lbl)
        For Each c As Control In oOldRows
            DisposeResponseWeightRow(c)
        Next

        Dim oPriorityRanking As PriorityRankingQuestion = CType(oQuestion.Base(), PriorityRankingQuestion)

        If Not oPriorityRanking Is Nothing Then
            For i As Integer = 0 To oPriorityRanking.ResponseLimit - 1
                ' Rows are 30 units apart, starting 25 units down to leave room for the header. At
                ' a scale of 1, row 0 sits at 25 and row 2 at 85.
                AddResponseWeight(CStr(i + 1), (i * 30 * _scaleFactor.Height) + (25 * _scaleFactor.Height))
            Next i
        End If

        ' The panel is sized for the rows plus one header slot. For example, a limit of 3 at a
        ' scale of 1 gives a height of 120.
        pnlResponseWeights.Height = (oPriorityRanking.ResponseLimit + 1) * 30 * _scaleFactor.Height
        pnlResponseWeights.Visible = True
        pnlResponseWeights.Invalidate()

    End Sub

    ''' <summary>
    ''' Builds one weight row: a label with the answer number and a weight combo on a FauxPanel. The
    ''' names end in answerNumber, which ResponseWeightChanged and SetPriorityRankingControls rely
    ''' on to find the row and its answer.
    ''' </summary>
    Private Sub AddResponseWeight(ByVal answerNumber As String, ByVal y As Integer)

        'Create new controls
        Dim lblAnswerNumber As New Label
        Dim cboResponseWeight As New ComboBox
        Dim fp As New FauxPanel

        fp.Name = "pnlRWBackground" & answerNumber
        fp.Height = 30 * _scaleFactor.Height
        fp.Top = y
        fp.Width = pnlQuestionOptions.ClientRectangle.Width

        Dim oMultipleChoice As MultiChoiceQuestion = CType(oQuestion.Base(), MultiChoiceQuestion)

        'Set the properties for the number
        lblAnswerNumber.Height = 21 * _scaleFactor.Height
        lblAnswerNumber.Width = 25 * _scaleFactor.Width
        lblAnswerNumber.Font = New Font("Segoe UI", 10)
        lblAnswerNumber.Name = "lblResponseWeight" & answerNumber
        lblAnswerNumber.Text = answerNumber
        lblAnswerNumber.TextAlign = ContentAlignment.TopRight
        lblAnswerNumber.Location = New Point(7 * _scaleFactor.Width, 4 * _scaleFactor.Height)
        lblAnswerNumber.BackColor = Color.Transparent

        'Set the properties for the combobox
        cboResponseWeight.Name = "cboResponseWeight" & answerNumber
        cboResponseWeight.Height = 21 * _scaleFactor.Height
        ' The combo fills the row width minus the label area, and the right anchor keeps it
        ' stretching when the panel is resized.
        cboResponseWeight.Width = fp.ClientSize.Width - (52 * _scaleFactor.Width) 'Match the width to the parent
        cboResponseWeight.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        cboResponseWeight.DropDownStyle = ComboBoxStyle.DropDown 'auto complete here not appropriate
        cboResponseWeight.MaxLength = 5
        ' The list offers weights 1 to 10, but typed values of up to five digits are also
        ' accepted.
        cboResponseWeight.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        cboResponseWeight.Location = New Point(37 * _scaleFactor.Width, 3 * _scaleFactor.Height)
        ' Each combo gets its own empty context menu, which DisposeResponseWeightRow disposes
        ' later.
        cboResponseWeight.ContextMenuStrip = New ContextMenuStrip
        cboResponseWeight.TabIndex = iTabIndex
        ' iTabIndex is shared and grows with each row, so the rows tab in creation order.
        iTabIndex = iTabIndex + 1

        'Add handlers
        AddHandler cboResponseWeight.KeyPress, AddressOf cboResponseWeight_KeyPress
        AddHandler cboResponseWeight.SelectedIndexChanged, AddressOf ResponseWeightChanged
        AddHandler cboResponseWeight.LostFocus, AddressOf ResponseWeightChanged

        pnlResponseWeights.Controls.AddRange(New Control() {fp})
        fp.Controls.AddRange(New Control() {lblAnswerNumber, cboResponseWeight})
        fp.Left = 0
        fp.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

    End Sub

    ''' <summary>
    ''' Frees a weight row built by AddResponseWeight. Handlers are detached so the shared methods
    ''' are not called for a dead combo. The label fonts and context menus are collected before
    ''' disposing the row, then disposed after, since disposing the controls does not free them.
    ''' </summary>
    Private Sub DisposeResponseWeightRow(ByVal row As Control)
        Dim oFonts As New System.Collections.Generic.List(Of Font)
        Dim oMenus As New System.Collections.Generic.List(Of ContextMenuStrip)
        For Each c As Control In row.Controls
            If TypeOf c Is Label Then oFonts.Add(c.Font)
            Dim cbo As ComboBox = TryCast(c, ComboBox)
            If cbo IsNot Nothing Then
                RemoveHandler cbo.KeyPress, AddressOf cboResponseWeight_KeyPress
                RemoveHandler cbo.SelectedIndexChanged, AddressOf ResponseWeightChanged
                RemoveHandler cbo.LostFocus, AddressOf ResponseWeightChanged
                If cbo.ContextMenuStrip IsNot Nothing Then oMenus.Add(cbo.ContextMenuStrip)
            End If
        Next
        row.Dispose()
        For Each f As Font In oFonts
            f.Dispose()
        Next
        For Each m As ContextMenuStrip In oMenus
            m.Dispose()
        Next
    End Sub

    Private Sub SetPriorityRankingControls()

        SetBaseControls()
        Dim oPriorityRanking As PriorityRankingQuestion = CType(oQuestion.Base(), PriorityRankingQuestion)

        If oPriorityRanking Is Nothing Then
            Exit Sub
        End If

        Select Case oPriorityRanking.BulletStyle
            Case TTBulletStyle.ALPHA_LOWER
                cboBulletStyle.SelectedItem = "a, b, c, d"
            Case TTBulletStyle.ALPHA_UPPER
                cboBulletStyle.SelectedItem = "A, B, C, D"
            Case TTBulletStyle.NUMERIC_ZERO
                cboBulletStyle.SelectedItem = "0, 1, 2, 3"
            Case TTBulletStyle.NUMERIC
                cboBulletStyle.SelectedItem = "1, 2, 3, 4"
            Case Else
                cboBulletStyle.SelectedItem = "A, B, C, D"
        End Select

        cboResponses.SelectedItem = CStr(oPriorityRanking.ResponseLimit)
        chkAllowDuplicates.Checked = oPriorityRanking.AllowDuplicates

        ' Loops over ten rows, the most the weight list offers. Rows are looked up by the names
        ' AddResponseWeight gave them, and any that were not built are skipped.
        For i As Integer = 0 To 9
            Dim pnl As FauxPanel = CType(pnlResponseWeights.Controls("pnlRWBackground" & (i + 1)), FauxPanel)
            If Not pnl Is Nothing Then
                Dim cboResponseWeight As ComboBox = CType(pnl.Controls("cboResponseWeight" & (i + 1)), ComboBox)
                If Not cboResponseWeight Is Nothing Then
                    ' ResponseWeight is indexed from 0, while the control names are numbered from
                    ' 1.
                    cboResponseWeight.Text = CStr(oPriorityRanking.ResponseWeight(i))
                End If
            End If
        Next

        If InDraleZa Then
            'Only show the live charting option if we are in DraleZa
            If oPriorityRanking.TTProperty("LiveCharting") = "True" Then
                cboLiveCharting.SelectedItem = My.Resources.Localization.DuringPolling
            Else
                cboLiveCharting.SelectedItem = My.Resources.Localization.AfterPolling
            End If
        End If

    End Sub

#End Region

#Region "Short Answer Controls"

    ''' <summary>
    ''' Fills the short-answer controls after SetBaseControls. The order below matters, because
    ''' setting tbKeywords also changes cboCorrectValue through its TextChanged handler.
    ''' </summary>
    Private Sub SetShortAnswerControls()
        SetBaseControls()

        Dim oShortAnswer As ShortAnswerQuestion = CType(oQuestion.Base(), ShortAnswerQuestion)

        If oShortAnswer Is Nothing Then
            Exit Sub
        End If

        Dim sKeywords As String = ""

        ' Keywords are joined with semicolons and no spaces. For example, keywords "red" and
        ' "blue" become "red;blue".
        For i As Integer = 0 To oShortAnswer.KeywordCount - 1
            If sKeywords <> "" Then
                sKeywords = sKeywords & ";"
            End If
            sKeywords = sKeywords & oShortAnswer.Keywords(i)
        Next i

        tbKeywords.Text = sKeywords
        chkEnforceCapitalization.Checked = oShortAnswer.IsCaseSensitive

        ' Set after the keywords so the stored correctness wins over the index picked by
        ' tbKeywords_TextChanged. The colour is set directly as well, since the combo handler may
        ' only be recoloring during the load.
        If oShortAnswer.ScoringInfo.KeywordValueType = TTValueType.Correct Then
            cboCorrectValue.SelectedIndex = 1
            ChangeCorrectValueColor(True)
        Else
            cboCorrectValue.SelectedIndex = 0
            ChangeCorrectValueColor(False)
        End If

        'Only show the live charting option if we are in DraleZa
        If InDraleZa Then
            If oQuestion.Base.TTProperty("LiveCharting") = "True" Then
                cboLiveCharting.SelectedItem = My.Resources.Localization.DuringPolling
            Else
                ' default for LiveCharting is that it would be unchecked by default.
                cboLiveCharting.SelectedItem = My.Resources.Localization.AfterPolling
            End If
        End If


    End Sub

#End Region

#Region "Numeric Controls"

    ''' <summary>
    ''' Fills the numeric-response controls after SetBaseControls. Every box is written, with blanks
    ''' for the parts the value type does not use, so values from a previous question do not remain.
    ''' </summary>
    Private Sub SetNumericControls()

        SetBaseControls()
        Dim oNumeric As NumericResponseQuestion = CType(oQuestion.Base(), NumericResponseQuestion)

        If oNumeric Is Nothing Then
            Exit Sub
        End If

        ' CorrectOnly fills only the acceptable value, RangeOnly fills only minimum and maximum, and
        ' CorrectAndRange fills all three.
        If oNumeric.NumericValueType = NumericResponseValueType.CorrectOnly Or oNumeric.NumericValueType = NumericResponseValueType.CorrectAndRange Then
            tbAcceptableValue.Text = CStr(oNumeric.AcceptableValue)
        Else
            tbAcceptableValue.Text = ""
        End If

        If oNumeric.NumericValueType = NumericResponseValueType.RangeOnly Or oNumeric.NumericValueType = NumericResponseValueType.CorrectAndRange Then
            tbMinimum.Text = CStr(oNumeric.MinimumValue)
            tbMaximum.Text = CStr(oNumeric.MaximumValue)
        Else
            tbMinimum.Text = ""
            tbMaximum.Text = ""
        End If

        ' Runs after the three boxes are filled, so the stored correctness replaces whatever
        ' NumericResponse_TextChanged picked while they were loading.
        If oNumeric.ScoringInfo.KeywordValueType = TTValueType.Correct Then
            cboCorrectValue.SelectedIndex = 1
            ChangeCorrectValueColor(True)
        Else
            cboCorrectValue.SelectedIndex = 0
            ChangeCorrectValueColor(False)
        End If

        'Only show the live charting option if we are in DraleZa
        If InDraleZa Then
            If oQuestion.Base.TTProperty("LiveCharting") = "True" Then
                cboLiveCharting.SelectedItem = My.Resources.Localization.DuringPolling
            Else
                ' default for LiveCharting is that it would be unchecked by default.
                cboLiveCharting.SelectedItem = My.Resources.Localization.AfterPolling
            End If
        End If

    End Sub

#End Region

End Class
