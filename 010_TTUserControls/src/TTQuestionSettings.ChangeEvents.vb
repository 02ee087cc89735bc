' Keeps a question-settings panel and its question object in step in both directions. The
' Set...Controls methods read the question's base object and fill check boxes, text boxes and
' combo boxes. The remaining Set... change methods write a control's new value back, mark the
' parent dirty first, and raise events such as QuestionCorrectText or BulletStyleChanged. Matching
' questions get one row per match, built or reused by AddMatches and AddMatch. SetMatchingControls
' and UpdateAdvancedScores later find those rows by name ("pnlMatch", "cboMatch" or
' "tbPointsPerMatch" plus a 1-based number), so AddMatches must run first for the rows to be
' filled. In this file the bIgnoreBladePropertyChange and bUpdating flags are set true only around
' event raises and programmatic check-box changes, and are reset right after.
Imports Lorvonia.TTSessionLibrary
Imports CYVIRO

Partial Public Class TTQuestionSettings
    Inherits System.Windows.Forms.UserControl

#Region "Member Variables"

#End Region


    ''' <summary>
    ''' Lays out one row per match of a matching question below the control's current bottom and
    ''' grows the control to fit. Rows are placed 35 scaled pixels apart. With three matches and a
    ''' scale of 1 they sit at y = 0, 35 and 70, the panel becomes 105 high and the control grows by
    ''' 110.
    ''' </summary>
    Private Sub AddMatches()
        ' The panel is placed at the control's height before that height is increased further
        ' down, so it starts at the current bottom edge.
        pnlMatching.Location = New Point(pnlMatching.Location.X, Me.Height)

        Dim oExisting = CType(Me.oQuestion, ITTMultiChoiceQuestion)
        Dim bShowAdvancedPoints As Boolean
        ' A match row shows its points box only when scoring is not all-or-nothing and at least
        ' one match has an overridden score.
        If oExisting IsNot Nothing Then
            Dim oMatching = CType(oExisting.Base, MatchingQuestion)

            If oMatching IsNot Nothing Then
                If oMatching.AllOrNothingScoring Then
                    bShowAdvancedPoints = False
                Else
                    'If any match points are overridden, show advanced points
                    For i As Integer = 0 To oMatching.MatchCount - 1 Step 1
                        ' One overridden match is enough to show the points boxes on every row, so
                        ' the search stops at the first one found.
                        If oMatching.Match(i).IsOverriden Then
                            bShowAdvancedPoints = True
                            Exit For
                        End If
                    Next
                End If

                ' Builds one combo entry per answer from the bullet for that index, a period and
                ' the answer text. The entry at index j therefore always belongs to Answers(j),
                ' and SetMatchingControls relies on this when it selects entries by answer index.
                Dim answerChoices(oExisting.AnswerCount - 1) As String
                Dim answerChoice As String = Nothing
                For j As Integer = 0 To oExisting.AnswerCount - 1 Step 1
                    If oExisting.Answers(j).Text <> "" Then
                        answerChoice = oExisting.Answers(j).Text
                    Else
                        ' A blank answer text is shown as the shared placeholder text, so no entry
                        ' consists of a bullet alone.
                        answerChoice = MultiChoiceQuestion.EmptyAnswerText
                    End If

                    answerChoices(j) = oMatching.GetBullet(j) & ". " & answerChoice
                Next

                ' Match numbers passed to AddMatch are 1-based strings. The row label uses the
                ' opposite kind of bullet from the answers (see GetMatchDisplayBullet).
                For i As Integer = 0 To oMatching.MatchCount - 1 Step 1
                    AddMatch(CStr(i + 1), GetMatchDisplayBullet(i,
                         oMatching.BulletStyle), i * 35 * _scaleFactor.Height, bShowAdvancedPoints,
                         answerChoices)
                Next

                ' Rows left over from an earlier call with more matches are taken off the screen
                ' but stay in matchingItems. A later call with more matches reuses them instead of
                ' creating new controls.
                For i As Integer = oMatching.MatchCount To matchingItems.Count - 1 Step 1
                    If matchingItems(i).Parent Is pnlMatching Then
                        pnlMatching.Controls.Remove(matchingItems(i))
                    End If
                Next
            End If
            'resize
            pnlMatching.Height = CInt(oMatching.MatchCount * 35 * _scaleFactor.Height)
            ' The height grows by the panel height plus a scaled 5-pixel gap each time this runs.
            Me.Height += pnlMatching.Height + (5 * _scaleFactor.Height)
            pnlMatching.Visible = True
        Else
            ' Without a multi-choice question every match row is removed from the panel, while
            ' matchingItems still holds them.
            pnlMatching.Controls.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns a row label that contrasts with the answer bullets. Letter-style answers give
    ''' numbers ("1", "2", ...), and numeric answers, including the zero-based style, give the
    ''' letters "A" to "J". Any other style, or an index above 9 under a numeric style, yields an
    ''' empty string; for example, index 10 with NUMERIC returns "".
    ''' </summary>
    Private Function GetMatchDisplayBullet(index As Integer, bulletStyle As TTBulletStyle) As String
        Dim bullet = ""

        Select Case bulletStyle
            Case TTBulletStyle.ALPHA_UPPER, TTBulletStyle.ALPHA_LOWER
                bullet = CStr(index + 1)
            Case TTBulletStyle.NUMERIC, TTBulletStyle.NUMERIC_ZERO
                Select Case index
                    Case 0
                        bullet = "A"
                    Case 1
                        bullet = "B"
                    Case 2
                        bullet = "C"
                    Case 3
                        bullet = "D"
                    Case 4
                        bullet = "E"
                    Case 5
                        bullet = "F"
                    Case 6
                        bullet = "G"
                    Case 7
                        bullet = "H"
                    Case 8
                        bullet = "I"
                    Case 9
                        bullet = "J"
                End Select
        End Select

        Return bullet
    End Function

    Private Sub AddMatch(answerNumber As String, answerDisplay As String, y As Integer, bShowAdvancedPoints As Boolean, answerChoices() As String)
        'matchingItemsList contains all of the matching items added so far
        'answerNumber represents the index of match item to add or update
        'this sub will first check to see if the match item already exists
        'if the match item does not yet exist, it will add it to both the 
        'screen and to a list of available matching items, matchingItems
        'if it does already exist, it will only update its values
        Dim pnlMatch As TTDoubleBufferedPanel
        Dim lblMatch As Label
        Dim cboMatch As ComboBox
        Dim tbPointsPerMatch As TTNumericBox

        ' answerNumber is 1-based, so match 1 maps to matchingItems index 0, and a row exists
        ' exactly when that index is below the list count. New rows are appended at the end of the
        ' list rather than placed at the given index, so rows must be requested in order 1, 2, 3.
        If (CInt(answerNumber) - 1) >= matchingItems.Count Then
            'item doesn't exist yet, create a new one
            pnlMatch = New TTDoubleBufferedPanel
            ' Each child gets a name ending in the match number. Controls(name) lookups in the
            ' reuse branch, SetMatchingControls and UpdateAdvancedScores depend on these exact
            ' names.
            lblMatch = New Label
            cboMatch = New ComboBox
            tbPointsPerMatch = New TTNumericBox

            'modify the matchPanel
            pnlMatch.Name = "pnlMatch" & answerNumber
            ' Each row is 35 scaled pixels tall, the same step AddMatches uses for y and for the
            ' panel height.
            pnlMatch.Height = CInt(35 * _scaleFactor.Height)
            pnlMatch.Width = pnlMatching.Width
            pnlMatch.Location = New Point(0%, y)
            pnlMatch.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            AddHandler pnlMatch.Paint, AddressOf pnlMatch_Paint

            'modify the label
            lblMatch.Name = "lblMatch" & answerNumber
            lblMatch.Height = CInt(21 * _scaleFactor.Height)
            lblMatch.Width = CInt(28 * _scaleFactor.Width)
            lblMatch.Location = New Point(CInt(9 * _scaleFactor.Width), CInt(8 * _scaleFactor.Height))
            lblMatch.Font = New Font(lblMatch.Font.FontFamily, 10)

            'modify the combobox
            cboMatch.Name = "cboMatch" & answerNumber
            cboMatch.Height = CInt(21 * _scaleFactor.Height)
            cboMatch.DropDownStyle = ComboBoxStyle.DropDownList
            cboMatch.Location = New Point(CInt(38 * _scaleFactor.Width), CInt(6 * _scaleFactor.Height))
            ' Tab order comes from the shared iTabIndex counter, so combos are reached in the
            ' order their rows were first created. A reused row keeps the index it got first.
            cboMatch.TabIndex = iTabIndex
            iTabIndex += 1
            ' Any change of selection raises SelectedIndexChanged and so runs MatchChanged. This
            ' includes the SelectedIndex assignments made in AddMatch and SetMatchingControls.
            AddHandler cboMatch.SelectedIndexChanged, AddressOf MatchChanged

            'modify the numeric box
            tbPointsPerMatch.Name = "tbPointsPerMatch" & answerNumber
            tbPointsPerMatch.Height = CInt(21 * _scaleFactor.Height)
            tbPointsPerMatch.Width = CInt(60 * _scaleFactor.Width)
            tbPointsPerMatch.Location = New Point(CInt(120 * _scaleFactor.Width), CInt(6 * _scaleFactor.Height))

            tbPointsPerMatch.TextAlign = HorizontalAlignment.Right
            tbPointsPerMatch.AllowDecimal = True
            tbPointsPerMatch.AllowNoValue = True
            ' Points may be decimal or blank, must lie between -10000 and 10000, and are limited
            ' to 8 typed characters. The value is handed on only when the box loses focus.
            tbPointsPerMatch.Minimum = -10000
            tbPointsPerMatch.Maximum = 10000
            tbPointsPerMatch.MaxLength = 8
            AddHandler tbPointsPerMatch.LostFocus, AddressOf PointsPerMatchChanged

            'add the lbl,cbo,tb to the panel
            pnlMatch.Controls.AddRange(New Control() {lblMatch, cboMatch, tbPointsPerMatch})

            'add the panel to the screen
            pnlMatching.Controls.Add(pnlMatch)

            'add the matchPanel to the list
            matchingItems.Add(pnlMatch)
        Else
            ' A reused row has its combo emptied, so the fresh answer list below replaces the old
            ' one rather than extending it. The panel is re-added because AddMatches may have
            ' removed it from pnlMatching.
            pnlMatch = matchingItems.Item(CInt(answerNumber) - 1) 'matchPanel already exists, find it in the matchingItems list

            pnlMatch.Width = pnlMatching.Width

            lblMatch = CType(pnlMatch.Controls("lblMatch" & answerNumber), Label)
            cboMatch = CType(pnlMatch.Controls("cboMatch" & answerNumber), ComboBox)
            tbPointsPerMatch = CType(pnlMatch.Controls("tbPointsPerMatch" & answerNumber), TTNumericBox)

            cboMatch.Items.Clear()
            pnlMatching.Controls.Add(pnlMatch) 'add the matchPanel to the screen
        End If

        lblMatch.Text = answerDisplay
        cboMatch.Items.AddRange(answerChoices)
        ' answerChoices must hold at least one item here, because setting SelectedIndex to 0 on an
        ' empty ComboBox raises ArgumentOutOfRangeException.
        cboMatch.SelectedIndex = 0
        tbPointsPerMatch.Visible = bShowAdvancedPoints

        ' At scale 1 with the points box shown, the combo is 80 wide and ends at x = 118, just
        ' before the box at 120. Without the box it widens to 145, reaches x = 183 and covers the
        ' space the hidden box would use.
        If bShowAdvancedPoints Then
            cboMatch.Width = CInt(80 * _scaleFactor.Width)
        Else
            cboMatch.Width = CInt(145 * _scaleFactor.Width)
        End If


    End Sub

#Region "Setting Controls"

    ''' <summary>
    ''' Fills the matching-specific controls from the question after the shared base controls are
    ''' set. It expects AddMatches to have created the rows, and skips any row whose panel or
    ''' children are not found by name.
    ''' </summary>
    Private Sub SetMatchingControls()
        SetBaseControls()

        Dim oExisting = CType(Me.oQuestion, ITTMultiChoiceQuestion)

        If oExisting IsNot Nothing Then
            Dim oMatching = CType(oExisting.Base, MatchingQuestion)

            If oMatching IsNot Nothing Then
                'get the bullet style and set the combobox value
                Select Case oMatching.BulletStyle
                    Case TTBulletStyle.ALPHA_LOWER
                        cboBulletStyle.SelectedItem = "a, b, c, d"
                    Case TTBulletStyle.ALPHA_UPPER
                        cboBulletStyle.SelectedItem = "A, B, C, D"
                    Case TTBulletStyle.NUMERIC_ZERO
                        cboBulletStyle.SelectedItem = "0, 1, 2, 3"
                    Case TTBulletStyle.NUMERIC
                        cboBulletStyle.SelectedItem = "1, 2, 3, 4"
                    Case Else
                        ' An unrecognised style falls back to the upper-case letter entry.
                        cboBulletStyle.SelectedItem = "A, B, C, D"
                End Select

                chkAllOrNothing.Checked = oMatching.AllOrNothingScoring

                'look at each of the matches, and if any are overridden, show the advanced points
                Dim canShowAdvancedProperties As Boolean = False
                ' Under all-or-nothing scoring the points boxes are left untouched and the
                ' advanced-scoring box ends up unchecked.
                If oMatching.AllOrNothingScoring Then
                    canShowAdvancedProperties = False
                Else
                    For i As Integer = 0 To oMatching.MatchCount - 1 Step 1
                        Dim pnlMatch = CType(pnlMatching.Controls("pnlMatch" & CStr(i + 1)), TTDoubleBufferedPanel)

                        If pnlMatch IsNot Nothing Then
                            Dim tbPointsPerMatch = CType(pnlMatch.Controls("tbPointsPerMatch" & CStr(i + 1)), TTNumericBox)

                            If tbPointsPerMatch IsNot Nothing Then
                                If oMatching.Match(i).IsOverriden Then
                                    canShowAdvancedProperties = True
                                    tbPointsPerMatch.Text = CStr(oMatching.Match(i).Score)
                                Else
                                    ' A match without its own score gets the question's Correct
                                    ' value as placeholder and an empty text, so the box reads as
                                    ' using the default.
                                    tbPointsPerMatch.PlaceHolderText = CStr(oMatching.ScoringInfo.Correct)
                                    tbPointsPerMatch.Text = ""
                                End If
                            End If
                        End If
                    Next
                End If

                chkShowAdvancedScoring.Checked = canShowAdvancedProperties

                'set the drop down list boxes
                For i As Integer = 0 To oMatching.MatchCount - 1 Step 1
                    Dim answer As TTAnswer = oMatching.Match(i).Answer
                    Dim pnlMatch = CType(pnlMatching.Controls("pnlMatch" & CStr(i + 1)), TTDoubleBufferedPanel)
                    If pnlMatch IsNot Nothing Then
                        Dim cboMatch = CType(pnlMatch.Controls("cboMatch" & CStr(i + 1)), ComboBox)

                        If answer IsNot Nothing AndAlso cboMatch IsNot Nothing Then
                            'item from the combobox
                            'try and set the cboMatch selectedIndex to the answer
                            For ii As Integer = 0 To oExisting.AnswerCount - 1 Step 1
                                ' Answers are matched by reference, not by text. The index found
                                ' equals the combo entry index because AddMatches builds entries
                                ' in answer order. If no answer matches, the last pass of the loop
                                ' selects entry 0.
                                If answer Is oExisting.Answers(ii) Then
                                    cboMatch.SelectedIndex = ii
                                    Exit For
                                ElseIf ii = oExisting.AnswerCount - 1 Then
                                    cboMatch.SelectedIndex = 0
                                End If
                            Next
                        End If
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' PeriodLength is in milliseconds and the list starts at 1 second. 1000 selects index 0, 5000
    ''' selects index 4, and 2500 is cut down by integer division to index 1.
    ''' </summary>
    Private Sub SetM2MControls()
        Dim oM2M = CType(Me.oQuestion.Base, M2MQuestion)

        If oM2M IsNot Nothing Then
            cboPollingCycle.SelectedIndex = (oM2M.PeriodLength \ 1000) - 1 ' 1 second - adjust off by 1
        End If
    End Sub

    ''' <summary>
    ''' Copies the settings shared by all question types from the base question into their controls.
    ''' The response grid is delegated to SetResponseGrid. In DraleZa the auto-open setting is read
    ''' from a string property.
    ''' </summary>
    Private Sub SetBaseControls()
        Dim baseQuestion As TTQuestion = Me.oQuestion.Base

        'set up all of the controls specific to the base question

        chkAnonymous.Checked = baseQuestion.Anonymous

        chkFirstResponseOnly.Checked = baseQuestion.FirstResponseOnly

        tbCorrectValue.Text = CStr(baseQuestion.ScoringInfo.Correct)
        tbIncorrectValue.Text = CStr(baseQuestion.ScoringInfo.Incorrect)

        chkSpeedScoring.Checked = baseQuestion.ScoringInfo.SpeedScoring

        chkShowResults.Checked = baseQuestion.ShowResults

        chkCorrectAnswerIndicator.Checked = baseQuestion.UseCorrectAnswerIndicator

        ' Calls the TTQuestion overload, which reads the grid setting; the Boolean overload
        ' further down writes it back.
        SetResponseGrid(Me.oQuestion.Base)

        If baseQuestion.CountdownTimer Then
            chkCountdownTimer.Checked = True
        Else
            chkCountdownTimer.Checked = False
        End If

        tbCountdownTime.Text = CStr(baseQuestion.CountdownTime)

        'If In DraleZa, certain things are different
        If bInDraleZa Then
            ' Only the exact text "False" unchecks the box; any other value checks it.
            If baseQuestion.TTProperty("AutoOpenPoll") = "False" Then
                chkAutomaticallyOpenPolling.Checked = False
            Else
                chkAutomaticallyOpenPolling.Checked = True
            End If

            ' In DraleZa the countdown controls are always hidden, whatever the question's
            ' CountdownTimer value.
            chkCountdownTimer.Visible = False
            SetCountdownVisibility(False)
        End If
    End Sub

    ''' <summary>
    ''' A ResponseGrid value outside the four listed cases leaves both controls as they were.
    ''' </summary>
    Private Sub SetResponseGrid(baseQuestion As TTQuestion)
        With baseQuestion
            ' None and TABLE both select the Table entry. They differ only in whether the
            ' check box is ticked.
            Select Case .ResponseGrid
                Case TTQuestion.TTResponseGrid.None
                    chkResponseGrid.Checked = False
                    cboResponseGrid.SelectedItem = My.Resources.Localization.ResponseGridTable
                Case TTQuestion.TTResponseGrid.NONRESPONSE
                    chkResponseGrid.Checked = True
                    cboResponseGrid.SelectedItem = My.Resources.Localization.ResponseGridNonResponse
                Case TTQuestion.TTResponseGrid.RESPONSE
                    chkResponseGrid.Checked = True
                    cboResponseGrid.SelectedItem = My.Resources.Localization.ResponseGridResponse
                Case TTQuestion.TTResponseGrid.TABLE
                    chkResponseGrid.Checked = True
                    cboResponseGrid.SelectedItem = My.Resources.Localization.ResponseGridTable
            End Select
        End With

    End Sub

#End Region


#Region "Fire Change Events"

    ''' <summary>
    ''' The change setters from here on share one pattern: nothing happens without a question, and
    ''' the parent is marked dirty before the new value is written.
    ''' </summary>
    Private Sub SetAnonymous(value As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Me.oQuestion.Base.Anonymous = value
        End If
    End Sub

    ''' <summary>
    ''' After a new Correct score, the placeholders and answer views that show the default are
    ''' refreshed through UpdateAdvancedScores. SetIncorrect does the same after changing Incorrect.
    ''' </summary>
    Private Sub SetCorrect(correctValue As Double)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Me.oQuestion.ScoringInfo.Correct = correctValue

            UpdateAdvancedScores()
        End If
    End Sub

    Private Sub SetIncorrect(incorrectValue As Double)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Me.oQuestion.ScoringInfo.Incorrect = incorrectValue

            UpdateAdvancedScores()
        End If
    End Sub


    ''' <summary>
    ''' Re-displays per-answer or per-match scores after a default score changes. Single- and
    ''' multi-response questions are re-shown in avAnswers with adding and deleting answers
    ''' disabled. Matching questions have each row's points box rewritten the same way
    ''' SetMatchingControls does. Other question types are left alone.
    ''' </summary>
    Private Sub UpdateAdvancedScores()
        'refresh the advanced scoring row columns - should refresh themselves?
        If Me.oQuestion IsNot Nothing Then
            If Me.oQuestion.Base.TPQuestionType = TTQuestionType.SingleResponse Or
           Me.oQuestion.Base.TPQuestionType = TTQuestionType.MultiResponse Then
                Dim oExisting = CType(Me.oQuestion, ITTMultiChoiceQuestion)

                If oExisting IsNot Nothing Then
                    avAnswers.ShowQuestion(oExisting)
                    avAnswers.CanAddDeleteAnswers = False
                End If
            ElseIf Me.oQuestion.Base.TPQuestionType = TTQuestionType.Matching Then
                Dim oExisting = CType(Me.oQuestion.Base, MatchingQuestion)

                For i As Integer = 0 To oExisting.MatchCount - 1 Step 1
                    Dim pnlMatch = CType(pnlMatching.Controls("pnlMatch" & CStr(i + 1)), TTDoubleBufferedPanel)

                    If pnlMatch IsNot Nothing Then
                        Dim tbPointsPerMatch = CType(pnlMatch.Controls("tbPointsPerMatch" & CStr(i + 1)), TTNumericBox)

                        If tbPointsPerMatch IsNot Nothing Then
                            If oExisting.Match(i).IsOverriden Then
                                tbPointsPerMatch.Text = CStr(oExisting.Match(i).Score)
                            Else
                                tbPointsPerMatch.PlaceHolderText = CStr(oExisting.ScoringInfo.Correct)
                                tbPointsPerMatch.Text = ""
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub SetSpeedScoring(speedScoring As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Me.oQuestion.ScoringInfo.SpeedScoring = speedScoring
        End If
    End Sub

    Private Sub SetShowResults(showResults As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Me.oQuestion.Base.ShowResults = showResults

            If bInDraleZa Then
                ' Live charting is toggled only in DraleZa and never for matching or essay
                ' questions.
                If Me.oQuestion.TPQuestionType <> TTQuestionType.Matching AndAlso
               Me.oQuestion.TPQuestionType <> TTQuestionType.Essay Then
                    ' The ElseIf covers every false value, so exactly one of the two visibility
                    ' calls runs.
                    If showResults Then
                        'add live charting and discussion stage
                        SetLiveChartingVisibility(True)
                    ElseIf Not showResults Then
                        'remove live charting...can't remove discussion
                        SetLiveChartingVisibility(False)
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub SetFirstResponseOnly(firstResponseOnly As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Me.oQuestion.Base.FirstResponseOnly = firstResponseOnly
        End If
    End Sub

    Private Sub SetCorrectAnswerIndicator(correctAnswerIndicator As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Me.oQuestion.Base.UseCorrectAnswerIndicator = correctAnswerIndicator
        End If
    End Sub

    ''' <summary>
    ''' Maps the check box and list back to the question. Unchecked always stores None. Checked with
    ''' nothing selected first selects Table, so a freshly ticked box stores TABLE. Items are
    ''' compared with the localised resource strings, so the list entries must be exactly those
    ''' strings.
    ''' </summary>
    Private Sub SetResponseGrid(checked As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Dim responseGrid As TTQuestion.TTResponseGrid

            If checked Then
                If cboResponseGrid.SelectedItem Is Nothing Then
                    cboResponseGrid.SelectedItem = My.Resources.Localization.ResponseGridTable
                End If
                Select Case cboResponseGrid.SelectedItem
                    Case My.Resources.Localization.ResponseGridTable
                        responseGrid = TTQuestion.TTResponseGrid.TABLE
                    Case My.Resources.Localization.ResponseGridResponse
                        responseGrid = TTQuestion.TTResponseGrid.RESPONSE

                    Case My.Resources.Localization.ResponseGridNonResponse
                        responseGrid = TTQuestion.TTResponseGrid.NONRESPONSE
                End Select
            Else
                responseGrid = TTQuestion.TTResponseGrid.None
            End If

            Me.oQuestion.Base.ResponseGrid = responseGrid
        End If
    End Sub

    ''' <summary>
    ''' The timer flag is always stored, but the time only when the box is checked; unchecking keeps
    ''' the previous CountdownTime. An empty time box is filled with 30, both on screen and in the
    ''' question.
    ''' </summary>
    Private Sub SetCountdownTime()
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Me.oQuestion.Base.CountdownTimer = chkCountdownTimer.Checked
            If chkCountdownTimer.Checked Then
                'set the time
                'check the time - don't let it be null
                If tbCountdownTime.Text = "" Then
                    tbCountdownTime.Text = "30"
                End If
                Me.oQuestion.Base.CountdownTime = CInt(tbCountdownTime.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the new style and, for matching, single- and multi-response questions, recomputes the
    ''' correct-answer text in the new bullets and raises QuestionCorrectText. BulletStyleChanged is
    ''' raised last. Other multi-choice types get the style but no new text.
    ''' </summary>
    Private Sub SetBulletStyle(style As TTBulletStyle)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Dim oExisting = CType(Me.oQuestion, ITTMultiChoiceQuestion)

            If oExisting IsNot Nothing Then
                'try and update the correct text
                Dim sCorrect As String
                If oExisting.TPQuestionType = TTQuestionType.Matching Then
                    Dim oMatching = CType(oExisting.Base, MatchingQuestion)
                    oMatching.BulletStyle = style

                    sCorrect = GetMatchingCorrectText(oMatching)
                    bIgnoreBladePropertyChange = True
                    RaiseEvent QuestionCorrectText(sCorrect)
                    bIgnoreBladePropertyChange = False
                Else
                    CType(oExisting.Base, MultiChoiceQuestion).BulletStyle = style

                    If oExisting.TPQuestionType = TTQuestionType.SingleResponse Or
                       oExisting.TPQuestionType = TTQuestionType.MultiResponse Then
                        sCorrect = GetMultiChoiceCorrectText(oExisting)
                        bIgnoreBladePropertyChange = True
                        RaiseEvent QuestionCorrectText(sCorrect)
                        bIgnoreBladePropertyChange = False
                    End If
                End If

                RaiseEvent BulletStyleChanged(style)
            End If
        End If
    End Sub

    ''' <summary>
    ''' In multi-response mode the response limit, the duplicates setting and the all-or-nothing
    ''' setting come from the caller. In single mode they are forced to 1, False and False, and the
    ''' two matching check boxes are unchecked while bUpdating is true.
    ''' </summary>
    Private Sub SetMultipleResponse(multipleResponses As Boolean, responses As Integer, allowDuplicates As Boolean, allOrNothing As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Dim oExisting = CType(Me.oQuestion, ITTMultiChoiceQuestion)

            If oExisting IsNot Nothing Then
                Dim mc As MultiChoiceQuestion

                mc = CType(oExisting.Base, MultiChoiceQuestion)

                If multipleResponses = True Then
                    mc.ResponseLimit = responses
                    mc.AllowDuplicates = allowDuplicates
                    mc.AllOrNothingScoring = allOrNothing
                Else
                    mc.ResponseLimit = 1
                    mc.AllowDuplicates = False
                    mc.AllOrNothingScoring = False
                    'uncheck the allowduplicates and allorNothing check-boxes
                    bUpdating = True
                    chkAllowDuplicates.Checked = False
                    chkAllOrNothing.Checked = False
                    bUpdating = False
                End If

                ' Under all-or-nothing scoring the advanced-scoring box is unchecked and hidden,
                ' and every answer's own points are cleared through ClearAdvancedPoints; otherwise
                ' the box is shown again.
                If mc.AllOrNothingScoring Then
                    'don't show advanced scoring - uncheck it and hide it
                    chkShowAdvancedScoring.Checked = False
                    chkShowAdvancedScoring.Visible = False
                    'want to hide and clear advanced points
                    ClearAdvancedPoints()
                Else
                    'show advanced scoring
                    chkShowAdvancedScoring.Visible = True
                End If

                RaiseEvent ResponseLimitChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the correct-answer bullets from the answers' IsCorrect flags and raises
    ''' QuestionCorrectText with them while bIgnoreBladePropertyChange is true.
    ''' </summary>
    Private Sub SetAnswerChoice()
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Dim oExisting = CType(Me.oQuestion, ITTMultiChoiceQuestion)

            If oExisting IsNot Nothing Then
                Dim mc As MultiChoiceQuestion
                mc = CType(oExisting.Base, MultiChoiceQuestion)

                'try and update the correct text
                bIgnoreBladePropertyChange = True
                Dim sCorrect As String = GetMultiChoiceCorrectText(oExisting)
                RaiseEvent QuestionCorrectText(sCorrect)
                bIgnoreBladePropertyChange = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Joins the bullets of all correct answers with "; ", in answer order. If answers 0 and 2 are
    ''' correct and GetBullet returns "A" and "C" for them, the result is "A; C". With no correct
    ''' answer the result is empty.
    ''' </summary>
    Private Function GetMultiChoiceCorrectText(oMC As ITTMultiChoiceQuestion) As String
        Dim sCorrect As String = ""
        For i As Integer = 0 To oMC.AnswerCount - 1 Step 1
            If oMC.Answers(i).IsCorrect Then
                If sCorrect <> "" Then
                    sCorrect &= "; "
                End If
                Dim oMultiChoice = CType(oMC.Base, MultiChoiceQuestion)
                sCorrect &= oMultiChoice.GetBullet(i)
            End If
        Next
        GetMultiChoiceCorrectText = sCorrect
    End Function

    ''' <summary>
    ''' Calls UnsetPoints on every answer, then redraws avAnswers with adding and deleting answers
    ''' disabled.
    ''' </summary>
    Private Sub ClearAdvancedPoints()
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Dim oExisting = CType(Me.oQuestion, ITTMultiChoiceQuestion)

            If oExisting IsNot Nothing Then
                For i = 0 To oExisting.AnswerCount - 1
                    oExisting.Answers(i).UnsetPoints()
                Next
            End If

            avAnswers.ShowQuestion(oExisting)
            avAnswers.CanAddDeleteAnswers = False
        End If
    End Sub

    ''' <summary>
    ''' Keywords are split on ";" without trimming or dropping empty entries, so "red; blue;"
    ''' becomes "red", " blue" and "". The raw, unsplit string is what QuestionKeywords carries.
    ''' </summary>
    Private Sub SetKeywords(keywords As String)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Dim oExisting = CType(Me.oQuestion.Base, ShortAnswerQuestion)

            If oExisting IsNot Nothing Then
                bIgnoreBladePropertyChange = True

                'set the keywords
                Dim keywordArray As String() = Split(keywords, ";")
                oExisting.SetKeywords(keywordArray)

                RaiseEvent QuestionKeywords(keywords)
                bIgnoreBladePropertyChange = False
            End If
        End If
    End Sub

    Private Sub SetEnforceCapitalization(enabled As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            Dim oExisting = CType(Me.oQuestion.Base, ShortAnswerQuestion)

            If oExisting IsNot Nothing Then
                oExisting.IsCaseSensitive = enabled
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores whether keyword or value matches score as correct or incorrect. This applies to
    ''' short-answer and numeric questions only; other types are just marked dirty.
    ''' </summary>
    Private Sub SetCorrectValue(correct As Boolean)
        If Me.oQuestion IsNot Nothing Then
            Me.oQuestion.Parent.MakeDirty()
            If Me.oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
                Dim oExisting = CType(Me.oQuestion.Base, ShortAnswerQuestion)

                If oExisting IsNot Nothing Then
                    If correct = True Then
                        oExisting.ScoringInfo.KeywordValueType = TTValueType.Correct
                    Else
                        oExisting.ScoringInfo.KeywordValueType = TTValueType.Incorrect
                    End If
                End If
            ElseIf Me.oQuestion.TPQuestionType = TTQuestionType.Numeric Then
                Dim oExisting = CType(Me.oQuestion.Base, NumericResponseQuestion)

                If oExisting IsNot Nothing Then
                    If correct = True Then
                        oExisting.ScoringInfo.KeywordValueType = TTValueType.Correct
                    Else
                        oExisting.ScoringInfo.KeywordValueType = TTValueType.Incorrect
                    End If
                End If
            End If
        End If
    End Sub

#End Region


End Class
